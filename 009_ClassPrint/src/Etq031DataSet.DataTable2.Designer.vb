Partial Public Class Etq031DataSet
    Inherits Global.System.Data.DataSet
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    Partial Public Class DataTable2DataTable
        Inherits Global.System.Data.TypedTableBase(Of DataTable2Row)
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property COD_PRODUTO2Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnCOD_PRODUTO2
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property COD_PRODUTO3Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnCOD_PRODUTO3
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property COD_PRODUTO4Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnCOD_PRODUTO4
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property COD_PRODUTO5Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnCOD_PRODUTO5
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property COD_PRODUTO6Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnCOD_PRODUTO6
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VALOR_VENDA2Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnVALOR_VENDA2
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VALOR_VENDA3Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnVALOR_VENDA3
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VALOR_VENDA4Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnVALOR_VENDA4
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VALOR_VENDA5Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnVALOR_VENDA5
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VALOR_VENDA6Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnVALOR_VENDA6
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property DSC_PRODUTO2Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnDSC_PRODUTO2
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property DSC_PRODUTO3Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnDSC_PRODUTO3
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property DSC_PRODUTO4Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnDSC_PRODUTO4
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property DSC_PRODUTO5Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnDSC_PRODUTO5
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property DSC_PRODUTO6Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnDSC_PRODUTO6
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property DSC_LOJAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDSC_LOJA
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VALOR_INT1Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnVALOR_INT1
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VALOR_INT2Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnVALOR_INT2
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VALOR_INT3Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnVALOR_INT3
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VALOR_INT4Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnVALOR_INT4
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As DataTable2Row
            Get
                Return CType(Me.Rows(index),DataTable2Row)
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Sub AddDataTable2Row(ByVal row As DataTable2Row)
            Me.Rows.Add(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Function AddDataTable2Row(ByVal VALOR_VENDA1 As Decimal, ByVal COD_PRODUTO1 As String, ByVal DSC_PRODUTO1 As String, ByVal COD_PRODUTO2 As String, ByVal COD_PRODUTO3 As String, ByVal COD_PRODUTO4 As String, ByVal COD_PRODUTO5 As String, ByVal COD_PRODUTO6 As String, ByVal VALOR_VENDA2 As String, ByVal VALOR_VENDA3 As String, ByVal VALOR_VENDA4 As String, ByVal VALOR_VENDA5 As String, ByVal VALOR_VENDA6 As String, ByVal DSC_PRODUTO2 As String, ByVal DSC_PRODUTO3 As String, ByVal DSC_PRODUTO4 As String, ByVal DSC_PRODUTO5 As String, ByVal DSC_PRODUTO6 As String, ByVal DSC_LOJA As String, ByVal VALOR_INT1 As String, ByVal VALOR_INT2 As String, ByVal VALOR_INT3 As String, ByVal VALOR_INT4 As String) As DataTable2Row
            Dim rowDataTable2Row As DataTable2Row = CType(Me.NewRow,DataTable2Row)
            Dim columnValuesArray() As Object = New Object() {VALOR_VENDA1, COD_PRODUTO1, DSC_PRODUTO1, COD_PRODUTO2, COD_PRODUTO3, COD_PRODUTO4, COD_PRODUTO5, COD_PRODUTO6, VALOR_VENDA2, VALOR_VENDA3, VALOR_VENDA4, VALOR_VENDA5, VALOR_VENDA6, DSC_PRODUTO2, DSC_PRODUTO3, DSC_PRODUTO4, DSC_PRODUTO5, DSC_PRODUTO6, DSC_LOJA, VALOR_INT1, VALOR_INT2, VALOR_INT3, VALOR_INT4}
            rowDataTable2Row.ItemArray = columnValuesArray
            Me.Rows.Add(rowDataTable2Row)
            Return rowDataTable2Row
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function FindByCOD_PRODUTO1(ByVal COD_PRODUTO1 As String) As DataTable2Row
            Return CType(Me.Rows.Find(New Object() {COD_PRODUTO1}),DataTable2Row)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As DataTable2DataTable = CType(MyBase.Clone,DataTable2DataTable)
            cln.InitVars
            Return cln
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New DataTable2DataTable()
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnVALOR_VENDA1 = MyBase.Columns("VALOR_VENDA1")
            Me.columnCOD_PRODUTO1 = MyBase.Columns("COD_PRODUTO1")
            Me.columnDSC_PRODUTO1 = MyBase.Columns("DSC_PRODUTO1")
            Me.columnCOD_PRODUTO2 = MyBase.Columns("COD_PRODUTO2")
            Me.columnCOD_PRODUTO3 = MyBase.Columns("COD_PRODUTO3")
            Me.columnCOD_PRODUTO4 = MyBase.Columns("COD_PRODUTO4")
            Me.columnCOD_PRODUTO5 = MyBase.Columns("COD_PRODUTO5")
            Me.columnCOD_PRODUTO6 = MyBase.Columns("COD_PRODUTO6")
            Me.columnVALOR_VENDA2 = MyBase.Columns("VALOR_VENDA2")
            Me.columnVALOR_VENDA3 = MyBase.Columns("VALOR_VENDA3")
            Me.columnVALOR_VENDA4 = MyBase.Columns("VALOR_VENDA4")
            Me.columnVALOR_VENDA5 = MyBase.Columns("VALOR_VENDA5")
            Me.columnVALOR_VENDA6 = MyBase.Columns("VALOR_VENDA6")
            Me.columnDSC_PRODUTO2 = MyBase.Columns("DSC_PRODUTO2")
            Me.columnDSC_PRODUTO3 = MyBase.Columns("DSC_PRODUTO3")
            Me.columnDSC_PRODUTO4 = MyBase.Columns("DSC_PRODUTO4")
            Me.columnDSC_PRODUTO5 = MyBase.Columns("DSC_PRODUTO5")
            Me.columnDSC_PRODUTO6 = MyBase.Columns("DSC_PRODUTO6")
            Me.columnDSC_LOJA = MyBase.Columns("DSC_LOJA")
            Me.columnVALOR_INT1 = MyBase.Columns("VALOR_INT1")
            Me.columnVALOR_INT2 = MyBase.Columns("VALOR_INT2")
            Me.columnVALOR_INT3 = MyBase.Columns("VALOR_INT3")
            Me.columnVALOR_INT4 = MyBase.Columns("VALOR_INT4")
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Private Sub InitClass()
            Me.columnVALOR_VENDA1 = New Global.System.Data.DataColumn("VALOR_VENDA1", GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVALOR_VENDA1)
            Me.columnCOD_PRODUTO1 = New Global.System.Data.DataColumn("COD_PRODUTO1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCOD_PRODUTO1)
            Me.columnDSC_PRODUTO1 = New Global.System.Data.DataColumn("DSC_PRODUTO1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_PRODUTO1)
            Me.columnCOD_PRODUTO2 = New Global.System.Data.DataColumn("COD_PRODUTO2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCOD_PRODUTO2)
            Me.columnCOD_PRODUTO3 = New Global.System.Data.DataColumn("COD_PRODUTO3", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCOD_PRODUTO3)
            Me.columnCOD_PRODUTO4 = New Global.System.Data.DataColumn("COD_PRODUTO4", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCOD_PRODUTO4)
            Me.columnCOD_PRODUTO5 = New Global.System.Data.DataColumn("COD_PRODUTO5", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCOD_PRODUTO5)
            Me.columnCOD_PRODUTO6 = New Global.System.Data.DataColumn("COD_PRODUTO6", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCOD_PRODUTO6)
            Me.columnVALOR_VENDA2 = New Global.System.Data.DataColumn("VALOR_VENDA2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVALOR_VENDA2)
            Me.columnVALOR_VENDA3 = New Global.System.Data.DataColumn("VALOR_VENDA3", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVALOR_VENDA3)
            Me.columnVALOR_VENDA4 = New Global.System.Data.DataColumn("VALOR_VENDA4", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVALOR_VENDA4)
            Me.columnVALOR_VENDA5 = New Global.System.Data.DataColumn("VALOR_VENDA5", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVALOR_VENDA5)
            Me.columnVALOR_VENDA6 = New Global.System.Data.DataColumn("VALOR_VENDA6", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVALOR_VENDA6)
            Me.columnDSC_PRODUTO2 = New Global.System.Data.DataColumn("DSC_PRODUTO2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_PRODUTO2)
            Me.columnDSC_PRODUTO3 = New Global.System.Data.DataColumn("DSC_PRODUTO3", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_PRODUTO3)
            Me.columnDSC_PRODUTO4 = New Global.System.Data.DataColumn("DSC_PRODUTO4", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_PRODUTO4)
            Me.columnDSC_PRODUTO5 = New Global.System.Data.DataColumn("DSC_PRODUTO5", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_PRODUTO5)
            Me.columnDSC_PRODUTO6 = New Global.System.Data.DataColumn("DSC_PRODUTO6", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_PRODUTO6)
            Me.columnDSC_LOJA = New Global.System.Data.DataColumn("DSC_LOJA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_LOJA)
            Me.columnVALOR_INT1 = New Global.System.Data.DataColumn("VALOR_INT1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVALOR_INT1)
            Me.columnVALOR_INT2 = New Global.System.Data.DataColumn("VALOR_INT2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVALOR_INT2)
            Me.columnVALOR_INT3 = New Global.System.Data.DataColumn("VALOR_INT3", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVALOR_INT3)
            Me.columnVALOR_INT4 = New Global.System.Data.DataColumn("VALOR_INT4", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVALOR_INT4)
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columnCOD_PRODUTO1}, true))
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("DataTable2Key1", New Global.System.Data.DataColumn() {Me.columnCOD_PRODUTO1, Me.columnCOD_PRODUTO2}, false))
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("DataTable2Key2", New Global.System.Data.DataColumn() {Me.columnCOD_PRODUTO1, Me.columnCOD_PRODUTO2, Me.columnCOD_PRODUTO3, Me.columnCOD_PRODUTO4, Me.columnCOD_PRODUTO5, Me.columnCOD_PRODUTO6}, false))
            Me.columnVALOR_VENDA1.Caption = "VALOR_VENDA"
            Me.columnCOD_PRODUTO1.AllowDBNull = false
            Me.columnCOD_PRODUTO1.Unique = true
            Me.columnCOD_PRODUTO1.Caption = "COD_PRODUTO"
            Me.columnCOD_PRODUTO1.MaxLength = 14
            Me.columnDSC_PRODUTO1.Caption = "DSC_PRODUTO"
            Me.columnDSC_PRODUTO1.MaxLength = 30
            Me.columnCOD_PRODUTO2.AllowDBNull = false
            Me.columnDSC_LOJA.MaxLength = 100
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function NewDataTable2Row() As DataTable2Row
            Return CType(Me.NewRow,DataTable2Row)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New DataTable2Row(builder)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(DataTable2Row)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.DataTable2RowChangedEvent) Is Nothing) Then
                RaiseEvent DataTable2RowChanged(Me, New DataTable2RowChangeEvent(CType(e.Row,DataTable2Row), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.DataTable2RowChangingEvent) Is Nothing) Then
                RaiseEvent DataTable2RowChanging(Me, New DataTable2RowChangeEvent(CType(e.Row,DataTable2Row), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.DataTable2RowDeletedEvent) Is Nothing) Then
                RaiseEvent DataTable2RowDeleted(Me, New DataTable2RowChangeEvent(CType(e.Row,DataTable2Row), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.DataTable2RowDeletingEvent) Is Nothing) Then
                RaiseEvent DataTable2RowDeleting(Me, New DataTable2RowChangeEvent(CType(e.Row,DataTable2Row), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub RemoveDataTable2Row(ByVal row As DataTable2Row)
            Me.Rows.Remove(row)
        End Sub
        
    End Class
    
End Class
