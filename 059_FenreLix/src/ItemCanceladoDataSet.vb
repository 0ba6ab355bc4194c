''' <summary>
''' The cancelled-items report's data set: FormReport's designer binds its ItemCancelado table; the
''' report itself is fed from ClassComando.ItensCancelados.
''' </summary>
Public Class ItemCanceladoDataSet
    Inherits DataSet

    Public Sub New()
        Me.DataSetName = "ItemCanceladoDataSet"
        Me.Tables.Add("ItemCancelado")
    End Sub

End Class
