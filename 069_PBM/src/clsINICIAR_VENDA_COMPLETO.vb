''' <summary>
''' Rootobject has the same shape as in clsINICIAR_VENDA (cpf, cartao, cpf_operador, data_hora_local
''' and an Acesso with usuario), yet the nested types are separate, so values must be copied across.
''' </summary>
Public Class clsINICIAR_VENDA_COMPLETO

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
