Partial Public Class FichaTecnica
    Inherits Global.System.Data.DataSet
    
    Partial Public Class TB_CURVARow
        Inherits Global.System.Data.DataRow
        
        Private tableTB_CURVA As TB_CURVADataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetQTD_ZEROSNull()
            Me(Me.tableTB_CURVA.QTD_ZEROSColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsCURVA_ABCQNull() As Boolean
            Return Me.IsNull(Me.tableTB_CURVA.CURVA_ABCQColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetCURVA_ABCQNull()
            Me(Me.tableTB_CURVA.CURVA_ABCQColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsPER_ABCNull() As Boolean
            Return Me.IsNull(Me.tableTB_CURVA.PER_ABCColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetPER_ABCNull()
            Me(Me.tableTB_CURVA.PER_ABCColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsPER_NIVELNull() As Boolean
            Return Me.IsNull(Me.tableTB_CURVA.PER_NIVELColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetPER_NIVELNull()
            Me(Me.tableTB_CURVA.PER_NIVELColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsPER_GERALNull() As Boolean
            Return Me.IsNull(Me.tableTB_CURVA.PER_GERALColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetPER_GERALNull()
            Me(Me.tableTB_CURVA.PER_GERALColumn) = Global.System.Convert.DBNull
        End Sub
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Public Class EstoqueLinhaRow
        Inherits Global.System.Data.DataRow
        
        Private tableEstoqueLinha As EstoqueLinhaDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableEstoqueLinha = CType(Me.Table,EstoqueLinhaDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_LOJA() As String
            Get
                Try 
                    Return CType(Me(Me.tableEstoqueLinha.DSC_LOJAColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_LOJA' in table 'EstoqueLinha' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableEstoqueLinha.DSC_LOJAColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_LINHA_PRODUTO() As String
            Get
                Try 
                    Return CType(Me(Me.tableEstoqueLinha.DSC_LINHA_PRODUTOColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_LINHA_PRODUTO' in table 'EstoqueLinha' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableEstoqueLinha.DSC_LINHA_PRODUTOColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property QTA_ESTOQUE() As Decimal
            Get
                Try 
                    Return CType(Me(Me.tableEstoqueLinha.QTA_ESTOQUEColumn),Decimal)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'QTA_ESTOQUE' in table 'EstoqueLinha' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableEstoqueLinha.QTA_ESTOQUEColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property VALOR_COMPRA() As Decimal
            Get
                Try 
                    Return CType(Me(Me.tableEstoqueLinha.VALOR_COMPRAColumn),Decimal)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VALOR_COMPRA' in table 'EstoqueLinha' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableEstoqueLinha.VALOR_COMPRAColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property VALOR_PMU() As Decimal
            Get
                Try 
                    Return CType(Me(Me.tableEstoqueLinha.VALOR_PMUColumn),Decimal)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VALOR_PMU' in table 'EstoqueLinha' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableEstoqueLinha.VALOR_PMUColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property VENDAS() As Decimal
            Get
                Try 
                    Return CType(Me(Me.tableEstoqueLinha.VENDASColumn),Decimal)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VENDAS' in table 'EstoqueLinha' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableEstoqueLinha.VENDASColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DIAS() As Decimal
            Get
                Try 
                    Return CType(Me(Me.tableEstoqueLinha.DIASColumn),Decimal)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DIAS' in table 'EstoqueLinha' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableEstoqueLinha.DIASColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Total() As Decimal
            Get
                Try 
                    Return CType(Me(Me.tableEstoqueLinha.TotalColumn),Decimal)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Total' in table 'EstoqueLinha' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableEstoqueLinha.TotalColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property VALOR_VENDA() As String
            Get
                Try 
                    Return CType(Me(Me.tableEstoqueLinha.VALOR_VENDAColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VALOR_VENDA' in table 'EstoqueLinha' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableEstoqueLinha.VALOR_VENDAColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property QTD_ITENS() As String
            Get
                Try 
                    Return CType(Me(Me.tableEstoqueLinha.QTD_ITENSColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'QTD_ITENS' in table 'EstoqueLinha' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableEstoqueLinha.QTD_ITENSColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property CURVA_ABCQ() As String
            Get
                Try 
                    Return CType(Me(Me.tableEstoqueLinha.CURVA_ABCQColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'CURVA_ABCQ' in table 'EstoqueLinha' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableEstoqueLinha.CURVA_ABCQColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsDSC_LOJANull() As Boolean
            Return Me.IsNull(Me.tableEstoqueLinha.DSC_LOJAColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetDSC_LOJANull()
            Me(Me.tableEstoqueLinha.DSC_LOJAColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsDSC_LINHA_PRODUTONull() As Boolean
            Return Me.IsNull(Me.tableEstoqueLinha.DSC_LINHA_PRODUTOColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetDSC_LINHA_PRODUTONull()
            Me(Me.tableEstoqueLinha.DSC_LINHA_PRODUTOColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsQTA_ESTOQUENull() As Boolean
            Return Me.IsNull(Me.tableEstoqueLinha.QTA_ESTOQUEColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetQTA_ESTOQUENull()
            Me(Me.tableEstoqueLinha.QTA_ESTOQUEColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsVALOR_COMPRANull() As Boolean
            Return Me.IsNull(Me.tableEstoqueLinha.VALOR_COMPRAColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetVALOR_COMPRANull()
            Me(Me.tableEstoqueLinha.VALOR_COMPRAColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsVALOR_PMUNull() As Boolean
            Return Me.IsNull(Me.tableEstoqueLinha.VALOR_PMUColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetVALOR_PMUNull()
            Me(Me.tableEstoqueLinha.VALOR_PMUColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsVENDASNull() As Boolean
            Return Me.IsNull(Me.tableEstoqueLinha.VENDASColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetVENDASNull()
            Me(Me.tableEstoqueLinha.VENDASColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsDIASNull() As Boolean
            Return Me.IsNull(Me.tableEstoqueLinha.DIASColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetDIASNull()
            Me(Me.tableEstoqueLinha.DIASColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsTotalNull() As Boolean
            Return Me.IsNull(Me.tableEstoqueLinha.TotalColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetTotalNull()
            Me(Me.tableEstoqueLinha.TotalColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsVALOR_VENDANull() As Boolean
            Return Me.IsNull(Me.tableEstoqueLinha.VALOR_VENDAColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetVALOR_VENDANull()
            Me(Me.tableEstoqueLinha.VALOR_VENDAColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsQTD_ITENSNull() As Boolean
            Return Me.IsNull(Me.tableEstoqueLinha.QTD_ITENSColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetQTD_ITENSNull()
            Me(Me.tableEstoqueLinha.QTD_ITENSColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsCURVA_ABCQNull() As Boolean
            Return Me.IsNull(Me.tableEstoqueLinha.CURVA_ABCQColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetCURVA_ABCQNull()
            Me(Me.tableEstoqueLinha.CURVA_ABCQColumn) = Global.System.Convert.DBNull
        End Sub
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class LUCRATIVIDADERow
        Inherits Global.System.Data.DataRow
        
        Private tableLUCRATIVIDADE As LUCRATIVIDADEDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableLUCRATIVIDADE = CType(Me.Table,LUCRATIVIDADEDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property VLR_VENDA() As String
            Get
                Try 
                    Return CType(Me(Me.tableLUCRATIVIDADE.VLR_VENDAColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VLR_VENDA' in table 'LUCRATIVIDADE' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableLUCRATIVIDADE.VLR_VENDAColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property VLR_PMU() As String
            Get
                Try 
                    Return CType(Me(Me.tableLUCRATIVIDADE.VLR_PMUColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VLR_PMU' in table 'LUCRATIVIDADE' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableLUCRATIVIDADE.VLR_PMUColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property VLR_LUCRO_BRUTO() As String
            Get
                Try 
                    Return CType(Me(Me.tableLUCRATIVIDADE.VLR_LUCRO_BRUTOColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VLR_LUCRO_BRUTO' in table 'LUCRATIVIDADE' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableLUCRATIVIDADE.VLR_LUCRO_BRUTOColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property VLR_DESCONTO() As String
            Get
                Try 
                    Return CType(Me(Me.tableLUCRATIVIDADE.VLR_DESCONTOColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VLR_DESCONTO' in table 'LUCRATIVIDADE' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableLUCRATIVIDADE.VLR_DESCONTOColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property VLR_IMPOSTO() As String
            Get
                Try 
                    Return CType(Me(Me.tableLUCRATIVIDADE.VLR_IMPOSTOColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VLR_IMPOSTO' in table 'LUCRATIVIDADE' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableLUCRATIVIDADE.VLR_IMPOSTOColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property VLR_COMISSAO() As String
            Get
                Try 
                    Return CType(Me(Me.tableLUCRATIVIDADE.VLR_COMISSAOColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VLR_COMISSAO' in table 'LUCRATIVIDADE' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableLUCRATIVIDADE.VLR_COMISSAOColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property VLR_LUCRO_LIQUIDO() As String
            Get
                Try 
                    Return CType(Me(Me.tableLUCRATIVIDADE.VLR_LUCRO_LIQUIDOColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VLR_LUCRO_LIQUIDO' in table 'LUCRATIVIDADE' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableLUCRATIVIDADE.VLR_LUCRO_LIQUIDOColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property COD_PRODUTO() As String
            Get
                Try 
                    Return CType(Me(Me.tableLUCRATIVIDADE.COD_PRODUTOColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'COD_PRODUTO' in table 'LUCRATIVIDADE' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableLUCRATIVIDADE.COD_PRODUTOColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_PRODUTO() As String
            Get
                Try 
                    Return CType(Me(Me.tableLUCRATIVIDADE.DSC_PRODUTOColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_PRODUTO' in table 'LUCRATIVIDADE' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableLUCRATIVIDADE.DSC_PRODUTOColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_GRUPO_PRODUTO() As String
            Get
                Try 
                    Return CType(Me(Me.tableLUCRATIVIDADE.DSC_GRUPO_PRODUTOColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_GRUPO_PRODUTO' in table 'LUCRATIVIDADE' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableLUCRATIVIDADE.DSC_GRUPO_PRODUTOColumn) = value
            End Set
        End Property
        
    End Class
    
End Class
