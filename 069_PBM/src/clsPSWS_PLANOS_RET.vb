''' <summary>
''' Data-only container: Rootobject holds flat status, text and codigo fields and one nested
''' Comunicado with two String fields, descricao and imagem; [error] is bracketed because Error is a
''' keyword.
''' </summary>
Public Class clsPSWS_PLANOS_RET
    Public Class Rootobject
        Public Property mensagem As String
        Public Property status As Integer
        Public Property [error] As String
        Public Property exception As String
        Public Property message As String
        Public Property carteirinha As String
        Public Property codigo As Integer
        Public Property comunicado As Comunicado
        Public Property nome As String
    End Class

    Public Class Comunicado
        Public Property descricao As String
        Public Property imagem As String
    End Class
End Class
