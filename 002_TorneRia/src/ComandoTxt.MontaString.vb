' Builds SQL Server query text for sales billing reports, chosen by a key string: sales with their
' billable payments, per-client totals, item detail, per-product sums, financial titles, and sale
' items tied to titles. Monta_String only returns the text and never runs it, so the caller must
' open the connection, bind the @-named parameters each case uses, and execute. Every table
' reference carries the NOLOCK hint, so results can include rows written by transactions that have
' not committed. Most cases link TB_VENDAS, TB_DADOS_VENDAS (only 'I' rows), TB_ITENS_MOVIMENTACAO
' (only 'V' rows) and TB_PAGAMENTOS on the same key of sale number, store and sale date-time.
' Unknown keys and any exception both yield an empty string.
Partial Public Class ComandoTxt
    Public Shared Function Monta_String(ByVal sTipo As String) As String
        ' The whole selection is guarded so that a Nothing key, whose ToUpper call throws, ends in
        ' the Catch below and returns an empty string instead of raising to the caller.
        Try
            ' Upper-casing first lets "pra103" select the same case as "PRA103". Surrounding
            ' spaces are not removed, so " PRA103" falls to Case Else.
            Select Case sTipo.ToUpper
                ' Lists one client's sales with the payments recorded for each, one row per
                ' payment. Each row also carries the client's billing fields (PERCT_FATURA,
                ' JUROS_DIA, DTA_VENCIMENTO, DIAS_CARENCIA) and a consumer name. NOME_CONSUMIDOR
                ' comes from the consumer that the sale's consumer points to through
                ' COD_CONSUMIDOR_RELAC, not from the sale's own consumer.
                Case "PRA101"
                    ' Every join is LEFT OUTER, but the WHERE compares TB_DADOS_VENDAS.COD_CLIENTE
                    ' and TB_MEIOS_PAGTO.FLAG_FATURAVEL with parameters. A NULL never equals a
                    ' parameter, so sales without an 'I' data row, without a payment, or without a
                    ' payment means are dropped. DESCONTO is summed once per sale by the subquery.
                    ' A sale paid in two payments therefore shows the same DESCONTO on both rows,
                    ' and adding it across rows counts it twice. ISNULL turns a missing payment
                    ' value or an empty discount sum into 0.
                    Monta_String = " SELECT " & vbNewLine &
                                   " TB_VENDAS.* , " & vbNewLine &
                                   " TB_DADOS_VENDAS.*, " & vbNewLine &
                                   " TB_PAGAMENTOS.IDE_SEQFIS, " & vbNewLine &
                                   " TB_PAGAMENTOS.COD_MEIO_PAGAMENTO, " & vbNewLine &
                                   " ISNULL(TB_PAGAMENTOS.VLR_PAGAMENTO,0) AS VLR_PAGAMENTO, " & vbNewLine &
                                   " TB_MEIOS_PAGTO.FLAG_FATURAVEL, " & vbNewLine &
                                   " TB_CONSUMIDOR_SEC.COD_DEPENDENTE, " & vbNewLine &
                                   " TB_CONSUMIDOR_SEC.COD_CLIENTE, " & vbNewLine &
                                   " (SELECT " & vbNewLine &
                                   " CONSUMIDOR.NOME_CONSUMIDOR " & vbNewLine &
                                   " FROM TB_CONSUMIDOR_SEC AS CONSUMIDOR (NOLOCK) " & vbNewLine &
                                   " WHERE " & vbNewLine &
                                   " CONSUMIDOR.COD_CONSUMIDOR=  TB_CONSUMIDOR_SEC.COD_CONSUMIDOR_RELAC AND " & vbNewLine &
                                   " CONSUMIDOR.COD_CLIENTE = TB_CONSUMIDOR_SEC.COD_CLIENTE)AS NOME_CONSUMIDOR, " & vbNewLine &
                                   " ISNULL((SELECT " & vbNewLine &
                                   " SUM(VLR_DESC_TOTAL) " & vbNewLine &
                                   " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & vbNewLine &
                                   " WHERE " & vbNewLine &
                                   " NRO_MOVIMENTACAO = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                                   " COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbNewLine &
                                   " DTA_MOVIMENTACAO = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                                   " FLG_MOVIMENTACAO = 'V'),0) AS DESCONTO, " & vbNewLine &
                                   " TB_CLIENTE.NOME_FANTASIA, " & vbNewLine &
                                   " TB_CLIENTE.PERCT_FATURA, " & vbNewLine &
                                   " TB_CLIENTE.JUROS_DIA, " & vbNewLine &
                                   " TB_CLIENTE.DTA_VENCIMENTO, " & vbNewLine &
                                   " TB_CLIENTE.DIAS_CARENCIA " & vbNewLine &
                                   " FROM TB_VENDAS (NOLOCK) " & vbNewLine &
                                   " LEFT OUTER JOIN TB_DADOS_VENDAS (NOLOCK) ON " & vbNewLine &
                                   " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                                   " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbNewLine &
                                   " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                                   " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA AND " & vbNewLine &
                                   " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                                   " LEFT OUTER JOIN TB_PAGAMENTOS (NOLOCK) ON " & vbNewLine &
                                   " TB_DADOS_VENDAS.COD_CLIENTE = TB_PAGAMENTOS.COD_CLIENTE AND " & vbNewLine &
                                   " TB_VENDAS.NRO_VENDA = TB_PAGAMENTOS.NRO_PAGAMENTO AND " & vbNewLine &
                                   " TB_VENDAS.DTA_HRA_VENDA = TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO AND " & vbNewLine &
                                   " TB_VENDAS.COD_LOJA = TB_PAGAMENTOS.COD_LOJA " & vbNewLine &
                                   " LEFT OUTER JOIN TB_MEIOS_PAGTO (NOLOCK) ON " & vbNewLine &
                                   " TB_MEIOS_PAGTO.COD_MEIO_PAGTO = TB_PAGAMENTOS.COD_MEIO_PAGAMENTO " & vbNewLine &
                                   " LEFT OUTER JOIN TB_CLIENTE (NOLOCK) ON " & vbNewLine &
                                   " TB_DADOS_VENDAS.COD_CLIENTE=TB_CLIENTE.COD_CLIENTE " & vbNewLine &
                                   " LEFT OUTER JOIN TB_CONSUMIDOR_SEC (NOLOCK) ON " & vbNewLine &
                                   " TB_DADOS_VENDAS.COD_CLIENTE=TB_CONSUMIDOR_SEC.COD_CLIENTE AND " & vbNewLine &
                                   " TB_DADOS_VENDAS.COD_CONSUMIDOR=TB_CONSUMIDOR_SEC.COD_CONSUMIDOR " & vbNewLine &
                                   " WHERE  " & vbNewLine &
                                   "(TB_DADOS_VENDAS.COD_CLIENTE=@CODCLIENTE) AND " & vbNewLine &
                                   "(TB_VENDAS.STS_VENDA IN (@STSVENDA,@STSVENDA2)) AND " & vbNewLine &
                                   "(TB_MEIOS_PAGTO.FLAG_FATURAVEL=@FLAGFATURAVEL)" & vbNewLine
                ' Per-client listing driven from TB_CLIENTE, one row per sale and payment, with
                ' the sale's gross item value, its discount and the consumer's credit limit.
                Case "PRA102"
                    ' Unlike PRA101, the TB_CONSUMIDOR_SEC join looks up COD_CONSUMIDOR_RELAC of
                    ' the sale's consumer and matches on that code. COD_DEPENDENTE,
                    ' NOME_CONSUMIDOR and VLR_LIMITE therefore describe the related consumer,
                    ' while DSC_DEPENDENTE, added below, is the sale's own consumer. When no
                    ' consumer row is found, the ISNULL defaults put a dash placeholder, a fixed
                    ' text and 0 in their place. This first statement ends with a comma because
                    ' the select list continues in the next one.
                    Monta_String = " SELECT " & vbNewLine &
                                   " TB_CLIENTE.NOME_FANTASIA, " & vbNewLine &
                                   " TB_CLIENTE.PERCT_FATURA, " & vbNewLine &
                                   " ISNULL(TB_CONSUMIDOR_SEC.COD_DEPENDENTE,'-------') AS COD_DEPENDENTE, " & vbNewLine &
                                   " ISNULL(TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR,'DEPENDNETE NÃO ENCONTRADO') AS NOME_CONSUMIDOR, " & vbNewLine &
                                   " ISNULL(TB_CONSUMIDOR_SEC.VLR_LIMITE,0) AS VLR_LIMITE, " & vbNewLine &
                                   " ISNULL(TB_VENDAS.VLR_VENDA,0) AS VLR_VENDA, " & vbNewLine &
                                   " TB_VENDAS.STS_VENDA, " & vbNewLine &
                                   " TB_VENDAS.STS_DEVOLUCAO, " & vbNewLine &
                                   " TB_VENDAS.NRO_VENDA, " & vbNewLine &
                                   " TB_VENDAS.COD_LOJA, " & vbNewLine &
                                   " TB_VENDAS.DTA_HRA_VENDA, " & vbNewLine &
                                   " TB_DADOS_VENDAS.COD_CONSUMIDOR, " & vbNewLine

                    ' Appended to the select list above. VALOR_TOTAL sums quantity times unit
                    ' price over the sale's 'V' items before any discount: 2 × 10.00 plus 1 × 5.00
                    ' gives 25.00. DESCONTO sums VLR_DESC_TOTAL over the same items, and both
                    ' become 0 when the sale has no items. VLR_PAGAMENTO is returned as stored,
                    ' without ISNULL. As in PRA101, the WHERE on TB_VENDAS.STS_VENDA and
                    ' TB_MEIOS_PAGTO.FLAG_FATURAVEL removes rows where those left joins found
                    ' nothing, so only sales with a billable payment remain.
                    Monta_String &= " ISNULL((SELECT SUM(VLR_DESC_TOTAL) " & vbNewLine &
                                    " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & vbNewLine &
                                    " WHERE " & vbNewLine &
                                    " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine &
                                    " NRO_MOVIMENTACAO=TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                                    " DTA_MOVIMENTACAO = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                                    " COD_LOJA = TB_VENDAS.COD_LOJA ),0) AS DESCONTO, " & vbNewLine &
                                    " ISNULL((SELECT SUM(QTD_PEDIDO * VLR_ITEM) " & vbNewLine &
                                    " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & vbNewLine &
                                    " WHERE " & vbNewLine &
                                    " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine &
                                    " NRO_MOVIMENTACAO=TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                                    " DTA_MOVIMENTACAO = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                                    " COD_LOJA = TB_VENDAS.COD_LOJA),0) AS VALOR_TOTAL, " & vbNewLine &
                                    " ISNULL((SELECT NOME_CONSUMIDOR " & vbNewLine &
                                    " FROM TB_CONSUMIDOR_SEC AS SEC (NOLOCK) " & vbNewLine &
                                    " WHERE " & vbNewLine &
                                    " SEC.COD_CLIENTE = TB_DADOS_VENDAS.COD_CLIENTE AND " & vbNewLine &
                                    " SEC.COD_CONSUMIDOR = TB_DADOS_VENDAS.COD_CONSUMIDOR),'DEPENDNETE NÃO ENCONTRADO') AS DSC_DEPENDENTE, " & vbNewLine &
                                    " TB_PAGAMENTOS.VLR_PAGAMENTO " & vbNewLine &
                                    " FROM TB_CLIENTE (NOLOCK) " & vbNewLine &
                                    " LEFT OUTER JOIN TB_DADOS_VENDAS (NOLOCK) ON " & vbNewLine &
                                    " TB_DADOS_VENDAS.COD_CLIENTE = TB_CLIENTE.COD_CLIENTE AND " & vbNewLine &
                                    " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                                    " LEFT OUTER JOIN TB_VENDAS (NOLOCK) ON " & vbNewLine &
                                    " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                                    " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbNewLine &
                                    " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                                    " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA " & vbNewLine &
                                    " LEFT OUTER JOIN TB_CONSUMIDOR_SEC (NOLOCK) ON " & vbNewLine &
                                    " TB_CONSUMIDOR_SEC.COD_CLIENTE=TB_CLIENTE.COD_CLIENTE AND " & vbNewLine &
                                    " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR = (SELECT COD_CONSUMIDOR_RELAC " & vbNewLine &
                                    " FROM TB_CONSUMIDOR_SEC (NOLOCK) " & vbNewLine &
                                    " WHERE " & vbNewLine &
                                    " COD_CLIENTE = TB_DADOS_VENDAS.COD_CLIENTE AND " & vbNewLine &
                                    " COD_CONSUMIDOR = TB_DADOS_VENDAS.COD_CONSUMIDOR)" & vbNewLine &
                                    " LEFT OUTER JOIN TB_PAGAMENTOS (NOLOCK) ON " & vbNewLine &
                                    " TB_PAGAMENTOS.COD_CLIENTE=TB_DADOS_VENDAS.COD_CLIENTE AND " & vbNewLine &
                                    " TB_PAGAMENTOS.NRO_PAGAMENTO=TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                                    " TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO=TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                                    " TB_PAGAMENTOS.COD_LOJA=TB_VENDAS.COD_LOJA " & vbNewLine &
                                    " LEFT OUTER JOIN TB_MEIOS_PAGTO (NOLOCK) ON " & vbNewLine &
                                    " TB_MEIOS_PAGTO.COD_MEIO_PAGTO=TB_PAGAMENTOS.COD_MEIO_PAGAMENTO " & vbNewLine &
                                    " WHERE " & vbNewLine &
                                    " TB_CLIENTE.COD_CLIENTE=@CODCLIENTE AND " & vbNewLine &
                                    " TB_VENDAS.STS_VENDA IN (@STSVENDA1,@STSVENDA2) AND " & vbNewLine &
                                    " TB_MEIOS_PAGTO.FLAG_FATURAVEL=@FLAGFATURAVEL " & vbNewLine
                ' Item-level detail of one client's sales, one row per 'V' item with a positive
                ' IDE_SEQFIS. A payment is joined only when its means code is one of the four
                ' listed values. The TB_DADOS_VENDAS join also requires the item status to equal
                ' STS_VENDA, and the WHERE on COD_CLIENTE drops items with no such row. An item
                ' that matches several qualifying payments appears once per payment.
                Case "PRA103"
                    ' DESCONTO adds the four discount columns with plain +, so a NULL in any of
                    ' them makes the whole sum NULL; PRA106 guards each term with ISNULL instead.
                    ' VLR_PAGAR multiplies VLR_LIQUIDO by 100, divides and then multiplies by the
                    ' payment, and divides by 100, which comes back to VLR_LIQUIDO as
                    ' DECIMAL(12,2). For example, 30.00 with a payment of 80.00 gives 3000 / 80 =
                    ' 37.5, then 37.5 × 80 = 3000, then 3000 / 100 = 30.00. With no qualifying
                    ' payment, VLR_PAGAMENTO shows 0 through ISNULL, but VLR_PAGAR is NULL.
                    Monta_String = " SELECT " & vbNewLine &
                                   " TB_DADOS_VENDAS.COD_CLIENTE, " & vbNewLine &
                                   " TB_DADOS_VENDAS.COD_CONSUMIDOR, " & vbNewLine &
                                   " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO, " & vbNewLine &
                                   " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO, " & vbNewLine &
                                   " TB_ITENS_MOVIMENTACAO.COD_PRODUTO, " & vbNewLine &
                                   " TB_ITENS_MOVIMENTACAO.DSC_PRODUTO, " & vbNewLine &
                                   " TB_ITENS_MOVIMENTACAO.QTD_PEDIDO, " & vbNewLine &
                                   " TB_ITENS_MOVIMENTACAO.VLR_ITEM, " & vbNewLine &
                                   " TB_ITENS_MOVIMENTACAO.COD_LOJA, " & vbNewLine &
                                   " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_OUTROS,0) AS VLR_OUTROS, " & vbNewLine &
                                   " ISNULL(TB_PAGAMENTOS.VLR_PAGAMENTO,0) as VLR_PAGAMENTO," & vbNewLine &
                                   " TB_ITENS_MOVIMENTACAO.VLR_DESC_CAIXA + " & vbNewLine &
                                   " TB_ITENS_MOVIMENTACAO.VLR_DESC_1 + " & vbNewLine &
                                   " TB_ITENS_MOVIMENTACAO.VLR_DESC_2 + " & vbNewLine &
                                   " TB_ITENS_MOVIMENTACAO.VLR_DESC_3 AS DESCONTO, " & vbNewLine &
                                   " TB_ITENS_MOVIMENTACAO.VLR_DESC_3, " & vbNewLine &
                                   " CONVERT(DECIMAL(12,2),(((TB_ITENS_MOVIMENTACAO.VLR_LIQUIDO * 100) / TB_PAGAMENTOS.VLR_PAGAMENTO) * TB_PAGAMENTOS.VLR_PAGAMENTO) / 100) AS VLR_PAGAR, " & vbNewLine &
                                   " TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO, " & vbNewLine &
                                   " ISNULL(TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR,'') AS NOME_CONSUMIDOR, " & vbNewLine &
                                   " ISNULL(TB_CONSUMIDOR_SEC.COD_DEPENDENTE,'') AS COD_DEPENDENTE " & vbNewLine &
                                   " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & vbNewLine &
                                   " LEFT OUTER JOIN TB_DADOS_VENDAS (NOLOCK) ON " & vbNewLine &
                                   " TB_DADOS_VENDAS.NRO_VENDA=TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbNewLine &
                                   " TB_DADOS_VENDAS.COD_LOJA=TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & vbNewLine &
                                   " TB_DADOS_VENDAS.DTA_HRA_VENDA=TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbNewLine &
                                   " TB_DADOS_VENDAS.STS_VENDA=TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO AND " & vbNewLine &
                                   " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                                   " LEFT OUTER JOIN TB_VENDAS (NOLOCK) ON " & vbNewLine &
                                   " TB_VENDAS.NRO_VENDA = TB_DADOS_VENDAS.NRO_VENDA AND " & vbNewLine &
                                   " TB_VENDAS.DTA_HRA_VENDA = TB_DADOS_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                                   " TB_VENDAS.COD_LOJA = TB_DADOS_VENDAS.COD_LOJA AND " & vbNewLine &
                                   " TB_VENDAS.STS_VENDA = TB_DADOS_VENDAS.STS_VENDA " & vbNewLine &
                                   " LEFT OUTER JOIN TB_CONSUMIDOR_SEC (NOLOCK) ON " & vbNewLine &
                                   " TB_DADOS_VENDAS.COD_CLIENTE = TB_CONSUMIDOR_SEC.COD_CLIENTE AND " & vbNewLine &
                                   " TB_DADOS_VENDAS.COD_CONSUMIDOR = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR " & vbNewLine &
                                   " LEFT OUTER JOIN TB_PAGAMENTOS (NOLOCK) ON " & vbNewLine &
                                   " TB_DADOS_VENDAS.COD_CLIENTE = TB_PAGAMENTOS.COD_CLIENTE AND " & vbNewLine &
                                   " TB_VENDAS.NRO_VENDA = TB_PAGAMENTOS.NRO_PAGAMENTO AND " & vbNewLine &
                                   " TB_VENDAS.DTA_HRA_VENDA = TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO AND " & vbNewLine &
                                   " TB_VENDAS.COD_LOJA = TB_PAGAMENTOS.COD_LOJA AND " & vbNewLine &
                                   " TB_PAGAMENTOS.COD_MEIO_PAGAMENTO IN ('4','9','10','11') " & vbNewLine &
                                   " WHERE " & vbNewLine &
                                   " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine &
                                   " TB_ITENS_MOVIMENTACAO.IDE_SEQFIS > 0 AND " & vbNewLine &
                                   " TB_DADOS_VENDAS.COD_CLIENTE = @CODCLIENTE " & vbNewLine
                ' Totals per product for one client's sales with the given status, counting only
                ' 'V' items whose TB_DADOS_VENDAS row has the same status as the item.
                Case "PRA104"
                    ' Discounts here are per unit and multiplied by quantity. For example, 3 units
                    ' at 10.00 with discounts 1.00, 0, 0.50 and 0 give BRUTO 30.00, DESCONTO 3 ×
                    ' 1.50 = 4.50 and LIQUIDO 25.50. A NULL discount column makes that item's
                    ' LIQUIDO and DESCONTO terms NULL, and SUM skips them. The text has no GROUP
                    ' BY, yet COD_PRODUTO and DSC_PRODUTO sit beside aggregates. SQL Server
                    ' therefore accepts it only after the caller appends a GROUP BY on those two
                    ' columns. The last line has no vbNewLine, so the appended text needs a
                    ' leading space.
                    Monta_String = " SELECT " & vbNewLine &
                                   " COD_PRODUTO , " & vbNewLine &
                                   " DSC_PRODUTO, " & vbNewLine &
                                   " SUM(QTD_PEDIDO) AS QTD_PEDIDO, " & vbNewLine &
                                   " SUM(QTD_PEDIDO * VLR_ITEM) AS BRUTO, " & vbNewLine &
                                   " SUM((QTD_PEDIDO * VLR_ITEM) - (QTD_PEDIDO * (VLR_DESC_1 + VLR_DESC_2 + VLR_DESC_3 " & vbNewLine &
                                   " + VLR_DESC_CAIXA))) AS LIQUIDO, " & vbNewLine &
                                   " SUM(QTD_PEDIDO * (VLR_DESC_1+VLR_DESC_2+VLR_DESC_3 + VLR_DESC_CAIXA)) AS DESCONTO " & vbNewLine &
                                   " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & vbNewLine &
                                   " LEFT OUTER JOIN TB_DADOS_VENDAS (NOLOCK) ON " & vbNewLine &
                                   " TB_DADOS_VENDAS.NRO_VENDA=TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbNewLine &
                                   " TB_DADOS_VENDAS.COD_LOJA=TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & vbNewLine &
                                   " TB_DADOS_VENDAS.DTA_HRA_VENDA=TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbNewLine &
                                   " TB_DADOS_VENDAS.STS_VENDA=TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO AND " & vbNewLine &
                                   " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                                   " WHERE " & vbNewLine &
                                   " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine &
                                   " (TB_DADOS_VENDAS.COD_CLIENTE=@CODCLIENTE) AND " & vbNewLine &
                                   " (TB_DADOS_VENDAS.STS_VENDA =@STSVENDA ) "

                ' Financial titles of one related code whose status is one of the two parameters.
                ' Each title comes with the sale linked through TB_TITULO_VENDA and that sale's
                ' payments of the four listed means. The payment join does not compare COD_LOJA,
                ' and a title appears once per matching payment. A title with no linked sale gets
                ' 0 in VLR_LIQUIDO and VLR_DESCONTO, because the subqueries then match nothing and
                ' ISNULL replaces the empty SUM.
                Case "PRA105"
                    ' VLR_PAGAMENTO takes VLR_TITULO when COD_ESTADO_TITULO is 'S', otherwise the
                    ' title's own VLR_PAGAMENTO. Only when that is NULL does it fall back to the
                    ' joined payment, or 0. For example, state 'S' with VLR_TITULO 100.00 gives
                    ' 100.00, while another state with a NULL title payment and a 40.00 payment
                    ' gives 40.00. VLR_PAGAMENTO1 always keeps the joined payment. DTA_TIT formats
                    ' the date with style 112 as yyyymmdd text, and NRO_TIT converts the title
                    ' number to BIGINT. @STATUS2 appears twice: in the status list and beside 'S'
                    ' in the state list.
                    Monta_String = " SELECT " & vbNewLine &
                                   " TB_TITULO_FINANCEIRO.DTA_TITULO_FINANCEIRO, " & vbNewLine &
                                   " TB_TITULO_FINANCEIRO.NRO_TITULO_FINANCEIRO, " & vbNewLine &
                                   " ISNULL(TB_TITULO_FINANCEIRO.VLR_TITULO,0) AS VLR_TITULO, " & vbNewLine &
                                   " ISNULL(TB_PAGAMENTOS.VLR_PAGAMENTO,0) AS VLR_PAGAMENTO1, " & vbNewLine &
                                   " ISNULL((CASE WHEN TB_TITULO_FINANCEIRO.COD_ESTADO_TITULO = 'S' THEN TB_TITULO_FINANCEIRO.VLR_TITULO ELSE TB_TITULO_FINANCEIRO.VLR_PAGAMENTO END),ISNULL(TB_PAGAMENTOS.VLR_PAGAMENTO,0)) AS VLR_PAGAMENTO," & vbNewLine &
                                   " ISNULL(TB_TITULO_FINANCEIRO.VLR_JUROS,0) AS VALOR_JUROS, " & vbNewLine &
                                   " ISNULL(TB_TITULO_FINANCEIRO.NRO_TITULO_GERADO,'') AS NRO_TITULO_GERADO, " & vbNewLine &
                                   " ISNULL(TB_TITULO_FINANCEIRO.VLR_ACRESCIMO,0) AS VALOR_ACRESCIMO, " & vbNewLine &
                                   " ISNULL(TB_TITULO_FINANCEIRO.VLR_DESCONTO,0) AS VALOR_DESCONTO, " & vbNewLine &
                                   " TB_TITULO_FINANCEIRO.STS_TITULO_FINANCEIRO, " & vbNewLine &
                                   " TB_TITULO_FINANCEIRO.COD_RELACIONADO, " & vbNewLine &
                                   " TB_TITULO_VENDA.NRO_VENDA, " & vbNewLine &
                                   " TB_TITULO_VENDA.DTA_HRA_VENDA, " & vbNewLine &
                                   " TB_TITULO_FINANCEIRO.COD_LOJA,  " & vbNewLine &
                                   " (TB_TITULO_FINANCEIRO.COD_CAIXA) AS COD_VENDEDOR, " & vbNewLine &
                                   " (TB_TITULO_FINANCEIRO.DSC_OBSERVACAO) AS COD_VENDEDOR_1, " & vbNewLine &
                                   " CONVERT(VARCHAR,TB_TITULO_FINANCEIRO.DTA_TITULO_FINANCEIRO,112) AS DTA_TIT, " & vbNewLine &
                                   " CONVERT(BIGINT,NRO_TITULO_FINANCEIRO) AS NRO_TIT, " & vbNewLine &
                                   " ISNULL((SELECT SUM(VLR_LIQUIDO) FROM TB_ITENS_MOVIMENTACAO (NOLOCK)  WHERE  FLG_MOVIMENTACAO = 'V' AND  COD_LOJA = TB_TITULO_VENDA.COD_LOJA AND  DTA_MOVIMENTACAO = TB_TITULO_VENDA.DTA_HRA_VENDA AND  NRO_MOVIMENTACAO = TB_TITULO_VENDA.NRO_VENDA),0) AS VLR_LIQUIDO, " & vbNewLine &
                                   " ISNULL((SELECT SUM(VLR_DESC_TOTAL) FROM TB_ITENS_MOVIMENTACAO (NOLOCK)  WHERE  FLG_MOVIMENTACAO = 'V' AND  COD_LOJA = TB_TITULO_VENDA.COD_LOJA AND  DTA_MOVIMENTACAO = TB_TITULO_VENDA.DTA_HRA_VENDA AND  NRO_MOVIMENTACAO = TB_TITULO_VENDA.NRO_VENDA),0) AS VLR_DESCONTO " & vbNewLine &
                                   " FROM TB_TITULO_FINANCEIRO (NOLOCK) " & vbNewLine &
                                   " LEFT OUTER JOIN TB_TITULO_VENDA (NOLOCK) ON " & vbNewLine &
                                   " TB_TITULO_FINANCEIRO.COD_RELACIONADO = TB_TITULO_VENDA.COD_CLIENTE AND " & vbNewLine &
                                   " TB_TITULO_FINANCEIRO.NRO_TITULO_FINANCEIRO = TB_TITULO_VENDA.NRO_TITULO AND " & vbNewLine &
                                   " TB_TITULO_FINANCEIRO.DTA_TITULO_FINANCEIRO = TB_TITULO_VENDA.DTA_GERACAO_TITULO " & vbNewLine &
                                   " LEFT OUTER JOIN TB_PAGAMENTOS (NOLOCK) ON " & vbNewLine &
                                   " TB_PAGAMENTOS.COD_CLIENTE = TB_TITULO_VENDA.COD_CLIENTE AND " & vbNewLine &
                                   " TB_PAGAMENTOS.NRO_PAGAMENTO = TB_TITULO_VENDA.NRO_VENDA AND " & vbNewLine &
                                   " TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO = TB_TITULO_VENDA.DTA_HRA_VENDA AND " & vbNewLine &
                                   " TB_PAGAMENTOS.COD_MEIO_PAGAMENTO IN ('4','9','10','11') " & vbNewLine &
                                   " WHERE " & vbNewLine &
                                   " (TB_TITULO_FINANCEIRO.COD_RELACIONADO = @CODRELACIONADO) AND " & vbNewLine &
                                   " (TB_TITULO_FINANCEIRO.STS_TITULO_FINANCEIRO IN (@STATUS1, @STATUS2)) AND " & vbNewLine &
                                   " TB_TITULO_FINANCEIRO.COD_ESTADO_TITULO IN ('S', @STATUS2) " & vbNewLine
                ' Sale and item listing with the linked financial title. The text ends at a bare
                ' WHERE and binds no parameters, so the caller must append every condition before
                ' running it. No selected column comes from the grouped TB_PAGAMENTOS, which is
                ' joined only so the appended conditions can test it. DTA_HRA_VENDA is selected
                ' twice, giving two result columns with the same name.
                Case "PRA106"
                    ' The item join adds one row per 'V' item of the sale. DESCONTO wraps each
                    ' component in ISNULL, so 1.00 + NULL + 0.50 + 0 gives 1.50 instead of NULL.
                    ' The financial title is reached only through TB_TITULO_VENDA, matched on sale
                    ' number, date, client and consumer. A sale with no such link gets NULL title
                    ' columns. Payments join as one row per sale, so items are not repeated per
                    ' payment; its highest means is other than cash (1) whenever any payment is,
                    ' for the caller's COD_MEIO_PAGAMENTO <> 1.
                    Monta_String = " SELECT " & vbNewLine &
                                   " TB_TITULO_FINANCEIRO.NRO_TITULO_FINANCEIRO, " & vbNewLine &
                                   " TB_TITULO_FINANCEIRO.STS_TITULO_FINANCEIRO," & vbNewLine &
                                   " TB_VENDAS.STS_VENDA, " & vbNewLine &
                                   " TB_VENDAS.STS_DEVOLUCAO, " & vbNewLine &
                                   " TB_VENDAS.COD_LOJA, " & vbNewLine &
                                   " TB_VENDAS.DTA_HRA_VENDA, " & vbNewLine &
                                   " TB_VENDAS.NRO_VENDA, " & vbNewLine &
                                   " TB_DADOS_VENDAS.COD_CLIENTE, " & vbNewLine &
                                   " TB_CONSUMIDOR_SEC.COD_DEPENDENTE, " & vbNewLine &
                                   " TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR, " & vbNewLine &
                                   " TB_VENDAS.PER_FATURA, " & vbNewLine &
                                   " TB_VENDAS.DTA_HRA_VENDA, " & vbNewLine &
                                   " TB_ITENS_MOVIMENTACAO.COD_PRODUTO, " & vbNewLine &
                                   " TB_ITENS_MOVIMENTACAO.DSC_PRODUTO, " & vbNewLine &
                                   " TB_ITENS_MOVIMENTACAO.QTD_PEDIDO, " & vbNewLine &
                                   " TB_ITENS_MOVIMENTACAO.VLR_ITEM, " & vbNewLine &
                                   " (ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_CAIXA,0) + ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_1,0) + " & vbNewLine &
                                   " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_2,0) + ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_3,0)) AS DESCONTO, " & vbNewLine &
                                   " TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO " & vbNewLine &
                                   " FROM TB_VENDAS (NOLOCK) " & vbNewLine &
                                   " LEFT OUTER JOIN TB_DADOS_VENDAS (NOLOCK) ON " & vbNewLine &
                                   " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                                   " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbNewLine &
                                   " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                                   " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA AND " & vbNewLine &
                                   " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                                   " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO (NOLOCK) ON " & vbNewLine &
                                   " TB_VENDAS.NRO_VENDA= TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbNewLine &
                                   " TB_VENDAS.DTA_HRA_VENDA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbNewLine &
                                   " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine &
                                   " TB_VENDAS.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA " & vbNewLine &
                                   " LEFT OUTER JOIN TB_CONSUMIDOR_SEC (NOLOCK) ON " & vbNewLine &
                                   " TB_DADOS_VENDAS.COD_CONSUMIDOR = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR AND " & vbNewLine &
                                   " TB_DADOS_VENDAS.COD_CLIENTE = TB_CONSUMIDOR_SEC.COD_CLIENTE " & vbNewLine &
                                   " LEFT OUTER JOIN TB_TITULO_VENDA (NOLOCK) ON " & vbNewLine &
                                   " TB_TITULO_VENDA.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                                   " TB_TITULO_VENDA.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                                   " TB_TITULO_VENDA.COD_CLIENTE = TB_DADOS_VENDAS.COD_CLIENTE AND " & vbNewLine &
                                   " TB_TITULO_VENDA.COD_CONSUMIDOR = TB_DADOS_VENDAS.COD_CONSUMIDOR " & vbNewLine &
                                   " LEFT OUTER JOIN (SELECT NRO_PAGAMENTO, DTA_HRA_MOVIMENTACAO, COD_CLIENTE, COD_LOJA, MAX(COD_MEIO_PAGAMENTO) AS COD_MEIO_PAGAMENTO FROM TB_PAGAMENTOS (NOLOCK) GROUP BY NRO_PAGAMENTO, DTA_HRA_MOVIMENTACAO, COD_CLIENTE, COD_LOJA) AS TB_PAGAMENTOS ON " & vbNewLine &
                                   " TB_PAGAMENTOS.NRO_PAGAMENTO = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                                   " TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                                   " TB_PAGAMENTOS.COD_CLIENTE = TB_DADOS_VENDAS.COD_CLIENTE AND " & vbNewLine &
                                   " TB_PAGAMENTOS.COD_LOJA = TB_DADOS_VENDAS.COD_LOJA " & vbNewLine &
                                   " LEFT OUTER JOIN TB_TITULO_FINANCEIRO (NOLOCK) ON " & vbNewLine &
                                   " TB_TITULO_FINANCEIRO.NRO_TITULO_FINANCEIRO = TB_TITULO_VENDA.NRO_TITULO AND " & vbNewLine &
                                   " TB_TITULO_FINANCEIRO.COD_RELACIONADO = TB_TITULO_VENDA.COD_CLIENTE " & vbNewLine &
                                   " WHERE "
                ' Any key other than the six above returns an empty string, which the caller must
                ' check before building a command.
                Case Else
                    Monta_String = String.Empty
            End Select
        Catch ex As Exception
            ' Reached when the selection throws, for example when sTipo is Nothing. The result is
            ' the same empty string as for an unknown key, so the caller cannot tell the two
            ' apart, and the exception details are not kept.
            Monta_String = String.Empty
        End Try
    End Function
End Class
