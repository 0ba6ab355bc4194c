''' <summary>
''' Reply to a product cancellation, carrying status, error and exception details, plus a code and
''' message.
''' </summary>
Public Class clsPSWS_CANCELAR_PRODUTOS_RET

    Class Rootobject
        Public Property status As Integer
        Public Property [error] As String
        Public Property exception As String
        Public Property message As String
        Public Property codigo As String
        Public Property mensagem As String
    End Class
End Class
