''' <summary>
''' One product of a collector file read in layout 10: its code and the quantity counted, summed
''' over the file's lines.
''' </summary>
Public Class ProdutosTXT
    Public Property CodProduto As String
    Public Property Quantidade As Decimal
End Class
