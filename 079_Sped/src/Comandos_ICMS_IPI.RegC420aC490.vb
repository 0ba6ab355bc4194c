' Builds SQL Server query texts, without running them, for sales from one store and terminal over
' a date range, where the terminal is flagged 'F'. REGC420 produces totals per mapped tax code and
' rate, plus a discount total and a cancelled-item total. RegC425 filters on the same code mapping
' and rate, so a code and rate from REGC420's first result select the products in that bucket.
' RegC460 lists one row per sale, and that sale's number and date can be passed to RegC470 to get
' its items. RegC490 totals by day, situation, CFOP and rate. Every builder doubles single quotes
' in its text parameters and returns an empty string if building fails.
Partial Public Class Comandos_ICMS_IPI
    ''' <summary>
    ''' Returns one batch of three SELECT statements, so the caller gets three result sets in this
    ''' order: totals per mapped tax code and rate, the discount total tagged 'DT', and the
    ''' cancelled-item total tagged 'CAN-T'. bHomol only appends an extra terminal-flag condition to
    ''' each WHERE clause.
    ''' </summary>
    Public Shared Function REGC420(sCodloja As String, sDtInicio As String, sDtFinaL As String, sTerminal As String, Optional bHomol As Boolean = False) As String
        ' Any exception during concatenation is swallowed and an empty string is returned, so
        ' callers should treat an empty result as no query.
        Try
            ' sSQL accumulates the whole batch, and each append must keep the clause order:
            ' SELECT, WHERE, optional extra condition, GROUP BY, then the next SELECT.
            Dim sSQL As String
            ' The leading '--C420' is a SQL line comment, and the vbNewLine after it ends that
            ' comment; without it the whole first SELECT would be commented out. The WHERE tests
            ' columns of the outer-joined sale and terminal tables, so items with no matching sale
            ' or terminal row drop out. The CASE maps a null or 'F' code to 'F1', 'N' to 'N1', 'I'
            ' to 'I1' and anything else to 'T'. For example, an item with a null code and a null
            ' rate lands in the 'F1', 0 bucket. VLR_BRUTO multiplies price by quantity per item,
            ' so 2 units at 5.00 add 10.00.
            sSQL = "--C420" & vbNewLine &
                    " SELECT" & vbNewLine &
                    " 'C420' AS DSC_REGISTRO," & vbNewLine &
                    " CASE WHEN ISNULL(I.COD_TRIBUTACAO,'F') = 'F' THEN 'F1' " &
                    " WHEN ISNULL(I.COD_TRIBUTACAO,'F') = 'N' THEN 'N1' " &
                    " WHEN ISNULL(I.COD_TRIBUTACAO,'F') = 'I' THEN 'I1' " &
                    " ELSE 'T' END AS COD_TRIBUTACAO," & vbNewLine &
                    " ISNULL(I.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO," & vbNewLine &
                    " SUM(ISNULL(VLR_LIQUIDO,0)) AS VLR_LIQUIDO," & vbNewLine &
                    " SUM(ISNULL(I.VLR_ITEM,0) * ISNULL(I.QTD_PEDIDO,0)) AS VLR_BRUTO, " & vbNewLine &
                    " count(*) as QTD_REGISTRO," & vbNewLine &
                    " TB.DSC_TRIBUTACAO" & vbNewLine &
                    " FROM TB_ITENS_MOVIMENTACAO I " & vbNewLine &
                    " LEFT OUTER JOIN TB_VENDAS V ON" & vbNewLine &
                    " V.NRO_VENDA = I.NRO_MOVIMENTACAO AND" & vbNewLine &
                    " V.COD_LOJA = I.COD_LOJA AND" & vbNewLine &
                    " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO" & vbNewLine &
                    " LEFT OUTER JOIN TB_TERMINAL T ON" & vbNewLine &
                    " T.COD_TERMINAL = V.COD_TERMINAL AND " & vbNewLine &
                    " T.COD_LOJA = V.COD_LOJA " & vbNewLine &
                    " LEFT OUTER JOIN TB_PIS P ON" & vbNewLine &
                    " P.COD_PIS = I.COD_PIS AND" & vbNewLine &
                    " P.FLAG_PIS = I.FLG_OPERACAO" & vbNewLine &
                    " LEFT OUTER JOIN TB_EMPRESAS E ON" & vbNewLine &
                    " E.COD_LOJA = I.COD_LOJA" & vbNewLine &
                    " LEFT OUTER JOIN TB_TRIBUTACAO TB ON" & vbNewLine &
                    " TB.COD_TRIBUTACAO = ISNULL(I.COD_TRIBUTACAO,'F')" & vbNewLine &
                    " WHERE " & vbNewLine &
                    " I.COD_LOJA = '" & Replace(sCodloja, "'", "''") & "' AND" & vbNewLine &
                    " I.DTA_MOVIMENTACAO >= '" & Replace(sDtInicio, "'", "''") & "' AND" & vbNewLine &
                    " I.DTA_MOVIMENTACAO <= '" & Replace(sDtFinaL, "'", "''") & "' AND" & vbNewLine &
                    " I.FLG_MOVIMENTACAO = 'V' AND" & vbNewLine &
                    " T.FLG_TIPO_TERMINAL = 'F' AND" & vbNewLine &
                    " V.COD_TERMINAL = '" & Replace(sTerminal, "'", "''") & "' AND " & vbNewLine &
                    " I.STS_ITEM_MOVIMENTACAO NOT IN ('C','D') AND " & vbNewLine &
                    " ISNULL(V.STS_DEVOLUCAO,'') <> 'D' " & vbNewLine

            ' This is appended right after the last WHERE condition and before GROUP BY, so it
            ' extends the first statement's WHERE clause; appending it after the GROUP BY would
            ' produce invalid SQL.
            If bHomol Then sSQL &= " AND T.FLG_TIPO_TERMINAL <> 'H' " & vbNewLine

            ' GROUP BY repeats the SELECT's CASE text exactly, because SQL Server requires every
            ' non-aggregated select expression to appear there. Changing the mapping in one place
            ' but not the other breaks the query, and RegC425 repeats the same mapping in its
            ' filter.
            sSQL &= " GROUP BY CASE WHEN ISNULL(I.COD_TRIBUTACAO,'F') = 'F' THEN 'F1' " &
                    " WHEN ISNULL(I.COD_TRIBUTACAO,'F') = 'N' THEN 'N1' " &
                    " WHEN ISNULL(I.COD_TRIBUTACAO,'F') = 'I' THEN 'I1' " &
                    " ELSE 'T' END," & vbNewLine &
                    " " & vbTab & vbTab & " ISNULL(I.PER_TRIBUTACAO,0)," & vbNewLine &
                    " " & vbTab & vbTab & " TB.DSC_TRIBUTACAO" & vbNewLine

            ' The second statement starts directly after the GROUP BY with no separator, relying
            ' on T-SQL accepting consecutive statements in one batch. It has no GROUP BY, so it
            ' returns exactly one row, and the outer ISNULL turns the NULL that SUM gives over
            ' zero rows into 0. It sums VLR_DESC_TOTAL under the alias VLR_LIQUIDO, so all three
            ' result sets expose a value column with that name.
            sSQL &= " SELECT" & vbNewLine &
                    " 'C420' AS DSC_REGISTRO," & vbNewLine &
                    " 'DT' AS COD_SITUACAO," & vbNewLine &
                    " ISNULL(SUM(ISNULL(VLR_DESC_TOTAL,0)),0) AS VLR_LIQUIDO" & vbNewLine &
                    " FROM TB_ITENS_MOVIMENTACAO I " & vbNewLine &
                    " LEFT OUTER JOIN TB_VENDAS V ON" & vbNewLine &
                    " V.NRO_VENDA = I.NRO_MOVIMENTACAO AND" & vbNewLine &
                    " V.COD_LOJA = I.COD_LOJA AND" & vbNewLine &
                    " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO" & vbNewLine &
                    " LEFT OUTER JOIN TB_TERMINAL T ON" & vbNewLine &
                    " T.COD_TERMINAL = V.COD_TERMINAL AND " & vbNewLine &
                    " T.COD_LOJA = V.COD_LOJA " & vbNewLine &
                    " LEFT OUTER JOIN TB_PIS P ON" & vbNewLine &
                    " P.COD_PIS = I.COD_PIS AND" & vbNewLine &
                    " P.FLAG_PIS = I.FLG_OPERACAO" & vbNewLine &
                    " LEFT OUTER JOIN TB_EMPRESAS E ON" & vbNewLine &
                    " E.COD_LOJA = I.COD_LOJA" & vbNewLine &
                    " LEFT OUTER JOIN TB_TRIBUTACAO TB ON" & vbNewLine &
                    " TB.COD_TRIBUTACAO = ISNULL(I.COD_TRIBUTACAO,'F')" & vbNewLine &
                    " WHERE " & vbNewLine &
                    " I.COD_LOJA = '" & Replace(sCodloja, "'", "''") & "' AND" & vbNewLine &
                    " I.DTA_MOVIMENTACAO >= '" & Replace(sDtInicio, "'", "''") & "' AND" & vbNewLine &
                    " I.DTA_MOVIMENTACAO <= '" & Replace(sDtFinaL, "'", "''") & "' AND" & vbNewLine &
                    " I.FLG_MOVIMENTACAO = 'V' AND" & vbNewLine &
                    " T.FLG_TIPO_TERMINAL = 'F' AND" & vbNewLine &
                    " V.COD_TERMINAL = '" & Replace(sTerminal, "'", "''") & "' AND " & vbNewLine &
                    " I.STS_ITEM_MOVIMENTACAO NOT IN ('C','D') AND " & vbNewLine &
                    " ISNULL(V.STS_DEVOLUCAO,'') <> 'D' " & vbNewLine

            ' The same placement rule applies as in the first statement: this condition extends
            ' the second WHERE clause because nothing else is appended before the next SELECT.
            If bHomol Then sSQL &= " AND T.FLG_TIPO_TERMINAL <> 'H' " & vbNewLine

            ' The third statement keeps only items with status 'C', which the first two statements
            ' exclude, and returns one row with their net total, or 0 when there are none. It has
            ' no STS_DEVOLUCAO test, so cancelled items count regardless of the sale's return
            ' status.
            sSQL &= " SELECT" & vbNewLine &
                    " 'C420' AS DSC_REGISTRO," & vbNewLine &
                    " 'CAN-T' AS COD_SITUACAO," & vbNewLine &
                    " ISNULL(SUM(ISNULL(VLR_LIQUIDO,0)),0) AS VLR_LIQUIDO" & vbNewLine &
                    " FROM TB_ITENS_MOVIMENTACAO I " & vbNewLine &
                    " LEFT OUTER JOIN TB_VENDAS V ON" & vbNewLine &
                    " V.NRO_VENDA = I.NRO_MOVIMENTACAO AND" & vbNewLine &
                    " V.COD_LOJA = I.COD_LOJA AND" & vbNewLine &
                    " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO" & vbNewLine &
                    " LEFT OUTER JOIN TB_TERMINAL T ON" & vbNewLine &
                    " T.COD_TERMINAL = V.COD_TERMINAL AND " & vbNewLine &
                    " T.COD_LOJA = V.COD_LOJA " & vbNewLine &
                    " LEFT OUTER JOIN TB_PIS P ON" & vbNewLine &
                    " P.COD_PIS = I.COD_PIS AND" & vbNewLine &
                    " P.FLAG_PIS = I.FLG_OPERACAO" & vbNewLine &
                    " LEFT OUTER JOIN TB_EMPRESAS E ON" & vbNewLine &
                    " E.COD_LOJA = I.COD_LOJA" & vbNewLine &
                    " LEFT OUTER JOIN TB_TRIBUTACAO TB ON" & vbNewLine &
                    " TB.COD_TRIBUTACAO = ISNULL(I.COD_TRIBUTACAO,'F')" & vbNewLine &
                    " WHERE " & vbNewLine &
                    " I.COD_LOJA = '" & Replace(sCodloja, "'", "''") & "' AND" & vbNewLine &
                    " I.DTA_MOVIMENTACAO >= '" & Replace(sDtInicio, "'", "''") & "' AND" & vbNewLine &
                    " I.DTA_MOVIMENTACAO <= '" & Replace(sDtFinaL, "'", "''") & "' AND" & vbNewLine &
                    " I.FLG_MOVIMENTACAO = 'V' AND" & vbNewLine &
                    " T.FLG_TIPO_TERMINAL = 'F' AND" & vbNewLine &
                    " V.COD_TERMINAL = '" & Replace(sTerminal, "'", "''") & "' AND " & vbNewLine &
                    " I.STS_ITEM_MOVIMENTACAO IN ('C') " & vbNewLine
            ' Here the optional condition closes the batch, directly after the single status test.
            If bHomol Then sSQL &= " AND T.FLG_TIPO_TERMINAL <> 'H' " & vbNewLine

            ' The text is returned unexecuted; the caller runs it and reads the three result sets
            ' in order.
            Return sSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists the products inside one REGC420 tax bucket. sCodTrib is compared with the same CASE
    ''' mapping ('F1', 'N1', 'I1' or 'T'), and dPerTrib with the item's rate. The store, terminal,
    ''' date range, status and return filters match REGC420's first statement, and the query returns
    ''' one row per product and unit.
    ''' </summary>
    Public Shared Function RegC425(sCodloja As String, sDtInicio As String, sDtFinaL As String, sTerminal As String, sCodTrib As String, dPerTrib As Decimal) As String
        ' dPerTrib is written into the SQL as a numeric literal. ToString uses the current
        ' culture, so a comma decimal separator is replaced with a dot: 17,5 becomes 17.5, and 0
        ' stays 0. The quote doubling applies only to the text parameters.
        Try
            ' The unit falls back to 'UN' when the product has no basic row or has a null unit.
            ' PIS and COFINS are computed per item as net value times percentage over 100 before
            ' summing; for example, 100.00 at 1.65 gives 1.65. An item with no matching PIS or
            ' COFINS row contributes 0. TB_PRODUTO_BASICO is read with the NOLOCK hint, which
            ' means read-uncommitted for that table.
            Return " SELECT " & vbNewLine &
                    " 'C425' AS DSC_REGISTRO," & vbNewLine &
                    " I.COD_PRODUTO," & vbNewLine &
                    " ISNULL(PB.COD_UNIDADE,'UN') AS COD_UNIDADE," & vbNewLine &
                    " SUM(ISNULL(QTD_PEDIDO,0)) AS QTD_PEDIDO, " & vbNewLine &
                    " SUM(ISNULL(VLR_LIQUIDO,0)) AS VLR_LIQUIDO," & vbNewLine &
                    " SUM(ISNULL(I.VLR_ITEM,0) * ISNULL(I.QTD_PEDIDO,0)) AS VLR_BRUTO, " & vbNewLine &
                    " SUM((ISNULL(VLR_LIQUIDO,0) * ISNULL(P.PER_PIS,0))/100) AS VLR_PIS," & vbNewLine &
                    " SUM((ISNULL(VLR_LIQUIDO,0) * ISNULL(C.PER_COFINS,0)) / 100) AS VLR_COFINS" & vbNewLine &
                    " FROM TB_ITENS_MOVIMENTACAO I " & vbNewLine &
                    " LEFT OUTER JOIN TB_VENDAS V ON" & vbNewLine &
                    " V.NRO_VENDA = I.NRO_MOVIMENTACAO AND" & vbNewLine &
                    " V.COD_LOJA = I.COD_LOJA AND" & vbNewLine &
                    " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO" & vbNewLine &
                    " LEFT OUTER JOIN TB_PRODUTO_BASICO PB (NOLOCK) ON " & vbNewLine &
                    " PB.COD_PRODUTO = I.COD_PRODUTO " & vbNewLine &
                    " LEFT OUTER JOIN TB_TERMINAL T ON" & vbNewLine &
                    " T.COD_TERMINAL = V.COD_TERMINAL AND " & vbNewLine &
                    " T.COD_LOJA = V.COD_LOJA " & vbNewLine &
                    " LEFT OUTER JOIN TB_PIS P ON" & vbNewLine &
                    " P.COD_PIS = I.COD_PIS AND" & vbNewLine &
                    " P.FLAG_PIS = I.FLG_OPERACAO" & vbNewLine &
                    " LEFT OUTER JOIN TB_COFINS C ON" & vbNewLine &
                    " C.COD_COFINS = I.COD_COFINS AND" & vbNewLine &
                    " C.FLAG_COFINS = I.FLG_OPERACAO" & vbNewLine &
                    " LEFT OUTER JOIN TB_EMPRESAS E ON" & vbNewLine &
                    " E.COD_LOJA = I.COD_LOJA" & vbNewLine &
                    " LEFT OUTER JOIN TB_TRIBUTACAO TB ON" & vbNewLine &
                    " TB.COD_TRIBUTACAO = ISNULL(I.COD_TRIBUTACAO,'F')" & vbNewLine &
                    " WHERE" & vbNewLine &
                    " I.COD_LOJA = '" & Replace(sCodloja, "'", "''") & "' AND" & vbNewLine &
                    " I.DTA_MOVIMENTACAO >= '" & Replace(sDtInicio, "'", "''") & "' AND" & vbNewLine &
                    " I.DTA_MOVIMENTACAO <= '" & Replace(sDtFinaL, "'", "''") & "' AND" & vbNewLine &
                    " I.FLG_MOVIMENTACAO = 'V' AND" & vbNewLine &
                    " T.FLG_TIPO_TERMINAL = 'F' AND" & vbNewLine &
                    " V.COD_TERMINAL = '" & Replace(sTerminal, "'", "''") & "' AND " & vbNewLine &
                    " I.STS_ITEM_MOVIMENTACAO NOT IN ('C','D') AND " & vbNewLine &
                    " ISNULL(V.STS_DEVOLUCAO,'') <> 'D' AND " & vbNewLine &
                    " CASE WHEN ISNULL(I.COD_TRIBUTACAO,'F') = 'F' THEN 'F1' " &
                    " WHEN ISNULL(I.COD_TRIBUTACAO,'F') = 'N' THEN 'N1' " &
                    " WHEN ISNULL(I.COD_TRIBUTACAO,'F') = 'I' THEN 'I1' " &
                    " ELSE 'T' END = '" & Replace(sCodTrib, "'", "''") & "' AND " & vbNewLine &
                    " ISNULL(I.PER_TRIBUTACAO,0) = " & dPerTrib.ToString().Replace(",", ".") &
                    vbNewLine & " GROUP BY I.COD_PRODUTO, ISNULL(PB.COD_UNIDADE,'UN') " & vbNewLine
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds one row per sale of the terminal in the date range, with the client's trade name and
    ''' CNPJ_CPF and the consumer name and CPF when present, ordered by COO. Unlike the C420
    ''' queries, the date range is tested on the sale's DTA_HRA_VENDA rather than the item date, and
    ''' the terminal is matched on T.COD_TERMINAL.
    ''' </summary>
    Public Shared Function RegC460(sCodloja As String, sDtInicio As String, sDtFinaL As String, sTerminal As String) As String
        Try

            Dim sSQL As String
            ' Model '2D' and situation '00' are constant on every row. The client comes through
            ' TB_DADOS_VENDAS rows flagged 'I'; with no such row, all four client and consumer
            ' fields become empty strings. Items are outer-joined, but the status test in WHERE
            ' removes cancelled and returned items, and also sales with no items, because a NULL
            ' status fails NOT IN. VLR_VENDA is the sale header value, while VLR_LIQUIDO, VLR_PIS
            ' and VLR_COFINS sum only the remaining items, so they can differ from it.
            sSQL = " SELECT" & vbNewLine &
                   " 'C460' AS DSC_REGISTRO," & vbNewLine &
                   " '2D' AS DSC_MODELO," & vbNewLine &
                   " '00' AS COD_SITUACAO," & vbNewLine &
                   " V.COO," & vbNewLine &
                   " V.DTA_HRA_VENDA," & vbNewLine &
                   " ISNULL(V.VLR_VENDA,0) AS VLR_VENDA," & vbNewLine &
                   " V.NRO_VENDA," & vbNewLine &
                   " ISNULL(C.NOME_FANTASIA,'') AS NOME_FANTASIA," & vbNewLine &
                   " ISNULL(C.CNPJ_CPF,'') AS CNPJ_CPF," & vbNewLine &
                   " ISNULL(CS.NOME_CONSUMIDOR,'') AS NOME_CONSUMIDOR," & vbNewLine &
                   " ISNULL(CP.CPF,'') AS CPF," & vbNewLine &
                   " SUM(ISNULL(I.VLR_LIQUIDO,0)) AS VLR_LIQUIDO," & vbNewLine &
                   " SUM((ISNULL(VLR_LIQUIDO,0) * ISNULL(P.PER_PIS,0))/100) AS VLR_PIS," & vbNewLine &
                   " SUM((ISNULL(VLR_LIQUIDO,0) * ISNULL(CO.PER_COFINS,0)) / 100) AS VLR_COFINS" & vbNewLine &
                   " FROM TB_VENDAS V " & vbNewLine &
                   " LEFT OUTER JOIN TB_DADOS_VENDAS DV ON" & vbNewLine &
                   " DV.NRO_VENDA = V.NRO_VENDA AND" & vbNewLine &
                   " DV.DTA_HRA_VENDA = V.DTA_HRA_VENDA AND" & vbNewLine &
                   " DV.COD_LOJA = V.COD_LOJA AND" & vbNewLine &
                   " DV.FLG_DADOS_VENDAS = 'I'" & vbNewLine &
                   " LEFT OUTER JOIN TB_CLIENTE C ON" & vbNewLine &
                   " C.COD_CLIENTE = DV.COD_CLIENTE" & vbNewLine &
                   " LEFT OUTER JOIN TB_CONSUMIDOR_PRINC CP ON" & vbNewLine &
                   " CP.COD_CLIENTE = C.COD_CLIENTE AND" & vbNewLine &
                   " CP.COD_CONSUMIDOR = DV.COD_CONSUMIDOR" & vbNewLine &
                   " LEFT OUTER JOIN TB_CONSUMIDOR_SEC CS ON" & vbNewLine &
                   " CS.COD_CLIENTE = C.COD_CLIENTE AND" & vbNewLine &
                   " CS.COD_CONSUMIDOR = DV.COD_CONSUMIDOR" & vbNewLine &
                   " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON" & vbNewLine &
                   " V.NRO_VENDA = I.NRO_MOVIMENTACAO AND" & vbNewLine &
                   " V.COD_LOJA = I.COD_LOJA AND" & vbNewLine &
                   " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO" & vbNewLine &
                   " LEFT OUTER JOIN TB_TERMINAL T ON" & vbNewLine &
                   " T.COD_TERMINAL = V.COD_TERMINAL AND " & vbNewLine &
                   " T.COD_LOJA = V.COD_LOJA " & vbNewLine &
                   " LEFT OUTER JOIN TB_PIS P ON" & vbNewLine &
                   " P.COD_PIS = I.COD_PIS AND" & vbNewLine &
                   " P.FLAG_PIS = I.FLG_OPERACAO" & vbNewLine &
                   " LEFT OUTER JOIN TB_COFINS CO ON" & vbNewLine &
                   " CO.COD_COFINS = I.COD_COFINS AND" & vbNewLine &
                   " CO.FLAG_COFINS = I.FLG_OPERACAO" & vbNewLine &
                   " WHERE" & vbNewLine &
                   " V.COD_LOJA = '" & Replace(sCodloja, "'", "''") & "' AND" & vbNewLine &
                   " V.DTA_HRA_VENDA >= '" & Replace(sDtInicio, "'", "''") & "' AND" & vbNewLine &
                   " v.DTA_HRA_VENDA <= '" & Replace(sDtFinaL, "'", "''") & "' AND" & vbNewLine &
                   " T.FLG_TIPO_TERMINAL = 'F' AND" & vbNewLine &
                   " T.COD_TERMINAL = '" & Replace(sTerminal, "'", "''") & "' AND " & vbNewLine &
                   " I.STS_ITEM_MOVIMENTACAO NOT IN ('C','D') AND " & vbNewLine &
                   " ISNULL(V.STS_DEVOLUCAO,'') <> 'D' " & vbNewLine

            ' Every non-aggregated select column is grouped, so each sale yields one row per
            ' distinct combination of client and consumer values; a sale matching several such
            ' rows would appear more than once. Rows come back in ascending COO.
            sSQL &= " GROUP BY V.COO," & vbNewLine &
                    vbTab & vbTab & " V.DTA_HRA_VENDA," & vbNewLine &
                    vbTab & vbTab & " V.VLR_VENDA," & vbNewLine &
                    vbTab & vbTab & " V.NRO_VENDA," & vbNewLine &
                    vbTab & vbTab & " ISNULL(C.NOME_FANTASIA,'') ," & vbNewLine &
                    vbTab & vbTab & " ISNULL(C.CNPJ_CPF,'')," & vbNewLine &
                    vbTab & vbTab & " ISNULL(CS.NOME_CONSUMIDOR,'') ," & vbNewLine &
                    vbTab & vbTab & " ISNULL(CP.CPF,'')" & vbNewLine &
                    " ORDER BY V.COO" & vbNewLine

            Return sSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists the items of a single sale, identified by store, terminal, sale number and sDtaVenda.
    ''' sDtaVenda is compared for equality against the item date, which is also the join key to
    ''' DTA_HRA_VENDA, so passing the NRO_VENDA and DTA_HRA_VENDA of a RegC460 row selects that
    ''' sale's items. Unlike the other builders, this one keeps cancelled items and drops only
    ''' status 'D'.
    ''' </summary>
    Public Shared Function RegC470(sCodLoja As String, sNroVenda As String, sDtaVenda As String, sTerminal As String) As String
        Try
            ' The final GROUP BY repeats the unit, situation and CFOP CASE expressions verbatim;
            ' any edit to one of them in the SELECT must be copied there, or SQL Server rejects
            ' the query.
            Dim sSql As String
            ' Cancelled lines are separated inside the sums instead of being filtered out: their
            ' quantity goes to QTD_CANCELADO, and they add nothing to quantity, net value, PIS or
            ' COFINS. For example, 3 units sold plus a cancelled line of 1 unit give QTD_PEDIDO 3
            ' and QTD_CANCELADO 1. A null or empty unit becomes 'UN'. A blank situation becomes
            ' '500' when COD_REGIME is null or '1', and '060' otherwise. A blank CFOP falls back
            ' to that of the principal 'V' operation for the product's classification in this
            ' store, or '' if there is none.
            sSql = " SELECT " & vbNewLine &
                    " 'C470' AS DSC_REGISTRO," & vbNewLine &
                    " I.COD_PRODUTO," & vbNewLine &
                    " CASE WHEN ISNULL(I.COD_UNIDADE,'UN') = '' THEN 'UN' ELSE ISNULL(I.COD_UNIDADE,'UN') END AS COD_UNIDADE," & vbNewLine &
                    " CASE WHEN ISNULL(I.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,'1') = '1' THEN '500' ELSE '060' END) ELSE ISNULL(I.COD_SITUACAO,'') END AS COD_SITUACAO, " & vbNewLine &
                    " CASE WHEN ISNULL(I.NRO_CFOP,'') = '' THEN ISNULL(CO.COD_CFOP,'') ELSE ISNULL(I.NRO_CFOP,'') END AS NRO_CFOP," & vbNewLine &
                    " ISNULL(I.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO," & vbNewLine &
                    " SUM(CASE WHEN I.STS_ITEM_MOVIMENTACAO <> 'C' THEN ISNULL(I.QTD_PEDIDO,0) ELSE 0 END) AS QTD_PEDIDO," & vbNewLine &
                    " SUM(CASE WHEN I.STS_ITEM_MOVIMENTACAO = 'C' THEN ISNULL(I.QTD_PEDIDO,0) ELSE 0 END) AS QTD_CANCELADO," & vbNewLine &
                    " SUM(CASE WHEN I.STS_ITEM_MOVIMENTACAO <> 'C' THEN ISNULL(VLR_LIQUIDO,0) ELSE 0 END) AS VLR_LIQUIDO," & vbNewLine &
                    " SUM(CASE WHEN I.STS_ITEM_MOVIMENTACAO <> 'C' THEN (ISNULL(VLR_LIQUIDO,0) * ISNULL(P.PER_PIS,0))/100 ELSE 0 END) AS VLR_PIS," & vbNewLine &
                    " SUM(CASE WHEN I.STS_ITEM_MOVIMENTACAO <> 'C' THEN (ISNULL(VLR_LIQUIDO,0) * ISNULL(C.PER_COFINS,0)) / 100 ELSE 0 END) AS VLR_COFINS" & vbNewLine &
                    " FROM TB_ITENS_MOVIMENTACAO I " & vbNewLine &
                    " LEFT OUTER JOIN TB_VENDAS V ON" & vbNewLine &
                    " V.NRO_VENDA = I.NRO_MOVIMENTACAO AND" & vbNewLine &
                    " V.COD_LOJA = I.COD_LOJA AND" & vbNewLine &
                    " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO" & vbNewLine &
                    " LEFT OUTER JOIN TB_TERMINAL T ON" & vbNewLine &
                    " T.COD_TERMINAL = V.COD_TERMINAL AND " & vbNewLine &
                    " T.COD_LOJA = V.COD_LOJA " & vbNewLine &
                    " LEFT OUTER JOIN TB_PIS P ON" & vbNewLine &
                    " P.COD_PIS = I.COD_PIS AND" & vbNewLine &
                    " P.FLAG_PIS = I.FLG_OPERACAO" & vbNewLine &
                    " LEFT OUTER JOIN TB_COFINS C ON" & vbNewLine &
                    " C.COD_COFINS = I.COD_COFINS AND" & vbNewLine &
                    " C.FLAG_COFINS = I.FLG_OPERACAO" & vbNewLine &
                    " LEFT OUTER JOIN TB_EMPRESAS E ON" & vbNewLine &
                    " E.COD_LOJA = I.COD_LOJA" & vbNewLine &
                    " LEFT OUTER JOIN TB_TRIBUTACAO TB ON" & vbNewLine &
                    " TB.COD_TRIBUTACAO = ISNULL(I.COD_TRIBUTACAO,'F')" & vbNewLine &
                    " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON " & vbNewLine &
                    " PB.COD_PRODUTO = I.COD_PRODUTO " & vbNewLine &
                    " LEFT OUTER JOIN TB_OPERACAO_FISCAL OP ON " & vbNewLine &
                    " OP.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO AND " & vbNewLine &
                    " OP.COD_LOJA = I.COD_LOJA AND " & vbNewLine &
                    " OP.FLG_TIPO_OPERACAO = 'V' AND " & vbNewLine &
                    " OP.FLG_PRINCIPAL = 'S' " & vbNewLine &
                    " LEFT OUTER JOIN TB_CFOP CO ON " & vbNewLine &
                    " CO.IDE_CFOP = OP.IDE_CFOP " & vbNewLine &
                    " WHERE" & vbNewLine &
                    " I.COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND" & vbNewLine &
                    " I.DTA_MOVIMENTACAO = '" & Replace(sDtaVenda, "'", "''") & "' AND" & vbNewLine &
                    " I.FLG_MOVIMENTACAO = 'V' AND" & vbNewLine &
                    " T.FLG_TIPO_TERMINAL = 'F' AND" & vbNewLine &
                    " V.COD_TERMINAL = '" & Replace(sTerminal, "'", "''") & "' AND" & vbNewLine &
                    " V.NRO_VENDA = '" & Replace(sNroVenda, "'", "''") & "' AND" & vbNewLine &
                    " I.STS_ITEM_MOVIMENTACAO NOT IN ('D') AND " & vbNewLine &
                    " ISNULL(V.STS_DEVOLUCAO,'') <> 'D' " & vbNewLine &
                    " GROUP BY I.COD_PRODUTO," & vbNewLine &
                    vbTab & vbTab & " CASE WHEN ISNULL(I.COD_UNIDADE,'UN') = '' THEN 'UN' ELSE ISNULL(I.COD_UNIDADE,'UN') END," & vbNewLine &
                    vbTab & vbTab & " CASE WHEN ISNULL(I.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,'1') = '1' THEN '500' ELSE '060' END) ELSE ISNULL(I.COD_SITUACAO,'') END ," & vbNewLine &
                    vbTab & vbTab & " CASE WHEN ISNULL(I.NRO_CFOP,'') = '' THEN ISNULL(CO.COD_CFOP,'') ELSE ISNULL(I.NRO_CFOP,'') END," & vbNewLine &
                    vbTab & vbTab & " ISNULL(I.PER_TRIBUTACAO,0)" & vbNewLine

            Return sSql
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Totals the terminal's sales in the date range per calendar day, situation, CFOP and rate,
    ''' ordered by day. Situation and CFOP are derived as in RegC470, except that the regime comes
    ''' from the store joined on the sale rather than on the item.
    ''' </summary>
    Public Shared Function RegC490(sCodloja As String, sDtInicio As String, sDtFinaL As String, sTerminal As String) As String
        Try
            ' As in RegC460, items are outer-joined, but the status test in WHERE drops sales
            ' without items, and cancelled or returned items are left out of every sum.
            Dim sSQl As String
            ' VLR_ICMS is zero when the derived situation is '030', '040', '041', '050', '060',
            ' '500' or '102', and otherwise equals net value times rate over 100. For example,
            ' situation '000', rate 18 and net 200.00 give 36.00, while the same item under '060'
            ' gives 0. VLR_LIQUIDO_ICMS applies the same list to the net value, so it holds only
            ' the taxed part of VLR_LIQUIDO. The day column uses CONVERT style 112, which yields
            ' yyyymmdd text; it has no alias, so callers must read it by position, and the same
            ' format makes the ORDER BY chronological.
            sSQl = " SELECT" & vbNewLine &
                   " 'C490' AS DSC_REGISTRO," & vbNewLine &
                   " CASE WHEN ISNULL(I.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,'1') = '1' THEN '500' ELSE '060' END) ELSE ISNULL(I.COD_SITUACAO,'') END AS COD_SITUACAO," & vbNewLine &
                   " CASE WHEN ISNULL(I.NRO_CFOP,'') = '' THEN ISNULL(CF.cod_CFOP,'') ELSE ISNULL(I.NRO_CFOP,'') END AS NRO_CFOP," & vbNewLine &
                   " ISNULL(I.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO," & vbNewLine &
                   " SUM(CASE WHEN (CASE WHEN ISNULL(I.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,'1') = '1' THEN '500' ELSE '060' END) ELSE ISNULL(I.COD_SITUACAO,'') END) IN ('030','040','041','050','060','500','102') THEN 0 ELSE (ISNULL(VLR_LIQUIDO,0) * ISNULL(I.PER_TRIBUTACAO,0))/100 END) AS VLR_ICMS," & vbNewLine &
                   " SUM(ISNULL(I.VLR_LIQUIDO,0)) AS VLR_LIQUIDO," & vbNewLine &
                   " SUM( CASE WHEN (CASE WHEN ISNULL(I.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,'1') = '1' THEN '500' ELSE '060' END) ELSE ISNULL(I.COD_SITUACAO,'') END) IN ('030','040','041','050','060','500','102') THEN 0 ELSE ISNULL(I.VLR_LIQUIDO,0) END) AS VLR_LIQUIDO_ICMS," & vbNewLine &
                   " SUM(ISNULL(I.VLR_ITEM,0) * ISNULL(I.QTD_PEDIDO,0)) AS VLR_BRUTO, " & vbNewLine &
                   " CONVERT(VARCHAR,V.DTA_HRA_VENDA,112)" & vbNewLine &
                   " FROM TB_VENDAS V " & vbNewLine &
                   " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON" & vbNewLine &
                   " V.NRO_VENDA = I.NRO_MOVIMENTACAO AND" & vbNewLine &
                   " V.COD_LOJA = I.COD_LOJA AND" & vbNewLine &
                   " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO" & vbNewLine &
                   " LEFT OUTER JOIN TB_TERMINAL T ON" & vbNewLine &
                   " T.COD_TERMINAL = V.COD_TERMINAL AND " & vbNewLine &
                   " T.COD_LOJA = V.COD_LOJA " & vbNewLine &
                   " LEFT OUTER JOIN TB_PIS P ON" & vbNewLine &
                   " P.COD_PIS = I.COD_PIS AND" & vbNewLine &
                   " P.FLAG_PIS = I.FLG_OPERACAO" & vbNewLine &
                   " LEFT OUTER JOIN TB_COFINS CO ON" & vbNewLine &
                   " CO.COD_COFINS = I.COD_COFINS AND" & vbNewLine &
                   " CO.FLAG_COFINS = I.FLG_OPERACAO" & vbNewLine &
                   " LEFT OUTER JOIN TB_EMPRESAS E ON" & vbNewLine &
                   " E.COD_LOJA = V.COD_LOJA" & vbNewLine &
                   " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON " & vbNewLine &
                   " PB.COD_PRODUTO = I.COD_PRODUTO " & vbNewLine &
                   " LEFT OUTER JOIN TB_OPERACAO_FISCAL OP ON " & vbNewLine &
                   " OP.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO AND " & vbNewLine &
                   " OP.COD_LOJA = I.COD_LOJA AND " & vbNewLine &
                   " OP.FLG_TIPO_OPERACAO = 'V' AND " & vbNewLine &
                   " OP.FLG_PRINCIPAL = 'S' " & vbNewLine &
                   " LEFT OUTER JOIN TB_CFOP CF ON " & vbNewLine &
                   " CF.IDE_CFOP = OP.IDE_CFOP " & vbNewLine &
                   " WHERE" & vbNewLine &
                   " V.COD_LOJA = '" & Replace(sCodloja, "'", "''") & "' AND" & vbNewLine &
                   " V.DTA_HRA_VENDA >= '" & Replace(sDtInicio, "'", "''") & "' AND" & vbNewLine &
                   " v.DTA_HRA_VENDA <= '" & Replace(sDtFinaL, "'", "''") & "' AND" & vbNewLine &
                   " T.FLG_TIPO_TERMINAL = 'F' AND" & vbNewLine &
                   " T.COD_TERMINAL = '" & Replace(sTerminal, "'", "''") & "' AND " & vbNewLine &
                   " I.STS_ITEM_MOVIMENTACAO NOT IN ('C','D')  AND " & vbNewLine &
                   " ISNULL(V.STS_DEVOLUCAO,'') <> 'D' " & vbNewLine &
                   " GROUP BY CASE WHEN ISNULL(I.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,'1') = '1' THEN '500' ELSE '060' END) ELSE ISNULL(I.COD_SITUACAO,'') END," & vbNewLine &
                   vbTab & vbTab & "CASE WHEN ISNULL(I.NRO_CFOP,'') = '' THEN ISNULL(CF.COD_CFOP,'') ELSE ISNULL(I.NRO_CFOP,'') END," & vbNewLine &
                   vbTab & vbTab & "ISNULL(I.PER_TRIBUTACAO,0)," & vbNewLine &
                   vbTab & vbTab & "CONVERT(VARCHAR,V.DTA_HRA_VENDA,112)" & vbNewLine &
                   " ORDER BY CONVERT(VARCHAR,V.DTA_HRA_VENDA,112)" & vbNewLine

            Return sSQl
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

End Class
