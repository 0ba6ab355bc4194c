' The typed DataSet's pieces that the Etq031DataSet.*.Designer.vb files leave out: the row-change
' delegates and event arguments of its five tables, DataTable1's constructor, column properties
' and change events, and the row class of DataTable2 and the start of DataTable3's, which its tables
' create from a DataRowBuilder.
Partial Public Class Etq031DataSet

    ''' <summary>
    ''' One handler signature per table. Each takes that table's own event-argument class, so a
    ''' listener gets the typed row rather than a plain DataRow.
    ''' </summary>
    Public Delegate Sub DataTable1RowChangeEventHandler(ByVal sender As Object, ByVal e As DataTable1RowChangeEvent)
    Public Delegate Sub PromocaoDataTableRowChangeEventHandler(ByVal sender As Object, ByVal e As PromocaoDataTableRowChangeEvent)
    Public Delegate Sub DataTable2RowChangeEventHandler(ByVal sender As Object, ByVal e As DataTable2RowChangeEvent)
    Public Delegate Sub DataTable3RowChangeEventHandler(ByVal sender As Object, ByVal e As DataTable3RowChangeEvent)
    Public Delegate Sub TransporteRowChangeEventHandler(ByVal sender As Object, ByVal e As TransporteRowChangeEvent)

    Partial Public Class DataTable1DataTable
        ''' <summary>
        ''' Listeners receive a DataTable1RowChangeEvent that carries the typed DataTable1Row and
        ''' the DataRowAction of the change.
        ''' </summary>
        Public Event DataTable1RowChanging As DataTable1RowChangeEventHandler
        Public Event DataTable1RowChanged As DataTable1RowChangeEventHandler

        ''' <summary>
        ''' The name is set before the columns are built, so the table carries the name DataTable1
        ''' from the start.
        ''' </summary>
        Public Sub New()
            Me.TableName = "DataTable1"
            ' BeginInit defers constraints and expressions until EndInit, so InitClass can add
            ' columns in any order without each one being checked as it arrives.
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Each Column property returns its private column field unchanged. Report code can then
        ''' bind to the DataColumn object instead of a name string. An unassigned field returns
        ''' Nothing.
        ''' </summary>
        Public ReadOnly Property DSC_LOJAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDSC_LOJA
            End Get
        End Property

        ''' <summary>
        ''' The product columns come in numbered sets of code, description and sale price, from 1 to
        ''' 5, beside the single DSC_LOJA column.
        ''' </summary>
        Public ReadOnly Property VALOR_VENDA2Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnVALOR_VENDA2
            End Get
        End Property

        Public ReadOnly Property COD_PRODUTO2Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnCOD_PRODUTO2
            End Get
        End Property

        Public ReadOnly Property DSC_PRODUTO2Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnDSC_PRODUTO2
            End Get
        End Property

        Public ReadOnly Property VALOR_VENDA3Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnVALOR_VENDA3
            End Get
        End Property

        Public ReadOnly Property COD_PRODUTO3Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnCOD_PRODUTO3
            End Get
        End Property

        Public ReadOnly Property DSC_PRODUTO3Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnDSC_PRODUTO3
            End Get
        End Property

        Public ReadOnly Property VALOR_VENDA4Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnVALOR_VENDA4
            End Get
        End Property

        Public ReadOnly Property COD_PRODUTO4Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnCOD_PRODUTO4
            End Get
        End Property

        Public ReadOnly Property DSC_PRODUTO4Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnDSC_PRODUTO4
            End Get
        End Property

        ''' <summary>
        ''' Set 1 sits after sets 2 to 4 here. The property order has no effect on column access.
        ''' </summary>
        Public ReadOnly Property COD_PRODUTO1Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnCOD_PRODUTO1
            End Get
        End Property

        Public ReadOnly Property DSC_PRODUTO1Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnDSC_PRODUTO1
            End Get
        End Property

        Public ReadOnly Property VALOR_VENDA1Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnVALOR_VENDA1
            End Get
        End Property

        Public ReadOnly Property COD_PRODUTO5Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnCOD_PRODUTO5
            End Get
        End Property

        Public ReadOnly Property DSC_PRODUTO5Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnDSC_PRODUTO5
            End Get
        End Property

        Public ReadOnly Property VALOR_VENDA5Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnVALOR_VENDA5
            End Get
        End Property
    End Class

    Partial Public Class DataTable2Row
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' A typed reference to the owning table, cast once when the row is built.
        ''' </summary>
        Private tableDataTable2 As DataTable2DataTable

        ''' <summary>
        ''' Friend, so only code in this assembly can call it; rows come from the table with a
        ''' DataRowBuilder. MyBase.New attaches the row to its table, which is why Me.Table can be
        ''' cast on the next line. A builder from another table type makes the cast throw.
        ''' </summary>
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableDataTable2 = CType(Me.Table, DataTable2DataTable)
        End Sub
    End Class

    Partial Public Class DataTable3Row
        ''' <summary>
        ''' Same order as in DataTable2Row: the base constructor runs first, so Me.Table is set
        ''' before it is cast to DataTable3DataTable.
        ''' </summary>
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableDataTable3 = CType(Me.Table, DataTable3DataTable)
        End Sub
    End Class

    ''' <summary>
    ''' Pairs the changed typed row with its DataRowAction (Add, Change, Delete, Commit and the
    ''' rest).
    ''' </summary>
    Public Class DataTable1RowChangeEvent
        Inherits Global.System.EventArgs
        Public Sub New(ByVal row As DataTable1Row, ByVal action As Global.System.Data.DataRowAction)
            Me.Row = row
            Me.Action = action
        End Sub
        ''' <summary>
        ''' Read-only auto-properties can be set only in the constructor, so a handler cannot swap
        ''' the row or action it was given.
        ''' </summary>
        Public ReadOnly Property Row As DataTable1Row
        Public ReadOnly Property Action As Global.System.Data.DataRowAction
    End Class

    ''' <summary>
    ''' The same shape as DataTable1RowChangeEvent, typed to PromocaoDataTableRow.
    ''' </summary>
    Public Class PromocaoDataTableRowChangeEvent
        Inherits Global.System.EventArgs
        Public Sub New(ByVal row As PromocaoDataTableRow, ByVal action As Global.System.Data.DataRowAction)
            Me.Row = row
            Me.Action = action
        End Sub
        Public ReadOnly Property Row As PromocaoDataTableRow
        Public ReadOnly Property Action As Global.System.Data.DataRowAction
    End Class

    ''' <summary>
    ''' The same shape, typed to DataTable2Row, so DataTable2RowChangeEventHandler listeners get the
    ''' row without a cast.
    ''' </summary>
    Public Class DataTable2RowChangeEvent
        Inherits Global.System.EventArgs
        Public Sub New(ByVal row As DataTable2Row, ByVal action As Global.System.Data.DataRowAction)
            Me.Row = row
            Me.Action = action
        End Sub
        Public ReadOnly Property Row As DataTable2Row
        Public ReadOnly Property Action As Global.System.Data.DataRowAction
    End Class

    ''' <summary>
    ''' The same shape, typed to DataTable3Row.
    ''' </summary>
    Public Class DataTable3RowChangeEvent
        Inherits Global.System.EventArgs
        Public Sub New(ByVal row As DataTable3Row, ByVal action As Global.System.Data.DataRowAction)
            Me.Row = row
            Me.Action = action
        End Sub
        Public ReadOnly Property Row As DataTable3Row
        Public ReadOnly Property Action As Global.System.Data.DataRowAction
    End Class

    ''' <summary>
    ''' The same shape, typed to TransporteRow for the Transporte table's events.
    ''' </summary>
    Public Class TransporteRowChangeEvent
        Inherits Global.System.EventArgs
        Public Sub New(ByVal row As TransporteRow, ByVal action As Global.System.Data.DataRowAction)
            Me.Row = row
            Me.Action = action
        End Sub
        Public ReadOnly Property Row As TransporteRow
        Public ReadOnly Property Action As Global.System.Data.DataRowAction
    End Class
End Class
