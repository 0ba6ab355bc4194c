Option Strict Off
Option Explicit On

'''<summary>
'''Represents a strongly typed in-memory cache of data.
'''</summary>
<Global.System.Serializable(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.ComponentModel.ToolboxItem(true),  _
 Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema"),  _
 Global.System.Xml.Serialization.XmlRootAttribute("FichaTecnica"),  _
 Global.System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")>  _
Partial Public Class FichaTecnica
    Inherits Global.System.Data.DataSet
    
    Private tableFichaTecnica As FichaTecnicaDataTable
    
    Private tableMAIORVDA As MAIORVDADataTable
    
    Private tablePAGAMENTO As PAGAMENTODataTable
    
    Private tabletbDemonstrativo As tbDemonstrativoDataTable
    
    Private tableTB_CURVA As TB_CURVADataTable
    
    Private tableEstoqueLinha As EstoqueLinhaDataTable
    
    Private tableLUCRATIVIDADE As LUCRATIVIDADEDataTable
    
    Private tableEstoque As EstoqueDataTable
    
    Private tableProdNaoVendido As ProdNaoVendidoDataTable
    
    Private tablePerformaceVda As PerformaceVdaDataTable
    
    Private tableAlteracaoPreco As AlteracaoPrecoDataTable
    
    Private _schemaSerializationMode As Global.System.Data.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Sub New()
        MyBase.New
        Me.BeginInit
        Me.InitClass
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context, false)
        If (Me.IsBinarySerialized(info, context) = true) Then
            Me.InitVars(false)
            Dim schemaChangedHandler1 As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)),String)
        If (Me.DetermineSchemaSerializationMode(info, context) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("FichaTecnica")) Is Nothing) Then
                MyBase.Tables.Add(New FichaTecnicaDataTable(ds.Tables("FichaTecnica")))
            End If
            If (Not (ds.Tables("MAIORVDA")) Is Nothing) Then
                MyBase.Tables.Add(New MAIORVDADataTable(ds.Tables("MAIORVDA")))
            End If
            If (Not (ds.Tables("PAGAMENTO")) Is Nothing) Then
                MyBase.Tables.Add(New PAGAMENTODataTable(ds.Tables("PAGAMENTO")))
            End If
            If (Not (ds.Tables("tbDemonstrativo")) Is Nothing) Then
                MyBase.Tables.Add(New tbDemonstrativoDataTable(ds.Tables("tbDemonstrativo")))
            End If
            If (Not (ds.Tables("TB_CURVA")) Is Nothing) Then
                MyBase.Tables.Add(New TB_CURVADataTable(ds.Tables("TB_CURVA")))
            End If
            If (Not (ds.Tables("EstoqueLinha")) Is Nothing) Then
                MyBase.Tables.Add(New EstoqueLinhaDataTable(ds.Tables("EstoqueLinha")))
            End If
            If (Not (ds.Tables("LUCRATIVIDADE")) Is Nothing) Then
                MyBase.Tables.Add(New LUCRATIVIDADEDataTable(ds.Tables("LUCRATIVIDADE")))
            End If
            If (Not (ds.Tables("Estoque")) Is Nothing) Then
                MyBase.Tables.Add(New EstoqueDataTable(ds.Tables("Estoque")))
            End If
            If (Not (ds.Tables("ProdNaoVendido")) Is Nothing) Then
                MyBase.Tables.Add(New ProdNaoVendidoDataTable(ds.Tables("ProdNaoVendido")))
            End If
            If (Not (ds.Tables("PerformaceVda")) Is Nothing) Then
                MyBase.Tables.Add(New PerformaceVdaDataTable(ds.Tables("PerformaceVda")))
            End If
            If (Not (ds.Tables("AlteracaoPreco")) Is Nothing) Then
                MyBase.Tables.Add(New AlteracaoPrecoDataTable(ds.Tables("AlteracaoPreco")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            Me.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
        End If
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property _FichaTecnica() As FichaTecnicaDataTable
        Get
            Return Me.tableFichaTecnica
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property MAIORVDA() As MAIORVDADataTable
        Get
            Return Me.tableMAIORVDA
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property PAGAMENTO() As PAGAMENTODataTable
        Get
            Return Me.tablePAGAMENTO
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property tbDemonstrativo() As tbDemonstrativoDataTable
        Get
            Return Me.tabletbDemonstrativo
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property TB_CURVA() As TB_CURVADataTable
        Get
            Return Me.tableTB_CURVA
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property EstoqueLinha() As EstoqueLinhaDataTable
        Get
            Return Me.tableEstoqueLinha
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property LUCRATIVIDADE() As LUCRATIVIDADEDataTable
        Get
            Return Me.tableLUCRATIVIDADE
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Estoque() As EstoqueDataTable
        Get
            Return Me.tableEstoque
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property ProdNaoVendido() As ProdNaoVendidoDataTable
        Get
            Return Me.tableProdNaoVendido
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property PerformaceVda() As PerformaceVdaDataTable
        Get
            Return Me.tablePerformaceVda
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property AlteracaoPreco() As AlteracaoPrecoDataTable
        Get
            Return Me.tableAlteracaoPreco
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.BrowsableAttribute(true),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Visible)>  _
    Public Overrides Property SchemaSerializationMode() As Global.System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set
            Me._schemaSerializationMode = value
        End Set
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Tables() As Global.System.Data.DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Relations() As Global.System.Data.DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit
        Me.InitClass
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Overrides Function Clone() As Global.System.Data.DataSet
        Dim cln As FichaTecnica = CType(MyBase.Clone,FichaTecnica)
        cln.InitVars
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As Global.System.Xml.XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Me.Reset
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("FichaTecnica")) Is Nothing) Then
                MyBase.Tables.Add(New FichaTecnicaDataTable(ds.Tables("FichaTecnica")))
            End If
            If (Not (ds.Tables("MAIORVDA")) Is Nothing) Then
                MyBase.Tables.Add(New MAIORVDADataTable(ds.Tables("MAIORVDA")))
            End If
            If (Not (ds.Tables("PAGAMENTO")) Is Nothing) Then
                MyBase.Tables.Add(New PAGAMENTODataTable(ds.Tables("PAGAMENTO")))
            End If
            If (Not (ds.Tables("tbDemonstrativo")) Is Nothing) Then
                MyBase.Tables.Add(New tbDemonstrativoDataTable(ds.Tables("tbDemonstrativo")))
            End If
            If (Not (ds.Tables("TB_CURVA")) Is Nothing) Then
                MyBase.Tables.Add(New TB_CURVADataTable(ds.Tables("TB_CURVA")))
            End If
            If (Not (ds.Tables("EstoqueLinha")) Is Nothing) Then
                MyBase.Tables.Add(New EstoqueLinhaDataTable(ds.Tables("EstoqueLinha")))
            End If
            If (Not (ds.Tables("LUCRATIVIDADE")) Is Nothing) Then
                MyBase.Tables.Add(New LUCRATIVIDADEDataTable(ds.Tables("LUCRATIVIDADE")))
            End If
            If (Not (ds.Tables("Estoque")) Is Nothing) Then
                MyBase.Tables.Add(New EstoqueDataTable(ds.Tables("Estoque")))
            End If
            If (Not (ds.Tables("ProdNaoVendido")) Is Nothing) Then
                MyBase.Tables.Add(New ProdNaoVendidoDataTable(ds.Tables("ProdNaoVendido")))
            End If
            If (Not (ds.Tables("PerformaceVda")) Is Nothing) Then
                MyBase.Tables.Add(New PerformaceVdaDataTable(ds.Tables("PerformaceVda")))
            End If
            If (Not (ds.Tables("AlteracaoPreco")) Is Nothing) Then
                MyBase.Tables.Add(New AlteracaoPrecoDataTable(ds.Tables("AlteracaoPreco")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            Me.ReadXml(reader)
            Me.InitVars
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Function GetSchemaSerializable() As Global.System.Xml.Schema.XmlSchema
        Dim stream As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
        Me.WriteXmlSchema(New Global.System.Xml.XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return Global.System.Xml.Schema.XmlSchema.Read(New Global.System.Xml.XmlTextReader(stream), Nothing)
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Friend Overloads Sub InitVars()
        Me.InitVars(true)
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        Me.tableFichaTecnica = CType(MyBase.Tables("FichaTecnica"),FichaTecnicaDataTable)
        If (initTable = true) Then
            If (Not (Me.tableFichaTecnica) Is Nothing) Then
                Me.tableFichaTecnica.InitVars
            End If
        End If
        Me.tableMAIORVDA = CType(MyBase.Tables("MAIORVDA"),MAIORVDADataTable)
        If (initTable = true) Then
            If (Not (Me.tableMAIORVDA) Is Nothing) Then
                Me.tableMAIORVDA.InitVars
            End If
        End If
        Me.tablePAGAMENTO = CType(MyBase.Tables("PAGAMENTO"),PAGAMENTODataTable)
        If (initTable = true) Then
            If (Not (Me.tablePAGAMENTO) Is Nothing) Then
                Me.tablePAGAMENTO.InitVars
            End If
        End If
        Me.tabletbDemonstrativo = CType(MyBase.Tables("tbDemonstrativo"),tbDemonstrativoDataTable)
        If (initTable = true) Then
            If (Not (Me.tabletbDemonstrativo) Is Nothing) Then
                Me.tabletbDemonstrativo.InitVars
            End If
        End If
        Me.tableTB_CURVA = CType(MyBase.Tables("TB_CURVA"),TB_CURVADataTable)
        If (initTable = true) Then
            If (Not (Me.tableTB_CURVA) Is Nothing) Then
                Me.tableTB_CURVA.InitVars
            End If
        End If
        Me.tableEstoqueLinha = CType(MyBase.Tables("EstoqueLinha"),EstoqueLinhaDataTable)
        If (initTable = true) Then
            If (Not (Me.tableEstoqueLinha) Is Nothing) Then
                Me.tableEstoqueLinha.InitVars
            End If
        End If
        Me.tableLUCRATIVIDADE = CType(MyBase.Tables("LUCRATIVIDADE"),LUCRATIVIDADEDataTable)
        If (initTable = true) Then
            If (Not (Me.tableLUCRATIVIDADE) Is Nothing) Then
                Me.tableLUCRATIVIDADE.InitVars
            End If
        End If
        Me.tableEstoque = CType(MyBase.Tables("Estoque"),EstoqueDataTable)
        If (initTable = true) Then
            If (Not (Me.tableEstoque) Is Nothing) Then
                Me.tableEstoque.InitVars
            End If
        End If
        Me.tableProdNaoVendido = CType(MyBase.Tables("ProdNaoVendido"),ProdNaoVendidoDataTable)
        If (initTable = true) Then
            If (Not (Me.tableProdNaoVendido) Is Nothing) Then
                Me.tableProdNaoVendido.InitVars
            End If
        End If
        Me.tablePerformaceVda = CType(MyBase.Tables("PerformaceVda"),PerformaceVdaDataTable)
        If (initTable = true) Then
            If (Not (Me.tablePerformaceVda) Is Nothing) Then
                Me.tablePerformaceVda.InitVars
            End If
        End If
        Me.tableAlteracaoPreco = CType(MyBase.Tables("AlteracaoPreco"),AlteracaoPrecoDataTable)
        If (initTable = true) Then
            If (Not (Me.tableAlteracaoPreco) Is Nothing) Then
                Me.tableAlteracaoPreco.InitVars
            End If
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Sub InitClass()
        Me.DataSetName = "FichaTecnica"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/FichaTecnica.xsd"
        Me.EnforceConstraints = true
        Me.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
        Me.tableFichaTecnica = New FichaTecnicaDataTable()
        MyBase.Tables.Add(Me.tableFichaTecnica)
        Me.tableMAIORVDA = New MAIORVDADataTable()
        MyBase.Tables.Add(Me.tableMAIORVDA)
        Me.tablePAGAMENTO = New PAGAMENTODataTable()
        MyBase.Tables.Add(Me.tablePAGAMENTO)
        Me.tabletbDemonstrativo = New tbDemonstrativoDataTable()
        MyBase.Tables.Add(Me.tabletbDemonstrativo)
        Me.tableTB_CURVA = New TB_CURVADataTable()
        MyBase.Tables.Add(Me.tableTB_CURVA)
        Me.tableEstoqueLinha = New EstoqueLinhaDataTable()
        MyBase.Tables.Add(Me.tableEstoqueLinha)
        Me.tableLUCRATIVIDADE = New LUCRATIVIDADEDataTable()
        MyBase.Tables.Add(Me.tableLUCRATIVIDADE)
        Me.tableEstoque = New EstoqueDataTable()
        MyBase.Tables.Add(Me.tableEstoque)
        Me.tableProdNaoVendido = New ProdNaoVendidoDataTable()
        MyBase.Tables.Add(Me.tableProdNaoVendido)
        Me.tablePerformaceVda = New PerformaceVdaDataTable()
        MyBase.Tables.Add(Me.tablePerformaceVda)
        Me.tableAlteracaoPreco = New AlteracaoPrecoDataTable()
        MyBase.Tables.Add(Me.tableAlteracaoPreco)
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerialize_FichaTecnica() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeMAIORVDA() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializePAGAMENTO() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializetbDemonstrativo() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeTB_CURVA() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeEstoqueLinha() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeLUCRATIVIDADE() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeEstoque() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeProdNaoVendido() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializePerformaceVda() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeAlteracaoPreco() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CollectionChangeEventArgs)
        If (e.Action = Global.System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
        Dim ds As FichaTecnica = New FichaTecnica()
        Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
        Dim any As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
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
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Partial Public Class FichaTecnicaDataTable
        Inherits Global.System.Data.TypedTableBase(Of FichaTecnicaRow)
        
        Private columnCOD_LOJA As Global.System.Data.DataColumn
        
        Private columnDSC_LOJA As Global.System.Data.DataColumn
        
        Private columnCOD_LINHA As Global.System.Data.DataColumn
        
        Private columnDSC_LINHA As Global.System.Data.DataColumn
        
        Private columnQTD_VENDA As Global.System.Data.DataColumn
        
        Private columnVAL_VENDA As Global.System.Data.DataColumn
        
        Private columnVAL_DESC As Global.System.Data.DataColumn
        
        Private columnVAL_LIQUIDO As Global.System.Data.DataColumn
        
        Private columnVAL_META_LINHA As Global.System.Data.DataColumn
        
        Private columnVAL_DEV As Global.System.Data.DataColumn
        
        Private columnQTD_VENDA1 As Global.System.Data.DataColumn
        
        Private columnVAL_META_USU As Global.System.Data.DataColumn
        
        Private columnDSC_USUARIO_SISTEMA As Global.System.Data.DataColumn
        
        Private columnQTD_LINHA As Global.System.Data.DataColumn
        
        Private columnQTD_VENDEDOR As Global.System.Data.DataColumn
        
        Private columnMETA_LOJA As Global.System.Data.DataColumn
        
        Private columnVAL_OUTROS As Global.System.Data.DataColumn
        
        Private columnVAL_DEV_OUTROS As Global.System.Data.DataColumn
        
        Private columnVAL_FRETE As Global.System.Data.DataColumn
        
        Private columnVAL_DEV_FRETE As Global.System.Data.DataColumn
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "FichaTecnica"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event FichaTecnicaRowChanging As FichaTecnicaRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event FichaTecnicaRowChanged As FichaTecnicaRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event FichaTecnicaRowDeleting As FichaTecnicaRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event FichaTecnicaRowDeleted As FichaTecnicaRowChangeEventHandler
        
    End Class
    
End Class
