Option Strict Off
Option Explicit On

Partial Public Class FichaTecnica
    Inherits Global.System.Data.DataSet
    
    Partial Public Class FichaTecnicaDataTable
        Inherits Global.System.Data.TypedTableBase(Of FichaTecnicaRow)
        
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
        Public ReadOnly Property DSC_LOJAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDSC_LOJA
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property COD_LINHAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCOD_LINHA
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property DSC_LINHAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDSC_LINHA
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property QTD_VENDAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnQTD_VENDA
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VAL_VENDAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVAL_VENDA
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VAL_DESCColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVAL_DESC
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VAL_LIQUIDOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVAL_LIQUIDO
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VAL_META_LINHAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVAL_META_LINHA
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VAL_DEVColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVAL_DEV
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property QTD_VENDA1Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnQTD_VENDA1
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VAL_META_USUColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVAL_META_USU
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
        Public ReadOnly Property QTD_LINHAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnQTD_LINHA
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property QTD_VENDEDORColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnQTD_VENDEDOR
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property META_LOJAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnMETA_LOJA
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VAL_OUTROSColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVAL_OUTROS
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VAL_DEV_OUTROSColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVAL_DEV_OUTROS
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VAL_FRETEColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVAL_FRETE
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property VAL_DEV_FRETEColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVAL_DEV_FRETE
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
        Public Default ReadOnly Property Item(ByVal index As Integer) As FichaTecnicaRow
            Get
                Return CType(Me.Rows(index),FichaTecnicaRow)
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Sub AddFichaTecnicaRow(ByVal row As FichaTecnicaRow)
            Me.Rows.Add(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Function AddFichaTecnicaRow( _
                    ByVal COD_LOJA As String,  _
                    ByVal DSC_LOJA As String,  _
                    ByVal COD_LINHA As String,  _
                    ByVal DSC_LINHA As String,  _
                    ByVal QTD_VENDA As String,  _
                    ByVal VAL_VENDA As String,  _
                    ByVal VAL_DESC As String,  _
                    ByVal VAL_LIQUIDO As String,  _
                    ByVal VAL_META_LINHA As String,  _
                    ByVal VAL_DEV As String,  _
                    ByVal QTD_VENDA1 As String,  _
                    ByVal VAL_META_USU As String,  _
                    ByVal DSC_USUARIO_SISTEMA As String,  _
                    ByVal QTD_LINHA As String,  _
                    ByVal QTD_VENDEDOR As String,  _
                    ByVal META_LOJA As String,  _
                    ByVal VAL_OUTROS As String,  _
                    ByVal VAL_DEV_OUTROS As String,  _
                    ByVal VAL_FRETE As String,  _
                    ByVal VAL_DEV_FRETE As String) As FichaTecnicaRow
            Dim rowFichaTecnicaRow As FichaTecnicaRow = CType(Me.NewRow,FichaTecnicaRow)
            Dim columnValuesArray() As Object = New Object() {COD_LOJA, DSC_LOJA, COD_LINHA, DSC_LINHA, QTD_VENDA, VAL_VENDA, VAL_DESC, VAL_LIQUIDO, VAL_META_LINHA, VAL_DEV, QTD_VENDA1, VAL_META_USU, DSC_USUARIO_SISTEMA, QTD_LINHA, QTD_VENDEDOR, META_LOJA, VAL_OUTROS, VAL_DEV_OUTROS, VAL_FRETE, VAL_DEV_FRETE}
            rowFichaTecnicaRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowFichaTecnicaRow)
            Return rowFichaTecnicaRow
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As FichaTecnicaDataTable = CType(MyBase.Clone,FichaTecnicaDataTable)
            cln.InitVars
            Return cln
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New FichaTecnicaDataTable
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnCOD_LOJA = MyBase.Columns("COD_LOJA")
            Me.columnDSC_LOJA = MyBase.Columns("DSC_LOJA")
            Me.columnCOD_LINHA = MyBase.Columns("COD_LINHA")
            Me.columnDSC_LINHA = MyBase.Columns("DSC_LINHA")
            Me.columnQTD_VENDA = MyBase.Columns("QTD_VENDA")
            Me.columnVAL_VENDA = MyBase.Columns("VAL_VENDA")
            Me.columnVAL_DESC = MyBase.Columns("VAL_DESC")
            Me.columnVAL_LIQUIDO = MyBase.Columns("VAL_LIQUIDO")
            Me.columnVAL_META_LINHA = MyBase.Columns("VAL_META_LINHA")
            Me.columnVAL_DEV = MyBase.Columns("VAL_DEV")
            Me.columnQTD_VENDA1 = MyBase.Columns("QTD_VENDA1")
            Me.columnVAL_META_USU = MyBase.Columns("VAL_META_USU")
            Me.columnDSC_USUARIO_SISTEMA = MyBase.Columns("DSC_USUARIO_SISTEMA")
            Me.columnQTD_LINHA = MyBase.Columns("QTD_LINHA")
            Me.columnQTD_VENDEDOR = MyBase.Columns("QTD_VENDEDOR")
            Me.columnMETA_LOJA = MyBase.Columns("META_LOJA")
            Me.columnVAL_OUTROS = MyBase.Columns("VAL_OUTROS")
            Me.columnVAL_DEV_OUTROS = MyBase.Columns("VAL_DEV_OUTROS")
            Me.columnVAL_FRETE = MyBase.Columns("VAL_FRETE")
            Me.columnVAL_DEV_FRETE = MyBase.Columns("VAL_DEV_FRETE")
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Private Sub InitClass()
            Me.columnCOD_LOJA = New Global.System.Data.DataColumn("COD_LOJA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCOD_LOJA)
            Me.columnDSC_LOJA = New Global.System.Data.DataColumn("DSC_LOJA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_LOJA)
            Me.columnCOD_LINHA = New Global.System.Data.DataColumn("COD_LINHA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCOD_LINHA)
            Me.columnDSC_LINHA = New Global.System.Data.DataColumn("DSC_LINHA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_LINHA)
            Me.columnQTD_VENDA = New Global.System.Data.DataColumn("QTD_VENDA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnQTD_VENDA)
            Me.columnVAL_VENDA = New Global.System.Data.DataColumn("VAL_VENDA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVAL_VENDA)
            Me.columnVAL_DESC = New Global.System.Data.DataColumn("VAL_DESC", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVAL_DESC)
            Me.columnVAL_LIQUIDO = New Global.System.Data.DataColumn("VAL_LIQUIDO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVAL_LIQUIDO)
            Me.columnVAL_META_LINHA = New Global.System.Data.DataColumn("VAL_META_LINHA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVAL_META_LINHA)
            Me.columnVAL_DEV = New Global.System.Data.DataColumn("VAL_DEV", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVAL_DEV)
            Me.columnQTD_VENDA1 = New Global.System.Data.DataColumn("QTD_VENDA1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnQTD_VENDA1)
            Me.columnVAL_META_USU = New Global.System.Data.DataColumn("VAL_META_USU", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVAL_META_USU)
            Me.columnDSC_USUARIO_SISTEMA = New Global.System.Data.DataColumn("DSC_USUARIO_SISTEMA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDSC_USUARIO_SISTEMA)
            Me.columnQTD_LINHA = New Global.System.Data.DataColumn("QTD_LINHA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnQTD_LINHA)
            Me.columnQTD_VENDEDOR = New Global.System.Data.DataColumn("QTD_VENDEDOR", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnQTD_VENDEDOR)
            Me.columnMETA_LOJA = New Global.System.Data.DataColumn("META_LOJA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMETA_LOJA)
            Me.columnVAL_OUTROS = New Global.System.Data.DataColumn("VAL_OUTROS", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVAL_OUTROS)
            Me.columnVAL_DEV_OUTROS = New Global.System.Data.DataColumn("VAL_DEV_OUTROS", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVAL_DEV_OUTROS)
            Me.columnVAL_FRETE = New Global.System.Data.DataColumn("VAL_FRETE", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVAL_FRETE)
            Me.columnVAL_DEV_FRETE = New Global.System.Data.DataColumn("VAL_DEV_FRETE", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVAL_DEV_FRETE)
            Me.ExtendedProperties.Add("Generator_TablePropName", "_FichaTecnica")
            Me.ExtendedProperties.Add("Generator_UserTableName", "FichaTecnica")
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function NewFichaTecnicaRow() As FichaTecnicaRow
            Return CType(Me.NewRow,FichaTecnicaRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New FichaTecnicaRow(builder)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(FichaTecnicaRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.FichaTecnicaRowChangedEvent) Is Nothing) Then
                RaiseEvent FichaTecnicaRowChanged(Me, New FichaTecnicaRowChangeEvent(CType(e.Row,FichaTecnicaRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.FichaTecnicaRowChangingEvent) Is Nothing) Then
                RaiseEvent FichaTecnicaRowChanging(Me, New FichaTecnicaRowChangeEvent(CType(e.Row,FichaTecnicaRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.FichaTecnicaRowDeletedEvent) Is Nothing) Then
                RaiseEvent FichaTecnicaRowDeleted(Me, New FichaTecnicaRowChangeEvent(CType(e.Row,FichaTecnicaRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.FichaTecnicaRowDeletingEvent) Is Nothing) Then
                RaiseEvent FichaTecnicaRowDeleting(Me, New FichaTecnicaRowChangeEvent(CType(e.Row,FichaTecnicaRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub RemoveFichaTecnicaRow(ByVal row As FichaTecnicaRow)
            Me.Rows.Remove(row)
        End Sub
        
    End Class
    
End Class
