' Builds SQL statement text for the sales, payment and billing-title reports and returns it as a
' string; nothing here opens a connection or runs a query. PRA103 walks a DataGridView and writes
' the keys of each ticked row straight into a WHERE clause as quoted literals. PRA106 and
' Relatorio select fixed statements by a key string, and the caller must bind the @-named
' parameters each statement uses. Every method returns String.Empty for an unknown key or when
' building the text throws, so callers must check for an empty result before executing it.
Imports System.Data.SqlClient
Imports Auxiliares

Partial Public Class ComandoTxt


    '-------------------------------------------------
    Public Shared Function PRA103(ByVal vendaDataGridView As DataGridView) As String
        ' Builds one grouped query with per-sale totals for the rows ticked in the MARCAR column.
        ' Each row supplies its sale number from coluna1, its sale date-time from coluna4 and its
        ' store from COD_LOJA.
        Dim sSQL, sClausula As String
        ' Collects the filter for the ticked rows; if no row is ticked it stays empty, and the
        ' statement then has no WHERE and covers every sale in TB_VENDAS.
        sClausula = New String(String.Empty)
        ' A cell value that cannot be converted makes the method return String.Empty rather than a
        ' partial statement.
        Try
            sSQL = " SELECT " & vbCrLf
            sSQL = sSQL & " TB_VENDAS.COD_LOJA, " & vbCrLf
            sSQL = sSQL & " TB_VENDAS.NRO_VENDA, " & vbCrLf
            sSQL = sSQL & " TB_VENDAS.DTA_HRA_VENDA, " & vbCrLf
            ' Style 112 gives an eight-digit year-month-day string and style 108 gives hh:mi:ss,
            ' so DTA_VDA reads as those two parts joined by one space; the same expression is
            ' repeated verbatim in the GROUP BY.
            sSQL = sSQL & " (CONVERT(VARCHAR,TB_VENDAS.DTA_HRA_VENDA,112) + ' ' + CONVERT(VARCHAR,TB_VENDAS.DTA_HRA_VENDA,108)) AS DTA_VDA, " & vbCrLf
            sSQL = sSQL & " TB_VENDAS.STS_VENDA, " & vbCrLf
            ' ISNULL turns a missing return status into '', and the GROUP BY repeats this exact
            ' expression so the grouped and selected values match.
            sSQL = sSQL & " ISNULL(TB_VENDAS.STS_DEVOLUCAO,'') AS STS_DEVOLUCAO,  " & vbCrLf
            ' Correlated subquery on the three sale key columns, which are all grouped, so it may
            ' sit beside the aggregates; it sums only payments whose COD_MEIO_PAGAMENTO is in the
            ' listed set. For example, matching payments of 30 and 20 give 50, and no match gives
            ' 0 through the outer ISNULL.
            sSQL = sSQL & " ISNULL((SELECT SUM(VLR_PAGAMENTO) FROM TB_PAGAMENTOS (NOLOCK) " & vbCrLf
            sSQL = sSQL & "       WHERE  " & vbCrLf
            sSQL = sSQL & "       NRO_PAGAMENTO = TB_VENDAS.NRO_VENDA And " & vbCrLf
            sSQL = sSQL & "       COD_MEIO_PAGAMENTO IN ('4','9','10','11') AND  " & vbCrLf
            sSQL = sSQL & "       DTA_HRA_MOVIMENTACAO = TB_VENDAS.DTA_HRA_VENDA And " & vbCrLf
            sSQL = sSQL & "       COD_LOJA = TB_VENDAS.COD_LOJA), 0) AS VLR_PAGAMENTO,  " & vbCrLf
            ' ISNULL is applied inside each SUM, so an item with a null value counts as 0;
            ' discounts of 5 and NULL on two items give DESCONTO 5.
            sSQL = sSQL & " SUM(ISNULL(VLR_DESC_TOTAL,0)) As DESCONTO,  " & vbCrLf
            sSQL = sSQL & " SUM(ISNULL(VLR_LIQUIDO,0)) AS VLR_LIQUIDO, " & vbCrLf
            sSQL = sSQL & " SUM(ISNULL(VLR_OUTROS,0)) AS VLR_OUTROS, " & vbCrLf
            sSQL = sSQL & " SUM(ISNULL(TB_ITENS_MOVIMENTACAO.VLR_FRETE,0)) AS VLR_FRETE " & vbCrLf
            sSQL = sSQL & " From TB_VENDAS  (NOLOCK) " & vbCrLf
            ' The outer join keeps a sale that has no item rows; its one row of NULL item columns
            ' then sums to 0 in each total.
            sSQL = sSQL & " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO (NOLOCK) ON " & vbCrLf
            sSQL = sSQL & " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = TB_VENDAS.NRO_VENDA And " & vbCrLf
            sSQL = sSQL & " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf
            sSQL = sSQL & " TB_ITENS_MOVIMENTACAO.COD_LOJA = TB_VENDAS.COD_LOJA And " & vbCrLf
            ' The 'V' filter sits in the ON clause, so it only limits which items join and never
            ' removes the sale row itself.
            sSQL = sSQL & " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' " & vbCrLf
            ' Visits every grid row by index; only the MARCAR check below decides which rows add a
            ' condition.
            For newRow As Integer = 0 To vendaDataGridView.RowCount - 1 Step 1
                With vendaDataGridView.Rows(newRow)
                    ' CBool turns Nothing into False, so a row with an empty MARCAR cell is
                    ' skipped; a value CBool cannot convert throws and the Catch returns
                    ' String.Empty.
                    If CBool(.Cells("MARCAR").Value) = True Then
                        ' The first ticked row opens the clause with WHERE and each later one is
                        ' joined with OR, so ticked rows A and B give WHERE (A) OR (B).
                        If sClausula.IndexOf("WHERE") < 0 Then
                            sClausula = sClausula & " WHERE "
                        Else
                            sClausula = sClausula & " OR "
                        End If
                        ' Each ticked row adds one parenthesised condition on sale number,
                        ' date-time and store. Single quotes in the number and store are doubled
                        ' so the value stays inside its literal, for example O'X becomes 'O''X'.
                        ' The date goes through CDate and oData.DToST, and CDate throws if coluna4
                        ' does not hold a date.
                        sClausula = sClausula & " (TB_VENDAS.NRO_VENDA = '" & Replace(Convert.ToString(.Cells("coluna1").Value), "'", "''") & "' AND " & _
                     " TB_VENDAS.DTA_HRA_VENDA ='" & oData.DToST(CDate(.Cells("coluna4").Value), False) & "' AND " & _
                     " TB_VENDAS.COD_LOJA = '" & Replace(Convert.ToString(vendaDataGridView.Rows(newRow).Cells("COD_LOJA").Value), "'", "''") & "') "
                    End If
                End With
            Next
            ' The filter must land after the joins and before GROUP BY; moving it after the
            ' grouping would produce invalid SQL.
            sSQL = sSQL & sClausula
            ' Lists every non-aggregated select expression, including the DTA_VDA expression; a
            ' column added to the select list must also be added here, or the server rejects the
            ' query.
            sSQL = sSQL & "GROUP BY TB_VENDAS.NRO_VENDA, " & vbCrLf
            sSQL = sSQL & " TB_VENDAS.DTA_HRA_VENDA, " & vbCrLf
            sSQL = sSQL & " (CONVERT(VARCHAR,TB_VENDAS.DTA_HRA_VENDA,112) + ' ' + CONVERT(VARCHAR,TB_VENDAS.DTA_HRA_VENDA,108)) , " & vbCrLf
            sSQL = sSQL & " TB_VENDAS.STS_VENDA, " & vbCrLf
            sSQL = sSQL & " ISNULL(TB_VENDAS.STS_DEVOLUCAO,''), " & vbCrLf
            sSQL = sSQL & " TB_VENDAS.COD_LOJA " & vbCrLf
        Catch ex As Exception
            ' Any exception while building the text yields String.Empty instead of a half-built
            ' statement.
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function
    '-------------------------------------------------
    Public Shared Function PRA106(ByVal sTipo As String) As String
        ' Returns a parameterised statement for one sale of one client; the caller must bind
        ' @CODCLIENTE, @NROVENDA and @DTAHRAVENDA. Keys A and B build the same text, so either
        ' letter gives the same result.
        Dim sSQL As String
        Try
            ' ToUpper makes the key case-insensitive, so "a" matches "A"; a Nothing key throws
            ' here and the Catch returns String.Empty.
            Select Case sTipo.ToUpper
                Case "A"
                    sSQL = " Select " & vbCrLf
                    sSQL += " ISNULL(TB_VENDAS.VLR_VENDA, 0) As VLR_VENDA, " & vbCrLf
                    ' The .* brings every column of TB_DADOS_VENDAS, so the shape of the result
                    ' follows that table.
                    sSQL += " TB_DADOS_VENDAS.*, " & vbCrLf
                    sSQL += " ISNULL(TB_PAGAMENTOS.VLR_PAGAMENTO, 0) AS VLR_PAGAMENTO, " & vbCrLf
                    ' The discount comes from a subquery returning one value per sale row, so the
                    ' number of item lines never multiplies the output rows; a sale with no 'V'
                    ' items gets 0.
                    sSQL += " ISNULL((SELECT SUM(VLR_DESC_TOTAL) FROM TB_ITENS_MOVIMENTACAO " & vbCrLf
                    sSQL += " WHERE " & vbCrLf
                    sSQL += " NRO_MOVIMENTACAO = TB_VENDAS.NRO_VENDA AND " & vbCrLf
                    sSQL += " COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbCrLf
                    sSQL += " DTA_MOVIMENTACAO = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf
                    sSQL += " FLG_MOVIMENTACAO = 'V'),0) AS DESCONTO " & vbCrLf
                    sSQL += " FROM TB_VENDAS " & vbCrLf
                    ' Sale data rows join only when status matches and FLG_DADOS_VENDAS is 'I', so
                    ' one sale key can pick a different data row depending on its current status.
                    sSQL += " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf
                    ' Each payment that matches client and sale keys yields its own output row, so
                    ' two payments give two rows repeating the same VLR_VENDA and DESCONTO.
                    sSQL += " LEFT OUTER JOIN TB_PAGAMENTOS ON " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_CLIENTE = TB_PAGAMENTOS.COD_CLIENTE AND " & vbCrLf
                    sSQL += " TB_VENDAS.NRO_VENDA = TB_PAGAMENTOS.NRO_PAGAMENTO AND " & vbCrLf
                    sSQL += " TB_VENDAS.DTA_HRA_VENDA = TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO AND " & vbCrLf
                    sSQL += " TB_VENDAS.COD_LOJA = TB_PAGAMENTOS.COD_LOJA " & vbCrLf
                    ' Because COD_CLIENTE comes from the outer-joined TB_DADOS_VENDAS, a sale with
                    ' no matching data row has NULL there and fails this filter.
                    sSQL += " WHERE " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_CLIENTE = @CODCLIENTE AND " & vbCrLf
                    sSQL += " TB_VENDAS.NRO_VENDA = @NROVENDA AND " & vbCrLf
                    sSQL += " TB_VENDAS.DTA_HRA_VENDA = @DTAHRAVENDA "
                ' Builds text identical to case A.
                Case "B"
                    sSQL = " SELECT " & vbCrLf
                    sSQL += " ISNULL(TB_VENDAS.VLR_VENDA,0) AS VLR_VENDA, " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.*, " & vbCrLf
                    sSQL += " ISNULL(TB_PAGAMENTOS.VLR_PAGAMENTO,0) AS VLR_PAGAMENTO, " & vbCrLf
                    sSQL += " ISNULL((SELECT SUM(VLR_DESC_TOTAL) FROM TB_ITENS_MOVIMENTACAO " & vbCrLf
                    sSQL += " WHERE " & vbCrLf
                    sSQL += " NRO_MOVIMENTACAO = TB_VENDAS.NRO_VENDA AND " & vbCrLf
                    sSQL += " COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbCrLf
                    sSQL += " DTA_MOVIMENTACAO = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf
                    sSQL += " FLG_MOVIMENTACAO = 'V'),0) AS DESCONTO " & vbCrLf
                    sSQL += " FROM TB_VENDAS " & vbCrLf
                    sSQL += " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf
                    sSQL += " LEFT OUTER JOIN TB_PAGAMENTOS ON " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_CLIENTE = TB_PAGAMENTOS.COD_CLIENTE AND " & vbCrLf
                    sSQL += " TB_VENDAS.NRO_VENDA = TB_PAGAMENTOS.NRO_PAGAMENTO AND " & vbCrLf
                    sSQL += " TB_VENDAS.DTA_HRA_VENDA = TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO AND " & vbCrLf
                    sSQL += " TB_VENDAS.COD_LOJA = TB_PAGAMENTOS.COD_LOJA " & vbCrLf
                    sSQL += " WHERE " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_CLIENTE = @CODCLIENTE AND " & vbCrLf
                    sSQL += " TB_VENDAS.NRO_VENDA = @NROVENDA AND " & vbCrLf
                    sSQL += " TB_VENDAS.DTA_HRA_VENDA = @DTAHRAVENDA "
                ' Any key other than A or B gives String.Empty.
                Case Else
                    sSQL = String.Empty
            End Select
        Catch ex As Exception
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function
    '-------------------------------------------------------------------------------------
    '--- Selecao das consultas para o Relatorio -----------------------------------------
    '-------------------------------------------------------------------------------------
    Public Shared Function Relatorio(ByVal sTipo As String) As String
        ' Maps a report key (PRA101 to PRA106, any letter case) to a fixed statement; each case
        ' names its own parameters, which the caller must bind under those exact names, and any
        ' other key returns String.Empty.
        Dim sSQL As String

        Try
            Select Case sTipo.ToUpper
                ' Needs @CODCLIENTE, @STSVENDA, @STSVENDA2 and @FLAGFATURAVEL; returns sale, sale
                ' data and payment columns together with the client's billing terms.
                Case "PRA101"
                    sSQL = " SELECT " & vbCrLf
                    sSQL += " TB_VENDAS.* , " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.*, " & vbCrLf
                    sSQL += " TB_PAGAMENTOS.IDE_SEQFIS, " & vbCrLf
                    sSQL += " TB_PAGAMENTOS.COD_MEIO_PAGAMENTO, " & vbCrLf
                    sSQL += " TB_PAGAMENTOS.VLR_PAGAMENTO, " & vbCrLf
                    sSQL += " TB_MEIOS_PAGTO.FLAG_FATURAVEL, " & vbCrLf
                    sSQL += " TB_CONSUMIDOR_SEC.COD_DEPENDENTE, " & vbCrLf
                    sSQL += " TB_CONSUMIDOR_SEC.COD_CLIENTE, " & vbCrLf
                    sSQL += " TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR, " & vbCrLf
                    sSQL += " TB_CLIENTE.NOME_FANTASIA, " & vbCrLf
                    sSQL += " TB_CLIENTE.PERCT_FATURA, " & vbCrLf
                    sSQL += " TB_CLIENTE.JUROS_DIA, " & vbCrLf
                    sSQL += " TB_CLIENTE.DTA_VENCIMENTO, " & vbCrLf
                    sSQL += " TB_CLIENTE.DIAS_CARENCIA " & vbCrLf
                    sSQL += " FROM TB_VENDAS " & vbCrLf
                    sSQL += " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf
                    ' Payments match on consumer, client and the three sale keys, so each payment
                    ' of a sale adds its own row.
                    sSQL += " LEFT OUTER JOIN TB_PAGAMENTOS ON " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_CONSUMIDOR = TB_PAGAMENTOS.COD_CONSUMIDOR AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_CLIENTE = TB_PAGAMENTOS.COD_CLIENTE AND " & vbCrLf
                    sSQL += " TB_VENDAS.NRO_VENDA = TB_PAGAMENTOS.NRO_PAGAMENTO AND " & vbCrLf
                    sSQL += " TB_VENDAS.DTA_HRA_VENDA = TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO AND " & vbCrLf
                    sSQL += " TB_VENDAS.COD_LOJA = TB_PAGAMENTOS.COD_LOJA " & vbCrLf
                    ' Payment method is looked up to read FLAG_FATURAVEL, which the WHERE filters
                    ' on.
                    sSQL += " LEFT OUTER JOIN TB_MEIOS_PAGTO ON " & vbCrLf
                    sSQL += " TB_MEIOS_PAGTO.COD_MEIO_PAGTO = TB_PAGAMENTOS.COD_MEIO_PAGAMENTO " & vbCrLf
                    sSQL += " LEFT OUTER JOIN TB_CLIENTE ON " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_CLIENTE=TB_CLIENTE.COD_CLIENTE " & vbCrLf
                    ' Secondary consumer is matched on both client and consumer codes taken from
                    ' the sale data row.
                    sSQL += " LEFT OUTER JOIN TB_CONSUMIDOR_SEC ON " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_CLIENTE=TB_CONSUMIDOR_SEC.COD_CLIENTE AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_CONSUMIDOR=TB_CONSUMIDOR_SEC.COD_CONSUMIDOR " & vbCrLf
                    ' Tests on columns of outer-joined tables drop rows where those joins found
                    ' nothing; a payment with no method row has FLAG_FATURAVEL NULL and is
                    ' excluded.
                    sSQL += " WHERE " & vbCrLf
                    sSQL += " (TB_DADOS_VENDAS.COD_CLIENTE=@CODCLIENTE) AND " & vbCrLf
                    ' Accepts either of two sale statuses through the OR.
                    sSQL += " (TB_VENDAS.STS_VENDA=@STSVENDA OR TB_VENDAS.STS_VENDA=@STSVENDA2) AND " & vbCrLf
                    sSQL += " (TB_MEIOS_PAGTO.FLAG_FATURAVEL=@FLAGFATURAVEL)"

                ' Starts from the client and chains outer joins down to consumers, sale data,
                ' sales, items and payments, so one row appears per consumer, item and payment
                ' combination and VLR_VENDA repeats on each of them.
                Case "PRA102"
                    sSQL = " SELECT " & vbCrLf
                    sSQL += " TB_CLIENTE.NOME_FANTASIA, " & vbCrLf
                    sSQL += " TB_CLIENTE.PERCT_FATURA, " & vbCrLf
                    sSQL += " TB_CONSUMIDOR_SEC.COD_DEPENDENTE, " & vbCrLf
                    sSQL += " TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR, " & vbCrLf
                    sSQL += " TB_CONSUMIDOR_SEC.VLR_LIMITE, " & vbCrLf
                    sSQL += " TB_VENDAS.VLR_VENDA, " & vbCrLf
                    sSQL += " TB_VENDAS.NRO_VENDA, " & vbCrLf
                    ' Adds the four discount columns per item; under SQL arithmetic a NULL in any
                    ' of them makes DESCONTO NULL, while 1.00 + 0.50 + 0 + 0 gives 1.50.
                    sSQL += " (TB_ITENS_MOVIMENTACAO.VLR_DESC_CAIXA + " & vbCrLf
                    sSQL += "TB_ITENS_MOVIMENTACAO.VLR_DESC_1 + " & vbCrLf
                    sSQL += "TB_ITENS_MOVIMENTACAO.VLR_DESC_2 + " & vbCrLf
                    sSQL += "TB_ITENS_MOVIMENTACAO.VLR_DESC_3) AS DESCONTO, " & vbCrLf
                    sSQL += " TB_PAGAMENTOS.VLR_PAGAMENTO " & vbCrLf
                    sSQL += " FROM TB_CLIENTE " & vbCrLf
                    sSQL += " LEFT OUTER JOIN TB_CONSUMIDOR_SEC ON " & vbCrLf
                    sSQL += " TB_CONSUMIDOR_SEC.COD_CLIENTE=TB_CLIENTE.COD_CLIENTE " & vbCrLf
                    sSQL += " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_CLIENTE=TB_CLIENTE.COD_CLIENTE AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_CONSUMIDOR=TB_CONSUMIDOR_SEC.COD_CONSUMIDOR AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf
                    sSQL += " LEFT OUTER JOIN TB_VENDAS ON " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA " & vbCrLf
                    sSQL += " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO ON " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO=TB_VENDAS.NRO_VENDA AND " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO=TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.COD_LOJA=TB_VENDAS.COD_LOJA " & vbCrLf
                    sSQL += " LEFT OUTER JOIN TB_PAGAMENTOS ON " & vbCrLf
                    sSQL += " TB_PAGAMENTOS.COD_CONSUMIDOR=TB_DADOS_VENDAS.COD_CONSUMIDOR AND " & vbCrLf
                    sSQL += " TB_PAGAMENTOS.COD_CLIENTE=TB_DADOS_VENDAS.COD_CLIENTE AND " & vbCrLf
                    sSQL += " TB_PAGAMENTOS.NRO_PAGAMENTO=TB_VENDAS.NRO_VENDA AND " & vbCrLf
                    sSQL += " TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO=TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf
                    sSQL += " TB_PAGAMENTOS.COD_LOJA=TB_VENDAS.COD_LOJA " & vbCrLf
                    sSQL += " LEFT OUTER JOIN TB_MEIOS_PAGTO ON " & vbCrLf
                    sSQL += " TB_MEIOS_PAGTO.COD_MEIO_PAGTO=TB_PAGAMENTOS.COD_MEIO_PAGAMENTO " & vbCrLf
                    sSQL += " WHERE " & vbCrLf
                    sSQL += " TB_CLIENTE.COD_CLIENTE=@CODCLIENTE AND " & vbCrLf
                    ' This case names its status parameters @STSVENDA1 and @STSVENDA2, unlike
                    ' @STSVENDA in PRA101 and PRA104, so the caller must bind the names this case
                    ' uses.
                    sSQL += " TB_VENDAS.STS_VENDA IN (@STSVENDA1, @STSVENDA2) AND " & vbCrLf
                    sSQL += " TB_MEIOS_PAGTO.FLAG_FATURAVEL=@FLAGFATURAVEL "

                ' Item-level rows for a client, taken from TB_ITENS_MOVIMENTACAO and linked to
                ' sale data and secondary consumer.
                Case "PRA103"
                    sSQL = " SELECT " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_CLIENTE, " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_CONSUMIDOR, " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO, " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO, " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.COD_PRODUTO, " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.DSC_PRODUTO, " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.QTD_PEDIDO, " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.VLR_ITEM, " & vbCrLf
                    ' AS applies to the whole four-term sum, so DESCONTO is the total item
                    ' discount and NULL if any term is NULL.
                    sSQL += " TB_ITENS_MOVIMENTACAO.VLR_DESC_CAIXA + " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.VLR_DESC_1 + " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.VLR_DESC_2 + " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.VLR_DESC_3 AS DESCONTO, " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO, " & vbCrLf
                    sSQL += " TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR, " & vbCrLf
                    sSQL += " TB_CONSUMIDOR_SEC.COD_DEPENDENTE " & vbCrLf
                    sSQL += " FROM TB_ITENS_MOVIMENTACAO " & vbCrLf
                    sSQL += " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.NRO_VENDA=TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_LOJA=TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.DTA_HRA_VENDA=TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbCrLf
                    ' Sale data joins only when its status equals the item's status, so an item
                    ' whose status differs from the sale data row gets NULL client columns.
                    sSQL += " TB_DADOS_VENDAS.STS_VENDA=TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf
                    sSQL += " LEFT OUTER JOIN TB_CONSUMIDOR_SEC ON " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_CLIENTE = TB_CONSUMIDOR_SEC.COD_CLIENTE AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_CONSUMIDOR = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR " & vbCrLf
                    sSQL += " WHERE " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_CLIENTE = @CODCLIENTE AND "
                ' Product lines of a client's sales ordered by product code; needs @CODCLIENTE,
                ' @STSVENDA and @STSVENDA2.
                Case "PRA104"
                    sSQL = " SELECT " & vbCrLf
                    sSQL += " COD_PRODUTO, " & vbCrLf
                    sSQL += " DSC_PRODUTO, " & vbCrLf
                    sSQL += " QTD_PEDIDO, " & vbCrLf
                    ' Gross line value, for example 3 units at 2.50 give BRUTO 7.50.
                    sSQL += " QTD_PEDIDO * VLR_ITEM AS BRUTO, " & vbCrLf
                    sSQL += " VLR_DESC_CAIXA + VLR_DESC_1 + VLR_DESC_2 + VLR_DESC_3 AS DESCONTO,  " & vbCrLf
                    sSQL += " STS_ITEM_MOVIMENTACAO " & vbCrLf
                    sSQL += " FROM TB_ITENS_MOVIMENTACAO " & vbCrLf
                    sSQL += " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.NRO_VENDA=TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_LOJA=TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.DTA_HRA_VENDA=TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.STS_VENDA=TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf
                    sSQL += " LEFT OUTER JOIN TB_VENDAS ON " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA " & vbCrLf
                    sSQL += " WHERE " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_CLIENTE=@CODCLIENTE AND " & vbCrLf
                    ' The status filter applies to the item status, not to the sale header status.
                    sSQL += " (STS_ITEM_MOVIMENTACAO IN ( @STSVENDA, @STSVENDA2)) " & vbCrLf
                    sSQL += " ORDER BY COD_PRODUTO"
                ' Billing titles of a client with the sale items they came from; needs
                ' @CODCLIENTE, @STATUS1 and @STATUS2, and results are ordered by title date.
                Case "PRA105"
                    sSQL = " SELECT " & vbCrLf
                    sSQL += " TB_TITULO_FINANCEIRO.DTA_TITULO_FINANCEIRO, " & vbCrLf
                    sSQL += " TB_TITULO_FINANCEIRO.NRO_TITULO_FINANCEIRO, " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.COD_VENDEDOR, " & vbCrLf
                    sSQL += " TB_TITULO_FINANCEIRO.VLR_TITULO, " & vbCrLf
                    sSQL += " TB_TITULO_FINANCEIRO.NRO_TITULO_FINANCEIRO, " & vbCrLf
                    sSQL += " TB_TITULO_FINANCEIRO.VLR_ACRESCIMO, " & vbCrLf
                    sSQL += " TB_TITULO_FINANCEIRO.VLR_DESCONTO, " & vbCrLf
                    sSQL += " TB_TITULO_VENDA.NRO_VENDA " & vbCrLf
                    sSQL += " FROM TB_TITULO_FINANCEIRO " & vbCrLf
                    ' Inner joins drop any title with no linked sale or no 'V' item, and a title
                    ' whose sale has three item lines appears three times with the same
                    ' VLR_TITULO.
                    sSQL += " INNER JOIN TB_TITULO_VENDA ON " & vbCrLf
                    ' COD_RELACIONADO on the title is matched against the client code of the
                    ' title-to-sale link.
                    sSQL += " TB_TITULO_FINANCEIRO.COD_RELACIONADO = TB_TITULO_VENDA.COD_CLIENTE AND " & vbCrLf
                    sSQL += " TB_TITULO_FINANCEIRO.NRO_TITULO_FINANCEIRO = TB_TITULO_VENDA.NRO_TITULO AND " & vbCrLf
                    sSQL += " TB_TITULO_FINANCEIRO.DTA_TITULO_FINANCEIRO = TB_TITULO_VENDA.DTA_GERACAO_TITULO " & vbCrLf
                    sSQL += " INNER JOIN TB_ITENS_MOVIMENTACAO ON " & vbCrLf
                    sSQL += " TB_TITULO_VENDA.NRO_VENDA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbCrLf
                    sSQL += " TB_TITULO_VENDA.DTA_HRA_VENDA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbCrLf
                    sSQL += " TB_TITULO_VENDA.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA " & vbCrLf
                    sSQL += " WHERE " & vbCrLf
                    sSQL += " (TB_TITULO_FINANCEIRO.COD_RELACIONADO = @CODCLIENTE) AND " & vbCrLf
                    ' Keeps titles in either of the two bound statuses.
                    sSQL += " (TB_TITULO_FINANCEIRO.STS_TITULO_FINANCEIRO IN (@STATUS1, @STATUS2))" & vbCrLf
                    sSQL += " ORDER BY TB_TITULO_FINANCEIRO.DTA_TITULO_FINANCEIRO "

                ' Per-item detail of a client's sales with the difference between sale value and
                ' linked title value; only @CODCLIENTE is needed.
                Case "PRA106"
                    sSQL = " SELECT " & vbCrLf
                    sSQL += " TB_VENDAS.NRO_VENDA, " & vbCrLf
                    sSQL += " TB_CONSUMIDOR_SEC.COD_DEPENDENTE, " & vbCrLf
                    sSQL += " TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR, " & vbCrLf
                    sSQL += " TB_VENDAS.PER_FATURA, " & vbCrLf
                    sSQL += " TB_VENDAS.DTA_HRA_VENDA, " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.COD_PRODUTO, " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.DSC_PRODUTO, " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.QTD_PEDIDO, " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.VLR_ITEM, " & vbCrLf
                    sSQL += " (TB_ITENS_MOVIMENTACAO.VLR_DESC_CAIXA + " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.VLR_DESC_1 + " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.VLR_DESC_2 + " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.VLR_DESC_3) AS DESCONTO, " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO, " & vbCrLf
                    ' Sale value minus the linked title total, for example 100.00 - 80.00 = 20.00.
                    ' The result is NULL when no title row joins, because the LEFT JOIN leaves
                    ' VLR_TITULO NULL.
                    sSQL += " (TB_VENDAS.VLR_VENDA - TB_TITULO_FINANCEIRO.VLR_TITULO) AS DIFERENCA " & vbCrLf
                    sSQL += " FROM TB_VENDAS " & vbCrLf
                    sSQL += " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO ON " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO=TB_VENDAS.NRO_VENDA AND " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO=TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbCrLf
                    sSQL += " TB_ITENS_MOVIMENTACAO.COD_LOJA=TB_VENDAS.COD_LOJA " & vbCrLf
                    ' Sale data joins through the item's keys rather than the sale's, so a sale
                    ' without 'V' items has no data row and the WHERE then drops it.
                    sSQL += " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.NRO_VENDA=TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_LOJA=TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.DTA_HRA_VENDA=TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.STS_VENDA=TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf
                    sSQL += " LEFT OUTER JOIN TB_CONSUMIDOR_SEC ON " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_CLIENTE = TB_CONSUMIDOR_SEC.COD_CLIENTE AND " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_CONSUMIDOR = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR " & vbCrLf
                    ' Each title linked to the sale and consumer adds its own row per item, so a
                    ' sale with two items and two titles yields four rows.
                    sSQL += " LEFT OUTER JOIN TB_TITULO_VENDA ON " & vbCrLf
                    sSQL += " TB_TITULO_VENDA.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbCrLf
                    sSQL += " TB_TITULO_VENDA.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf
                    sSQL += " TB_TITULO_VENDA.COD_CLIENTE = TB_DADOS_VENDAS.COD_CLIENTE AND " & vbCrLf
                    sSQL += " TB_TITULO_VENDA.COD_CONSUMIDOR = TB_DADOS_VENDAS.COD_CONSUMIDOR " & vbCrLf
                    ' The financial title is matched on number, generation date and client code
                    ' taken from the link row.
                    sSQL += " LEFT OUTER JOIN TB_TITULO_FINANCEIRO ON " & vbCrLf
                    sSQL += " TB_TITULO_FINANCEIRO.NRO_TITULO_FINANCEIRO = TB_TITULO_VENDA.NRO_TITULO AND " & vbCrLf
                    sSQL += " TB_TITULO_FINANCEIRO.dta_titulo_financeiro = TB_TITULO_VENDA.DTA_GERACAO_TITULO AND " & vbCrLf
                    sSQL += " TB_TITULO_FINANCEIRO.COD_RELACIONADO = TB_TITULO_VENDA.COD_CLIENTE " & vbCrLf
                    sSQL += " WHERE " & vbCrLf
                    sSQL += " TB_DADOS_VENDAS.COD_CLIENTE=@CODCLIENTE " & vbCrLf
                    ' Ordering by date, then consumer name, then sale number keeps the item lines
                    ' of one sale next to each other.
                    sSQL += " ORDER BY TB_VENDAS.DTA_HRA_VENDA, " & vbCrLf
                    sSQL += " TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR, " & vbCrLf
                    sSQL += " TB_VENDAS.NRO_VENDA"
                ' Any key not listed gives String.Empty.
                Case Else
                    sSQL = String.Empty
            End Select
        Catch ex As Exception
            ' Failure while building the text, including a Nothing key, returns String.Empty.
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function
End Class
