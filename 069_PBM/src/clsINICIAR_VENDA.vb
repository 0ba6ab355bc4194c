''' <summary>
''' Rootobject bundles cpf, cartao, cpf_operador and a string data_hora_local with a nested Acesso
''' that holds only usuario.
''' </summary>
Public Class clsINICIAR_VENDA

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
