Partial Public Class Etq031DataSet
    Inherits Global.System.Data.DataSet
    
    Partial Public Class DataTable2DataTable
        Inherits Global.System.Data.TypedTableBase(Of DataTable2Row)
        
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
            attribute2.FixedValue = "DataTable2DataTable"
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
        
        Private Sub DataTable2DataTable_ColumnChanging(ByVal sender As Object, ByVal e As Global.System.Data.DataColumnChangeEventArgs) Handles Me.ColumnChanging
            If (e.Column.ColumnName = Me.VALOR_INT1Column.ColumnName) Then
            End If
            
        End Sub
        
    End Class
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Partial Public Class DataTable3DataTable
        Inherits Global.System.Data.TypedTableBase(Of DataTable3Row)
        
        Private columnDSC_LOJA As Global.System.Data.DataColumn
        
        Private columnVALOR_VENDA2 As Global.System.Data.DataColumn
        
        Private columnCOD_PRODUTO2 As Global.System.Data.DataColumn
        
        Private columnDSC_PRODUTO2 As Global.System.Data.DataColumn
        
        Private columnVALOR_VENDA3 As Global.System.Data.DataColumn
        
        Private columnCOD_PRODUTO3 As Global.System.Data.DataColumn
        
        Private columnDSC_PRODUTO3 As Global.System.Data.DataColumn
        
        Private columnVALOR_VENDA4 As Global.System.Data.DataColumn
        
        Private columnCOD_PRODUTO4 As Global.System.Data.DataColumn
        
        Private columnDSC_PRODUTO4 As Global.System.Data.DataColumn
        
        Private columnCOD_PRODUTO1 As Global.System.Data.DataColumn
        
        Private columnDSC_PRODUTO1 As Global.System.Data.DataColumn
        
        Private columnVALOR_VENDA1 As Global.System.Data.DataColumn
        
        Private columnCOD_PRODUTO5 As Global.System.Data.DataColumn
        
        Private columnDSC_PRODUTO5 As Global.System.Data.DataColumn
        
        Private columnVALOR_VENDA5 As Global.System.Data.DataColumn
        
        Private columnCOD_PRODUTO6 As Global.System.Data.DataColumn
        
        Private columnDSC_PRODUTO6 As Global.System.Data.DataColumn
        
        Private columnVALOR_VENDA6 As Global.System.Data.DataColumn
        
        Private columnCOD_PRODUTO7 As Global.System.Data.DataColumn
        
        Private columnDSC_PRODUTO7 As Global.System.Data.DataColumn
        
        Private columnVALOR_VENDA7 As Global.System.Data.DataColumn
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "DataTable3"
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
        Public ReadOnly Property DSC_LOJAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDSC_LOJA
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
        Public ReadOnly Property COD_PRODUTO2Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnCOD_PRODUTO2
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
        Public ReadOnly Property VALOR_VENDA3Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnVALOR_VENDA3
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
        Public ReadOnly Property DSC_PRODUTO3Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnDSC_PRODUTO3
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
        Public ReadOnly Property COD_PRODUTO4Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnCOD_PRODUTO4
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
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VALOR_VENDA1Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnVALOR_VENDA1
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
        Public ReadOnly Property DSC_PRODUTO5Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnDSC_PRODUTO5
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
        Public ReadOnly Property COD_PRODUTO6Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnCOD_PRODUTO6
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
        Public ReadOnly Property VALOR_VENDA6Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnVALOR_VENDA6
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property COD_PRODUTO7Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnCOD_PRODUTO7
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property DSC_PRODUTO7Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnDSC_PRODUTO7
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VALOR_VENDA7Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnVALOR_VENDA7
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
        Public Default ReadOnly Property Item(ByVal index As Integer) As DataTable3Row
            Get
                Return CType(Me.Rows(index),DataTable3Row)
            End Get
        End Property
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event DataTable3RowChanging As DataTable3RowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event DataTable3RowChanged As DataTable3RowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event DataTable3RowDeleting As DataTable3RowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event DataTable3RowDeleted As DataTable3RowChangeEventHandler
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Sub AddDataTable3Row(ByVal row As DataTable3Row)
            Me.Rows.Add(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Function AddDataTable3Row(ByVal DSC_LOJA As String, ByVal VALOR_VENDA2 As String, ByVal COD_PRODUTO2 As String, ByVal DSC_PRODUTO2 As String, ByVal VALOR_VENDA3 As String, ByVal COD_PRODUTO3 As String, ByVal DSC_PRODUTO3 As String, ByVal VALOR_VENDA4 As String, ByVal COD_PRODUTO4 As String, ByVal DSC_PRODUTO4 As String, ByVal COD_PRODUTO1 As String, ByVal DSC_PRODUTO1 As String, ByVal VALOR_VENDA1 As String, ByVal COD_PRODUTO5 As String, ByVal DSC_PRODUTO5 As String, ByVal VALOR_VENDA5 As String, ByVal COD_PRODUTO6 As String, ByVal DSC_PRODUTO6 As String, ByVal VALOR_VENDA6 As String, ByVal COD_PRODUTO7 As String, ByVal DSC_PRODUTO7 As String, ByVal VALOR_VENDA7 As String) As DataTable3Row
            Dim rowDataTable3Row As DataTable3Row = CType(Me.NewRow,DataTable3Row)
            Dim columnValuesArray() As Object = New Object() {DSC_LOJA, VALOR_VENDA2, COD_PRODUTO2, DSC_PRODUTO2, VALOR_VENDA3, COD_PRODUTO3, DSC_PRODUTO3, VALOR_VENDA4, COD_PRODUTO4, DSC_PRODUTO4, COD_PRODUTO1, DSC_PRODUTO1, VALOR_VENDA1, COD_PRODUTO5, DSC_PRODUTO5, VALOR_VENDA5, COD_PRODUTO6, DSC_PRODUTO6, VALOR_VENDA6, COD_PRODUTO7, DSC_PRODUTO7, VALOR_VENDA7}
            rowDataTable3Row.ItemArray = columnValuesArray
            Me.Rows.Add(rowDataTable3Row)
            Return rowDataTable3Row
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As DataTable3DataTable = CType(MyBase.Clone,DataTable3DataTable)
            cln.InitVars
            Return cln
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New DataTable3DataTable()
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnDSC_LOJA = MyBase.Columns("DSC_LOJA")
            Me.columnVALOR_VENDA2 = MyBase.Columns("VALOR_VENDA2")
            Me.columnCOD_PRODUTO2 = MyBase.Columns("COD_PRODUTO2")
            Me.columnDSC_PRODUTO2 = MyBase.Columns("DSC_PRODUTO2")
            Me.columnVALOR_VENDA3 = MyBase.Columns("VALOR_VENDA3")
            Me.columnCOD_PRODUTO3 = MyBase.Columns("COD_PRODUTO3")
            Me.columnDSC_PRODUTO3 = MyBase.Columns("DSC_PRODUTO3")
            Me.columnVALOR_VENDA4 = MyBase.Columns("VALOR_VENDA4")
            Me.columnCOD_PRODUTO4 = MyBase.Columns("COD_PRODUTO4")
            Me.columnDSC_PRODUTO4 = MyBase.Columns("DSC_PRODUTO4")
            Me.columnCOD_PRODUTO1 = MyBase.Columns("COD_PRODUTO1")
            Me.columnDSC_PRODUTO1 = MyBase.Columns("DSC_PRODUTO1")
            Me.columnVALOR_VENDA1 = MyBase.Columns("VALOR_VENDA1")
            Me.columnCOD_PRODUTO5 = MyBase.Columns("COD_PRODUTO5")
            Me.columnDSC_PRODUTO5 = MyBase.Columns("DSC_PRODUTO5")
            Me.columnVALOR_VENDA5 = MyBase.Columns("VALOR_VENDA5")
            Me.columnCOD_PRODUTO6 = MyBase.Columns("COD_PRODUTO6")
            Me.columnDSC_PRODUTO6 = MyBase.Columns("DSC_PRODUTO6")
            Me.columnVALOR_VENDA6 = MyBase.Columns("VALOR_VENDA6")
            Me.columnCOD_PRODUTO7 = MyBase.Columns("COD_PRODUTO7")
            Me.columnDSC_PRODUTO7 = MyBase.Columns("DSC_PRODUTO7")
            Me.columnVALOR_VENDA7 = MyBase.Columns("VALOR_VENDA7")
        End Sub
        
    End Class
    
End Class
