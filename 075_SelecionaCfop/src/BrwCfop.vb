Namespace BrwCfop

    ''' <summary>
    ''' The CFOP chosen in FormBrowser: code, description and type (TIP_CFOP). Each stays Nothing
    ''' until Enter picks a row.
    ''' </summary>
    Public Class CFOP
        Public sCodigo As String
        Public sDescricao As String
        Public sTipo As String
    End Class

End Namespace
