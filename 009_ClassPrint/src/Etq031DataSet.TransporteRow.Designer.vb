Partial Public Class Etq031DataSet
    Inherits Global.System.Data.DataSet
    
    Partial Public Class DataTable3Row
        Inherits Global.System.Data.DataRow
        
        Private tableDataTable3 As DataTable3DataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsVALOR_VENDA7Null() As Boolean
            Return Me.IsNull(Me.tableDataTable3.VALOR_VENDA7Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetVALOR_VENDA7Null()
            Me(Me.tableDataTable3.VALOR_VENDA7Column) = Global.System.Convert.DBNull
        End Sub
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class TransporteRow
        Inherits Global.System.Data.DataRow
        
        Private tableTransporte As TransporteDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableTransporte = CType(Me.Table,TransporteDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property NOME_CLIENTE1() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.NOME_CLIENTE1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NOME_CLIENTE1' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.NOME_CLIENTE1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_ENDERECO1() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.DSC_ENDERECO1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_ENDERECO1' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.DSC_ENDERECO1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_BAIRRO1() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.DSC_BAIRRO1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_BAIRRO1' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.DSC_BAIRRO1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property NRO_CEP1() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.NRO_CEP1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NRO_CEP1' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.NRO_CEP1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_MUNICIPIO1() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.DSC_MUNICIPIO1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_MUNICIPIO1' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.DSC_MUNICIPIO1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property UF1() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.UF1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'UF1' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.UF1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property NRO_FISCAL1() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.NRO_FISCAL1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NRO_FISCAL1' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.NRO_FISCAL1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property NRO_VOLUME1() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.NRO_VOLUME1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NRO_VOLUME1' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.NRO_VOLUME1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DTA_EMISSAO1() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.DTA_EMISSAO1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DTA_EMISSAO1' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.DTA_EMISSAO1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_TRANSPORTE1() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.DSC_TRANSPORTE1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_TRANSPORTE1' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.DSC_TRANSPORTE1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property NOME_REMETENTE1() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.NOME_REMETENTE1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NOME_REMETENTE1' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.NOME_REMETENTE1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_ENDERECO_REMETENTE1() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.DSC_ENDERECO_REMETENTE1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_ENDERECO_REMETENTE1' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.DSC_ENDERECO_REMETENTE1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_BAIRRO_REMETENTE1() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.DSC_BAIRRO_REMETENTE1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_BAIRRO_REMETENTE1' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.DSC_BAIRRO_REMETENTE1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_MUNICIPIO_REMETENTE1() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.DSC_MUNICIPIO_REMETENTE1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_MUNICIPIO_REMETENTE1' in table 'Transporte' is DBNu"& _ 
                            "ll.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.DSC_MUNICIPIO_REMETENTE1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property UF_REMETENTE1() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.UF_REMETENTE1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'UF_REMETENTE1' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.UF_REMETENTE1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property NOME_CLIENTE2() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.NOME_CLIENTE2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NOME_CLIENTE2' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.NOME_CLIENTE2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_ENDERECO2() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.DSC_ENDERECO2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_ENDERECO2' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.DSC_ENDERECO2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_BAIRRO2() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.DSC_BAIRRO2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_BAIRRO2' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.DSC_BAIRRO2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property NRO_CEP2() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.NRO_CEP2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NRO_CEP2' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.NRO_CEP2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_MUNICIPIO2() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.DSC_MUNICIPIO2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_MUNICIPIO2' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.DSC_MUNICIPIO2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property UF2() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.UF2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'UF2' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.UF2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property NRO_FISCAL2() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.NRO_FISCAL2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NRO_FISCAL2' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.NRO_FISCAL2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property NRO_VOLUME2() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.NRO_VOLUME2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NRO_VOLUME2' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.NRO_VOLUME2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DTA_EMISSAO2() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.DTA_EMISSAO2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DTA_EMISSAO2' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.DTA_EMISSAO2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_TRANSPORTE2() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.DSC_TRANSPORTE2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_TRANSPORTE2' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.DSC_TRANSPORTE2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property NOME_REMETENTE2() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.NOME_REMETENTE2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NOME_REMETENTE2' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.NOME_REMETENTE2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_ENDERECO_REMETENTE2() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.DSC_ENDERECO_REMETENTE2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_ENDERECO_REMETENTE2' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.DSC_ENDERECO_REMETENTE2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_MUNICIPIO_REMETENTE2() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.DSC_MUNICIPIO_REMETENTE2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_MUNICIPIO_REMETENTE2' in table 'Transporte' is DBNu"& _ 
                            "ll.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.DSC_MUNICIPIO_REMETENTE2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property UF_REMETENTE2() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.UF_REMETENTE2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'UF_REMETENTE2' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.UF_REMETENTE2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DSC_BAIRRO_REMETENTE2() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.DSC_BAIRRO_REMETENTE2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DSC_BAIRRO_REMETENTE2' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.DSC_BAIRRO_REMETENTE2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property NRO_REMETENTE_CEP1() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.NRO_REMETENTE_CEP1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NRO_REMETENTE_CEP1' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.NRO_REMETENTE_CEP1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property NRO_REMETENTE_CEP2() As String
            Get
                Try 
                    Return CType(Me(Me.tableTransporte.NRO_REMETENTE_CEP2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NRO_REMETENTE_CEP2' in table 'Transporte' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTransporte.NRO_REMETENTE_CEP2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsNOME_CLIENTE1Null() As Boolean
            Return Me.IsNull(Me.tableTransporte.NOME_CLIENTE1Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetNOME_CLIENTE1Null()
            Me(Me.tableTransporte.NOME_CLIENTE1Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsDSC_ENDERECO1Null() As Boolean
            Return Me.IsNull(Me.tableTransporte.DSC_ENDERECO1Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetDSC_ENDERECO1Null()
            Me(Me.tableTransporte.DSC_ENDERECO1Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsDSC_BAIRRO1Null() As Boolean
            Return Me.IsNull(Me.tableTransporte.DSC_BAIRRO1Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetDSC_BAIRRO1Null()
            Me(Me.tableTransporte.DSC_BAIRRO1Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsNRO_CEP1Null() As Boolean
            Return Me.IsNull(Me.tableTransporte.NRO_CEP1Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetNRO_CEP1Null()
            Me(Me.tableTransporte.NRO_CEP1Column) = Global.System.Convert.DBNull
        End Sub
        
    End Class
    
End Class
