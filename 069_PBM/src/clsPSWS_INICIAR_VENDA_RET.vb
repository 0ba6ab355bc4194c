''' <summary>
''' Flat data-only type: status and autorizacao are Integer, the other four fields String.
''' </summary>
Public Class clsPSWS_INICIAR_VENDA_RET
    Public Class Rootobject
        Public Property status As Integer
        Public Property msg As String
        Public Property nomecliente As String
        Public Property cpf As String
        Public Property cartao As String
        Public Property autorizacao As Integer
    End Class
End Class
