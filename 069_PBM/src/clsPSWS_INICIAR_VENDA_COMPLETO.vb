''' <summary>
''' Same property layout as clsPSWS_INICIAR_VENDA, but declared as separate types, so changing one
''' class leaves the other untouched.
''' </summary>
Public Class clsPSWS_INICIAR_VENDA_COMPLETO
    Public Class Rootobject
        Public Property acesso As Acesso
        Public Property cpf As String
        Public Property cartao As String
        Public Property cpf_operador As String
        Public Property data_hora_local As String
    End Class

    Public Class Acesso
        Public Property usuario As String
    End Class


End Class
