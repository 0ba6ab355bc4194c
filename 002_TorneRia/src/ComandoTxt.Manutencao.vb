' Builds the T-SQL text for customer, consumer, group, sector and title maintenance as plain
' strings that the caller runs, and it executes nothing itself. Most methods take a type letter
' and pick one statement with Select Case. Values passed in as arguments have each single quote
' doubled before they are put inside quoted literals. Other statements use @-named placeholders,
' and the caller must bind those before running the text. The methods share no state, and each
' returns String.Empty when building the text throws.
Partial Public Class ComandoTxt

    ''' <summary>
    ''' Returns one T-SQL batch that lists paid titles with a payment date from sDtInicio through
    ''' the end of sDtFinal. It follows the titles generated from each one, then totals the net sale
    ''' payments per store and customer for every title it found. The batch declares its variables,
    ''' fills #TITULO, fills #VENDA from #TITULO, and selects #VENDA. It then drops both temporary
    ''' tables, so the caller gets only the final SELECT's rows.
    ''' </summary>
    Public Shared Function ValorPorLoja(ByVal sDtInicio As String, ByVal sDtFinal As String) As String
        ' Doubling each single quote keeps a quote in the date text inside the '...' literal it is
        ' placed in below.
        sDtInicio = Replace(sDtInicio, "'", "''")
        sDtFinal = Replace(sDtFinal, "'", "''")
        ' These variables hold the current #TITULO row inside the two WHILE loops. The loop
        ' counter is @CONTADOR, and the other variables are overwritten on every pass.
        Dim sSql As String = "DECLARE @CONTADOR INT, " & vbCrLf &
                             " @NROTITULO VARCHAR(15), " & vbCrLf &
                             " @DTATITULO VARCHAR(20), " & vbCrLf &
                             " @NROTITULOORIGEM VARCHAR(15), " & vbCrLf &
                             " @DTATITULOORIGEM VARCHAR(20), " & vbCrLf &
                             " @CODREL VARCHAR(15)," & vbCrLf &
                             " @CODLOJA VARCHAR(10)" & vbCrLf
        ' #TITULO pairs an origin title (NRO_/DTA_TITULO_FINANCEIRO) with a title it leads to
        ' (NRO_/DTA_TITULO_GERADO, COD_LOJA_GERADO). IDE_SEQFIS is a gap-free 1-based sequence
        ' that both loops use as their cursor. Dates are kept as 'yyyymmdd hh:mi:ss' text.
        sSql &= "CREATE TABLE #TITULO(NRO_TITULO_FINANCEIRO VARCHAR(15), " & vbCrLf &
                                       " DTA_TITULO_FINANCEIRO VARCHAR(20)," & vbCrLf &
                                       " COD_RELACIONADO VARCHAR(10), " & vbCrLf &
                                       " COD_LOJA VARCHAR(10)," & vbCrLf &
                                       " IDE_SEQFIS INT," & vbCrLf &
                                       " NRO_TITULO_GERADO VARCHAR(15)," & vbCrLf &
                                       " DTA_TITULO_GERADO VARCHAR(20)," & vbCrLf &
                                       " COD_LOJA_GERADO VARCHAR(10))" & vbCrLf
        ' #VENDA collects one row per origin title, store and customer, with the net payment value
        ' and the store description. Its contents are the batch's result.
        sSql &= "CREATE TABLE #VENDA(NRO_TITULO VARCHAR(10), " & vbCrLf &
                                      " DTA_GERACAO_TITULO VARCHAR(20) ," & vbCrLf &
                                      " COD_CLIENTE VARCHAR(10), " & vbCrLf &
                                      " COD_LOJA VARCHAR(10), " & vbCrLf &
                                      " VLR_PAGAMENTO DECIMAL(12,4), " & vbCrLf &
                                      " DSC_LOJA VARCHAR(50))" & vbCrLf
        ' This seeds #TITULO with the titles flagged 'C' and status 'Q' whose DTA_PAGAMENTO falls
        ' in the range. Each seed points at itself: the generated columns repeat the title's own
        ' number, date and store. ROW_NUMBER numbers them 1..n by title number, then payment date.
        ' The final bound gets ' 23:59:59' appended, so a day value D becomes 'D 23:59:59' and
        ' payments made during D are included.
        sSql &= "INSERT INTO #TITULO(NRO_TITULO_FINANCEIRO," & vbCrLf &
                                      " DTA_TITULO_FINANCEIRO," & vbCrLf &
                                      " COD_RELACIONADO," & vbCrLf &
                                      " COD_LOJA," & vbCrLf &
                                      " IDE_SEQFIS," & vbCrLf &
                                      " NRO_TITULO_GERADO," & vbCrLf &
                                      " DTA_TITULO_GERADO," & vbCrLf &
                                      " COD_LOJA_GERADO)" & vbCrLf &
                "((SELECT NRO_TITULO_FINANCEIRO," & vbCrLf &
                                       " CONVERT(VARCHAR,DTA_TITULO_FINANCEIRO,112) + ' ' + CONVERT(VARCHAR,DTA_TITULO_FINANCEIRO,108)," & vbCrLf &
                                       " COD_RELACIONADO," & vbCrLf &
                                       " COD_LOJA," & vbCrLf &
                                       " ROW_NUMBER() OVER (ORDER BY NRO_TITULO_FINANCEIRO,DTA_PAGAMENTO)," & vbCrLf &
                                       " NRO_TITULO_FINANCEIRO," & vbCrLf &
                                       " CONVERT(VARCHAR,DTA_TITULO_FINANCEIRO,112)  + ' ' + CONVERT(VARCHAR,DTA_TITULO_FINANCEIRO,108)," & vbCrLf &
                                       " COD_LOJA" & vbCrLf &
                                       " FROM TB_TITULO_FINANCEIRO" & vbCrLf &
                                       " WHERE" & vbCrLf &
                                       " FLG_TITULO_FINANCEIRO = 'C' AND " & vbCrLf &
                                       " STS_TITULO_FINANCEIRO = 'Q' AND " & vbCrLf &
                                       " DTA_PAGAMENTO >= '" & sDtInicio & "' AND " & vbCrLf &
                                       " DTA_PAGAMENTO <= '" & sDtFinal & " 23:59:59'))" & vbCrLf
        sSql &= " SELECT @CONTADOR = 1" & vbCrLf
        ' The loop condition reads MAX(IDE_SEQFIS) again on every pass, so rows added inside the
        ' loop are visited too. This follows chains of titles to any depth. If the seed found
        ' nothing, MAX is NULL, the comparison is unknown and the loop body never runs. On each
        ' pass the code finds the 'C' titles whose NRO_TITULO_GERADO equals the current row's
        ' generated number, with the same related code and the store of the generated title. It
        ' appends them with IDE_SEQFIS continuing after the current maximum. For example, if the
        ' maximum is 3 and two titles match, they get 4 and 5.
        sSql &= " WHILE @CONTADOR <= (SELECT MAX(IDE_SEQFIS) FROM #TITULO)" & vbCrLf &
                " BEGIN" & vbCrLf & vbCrLf &
                "	SELECT @NROTITULO = (SELECT NRO_TITULO_GERADO FROM #TITULO WHERE IDE_SEQFIS = @CONTADOR)," & vbCrLf &
                "		   @DTATITULO = (SELECT DTA_TITULO_FINANCEIRO FROM #TITULO WHERE IDE_SEQFIS = @CONTADOR)," & vbCrLf &
                "		   @CODREL = (SELECT COD_RELACIONADO FROM #TITULO WHERE IDE_SEQFIS = @CONTADOR)," & vbCrLf &
                "		   @CODLOJA = (SELECT COD_LOJA_GERADO FROM #TITULO WHERE IDE_SEQFIS = @CONTADOR)" & vbCrLf & vbCrLf &
                "	INSERT INTO #TITULO(NRO_TITULO_FINANCEIRO," & vbCrLf &
                                    "						DTA_TITULO_FINANCEIRO," & vbCrLf &
                                    "						COD_RELACIONADO," & vbCrLf &
                                    "						COD_LOJA, " & vbCrLf &
                                    "						IDE_SEQFIS, " & vbCrLf &
                                    "						NRO_TITULO_GERADO, " & vbCrLf &
                                    "						DTA_TITULO_GERADO, " & vbCrLf &
                                    "						COD_LOJA_GERADO)" & vbCrLf &
                                    "						((SELECT @NROTITULO, " & vbCrLf &
                                    "								 @DTATITULO, " & vbCrLf &
                                    "								 COD_RELACIONADO," & vbCrLf &
                                    "								 COD_LOJA, " & vbCrLf &
                                    "								 ((SELECT MAX(IDE_SEQFIS) FROM #TITULO) + ROW_NUMBER() OVER (ORDER BY NRO_TITULO_FINANCEIRO,DTA_PAGAMENTO)), " & vbCrLf &
                                    "								 NRO_TITULO_FINANCEIRO, " & vbCrLf &
                                    "								 CONVERT(VARCHAR,DTA_TITULO_FINANCEIRO,112)  + ' ' + CONVERT(VARCHAR,DTA_TITULO_FINANCEIRO,108), " & vbCrLf &
                                    "								 COD_LOJA " & vbCrLf &
                                    "								 FROM TB_TITULO_FINANCEIRO " & vbCrLf &
                                    "								 WHERE " & vbCrLf &
                                    "								 FLG_TITULO_FINANCEIRO = 'C' AND " & vbCrLf &
                                    "								 NRO_TITULO_GERADO = @NROTITULO AND " & vbCrLf &
                                    "								 COD_RELACIONADO = @CODREL AND " & vbCrLf &
                                    "								 COD_LOJA = @CODLOJA))" & vbCrLf & vbCrLf &
                " SELECT @CONTADOR = @CONTADOR + 1" & vbCrLf &
                " END" & vbCrLf
        ' The counter is reset so the second loop walks all of #TITULO, including the rows the
        ' first loop added.
        sSql &= " SELECT @CONTADOR = 1" & vbCrLf
        ' For each #TITULO row, this sums payments on the sales tied to the row's generated title
        ' (number and date), grouped by store, customer and store description. Each sum is stored
        ' under the row's origin title number and date. The WHERE tests on P and T drop rows with
        ' no matching payment or title, so those LEFT JOINs keep only matched rows. Only the
        ' listed COD_MEIO_PAGAMENTO codes count. A sale with STS_DEVOLUCAO 'D' counts negative,
        ' and a NULL status counts positive. For example, 100 on a normal sale and 30 on a
        ' returned sale for the same store and customer give 70.
        sSql &= " WHILE @CONTADOR <= (SELECT MAX(IDE_SEQFIS) FROM #TITULO)" & vbCrLf &
        " BEGIN" & vbCrLf & vbCrLf &
        " SELECT @NROTITULOORIGEM = (SELECT NRO_TITULO_FINANCEIRO FROM #TITULO WHERE IDE_SEQFIS = @CONTADOR)," & vbCrLf &
        "	   @DTATITULOORIGEM = (SELECT DTA_TITULO_FINANCEIRO FROM #TITULO WHERE IDE_SEQFIS = @CONTADOR)," & vbCrLf &
        "	   @NROTITULO = (SELECT NRO_TITULO_GERADO FROM #TITULO WHERE IDE_SEQFIS = @CONTADOR)," & vbCrLf &
        "	   @DTATITULO = (SELECT DTA_TITULO_GERADO FROM #TITULO WHERE IDE_SEQFIS = @CONTADOR)" & vbCrLf & vbCrLf &
        "		INSERT INTO #VENDA(NRO_TITULO,DTA_GERACAO_TITULO,COD_CLIENTE,COD_LOJA,VLR_PAGAMENTO,DSC_LOJA)" & vbCrLf &
                    "		((SELECT" & vbCrLf &
                    "		@NROTITULOORIGEM," & vbCrLf &
                    "		@DTATITULOORIGEM," & vbCrLf &
                    "		TV.COD_CLIENTE," & vbCrLf &
                    "		TV.COD_LOJA," & vbCrLf &
                    "		(SELECT SUM(P.VLR_PAGAMENTO * CASE WHEN ISNULL(V.STS_DEVOLUCAO,'') = 'D' THEN -1 ELSE 1 END)) AS VLR_LIQUIDO," & vbCrLf &
        "    E.DSC_LOJA " & vbCrLf &
                    "		FROM TB_TITULO_VENDA TV (NOLOCK)" & vbCrLf &
                    "		LEFT OUTER JOIN TB_VENDAS V (NOLOCK) ON" & vbCrLf &
                    "		V.NRO_VENDA = TV.NRO_VENDA AND" & vbCrLf &
                    "		V.DTA_HRA_VENDA = TV.DTA_HRA_VENDA AND" & vbCrLf &
                    "		V.COD_LOJA = TV.COD_LOJA" & vbCrLf &
                    "		LEFT OUTER JOIN TB_PAGAMENTOS P (NOLOCK) ON" & vbCrLf &
                    "		P.NRO_PAGAMENTO = TV.NRO_VENDA AND" & vbCrLf &
                    "		P.DTA_HRA_MOVIMENTACAO = TV.DTA_HRA_VENDA AND" & vbCrLf &
                    "		P.COD_LOJA = TV.COD_LOJA" & vbCrLf &
                    "		LEFT OUTER JOIN TB_TITULO_FINANCEIRO T (NOLOCK) ON" & vbCrLf &
                    "		T.NRO_TITULO_FINANCEIRO = TV.NRO_TITULO AND" & vbCrLf &
                    "		T.DTA_TITULO_FINANCEIRO = TV.DTA_GERACAO_TITULO AND" & vbCrLf &
                    "		T.COD_RELACIONADO = TV.COD_CLIENTE AND" & vbCrLf &
                    "		T.FLG_TITULO_FINANCEIRO = 'C'" & vbCrLf &
"    LEFT OUTER JOIN TB_EMPRESAS E ON " & vbCrLf &
"    E.COD_LOJA = TV.COD_LOJA " & vbCrLf &
                    "		WHERE" & vbCrLf &
                    "		P.COD_MEIO_PAGAMENTO In ('4','9','10','11') AND" & vbCrLf &
                    "		T.NRO_TITULO_FINANCEIRO = @NROTITULO AND" & vbCrLf &
                    "		T.DTA_TITULO_FINANCEIRO = @DTATITULO" & vbCrLf &
                    "		GROUP BY TV.COD_LOJA, TV.COD_CLIENTE, E.DSC_LOJA))" & vbCrLf & vbCrLf &
        "		SELECT @CONTADOR = @CONTADOR + 1" & vbCrLf &
        " END" & vbCrLf
        ' This is the only SELECT that returns rows to the caller. It must come before the DROPs,
        ' which remove both temporary tables at the end of the same batch.
        sSql &= " SELECT * FROM #VENDA" & vbCrLf
        sSql &= " DROP TABLE #TITULO" & vbCrLf &
                         " DROP TABLE #VENDA" & vbCrLf


        Return sSql
    End Function

    ''' <summary>
    ''' Returns SQL text for consumer dependents, chosen by sTipo: "A" is a single-column TOP 1
    ''' sale-number SELECT, "B" lists a client's dependents and "C" deletes one consumer. The return
    ''' type is Object, but every branch assigns a String. A letter other than A, B or C returns an
    ''' empty string.
    ''' </summary>
    Public Shared Function DepDep(ByVal sTipo As String, Optional ByVal sCompl As String = "", Optional ByVal sCodCli As String = "") As Object
        Try
            ' This is set before the Select, so a letter that matches no Case still returns
            ' String.Empty rather than Nothing.
            DepDep = String.Empty
            sCodCli = Replace(sCodCli, "'", "''")

            ' ToUpper makes the letter case-insensitive. A Nothing sTipo throws here and ends up
            ' in the Catch, which returns String.Empty.
            Select Case sTipo.ToUpper
                ' The text has no WHERE and no ORDER BY, so it is a single-column, single-row
                ' SELECT. On its own it returns one row of TB_VENDAS, joined to the 'I' rows of
                ' TB_DADOS_VENDAS and to the matching dependent.
                Case "A"
                    'SELECIONA NUMERO DE VENDA DO CONSUMIDOR
                    DepDep = " SELECT TOP 1 " & vbCrLf &
                             " TB_VENDAS.NRO_VENDA " & vbCrLf &
                             " FROM TB_VENDAS " & vbCrLf &
                             " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf &
                             " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbCrLf &
                             " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf &
                             " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbCrLf &
                             " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf &
                             " LEFT OUTER JOIN TB_CONSUMIDOR_SEC " & vbCrLf &
                             " ON TB_CONSUMIDOR_SEC.COD_CLIENTE = TB_DADOS_VENDAS.COD_CLIENTE AND " & vbCrLf &
                             " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR = TB_DADOS_VENDAS.COD_CONSUMIDOR "
                Case "B"

                    ' sCompl is wrapped in parentheses as the value of the NRO_VENDA column, so it
                    ' must be an expression or subquery that yields one value per row. sCodCli is
                    ' the only value here that had its quotes doubled.
                    DepDep = " SELECT (" & sCompl & ") AS NRO_VENDA, " & vbCrLf &
                             " COD_CLIENTE, " & vbCrLf &
                             " COD_CONSUMIDOR " & vbCrLf &
                             " FROM TB_CONSUMIDOR_SEC " & vbCrLf &
                             " WHERE " & vbCrLf &
                             " COD_CLIENTE = '" & sCodCli & "'"

                Case "C"
                    ' The dependent row in TB_CONSUMIDOR_SEC is deleted before the principal row
                    ' in TB_CONSUMIDOR_PRINC. The caller must bind @CODCLI and @CONSUMIDOR.
                    DepDep = " DELETE TB_CONSUMIDOR_SEC " & vbCrLf &
                             " WHERE " & vbCrLf &
                             " COD_CLIENTE = @CODCLI AND " & vbCrLf &
                             " COD_CONSUMIDOR = @CONSUMIDOR " & vbCrLf &
                             " DELETE TB_CONSUMIDOR_PRINC " & vbCrLf &
                             " WHERE " & vbCrLf &
                             " COD_CLIENTE = @CODCLI AND " & vbCrLf &
                             " COD_CONSUMIDOR = @CONSUMIDOR"
            End Select

        Catch ex As Exception
            ' Any failure while building the text leads to String.Empty, so callers must test for
            ' an empty result before running it.
            DepDep = String.Empty
        End Try
    End Function

    Public Shared Function LayOut_Cliente(ByVal sTipo As String, ByVal sPesquisa As String) As Object
        Try
            LayOut_Cliente = String.Empty
            ' Only sPesquisa is put into the text, so it is the only value that has its quotes
            ' doubled. The insert and delete cases rely on bound parameters instead.
            sPesquisa = Replace(sPesquisa, "'", "''")

            Select Case sTipo.ToUpper
                Case "A"
                    'BUSCA GRUPO
                    LayOut_Cliente = "SELECT * " & vbCrLf &
                                     " FROM TB_GRUPO " & vbCrLf &
                                     " WHERE " & vbCrLf &
                                     " COD_GRUPO = '" & sPesquisa & "'"
                ' The caller binds @CODIGO and @DESCRICAO. Case D below uses the same two names
                ' for TB_SETOR, so the same binding code can serve both.
                Case "B"
                    'INSERE GRUPO
                    LayOut_Cliente = " INSERT INTO TB_GRUPO ( " & vbCrLf &
                                     " COD_GRUPO, " & vbCrLf &
                                     " DSC_GRUPO) " & vbCrLf &
                                     " VALUES ( " & vbCrLf &
                                     " @CODIGO, " & vbCrLf &
                                     " @DESCRICAO)"
                Case "C"
                    'BUSCA SETOR
                    LayOut_Cliente = " SELECT * " & vbCrLf &
                                     " FROM TB_SETOR " & vbCrLf &
                                     " WHERE " & vbCrLf &
                                     " COD_SETOR = '" & sPesquisa & "'"
                Case "D"
                    'INSERE SETOR
                    LayOut_Cliente = " INSERT INTO TB_SETOR ( " & vbCrLf &
                                     " COD_SETOR, " & vbCrLf &
                                     " DSC_SETOR) " & vbCrLf &
                                     " VALUES ( " & vbCrLf &
                                     " @CODIGO, " & vbCrLf &
                                     " @DESCRICAO)"
                ' Cases E and F delete from different tables with the same key, @CODCLI and
                ' @CODCONS, so a caller that needs both must run E and F separately.
                Case "E"
                    'DELETA CONSUMIDOR PRINCIPAL DO CLIENTE
                    LayOut_Cliente = " DELETE TB_CONSUMIDOR_PRINC " & vbCrLf &
                                     " WHERE " & vbCrLf &
                                     " COD_CLIENTE = @CODCLI AND " & vbCrLf &
                                     " COD_CONSUMIDOR = @CODCONS "
                Case "F"
                    'DELETA DEPENDETES DO CLIENTE
                    LayOut_Cliente = " DELETE TB_CONSUMIDOR_SEC " & vbCrLf &
                                     " WHERE " & vbCrLf &
                                     " COD_CLIENTE = @CODCLI AND " & vbCrLf &
                                     " COD_CONSUMIDOR = @CODCONS"
            End Select

        Catch ex As Exception
            LayOut_Cliente = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Selects the dependent of a client by the dependent code. Only rows whose COD_CONSUMIDOR
    ''' equals their own COD_CONSUMIDOR_RELAC qualify, and that test compares two columns of the
    ''' same row.
    ''' </summary>
    Public Shared Function Seleciona_Dependente(ByVal sCodCliente As String, ByVal sCodDep As String) As String
        Try
            sCodCliente = Replace(sCodCliente, "'", "''")
            sCodDep = Replace(sCodDep, "'", "''")
            Seleciona_Dependente = " SELECT " & vbCrLf & _
                                   " * " & vbCrLf & _
                                   " FROM TB_CONSUMIDOR_SEC " & vbCrLf & _
                                   " WHERE " & vbCrLf & _
                                   " COD_CLIENTE = '" & sCodCliente & "' AND " & vbCrLf & _
                                   " COD_DEPENDENTE = '" & sCodDep & "' AND " & vbCrLf & _
                                   " COD_CONSUMIDOR = COD_CONSUMIDOR_RELAC"

        Catch ex As Exception
            Seleciona_Dependente = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns one batch that removes a client and its related rows, table by table, all keyed on
    ''' the escaped COD_CLIENTE. Each DELETE is guarded by IF EXISTS on a SYSOBJECTS name, so a
    ''' table missing from the database is skipped instead of failing the batch. IF applies only to
    ''' the one statement that follows it.
    ''' </summary>
    Public Shared Function Deleta_Contato(ByVal sCodCli As String) As String
        Try
            sCodCli = Replace(sCodCli, "'", "''")
            ' Related tables are cleared first and TB_CLIENTE is deleted last. TB_ORCAMENTOS rows
            ' are kept and only their COD_CLIENTE is set to NULL. The TB_ITENS_RECEITA block
            ' starts with '--' on every line, so SQL Server treats it as a comment and never runs
            ' it.
            Deleta_Contato = "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_ACOMPANHAMENTO') " & vbCrLf & _
                             " DELETE  " & vbCrLf & _
                             " FROM TB_ACOMPANHAMENTO  " & vbCrLf & _
                             " WHERE  " & vbCrLf & _
                             " COD_CLIENTE = '" & sCodCli & "' " & vbCrLf & _
                             "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_BRINDE') " & vbCrLf & _
                             " DELETE  " & vbCrLf & _
                             " FROM TB_BRINDE  " & vbCrLf & _
                             " WHERE  " & vbCrLf & _
                             " COD_CLIENTE = '" & sCodCli & "' " & vbCrLf & _
                             "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_CAIXA') " & vbCrLf & _
                             " DELETE  " & vbCrLf & _
                             " FROM TB_CAIXA  " & vbCrLf & _
                             " WHERE  " & vbCrLf & _
                             " COD_CLIENTE = '" & sCodCli & "' " & vbCrLf & _
                             "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_CLI_OBS') " & vbCrLf & _
                             " DELETE  " & vbCrLf & _
                             " FROM TB_CLI_OBS  " & vbCrLf & _
                             " WHERE  " & vbCrLf & _
                             " COD_CLIENTE = '" & sCodCli & "'" & vbCrLf & _
                             " " & vbCrLf & _
                             "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_CONSUMIDOR_SEC') " & vbCrLf & _
                             " DELETE  " & vbCrLf & _
                             " FROM TB_CONSUMIDOR_SEC  " & vbCrLf & _
                             " WHERE  " & vbCrLf & _
                             " COD_CLIENTE = '" & sCodCli & "' " & vbCrLf & _
                             "  " & vbCrLf & _
                             "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_CONSUMIDOR_PRINC') " & vbCrLf & _
                             " DELETE  " & vbCrLf & _
                             " FROM TB_CONSUMIDOR_PRINC  " & vbCrLf & _
                             " WHERE  " & vbCrLf & _
                             " COD_CLIENTE = '" & sCodCli & "' " & vbCrLf & _
                             "" & vbCrLf & _
                             "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_CONTATO') " & vbCrLf & _
                             " DELETE  " & vbCrLf & _
                             " FROM TB_CONTATO  " & vbCrLf & _
                             " WHERE  " & vbCrLf & _
                             " COD_CLIENTE = '" & sCodCli & "' " & vbCrLf & _
                             "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_DADOS_VENDAS') " & vbCrLf & _
                             " DELETE  " & vbCrLf & _
                             " FROM TB_DADOS_VENDAS  " & vbCrLf & _
                             " WHERE  " & vbCrLf & _
                             " COD_CLIENTE = '" & sCodCli & "' " & vbCrLf & _
                             "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_ENCOMENDAS') " & vbCrLf & _
                             " DELETE  " & vbCrLf & _
                             " FROM TB_ENCOMENDAS  " & vbCrLf & _
                             " WHERE  " & vbCrLf & _
                             " COD_CLIENTE = '" & sCodCli & "' " & vbCrLf & _
                             "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_ENDERECOS') " & vbCrLf & _
                             " DELETE  " & vbCrLf & _
                             " FROM TB_ENDERECOS  " & vbCrLf & _
                             " WHERE  " & vbCrLf & _
                             " COD_CLIENTE = '" & sCodCli & "' " & vbCrLf & _
                             "--IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_ITENS_RECEITA') " & vbCrLf & _
                             "-- DELETE  " & vbCrLf & _
                             "-- FROM TB_ITENS_RECEITA  " & vbCrLf & _
                             "-- WHERE  " & vbCrLf & _
                             "-- COD_CLIENTE = '" & sCodCli & "' " & vbCrLf & _
                             "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_LINHA_BLOQUEADA') " & vbCrLf & _
                             " DELETE  " & vbCrLf & _
                             " FROM TB_LINHA_BLOQUEADA  " & vbCrLf & _
                             " WHERE  " & vbCrLf & _
                             " COD_CLIENTE = '" & sCodCli & "' " & vbCrLf & _
                             "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_LINHA_PROD_BLOQ') " & vbCrLf & _
                             " DELETE  " & vbCrLf & _
                             " FROM TB_LINHA_PROD_BLOQ  " & vbCrLf & _
                             " WHERE  " & vbCrLf & _
                             " COD_CLIENTE = '" & sCodCli & "' " & vbCrLf & _
                             "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_ORCAMENTOS') " & vbCrLf & _
                             " UPDATE TB_ORCAMENTOS SET COD_CLIENTE = NULL " & vbCrLf & _
                             " WHERE  " & vbCrLf & _
                             " COD_CLIENTE = '" & sCodCli & "' " & vbCrLf & _
                             "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_PAGAMENTOS') " & vbCrLf & _
                             " DELETE  " & vbCrLf & _
                             " FROM TB_PAGAMENTOS  " & vbCrLf & _
                             " WHERE  " & vbCrLf & _
                             " COD_CLIENTE = '" & sCodCli & "' " & vbCrLf & _
                             "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_PAGTO_ORCAMENTO') " & vbCrLf & _
                             " DELETE  " & vbCrLf & _
                             " FROM TB_PAGTO_ORCAMENTO  " & vbCrLf & _
                             " WHERE  " & vbCrLf & _
                             " COD_CLIENTE = '" & sCodCli & "' " & vbCrLf & _
                             "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_QUITACAO') " & vbCrLf & _
                             " DELETE  " & vbCrLf & _
                             " FROM TB_QUITACAO  " & vbCrLf & _
                             " WHERE  " & vbCrLf & _
                             " COD_CLIENTE = '" & sCodCli & "' " & vbCrLf & _
                             "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_TITULO_VENDA') " & vbCrLf & _
                             " DELETE  " & vbCrLf & _
                             " FROM TB_TITULO_VENDA  " & vbCrLf & _
                             " WHERE  " & vbCrLf & _
                             " COD_CLIENTE = '" & sCodCli & "' " & vbCrLf & _
                             "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_USUARIO_SISTEMA') " & vbCrLf & _
                             " DELETE  " & vbCrLf & _
                             " FROM TB_USUARIO_SISTEMA  " & vbCrLf & _
                             " WHERE  " & vbCrLf & _
                             " COD_CLIENTE = '" & sCodCli & "' " & vbCrLf & _
                             "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_VDA_MOVCAIXA') " & vbCrLf & _
                             " DELETE  " & vbCrLf & _
                             " FROM TB_VDA_MOVCAIXA  " & vbCrLf & _
                             " WHERE  " & vbCrLf & _
                             " COD_CLIENTE = '" & sCodCli & "'  " & vbCrLf & _
                             vbCrLf & _
                             " IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_BRINDE')  " & vbCrLf & _
                             " DELETE " & vbCrLf & _
                             " FROM TB_BRINDE " & vbCrLf & _
                             " WHERE " & vbCrLf & _
                             " COD_CLIENTE = '" & sCodCli & "'  " & vbCrLf & _
                             vbCrLf & _
                             " IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_CLIENTE') " & vbCrLf & _
                             " DELETE " & vbCrLf & _
                             " FROM TB_CLIENTE " & vbCrLf & _
                             " WHERE " & vbCrLf & _
                             " COD_CLIENTE = '" & sCodCli & "'  " & vbCrLf

        Catch ex As Exception
            Deleta_Contato = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists the COD_CLIENTE values of the clients whose STATUS_CLIENTE equals sStatus after its
    ''' quotes are doubled.
    ''' </summary>
    Public Shared Function Status_Cliente(ByVal sStatus As String) As String
        Try
            sStatus = Replace(sStatus, "'", "''")
            Status_Cliente = " SELECT " & vbCrLf & _
                             " COD_CLIENTE " & vbCrLf & _
                             " FROM TB_CLIENTE " & vbCrLf & _
                             " WHERE " & vbCrLf & _
                             " STATUS_CLIENTE = '" & sStatus & "' "

        Catch ex As Exception
            Status_Cliente = String.Empty
        End Try
    End Function

    Public Shared Function Deleta_Titulo() As String
        Try
            Deleta_Titulo = " DELETE " & vbCrLf & _
                            " FROM TB_TITULO " & vbCrLf & _
                            " WHERE " & vbCrLf & _
                            " COD_CLIENTE = @CODCLI AND " & vbCrLf & _
                            " NRO_TITULO = @TITULO AND " & vbCrLf & _
                            " DTA_GERACAO_TITULO = @DTA "

        Catch ex As Exception
            Deleta_Titulo = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns an UPDATE keyed by client and consumer code, both put in as escaped literals, with
    ''' the new field values as @ parameters. "A" updates the principal consumer. "B" updates the
    ''' dependent including its COD_DEPENDENTE, and "C" does the same but leaves COD_DEPENDENTE
    ''' unchanged. Other letters return String.Empty.
    ''' </summary>
    Public Shared Function Atualiza_Consumidor(ByVal sTipo As String, ByVal sCodCliente As String, ByVal sCodConsumidor As String) As String
        Try
            Atualiza_Consumidor = String.Empty
            sCodCliente = Replace(sCodCliente, "'", "''")
            sCodConsumidor = Replace(sCodConsumidor, "'", "''")

            Select Case sTipo.ToUpper
                ' Every column listed here is overwritten, so the caller must bind each parameter,
                ' even for fields that did not change.
                Case "A"
                    'Atualiza consumidor principal
                    Atualiza_Consumidor = " UPDATE TB_CONSUMIDOR_PRINC SET " & vbCrLf &
                                          " DTA_CADASTRO = @DTACAD," & vbCrLf &
                                          " NOME_LOGRADOURO= @ENDERECO," & vbCrLf &
                                          " NRO_IMOVEL= @NUMERO ," & vbCrLf &
                                          " COMPL_LOGR= @COMPL," & vbCrLf &
                                          " BAIRRO= @BAIR," & vbCrLf &
                                          " UF = @ESTADO ," & vbCrLf &
                                          " MUNICIPIO = @MUN ," & vbCrLf &
                                          " NRO_CEP = @CEP ," & vbCrLf &
                                          " NRO_FONE = @FONE," & vbCrLf &
                                          " CPF = @CPF," & vbCrLf &
                                          " COD_GRUPO = @GRUPO," & vbCrLf &
                                          " COD_SETOR = @SETOR," & vbCrLf &
                                          " DTA_GENERICA = @DTAGEN," & vbCrLf &
                                          " DTA_ADMISSAO = @DTAADM," & vbCrLf &
                                          " FLAG_MILHAGEM = @MILHAGEN," & vbCrLf &
                                          " TIPO_DATA = @TIPO " & vbCrLf &
                                          " WHERE " & vbCrLf &
                                          " COD_CLIENTE = '" & sCodCliente & "' AND " & vbCrLf &
                                          " COD_CONSUMIDOR = '" & sCodConsumidor & "'"

                ' B and C both stamp DTA_ULT_ALTERACAO with the server clock through GETDATE(),
                ' not with a value from the caller.
                Case "B"
                    'Atualiza consumidor dependente
                    Atualiza_Consumidor = " UPDATE TB_CONSUMIDOR_SEC SET " & vbCrLf &
                                          " COD_DEPENDENTE = @CODDEP," & vbCrLf &
                                          " NOME_CONSUMIDOR = @CONSUMIDOR," & vbCrLf &
                                          " COD_TIPO_CONSUMIDOR = @TIPOCONSUMIDOR," & vbCrLf &
                                          " VLR_LIMITE = @VLRLIMITE," & vbCrLf &
                                          " OBSERVACAO = @OBSERVACAO," & vbCrLf &
                                          " FLAG_BLOQUEIO = @BLOQUEIO, " & vbCrLf &
                                          " FLAG_SEXO = @SEXO, " & vbCrLf &
                                          " DTA_ULT_ALTERACAO= GETDATE() " & vbCrLf &
                                          " WHERE " & vbCrLf &
                                          " COD_CLIENTE = '" & sCodCliente & "' AND " & vbCrLf &
                                          " COD_CONSUMIDOR = '" & sCodConsumidor & "'"

                Case "C"
                    'Atualiza consumidor dependente
                    Atualiza_Consumidor = " UPDATE TB_CONSUMIDOR_SEC SET " & vbCrLf &
                                          " NOME_CONSUMIDOR = @CONSUMIDOR," & vbCrLf &
                                          " COD_TIPO_CONSUMIDOR = @TIPOCONSUMIDOR," & vbCrLf &
                                          " VLR_LIMITE = @VLRLIMITE," & vbCrLf &
                                          " OBSERVACAO = @OBSERVACAO," & vbCrLf &
                                          " FLAG_BLOQUEIO = @BLOQUEIO, " & vbCrLf &
                                          " FLAG_SEXO = @SEXO, " & vbCrLf &
                                          " DTA_ULT_ALTERACAO= GETDATE() " & vbCrLf &
                                          " WHERE " & vbCrLf &
                                          " COD_CLIENTE = '" & sCodCliente & "' AND " & vbCrLf &
                                          " COD_CONSUMIDOR = '" & sCodConsumidor & "'"

            End Select

        Catch ex As Exception
            Atualiza_Consumidor = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds lookups that check whether a code is already in use for a client. "A" looks up a
    ''' dependent by COD_DEPENDENTE. "B" looks up sCodDependnete as a COD_CONSUMIDOR in both
    ''' consumer tables.
    ''' </summary>
    Public Shared Function Check_Codigo(ByVal sTipo As String, ByVal sCodCliente As String, ByVal sCodDependnete As String) As String
        Try
            Check_Codigo = String.Empty
            sCodCliente = Replace(sCodCliente, "'", "''")
            sCodDependnete = Replace(sCodDependnete, "'", "''")

            Select Case sTipo.ToUpper
                Case "A"
                    Check_Codigo = " SELECT " & vbCrLf &
                                   " COD_CLIENTE, " & vbCrLf &
                                   " COD_CONSUMIDOR, " & vbCrLf &
                                   " COD_CONSUMIDOR_RELAC, " & vbCrLf &
                                   " NOME_CONSUMIDOR, " & vbCrLf &
                                   " COD_TIPO_CONSUMIDOR, " & vbCrLf &
                                   " VLR_LIMITE, " & vbCrLf &
                                   " OBSERVACAO, " & vbCrLf &
                                   " FLAG_BLOQUEIO " & vbCrLf &
                                   " FROM TB_CONSUMIDOR_SEC " & vbCrLf &
                                   " WHERE " & vbCrLf &
                                   " COD_CLIENTE = '" & sCodCliente & "' AND" & vbCrLf &
                                   " COD_DEPENDENTE = '" & sCodDependnete & "'"
                ' This text holds two SELECTs, so running it yields two result sets, principal
                ' first and dependent second. The caller must read both to know whether the code
                ' exists in either table.
                Case "B"
                    Check_Codigo = " SELECT " & vbCrLf &
                                   " COD_CONSUMIDOR " & vbCrLf &
                                   " FROM TB_CONSUMIDOR_PRINC " & vbCrLf &
                                   " WHERE " & vbCrLf &
                                   " COD_CONSUMIDOR = '" & sCodDependnete & "' AND " & vbCrLf &
                                   " COD_CLIENTE = '" & sCodCliente & "' " & vbCrLf &
                                   " SELECT " & vbCrLf &
                                   " COD_CONSUMIDOR " & vbCrLf &
                                   " FROM TB_CONSUMIDOR_SEC " & vbCrLf &
                                   " WHERE " & vbCrLf &
                                   " COD_CONSUMIDOR = '" & sCodDependnete & "' AND " & vbCrLf &
                                   " COD_CLIENTE = '" & sCodCliente & "' " & vbCrLf
            End Select

        Catch ex As Exception
            Check_Codigo = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Finds other owners of a CNPJ/CPF. The first SELECT always searches TB_CLIENTE.CNPJ_CPF. With
    ''' bOnlyCpf False, a second SELECT is appended, giving two result sets. With bOnlyCpf True, the
    ''' single query is narrowed to exclude sCodCliente.
    ''' </summary>
    Public Shared Function Cnpj_Cpf(ByVal sCgcpf As String, Optional ByVal sCodDependente As String = "", Optional ByVal sCodCliente As String = "", Optional ByVal bOnlyCpf As Boolean = False) As String
        Try
            sCgcpf = Replace(sCgcpf, "'", "''")
            sCodDependente = Replace(sCodDependente, "'", "''")
            sCodCliente = Replace(sCodCliente, "'", "''")
            Cnpj_Cpf = " SELECT " & vbCrLf &
                       " NOME_FANTASIA, " & vbCrLf &
                       " COD_CLIENTE " & vbCrLf &
                       " FROM TB_CLIENTE " & vbCrLf &
                       " WHERE " & vbCrLf &
                       " CNPJ_CPF = '" & sCgcpf & "'"
            If Not bOnlyCpf Then
                ' This joins each principal consumer with the given CPF to its client and to its
                ' own dependent row (COD_CONSUMIDOR_RELAC equal to COD_CONSUMIDOR). The NOT(...)
                ' leaves out the dependent being edited. Under SQL's three-valued logic, a
                ' principal with no matching dependent row has a NULL COD_DEPENDENTE. That row is
                ' kept only when its client code differs from sCodCliente, and dropped when it
                ' equals it.
                Cnpj_Cpf &= " SELECT " & vbCrLf &
                       " TB_CLIENTE.NOME_FANTASIA ," & vbCrLf &
                       " TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR, " & vbCrLf &
                       " TB_CONSUMIDOR_PRINC.CPF " & vbCrLf &
                       " FROM TB_CONSUMIDOR_PRINC " & vbCrLf &
                       " LEFT OUTER JOIN TB_CLIENTE ON " & vbCrLf &
                       " TB_CLIENTE.COD_CLIENTE = TB_CONSUMIDOR_PRINC.COD_CLIENTE " & vbCrLf &
                       " LEFT OUTER JOIN TB_CONSUMIDOR_SEC ON " & vbCrLf &
                       " TB_CONSUMIDOR_SEC.COD_CLIENTE = TB_CONSUMIDOR_PRINC.COD_CLIENTE AND " & vbCrLf &
                       " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR = TB_CONSUMIDOR_PRINC.COD_CONSUMIDOR AND " & vbCrLf &
                       " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR_RELAC = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR " & vbCrLf &
                       " WHERE " & vbCrLf &
                       " NOT(TB_CONSUMIDOR_SEC.COD_DEPENDENTE = '" & sCodDependente & "' AND " & vbCrLf &
                       " TB_CONSUMIDOR_PRINC.COD_CLIENTE = '" & sCodCliente & "') AND " & vbCrLf &
                       " TB_CONSUMIDOR_PRINC.CPF = '" & sCgcpf & "' "
            Else
                ' This appends to the first SELECT only. With the default empty sCodCliente, it
                ' excludes just the clients whose code is an empty string.
                Cnpj_Cpf &= " AND COD_CLIENTE <> '" & sCodCliente & "'"
            End If

        Catch ex As Exception
            Cnpj_Cpf = String.Empty
        End Try
    End Function

End Class
