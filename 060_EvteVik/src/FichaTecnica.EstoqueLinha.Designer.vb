Partial Public Class FichaTecnica
    Inherits Global.System.Data.DataSet
    
    Partial Public Class EstoqueLinhaDataTable
        Inherits Global.System.Data.TypedTableBase(Of EstoqueLinhaRow)
        
        Private columnDSC_LOJA As Global.System.Data.DataColumn
        
        Private columnDSC_LINHA_PRODUTO As Global.System.Data.DataColumn
        
        Private columnQTA_ESTOQUE As Global.System.Data.DataColumn
        
        Private columnVALOR_COMPRA As Global.System.Data.DataColumn
        
        Private columnVALOR_PMU As Global.System.Data.DataColumn
        
        Private columnVENDAS As Global.System.Data.DataColumn
        
        Private columnDIAS As Global.System.Data.DataColumn
        
        Private columnTotal As Global.System.Data.DataColumn
        
        Private columnVALOR_VENDA As Global.System.Data.DataColumn
        
        Private columnQTD_ITENS As Global.System.Data.DataColumn
        
        Private columnCURVA_ABCQ As Global.System.Data.DataColumn
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event EstoqueLinhaRowChanging As EstoqueLinhaRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event EstoqueLinhaRowChanged As EstoqueLinhaRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event EstoqueLinhaRowDeleting As EstoqueLinhaRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event EstoqueLinhaRowDeleted As EstoqueLinhaRowChangeEventHandler
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Sub AddEstoqueLinhaRow(ByVal row As EstoqueLinhaRow)
            Me.Rows.Add(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Function AddEstoqueLinhaRow( _
                    ByVal DSC_LOJA As String,  _
                    ByVal DSC_LINHA_PRODUTO As String,  _
                    ByVal QTA_ESTOQUE As Decimal,  _
                    ByVal VALOR_COMPRA As Decimal,  _
                    ByVal VALOR_PMU As Decimal,  _
                    ByVal VENDAS As Decimal,  _
                    ByVal DIAS As Decimal,  _
                    ByVal Total As Decimal,  _
                    ByVal VALOR_VENDA As String,  _
                    ByVal QTD_ITENS As String,  _
                    ByVal CURVA_ABCQ As String) As EstoqueLinhaRow
            Dim rowEstoqueLinhaRow As EstoqueLinhaRow = CType(Me.NewRow,EstoqueLinhaRow)
            Dim columnValuesArray() As Object = New Object() {DSC_LOJA, DSC_LINHA_PRODUTO, QTA_ESTOQUE, VALOR_COMPRA, VALOR_PMU, VENDAS, DIAS, Total, VALOR_VENDA, QTD_ITENS, CURVA_ABCQ}
            rowEstoqueLinhaRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowEstoqueLinhaRow)
            Return rowEstoqueLinhaRow
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As EstoqueLinhaDataTable = CType(MyBase.Clone,EstoqueLinhaDataTable)
            cln.InitVars
            Return cln
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New EstoqueLinhaDataTable()
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnDSC_LOJA = MyBase.Columns("DSC_LOJA")
            Me.columnDSC_LINHA_PRODUTO = MyBase.Columns("DSC_LINHA_PRODUTO")
            Me.columnQTA_ESTOQUE = MyBase.Columns("QTA_ESTOQUE")
            Me.columnVALOR_COMPRA = MyBase.Columns("VALOR_COMPRA")
            Me.columnVALOR_PMU = MyBase.Columns("VALOR_PMU")
            Me.columnVENDAS = MyBase.Columns("VENDAS")
            Me.columnDIAS = MyBase.Columns("DIAS")
            Me.columnTotal = MyBase.Columns("Total")
            Me.columnVALOR_VENDA = MyBase.Columns("VALOR_VENDA")
            Me.columnQTD_ITENS = MyBase.Columns("QTD_ITENS")
            Me.columnCURVA_ABCQ = MyBase.Columns("CURVA_ABCQ")
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Private Sub InitClass()
            Me.columnDSC_LOJA = New Global.System.Data.DataColumn("DSC_LOJA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_LOJA)
            Me.columnDSC_LINHA_PRODUTO = New Global.System.Data.DataColumn("DSC_LINHA_PRODUTO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_LINHA_PRODUTO)
            Me.columnQTA_ESTOQUE = New Global.System.Data.DataColumn("QTA_ESTOQUE", GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnQTA_ESTOQUE)
            Me.columnVALOR_COMPRA = New Global.System.Data.DataColumn("VALOR_COMPRA", GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVALOR_COMPRA)
            Me.columnVALOR_PMU = New Global.System.Data.DataColumn("VALOR_PMU", GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVALOR_PMU)
            Me.columnVENDAS = New Global.System.Data.DataColumn("VENDAS", GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVENDAS)
            Me.columnDIAS = New Global.System.Data.DataColumn("DIAS", GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDIAS)
            Me.columnTotal = New Global.System.Data.DataColumn("Total", GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTotal)
            Me.columnVALOR_VENDA = New Global.System.Data.DataColumn("VALOR_VENDA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVALOR_VENDA)
            Me.columnQTD_ITENS = New Global.System.Data.DataColumn("QTD_ITENS", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnQTD_ITENS)
            Me.columnCURVA_ABCQ = New Global.System.Data.DataColumn("CURVA_ABCQ", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCURVA_ABCQ)
            Me.columnDSC_LOJA.MaxLength = 100
            Me.columnDSC_LINHA_PRODUTO.ReadOnly = true
            Me.columnDSC_LINHA_PRODUTO.MaxLength = 40
            Me.columnQTA_ESTOQUE.ReadOnly = true
            Me.columnVALOR_COMPRA.ReadOnly = true
            Me.columnVALOR_PMU.ReadOnly = true
            Me.columnVENDAS.ReadOnly = true
            Me.columnDIAS.ReadOnly = true
            Me.columnTotal.ReadOnly = true
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function NewEstoqueLinhaRow() As EstoqueLinhaRow
            Return CType(Me.NewRow,EstoqueLinhaRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New EstoqueLinhaRow(builder)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(EstoqueLinhaRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent EstoqueLinhaRowChanged(Me, New EstoqueLinhaRowChangeEvent(CType(e.Row,EstoqueLinhaRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent EstoqueLinhaRowChanging(Me, New EstoqueLinhaRowChangeEvent(CType(e.Row,EstoqueLinhaRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent EstoqueLinhaRowDeleted(Me, New EstoqueLinhaRowChangeEvent(CType(e.Row,EstoqueLinhaRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent EstoqueLinhaRowDeleting(Me, New EstoqueLinhaRowChangeEvent(CType(e.Row,EstoqueLinhaRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub RemoveEstoqueLinhaRow(ByVal row As EstoqueLinhaRow)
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
            attribute2.FixedValue = "EstoqueLinhaDataTable"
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
    Partial Public Class LUCRATIVIDADEDataTable
        Inherits Global.System.Data.TypedTableBase(Of LUCRATIVIDADERow)
        
        Private columnVLR_VENDA As Global.System.Data.DataColumn
        
        Private columnVLR_PMU As Global.System.Data.DataColumn
        
        Private columnVLR_LUCRO_BRUTO As Global.System.Data.DataColumn
        
        Private columnVLR_DESCONTO As Global.System.Data.DataColumn
        
        Private columnVLR_IMPOSTO As Global.System.Data.DataColumn
        
        Private columnVLR_COMISSAO As Global.System.Data.DataColumn
        
        Private columnVLR_LUCRO_LIQUIDO As Global.System.Data.DataColumn
        
        Private columnCOD_PRODUTO As Global.System.Data.DataColumn
        
        Private columnDSC_PRODUTO As Global.System.Data.DataColumn
        
        Private columnDSC_GRUPO_PRODUTO As Global.System.Data.DataColumn
        
        Private columnVLR_COMPRA As Global.System.Data.DataColumn
        
        Private columnPER_LUCRO As Global.System.Data.DataColumn
        
        Private columnQTD_PEDIDO As Global.System.Data.DataColumn
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "LUCRATIVIDADE"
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
        Public ReadOnly Property VLR_VENDAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVLR_VENDA
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VLR_PMUColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVLR_PMU
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VLR_LUCRO_BRUTOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVLR_LUCRO_BRUTO
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VLR_DESCONTOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVLR_DESCONTO
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VLR_IMPOSTOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVLR_IMPOSTO
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VLR_COMISSAOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVLR_COMISSAO
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VLR_LUCRO_LIQUIDOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVLR_LUCRO_LIQUIDO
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
        Public ReadOnly Property DSC_GRUPO_PRODUTOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDSC_GRUPO_PRODUTO
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VLR_COMPRAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVLR_COMPRA
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property PER_LUCROColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnPER_LUCRO
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property QTD_PEDIDOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnQTD_PEDIDO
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
        Public Default ReadOnly Property Item(ByVal index As Integer) As LUCRATIVIDADERow
            Get
                Return CType(Me.Rows(index),LUCRATIVIDADERow)
            End Get
        End Property
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event LUCRATIVIDADERowChanging As LUCRATIVIDADERowChangeEventHandler
        
    End Class
    
End Class
