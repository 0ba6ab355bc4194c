Option Strict Off
Option Explicit On

Partial Public Class FichaTecnica
    Inherits Global.System.Data.DataSet
    
    Partial Public Class PerformaceVdaRow
        Inherits Global.System.Data.DataRow
        
        Private tablePerformaceVda As PerformaceVdaDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property VALOR_COMPRA() As String
            Get
                Try 
                    Return CType(Me(Me.tablePerformaceVda.VALOR_COMPRAColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VALOR_COMPRA' in table 'PerformaceVda' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePerformaceVda.VALOR_COMPRAColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property VALOR_VENDA() As String
            Get
                Try 
                    Return CType(Me(Me.tablePerformaceVda.VALOR_VENDAColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VALOR_VENDA' in table 'PerformaceVda' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePerformaceVda.VALOR_VENDAColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property VALOR_PMU() As String
            Get
                Try 
                    Return CType(Me(Me.tablePerformaceVda.VALOR_PMUColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VALOR_PMU' in table 'PerformaceVda' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePerformaceVda.VALOR_PMUColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property VLR_LUCRO() As String
            Get
                Try 
                    Return CType(Me(Me.tablePerformaceVda.VLR_LUCROColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VLR_LUCRO' in table 'PerformaceVda' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePerformaceVda.VLR_LUCROColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsCOD_USUARIO_SISTEMANull() As Boolean
            Return Me.IsNull(Me.tablePerformaceVda.COD_USUARIO_SISTEMAColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetCOD_USUARIO_SISTEMANull()
            Me(Me.tablePerformaceVda.COD_USUARIO_SISTEMAColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsDSC_USUARIO_SISTEMANull() As Boolean
            Return Me.IsNull(Me.tablePerformaceVda.DSC_USUARIO_SISTEMAColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetDSC_USUARIO_SISTEMANull()
            Me(Me.tablePerformaceVda.DSC_USUARIO_SISTEMAColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsVLR_ITEMNull() As Boolean
            Return Me.IsNull(Me.tablePerformaceVda.VLR_ITEMColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetVLR_ITEMNull()
            Me(Me.tablePerformaceVda.VLR_ITEMColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsVLR_LIQUIDONull() As Boolean
            Return Me.IsNull(Me.tablePerformaceVda.VLR_LIQUIDOColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetVLR_LIQUIDONull()
            Me(Me.tablePerformaceVda.VLR_LIQUIDOColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsVLR_PMUNull() As Boolean
            Return Me.IsNull(Me.tablePerformaceVda.VLR_PMUColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetVLR_PMUNull()
            Me(Me.tablePerformaceVda.VLR_PMUColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsVLR_MARGEMNull() As Boolean
            Return Me.IsNull(Me.tablePerformaceVda.VLR_MARGEMColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetVLR_MARGEMNull()
            Me(Me.tablePerformaceVda.VLR_MARGEMColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsVLR_COMPRANull() As Boolean
            Return Me.IsNull(Me.tablePerformaceVda.VLR_COMPRAColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetVLR_COMPRANull()
            Me(Me.tablePerformaceVda.VLR_COMPRAColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsVALOR_COMPRANull() As Boolean
            Return Me.IsNull(Me.tablePerformaceVda.VALOR_COMPRAColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetVALOR_COMPRANull()
            Me(Me.tablePerformaceVda.VALOR_COMPRAColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsVALOR_VENDANull() As Boolean
            Return Me.IsNull(Me.tablePerformaceVda.VALOR_VENDAColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetVALOR_VENDANull()
            Me(Me.tablePerformaceVda.VALOR_VENDAColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsVALOR_PMUNull() As Boolean
            Return Me.IsNull(Me.tablePerformaceVda.VALOR_PMUColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetVALOR_PMUNull()
            Me(Me.tablePerformaceVda.VALOR_PMUColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsVLR_LUCRONull() As Boolean
            Return Me.IsNull(Me.tablePerformaceVda.VLR_LUCROColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetVLR_LUCRONull()
            Me(Me.tablePerformaceVda.VLR_LUCROColumn) = Global.System.Convert.DBNull
        End Sub
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class AlteracaoPrecoRow
        Inherits Global.System.Data.DataRow
        
        Private tableAlteracaoPreco As AlteracaoPrecoDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableAlteracaoPreco = CType(Me.Table,AlteracaoPrecoDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property COD_PRODUTO() As String
            Get
                Try 
                    Return CType(Me(Me.tableAlteracaoPreco.COD_PRODUTOColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'COD_PRODUTO' in table 'AlteracaoPreco' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAlteracaoPreco.COD_PRODUTOColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_PRODUTO() As String
            Get
                Try 
                    Return CType(Me(Me.tableAlteracaoPreco.DSC_PRODUTOColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_PRODUTO' in table 'AlteracaoPreco' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAlteracaoPreco.DSC_PRODUTOColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_TECNICO() As String
            Get
                Try 
                    Return CType(Me(Me.tableAlteracaoPreco.DSC_TECNICOColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_TECNICO' in table 'AlteracaoPreco' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAlteracaoPreco.DSC_TECNICOColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property VALOR_VENDA_ANTERIOR() As String
            Get
                Try 
                    Return CType(Me(Me.tableAlteracaoPreco.VALOR_VENDA_ANTERIORColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VALOR_VENDA_ANTERIOR' in table 'AlteracaoPreco' is DBNul"& _ 
                            "l.", e)
                End Try
            End Get
            Set
                Me(Me.tableAlteracaoPreco.VALOR_VENDA_ANTERIORColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property VALOR_VENDA() As String
            Get
                Try 
                    Return CType(Me(Me.tableAlteracaoPreco.VALOR_VENDAColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VALOR_VENDA' in table 'AlteracaoPreco' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAlteracaoPreco.VALOR_VENDAColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DTA_ALTERACAO_VENDA() As String
            Get
                Try 
                    Return CType(Me(Me.tableAlteracaoPreco.DTA_ALTERACAO_VENDAColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DTA_ALTERACAO_VENDA' in table 'AlteracaoPreco' is DBNull"& _ 
                            ".", e)
                End Try
            End Get
            Set
                Me(Me.tableAlteracaoPreco.DTA_ALTERACAO_VENDAColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property COD_LINHA_PRODUTO() As String
            Get
                Try 
                    Return CType(Me(Me.tableAlteracaoPreco.COD_LINHA_PRODUTOColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'COD_LINHA_PRODUTO' in table 'AlteracaoPreco' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAlteracaoPreco.COD_LINHA_PRODUTOColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_LINHA_PRODUTO() As String
            Get
                Try 
                    Return CType(Me(Me.tableAlteracaoPreco.DSC_LINHA_PRODUTOColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_LINHA_PRODUTO' in table 'AlteracaoPreco' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAlteracaoPreco.DSC_LINHA_PRODUTOColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property COD_ATRIBUTO_1() As String
            Get
                Try 
                    Return CType(Me(Me.tableAlteracaoPreco.COD_ATRIBUTO_1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'COD_ATRIBUTO_1' in table 'AlteracaoPreco' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAlteracaoPreco.COD_ATRIBUTO_1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_ATRIBUTO_1() As String
            Get
                Try 
                    Return CType(Me(Me.tableAlteracaoPreco.DSC_ATRIBUTO_1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_ATRIBUTO_1' in table 'AlteracaoPreco' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAlteracaoPreco.DSC_ATRIBUTO_1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property COD_ATRIBUTO_2() As String
            Get
                Try 
                    Return CType(Me(Me.tableAlteracaoPreco.COD_ATRIBUTO_2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'COD_ATRIBUTO_2' in table 'AlteracaoPreco' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAlteracaoPreco.COD_ATRIBUTO_2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_ATRIBUTO_2() As String
            Get
                Try 
                    Return CType(Me(Me.tableAlteracaoPreco.DSC_ATRIBUTO_2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_ATRIBUTO_2' in table 'AlteracaoPreco' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAlteracaoPreco.DSC_ATRIBUTO_2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property COD_FABRICANTE() As String
            Get
                Try 
                    Return CType(Me(Me.tableAlteracaoPreco.COD_FABRICANTEColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'COD_FABRICANTE' in table 'AlteracaoPreco' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAlteracaoPreco.COD_FABRICANTEColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_FANTASIA() As String
            Get
                Try 
                    Return CType(Me(Me.tableAlteracaoPreco.DSC_FANTASIAColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_FANTASIA' in table 'AlteracaoPreco' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAlteracaoPreco.DSC_FANTASIAColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property COD_CLASSIFICACAO() As String
            Get
                Try 
                    Return CType(Me(Me.tableAlteracaoPreco.COD_CLASSIFICACAOColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'COD_CLASSIFICACAO' in table 'AlteracaoPreco' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAlteracaoPreco.COD_CLASSIFICACAOColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_CLASSIFICACAO() As String
            Get
                Try 
                    Return CType(Me(Me.tableAlteracaoPreco.DSC_CLASSIFICACAOColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_CLASSIFICACAO' in table 'AlteracaoPreco' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAlteracaoPreco.DSC_CLASSIFICACAOColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsCOD_PRODUTONull() As Boolean
            Return Me.IsNull(Me.tableAlteracaoPreco.COD_PRODUTOColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetCOD_PRODUTONull()
            Me(Me.tableAlteracaoPreco.COD_PRODUTOColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsDSC_PRODUTONull() As Boolean
            Return Me.IsNull(Me.tableAlteracaoPreco.DSC_PRODUTOColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetDSC_PRODUTONull()
            Me(Me.tableAlteracaoPreco.DSC_PRODUTOColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsDSC_TECNICONull() As Boolean
            Return Me.IsNull(Me.tableAlteracaoPreco.DSC_TECNICOColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetDSC_TECNICONull()
            Me(Me.tableAlteracaoPreco.DSC_TECNICOColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsVALOR_VENDA_ANTERIORNull() As Boolean
            Return Me.IsNull(Me.tableAlteracaoPreco.VALOR_VENDA_ANTERIORColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetVALOR_VENDA_ANTERIORNull()
            Me(Me.tableAlteracaoPreco.VALOR_VENDA_ANTERIORColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsVALOR_VENDANull() As Boolean
            Return Me.IsNull(Me.tableAlteracaoPreco.VALOR_VENDAColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetVALOR_VENDANull()
            Me(Me.tableAlteracaoPreco.VALOR_VENDAColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsDTA_ALTERACAO_VENDANull() As Boolean
            Return Me.IsNull(Me.tableAlteracaoPreco.DTA_ALTERACAO_VENDAColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetDTA_ALTERACAO_VENDANull()
            Me(Me.tableAlteracaoPreco.DTA_ALTERACAO_VENDAColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsCOD_LINHA_PRODUTONull() As Boolean
            Return Me.IsNull(Me.tableAlteracaoPreco.COD_LINHA_PRODUTOColumn)
        End Function
        
    End Class
    
End Class
