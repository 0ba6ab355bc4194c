Namespace dataTableProdutoTableAdapters
    
    Public Class DataTable1TableAdapter
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
End Namespace
