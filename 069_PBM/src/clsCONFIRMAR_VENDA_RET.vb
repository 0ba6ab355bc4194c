''' <summary>Reply of the ElloMais sale confirmation (confirmar_venda): status and message.</summary>
Public Class clsCONFIRMAR_VENDA_RET

    Public Class Rootobject
        Public Property status As Integer
        Public Property msg As String
    End Class

End Class
