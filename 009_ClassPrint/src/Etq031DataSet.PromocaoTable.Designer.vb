Partial Public Class Etq031DataSet
    Inherits Global.System.Data.DataSet
    
    Partial Public Class PromocaoDataTableDataTable
        Inherits Global.System.Data.TypedTableBase(Of PromocaoDataTableRow)
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As PromocaoDataTableRow
            Get
                Return CType(Me.Rows(index),PromocaoDataTableRow)
            End Get
        End Property
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event PromocaoDataTableRowChanging As PromocaoDataTableRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event PromocaoDataTableRowChanged As PromocaoDataTableRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event PromocaoDataTableRowDeleting As PromocaoDataTableRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event PromocaoDataTableRowDeleted As PromocaoDataTableRowChangeEventHandler
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Sub AddPromocaoDataTableRow(ByVal row As PromocaoDataTableRow)
            Me.Rows.Add(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Function AddPromocaoDataTableRow(ByVal DSC_LOJA As String, ByVal COD_PRODUTO2 As String, ByVal DSC_PRODUTO2 As String, ByVal VALOR_VENDA2 As String, ByVal VLR_FINAL2 As String, ByVal COD_PRODUTO3 As String, ByVal DSC_PRODUTO3 As String, ByVal VALOR_VENDA3 As String, ByVal VLR_FINAL3 As String, ByVal VALOR_VENDA1 As String, ByVal VLR_FINAL1 As String, ByVal DSC_PRODUTO1 As String, ByVal COD_PRODUTO1 As String, ByVal VALOR_VENDA4 As String, ByVal VLR_FINAL4 As String, ByVal DSC_PRODUTO4 As String, ByVal COD_PRODUTO4 As String, ByVal COD_PRODUTO5 As String, ByVal DSC_PRODUTO5 As String, ByVal VALOR_VENDA5 As String, ByVal VLR_FINAL5 As String) As PromocaoDataTableRow
            Dim rowPromocaoDataTableRow As PromocaoDataTableRow = CType(Me.NewRow,PromocaoDataTableRow)
            Dim columnValuesArray() As Object = New Object() {DSC_LOJA, COD_PRODUTO2, DSC_PRODUTO2, VALOR_VENDA2, VLR_FINAL2, COD_PRODUTO3, DSC_PRODUTO3, VALOR_VENDA3, VLR_FINAL3, VALOR_VENDA1, VLR_FINAL1, DSC_PRODUTO1, COD_PRODUTO1, VALOR_VENDA4, VLR_FINAL4, DSC_PRODUTO4, COD_PRODUTO4, COD_PRODUTO5, DSC_PRODUTO5, VALOR_VENDA5, VLR_FINAL5}
            rowPromocaoDataTableRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowPromocaoDataTableRow)
            Return rowPromocaoDataTableRow
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As PromocaoDataTableDataTable = CType(MyBase.Clone,PromocaoDataTableDataTable)
            cln.InitVars
            Return cln
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New PromocaoDataTableDataTable()
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnDSC_LOJA = MyBase.Columns("DSC_LOJA")
            Me.columnCOD_PRODUTO2 = MyBase.Columns("COD_PRODUTO2")
            Me.columnDSC_PRODUTO2 = MyBase.Columns("DSC_PRODUTO2")
            Me.columnVALOR_VENDA2 = MyBase.Columns("VALOR_VENDA2")
            Me.columnVLR_FINAL2 = MyBase.Columns("VLR_FINAL2")
            Me.columnCOD_PRODUTO3 = MyBase.Columns("COD_PRODUTO3")
            Me.columnDSC_PRODUTO3 = MyBase.Columns("DSC_PRODUTO3")
            Me.columnVALOR_VENDA3 = MyBase.Columns("VALOR_VENDA3")
            Me.columnVLR_FINAL3 = MyBase.Columns("VLR_FINAL3")
            Me.columnVALOR_VENDA1 = MyBase.Columns("VALOR_VENDA1")
            Me.columnVLR_FINAL1 = MyBase.Columns("VLR_FINAL1")
            Me.columnDSC_PRODUTO1 = MyBase.Columns("DSC_PRODUTO1")
            Me.columnCOD_PRODUTO1 = MyBase.Columns("COD_PRODUTO1")
            Me.columnVALOR_VENDA4 = MyBase.Columns("VALOR_VENDA4")
            Me.columnVLR_FINAL4 = MyBase.Columns("VLR_FINAL4")
            Me.columnDSC_PRODUTO4 = MyBase.Columns("DSC_PRODUTO4")
            Me.columnCOD_PRODUTO4 = MyBase.Columns("COD_PRODUTO4")
            Me.columnCOD_PRODUTO5 = MyBase.Columns("COD_PRODUTO5")
            Me.columnDSC_PRODUTO5 = MyBase.Columns("DSC_PRODUTO5")
            Me.columnVALOR_VENDA5 = MyBase.Columns("VALOR_VENDA5")
            Me.columnVLR_FINAL5 = MyBase.Columns("VLR_FINAL5")
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Private Sub InitClass()
            Me.columnDSC_LOJA = New Global.System.Data.DataColumn("DSC_LOJA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_LOJA)
            Me.columnCOD_PRODUTO2 = New Global.System.Data.DataColumn("COD_PRODUTO2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCOD_PRODUTO2)
            Me.columnDSC_PRODUTO2 = New Global.System.Data.DataColumn("DSC_PRODUTO2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_PRODUTO2)
            Me.columnVALOR_VENDA2 = New Global.System.Data.DataColumn("VALOR_VENDA2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVALOR_VENDA2)
            Me.columnVLR_FINAL2 = New Global.System.Data.DataColumn("VLR_FINAL2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVLR_FINAL2)
            Me.columnCOD_PRODUTO3 = New Global.System.Data.DataColumn("COD_PRODUTO3", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCOD_PRODUTO3)
            Me.columnDSC_PRODUTO3 = New Global.System.Data.DataColumn("DSC_PRODUTO3", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_PRODUTO3)
            Me.columnVALOR_VENDA3 = New Global.System.Data.DataColumn("VALOR_VENDA3", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVALOR_VENDA3)
            Me.columnVLR_FINAL3 = New Global.System.Data.DataColumn("VLR_FINAL3", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVLR_FINAL3)
            Me.columnVALOR_VENDA1 = New Global.System.Data.DataColumn("VALOR_VENDA1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVALOR_VENDA1)
            Me.columnVLR_FINAL1 = New Global.System.Data.DataColumn("VLR_FINAL1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVLR_FINAL1)
            Me.columnDSC_PRODUTO1 = New Global.System.Data.DataColumn("DSC_PRODUTO1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_PRODUTO1)
            Me.columnCOD_PRODUTO1 = New Global.System.Data.DataColumn("COD_PRODUTO1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCOD_PRODUTO1)
            Me.columnVALOR_VENDA4 = New Global.System.Data.DataColumn("VALOR_VENDA4", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVALOR_VENDA4)
            Me.columnVLR_FINAL4 = New Global.System.Data.DataColumn("VLR_FINAL4", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVLR_FINAL4)
            Me.columnDSC_PRODUTO4 = New Global.System.Data.DataColumn("DSC_PRODUTO4", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_PRODUTO4)
            Me.columnCOD_PRODUTO4 = New Global.System.Data.DataColumn("COD_PRODUTO4", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCOD_PRODUTO4)
            Me.columnCOD_PRODUTO5 = New Global.System.Data.DataColumn("COD_PRODUTO5", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCOD_PRODUTO5)
            Me.columnDSC_PRODUTO5 = New Global.System.Data.DataColumn("DSC_PRODUTO5", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_PRODUTO5)
            Me.columnVALOR_VENDA5 = New Global.System.Data.DataColumn("VALOR_VENDA5", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVALOR_VENDA5)
            Me.columnVLR_FINAL5 = New Global.System.Data.DataColumn("VLR_FINAL5", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVLR_FINAL5)
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columnCOD_PRODUTO2, Me.columnCOD_PRODUTO3}, false))
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("PromocaoDataTableKey1", New Global.System.Data.DataColumn() {Me.columnCOD_PRODUTO2, Me.columnCOD_PRODUTO3, Me.columnCOD_PRODUTO1}, false))
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("PromocaoDataTableKey2", New Global.System.Data.DataColumn() {Me.columnCOD_PRODUTO2, Me.columnCOD_PRODUTO3, Me.columnCOD_PRODUTO1, Me.columnCOD_PRODUTO4}, false))
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint2", New Global.System.Data.DataColumn() {Me.columnCOD_PRODUTO5}, false))
            Me.columnDSC_LOJA.MaxLength = 100
            Me.columnCOD_PRODUTO5.Unique = true
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function NewPromocaoDataTableRow() As PromocaoDataTableRow
            Return CType(Me.NewRow,PromocaoDataTableRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New PromocaoDataTableRow(builder)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(PromocaoDataTableRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent PromocaoDataTableRowChanged(Me, New PromocaoDataTableRowChangeEvent(CType(e.Row,PromocaoDataTableRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent PromocaoDataTableRowChanging(Me, New PromocaoDataTableRowChangeEvent(CType(e.Row,PromocaoDataTableRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent PromocaoDataTableRowDeleted(Me, New PromocaoDataTableRowChangeEvent(CType(e.Row,PromocaoDataTableRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent PromocaoDataTableRowDeleting(Me, New PromocaoDataTableRowChangeEvent(CType(e.Row,PromocaoDataTableRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub RemovePromocaoDataTableRow(ByVal row As PromocaoDataTableRow)
            Me.Rows.Remove(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
            Dim ds As Etq031DataSet = New Etq031DataSet()
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "PromocaoDataTableDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Try 
                    Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                    dsSchema.Write(s1)
                    Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                        s2.SetLength(0)
                        schema.Write(s2)
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0
                            
                            Do While ((s1.Position <> s1.Length)  _
                                        AndAlso (s1.ReadByte = s2.ReadByte))
                                
                                
                            Loop
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If
                        
                    Loop
                Finally
                    If (Not (s1) Is Nothing) Then
                        s1.Close
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close
                    End If
                End Try
            End If
            xs.Add(dsSchema)
            Return type
        End Function
        
        Private Sub PromocaoDataTableDataTable_ColumnChanging(ByVal sender As Object, ByVal e As Global.System.Data.DataColumnChangeEventArgs) Handles Me.ColumnChanging
            
        End Sub
        
        Private Sub PromocaoDataTableDataTable_PromocaoDataTableRowChanging(ByVal sender As Object, ByVal e As PromocaoDataTableRowChangeEvent) Handles Me.PromocaoDataTableRowChanging
            
        End Sub
    End Class
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Partial Public Class DataTable2DataTable
        Inherits Global.System.Data.TypedTableBase(Of DataTable2Row)
        
        Private columnVALOR_VENDA1 As Global.System.Data.DataColumn
        
        Private columnCOD_PRODUTO1 As Global.System.Data.DataColumn
        
        Private columnDSC_PRODUTO1 As Global.System.Data.DataColumn
        
        Private columnCOD_PRODUTO2 As Global.System.Data.DataColumn
        
        Private columnCOD_PRODUTO3 As Global.System.Data.DataColumn
        
        Private columnCOD_PRODUTO4 As Global.System.Data.DataColumn
        
        Private columnCOD_PRODUTO5 As Global.System.Data.DataColumn
        
        Private columnCOD_PRODUTO6 As Global.System.Data.DataColumn
        
        Private columnVALOR_VENDA2 As Global.System.Data.DataColumn
        
        Private columnVALOR_VENDA3 As Global.System.Data.DataColumn
        
        Private columnVALOR_VENDA4 As Global.System.Data.DataColumn
        
        Private columnVALOR_VENDA5 As Global.System.Data.DataColumn
        
        Private columnVALOR_VENDA6 As Global.System.Data.DataColumn
        
        Private columnDSC_PRODUTO2 As Global.System.Data.DataColumn
        
        Private columnDSC_PRODUTO3 As Global.System.Data.DataColumn
        
        Private columnDSC_PRODUTO4 As Global.System.Data.DataColumn
        
        Private columnDSC_PRODUTO5 As Global.System.Data.DataColumn
        
        Private columnDSC_PRODUTO6 As Global.System.Data.DataColumn
        
        Private columnDSC_LOJA As Global.System.Data.DataColumn
        
        Private columnVALOR_INT1 As Global.System.Data.DataColumn
        
        Private columnVALOR_INT2 As Global.System.Data.DataColumn
        
        Private columnVALOR_INT3 As Global.System.Data.DataColumn
        
        Private columnVALOR_INT4 As Global.System.Data.DataColumn
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "DataTable2"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New
            Me.TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VALOR_VENDA1Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnVALOR_VENDA1
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property COD_PRODUTO1Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnCOD_PRODUTO1
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property DSC_PRODUTO1Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnDSC_PRODUTO1
            End Get
        End Property
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event DataTable2RowChanging As DataTable2RowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event DataTable2RowChanged As DataTable2RowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event DataTable2RowDeleting As DataTable2RowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event DataTable2RowDeleted As DataTable2RowChangeEventHandler
        
    End Class
    
End Class
