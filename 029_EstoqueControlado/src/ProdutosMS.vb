''' <summary>
''' Pairs an EAN value with a CodMS value in two public string fields; it has no logic.
''' </summary>
Public Class ProdutosMS
    Public EAN As String

    Public CodMS As String

End Class
