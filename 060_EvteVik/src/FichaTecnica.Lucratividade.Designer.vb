Option Strict Off
Option Explicit On

Partial Public Class FichaTecnica
    Inherits Global.System.Data.DataSet
    
    Partial Public Class LUCRATIVIDADEDataTable
        Inherits Global.System.Data.TypedTableBase(Of LUCRATIVIDADERow)
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event LUCRATIVIDADERowChanged As LUCRATIVIDADERowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event LUCRATIVIDADERowDeleting As LUCRATIVIDADERowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event LUCRATIVIDADERowDeleted As LUCRATIVIDADERowChangeEventHandler
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Sub AddLUCRATIVIDADERow(ByVal row As LUCRATIVIDADERow)
            Me.Rows.Add(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Function AddLUCRATIVIDADERow( _
                    ByVal VLR_VENDA As String,  _
                    ByVal VLR_PMU As String,  _
                    ByVal VLR_LUCRO_BRUTO As String,  _
                    ByVal VLR_DESCONTO As String,  _
                    ByVal VLR_IMPOSTO As String,  _
                    ByVal VLR_COMISSAO As String,  _
                    ByVal VLR_LUCRO_LIQUIDO As String,  _
                    ByVal COD_PRODUTO As String,  _
                    ByVal DSC_PRODUTO As String,  _
                    ByVal DSC_GRUPO_PRODUTO As String,  _
                    ByVal VLR_COMPRA As String,  _
                    ByVal PER_LUCRO As String,  _
                    ByVal QTD_PEDIDO As String) As LUCRATIVIDADERow
            Dim rowLUCRATIVIDADERow As LUCRATIVIDADERow = CType(Me.NewRow,LUCRATIVIDADERow)
            Dim columnValuesArray() As Object = New Object() {VLR_VENDA, VLR_PMU, VLR_LUCRO_BRUTO, VLR_DESCONTO, VLR_IMPOSTO, VLR_COMISSAO, VLR_LUCRO_LIQUIDO, COD_PRODUTO, DSC_PRODUTO, DSC_GRUPO_PRODUTO, VLR_COMPRA, PER_LUCRO, QTD_PEDIDO}
            rowLUCRATIVIDADERow.ItemArray = columnValuesArray
            Me.Rows.Add(rowLUCRATIVIDADERow)
            Return rowLUCRATIVIDADERow
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As LUCRATIVIDADEDataTable = CType(MyBase.Clone,LUCRATIVIDADEDataTable)
            cln.InitVars
            Return cln
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New LUCRATIVIDADEDataTable()
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnVLR_VENDA = MyBase.Columns("VLR_VENDA")
            Me.columnVLR_PMU = MyBase.Columns("VLR_PMU")
            Me.columnVLR_LUCRO_BRUTO = MyBase.Columns("VLR_LUCRO_BRUTO")
            Me.columnVLR_DESCONTO = MyBase.Columns("VLR_DESCONTO")
            Me.columnVLR_IMPOSTO = MyBase.Columns("VLR_IMPOSTO")
            Me.columnVLR_COMISSAO = MyBase.Columns("VLR_COMISSAO")
            Me.columnVLR_LUCRO_LIQUIDO = MyBase.Columns("VLR_LUCRO_LIQUIDO")
            Me.columnCOD_PRODUTO = MyBase.Columns("COD_PRODUTO")
            Me.columnDSC_PRODUTO = MyBase.Columns("DSC_PRODUTO")
            Me.columnDSC_GRUPO_PRODUTO = MyBase.Columns("DSC_GRUPO_PRODUTO")
            Me.columnVLR_COMPRA = MyBase.Columns("VLR_COMPRA")
            Me.columnPER_LUCRO = MyBase.Columns("PER_LUCRO")
            Me.columnQTD_PEDIDO = MyBase.Columns("QTD_PEDIDO")
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Private Sub InitClass()
            Me.columnVLR_VENDA = New Global.System.Data.DataColumn("VLR_VENDA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVLR_VENDA)
            Me.columnVLR_PMU = New Global.System.Data.DataColumn("VLR_PMU", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVLR_PMU)
            Me.columnVLR_LUCRO_BRUTO = New Global.System.Data.DataColumn("VLR_LUCRO_BRUTO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVLR_LUCRO_BRUTO)
            Me.columnVLR_DESCONTO = New Global.System.Data.DataColumn("VLR_DESCONTO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVLR_DESCONTO)
            Me.columnVLR_IMPOSTO = New Global.System.Data.DataColumn("VLR_IMPOSTO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVLR_IMPOSTO)
            Me.columnVLR_COMISSAO = New Global.System.Data.DataColumn("VLR_COMISSAO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVLR_COMISSAO)
            Me.columnVLR_LUCRO_LIQUIDO = New Global.System.Data.DataColumn("VLR_LUCRO_LIQUIDO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVLR_LUCRO_LIQUIDO)
            Me.columnCOD_PRODUTO = New Global.System.Data.DataColumn("COD_PRODUTO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCOD_PRODUTO)
            Me.columnDSC_PRODUTO = New Global.System.Data.DataColumn("DSC_PRODUTO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_PRODUTO)
            Me.columnDSC_GRUPO_PRODUTO = New Global.System.Data.DataColumn("DSC_GRUPO_PRODUTO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_GRUPO_PRODUTO)
            Me.columnVLR_COMPRA = New Global.System.Data.DataColumn("VLR_COMPRA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVLR_COMPRA)
            Me.columnPER_LUCRO = New Global.System.Data.DataColumn("PER_LUCRO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnPER_LUCRO)
            Me.columnQTD_PEDIDO = New Global.System.Data.DataColumn("QTD_PEDIDO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnQTD_PEDIDO)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function NewLUCRATIVIDADERow() As LUCRATIVIDADERow
            Return CType(Me.NewRow,LUCRATIVIDADERow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New LUCRATIVIDADERow(builder)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(LUCRATIVIDADERow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.LUCRATIVIDADERowChangedEvent) Is Nothing) Then
                RaiseEvent LUCRATIVIDADERowChanged(Me, New LUCRATIVIDADERowChangeEvent(CType(e.Row,LUCRATIVIDADERow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.LUCRATIVIDADERowChangingEvent) Is Nothing) Then
                RaiseEvent LUCRATIVIDADERowChanging(Me, New LUCRATIVIDADERowChangeEvent(CType(e.Row,LUCRATIVIDADERow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.LUCRATIVIDADERowDeletedEvent) Is Nothing) Then
                RaiseEvent LUCRATIVIDADERowDeleted(Me, New LUCRATIVIDADERowChangeEvent(CType(e.Row,LUCRATIVIDADERow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.LUCRATIVIDADERowDeletingEvent) Is Nothing) Then
                RaiseEvent LUCRATIVIDADERowDeleting(Me, New LUCRATIVIDADERowChangeEvent(CType(e.Row,LUCRATIVIDADERow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub RemoveLUCRATIVIDADERow(ByVal row As LUCRATIVIDADERow)
            Me.Rows.Remove(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
            Dim ds As FichaTecnica = New FichaTecnica()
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
            attribute2.FixedValue = "LUCRATIVIDADEDataTable"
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
    End Class
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Partial Public Class EstoqueDataTable
        Inherits Global.System.Data.TypedTableBase(Of EstoqueRow)
        
        Private columnCOD_LOJA As Global.System.Data.DataColumn
        
        Private columnCOD_PRODUTO As Global.System.Data.DataColumn
        
        Private columnDSC_PRODUTO As Global.System.Data.DataColumn
        
        Private columnDSC_LOJA As Global.System.Data.DataColumn
        
        Private columnQTD_EMBALAGEM As Global.System.Data.DataColumn
        
        Private columnQTD_ESTOQUE_LOCAL As Global.System.Data.DataColumn
        
        Private columnQTD_ESTOQUE_ONLINE As Global.System.Data.DataColumn
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "Estoque"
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
        Public ReadOnly Property COD_LOJAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCOD_LOJA
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property COD_PRODUTOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCOD_PRODUTO
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property DSC_PRODUTOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDSC_PRODUTO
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
        Public ReadOnly Property QTD_EMBALAGEMColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnQTD_EMBALAGEM
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property QTD_ESTOQUE_LOCALColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnQTD_ESTOQUE_LOCAL
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property QTD_ESTOQUE_ONLINEColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnQTD_ESTOQUE_ONLINE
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
        Public Default ReadOnly Property Item(ByVal index As Integer) As EstoqueRow
            Get
                Return CType(Me.Rows(index),EstoqueRow)
            End Get
        End Property
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event EstoqueRowChanging As EstoqueRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event EstoqueRowChanged As EstoqueRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event EstoqueRowDeleting As EstoqueRowChangeEventHandler
        
    End Class
    
End Class
