' Maps an error response whose only field is message.
Namespace FuncionalCardWS.JSON
    Public Class cls_Erro
        Public Class Rootobject

            Public Property message As String

        End Class
    End Class
End Namespace
