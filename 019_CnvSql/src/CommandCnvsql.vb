' Builds T-SQL command text for a data-conversion tool and returns it as strings; nothing here
' opens a connection or runs a query. There are three kinds of builder. One wipe script empties a
' long list of tables and then re-creates a master user. Parameterized templates use @names that
' the caller binds before running. Literal builders put values straight into the text after
' EscaparSql doubles their single quotes. Many builders are guard-then-insert or
' insert-else-update scripts, so running them twice leaves a single row. Most builders catch
' exceptions and return String.Empty; InserirControlado instead shows a message box and returns
' different text.
Imports Conexao
Imports System.Windows.Forms

Partial Public Class CommandCnvsql

    ''' <summary>
    ''' Shared Auxiliares.Data instance, created once when the class is first used and shared by
    ''' every caller of these Shared methods.
    ''' </summary>
    Private Shared _oData As New Auxiliares.Data

    ''' <summary>
    ''' Prepares a value to sit between single quotes in a T-SQL literal by doubling each
    ''' apostrophe. For example, O'BRIEN becomes O''BRIEN, and the builders wrap it as 'O''BRIEN',
    ''' which the server reads back as O'BRIEN. No other character is altered. Numeric values are
    ''' never passed through here.
    ''' </summary>
    Private Shared Function EscaparSql(ByVal sValor As String) As String
        ' Nothing is handed back as is rather than calling Replace on it, which would throw. The
        ' VB & operator then concatenates Nothing as an empty string, so a null argument ends up
        ' as '' in the SQL.
        If sValor Is Nothing Then Return sValor
        Return sValor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Returns one batch that empties the product, stock, sales, financial, fiscal and user tables
    ''' of the target database. When bCliente is False, it also empties the client tables. The
    ''' statements are joined with CRLF and contain no GO, so the caller runs the whole text as a
    ''' single batch. Every DELETE has no WHERE clause and removes all rows of its table.
    ''' </summary>
    Public Shared Function DelTabProd(bCliente As Boolean) As String
        Dim strSql As String
        Try
            ' The five UPDATEs run first and null columns whose names match tables emptied below
            ' (COD_PROMOCAO and TB_PROMOCAO, COD_LINHA_PRODUTO and TB_LINHA_PRODUTO,
            ' COD_GRUPO_COMISSAO and TB_GRUPO_COMISSAO). Inside the list, detail tables come
            ' before their headers: TB_PROMO_PRODUTO before TB_PROMOCAO, TB_PEDIDO_PRODUTO before
            ' TB_PEDIDO, TB_DADOS_BANCO before TB_BANCO. Where the database enforces references
            ' between these tables, moving a line above the table it depends on would make that
            ' DELETE fail.
            strSql = "UPDATE TB_CLIENTE SET COD_PROMOCAO = NULL " & vbCrLf &
                     "UPDATE TB_FORNECEDOR_DESCONTO SET COD_ATRIBUTO_1 = NULL" & vbCrLf &
                     "UPDATE TB_FORNECEDOR_DESCONTO SET COD_LINHA_PRODUTO = NULL" & vbCrLf &
                     "UPDATE TB_EMPRESAS SET COD_TABELA_PADRAO = NULL" & vbCrLf &
                     "UPDATE TB_USUARIO_SISTEMA SET COD_GRUPO_COMISSAO = NULL" & vbCrLf &
                     "DELETE TB_DELETADO " & vbCrLf &
                     "DELETE TB_ACOMP_PRODUTO " & vbCrLf &
                     "DELETE TB_APRESENTACAO " & vbCrLf &
                     "DELETE TB_KIT " & vbCrLf &
                     "DELETE TB_LOTE " & vbCrLf &
                     "DELETE TB_PRODUTO_FORNECEDOR " & vbCrLf &
                     "DELETE TB_PRODUTO_RELACIONA " & vbCrLf &
                     "DELETE TB_PRODUTO_DETALHE " & vbCrLf &
                     "DELETE TB_CODIGO_ALTERNATIVO " & vbCrLf &
                     "DELETE TB_PROMO_LOJA " & vbCrLf &
                     "DELETE TB_PROMO_PRODUTO " & vbCrLf &
                     "DELETE TB_PROMO_LINHA " & vbCrLf &
                     "DELETE TB_PROMOCAO " & vbCrLf &
                     "DELETE TB_ITENS_MOVIMENTACAO " & vbCrLf &
                     "DELETE TB_INVENTARIO_PRODUTO " & vbCrLf &
                     "DELETE TB_INVENTARIO " & vbCrLf &
                     "DELETE TB_INFO_ESTOQUE " & vbCrLf &
                     "DELETE TB_OCORRENCIA " & vbCrLf &
                     "DELETE TB_CONTROLADO " & vbCrLf &
                     "DELETE TB_PRODUTO_ESTOQUE " & vbCrLf &
                     "DELETE TB_PRODUTO_BASICO " & vbCrLf &
                     "DELETE TB_ENDERECO_PRODUTO " & vbCrLf &
                     "DELETE TB_ATRIBUTO_1 " & vbCrLf &
                     "DELETE TB_ATRIBUTO_2 " & vbCrLf &
                     "DELETE TB_OPERACAO_FISCAL " & vbCrLf &
                     "DELETE TB_CLASSIFICACAO " & vbCrLf &
                     "DELETE TB_CFOP " & vbCrLf &
                     "DELETE TB_DETALHE_FABRICANTE " & vbCrLf &
                     "DELETE TB_TITULO_FINANCEIRO " & vbCrLf &
                     "DELETE TB_NOTA " & vbCrLf &
                     "DELETE TB_PEDIDO_PRODUTO " & vbCrLf &
                     "DELETE TB_PEDIDO " & vbCrLf &
                     "DELETE TB_FORNECEDOR_DESCONTO " & vbCrLf &
                     "DELETE TB_FABRICANTE " & vbCrLf &
                     "DELETE TB_TIPO_FABRICANTE " & vbCrLf &
                     "DELETE TB_GRUPO_PRODUTO " & vbCrLf &
                     "DELETE TB_INTER_ESTADUAL " & vbCrLf &
                     "DELETE TB_LINHA_PADRAO " & vbCrLf &
                     "DELETE TB_LINHA_PRODUTO " & vbCrLf &
                     "DELETE TB_MOVIMENTACAO " & vbCrLf &
                     "DELETE TB_MVA " & vbCrLf &
                     "DELETE TB_ARQUIVO_MAGNETICO " & vbCrLf &
                     "DELETE TB_DADOS_BANCO " & vbCrLf &
                     "DELETE TB_CARTOES" & vbCrLf &
                     "DELETE TB_BANCO " & vbCrLf &
                     "DELETE TB_CONSULTA_CHEQUE" & vbCrLf &
                     "DELETE TB_CURVAS" & vbCrLf &
                     "DELETE TB_GAVETAS " & vbCrLf &
                     "DELETE TB_TEF " & vbCrLf &
                     "DELETE TB_GRUPO_COMISSAO " & vbCrLf &
                     "DELETE TB_IMPRESSORAS_CHEQUE " & vbCrLf &
                     "DELETE TB_IMPRESSORAS_FISCAL " & vbCrLf &
                     "DELETE TB_MILHAGEM_PREMIO " & vbCrLf &
                     "DELETE TB_PBM " & vbCrLf &
                     "DELETE TB_DADOS_SANGRIA " & vbCrLf &
                     "DELETE TB_PLANO_CONTAS " & vbCrLf &
                     "DELETE TB_VIA_APLICACAO " & vbCrLf &
                     "DELETE TB_TIPO_LIVRO" & vbCrLf &
                     "DELETE TB_RECEITUARIO" & vbCrLf &
                     "DELETE TB_CREDIARIO" & vbCrLf &
                     "DELETE TB_DADOS_VENDAS " & vbCrLf &
                     "DELETE TB_VENDAS " & vbCrLf &
                     "DELETE TB_PAGAMENTOS " & vbCrLf &
                     "DELETE TB_CONTATO " & vbCrLf &
                     "DELETE TB_ACESSOS " & vbCrLf &
                     "DELETE TB_USUARIO_SISTEMA " & vbCrLf &
                     "DELETE TB_PIS " & vbCrLf &
                     "DELETE TB_COFINS " & vbCrLf &
                     "DELETE TB_LOTE " & vbCrLf

            ' With bCliente True, client data survives the wipe. With False, the gift, consumer,
            ' address and client-note tables are emptied, and TB_CLIENTE goes last after its
            ' dependents.
            If bCliente = False Then
                strSql = strSql & "DELETE TB_BRINDE_PREMIO " & vbCrLf &
                         "DELETE TB_BRINDE " & vbCrLf &
                         "DELETE TB_CONSUMIDOR_SEC " & vbCrLf &
                         "DELETE TB_CONSUMIDOR_PRINC " & vbCrLf &
                         "DELETE TB_ENDERECOS " & vbCrLf &
                         "DELETE TB_CLI_OBS " & vbCrLf &
                         "DELETE TB_CLIENTE " & vbCrLf
            End If

            ' Appended after every DELETE, so it sees TB_USUARIO_SISTEMA already emptied earlier
            ' in the same batch. When no row with MASTER = 'S' remains, it inserts user ADMIN with
            ' the fixed stored password literal, status 'A', an empty COD_FABRICANTE and MASTER
            ' 'S'. This guard is how the database keeps at least one master user after the wipe.
            strSql = strSql & " IF NOT EXISTS (SELECT COD_USUARIO_SISTEMA FROM TB_USUARIO_SISTEMA WHERE MASTER = 'S') " & vbCrLf &
                     " BEGIN " & vbCrLf &
                     vbTab & vbTab & "INSERT INTO TB_USUARIO_SISTEMA( " & vbCrLf &
                     vbTab & vbTab & vbTab & vbTab & vbTab & "COD_USUARIO_SISTEMA, " & vbCrLf &
                     vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_USUARIO_SISTEMA, " & vbCrLf &
                     vbTab & vbTab & vbTab & vbTab & vbTab & "CD_SENHA, " & vbCrLf &
                     vbTab & vbTab & vbTab & vbTab & vbTab & "ST_REG, " & vbCrLf &
                     vbTab & vbTab & vbTab & vbTab & vbTab & "COD_FABRICANTE, " & vbCrLf &
                     vbTab & vbTab & vbTab & vbTab & vbTab & "MASTER, " & vbCrLf &
                     vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbCrLf &
                     vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf &
                     vbTab & vbTab & vbTab & vbTab & vbTab & "'ADMIN', " & vbCrLf &
                     vbTab & vbTab & vbTab & vbTab & vbTab & "'MASTER', " & vbCrLf &
                     vbTab & vbTab & vbTab & vbTab & vbTab & "'VSZ^Y', " & vbCrLf &
                     vbTab & vbTab & vbTab & vbTab & vbTab & "'A', " & vbCrLf &
                     vbTab & vbTab & vbTab & vbTab & vbTab & "'', " & vbCrLf &
                     vbTab & vbTab & vbTab & vbTab & vbTab & "'S', " & vbCrLf &
                     vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbCrLf &
                     " END " & vbCrLf

        Catch ex As Exception
            ' A failure while building yields String.Empty instead of a partial script, so a
            ' caller can tell a failed build from a good one by checking for the empty string.
            strSql = String.Empty

        End Try

        Return strSql
    End Function

    ''' <summary>
    ''' Upsert for one access row keyed on user, module and store together. If the key is absent, it
    ''' inserts ACESSO_TOTAL = sAcesso. Otherwise it rewrites ACESSO_TOTAL and DTA_ULT_ALTERACAO on
    ''' the existing row. For example, ("ADMIN", 3, "01", "S") gives the key test
    ''' COD_USUARIO_SISTEMA = 'ADMIN' AND ID_MODULO = 3 AND COD_LOJA = '01'. A second call with "N"
    ''' updates that same row.
    ''' </summary>
    Public Shared Function InsertAcesso(ByVal sCodUser As String, ByVal iModulo As Integer, ByVal sCodloja As String, ByVal sAcesso As String) As String

        Dim strSql As String

        Try
            ' The key values are written three times: in the EXISTS test, in the INSERT values and
            ' in the UPDATE WHERE. Changing the key means changing all three places. iModulo is an
            ' Integer, so it goes in unquoted as its decimal text.
            strSql = "IF NOT EXISTS(SELECT COD_USUARIO_SISTEMA FROM TB_ACESSOS " & _
                     " WHERE " & _
                     " COD_USUARIO_SISTEMA = '" & EscaparSql(sCodUser) & "' AND " & _
                     " ID_MODULO = " & iModulo & " AND " & _
                     " COD_LOJA = '" & EscaparSql(sCodloja) & "')" & vbCrLf & _
                     "BEGIN" & vbCrLf & _
                     vbTab & vbTab & "INSERT INTO TB_ACESSOS(" & vbCrLf & _
                     vbTab & vbTab & vbTab & vbTab & vbTab & "COD_USUARIO_SISTEMA," & vbCrLf & _
                     vbTab & vbTab & vbTab & vbTab & vbTab & "ID_MODULO," & vbCrLf & _
                     vbTab & vbTab & vbTab & vbTab & vbTab & "COD_LOJA," & vbCrLf & _
                     vbTab & vbTab & vbTab & vbTab & vbTab & "ACESSO_TOTAL," & vbCrLf & _
                     vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbCrLf & _
                     vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES(" & vbCrLf & _
                     vbTab & vbTab & vbTab & vbTab & vbTab & "'" & EscaparSql(sCodUser) & "'," & vbCrLf & _
                     vbTab & vbTab & vbTab & vbTab & vbTab & iModulo & "," & vbCrLf & _
                     vbTab & vbTab & vbTab & vbTab & vbTab & "'" & EscaparSql(sCodloja) & "'," & vbCrLf & _
                     vbTab & vbTab & vbTab & vbTab & vbTab & "'" & EscaparSql(sAcesso) & "'," & vbCrLf & _
                     vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE())" & vbCrLf & _
                     "END" & vbCrLf & _
                     "ELSE" & vbCrLf & _
                     "BEGIN" & vbCrLf & _
                     vbTab & "    UPDATE TB_ACESSOS SET " & vbCrLf & _
                     vbTab & vbTab & vbTab & "   ACESSO_TOTAL = '" & EscaparSql(sAcesso) & "'," & vbCrLf & _
                     vbTab & vbTab & vbTab & "   DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf & _
                     vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE" & vbCrLf & _
                     vbTab & vbTab & vbTab & "   COD_USUARIO_SISTEMA = '" & EscaparSql(sCodUser) & "' AND" & vbCrLf & _
                     vbTab & vbTab & vbTab & "   ID_MODULO = " & iModulo & " AND" & vbCrLf & _
                     vbTab & vbTab & vbTab & "   COD_LOJA = '" & EscaparSql(sCodloja) & "' " & vbCrLf & _
                     "END" & vbCrLf

        Catch ex As Exception
            strSql = String.Empty

        End Try
        Return strSql
    End Function

    Public Shared Function InsertAcomp()

        Dim strSql

        Try
            strSql = " INSERT INTO TB_ACOMP_PRODUTO( " & _
                            " COD_ACOMP_PRODUTO, " & _
                            " DSC_ACOMP_PRODUTO, " & _
                            " FLAG_ACOMP, " & _
                            " COD_GRUPO_PRODUTO, " & _
                            " DTA_ULT_ALTERACAO) " & _
                            " VALUES ( " & _
                            " @CODACOMPPRODUTO, " & _
                            " @DSCACOMPPRODUTO, " & _
                            " @FLAGACOMP, " & _
                            " @CODGRUPOPRODUTO, " & _
                            " GETDATE()) "
        Catch ex As Exception
            strSql = String.Empty

        End Try
        Return strSql

    End Function

    Public Shared Function InsertApresentacao() As String

        Dim strSql As String

        Try
            strSql = " INSERT INTO TB_APRESENTACAO( " & _
                     " COD_APRESENTACAO, " & _
                     " DSC_APRESENTACAO, " & _
                     " COD_GRUPO_PRODUTO, " & _
                     " DTA_ULT_ALTERACAO) " & _
                     " VALUES ( " & _
                     " @CODAPRESENTACAO, " & _
                     " @DSCAPRESENTACAO, " & _
                     " @CODGRUPOPRODUTO, " & _
                     " GETDATE()) "
        Catch ex As Exception
            strSql = String.Empty

        End Try
        Return strSql
    End Function

    Public Shared Function InsertAtributo1() As String
        Dim strSql As String
        Try
            strSql = "INSERT INTO TB_ATRIBUTO_1( " & _
                     " COD_ATRIBUTO_1, " & _
                     " DSC_ATRIBUTO_1, " & _
                     " DTA_ULT_ALTERACAO) " & _
                     " VALUES ( " & _
                     " @CODATRIBUTO1, " & _
                     " @DSCATRIBUTO1, " & _
                     " GETDATE()) "
        Catch ex As Exception
            strSql = String.Empty

        End Try
        Return strSql
    End Function

    Public Shared Function InsertAtributo2() As String
        Dim strSql As String
        Try
            strSql = "INSERT INTO TB_ATRIBUTO_2( " & _
                    " COD_ATRIBUTO_2, " & _
                    " DSC_ATRIBUTO_2, " & _
                    " DTA_ULT_ALTERACAO) " & _
                    " VALUES ( " & _
                    " @CODATRIBUTO2, " & _
                    " @DSCATRIBUTO2, " & _
                    " GETDATE()) "

        Catch ex As Exception
            strSql = String.Empty

        End Try
        Return strSql
    End Function

    ''' <summary>
    ''' Literal overload of the product insert. It adds a TB_PRODUTO_BASICO row only when
    ''' COD_PRODUTO is not already present. There is no ELSE branch, so an existing product keeps
    ''' all its current values. String arguments are quoted after EscaparSql, and the quantity goes
    ''' in as a bare number.
    ''' </summary>
    Public Shared Function InsertAuxPrdest(ByVal sCODPRODUTO As String,
                                          ByVal sCODLINHAPRODUTO As String,
                                          ByVal sCODATRIBUTO1 As String,
                                          ByVal sCODATRIBUTO2 As String,
                                          ByVal sCODFABRICANTE As String,
                                          ByVal sCODUNIDADE As String,
                                          ByVal sDSCPRODUTO As String,
                                          ByVal sDSCTECNICO As String,
                                          ByVal sCODGRUPOPRODUTO As String,
                                          ByVal sCODTIPOPRODUTO As String,
                                          ByVal dQTAINFO As Decimal,
                                          ByVal sCODCLASSIFICACAO As String,
                                          ByVal sFLAGARREDONDAMENTO As String,
                                          ByVal sFLAGPROPRIO As String,
                                          ByVal sCODUNIDADEMEDIDA As String) As String

        Dim strSql As String
        Try
            ' The existence test uses the same escaped product code as the inserted value, so the
            ' guard and the row it protects always refer to the same key.
            strSql = " IF NOT EXISTS (SELECT * FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = '" & EscaparSql(sCODPRODUTO) & "') " & vbCrLf &
                     " BEGIN " & vbCrLf

            ' Columns and values are matched by position, so a column added here needs its value
            ' at the same position below. dQTAINFO.ToString follows the current culture. Under a
            ' comma-decimal culture, 12.5 renders as "12,5" and the Replace turns it into 12.5,
            ' which T-SQL reads as a numeric literal. Decimal's default format has no group
            ' separators, so only the decimal comma is ever changed.
            strSql = strSql & " INSERT INTO TB_PRODUTO_BASICO (" & vbCrLf &
                    "COD_PRODUTO, " & vbCrLf &
                    "COD_LINHA_PRODUTO, " & vbCrLf &
                    "COD_ATRIBUTO_1, " & vbCrLf &
                    "COD_ATRIBUTO_2, " & vbCrLf &
                    "COD_FABRICANTE, " & vbCrLf &
                    "COD_UNIDADE, " & vbCrLf &
                    "DSC_PRODUTO, " & vbCrLf &
                    "DSC_TECNICO, " & vbCrLf &
                    "COD_GRUPO_PRODUTO, " & vbCrLf &
                    "COD_TIPO_PRODUTO, " & vbCrLf &
                    "QTA_INFO, " & vbCrLf &
                    "COD_CLASSIFICACAO, " & vbCrLf &
                    "FLAG_ARREDONDAMENTO, " & vbCrLf &
                    "FLAG_PROPRIO, " & vbCrLf &
                    "DTA_ULT_ALTERACAO, " & vbCrLf &
                    "COD_UNIDADE_MEDIDA, " & vbCrLf &
                    " DTA_INCLUSAO ) " & vbCrLf &
                    "Values (" & vbCrLf &
                    "'" & EscaparSql(sCODPRODUTO) & "', " & vbCrLf &
                    "'" & EscaparSql(sCODLINHAPRODUTO) & "', " & vbCrLf &
                    "'" & EscaparSql(sCODATRIBUTO1) & "', " & vbCrLf &
                    "'" & EscaparSql(sCODATRIBUTO2) & "', " & vbCrLf &
                    "'" & EscaparSql(sCODFABRICANTE) & "', " & vbCrLf &
                    "'" & EscaparSql(sCODUNIDADE) & "', " & vbCrLf &
                    "'" & EscaparSql(sDSCPRODUTO) & "', " & vbCrLf &
                    "'" & EscaparSql(sDSCTECNICO) & "', " & vbCrLf &
                    "'" & EscaparSql(sCODGRUPOPRODUTO) & "', " & vbCrLf &
                    "'" & EscaparSql(sCODTIPOPRODUTO) & "', " & vbCrLf &
                    "" & dQTAINFO.ToString.Replace(",", ".") & ", " & vbCrLf &
                    "'" & EscaparSql(sCODCLASSIFICACAO) & "', " & vbCrLf &
                    "'" & EscaparSql(sFLAGARREDONDAMENTO) & "', " & vbCrLf &
                    "'" & EscaparSql(sFLAGPROPRIO) & "', " & vbCrLf &
                    "GETDATE(), " & vbCrLf &
                    "'" & EscaparSql(sCODUNIDADEMEDIDA) & "', " & vbCrLf &
                    " GETDATE()) " & vbCrLf

            ' Closes the BEGIN opened by the guard. Without it, the IF would govern only the
            ' INSERT, and the batch would not parse because of the dangling BEGIN.
            strSql = strSql & " END " & vbCrLf

        Catch ex As Exception
            strSql = String.Empty
        End Try

        Return strSql

    End Function

    Public Shared Function InsertAuxPrdest() As String

        Dim strSql As String
        Try
            strSql = " IF NOT EXISTS (SELECT COD_PRODUTO FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = @CODPRODUTO) " & vbCrLf &
                     " BEGIN " & vbCrLf

            strSql = strSql & "Insert Into TB_PRODUTO_BASICO (" & vbCrLf &
                     "COD_PRODUTO, " & vbCrLf &
                     "COD_LINHA_PRODUTO, " & vbCrLf &
                     "COD_ATRIBUTO_1, " & vbCrLf &
                     "COD_ATRIBUTO_2, " & vbCrLf &
                     "COD_FABRICANTE, " & vbCrLf &
                     "COD_UNIDADE, " & vbCrLf &
                     "DSC_PRODUTO, " & vbCrLf &
                     "DSC_TECNICO, " & vbCrLf &
                     "COD_GRUPO_PRODUTO, " & vbCrLf &
                     "COD_TIPO_PRODUTO, " & vbCrLf &
                     "QTA_INFO, " & vbCrLf &
                     "COD_CLASSIFICACAO, " & vbCrLf &
                     "FLAG_ARREDONDAMENTO, " & vbCrLf &
                     "FLAG_PROPRIO, " & vbCrLf &
                     "DTA_ULT_ALTERACAO, " & vbCrLf &
                     "COD_UNIDADE_MEDIDA, " & vbCrLf &
                     " DTA_INCLUSAO) " & vbCrLf &
                     "Values (" & vbCrLf &
                     "@CODPRODUTO, " & vbCrLf &
                     "@CODLINHAPRODUTO, " & vbCrLf &
                     "@CODATRIBUTO1, " & vbCrLf &
                     "@CODATRIBUTO2, " & vbCrLf &
                     "@CODFABRICANTE, " & vbCrLf &
                     "@CODUNIDADE, " & vbCrLf &
                     "@DSCPRODUTO, " & vbCrLf &
                     "@DSCTECNICO, " & vbCrLf &
                     "@CODGRUPOPRODUTO, " & vbCrLf &
                     "@CODTIPOPRODUTO, " & vbCrLf &
                     "@QTAINFO, " & vbCrLf &
                     "@CODCLASSIFICACAO, " & vbCrLf &
                     "@FLAGARREDONDAMENTO, " & vbCrLf &
                     "@FLAGPROPRIO, " & vbCrLf &
                     "GETDATE(), " & vbCrLf &
                     "@CODUNIDADEMEDIDA, " & vbCrLf &
                     "GETDATE()) " & vbCrLf
            strSql = strSql & " END " & vbCrLf

        Catch ex As Exception
            strSql = String.Empty
        End Try

        Return strSql
    End Function

    Public Shared Function InsertBanco() As String
        Dim strSql As String
        strSql = "INSERT INTO TB_BANCO(COD_BANCO," &
                 "DSC_BANCO," &
                 "IDE_TRANSACAO," &
                 "NRO_CGCPF," &
                 "NRO_DIAPRC," &
                 "NRO_DIAS," &
                 "NRO_MAQUINA," &
                 "PER_TAXA_FINANCEIRA," &
                 "STS_BANCO," &
                 "VLR_LIMITE," &
                 "FLG_TIPO," &
                 "INS_ESTADUAL," &
                 "NRO_DDD," &
                 "NRO_FONE," &
                 "DSC_ENDERECO," &
                 "DSC_BAIRRO," &
                 "DSC_CIDADE," &
                 "DSC_COMPLEMENTO," &
                 "NRO_CEP," &
                 "UF," &
                 "DSC_CONTATO," &
                 "DSC_EMAIL," &
                 " DTA_ULT_ALTERACAO) " &
                 "VALUES (@CODBANCO," &
                 "@DSCBANCO," &
                 "@IDETRANSACAO," &
                 "@NROCGCPF," &
                 "@NRODIAPRC," &
                 "@NRODIAS," &
                 "@NROMAQUINA," &
                 "@PERTAXAFINANCEIRA," &
                 "@STATUSBANCO," &
                 "@VLRLIMITE," &
                 "@FLAGTIPO," &
                 "@INSCRICAOESTADUAL," &
                 "@NRODDD," &
                 "@NROFONE," &
                 "@DSCENDERECO," &
                 "@DSCBAIRRO," &
                 "@DSCCIDADE," &
                 "@DSCCOMPLEMENTO," &
                 "@NROCEP," &
                 "@CODUF," &
                 "@DSCCONTATO," &
                 "@DSCEMAIL," &
                 "GETDATE())"
        Return strSql
    End Function

    ''' <summary>
    ''' Upsert keyed on NRO_CEP. A new postal code is inserted. An existing one has its address,
    ''' municipality, UF, municipality code, user and change date overwritten with the given values.
    ''' </summary>
    Public Shared Function InsertCep(ByVal sNro_Cep As String, ByVal sDSC_ENDERECO As String,
                                     ByVal sDSC_MUNICIPIO As String, ByVal sCOD_MUNICIPIO As String, ByVal sUf As String,
                                     ByVal sCOD_USUARIO As String) As String
        ' In the column list, UF comes before COD_MUNICIPIO. The values follow that order (sUf,
        ' then sCOD_MUNICIPIO), even though the method's parameters list the municipality code
        ' before UF. Reordering either list without the other would swap the two fields.
        Dim strSql As String = " IF NOT EXISTS(SELECT NRO_CEP FROM TB_CEP WHERE NRO_CEP = '" & EscaparSql(sNro_Cep) & "') " & vbCrLf &
                                " BEGIN " & vbCrLf &
                                " " & vbTab & vbTab & "INSERT INTO TB_CEP( " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_CEP, " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_ENDERECO, " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_MUNICIPIO, " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "UF, " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_MUNICIPIO, " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO, " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_USUARIO) " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'" & EscaparSql(sNro_Cep) & "', " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'" & EscaparSql(sDSC_ENDERECO) & "', " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'" & EscaparSql(sDSC_MUNICIPIO) & "', " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'" & EscaparSql(sUf) & "', " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'" & EscaparSql(sCOD_MUNICIPIO) & "', " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE(), " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'" & EscaparSql(sCOD_USUARIO) & "') " & vbCrLf &
                                " END " & vbCrLf &
                                " ELSE " & vbCrLf &
                                " BEGIN " & vbCrLf &
                                " " & vbTab & vbTab & "UPDATE TB_CEP SET " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & "DSC_ENDERECO = '" & EscaparSql(sDSC_ENDERECO) & "', " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & "DSC_MUNICIPIO = '" & EscaparSql(sDSC_MUNICIPIO) & "', " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & "UF= '" & EscaparSql(sUf) & "', " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & "COD_MUNICIPIO = '" & EscaparSql(sCOD_MUNICIPIO) & "', " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO = GETDATE(), " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & "COD_USUARIO = '" & EscaparSql(sCOD_USUARIO) & "' " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & "WHERE " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & "NRO_CEP = '" & EscaparSql(sNro_Cep) & "' " & vbCrLf &
                                " END " & vbCrLf

        Return strSql
    End Function

    Public Shared Function InsertCfop() As String
        Dim strSql As String
        Try
            strSql = " IF Not EXISTS(SELECT COD_CFOP FROM TB_CFOP WHERE DSC_CFOP =@DSCCFOP) " & vbCrLf &
                     " BEGIN " & vbCrLf

            strSql = strSql & " INSERT INTO TB_CFOP( " & _
                             " COD_CFOP, " & _
                             " DSC_CFOP, " & _
                             " TIP_CFOP, " & _
                             " FLAG_CFOP, " & _
                             " DTA_ULT_ALTERACAO) " & _
                             " VALUES ( " & _
                             " @CODCFOP, " & _
                             " @DSCCFOP, " & _
                             " @TIPCFOP, " & _
                             " @FLAGCFOP, " & _
                             " GETDATE()) " & vbCrLf

            strSql = strSql & " END " & vbCrLf

        Catch ex As Exception
            strSql = String.Empty
        End Try
        Return strSql

    End Function

    ''' <summary>
    ''' Literal overload that guards on COD_CFOP instead of the description. Here the same
    ''' description may be stored under different codes, but a repeated code is skipped. Values pass
    ''' through EscaparSql and are quoted.
    ''' </summary>
    Public Shared Function InsertCfop(
                                    ByVal sCodCfop As String,
                                    ByVal sDscCfop As String,
                                    ByVal sTipCfop As String,
                                    ByVal sFlfCfop As String) As String
        Dim strSql As String
        Try
            strSql = " IF Not EXISTS(SELECT COD_CFOP FROM TB_CFOP WHERE COD_CFOP ='" & EscaparSql(sCodCfop) & "') " & vbCrLf &
                     " BEGIN " & vbCrLf

            strSql = strSql & " INSERT INTO TB_CFOP( " & _
                             " COD_CFOP, " & _
                             " DSC_CFOP, " & _
                             " TIP_CFOP, " & _
                             " FLAG_CFOP, " & _
                             " DTA_ULT_ALTERACAO) " & _
                             " VALUES ( " & _
                             " '" & EscaparSql(sCodCfop) & "' , " & _
                             " '" & EscaparSql(sDscCfop) & "' , " & _
                             " '" & EscaparSql(sTipCfop) & "', " & _
                             " '" & EscaparSql(sFlfCfop) & "', " & _
                             " GETDATE()) " & vbCrLf

            strSql = strSql & " END " & vbCrLf

        Catch ex As Exception
            strSql = String.Empty
        End Try
        Return strSql

    End Function

    Public Shared Function InserirClassificacao() As String
        Dim strSql As String
        Try
            strSql = " IF NOT EXISTS (SELECT COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO = @DSCCLASSIFICACAO) " & vbCrLf &
                     " BEGIN " & vbCrLf

            strSql = strSql & " INSERT INTO TB_CLASSIFICACAO (" & _
                " COD_CLASSIFICACAO, " & _
                " DSC_CLASSIFICACAO, " & _
                " DTA_ULT_ALTERACAO) " & _
                " VALUES (" & _
                " @CODCLASSIFICACAO, " & _
                " @DSCCLASSIFICACAO, " & _
                " GETDATE())" & vbCrLf

            strSql = strSql & " END " & vbCrLf

        Catch ex As Exception
            strSql = String.Empty
        End Try
        Return strSql

    End Function

    Public Shared Function InsertCliente() As String
        Dim strSql As String
        Try
            ' TOP 1 limits the probe to a single row. EXISTS only needs one match to decide the
            ' branch.
            strSql = " IF NOT EXISTS(SELECT TOP 1 COD_CLIENTE FROM TB_CLIENTE WHERE COD_CLIENTE = @COD_CLIENTE) " & vbCrLf &
                     " BEGIN " & vbCrLf

            strSql = strSql & " INSERT INTO TB_CLIENTE (" & _
                            "  COD_CLIENTE," &
                            "  RAZAO_SOCIAL," &
                            "  CNPJ_CPF," &
                            "  NOME_FANTASIA," &
                            "  NRO_CEP," &
                            "  NOME_LOGRADOURO," &
                            "  NRO_IMOVEL," &
                            "  COMPLEMENTO," &
                            "  BAIRRO," &
                            "  MUNICIPIO," &
                            "  UF," &
                            "  PAIS," &
                            "  DTA_INCLUSAO," &
                            "  INSC_ESTADUAL," &
                            "  COD_TIPO_DOCUMENTO," &
                            "  NRO_DOCUMENTO," &
                            "  COD_GRUPO," &
                            "  COD_SETOR," &
                            "  COD_TIPO_CLIENTE," &
                            "  STATUS_CLIENTE," &
                            "  DTA_VENCIMENTO," &
                            "  DIAS_CARENCIA," &
                            "  PERCT_FATURA," &
                            "  DESCONTO," &
                            "  COD_TIPO_DESCONTO," &
                            "  COD_LIMITADOR_DESCONTO," &
                            "  COD_PROMOCAO," &
                            "  COD_SOBREPOSICAO_DESCONTO," &
                            "  JUROS_DIA," &
                            "  ENCARGOS," &
                            "  FLAG_LIMITE_CREDITO," &
                            "  VLR_LIMITE_CREDITO," &
                            "  FLAG_VALOR_CORRIGIDO," &
                            "  FLAG_DEBITO_CUPOM," &
                            "  DIAS_BACKUP," &
                            "  COD_RESPONSAVEL," &
                            "  COMISSAO_VENDA," &
                            "  COMISSAO_ENTREGA," &
                            "  FLAG_TICKET_SIMPLIFICADO," &
                            "  SENHA," &
                            "  NRO_FONE," &
                            "  NRO_FAX," &
                            "  NRO_CELULAR," &
                            "  NRO_DDD," &
                            "  DTA_NASCIMENTO," &
                            "  FLAG_GERA_COD_DEPENDENTE," &
                            "  COD_EXTERNO," &
                            "  FLG_PBM " &
                            " )VALUES(" &
                            "  @COD_CLIENTE," &
                            "  @RAZAO_SOCIAL," &
                            "  @CNPJ_CPF," &
                            "  @NOME_FANTASIA," &
                            "  @NRO_CEP," &
                            "  @NOME_LOGRADOURO," &
                            "  @NRO_IMOVEL," &
                            "  @COMPLEMENTO," &
                            "  @BAIRRO," &
                            "  @MUNICIPIO," &
                            "  @UF," &
                            "  @PAIS," &
                            "  @DTA_INCLUSAO," &
                            "  @INSC_ESTADUAL," &
                            "  @COD_TIPO_DOCUMENTO," &
                            "  @NRO_DOCUMENTO," &
                            "  @COD_GRUPO," &
                            "  @COD_SETOR," &
                            "  @COD_TIPO_CLIENTE," &
                            "  @STATUS_CLIENTE," &
                            "  @DTA_VENCIMENTO," &
                            "  @DIAS_CARENCIA," &
                            "  @PERCT_FATURA," &
                            "  @DESCONTO," &
                            "  @COD_TIPO_DESCONTO," &
                            "  @COD_LIMITADOR_DESCONTO," &
                            "  @COD_PROMOCAO," &
                            "  @COD_SOBREPOSICAO_DESCONTO," &
                            "  @JUROS_DIA," &
                            "  @ENCARGOS," &
                            "  @FLAG_LIMITE_CREDITO," &
                            "  @VLR_LIMITE_CREDITO," &
                            "  @FLAG_VALOR_CORRIGIDO," &
                            "  @FLAG_DEBITO_CUPOM," &
                            "  @DIAS_BACKUP," &
                            "  @COD_RESPONSAVEL," &
                            "  @COMISSAO_VENDA," &
                            "  @COMISSAO_ENTREGA," &
                            "  @FLAG_TICKET_SIMPLIFICADO," &
                            "  @SENHA," &
                            "  @NRO_FONE," &
                            "  @NRO_FAX," &
                            "  @NRO_CELULAR," &
                            "  @NRO_DDD," &
                            "  @DTA_NASCIMENTO," &
                            "  @FLAG_GERA_COD_DEPENDENTE," &
                            "  @COD_EXTERNO," &
                            "  @FLGPBM)"

            ' Appended without a preceding line break. The leading space is what separates the
            ' closing parenthesis of VALUES from END.
            strSql = strSql & " END " & vbCrLf

        Catch ex As Exception
            strSql = String.Empty
        End Try
        Return strSql

    End Function

    Public Shared Function InsertConta() As String
        Dim strSql As String
        strSql = "DECLARE @IDEDADOSBANCO VARCHAR(10) " &
                 "SELECT @IDEDADOSBANCO=(SELECT isnull(max(IDE_DADOS_BANCO),0) + 1 FROM TB_DADOS_BANCO WHERE COD_LOJA=@CODLOJA) " &
                 "INSERT INTO TB_DADOS_BANCO (COD_BANCO,NRO_AGENCIA,DIG_AGENCIA,NRO_MODALIDADE,NRO_CONTA,DIG_CONTA,NRO_CARTEIRA," &
                 "UF,DSC_BAIRRO,DSC_COMPLEMENTO,DSC_ENDERECO,DSC_MUNICIPIO,NRO_CEP,NRO_DDD,NRO_TELEFONE,NRO_DDD_FAX,NRO_FAX,STS_DADOS," &
                 "DSC_EMAIL,DSC_CONTATO,VLR_SALDO,NRO_DIAS,VLR_INICIAL,DTA_INICIAL,DTA_ULT_ALTERACAO,IDE_DADOS_BANCO,COD_LOJA)VALUES " &
                 "(@CODBANCO,@NROAGENCIA,@DIGAGENCIA,@NROMODALIDADE,@NROCONTA,@DIGCONTA,@NROCARTEIRA, @CODUF,@DSCBAIRRO,@DSCCOMPLEMENTO," &
                 "@DSCENDERECO,@DSCMUNICIPIO,@NROCEP,@NRODDD,@NROTELEFONE,@NRODDDFAX,@NROFAX,@STATUSDADOS,@DSCEMAIL,@DSCCONTATO,@VLRSALDO," &
                 "@NRODIAS,@VLRINICIAL,@DTAINICIAL,GETDATE(),@IDEDADOSBANCO,@CODLOJA)"
        Return strSql
    End Function

    ''' <summary>
    ''' Upsert of controlled-product data for one product in one store. The guard keys on
    ''' COD_PRODUTO plus COD_LOJA. All text fields are quoted after EscaparSql. The three
    ''' single-character flags are placed between quotes as given.
    ''' </summary>
    Public Shared Function InserirControlado(ByVal strControlado As CommandCnvsql.EstruturaControlados.TB_CONTROLADOS) As String

        Dim strSql As String

        Try


            ' Only product and store decide between INSERT and UPDATE. COD_MS is not part of this
            ' test.
            strSql = " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_CONTROLADO  " & vbCrLf &
                         " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " WHERE " & vbCrLf &
                         " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " COD_PRODUTO = '" & EscaparSql(strControlado._sCodProduto) & "' AND " & vbCrLf &
                         " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " COD_LOJA = '" & EscaparSql(strControlado._sCodLoja) & "') " & vbCrLf &
                         " BEGIN " & vbCrLf

            ' For QTD_PADRAO, commas become dots and the result is stored as a quoted string. For
            ' example, "1,5" is sent as '1.5'. If _sQtdPadrao is Nothing, the Replace call throws
            ' and control passes to the Catch block.
            strSql = strSql & "  INSERT INTO TB_CONTROLADO     " & vbCrLf &
                     "         (COD_PRODUTO ,         " & vbCrLf &
                     "         COD_MS,                " & vbCrLf &
                     "         COD_DCB,               " & vbCrLf &
                     "         COD_LOJA,              " & vbCrLf &
                     "         DSC_SUBSTANCIA,        " & vbCrLf &
                     "         DSC_APRESENTACAO,      " & vbCrLf &
                     "         COD_RECEITUARIO,       " & vbCrLf &
                     "         COD_TIPO_LIVRO,        " & vbCrLf &
                     "         DSC_LISTA,             " & vbCrLf &
                     "         FLG_BMPO,              " & vbCrLf &
                     "         FLG_MENSAL,            " & vbCrLf &
                     "         QTD_PADRAO,            " & vbCrLf &
                     "         FLG_SNGPC,             " & vbCrLf &
                     "         DTA_ULT_ALTERACAO     )" & vbCrLf &
                     " VALUES (                       " & vbCrLf &
                     "  '" & EscaparSql(strControlado._sCodProduto) & "'    ,  " & vbCrLf &
                     "  '" & EscaparSql(strControlado._sCodMS) & "',           " & vbCrLf &
                     "  '" & EscaparSql(strControlado._sCodDCB) & "',          " & vbCrLf &
                     "  '" & EscaparSql(strControlado._sCodLoja) & "',         " & vbCrLf &
                     "  '" & EscaparSql(strControlado._sDscSubstancia) & "',   " & vbCrLf &
                     "  '" & EscaparSql(strControlado._sDscApre) & "',         " & vbCrLf &
                     "  '" & EscaparSql(strControlado._sCodReceituario) & "',  " & vbCrLf &
                     "  '" & EscaparSql(strControlado._sTipoLivro) & "',       " & vbCrLf &
                     "  '" & EscaparSql(strControlado._sDscLista) & "',        " & vbCrLf &
                     "  '" & strControlado._cFlgBMPO & "',         " & vbCrLf &
                     "  '" & strControlado._cFlgMensal & "',       " & vbCrLf &
                     "  '" & EscaparSql(strControlado._sQtdPadrao.Replace(",", ".")) & "',       " & vbCrLf &
                     "  '" & strControlado._cFlgSNGPC & "',        " & vbCrLf &
                     "        GETDATE() )             " & vbCrLf


            ' ELSE branch: the row for this product and store already exists.
            strSql = strSql & " END " & vbCrLf &
                         " ELSE " & vbCrLf &
                         " BEGIN " & vbCrLf

            ' The UPDATE also requires COD_MS to equal _sCodMSAtual. _sCodMS supplies the new
            ' registry code and _sCodMSAtual names the one currently stored. If the stored value
            ' differs, zero rows match, and because the row exists the INSERT branch is skipped as
            ' well, so the call changes nothing.
            strSql = strSql & " UPDATE TB_CONTROLADO                                           " & vbCrLf &
                   " SET COD_MS           = '" & EscaparSql(strControlado._sCodMS) & "',                      " & vbCrLf &
                       "     COD_DCB          = '" & EscaparSql(strControlado._sCodDCB) & "',                     " & vbCrLf &
                       "     DSC_APRESENTACAO = '" & EscaparSql(strControlado._sDscApre) & "',                    " & vbCrLf &
                       "     DSC_SUBSTANCIA   = '" & EscaparSql(strControlado._sDscSubstancia) & "',              " & vbCrLf &
                       "     COD_RECEITUARIO  = '" & EscaparSql(strControlado._sCodReceituario) & "',             " & vbCrLf &
                       "     COD_TIPO_LIVRO   = '" & EscaparSql(strControlado._sTipoLivro) & "',                  " & vbCrLf &
                       "     DSC_LISTA        = '" & EscaparSql(strControlado._sDscLista) & "',                   " & vbCrLf &
                       "     FLG_BMPO         = '" & strControlado._cFlgBMPO & "',                    " & vbCrLf &
                       "     FLG_MENSAL       = '" & strControlado._cFlgMensal & "',                  " & vbCrLf &
                       "     QTD_PADRAO       = '" & EscaparSql(strControlado._sQtdPadrao.Replace(",", ".")) & "'," & vbCrLf &
                       "     FLG_SNGPC        = '" & strControlado._cFlgSNGPC & "'                    " & vbCrLf &
                       "     WHERE                                                       " & vbCrLf &
                       "     COD_PRODUTO      = '" & EscaparSql(strControlado._sCodProduto) & "' AND              " & vbCrLf &
                       "     COD_LOJA         = '" & EscaparSql(strControlado._sCodLoja) & "' AND                 " & vbCrLf &
                       "     COD_MS           = '" & EscaparSql(strControlado._sCodMSAtual) & "'                  " & vbCrLf

            ' Closes the ELSE block. Together with the earlier END, this makes the script a single
            ' IF…ELSE statement.
            strSql = strSql & " END " & vbCrLf

        Catch ex As Exception
            ' Unlike the other builders, this one reports the error to the user in a warning
            ' dialog. It then returns CStr(False), the text "False", so failure here is marked by
            ' that text rather than by the empty string the other builders return.
            MessageBox.Show(ex.Message, "Erro InserirControlado", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            strSql = CStr(False)
        End Try

        Return strSql
    End Function

End Class
