Option Strict Off
Option Explicit On

Partial Public Class FichaTecnica
    Inherits Global.System.Data.DataSet
    
    Partial Public Class ProdNaoVendidoDataTable
        Inherits Global.System.Data.TypedTableBase(Of ProdNaoVendidoRow)
        
        Private columnCOD_PRODUTO As Global.System.Data.DataColumn
        
        Private columnDSC_PRODUTO As Global.System.Data.DataColumn
        
        Private columnCOD_LINHA_PRODUTO As Global.System.Data.DataColumn
        
        Private columnDSC_LINHA_PRODUTO As Global.System.Data.DataColumn
        
        Private columnQTA_EMBALAGEM As Global.System.Data.DataColumn
        
        Private columnCURVA_RANKQ As Global.System.Data.DataColumn
        
        Private columnCURVA_RANKV As Global.System.Data.DataColumn
        
        Private columnQTA_DEMANDA_CALCULADA As Global.System.Data.DataColumn
        
        Private columnQTA_DEMANDA_INFORMADA As Global.System.Data.DataColumn
        
        Private columnQTA_ESTOQUE_MINIMO As Global.System.Data.DataColumn
        
        Private columnNRO_DIAS_SEM_VENDA As Global.System.Data.DataColumn
        
        Private columnNRO_DIAS_SEM_COMPRAS As Global.System.Data.DataColumn
        
        Private columnDTA_ULTIMA_VENDA As Global.System.Data.DataColumn
        
        Private columnDTA_ULTIMA_COMPRA As Global.System.Data.DataColumn
        
        Private columnQTA_ESTOQUE As Global.System.Data.DataColumn
        
        Private columnNRO_DIAS_VENDA As Global.System.Data.DataColumn
        
        Private columnNRO_DIAS_COMPRA As Global.System.Data.DataColumn
        
        Private columnSTATUS_PRODUTO As Global.System.Data.DataColumn
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event ProdNaoVendidoRowDeleted As ProdNaoVendidoRowChangeEventHandler
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Sub AddProdNaoVendidoRow(ByVal row As ProdNaoVendidoRow)
            Me.Rows.Add(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Function AddProdNaoVendidoRow(ByVal COD_PRODUTO As String, ByVal DSC_PRODUTO As String, ByVal COD_LINHA_PRODUTO As String, ByVal DSC_LINHA_PRODUTO As String, ByVal QTA_EMBALAGEM As String, ByVal CURVA_RANKQ As String, ByVal CURVA_RANKV As String, ByVal QTA_DEMANDA_CALCULADA As String, ByVal QTA_DEMANDA_INFORMADA As String, ByVal QTA_ESTOQUE_MINIMO As String, ByVal NRO_DIAS_SEM_VENDA As String, ByVal NRO_DIAS_SEM_COMPRAS As String, ByVal DTA_ULTIMA_VENDA As String, ByVal DTA_ULTIMA_COMPRA As String, ByVal QTA_ESTOQUE As String, ByVal NRO_DIAS_VENDA As String, ByVal NRO_DIAS_COMPRA As String, ByVal STATUS_PRODUTO As String) As ProdNaoVendidoRow
            Dim rowProdNaoVendidoRow As ProdNaoVendidoRow = CType(Me.NewRow,ProdNaoVendidoRow)
            Dim columnValuesArray() As Object = New Object() {COD_PRODUTO, DSC_PRODUTO, COD_LINHA_PRODUTO, DSC_LINHA_PRODUTO, QTA_EMBALAGEM, CURVA_RANKQ, CURVA_RANKV, QTA_DEMANDA_CALCULADA, QTA_DEMANDA_INFORMADA, QTA_ESTOQUE_MINIMO, NRO_DIAS_SEM_VENDA, NRO_DIAS_SEM_COMPRAS, DTA_ULTIMA_VENDA, DTA_ULTIMA_COMPRA, QTA_ESTOQUE, NRO_DIAS_VENDA, NRO_DIAS_COMPRA, STATUS_PRODUTO}
            rowProdNaoVendidoRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowProdNaoVendidoRow)
            Return rowProdNaoVendidoRow
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As ProdNaoVendidoDataTable = CType(MyBase.Clone,ProdNaoVendidoDataTable)
            cln.InitVars
            Return cln
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New ProdNaoVendidoDataTable()
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnCOD_PRODUTO = MyBase.Columns("COD_PRODUTO")
            Me.columnDSC_PRODUTO = MyBase.Columns("DSC_PRODUTO")
            Me.columnCOD_LINHA_PRODUTO = MyBase.Columns("COD_LINHA_PRODUTO")
            Me.columnDSC_LINHA_PRODUTO = MyBase.Columns("DSC_LINHA_PRODUTO")
            Me.columnQTA_EMBALAGEM = MyBase.Columns("QTA_EMBALAGEM")
            Me.columnCURVA_RANKQ = MyBase.Columns("CURVA_RANKQ")
            Me.columnCURVA_RANKV = MyBase.Columns("CURVA_RANKV")
            Me.columnQTA_DEMANDA_CALCULADA = MyBase.Columns("QTA_DEMANDA_CALCULADA")
            Me.columnQTA_DEMANDA_INFORMADA = MyBase.Columns("QTA_DEMANDA_INFORMADA")
            Me.columnQTA_ESTOQUE_MINIMO = MyBase.Columns("QTA_ESTOQUE_MINIMO")
            Me.columnNRO_DIAS_SEM_VENDA = MyBase.Columns("NRO_DIAS_SEM_VENDA")
            Me.columnNRO_DIAS_SEM_COMPRAS = MyBase.Columns("NRO_DIAS_SEM_COMPRAS")
            Me.columnDTA_ULTIMA_VENDA = MyBase.Columns("DTA_ULTIMA_VENDA")
            Me.columnDTA_ULTIMA_COMPRA = MyBase.Columns("DTA_ULTIMA_COMPRA")
            Me.columnQTA_ESTOQUE = MyBase.Columns("QTA_ESTOQUE")
            Me.columnNRO_DIAS_VENDA = MyBase.Columns("NRO_DIAS_VENDA")
            Me.columnNRO_DIAS_COMPRA = MyBase.Columns("NRO_DIAS_COMPRA")
            Me.columnSTATUS_PRODUTO = MyBase.Columns("STATUS_PRODUTO")
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Private Sub InitClass()
            Me.columnCOD_PRODUTO = New Global.System.Data.DataColumn("COD_PRODUTO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCOD_PRODUTO)
            Me.columnDSC_PRODUTO = New Global.System.Data.DataColumn("DSC_PRODUTO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_PRODUTO)
            Me.columnCOD_LINHA_PRODUTO = New Global.System.Data.DataColumn("COD_LINHA_PRODUTO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCOD_LINHA_PRODUTO)
            Me.columnDSC_LINHA_PRODUTO = New Global.System.Data.DataColumn("DSC_LINHA_PRODUTO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_LINHA_PRODUTO)
            Me.columnQTA_EMBALAGEM = New Global.System.Data.DataColumn("QTA_EMBALAGEM", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnQTA_EMBALAGEM)
            Me.columnCURVA_RANKQ = New Global.System.Data.DataColumn("CURVA_RANKQ", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCURVA_RANKQ)
            Me.columnCURVA_RANKV = New Global.System.Data.DataColumn("CURVA_RANKV", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCURVA_RANKV)
            Me.columnQTA_DEMANDA_CALCULADA = New Global.System.Data.DataColumn("QTA_DEMANDA_CALCULADA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnQTA_DEMANDA_CALCULADA)
            Me.columnQTA_DEMANDA_INFORMADA = New Global.System.Data.DataColumn("QTA_DEMANDA_INFORMADA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnQTA_DEMANDA_INFORMADA)
            Me.columnQTA_ESTOQUE_MINIMO = New Global.System.Data.DataColumn("QTA_ESTOQUE_MINIMO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnQTA_ESTOQUE_MINIMO)
            Me.columnNRO_DIAS_SEM_VENDA = New Global.System.Data.DataColumn("NRO_DIAS_SEM_VENDA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNRO_DIAS_SEM_VENDA)
            Me.columnNRO_DIAS_SEM_COMPRAS = New Global.System.Data.DataColumn("NRO_DIAS_SEM_COMPRAS", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNRO_DIAS_SEM_COMPRAS)
            Me.columnDTA_ULTIMA_VENDA = New Global.System.Data.DataColumn("DTA_ULTIMA_VENDA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDTA_ULTIMA_VENDA)
            Me.columnDTA_ULTIMA_COMPRA = New Global.System.Data.DataColumn("DTA_ULTIMA_COMPRA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDTA_ULTIMA_COMPRA)
            Me.columnQTA_ESTOQUE = New Global.System.Data.DataColumn("QTA_ESTOQUE", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnQTA_ESTOQUE)
            Me.columnNRO_DIAS_VENDA = New Global.System.Data.DataColumn("NRO_DIAS_VENDA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNRO_DIAS_VENDA)
            Me.columnNRO_DIAS_COMPRA = New Global.System.Data.DataColumn("NRO_DIAS_COMPRA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNRO_DIAS_COMPRA)
            Me.columnSTATUS_PRODUTO = New Global.System.Data.DataColumn("STATUS_PRODUTO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSTATUS_PRODUTO)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function NewProdNaoVendidoRow() As ProdNaoVendidoRow
            Return CType(Me.NewRow,ProdNaoVendidoRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New ProdNaoVendidoRow(builder)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(ProdNaoVendidoRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.ProdNaoVendidoRowChangedEvent) Is Nothing) Then
                RaiseEvent ProdNaoVendidoRowChanged(Me, New ProdNaoVendidoRowChangeEvent(CType(e.Row,ProdNaoVendidoRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.ProdNaoVendidoRowChangingEvent) Is Nothing) Then
                RaiseEvent ProdNaoVendidoRowChanging(Me, New ProdNaoVendidoRowChangeEvent(CType(e.Row,ProdNaoVendidoRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.ProdNaoVendidoRowDeletedEvent) Is Nothing) Then
                RaiseEvent ProdNaoVendidoRowDeleted(Me, New ProdNaoVendidoRowChangeEvent(CType(e.Row,ProdNaoVendidoRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.ProdNaoVendidoRowDeletingEvent) Is Nothing) Then
                RaiseEvent ProdNaoVendidoRowDeleting(Me, New ProdNaoVendidoRowChangeEvent(CType(e.Row,ProdNaoVendidoRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub RemoveProdNaoVendidoRow(ByVal row As ProdNaoVendidoRow)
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
            attribute2.FixedValue = "ProdNaoVendidoDataTable"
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
    Partial Public Class PerformaceVdaDataTable
        Inherits Global.System.Data.TypedTableBase(Of PerformaceVdaRow)
        
        Private columnCOD_USUARIO_SISTEMA As Global.System.Data.DataColumn
        
        Private columnDSC_USUARIO_SISTEMA As Global.System.Data.DataColumn
        
        Private columnVLR_ITEM As Global.System.Data.DataColumn
        
        Private columnVLR_LIQUIDO As Global.System.Data.DataColumn
        
        Private columnVLR_PMU As Global.System.Data.DataColumn
        
        Private columnVLR_MARGEM As Global.System.Data.DataColumn
        
        Private columnVLR_COMPRA As Global.System.Data.DataColumn
        
        Private columnVALOR_COMPRA As Global.System.Data.DataColumn
        
        Private columnVALOR_VENDA As Global.System.Data.DataColumn
        
        Private columnVALOR_PMU As Global.System.Data.DataColumn
        
        Private columnVLR_LUCRO As Global.System.Data.DataColumn
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "PerformaceVda"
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
        Public ReadOnly Property COD_USUARIO_SISTEMAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCOD_USUARIO_SISTEMA
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property DSC_USUARIO_SISTEMAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDSC_USUARIO_SISTEMA
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VLR_ITEMColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVLR_ITEM
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VLR_LIQUIDOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVLR_LIQUIDO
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
        Public ReadOnly Property VLR_MARGEMColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVLR_MARGEM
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
        Public ReadOnly Property VALOR_COMPRAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVALOR_COMPRA
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VALOR_VENDAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVALOR_VENDA
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VALOR_PMUColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVALOR_PMU
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VLR_LUCROColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVLR_LUCRO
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
        Public Default ReadOnly Property Item(ByVal index As Integer) As PerformaceVdaRow
            Get
                Return CType(Me.Rows(index),PerformaceVdaRow)
            End Get
        End Property
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event PerformaceVdaRowChanging As PerformaceVdaRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event PerformaceVdaRowChanged As PerformaceVdaRowChangeEventHandler
        
    End Class
    
End Class
