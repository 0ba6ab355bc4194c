''' <summary>
''' Holds one product's id, codes, description and check flag as public fields, with no behavior.
''' </summary>
Public Class ProdutosSelecionados
    Public id As Integer
    Public CodProduto As String
    Public CodEAN As String
    Public DscProduto As String
    Public ProdutoCheck As Boolean

End Class
