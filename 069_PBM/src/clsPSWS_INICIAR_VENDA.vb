''' <summary>
''' Data-only type: Rootobject carries its identity and time fields as plain strings and nests an
''' Acesso object holding usuario.
''' </summary>
Public Class clsPSWS_INICIAR_VENDA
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
