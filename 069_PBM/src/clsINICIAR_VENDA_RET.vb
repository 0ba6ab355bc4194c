''' <summary>
''' Rootobject is a flat status, msg, nomecliente, cpf, cartao and Integer autorizacao, the fields
''' clsINICIAR_VENDA_COMPLETO_RET nests under Transacao.
''' </summary>
Public Class clsINICIAR_VENDA_RET

    Public Class Rootobject
        Public Property status As Integer
        Public Property msg As String
        Public Property nomecliente As String
        Public Property cpf As String
        Public Property cartao As String
        Public Property autorizacao As Integer
    End Class

End Class
