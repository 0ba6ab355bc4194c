' Builds T-SQL command text for SQL Server and returns it as strings, covering promotion prices,
' customer contacts, fiscal classification resets, sale titles, sale status changes and sales
' rankings by product line and product. Every method is Shared and only concatenates text, and
' none of the shown methods opens a connection or runs the text, so the caller executes what it
' gets back. Values arrive as strings and are placed inside quoted literals, except SelectCep,
' which leaves a @NROCEP parameter for the caller to bind. Some results are fragments: ItensTitulo
' can return a bare condition, or a SELECT ending in AND that needs a condition appended. The
' COLLATION_NAME read by the Collate query suits the sCollate argument of VdaTit, so that pair is
' run in that order.
Partial Public Class StringConexao
    Shared oData As New Auxiliares.Data

    ''' <summary>
    ''' Returns one batch that refreshes the promotion's change date and then recomputes VLR_FINAL
    ''' and NRO_DESCONTO for this product in this promotion, using the product's VALOR_VENDA for
    ''' store sCodLoja as the base price. A nonzero dPerAtu also lowers each discount by that
    ''' percentage of itself. The closing cleanup statement of each branch must stay last, because
    ''' it catches negative values that the recalculations above it produce. If the store has no
    ''' TB_PRODUTO_ESTOQUE row for the product, the price subquery yields NULL and so does the
    ''' computed VLR_FINAL.
    ''' </summary>
    Shared Function AtualizaPromoProd(sCodProd As String, sCodLoja As String, sCodPromo As String, iCasasValor As Integer, dPerAtu As Decimal) As String
        Dim sSQL As String
        ' Doubles each single quote so the three codes can sit inside the quoted SQL literals
        ' below without ending them early.
        sCodProd = Replace(sCodProd, "'", "''")
        sCodLoja = Replace(sCodLoja, "'", "''")
        sCodPromo = Replace(sCodPromo, "'", "''")

        ' With no percentage to apply, the stored discounts are kept and only the values derived
        ' from them are recomputed against the current sale price.
        If dPerAtu = 0 Then
            ' Each statement ends with vbNewLine or a space before the next is appended, so the
            ' concatenated batch still separates statements.
            sSQL = " UPDATE TB_PROMOCAO SET DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                   " WHERE " & vbNewLine &
                   " COD_PROMOCAO = '" & sCodPromo & "'" & vbNewLine

            ' For promotions whose FLAG_TABELA is not 'F', the discount percentage is the source
            ' and the final price is derived: price 50.00 with NRO_DESCONTO 10 and iCasasValor 2
            ' gives 50 - 50*10/100 = 45.00. iCasasValor becomes the scale of DECIMAL(12, n), so it
            ' must lie between 0 and 12.
            sSQL = sSQL &
                   " UPDATE TB_PROMO_PRODUTO Set " & vbNewLine &
                   " VLR_FINAL =  CONVERT(Decimal(12," & iCasasValor & "),(Select VALOR_VENDA FROM TB_PRODUTO_ESTOQUE " &
                   " WHERE " &
                   " COD_PRODUTO = '" & sCodProd & "' AND " &
                   " COD_LOJA = '" & sCodLoja & "') - (((SELECT VALOR_VENDA FROM TB_PRODUTO_ESTOQUE " &
                   " WHERE " &
                   "COD_PRODUTO = '" & sCodProd & "' AND " &
                   " COD_LOJA = '" & sCodLoja & "') * NRO_DESCONTO) /100)), " & vbNewLine &
                   " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                   " WHERE " & vbNewLine &
                   " COD_PRODUTO = '" & sCodProd & "' AND " & vbNewLine &
                   " COD_PROMOCAO = '" & sCodPromo & "' AND " & vbNewLine &
                   " ((SELECT FLAG_TABELA FROM TB_PROMOCAO WHERE COD_PROMOCAO =  TB_PROMO_PRODUTO.COD_PROMOCAO) <> 'F' OR " & vbNewLine &
                   " (SELECT FLAG_TABELA FROM TB_PROMOCAO WHERE COD_PROMOCAO =  TB_PROMO_PRODUTO.COD_PROMOCAO) = 'Q') "
            ' For 'F' promotions it works the other way: the stored final price is the source and
            ' the discount is derived from it. VLR_FINAL 40.00 against price 50.00 gives 100 -
            ' 40*100/50 = 20.00.
            sSQL = sSQL &
                   " UPDATE TB_PROMO_PRODUTO SET " & vbNewLine &
                   " NRO_DESCONTO =  CONVERT(DECIMAL(12,2),100 - (( VLR_FINAL * 100) / (SELECT VALOR_VENDA FROM TB_PRODUTO_ESTOQUE " & vbNewLine &
                   "                                                                         WHERE " & vbNewLine &
                   "                                                                         COD_PRODUTO = '" & sCodProd & "' AND " & vbNewLine &
                   "                                                                         COD_LOJA = '" & sCodLoja & "'))), " & vbNewLine &
                   " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                   " WHERE " & vbNewLine &
                   " COD_PRODUTO = '" & sCodProd & "' AND " & vbNewLine &
                   " COD_PROMOCAO = '" & sCodPromo & "' AND " & vbNewLine &
                   " (SELECT FLAG_TABELA FROM TB_PROMOCAO WHERE COD_PROMOCAO =  TB_PROMO_PRODUTO.COD_PROMOCAO) = 'F' AND " & vbNewLine &
                   " (SELECT FLAG_TABELA FROM TB_PROMOCAO WHERE COD_PROMOCAO =  TB_PROMO_PRODUTO.COD_PROMOCAO) <> 'Q' "
            ' Any row left with a negative discount or price is reset to no discount and a price
            ' of QTD_PAGUE times the unit price. A QTD_PAGUE that is NULL or 0 counts as 1, so
            ' price 50.00 with QTD_PAGUE NULL gives 50.00, and QTD_PAGUE 3 gives 150.00.
            sSQL = sSQL &
                   " UPDATE TB_PROMO_PRODUTO SET " & vbNewLine &
                   " NRO_DESCONTO = 0 , " & vbNewLine &
                   " VLR_FINAL = CASE WHEN ISNULL(QTD_PAGUE,1) = 0 THEN 1 ELSE ISNULL(QTD_PAGUE,1) END *  (SELECT VALOR_VENDA FROM TB_PRODUTO_ESTOQUE " & vbNewLine &
                   "                                                                         WHERE " & vbNewLine &
                   "                                                                         COD_PRODUTO = '" & sCodProd & "' AND " & vbNewLine &
                   "                                                                         COD_LOJA = '" & sCodLoja & "'), " & vbNewLine &
                   " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                   " WHERE " & vbNewLine &
                   " COD_PRODUTO = '" & sCodProd & "' AND " & vbNewLine &
                   " COD_PROMOCAO = '" & sCodPromo & "' AND " & vbNewLine &
                   " (NRO_DESCONTO < 0 OR VLR_FINAL < 0 ) " & vbNewLine
        Else
            ' Both TB_PROMO_PRODUTO updates in this branch apply the same reduction formula and
            ' differ only in which FLAG_TABELA group they touch. Between them they cover every row
            ' the first branch would recalculate.
            sSQL = " UPDATE TB_PROMOCAO SET DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                   " WHERE " & vbNewLine &
                   " COD_PROMOCAO = '" & sCodPromo & "'" & vbNewLine

            ' The new discount is d - d*p/100. VLR_FINAL repeats that expression instead of
            ' reading NRO_DESCONTO, because within one UPDATE, SQL Server evaluates every SET
            ' expression against the row's old values. With d = 20 and p = 25 the discount becomes
            ' 15, and price 50 gives 50 - 50*15/100 = 42.50. dPerAtu is formatted in the current
            ' culture, so a decimal comma, as in 12,5, is turned into 12.5 before SQL parses it as
            ' a number.
            sSQL = sSQL &
                   " UPDATE TB_PROMO_PRODUTO Set " & vbNewLine &
                   " VLR_FINAL =  CONVERT(Decimal(12," & iCasasValor & "),(Select VALOR_VENDA FROM TB_PRODUTO_ESTOQUE " &
                   " WHERE " &
                   " COD_PRODUTO = '" & sCodProd & "' AND " &
                   " COD_LOJA = '" & sCodLoja & "') - (((SELECT VALOR_VENDA FROM TB_PRODUTO_ESTOQUE " &
                   " WHERE " &
                   "COD_PRODUTO = '" & sCodProd & "' AND " &
                   " COD_LOJA = '" & sCodLoja & "') * (NRO_DESCONTO - ((NRO_DESCONTO * " & dPerAtu.ToString.Replace(",", ".") &
                   ") / 100))) /100)), " & vbNewLine &
                   " NRO_DESCONTO = CONVERT(Decimal(12,2), NRO_DESCONTO - ((NRO_DESCONTO * " & dPerAtu.ToString.Replace(",", ".") & ") / 100)), " & vbNewLine &
                   " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                   " WHERE " & vbNewLine &
                   " COD_PRODUTO = '" & sCodProd & "' AND " & vbNewLine &
                   " COD_PROMOCAO = '" & sCodPromo & "' AND " & vbNewLine &
                   " ((SELECT FLAG_TABELA FROM TB_PROMOCAO WHERE COD_PROMOCAO =  TB_PROMO_PRODUTO.COD_PROMOCAO) <> 'F' OR " & vbNewLine &
                   " (SELECT FLAG_TABELA FROM TB_PROMOCAO WHERE COD_PROMOCAO =  TB_PROMO_PRODUTO.COD_PROMOCAO) = 'Q') "
            ' This is the same reduction as the statement above, applied to the 'F' promotions.
            ' Here the stored final price is recomputed from the reduced discount rather than left
            ' as the source.
            sSQL = sSQL &
                   " UPDATE TB_PROMO_PRODUTO Set " & vbNewLine &
                   " VLR_FINAL =  CONVERT(Decimal(12," & iCasasValor & "),(Select VALOR_VENDA FROM TB_PRODUTO_ESTOQUE " &
                   " WHERE " &
                   " COD_PRODUTO = '" & sCodProd & "' AND " &
                   " COD_LOJA = '" & sCodLoja & "') - (((SELECT VALOR_VENDA FROM TB_PRODUTO_ESTOQUE " &
                   " WHERE " &
                   "COD_PRODUTO = '" & sCodProd & "' AND " &
                   " COD_LOJA = '" & sCodLoja & "') * (NRO_DESCONTO - ((NRO_DESCONTO * " & dPerAtu.ToString.Replace(",", ".") & ") / 100))) /100)), " & vbNewLine &
                   " NRO_DESCONTO = CONVERT(Decimal(12,2), NRO_DESCONTO - ((NRO_DESCONTO * " & dPerAtu.ToString.Replace(",", ".") & ") / 100)), " & vbNewLine &
                   " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                   " WHERE " & vbNewLine &
                   " COD_PRODUTO = '" & sCodProd & "' AND " & vbNewLine &
                   " COD_PROMOCAO = '" & sCodPromo & "' AND " & vbNewLine &
                   " ((SELECT FLAG_TABELA FROM TB_PROMOCAO WHERE COD_PROMOCAO =  TB_PROMO_PRODUTO.COD_PROMOCAO) = 'F' AND " & vbNewLine &
                   " (SELECT FLAG_TABELA FROM TB_PROMOCAO WHERE COD_PROMOCAO =  TB_PROMO_PRODUTO.COD_PROMOCAO) <> 'Q') "
            ' This cleanup is identical to the one in the zero-percentage branch. A reduction
            ' cannot make the discount negative when dPerAtu is between 0 and 100, but a larger
            ' percentage can.
            sSQL = sSQL &
                   " UPDATE TB_PROMO_PRODUTO SET " & vbNewLine &
                   " NRO_DESCONTO = 0 , " & vbNewLine &
                   " VLR_FINAL = CASE WHEN ISNULL(QTD_PAGUE,1) = 0 THEN 1 ELSE ISNULL(QTD_PAGUE,1) END *  (SELECT VALOR_VENDA FROM TB_PRODUTO_ESTOQUE " & vbNewLine &
                   "                                                                         WHERE " & vbNewLine &
                   "                                                                         COD_PRODUTO = '" & sCodProd & "' AND " & vbNewLine &
                   "                                                                         COD_LOJA = '" & sCodLoja & "'), " & vbNewLine &
                   " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                   " WHERE " & vbNewLine &
                   " COD_PRODUTO = '" & sCodProd & "' AND " & vbNewLine &
                   " COD_PROMOCAO = '" & sCodPromo & "' AND " & vbNewLine &
                   " (NRO_DESCONTO < 0 OR VLR_FINAL < 0 ) " & vbNewLine
        End If

        Return sSQL
    End Function

    ''' <summary>
    ''' Returns a query for one NOME_CONTATO of the customer, taken from rows typed 'EMAIL' or whose
    ''' text contains an at sign.
    ''' </summary>
    Shared Function Contato(sCliente As String) As String
        Dim sSQL As String
        Try
            ' CHARINDEX returns the position of '@', counting from 1, or 0 when it is absent, so
            ' >= 1 means the character is present anywhere in the value.
            sSQL = " Select TOP 1 " & vbNewLine &
                   " NOME_CONTATO " & vbNewLine &
                   " FROM TB_CONTATO (NOLOCK) " & vbNewLine &
                   " WHERE " & vbNewLine &
                   " (DSC_CONTATO='EMAIL' OR CHARINDEX('@',NOME_CONTATO,0) >= 1) AND " & vbNewLine &
                   " COD_CLIENTE='" & sCliente & "'"
        Catch ex As Exception
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function

    ''' <summary>
    ''' Returns a catalog query that reads the collation of column NRO_TITULO in table
    ''' TB_TITULO_VENDA. Its single value is meant to be passed to VdaTit as sCollate.
    ''' </summary>
    Shared Function Collate() As String
        Dim sSQL As String = " SELECT " & vbNewLine &
                             " COLLATION_NAME " & vbNewLine &
                             " FROM SYS.COLUMNS C  " & vbNewLine &
                             " LEFT OUTER JOIN SYS.TABLES T ON " & vbNewLine &
                             " T.OBJECT_ID = C.OBJECT_ID " & vbNewLine &
                             " WHERE " & vbNewLine &
                             " C.NAME = 'NRO_TITULO' AND " & vbNewLine &
                             " T.NAME = 'TB_TITULO_VENDA' " & vbNewLine

        Return sSQL
    End Function

    ''' <summary>
    ''' Returns a batch that clears a store's operation data and its fiscal operations, then sets
    ''' DTA_TABDIV to NULL in that store's TB_DOWN row. An empty sTipoOper removes every operation
    ''' type. Because VB string comparison treats Nothing as equal to String.Empty, a Nothing
    ''' argument behaves the same way.
    ''' </summary>
    Shared Function DeleteOperacaoTotal(sCodLoja As String, sTipoOper As String)
        Dim sSQL As Object
        sSQL = " DELETE TB_DADOS_OPERACAO " & vbNewLine &
               " WHERE " & vbNewLine &
               " COD_LOJA = '" & sCodLoja & "' " & vbNewLine

        ' The type filter must be appended straight after this DELETE's WHERE clause and before
        ' the next statement starts, or it would attach to the wrong statement.
        If sTipoOper <> String.Empty Then
            sSQL = sSQL & " AND FLG_TIPO_OPERACAO = '" & sTipoOper & "'" & vbNewLine
        End If

        ' Fiscal operations classified 'ZZ' are kept. InicializaNcm assigns the same 'ZZ' code to
        ' products when that classification exists.
        sSQL = sSQL & " DELETE TB_OPERACAO_FISCAL " & vbNewLine &
                      " WHERE " & vbNewLine &
                      " COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine &
                      " COD_CLASSIFICACAO <> 'ZZ' " & vbNewLine

        If sTipoOper <> String.Empty Then
            sSQL = sSQL & " AND FLG_TIPO_OPERACAO = '" & sTipoOper & "'" & vbNewLine
        End If

        ' This runs last, after both deletes, and applies to the store regardless of sTipoOper.
        sSQL = sSQL & " UPDATE TB_DOWN SET DTA_TABDIV = NULL WHERE COD_LOJA = '" & sCodLoja & "'"

        Return sSQL
    End Function

    ''' <summary>
    ''' Returns a batch that detaches every product from its fiscal classification and, when bApaga
    ''' is True, then deletes the classifications that nothing references any more.
    ''' </summary>
    Shared Function InicializaNcm(bApaga As Boolean) As String

        ' The UPDATE has no WHERE, so it touches every row of TB_PRODUTO_BASICO. Products move to
        ' 'ZZ' when that classification exists and to NULL otherwise.
        Dim sSQL As String = " IF EXISTS(SELECT DSC_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE COD_CLASSIFICACAO = 'ZZ')" & vbNewLine &
                             " BEGIN " & vbNewLine &
                             "      UPDATE TB_PRODUTO_BASICO SET " & vbNewLine &
                             "      COD_CLASSIFICACAO = 'ZZ', " & vbNewLine &
                             "      DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                             " END " & vbNewLine &
                             " ELSE " & vbNewLine &
                             " BEGIN " & vbNewLine &
                             "      UPDATE TB_PRODUTO_BASICO SET " & vbNewLine &
                             "      COD_CLASSIFICACAO = NULL, " & vbNewLine &
                             "      DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                             " END " & vbNewLine

        ' This delete runs after the reset in the same batch, so product rows no longer hold their
        ' old codes. A classification survives only if products now point to it ('ZZ') or if
        ' TB_OPERACAO_FISCAL or TB_DADOS_OPERACAO still use it.
        If bApaga Then
            sSQL = sSQL & " DELETE TB_CLASSIFICACAO" & vbNewLine &
                      " WHERE" & vbNewLine &
                      " (SELECT TOP 1 COD_CLASSIFICACAO FROM TB_PRODUTO_BASICO WHERE COD_CLASSIFICACAO = TB_CLASSIFICACAO.COD_CLASSIFICACAO) IS NULL AND" & vbNewLine &
                      " (SELECT TOP 1 COD_CLASSIFICACAO FROM TB_OPERACAO_FISCAL WHERE COD_CLASSIFICACAO = TB_CLASSIFICACAO.COD_CLASSIFICACAO) IS NULL AND" & vbNewLine &
                      " (SELECT TOP 1 COD_CLASSIFICACAO FROM TB_DADOS_OPERACAO WHERE COD_CLASSIFICACAO = TB_CLASSIFICACAO.COD_CLASSIFICACAO) IS NULL" & vbNewLine
        End If

        Return sSQL
    End Function

    ''' <summary>
    ''' sTipo is upper-cased before matching, so 'a' and 'A' are the same. It must not be Nothing,
    ''' since ToUpper is called on it. Any value other than A or B returns an empty string.
    ''' </summary>
    Shared Function ItensTitulo(sTipo As String, sNroVda As String, sDtaVda As String, sCodLoja As String) As String
        Dim sSQL As String = String.Empty
        'Tipo : A = TITULO   B = ITENS
        Select Case sTipo.ToUpper
            ' Returns only a parenthesised condition naming one sale by movement number, date and
            ' store, with no SELECT around it.
            Case "A"
                sSQL = "(NRO_MOVIMENTACAO = '" & sNroVda & "' AND " & " DTA_MOVIMENTACAO = '" & sDtaVda & "' AND " & " COD_LOJA = '" & sCodLoja & "') " & vbNewLine

            Case "B"
                ' Returns a SELECT over sold items ('V') that have a positive IDE_SEQFIS, ending
                ' in a dangling AND. The caller must append a condition before running it, and the
                ' fragment from case A has the form that fits there. Style 112 turns
                ' DTA_MOVIMENTACAO into digits ordered year, month, day with no separators.
                sSQL = " SELECT " & vbNewLine &
                       " NRO_MOVIMENTACAO, " & vbNewLine &
                       " CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) AS DTA_MOVIMENTACAO , " & vbNewLine &
                       " COD_LOJA, " & vbNewLine &
                       " COD_PRODUTO, " & vbNewLine &
                       " DSC_PRODUTO, " & vbNewLine &
                       " ISNULL(IDE_SEQFIS,0) AS IDE_SEQFIS, " & vbNewLine &
                       " ISNULL(VLR_DESC_1,0) AS VLR_DESC_1, " & vbNewLine &
                       " ISNULL(VLR_DESC_2,0) AS VLR_DESC_2, " & vbNewLine &
                       " ISNULL(VLR_DESC_3,0) AS VLR_DESC_3, " & vbNewLine &
                       " ISNULL(VLR_DESC_CAIXA,0) AS VLR_DESC_CAIXA, " & vbNewLine &
                       " ISNULL(VLR_DESC_TOTAL,0) AS VLR_DESC_TOTAL," & vbNewLine &
                       " ISNULL(VLR_ITEM,0) AS VLR_ITEM, " & vbNewLine &
                       " ISNULL(QTD_PEDIDO,0) AS QTD_PEDIDO, " & vbNewLine &
                       " ISNULL(VLR_LIQUIDO,0) AS VLR_LIQUIDO, " & vbNewLine &
                       " DSC_CLASSIFICACAO, " & vbNewLine &
                       " FLG_OPERACAO " & vbNewLine &
                       " FROM TB_ITENS_MOVIMENTACAO " & vbNewLine &
                       " WHERE " & vbNewLine &
                       " FLG_MOVIMENTACAO = 'V' AND " & vbNewLine &
                       " ISNULL(IDE_SEQFIS,0) > 0 AND " & vbNewLine

        End Select

        Return sSQL
    End Function

    Shared Function SelectCep(bPrimeiro As Boolean) As String
        Dim sSQL As String

        Try
            If bPrimeiro Then
                sSQL = " SELECT TOP 1 " & vbNewLine &
                       " NRO_CEP, " & vbNewLine &
                       " DSC_ENDERECO, " & vbNewLine &
                       " DSC_MUNICIPIO, " & vbNewLine &
                       " COD_MUNICIPIO, " & vbNewLine &
                       " UF, " & vbNewLine &
                       " COD_USUARIO, " & vbNewLine &
                       " DTA_ULT_ALTERACAO " & vbNewLine &
                       " FROM TB_CEP (NOLOCK) "
            Else
                sSQL = " SELECT " & vbNewLine &
                       " NRO_CEP, " & vbNewLine &
                       " DSC_ENDERECO, " & vbNewLine &
                       " DSC_MUNICIPIO, " & vbNewLine &
                       " COD_MUNICIPIO, " & vbNewLine &
                       " UF, " & vbNewLine &
                       " COD_USUARIO, " & vbNewLine &
                       " DTA_ULT_ALTERACAO " & vbNewLine &
                       " FROM TB_CEP (NOLOCK) " & vbNewLine &
                       " WHERE " & vbNewLine &
                       " NRO_CEP = @NROCEP "
            End If

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL
    End Function

    ''' <summary>
    ''' Returns a query for the TB_EMP_PROJ rows of company sContrato, including the database host,
    ''' user, password, database name and remote host columns. Several rows come back if the company
    ''' has several projects.
    ''' </summary>
    Shared Function SelectProjeto(sContrato As String) As String
        Dim sSQL As String

        Try
            sSQL = " SELECT " & vbNewLine &
                   " ID, " & vbNewLine &
                   " ID_EMPRESA, " & vbNewLine &
                   " ID_PROJETO, " & vbNewLine &
                   " BD_HOST, " & vbNewLine &
                   " BD_USER, " & vbNewLine &
                   " BD_PASSWORD, " & vbNewLine &
                   " BD_BANCO, " & vbNewLine &
                   " BD_HOST_REMOTO " & vbNewLine &
                   " FROM TB_EMP_PROJ  " & vbNewLine &
                   " WHERE  " & vbNewLine &
                   " ID_EMPRESA = '" & sContrato & "' " & vbNewLine

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL
    End Function

    ''' <summary>
    ''' Returns a batch that starts from one sale title, follows the chain of financial titles
    ''' generated from it, and emits one result set for each title in the chain that has a row in
    ''' TB_TITULO_VENDA. The work table's name includes sLoja, so sLoja must be text that can form
    ''' part of an identifier.
    ''' </summary>
    Shared Function VdaTit(sNroTit As String, sCodCli As String, sDtaTit As String, sLoja As String, sCollate As String) As String
        Dim sSQL As String

        sSQL = " DECLARE @NROTITULO VARCHAR(15),   " & vbNewLine &
               " @CODRELACIONADO VARCHAR(15),  " & vbNewLine &
               " @NROGERADO VARCHAR(15), " & vbNewLine &
               " @COUNT INT, " & vbNewLine &
               " @TABELA INT, " & vbNewLine &
               " @DTATIT DATETIME " & vbNewLine

        ' sDtaTit is assigned to a DATETIME variable, so it must be in a format that SQL Server
        ' converts under the session's date settings.
        sSQL = sSQL & "  SELECT @NROTITULO = '" & sNroTit & "',    " & vbNewLine &
                      " @CODRELACIONADO = '" & sCodCli & "',  " & vbNewLine &
                      " @NROGERADO = '" & sNroTit & "' , " & vbNewLine &
                      " @COUNT = 1, " & vbNewLine &
                      " @DTATIT = '" & sDtaTit & "' " & vbNewLine

        ' NRO_TITULO takes the collation passed in. Without it, the temporary table would use the
        ' tempdb default collation, and the later joins to TB_TITULO_VENDA.NRO_TITULO could fail
        ' with a collation conflict.
        sSQL = sSQL & "  CREATE TABLE #TITULO" & sLoja & "( " & vbNewLine &
                      " NRO_TITULO VARCHAR(15) COLLATE " & sCollate & ",  " & vbNewLine &
                      " DTA_TITULO DATETIME, " & vbNewLine &
                      " IDE_SEQFIS INT) " & vbNewLine

        ' The starting title is seeded with IDE_SEQFIS 1, and the loop below begins by visiting
        ' that row.
        sSQL = sSQL & "  INSERT INTO #TITULO" & sLoja & " ( " & vbNewLine &
                      " NRO_TITULO,  " & vbNewLine &
                      " DTA_TITULO,  " & vbNewLine &
                      " IDE_SEQFIS) " & vbNewLine &
                      " VALUES( " & vbNewLine &
                      " @NROTITULO, " & vbNewLine &
                      " @DTATIT, " & vbNewLine &
                      " 1) " & vbNewLine

        ' @COUNT walks the rows in IDE_SEQFIS order, and the row count is re-read on every pass,
        ' so titles found during the walk are visited too. Each pass reads the title at @COUNT and
        ' inserts the titles generated from it for the same customer. It numbers them from @TABELA
        ' + 1 upward, so the numbers stay consecutive. Example: start T1 at 1, and T1 generated T3
        ' and T2. They get 2 and 3 in descending title order. Passes 2 and 3 then visit them. The
        ' walk stops when @COUNT passes the last number.
        sSQL = sSQL & "  WHILE @COUNT <= (SELECT COUNT(*) FROM #TITULO" & sLoja & ") " & vbNewLine &
                      "  BEGIN " & vbNewLine &
                      "  " & vbNewLine &
                      " 	  " & vbNewLine &
                      " 	SELECT @NROTITULO = (SELECT NRO_TITULO  " & vbNewLine &
                      " 						 FROM #TITULO" & sLoja & "  " & vbNewLine &
                      " 						 WHERE  " & vbNewLine &
                      " 						 IDE_SEQFIS = @COUNT),  " & vbNewLine &
                      " 			@TABELA = (SELECT COUNT(*) FROM #TITULO" & sLoja & ") " & vbNewLine &
                      " 	INSERT INTO #TITULO" & sLoja & "( " & vbNewLine &
                      " 	NRO_TITULO, " & vbNewLine &
                      " 	DTA_TITULO, " & vbNewLine &
                      " 	IDE_SEQFIS) " & vbNewLine &
                      " 	(( SELECT " & vbNewLine &
                      " 	NRO_TITULO_FINANCEIRO, " & vbNewLine &
                      " 	DTA_TITULO_FINANCEIRO, " & vbNewLine &
                      " 	ROW_NUMBER() OVER (ORDER BY NRO_TITULO_FINANCEIRO DESC) + @TABELA " & vbNewLine &
                      " 	FROM TB_TITULO_FINANCEIRO  " & vbNewLine &
                      " 	WHERE " & vbNewLine &
                      " 	NRO_TITULO_GERADO = @NROTITULO AND " & vbNewLine &
                      " 	COD_RELACIONADO = @CODRELACIONADO )) " & vbNewLine &
                      "  " & vbNewLine &
                      " 	IF EXISTS(SELECT TV.NRO_TITULO FROM #TITULO" & sLoja & " T " & vbNewLine &
                      " 								   LEFT OUTER JOIN TB_TITULO_VENDA TV (NOLOCK) ON " & vbNewLine &
                      " 									TV.NRO_TITULO = T.NRO_TITULO AND " & vbNewLine &
                      " 									TV.DTA_GERACAO_TITULO = T.DTA_TITULO " & vbNewLine &
                      " 									WHERE " & vbNewLine &
                      " 									TV.NRO_TITULO IS NOT NULL AND " & vbNewLine &
                      " 									T.IDE_SEQFIS = @COUNT) " & vbNewLine &
                      " 	BEGIN " & vbNewLine &
                      " 			SELECT " & vbNewLine &
                      " 			TV.*, " & vbNewLine &
                      "          ISNULL(V.PER_FATURA,0) AS PER_FATURA, " & vbNewLine &
                      "          isnull(V.STS_DEVOLUCAO,'') AS STS_DEVOLUCAO " & vbNewLine &
                      " 			FROM #TITULO" & sLoja & " T " & vbNewLine &
                      " 			LEFT OUTER JOIN TB_TITULO_VENDA TV (NOLOCK) ON " & vbNewLine &
                      " 			TV.NRO_TITULO = T.NRO_TITULO AND " & vbNewLine &
                      " 			TV.DTA_GERACAO_TITULO = T.DTA_TITULO " & vbNewLine &
                      "          LEFT OUTER JOIN TB_VENDAS V (NOLOCK) ON " & vbNewLine &
                      "          V.COD_LOJA = TV.COD_LOJA AND " & vbNewLine &
                      "          V.NRO_VENDA = TV.NRO_VENDA AND " & vbNewLine &
                      "          V.DTA_HRA_VENDA = TV.DTA_HRA_VENDA " & vbNewLine &
                      " 			WHERE " & vbNewLine &
                      " 			TV.NRO_TITULO IS NOT NULL AND " & vbNewLine &
                      " 			T.IDE_SEQFIS = @COUNT " & vbNewLine &
                      " 	END " & vbNewLine &
                      " 	SELECT @COUNT = @COUNT + 1 " & vbNewLine &
                      "  END  " & vbNewLine

        ' Dropping the table at the end lets the same session run the batch again for the same
        ' store, since CREATE TABLE fails when that name already exists.
        sSQL = sSQL & "  DROP TABLE #TITULO" & sLoja & " " & vbNewLine

        Return sSQL
    End Function

    ''' <summary>
    ''' Returns the promotions that contain the product, each with QTD_LOJAS, the number of stores
    ''' linked to that promotion. An empty sCodLoja lists them all. Otherwise only promotions linked
    ''' to that store are listed.
    ''' </summary>
    Shared Function VerificaPromoProd(sCodProd As String, sCodLoja As String) As String
        Dim sSQL As String
        sSQL = " SELECT " & vbNewLine &
               " COD_PROMOCAO, " & vbNewLine &
               " COD_PRODUTO, " & vbNewLine &
               " ISNULL((SELECT COUNT(*) FROM TB_PROMO_LOJA WHERE COD_PROMOCAO = TB_PROMO_PRODUTO.COD_PROMOCAO),0) AS QTD_LOJAS " & vbNewLine &
               " FROM TB_PROMO_PRODUTO (NOLOCK) " & vbNewLine &
               " WHERE " & vbNewLine &
               " COD_PRODUTO = '" & sCodProd & "' " & vbNewLine
        ' The IN subquery is correlated with the outer row, so it only asks whether this row's
        ' promotion has a TB_PROMO_LOJA entry for the store.
        If sCodLoja <> String.Empty Then
            sSQL = sSQL & " AND COD_PROMOCAO IN (SELECT COD_PROMOCAO FROM TB_PROMO_LOJA (NOLOCK)  WHERE  COD_PROMOCAO = TB_PROMO_PRODUTO.COD_PROMOCAO AND  COD_LOJA = '" &
                          sCodLoja & "') " & vbNewLine
        End If

        Return sSQL
    End Function

    ''' <summary>
    ''' Returns a batch that sets status 'Q' on one sale across four tables. The sale is identified
    ''' by number, store and sDtVda, and sDtVda is compared for equality with each table's date
    ''' column, so it must carry the same date and time that was stored.
    ''' </summary>
    Shared Function UpdateSTS(sNroVda As String, sDtVda As String, sCodLoja As String, sNroTit As String, sDtaPgto As String) As String
        Dim sSQL As String

        ' Payments are matched by NRO_PAGAMENTO equal to the sale number, and the match on
        ' DTA_HRA_MOVIMENTACAO requires the exact stored date and time.
        sSQL = " UPDATE TB_PAGAMENTOS SET " & vbNewLine &
               " STS_PAGAMENTO = 'Q' " & vbNewLine &
               " WHERE " & vbNewLine &
               " NRO_PAGAMENTO = '" & sNroVda & "' AND " & vbNewLine &
               " DTA_HRA_MOVIMENTACAO = '" & sDtVda & "' AND " & vbNewLine &
               " COD_LOJA = '" & sCodLoja & "' " & vbNewLine

        ' Only item rows flagged 'V' are changed, so other movement types that share the same
        ' number and date stay as they are.
        sSQL = sSQL & " UPDATE TB_ITENS_MOVIMENTACAO SET " & vbNewLine &
                      " STS_ITEM_MOVIMENTACAO = 'Q' " & vbNewLine &
                      " WHERE " & vbNewLine &
                      " FLG_MOVIMENTACAO = 'V' AND " & vbNewLine &
                      " NRO_MOVIMENTACAO = '" & sNroVda & "' AND " & vbNewLine &
                      " DTA_MOVIMENTACAO = '" & sDtVda & "' AND " & vbNewLine &
                      " COD_LOJA = '" & sCodLoja & "' " & vbNewLine

        sSQL = sSQL & " UPDATE TB_DADOS_VENDAS SET " & vbNewLine &
                      " STS_VENDA = 'Q' " & vbNewLine &
                      " WHERE " & vbNewLine &
                      " NRO_VENDA = '" & sNroVda & "' AND " & vbNewLine &
                      " COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine &
                      " DTA_HRA_VENDA = '" & sDtVda & "' " & vbNewLine

        ' The SET list of TB_VENDAS is built in pieces. The optional items start with commas, so
        ' they must come after STS_VENDA and before the WHERE appended below.
        sSQL = sSQL & " UPDATE TB_VENDAS SET " & vbNewLine &
                      " STS_VENDA = 'Q' " & vbNewLine

        ' When a title number is given, the sale also records it together with the payment date.
        If sNroTit <> String.Empty Then
            sSQL = sSQL & ", NRO_TITULO = '" & sNroTit & "' " & vbNewLine & ", DTA_PAGAMENTO = '" & sDtaPgto & "' " & vbNewLine
        End If

        sSQL = sSQL & " WHERE " & vbNewLine &
                                " NRO_VENDA = '" & sNroVda & "' AND " & vbNewLine &
                                " COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine &
                                " DTA_HRA_VENDA = '" & sDtVda & "' " & vbNewLine

        Return sSQL
    End Function

    ''' <summary>
    ''' Returns the TB_CURVAS rows of a store, that is COD_LOJA, IDE_ABC, FLG_ABC and PER_ABC, in
    ''' IDE_ABC order.
    ''' </summary>
    Shared Function Curva(sLoja As String) As String
        Dim sSQL As String

        sSQL = " SELECT " & vbNewLine &
               " COD_LOJA, " & vbNewLine &
               " IDE_ABC, " & vbNewLine &
               " FLG_ABC, " & vbNewLine &
               " PER_ABC " & vbNewLine &
               " FROM TB_CURVAS " & vbNewLine &
               " WHERE " & vbNewLine &
               " COD_LOJA = '" & sLoja & "' " & vbNewLine &
               " ORDER BY IDE_ABC " & vbNewLine

        Return sSQL
    End Function

    ''' <summary>
    ''' Returns, for each product line that has active products in the store, the quantity and net
    ''' value sold in that store between sDtInicio and sDtFinal. Cancelled sales ('C') and sales
    ''' with any devolution status are excluded.
    ''' </summary>
    Shared Function Linha(sLoja As String, sDtInicio As String, sDtFinal As String) As String
        Dim sSQL As String

        ' The range includes sDtInicio and excludes sDtFinal, so dates without a time cover whole
        ' days only up to the day before sDtFinal. Products without a line are grouped under ''
        ' and shown as 'INDETERMINADA'. Both sides of the subquery match use ISNULL(..., ''),
        ' because NULL = NULL is not true in SQL and the group without a line would otherwise
        ' always sum to 0. The sums count every product of the line, whatever its stock status.
        sSQL = " SELECT " & vbNewLine &
                   " ISNULL(PB.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbNewLine &
                   " ISNULL(LP.DSC_LINHA_PRODUTO,'INDETERMINADA') AS DSC_LINHA_PRODUTO, " & vbNewLine &
                   " ISNULL((SELECT SUM(QTD_PEDIDO)  " & vbNewLine &
                       " 		FROM TB_VENDAS V  " & vbNewLine &
                       " 		LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON " & vbNewLine &
                       " 		I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbNewLine &
                       " 		I.COD_LOJA = V.COD_LOJA AND " & vbNewLine &
                       " 		I.NRO_MOVIMENTACAO = V.NRO_VENDA " & vbNewLine &
                       " 		WHERE  " & vbNewLine &
                       " 		I.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND  " & vbNewLine &
                       " 		I.DTA_MOVIMENTACAO < '" & sDtFinal & "' AND  " & vbNewLine &
                       " 		I.FLG_MOVIMENTACAO = 'V' AND  " & vbNewLine &
                       " 		I.COD_LOJA = '" & sLoja & "' AND  " & vbNewLine &
                       " 		V.STS_VENDA <> 'C' AND " & vbNewLine &
                       " 		(V.STS_DEVOLUCAO IS NULL OR V.STS_DEVOLUCAO = '') AND " & vbNewLine &
                       " 		I.COD_PRODUTO IN (SELECT COD_PRODUTO  " & vbNewLine &
                       " 					    FROM TB_PRODUTO_BASICO  " & vbNewLine &
                       " 						WHERE  " & vbNewLine &
                       " 						ISNULL(COD_LINHA_PRODUTO,'') = ISNULL(PB.COD_LINHA_PRODUTO,''))),0) AS QTD_VENDIDO, " & vbNewLine &
                   " ISNULL((SELECT SUM(VLR_LIQUIDO)  " & vbNewLine &
                       " 		FROM TB_VENDAS V  " & vbNewLine &
                       " 		LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON " & vbNewLine &
                       " 		I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbNewLine &
                       " 		I.COD_LOJA = V.COD_LOJA AND " & vbNewLine &
                       " 		I.NRO_MOVIMENTACAO = V.NRO_VENDA " & vbNewLine &
                       " 		WHERE  " & vbNewLine &
                       " 		I.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND  " & vbNewLine &
                       " 		I.DTA_MOVIMENTACAO < '" & sDtFinal & "' AND  " & vbNewLine &
                       " 		I.FLG_MOVIMENTACAO = 'V' AND  " & vbNewLine &
                       " 		I.COD_LOJA = '" & sLoja & "' AND  " & vbNewLine &
                       " 		(V.STS_DEVOLUCAO IS NULL OR V.STS_DEVOLUCAO = '') AND " & vbNewLine &
                       " 		V.STS_VENDA <> 'C' AND " & vbNewLine &
                       " 		I.COD_PRODUTO IN (SELECT COD_PRODUTO  " & vbNewLine &
                       " 					      FROM TB_PRODUTO_BASICO  " & vbNewLine &
                       " 						  WHERE  " & vbNewLine &
                       " 						  ISNULL(COD_LINHA_PRODUTO,'') = ISNULL(PB.COD_LINHA_PRODUTO,''))),0) AS VLR_VENDIDO " & vbNewLine &
                   " FROM TB_PRODUTO_BASICO PB " & vbNewLine &
                   " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbNewLine &
                   " PE.COD_PRODUTO = PB.COD_PRODUTO " & vbNewLine &
                   " LEFT OUTER JOIN TB_LINHA_PRODUTO LP ON " & vbNewLine &
                   " LP.COD_LINHA_PRODUTO = PB.COD_LINHA_PRODUTO " & vbNewLine &
                   " WHERE " & vbNewLine &
                   " PE.STATUS_PRODUTO = 'A' AND " & vbNewLine &
                   " PE.COD_LOJA = '" & sLoja & "' " & vbNewLine &
                   " GROUP BY ISNULL(PB.COD_LINHA_PRODUTO,''), ISNULL(LP.DSC_LINHA_PRODUTO,'INDETERMINADA') " & vbNewLine &
                   " ORDER BY ISNULL(LP.DSC_LINHA_PRODUTO,'INDETERMINADA') " & vbNewLine

        Return sSQL
    End Function

    ''' <summary>
    ''' Returns one row per product stocked in the store, with the quantity and net value sold in
    ''' the same half-open date range as Linha. Sales with a devolution status are excluded. Unlike
    ''' Linha, this query applies no STS_VENDA filter and no product-status filter.
    ''' </summary>
    Shared Function Produto(sLoja As String, sDtInicio As String, sDtFinal As String) As String
        ' The rows are sorted by product line and, within each line, by quantity sold from highest
        ' to lowest. A product with no sales gets 0 rather than NULL through ISNULL.
        Dim sSQL As String = " SELECT " & vbNewLine &
                             " COD_LOJA, " & vbNewLine &
                             " ISNULL(COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbNewLine &
                             " PE.COD_PRODUTO, " & vbNewLine &
                             " ISNULL((SELECT SUM(QTD_PEDIDO) " & _
                             " FROM TB_VENDAS V  " & vbNewLine &
                             " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON  " & vbNewLine &
                             " I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND  " & vbNewLine &
                             " I.COD_LOJA = V.COD_LOJA AND  " & vbNewLine &
                             " I.NRO_MOVIMENTACAO = V.NRO_VENDA  " & vbNewLine &
                             " WHERE " & _
                             " V.COD_LOJA = PE.COD_LOJA AND " & _
                             " (V.STS_DEVOLUCAO IS NULL OR V.STS_DEVOLUCAO = '') AND " & _
                             " I.COD_PRODUTO = PE.COD_PRODUTO AND " & _
                             " I.FLG_MOVIMENTACAO = 'V' AND " & _
                             " I.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND " & _
                             " I.DTA_MOVIMENTACAO < '" & sDtFinal & "'),0) AS QTD_VENDIDO, " & vbNewLine &
                             " ISNULL((SELECT SUM(VLR_LIQUIDO) " & _
                             " FROM TB_VENDAS V  " & vbNewLine &
                             " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON  " & vbNewLine &
                             " I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND  " & vbNewLine &
                             " I.COD_LOJA = V.COD_LOJA AND  " & vbNewLine &
                             " I.NRO_MOVIMENTACAO = V.NRO_VENDA  " & vbNewLine &
                             " WHERE " & _
                             " V.COD_LOJA = PE.COD_LOJA AND " & _
                             " (V.STS_DEVOLUCAO IS NULL OR V.STS_DEVOLUCAO = '') AND " & _
                             " I.COD_PRODUTO = PE.COD_PRODUTO AND " & _
                             " I.FLG_MOVIMENTACAO = 'V' AND " & _
                             " I.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND " & _
                             " I.DTA_MOVIMENTACAO < '" & sDtFinal & "'),0) AS VLR_VENDIDO " & vbNewLine &
                             " FROM TB_PRODUTO_BASICO PB " & vbNewLine &
                             " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbNewLine &
                             " PE.COD_PRODUTO = PB.COD_PRODUTO " & vbNewLine &
                             " WHERE " & vbNewLine &
                             " PE.COD_LOJA = '" & sLoja & "' " & vbNewLine &
                             " GROUP BY COD_LOJA,COD_LINHA_PRODUTO, PE.COD_PRODUTO " & vbNewLine &
                             " ORDER BY COD_LINHA_PRODUTO ASC , QTD_VENDIDO DESC " & vbNewLine

        Return sSQL
    End Function

    ''' <summary>
    ''' Returns an UPDATE that stores a product's classes and ranks in one store: CURVA_ABCQ and
    ''' CURVA_RANKQ, then CURVA_ABCV and CURVA_RANKV.
    ''' </summary>
    Shared Function UpdateCurva(sCURVA_ABCQ As String, sCURVA_RANKQ As String, sCURVA_ABCV As String, sCURVA_RANKV As String, sProduto As String, sLoja As String) As String
        Dim sSQL As String

        Try
            ' Every value is written as a quoted literal, so SQL Server converts it implicitly
            ' when a column is not a character type. A rank like '12' must therefore be
            ' convertible to that column's type.
            sSQL = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbNewLine &
                   " CURVA_ABCQ='" & sCURVA_ABCQ & "'," & vbNewLine &
                   " CURVA_RANKQ ='" & sCURVA_RANKQ & "'," & vbNewLine &
                   " CURVA_ABCV='" & sCURVA_ABCV & "'," & vbNewLine &
                   " CURVA_RANKV ='" & sCURVA_RANKV & "'" & vbNewLine &
                   " WHERE " & vbNewLine &
                   " COD_LOJA ='" & sLoja & "' AND " & vbNewLine &
                   " COD_PRODUTO='" & sProduto & "'" & vbNewLine
        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL
    End Function

End Class
