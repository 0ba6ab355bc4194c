''' <summary>
''' Rootobject holds only an Integer status and a msg text.
''' </summary>
Public Class clsCANCELAR_VENDA_RET

    Public Class Rootobject
        Public Property status As Integer
        Public Property msg As String
    End Class

End Class
