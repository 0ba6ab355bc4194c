' Builds SQL Server command text for inserting financial titles, title-to-sale links and several
' registration tables. Inserir_Titulo and Inserir_Titulo_Venda embed their values directly as
' quoted literals (via SqlLiteral) and wrap each INSERT in an IF NOT EXISTS guard, so running a
' batch twice does not add a second row. The registration builders instead return parameterized
' text with @ placeholders that the caller must bind before executing. InsertUsuario returns an
' insert-or-update batch. Most builders catch any exception and return String.Empty, so an empty
' result means the text could not be built.
Imports CnvSql.Apoio.Produto
Imports System.Data.SqlClient
Imports CnvSql.Apoio.MySql
Partial Public Class CommandCnvsql


#Region "Command Insert"
#Region "Contas a Receber "
    ''' <summary>
    ''' Turns a value into a T-SQL string literal by wrapping it in single quotes and doubling any
    ''' embedded quote, so O'Brien becomes 'O''Brien'. A Nothing value produces the empty literal ''
    ''' and never SQL NULL; callers that need NULL must check for it before calling.
    ''' </summary>
    Private Shared Function SqlLiteral(value As Object) As String
        Dim text As String = CStr(value)
        ' CStr(Nothing) yields Nothing, so without this line the Replace call below would throw a
        ' NullReferenceException.
        If text Is Nothing Then text = String.Empty
        Return "'" & text.Replace("'", "''") & "'"
    End Function
    ''' <summary>
    ''' The parameters are untyped, and each one is overwritten in place with the SQL fragment that
    ''' will be spliced into the batch. Code and text arguments become quoted literals or the bare
    ''' word NULL. Numeric arguments become invariant-style number text, or 0 when missing. The
    ''' returned batch inserts the title only when no row with the same client, number, generation
    ''' date and store already exists.
    ''' </summary>
    Public Shared Function Inserir_Titulo(snroTitulo, sdtaGeracao, sdtaVenc, sdtaPgt, _
                                          dvalorTotal, scodCliente, scodCaixa, dvalorPgt, dvalorEncargo, _
                                          dValorAcrescimo, dValorDesconto, sobservacao, scodEstTit, _
                                          sNroTituloGerado, sStatustitulo, dValorJuros, scodLojaGeracao, _
                                          sflagCta, sNroParcAtual) As String
        Dim Sql As String
        Try
            ' Nothing and DBNull are both mapped to an unquoted NULL. An empty string is not
            ' treated as missing here, so it is written as ''.
            If scodCaixa Is Nothing OrElse scodCaixa Is System.DBNull.Value Then
                scodCaixa = "NULL"
            Else
                scodCaixa = SqlLiteral(scodCaixa)
            End If

            If scodCliente Is Nothing OrElse scodCliente Is System.DBNull.Value Then
                scodCliente = "NULL"
            Else
                scodCliente = SqlLiteral(scodCliente)
            End If

            If scodEstTit Is Nothing OrElse scodEstTit Is System.DBNull.Value Then
                scodEstTit = "NULL"
            Else
                scodEstTit = SqlLiteral(scodEstTit)
            End If

            If scodLojaGeracao Is Nothing OrElse scodLojaGeracao Is System.DBNull.Value Then
                scodLojaGeracao = "NULL"
            Else
                scodLojaGeracao = SqlLiteral(scodLojaGeracao)
            End If

            ' Unlike the code fields above, the date fields also treat an empty string as missing
            ' and write NULL instead of an empty quoted literal.
            If sdtaGeracao Is Nothing OrElse sdtaGeracao Is System.DBNull.Value OrElse sdtaGeracao = String.Empty Then
                sdtaGeracao = "NULL"
            Else
                sdtaGeracao = SqlLiteral(sdtaGeracao)
            End If

            If sdtaPgt Is Nothing OrElse sdtaPgt Is System.DBNull.Value OrElse sdtaPgt = String.Empty Then
                sdtaPgt = "NULL"
            Else
                sdtaPgt = SqlLiteral(sdtaPgt)
            End If

            ' At this point sdtaGeracao has already been converted to either NULL or a quoted
            ' literal, so it is never empty and this branch always copies it. A missing due date
            ' therefore falls back to the generation date, or to NULL when that is missing too.
            ' Because the fragment is copied as it is, it is not quoted a second time.
            If sdtaVenc Is Nothing OrElse sdtaVenc Is System.DBNull.Value OrElse sdtaVenc = String.Empty Then
                If sdtaGeracao <> String.Empty Then
                    sdtaVenc = sdtaGeracao
                Else
                    sdtaVenc = "NULL"
                End If
            Else
                ' Only a due date that was actually supplied is quoted here, so the SqlLiteral
                ' call and the fallback branch above never both apply to the same value.
                sdtaVenc = SqlLiteral(sdtaVenc)
            End If

            If snroTitulo Is Nothing OrElse snroTitulo Is System.DBNull.Value Then
                snroTitulo = "NULL"
            Else
                snroTitulo = SqlLiteral(snroTitulo)
            End If

            If sNroTituloGerado Is Nothing OrElse sNroTituloGerado Is System.DBNull.Value Then
                sNroTituloGerado = "NULL"
            Else
                sNroTituloGerado = SqlLiteral(sNroTituloGerado)
            End If

            If sobservacao Is Nothing OrElse sobservacao Is System.DBNull.Value Then
                sobservacao = "NULL"
            Else
                sobservacao = SqlLiteral(sobservacao)
            End If

            If sStatustitulo Is Nothing OrElse sStatustitulo Is System.DBNull.Value Then
                sStatustitulo = "NULL"
            Else
                sStatustitulo = SqlLiteral(sStatustitulo)
            End If

            ' Each amount is rendered with ToString and then has every comma replaced by a dot, so
            ' that text formatted with a comma decimal separator is accepted by T-SQL. For
            ' example, 12,5 becomes 12.5. The result is spliced in without quotes, and a missing
            ' amount becomes the number 0, not NULL.
            If dValorAcrescimo Is Nothing OrElse dValorAcrescimo Is System.DBNull.Value Then
                dValorAcrescimo = 0
            Else
                dValorAcrescimo = dValorAcrescimo.ToString.Replace(",", ".")
            End If

            If dValorDesconto Is Nothing OrElse dValorDesconto Is System.DBNull.Value Then
                dValorDesconto = 0
            Else
                dValorDesconto = dValorDesconto.ToString.Replace(",", ".")
            End If

            If dvalorEncargo Is Nothing OrElse dvalorEncargo Is System.DBNull.Value Then
                dvalorEncargo = 0
            Else
                dvalorEncargo = dvalorEncargo.ToString.Replace(",", ".")
            End If

            If dValorJuros Is Nothing OrElse dValorJuros Is System.DBNull.Value Then
                dValorJuros = 0
            Else
                dValorJuros = dValorJuros.ToString.Replace(",", ".")
            End If

            If dvalorPgt Is Nothing OrElse dvalorPgt Is System.DBNull.Value Then
                dvalorPgt = 0
            Else
                dvalorPgt = dvalorPgt.ToString.Replace(",", ".")
            End If

            If dvalorTotal Is Nothing OrElse dvalorTotal Is System.DBNull.Value Then
                dvalorTotal = 0
            Else
                dvalorTotal = dvalorTotal.ToString.Replace(",", ".")
            End If

            If sflagCta Is Nothing OrElse sflagCta Is System.DBNull.Value Then
                sflagCta = "NULL"
            Else
                sflagCta = SqlLiteral(sflagCta)
            End If

            ' The installment number defaults to 1 when it is missing. Otherwise it is inserted
            ' unquoted and exactly as given, so it must already be valid numeric SQL text.
            If sNroParcAtual Is Nothing OrElse sNroParcAtual Is System.DBNull.Value Then
                sNroParcAtual = "1"
            End If

            ' This duplicate guard compares with plain equality. When any of the four key
            ' fragments is NULL, the comparison is unknown under default ANSI_NULLS, no row
            ' matches, and the INSERT always runs.
            Sql = " IF NOT EXISTS (SELECT TOP 1 NRO_TITULO_FINANCEIRO " &
                  " FROM TB_TITULO_FINANCEIRO " &
                  " WHERE " & _
                  " COD_RELACIONADO = " & scodCliente & " AND " & _
                  " NRO_TITULO_FINANCEIRO = " & snroTitulo & " AND " &
                  vbNewLine & " DTA_TITULO_FINANCEIRO = " & sdtaGeracao & " AND " &
                  vbNewLine & " COD_LOJA = " & scodLojaGeracao & ") " &
                  vbNewLine & " BEGIN " & vbNewLine
            ' The column list and the VALUES list are positional and must stay in the same order;
            ' a new column has to be added at the same position in both lists. The generation date
            ' fills both DTA_TITULO_FINANCEIRO and DTA_EMISSAO, and FLG_TITULO_FINANCEIRO is
            ' always the fixed literal 'C'.
            Sql += " INSERT INTO TB_TITULO_FINANCEIRO ( " & _
                     "NRO_TITULO_FINANCEIRO, " & _
                     " DTA_TITULO_FINANCEIRO, " & _
                     " DTA_EMISSAO, " & _
                     " DTA_VENCIMENTO, " & _
                     " DTA_PAGAMENTO, " & _
                     " VLR_TITULO, " & _
                     " COD_RELACIONADO, " & _
                     " COD_CAIXA, " & _
                     " VLR_PAGAMENTO, " & _
                     " VLR_ENCARGOS, " & _
                     " VLR_ACRESCIMO, " & _
                     " VLR_DESCONTO, " & _
                     " DSC_OBSERVACAO, " & _
                     " COD_ESTADO_TITULO, " & _
                     " NRO_TITULO_GERADO, " & _
                     " STS_TITULO_FINANCEIRO, " & _
                     " VLR_JUROS, " & _
                     " COD_LOJA, " & _
                     " FLG_TITULO_FINANCEIRO, " & _
                     " FLG_CTA, " & _
                     " NRO_PARCELA_ATUAL " & _
                     " ) VALUES ( " & _
                     " " & snroTitulo & ", " & _
                     " " & sdtaGeracao & ", " & _
                     " " & sdtaGeracao & ", " & _
                     " " & sdtaVenc & ", " & _
                     " " & sdtaPgt & ", " & _
                     " " & dvalorTotal & ", " & _
                     " " & scodCliente & ", " & _
                     " " & scodCaixa & ", " & _
                     " " & dvalorPgt & ", " & _
                     " " & dvalorEncargo & ", " & _
                     " " & dValorAcrescimo & ", " & _
                     " " & dValorDesconto & ", " & _
                     " " & sobservacao & ", " & _
                     " " & scodEstTit & ",  " & _
                     " " & sNroTituloGerado & ", " & _
                     " " & sStatustitulo & ", " & _
                     " " & dValorJuros & ", " & _
                     " " & scodLojaGeracao & ", " & _
                     " 'C', " & _
                     " " & sflagCta & ", " & _
                     " " & sNroParcAtual & " " & _
                     " ) " & vbNewLine
            ' This END closes the BEGIN opened after the existence check, so the guard and the
            ' INSERT have to be executed together as a single command.
            Sql += " END " & vbNewLine
        Catch ex As Exception
            ' Any failure while building the text yields an empty string instead of a partial
            ' batch.
            Sql = String.Empty
        End Try
        Return Sql
    End Function

    ''' <summary>
    ''' All arguments are typed as String and pass through SqlLiteral, so a Nothing argument becomes
    ''' '' rather than NULL. The duplicate key is client, title, sale and store; if only the
    ''' consumer or a date differs, the call inserts nothing.
    ''' </summary>
    Public Shared Function Inserir_Titulo_Venda(sCodConsumidor As String, sCodCliente As String, sNroTitulo As String,
                                          sDtTitulo As String, sCodLoja As String, sNroVenda As String,
                                          sDtVenda As String) As String
        Dim Sql As String
        Try
            Sql = " IF NOT EXISTS (SELECT NRO_VENDA FROM TB_TITULO_VENDA " &
                  " WHERE  COD_CLIENTE = " & SqlLiteral(sCodCliente) & " AND " &
                  " NRO_TITULO = " & SqlLiteral(sNroTitulo) & " AND " &
                  " NRO_VENDA = " & SqlLiteral(sNroVenda) & " AND " &
                  " COD_LOJA = " & SqlLiteral(sCodLoja) & ")" & vbNewLine &
                  " BEGIN " & vbNewLine
            ' The values are listed in the same order as the columns above, and both dates are
            ' inserted as the quoted text the caller provides.
            Sql += " Insert Into TB_TITULO_VENDA ( " &
                   "COD_CONSUMIDOR, " &
                   " COD_CLIENTE, " &
                   " NRO_TITULO, " &
                   " DTA_GERACAO_TITULO, " &
                   " COD_LOJA, " &
                   " NRO_VENDA, " &
                   " DTA_HRA_VENDA " &
                   " ) Values ( " &
                   " " & SqlLiteral(sCodConsumidor) & ", " &
                   " " & SqlLiteral(sCodCliente) & ", " &
                   " " & SqlLiteral(sNroTitulo) & ", " &
                   " " & SqlLiteral(sDtTitulo) & ", " &
                   " " & SqlLiteral(sCodLoja) & ", " &
                   " " & SqlLiteral(sNroVenda) & ", " &
                   " " & SqlLiteral(sDtVenda) & " " &
                   " ) " & vbNewLine
            ' This END closes the guard's BEGIN block.
            Sql += " END " & vbNewLine
        Catch ex As Exception
            Sql = String.Empty
        End Try
        Return Sql
    End Function

#End Region

#Region "Cadastros"


    Public Shared Function InsertTpfor() As String
        Dim Sql As String
        Try
            Sql = " INSERT INTO TB_TIPO_FABRICANTE (" & _
                  "  COD_TIPO_FABRICANTE, " & _
                  "  DSC_TIPO_FABRICANTE, " & _
                  "  DTA_ULT_ALTERACAO) " & _
                  " VALUES (" & _
                  "  @CODTIPOFABRICANTE, " & _
                  "  @DSCTIPOFABRICANTE, " & _
                  "  GETDATE()) "
        Catch ex As Exception
            Sql = String.Empty
        End Try
        Return Sql
    End Function

    Public Shared Function InsertTrib() As String
        Dim Sql As String
        Try
            Sql = " INSERT INTO TB_TRIBUTACAO(" & _
                  "  COD_TRIBUTACAO, " & _
                  "  DSC_TRIBUTACAO, " & _
                  "  DTA_ULT_ALTERACAO) " & _
                  " VALUES (" & _
                  "  @CODTRIBUTACAO, " & _
                  "  @DSCTRIBUTACAO, " & _
                  "  GETDATE()) "
        Catch ex As Exception
            Sql = String.Empty
        End Try

        Return Sql
    End Function
    Public Shared Function InsertSetor() As String
        Dim Sql As String

        Sql = " INSERT INTO TB_SETOR(" & _
              "  COD_SETOR, " & _
              "  DSC_SETOR) " & _
              " VALUES(" & _
              "  @CODSETOR, " & _
              "  @DSCSETOR)"

        Return Sql
    End Function
    Public Shared Function InsertSitTrib() As String
        Dim Sql As String
        Try
            Sql = " INSERT INTO TB_SITUACAO(" & _
                  "  COD_SITUACAO, " & _
                  "  DSC_SITUACAO, " & _
                  "  DTA_ULT_ALTERACAO) " & _
                  " VALUES (" & _
                  "  @CODSITUACAO, " & _
                  "  @DSCSITUACAO, " & _
                  "  GETDATE()) "

        Catch ex As Exception
            Sql = String.Empty
        End Try
        Return Sql
    End Function

    Public Shared Function InsertUncp() As String
        Dim Sql As String
        Try
            Sql = " INSERT INTO TB_GRUPO_PRODUTO (" & _
                  "  COD_GRUPO_PRODUTO, " & _
                  "  DSC_GRUPO_PRODUTO, " & _
                  "  DTA_ULT_ALTERACAO) " & _
                  " VALUES (" & _
                  "  @CODGRUPOPRODUTO, " & _
                  "  @DSCGRUPOPRODUTO, " & _
                  "  GETDATE()) "

        Catch ex As Exception
            Sql = String.Empty
        End Try
        Return Sql
    End Function

    Public Shared Function InsertUnva() As String
        Dim Sql As String
        Try
            Sql = " INSERT INTO TB_UNIDADE(" & _
                  "  COD_UNIDADE, " & _
                  "  DSC_UNIDADE, " & _
                  "  DTA_ULT_ALTERACAO) " & _
                  " VALUES (" & _
                  "  @CODUNIDADE, " & _
                  "  @DSCUNIDADE, " & _
                  "  GETDATE()) "

        Catch ex As Exception
            Sql = String.Empty
        End Try
        Return Sql
    End Function

    Public Shared Function InsertUsuario() As String
        Dim Sql As String
        Try
            Sql = "IF NOT EXISTS(SELECT COD_USUARIO_SISTEMA FROM TB_USUARIO_SISTEMA " &
                " WHERE " &
                " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA" &
                ")" & vbNewLine &
                " BEGIN" & vbNewLine &
                vbTab & vbTab & "INSERT INTO TB_USUARIO_SISTEMA(" & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "COD_USUARIO_SISTEMA," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_USUARIO_SISTEMA," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "CD_SENHA," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "CD_MAT," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "HR_STAMP," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "ID_LOGON," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "ID_TERMCX," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "DT_TERMCX," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "PC_CMS," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "ST_REG," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "COD_GRUPO_COMISSAO," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "EMAIL," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "COD_FABRICANTE," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "COD_CLIENTE," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "MASTER," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "ID_MODULO_LOGADO," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "COD_LOJA_LOGADO," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "FLAG_DESCONTO_PRAZO," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "ID_ALTERA_VALORES," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "LIM_DESC_DIGITADO," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES(" & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "@CODUSUARIOSISTEMA," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "@DSCUSUARIOSISTEMA," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "@CDSENHA," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "@CDMAT," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "@HRSTAMP," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "@IDLOGON," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "@IDTERMCX," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "@DTTERMCX," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "@PCCMS," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "@STREG," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "@CODGRUPOCOMISSAO," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "@EMAIL," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "@CODFABRICANTE," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "@CODCLIENTE," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "@MASTER," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "@IDMODULOLOGADO," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "@CODLOJALOGADO," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "@FLAGDESCONTOPRAZO," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "@IDALTERAVALORES," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "@LIMDESCDIGITADO," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE())" & vbTab & vbTab & vbNewLine &
                "END" & vbNewLine &
                "ELSE" & vbNewLine &
                "BEGIN" & vbNewLine
            ' Runs inside the ELSE branch. An existing row whose MASTER value is anything other
            ' than 'N', including NULL, makes the comparison false or unknown, so that row is left
            ' untouched.
            Sql += "IF (SELECT MASTER FROM TB_USUARIO_SISTEMA " &
                " WHERE " &
                " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA" &
                ") = 'N' " & vbNewLine &
                " BEGIN " & vbNewLine
            ' The SET list mirrors the insert columns, except for the key, and it also overwrites
            ' MASTER. An updated user can therefore change MASTER to another value, after which
            ' later runs of this batch leave that user unchanged.
            Sql += vbTab & vbTab & "UPDATE TB_USUARIO_SISTEMA SET " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_USUARIO_SISTEMA = @DSCUSUARIOSISTEMA," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "CD_SENHA = @CDSENHA," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "CD_MAT = @CDMAT," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "HR_STAMP = @HRSTAMP," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "ID_LOGON = @IDLOGON," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "ID_TERMCX = @IDTERMCX," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "DT_TERMCX = @DTTERMCX," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "PC_CMS = @PCCMS," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "ST_REG = @STREG," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "COD_GRUPO_COMISSAO = @CODGRUPOCOMISSAO," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "EMAIL = @EMAIL," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "COD_FABRICANTE = @CODFABRICANTE," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "COD_CLIENTE = @CODCLIENTE," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "MASTER = @MASTER," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "ID_MODULO_LOGADO = @IDMODULOLOGADO," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "COD_LOJA_LOGADO = @CODLOJALOGADO," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "FLAG_DESCONTO_PRAZO = @FLAGDESCONTOPRAZO," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "ID_ALTERA_VALORES = @IDALTERAVALORES," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "LIM_DESC_DIGITADO = @LIMDESCDIGITADO," & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO = GETDATE()" & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA" & vbTab & vbTab & vbNewLine
            ' The inner END closes the MASTER check and must come before the outer END that closes
            ' the ELSE block. Swapping or dropping either one leaves the batch unbalanced.
            Sql += " END" & vbNewLine
            Sql += "END" & vbNewLine
        Catch ex As Exception
            ' As with the other builders, any exception during building returns an empty string.
            Sql = String.Empty
        End Try
        Return Sql
    End Function

#End Region
#End Region

End Class
