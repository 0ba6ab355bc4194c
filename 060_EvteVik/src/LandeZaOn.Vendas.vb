' Builds SQL Server query text for sales reports and returns it as a string; none of these methods
' runs a query. Pagamento summarises payments and cash settlements by payment method for one
' store. QtdLinha totals item quantities by product line, QtdVenda counts sales per store, and
' QtdVendaVendedor counts items per seller and movement. VendaMensal spreads one store's product
' quantities and net values over twelve month columns. Store, date and list arguments are pasted
' straight into the text, so callers must pass dates in a form SQL Server accepts inside quotes;
' the optional store and line filters are skipped when their argument is empty.
Imports System.Data.SqlClient
Imports Almevik

Partial Class LandeZaOn

    Public Shared Function Pagamento(ByVal sLoja As String, ByVal sDtInicio As String, ByVal sDtFinal As String) As String
        Dim Sql As String

        ' DECIMAL(18,5) holds the running total. The first SELECT divides by it to get each
        ' method's share, so it must be declared and filled before that SELECT.
        Sql = "DECLARE @VLRTOTAL DECIMAL(18,5)" & vbNewLine & vbNewLine
        ' A payment counts as negative when its own status is 'D' or its matched sale has return
        ' status 'D'. Cancelled payments ('C') are left out. For example, payments of 100 and 30
        ' where the 30 is a return give @VLRTOTAL = 100 - 30 = 70. The LEFT JOIN keeps payments
        ' that have no matching sale, and ISNULL treats their missing return status as not
        ' returned.
        Sql = Sql & "SELECT @VLRTOTAL = (SELECT SUM(CASE WHEN STS_PAGAMENTO = 'D'  OR ISNULL(V.STS_DEVOLUCAO,'') = 'D' THEN VLR_PAGAMENTO * -1 ELSE VLR_PAGAMENTO END) FROM TB_PAGAMENTOS P (NOLOCK) " & vbNewLine
        Sql = Sql & "                                           LEFT OUTER JOIN TB_VENDAS V (NOLOCK) ON" & vbNewLine
        Sql = Sql & "											V.NRO_VENDA = P.NRO_PAGAMENTO AND" & vbNewLine
        Sql = Sql & "											V.DTA_HRA_VENDA = P.DTA_HRA_MOVIMENTACAO AND" & vbNewLine
        Sql = Sql & "											V.COD_LOJA = P.COD_LOJA " & vbNewLine
        Sql = Sql & "											WHERE " & vbNewLine
        Sql = Sql & "											P.COD_LOJA = '" & sLoja & "' AND" & vbNewLine
        Sql = Sql & "											P.DTA_HRA_MOVIMENTACAO >= '" & sDtInicio & "' AND" & vbNewLine
        Sql = Sql & "											P.DTA_HRA_MOVIMENTACAO <= '" & sDtFinal & "' AND" & vbNewLine
        Sql = Sql & "											P.STS_PAGAMENTO NOT IN ('C') )" & vbNewLine

        Sql = Sql & "SELECT" & vbNewLine
        Sql = Sql & " P.COD_LOJA," & vbNewLine
        ' Codes '3' and '6' fold into '3', so both card kinds share one COD_MEIO_PAGAMENTO value
        ' and are then split only by the description.
        Sql = Sql & " CASE WHEN P.COD_MEIO_PAGAMENTO IN ('3','6') THEN '3' ELSE P.COD_MEIO_PAGAMENTO END AS COD_MEIO_PAGAMENTO," & vbNewLine
        ' The inner CASE leaves every code unchanged, so the outer test is true for '3' or '6'.
        ' For those codes the label comes from the linked bank. A missing bank or IDE_TRANSACAO =
        ' 1 gives 'Credito'; any other value gives 'Debito'. For example, code '6' with
        ' IDE_TRANSACAO 2 gives COD '3' and 'Debito'. Other codes take the method's description
        ' from TB_MEIOS_PAGTO.
        Sql = Sql & " CASE WHEN (CASE WHEN P.COD_MEIO_PAGAMENTO IN ('3') THEN '3' ELSE P.COD_MEIO_PAGAMENTO END) IN ('3','6') THEN (CASE WHEN ISNULL(B.IDE_TRANSACAO,1) = 1 THEN 'Credito' ELSE 'Debito' END ) ELSE M.DSC_MEIO_PAGTO END AS DSC_MEIO_PAGAMENTO," & vbNewLine
        Sql = Sql & " SUM(CASE WHEN STS_PAGAMENTO = 'D' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D' THEN P.VLR_PAGAMENTO * -1 ELSE P.VLR_PAGAMENTO END) AS VLR_PAGAMENTO," & vbNewLine
        ' The share is rounded to one decimal, then converted to DECIMAL(5,2). For example, 35
        ' against a total of 70 gives 50.0. The numerator sums the payment values without the sign
        ' rule used for VLR_PAGAMENTO.
        Sql = Sql & " CONVERT(DECIMAL(5,2),round(((SUM(P.VLR_PAGAMENTO) * 100 ) / @VLRTOTAL),1)) AS PER_PAGAMENTO," & vbNewLine
        ' Counts payment rows in the group. Each normal payment adds 1 and each return adds 0.
        Sql = Sql & " SUM(CASE WHEN STS_PAGAMENTO = 'D' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D' THEN 0 ELSE 1 END) AS QTD_VENDAS, " & vbNewLine
        ' This correlated subquery totals cash movements of type 'Q' for the same store whose
        ' method and derived Credito/Debito/description match the outer group. ISNULL turns "no
        ' matching cash rows" into 0.
        Sql = Sql & " ISNULL((SELECT SUM(VLR_MOVCAIXA) FROM TB_CAIXA  C (NOLOCK) " & vbNewLine
        Sql = Sql & "		                             LEFT OUTER JOIN TB_TITULO_FINANCEIRO F (NOLOCK) ON " & vbNewLine
        Sql = Sql & "		                             F.NRO_PAGAMENTO = C.NRO_MOVCAIXA AND " & vbNewLine
        Sql = Sql & "                                  F.DTA_HRA_MOVIMENTACAO = C.DTA_HRA_MOVCAIXA And " & vbNewLine
        Sql = Sql & "                                  F.COD_LOJA = C.COD_LOJA " & vbNewLine
        Sql = Sql & "                                  Left OUTER JOIN TB_BANCO B1 (NOLOCK) On " & vbNewLine
        Sql = Sql & "                                  B1.COD_BANCO = F.COD_BANCO And " & vbNewLine
        Sql = Sql & "                                  B1.FLG_TIPO = 'A' AND " & vbNewLine
        Sql = Sql & "                                  B1.STS_BANCO = 'A' " & vbNewLine
        Sql = Sql & "                                  Left OUTER JOIN TB_MEIOS_PAGTO M1 (NOLOCK) On " & vbNewLine
        Sql = Sql & "                                  M1.COD_MEIO_PAGTO = C.COD_MEIO_PAGAMENTO " & vbNewLine
        Sql = Sql & "                                  WHERE" & vbNewLine
        Sql = Sql & "                                  C.COD_LOJA = P.COD_LOJA And" & vbNewLine
        ' Here the cash rows are filtered on DTA_HRA_VENDA, while the third statement filters cash
        ' on DTA_HRA_MOVCAIXA.
        Sql = Sql & "                                  C.DTA_HRA_VENDA >= '" & sDtInicio & "' AND" & vbNewLine
        Sql = Sql & "                                  C.DTA_HRA_VENDA <= '" & sDtFinal & "' AND" & vbNewLine
        Sql = Sql & "                                  C.COD_MEIO_PAGAMENTO = CASE WHEN P.COD_MEIO_PAGAMENTO IN ('3','6') THEN '3' ELSE P.COD_MEIO_PAGAMENTO END AND" & vbNewLine
        Sql = Sql & "                                  C.TIPO_MOVCAIXA= 'Q' AND " & vbNewLine
        ' The same label rule is applied to both sides, with the cash row's bank on the left and
        ' the payment row's bank on the right. A cash row joins a group only when both give the
        ' same text, for example both 'Credito'.
        Sql = Sql & "                                  CASE WHEN (CASE WHEN C.COD_MEIO_PAGAMENTO IN ('3') THEN '3' ELSE C.COD_MEIO_PAGAMENTO END) IN ('3','6') THEN (CASE WHEN ISNULL(B1.IDE_TRANSACAO,1) = 1 THEN 'Credito' ELSE 'Debito' END ) ELSE M1.DSC_MEIO_PAGTO END = CASE WHEN (CASE WHEN P.COD_MEIO_PAGAMENTO IN ('3') THEN '3' ELSE P.COD_MEIO_PAGAMENTO END) IN ('3','6') THEN (CASE WHEN ISNULL(B.IDE_TRANSACAO,1) = 1 THEN 'Credito' ELSE 'Debito' END ) ELSE M.DSC_MEIO_PAGTO END),0) AS VLR_QUITACAO," & vbNewLine
        Sql = Sql & " @VLRTOTAL AS VLR_TOTAL" & vbNewLine
        Sql = Sql & " FROM TB_PAGAMENTOS P (NOLOCK) " & vbNewLine
        Sql = Sql & " LEFT OUTER JOIN TB_VENDAS V (NOLOCK) ON" & vbNewLine
        Sql = Sql & " V.NRO_VENDA = P.NRO_PAGAMENTO AND" & vbNewLine
        Sql = Sql & " V.DTA_HRA_VENDA = P.DTA_HRA_MOVIMENTACAO AND" & vbNewLine
        Sql = Sql & " V.COD_LOJA = P.COD_LOJA" & vbNewLine
        Sql = Sql & " LEFT OUTER JOIN TB_MEIOS_PAGTO M (NOLOCK) ON" & vbNewLine
        Sql = Sql & " M.COD_MEIO_PAGTO = P.COD_MEIO_PAGAMENTO" & vbNewLine
        Sql = Sql & " LEFT OUTER JOIN TB_TITULO_FINANCEIRO TF (NOLOCK) ON" & vbNewLine
        Sql = Sql & " TF.NRO_PAGAMENTO = P.NRO_PAGAMENTO AND" & vbNewLine
        Sql = Sql & " TF.DTA_HRA_MOVIMENTACAO = P.DTA_HRA_MOVIMENTACAO AND" & vbNewLine
        Sql = Sql & " TF.COD_LOJA = P.COD_LOJA AND" & vbNewLine
        ' The financial title must also match the payment's IDE_SEQFIS. This picks the bank for
        ' that specific payment line.
        Sql = Sql & " TF.IDE_SEQFIS = P.IDE_SEQFIS" & vbNewLine
        Sql = Sql & " LEFT OUTER JOIN TB_BANCO B (NOLOCK) ON" & vbNewLine
        Sql = Sql & " B.COD_BANCO = TF.COD_BANCO AND" & vbNewLine
        ' This join does not check STS_BANCO, unlike the bank join inside the subquery.
        Sql = Sql & " B.FLG_TIPO = 'A' " & vbNewLine
        Sql = Sql & " WHERE" & vbNewLine
        Sql = Sql & " P.COD_LOJA = '" & sLoja & "' AND" & vbNewLine
        Sql = Sql & " P.DTA_HRA_MOVIMENTACAO >= '" & sDtInicio & "' AND" & vbNewLine
        Sql = Sql & " P.DTA_HRA_MOVIMENTACAO <= '" & sDtFinal & "' AND" & vbNewLine
        Sql = Sql & " P.STS_PAGAMENTO NOT IN ('C') " & vbNewLine
        ' Grouping repeats the exact CASE expressions from the SELECT list, so any change to the
        ' code mapping or label rule must be made in all of these places.
        Sql = Sql & " GROUP BY CASE WHEN P.COD_MEIO_PAGAMENTO IN ('3','6') THEN '3' ELSE P.COD_MEIO_PAGAMENTO END," & vbNewLine
        Sql = Sql & "          CASE WHEN (CASE WHEN P.COD_MEIO_PAGAMENTO IN ('3') THEN '3' ELSE P.COD_MEIO_PAGAMENTO END) IN ('3','6') THEN (CASE WHEN ISNULL(B.IDE_TRANSACAO,1) = 1 THEN 'Credito' ELSE 'Debito' END ) ELSE M.DSC_MEIO_PAGTO END," & vbNewLine
        Sql = Sql & " 		  P.COD_LOJA" & vbNewLine
        Sql = Sql & " ORDER BY CASE WHEN (CASE WHEN P.COD_MEIO_PAGAMENTO IN ('3') THEN '3' ELSE P.COD_MEIO_PAGAMENTO END) IN ('3','6') THEN (CASE WHEN ISNULL(B.IDE_TRANSACAO,1) = 1 THEN 'Credito' ELSE 'Debito' END ) ELSE M.DSC_MEIO_PAGTO END" & vbNewLine

        ' Settlements on their own: cash movements of type 'Q' in the period, with the payment
        ' columns fixed at 0 and VLR_TOTAL equal to the settled sum.
        Sql = Sql & "SELECT" & vbNewLine
        Sql = Sql & " C.COD_LOJA," & vbNewLine
        Sql = Sql & " CASE WHEN C.COD_MEIO_PAGAMENTO IN ('3','6') THEN '3' ELSE C.COD_MEIO_PAGAMENTO END AS COD_MEIO_PAGAMENTO," & vbNewLine
        Sql = Sql & " CASE WHEN (CASE WHEN C.COD_MEIO_PAGAMENTO IN ('3') THEN '3' ELSE C.COD_MEIO_PAGAMENTO END) IN ('3','6') THEN (CASE WHEN ISNULL(B.IDE_TRANSACAO,1) = 1 THEN 'Credito' ELSE 'Debito' END ) ELSE M.DSC_MEIO_PAGTO END AS DSC_MEIO_PAGAMENTO," & vbNewLine
        Sql = Sql & " 0.00 AS VLR_PAGAMENTO," & vbNewLine
        Sql = Sql & " 0.00 AS PER_PAGAMENTO," & vbNewLine
        Sql = Sql & " 0 AS QTD_VENDAS," & vbNewLine
        Sql = Sql & " SUM(C.VLR_MOVCAIXA) AS VLR_QUITACAO," & vbNewLine
        Sql = Sql & " SUM(C.VLR_MOVCAIXA) AS VLR_TOTAL" & vbNewLine
        Sql = Sql & " FROM TB_CAIXA C" & vbNewLine
        Sql = Sql & " LEFT OUTER JOIN TB_MEIOS_PAGTO M (NOLOCK) ON" & vbNewLine
        Sql = Sql & " M.COD_MEIO_PAGTO = C.COD_MEIO_PAGAMENTO" & vbNewLine
        Sql = Sql & " LEFT OUTER JOIN TB_TITULO_FINANCEIRO TF (NOLOCK) ON" & vbNewLine
        Sql = Sql & " TF.NRO_PAGAMENTO = C.NRO_MOVCAIXA And" & vbNewLine
        Sql = Sql & " TF.DTA_HRA_MOVIMENTACAO =C.DTA_HRA_MOVCAIXA And" & vbNewLine
        Sql = Sql & " TF.COD_LOJA = C.COD_LOJA And" & vbNewLine
        ' Only the title with IDE_SEQFIS = 1 is joined. This keeps at most that sequence per cash
        ' movement.
        Sql = Sql & " TF.IDE_SEQFIS = 1" & vbNewLine
        Sql = Sql & " LEFT OUTER JOIN TB_BANCO B (NOLOCK) ON" & vbNewLine
        ' When no financial title is found, the bank is looked up through the cash row's
        ' COD_RELACIONADO instead.
        Sql = Sql & " B.COD_BANCO = ISNULL(TF.COD_BANCO, C.COD_RELACIONADO) And" & vbNewLine
        Sql = Sql & " B.FLG_TIPO = 'A' " & vbNewLine
        Sql = Sql & " WHERE" & vbNewLine
        Sql = Sql & " C.TIPO_MOVCAIXA = 'Q' AND" & vbNewLine
        Sql = Sql & " C.COD_LOJA = '" & sLoja & "' AND" & vbNewLine
        Sql = Sql & " C.DTA_HRA_MOVCAIXA >= '" & sDtInicio & "' AND" & vbNewLine
        Sql = Sql & " C.DTA_HRA_MOVCAIXA <= '" & sDtFinal & "'" & vbNewLine
        ' The store and raw method code appear twice; the repeats do not change the groups.
        ' Because the raw code is grouped, codes '3' and '6' stay in separate rows even though
        ' both are shown as '3'.
        Sql = Sql & " GROUP BY C.COD_MEIO_PAGAMENTO, " & vbNewLine
        Sql = Sql & "          C.COD_LOJA, " & vbNewLine
        Sql = Sql & "		  C.COD_LOJA," & vbNewLine
        Sql = Sql & "		  C.COD_MEIO_PAGAMENTO," & vbNewLine
        Sql = Sql & "		  CASE WHEN (CASE WHEN C.COD_MEIO_PAGAMENTO IN ('3') THEN '3' ELSE C.COD_MEIO_PAGAMENTO END) IN ('3','6') THEN (CASE WHEN ISNULL(B.IDE_TRANSACAO,1) = 1 THEN 'Credito' ELSE 'Debito' END ) ELSE M.DSC_MEIO_PAGTO END" & vbNewLine

        Return Sql
    End Function
    ''' <summary>
    ''' Returns a single SELECT of item quantities for sales ('V') per store and product line. It
    ''' has three measures: QTD_LINHA2 is the row count, QTD_LINHA1 is the plain quantity sum, and
    ''' QTD_LINHA is the sum with returns subtracted. Empty sCodLoja or sCodLinha drops that filter.
    ''' </summary>
    Public Shared Function QtdLinha(ByVal sCodLoja As String, ByVal sCodLinha As String, ByVal sDtInicio As String, ByVal sDtFinal As String) As String
        Dim Sql As String

        Sql = " SELECT " & vbNewLine
        Sql = Sql & " IM.COD_LOJA," & vbNewLine
        ' Products with no line, or items whose product is not in TB_PRODUTO_BASICO, are grouped
        ' under ''.
        Sql = Sql & " ISNULL(PB.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO," & vbNewLine
        Sql = Sql & " COUNT(*) AS QTD_LINHA2," & vbNewLine
        Sql = Sql & " SUM(ISNULL(IM.QTD_PEDIDO,0)) AS QTD_LINHA1, " & vbNewLine
        ' The inner CASE turns every status other than 'D' into 'Q'. The quantity is therefore
        ' positive only when the item is not 'D' and the sale is not marked as returned. A NULL
        ' item status fails the <> 'D' test and is negated. For example, an item with quantity 2
        ' and status 'D' adds -2.
        Sql = Sql & " SUM(CASE WHEN CASE WHEN IM.STS_ITEM_MOVIMENTACAO <> 'D' THEN 'Q' ELSE 'D' END <> 'D' AND ISNULL(STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(IM.QTD_PEDIDO,0) ELSE ISNULL(IM.QTD_PEDIDO,0) * -1 END) as QTD_LINHA " & vbNewLine
        Sql = Sql & " FROM TB_ITENS_MOVIMENTACAO IM WITH (NOLOCK)" & vbNewLine
        Sql = Sql & " LEFT OUTER JOIN TB_PRODUTO_BASICO PB WITH (NOLOCK) ON" & vbNewLine
        Sql = Sql & " PB.COD_PRODUTO = IM.COD_PRODUTO" & vbNewLine
        Sql = Sql & " LEFT OUTER JOIN TB_VENDAS V WITH (NOLOCK) ON" & vbNewLine
        Sql = Sql & " V.COD_LOJA = IM. COD_LOJA  AND  " & vbNewLine
        Sql = Sql & " V.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO AND  " & vbNewLine
        Sql = Sql & " V.NRO_VENDA = IM.NRO_MOVIMENTACAO" & vbNewLine
        Sql = Sql & " WHERE" & vbNewLine
        ' ISNULL keeps items that have no matching sale, while items of cancelled sales are
        ' dropped.
        Sql = Sql & " ISNULL(STS_VENDA,'') NOT IN ('C') AND " & vbNewLine
        Sql = Sql & " IM.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine
        ' Rows with a negative or NULL IDE_SEQFIS are excluded.
        Sql = Sql & " IM.IDE_SEQFIS >= 0 AND " & vbNewLine

        ' Each optional filter ends in "AND" so that the date conditions can follow it directly.
        ' The date conditions must stay last, with no trailing AND.
        If sCodLoja <> String.Empty Then
            ' ListaLiteral's result is placed between the opening and closing quote of an IN list,
            ' so its text must fit that position.
            Sql = Sql & " IM.COD_LOJA IN ('" & ListaLiteral(sCodLoja) & "') AND  " & vbNewLine
        End If

        If sCodLinha <> String.Empty Then
            Sql = Sql & " PB.COD_LINHA_PRODUTO IN ( '" & ListaLiteral(sCodLinha) & "') AND  " & vbNewLine
        End If

        Sql = Sql & " IM.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND " & vbNewLine
        Sql = Sql & " IM.DTA_MOVIMENTACAO <= '" & sDtFinal & "'" & vbNewLine
        Sql = Sql & " GROUP BY IM.COD_LOJA, ISNULL(PB.COD_LINHA_PRODUTO,'')," & vbNewLine
        Sql = Sql & " CASE WHEN CASE WHEN IM.STS_ITEM_MOVIMENTACAO <> 'D' THEN 'Q' ELSE 'D' END <> 'D' AND ISNULL(STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(IM.QTD_PEDIDO,0) ELSE ISNULL(IM.QTD_PEDIDO,0) * -1 END " & vbNewLine
        Sql = Sql & " ORDER BY IM.COD_LOJA, ISNULL(PB.COD_LINHA_PRODUTO,'')" & vbNewLine
        Return Sql
    End Function
    ''' <summary>
    ''' Returns a count of sales per store within the period. Sales with status 'D' or 'C', and
    ''' sales whose return status is 'D', are excluded. An empty sCodLoja counts every store.
    ''' </summary>
    Public Shared Function QtdVenda(ByVal sCodLoja As String, ByVal sDtInicio As String, ByVal sDtFinal As String) As String
        Dim Sql As String

        Sql = " SELECT " & vbNewLine
        Sql = Sql & " COD_LOJA, " & vbNewLine
        Sql = Sql & " COUNT(*) AS QTD " & vbNewLine
        Sql = Sql & " FROM TB_VENDAS (NOLOCK) TV " & vbNewLine
        Sql = Sql & " WHERE " & vbNewLine
        ' The store filter comes right after WHERE and ends in "And", so the date condition that
        ' follows completes the clause.
        If sCodLoja <> String.Empty Then
            Sql = Sql & " TV.COD_LOJA IN ('" & ListaLiteral(sCodLoja) & "') And  " & vbNewLine
        End If
        Sql = Sql & " TV.DTA_HRA_VENDA >= '" & sDtInicio & "'" & vbNewLine
        Sql = Sql & " AND TV.DTA_HRA_VENDA <= '" & sDtFinal & "' " & vbNewLine
        ' STS_DEVOLUCAO is wrapped in ISNULL because NULL <> 'D' would otherwise drop sales that
        ' have no return status.
        Sql = Sql & " AND TV.STS_VENDA NOT IN ('D','C') AND ISNULL(STS_DEVOLUCAO,'') <> 'D'" & vbNewLine
        Sql = Sql & " GROUP BY COD_LOJA "

        Return Sql
    End Function
    ''' <summary>
    ''' No return type is declared, so the function returns Object holding the query string. Sql is
    ''' likewise an untyped local.
    ''' </summary>
    Public Shared Function QtdVendaVendedor(ByVal sCodLoja As String, ByVal sDtInicio As String, ByVal sDtFinal As String)
        Dim Sql

        Sql = " SELECT " & vbNewLine
        Sql = Sql & " IM.COD_LOJA," & vbNewLine
        Sql = Sql & " ISNULL(IM.COD_VENDEDOR,'') AS COD_VENDEDOR," & vbNewLine
        Sql = Sql & " COUNT(*) AS QTD_VENDEDOR " & vbNewLine
        Sql = Sql & " FROM TB_ITENS_MOVIMENTACAO IM WITH (NOLOCK)" & vbNewLine
        Sql = Sql & " WHERE " & vbNewLine
        Sql = Sql & " IM.FLG_MOVIMENTACAO = 'V' AND" & vbNewLine
        Sql = Sql & " IM.STS_ITEM_MOVIMENTACAO NOT IN ('D','C') AND " & vbNewLine
        ' For items with status 'T', the return status is read from the matching sale, and a
        ' missing sale or NULL counts as ''. Other items use their own status, which the previous
        ' condition has already limited to values other than 'D' and 'C'.
        Sql = Sql & " (CASE WHEN IM.STS_ITEM_MOVIMENTACAO = 'T' THEN  ISNULL((SELECT STS_DEVOLUCAO FROM TB_VENDAS  WHERE  COD_LOJA = IM.COD_LOJA AND  NRO_VENDA = IM.NRO_MOVIMENTACAO AND  DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO),'')  ELSE IM.STS_ITEM_MOVIMENTACAO END) <> 'D' AND" & vbNewLine
        Sql = Sql & " IM.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND " & vbNewLine
        Sql = Sql & " IM.DTA_MOVIMENTACAO <= '" & sDtFinal & "' " & vbNewLine

        If sCodLoja <> String.Empty Then
            ' This filter is added after the date conditions, so it starts with AND instead of
            ' ending with it.
            Sql = Sql & " AND im.COD_LOJA IN ('" & ListaLiteral(sCodLoja) & "') "
        End If

        ' NRO_MOVIMENTACAO is in the grouping, so each row covers one seller, store and movement,
        ' and QTD_VENDEDOR is the item count within that movement. Items without a seller are
        ' grouped under ''.
        Sql = Sql & " GROUP BY ISNULL(IM.COD_VENDEDOR,''), IM.COD_LOJA, IM.NRO_MOVIMENTACAO " & vbNewLine
        Sql = Sql & " ORDER BY ISNULL(COD_VENDEDOR,''), COD_LOJA " & vbNewLine

        Return Sql
    End Function
    ''' <summary>
    ''' Returns one row per store and product with quantity and net value columns for each calendar
    ''' month. Each pair follows an empty text column named after the month. The product list comes
    ''' from CondicaoVenda(strSel, sLoja).
    ''' </summary>
    Public Shared Function VendaMensal(ByVal sLoja As String, ByVal sDtInicio As String, ByVal sDtFinal As String, ByVal strSel As Almevik.ProPublicas.PadraoSelecao) As String
        Dim Sql As String
        Sql = " SELECT" & vbNewLine
        Sql = Sql & " E.COD_LOJA," & vbNewLine
        Sql = Sql & " E.DSC_LOJA," & vbNewLine
        Sql = Sql & " PB.COD_PRODUTO," & vbNewLine
        Sql = Sql & " PB.DSC_PRODUTO," & vbNewLine

        ' Every month uses the same sign rule. An item counts positive unless its status is 'D' or
        ' its sale's return status is 'D'. For example, 3 units sold and 1 returned in January
        ' give QTD_JANEIRO = 2.
        Sql = Sql & " '' AS JANEIRO," & vbNewLine
        ' MONTH() ignores the year. If the date range spans more than a year, the same month from
        ' different years is added into one column.
        Sql = Sql & " ISNULL(SUM((CASE WHEN MONTH(DTA_MOVIMENTACAO) = 1 THEN CASE WHEN STS_ITEM_MOVIMENTACAO <> 'D' AND ISNULL(V.STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(QTD_PEDIDO,0) ELSE ISNULL(QTD_PEDIDO,0) * -1 END ELSE 0 END)),0) AS QTD_JANEIRO," & vbNewLine
        Sql = Sql & " ISNULL(SUM((CASE WHEN MONTH(DTA_MOVIMENTACAO) = 1 THEN CASE WHEN STS_ITEM_MOVIMENTACAO <> 'D' AND ISNULL(V.STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(VLR_LIQUIDO,0) ELSE ISNULL(VLR_LIQUIDO,0) * -1 END ELSE 0 END)),0) AS VLR_JANEIRO," & vbNewLine
        Sql = Sql & " '' AS FEVERREIRO," & vbNewLine
        Sql = Sql & " ISNULL(SUM((CASE WHEN MONTH(DTA_MOVIMENTACAO) = 2 THEN CASE WHEN STS_ITEM_MOVIMENTACAO <> 'D' AND ISNULL(V.STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(QTD_PEDIDO,0) ELSE ISNULL(QTD_PEDIDO,0) * -1 END ELSE 0 END)),0) AS QTD_FEVERREIRO," & vbNewLine
        Sql = Sql & " ISNULL(SUM((CASE WHEN MONTH(DTA_MOVIMENTACAO) = 2 THEN CASE WHEN STS_ITEM_MOVIMENTACAO <> 'D' AND ISNULL(V.STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(VLR_LIQUIDO,0) ELSE ISNULL(VLR_LIQUIDO,0) * -1 END ELSE 0 END)),0) AS VLR_FEVERREIRO," & vbNewLine
        Sql = Sql & " '' AS MARCO," & vbNewLine
        Sql = Sql & " ISNULL(SUM((CASE WHEN MONTH(DTA_MOVIMENTACAO) = 3 THEN CASE WHEN STS_ITEM_MOVIMENTACAO <> 'D' AND ISNULL(V.STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(QTD_PEDIDO,0) ELSE ISNULL(QTD_PEDIDO,0) * -1 END ELSE 0 END)),0) AS QTD_MARCO," & vbNewLine
        Sql = Sql & " ISNULL(SUM((CASE WHEN MONTH(DTA_MOVIMENTACAO) = 3 THEN CASE WHEN STS_ITEM_MOVIMENTACAO <> 'D' AND ISNULL(V.STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(VLR_LIQUIDO,0) ELSE ISNULL(VLR_LIQUIDO,0) * -1 END ELSE 0 END)),0) AS VLR_MARCO," & vbNewLine
        Sql = Sql & " '' AS ABRIL," & vbNewLine
        Sql = Sql & " ISNULL(SUM((CASE WHEN MONTH(DTA_MOVIMENTACAO) = 4 THEN CASE WHEN STS_ITEM_MOVIMENTACAO <> 'D' AND ISNULL(V.STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(QTD_PEDIDO,0) ELSE ISNULL(QTD_PEDIDO,0) * -1 END ELSE 0 END)),0) AS QTD_ABRIL," & vbNewLine
        Sql = Sql & " ISNULL(SUM((CASE WHEN MONTH(DTA_MOVIMENTACAO) = 4 THEN CASE WHEN STS_ITEM_MOVIMENTACAO <> 'D' AND ISNULL(V.STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(VLR_LIQUIDO,0) ELSE ISNULL(VLR_LIQUIDO,0) * -1 END ELSE 0 END)),0) AS VLR_ABRIL," & vbNewLine
        Sql = Sql & " '' AS MAIO," & vbNewLine
        Sql = Sql & " ISNULL(SUM((CASE WHEN MONTH(DTA_MOVIMENTACAO) = 5 THEN CASE WHEN STS_ITEM_MOVIMENTACAO <> 'D' AND ISNULL(V.STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(QTD_PEDIDO,0) ELSE ISNULL(QTD_PEDIDO,0) * -1 END ELSE 0 END)),0) AS QTD_MAIO," & vbNewLine
        Sql = Sql & " ISNULL(SUM((CASE WHEN MONTH(DTA_MOVIMENTACAO) = 5 THEN CASE WHEN STS_ITEM_MOVIMENTACAO <> 'D' AND ISNULL(V.STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(VLR_LIQUIDO,0) ELSE ISNULL(VLR_LIQUIDO,0) * -1 END ELSE 0 END)),0) AS VLR_MAIO," & vbNewLine
        Sql = Sql & " '' AS JUNHO," & vbNewLine
        Sql = Sql & " ISNULL(SUM((CASE WHEN MONTH(DTA_MOVIMENTACAO) = 6 THEN CASE WHEN STS_ITEM_MOVIMENTACAO <> 'D' AND ISNULL(V.STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(QTD_PEDIDO,0) ELSE ISNULL(QTD_PEDIDO,0) * -1 END ELSE 0 END)),0) AS QTD_JUNHO," & vbNewLine
        Sql = Sql & " ISNULL(SUM((CASE WHEN MONTH(DTA_MOVIMENTACAO) = 6 THEN CASE WHEN STS_ITEM_MOVIMENTACAO <> 'D' AND ISNULL(V.STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(VLR_LIQUIDO,0) ELSE ISNULL(VLR_LIQUIDO,0) * -1 END ELSE 0 END)),0) AS VLR_JUNHO," & vbNewLine
        Sql = Sql & " '' AS JULHO," & vbNewLine
        Sql = Sql & " ISNULL(SUM((CASE WHEN MONTH(DTA_MOVIMENTACAO) = 7 THEN CASE WHEN STS_ITEM_MOVIMENTACAO <> 'D' AND ISNULL(V.STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(QTD_PEDIDO,0) ELSE ISNULL(QTD_PEDIDO,0) * -1 END ELSE 0 END)),0) AS QTD_JULHO," & vbNewLine
        Sql = Sql & " ISNULL(SUM((CASE WHEN MONTH(DTA_MOVIMENTACAO) = 7 THEN CASE WHEN STS_ITEM_MOVIMENTACAO <> 'D' AND ISNULL(V.STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(VLR_LIQUIDO,0) ELSE ISNULL(VLR_LIQUIDO,0) * -1 END ELSE 0 END)),0) AS VLR_JULHO," & vbNewLine
        Sql = Sql & " '' AS AGOSTO," & vbNewLine
        Sql = Sql & " ISNULL(SUM((CASE WHEN MONTH(DTA_MOVIMENTACAO) = 8 THEN CASE WHEN STS_ITEM_MOVIMENTACAO <> 'D' AND ISNULL(V.STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(QTD_PEDIDO,0) ELSE ISNULL(QTD_PEDIDO,0) * -1 END ELSE 0 END)),0) AS QTD_AGOSTO," & vbNewLine
        Sql = Sql & " ISNULL(SUM((CASE WHEN MONTH(DTA_MOVIMENTACAO) = 8 THEN CASE WHEN STS_ITEM_MOVIMENTACAO <> 'D' AND ISNULL(V.STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(VLR_LIQUIDO,0) ELSE ISNULL(VLR_LIQUIDO,0) * -1 END ELSE 0 END)),0) AS VLR_AGOSTO," & vbNewLine
        Sql = Sql & " '' AS SETEMBRO," & vbNewLine
        Sql = Sql & " ISNULL(SUM((CASE WHEN MONTH(DTA_MOVIMENTACAO) = 9 THEN CASE WHEN STS_ITEM_MOVIMENTACAO <> 'D' AND ISNULL(V.STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(QTD_PEDIDO,0) ELSE ISNULL(QTD_PEDIDO,0) * -1 END ELSE 0 END)),0) AS QTD_SETEMBRO," & vbNewLine
        Sql = Sql & " ISNULL(SUM((CASE WHEN MONTH(DTA_MOVIMENTACAO) = 9 THEN CASE WHEN STS_ITEM_MOVIMENTACAO <> 'D' AND ISNULL(V.STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(VLR_LIQUIDO,0) ELSE ISNULL(VLR_LIQUIDO,0) * -1 END ELSE 0 END)),0) AS VLR_SETEMBRO," & vbNewLine
        Sql = Sql & " '' AS OUTUBRO," & vbNewLine
        Sql = Sql & " ISNULL(SUM((CASE WHEN MONTH(DTA_MOVIMENTACAO) = 10 THEN CASE WHEN STS_ITEM_MOVIMENTACAO <> 'D' AND ISNULL(V.STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(QTD_PEDIDO,0) ELSE ISNULL(QTD_PEDIDO,0) * -1 END ELSE 0 END)),0) AS QTD_OUTUBRO," & vbNewLine
        Sql = Sql & " ISNULL(SUM((CASE WHEN MONTH(DTA_MOVIMENTACAO) = 10 THEN CASE WHEN STS_ITEM_MOVIMENTACAO <> 'D' AND ISNULL(V.STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(VLR_LIQUIDO,0) ELSE ISNULL(VLR_LIQUIDO,0) * -1 END ELSE 0 END)),0) AS VLR_OUTUBRO," & vbNewLine
        Sql = Sql & " '' AS NOVEMBRO," & vbNewLine
        Sql = Sql & " ISNULL(SUM((CASE WHEN MONTH(DTA_MOVIMENTACAO) = 11 THEN CASE WHEN STS_ITEM_MOVIMENTACAO <> 'D' AND ISNULL(V.STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(QTD_PEDIDO,0) ELSE ISNULL(QTD_PEDIDO,0) * -1 END ELSE 0 END)),0) AS QTD_NOVEMBRO," & vbNewLine
        Sql = Sql & " ISNULL(SUM((CASE WHEN MONTH(DTA_MOVIMENTACAO) = 11 THEN CASE WHEN STS_ITEM_MOVIMENTACAO <> 'D' AND ISNULL(V.STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(VLR_LIQUIDO,0) ELSE ISNULL(VLR_LIQUIDO,0) * -1 END ELSE 0 END)),0) AS VLR_NOVEMBRO," & vbNewLine
        Sql = Sql & " '' AS DEZEMBRO," & vbNewLine
        Sql = Sql & " ISNULL(SUM((CASE WHEN MONTH(DTA_MOVIMENTACAO) = 12 THEN CASE WHEN STS_ITEM_MOVIMENTACAO <> 'D' AND ISNULL(V.STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(QTD_PEDIDO,0) ELSE ISNULL(QTD_PEDIDO,0) * -1 END ELSE 0 END)),0) AS QTD_DEZEMBRO," & vbNewLine
        Sql = Sql & " ISNULL(SUM((CASE WHEN MONTH(DTA_MOVIMENTACAO) = 12 THEN CASE WHEN STS_ITEM_MOVIMENTACAO <> 'D' AND ISNULL(V.STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(VLR_LIQUIDO,0) ELSE ISNULL(VLR_LIQUIDO,0) * -1 END ELSE 0 END)),0) AS VLR_DEZEMBRO" & vbNewLine
        Sql = Sql & " FROM TB_ITENS_MOVIMENTACAO I" & vbNewLine
        Sql = Sql & " LEFT OUTER JOIN TB_VENDAS V ON" & vbNewLine
        Sql = Sql & " V.COD_LOJA = I.COD_LOJA AND" & vbNewLine
        Sql = Sql & " V.NRO_VENDA = I.NRO_MOVIMENTACAO AND" & vbNewLine
        Sql = Sql & " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO" & vbNewLine
        Sql = Sql & " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON" & vbNewLine
        Sql = Sql & " PB.COD_PRODUTO = I.COD_PRODUTO" & vbNewLine
        Sql = Sql & " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON" & vbNewLine
        Sql = Sql & " PE.COD_PRODUTO = I.COD_PRODUTO AND" & vbNewLine
        Sql = Sql & " PE.COD_LOJA = I.COD_LOJA" & vbNewLine
        Sql = Sql & " LEFT OUTER JOIN TB_EMPRESAS E ON" & vbNewLine
        Sql = Sql & " E.COD_LOJA = I.COD_LOJA" & vbNewLine
        Sql = Sql & " WHERE" & vbNewLine
        Sql = Sql & " I.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND" & vbNewLine
        Sql = Sql & " I.DTA_MOVIMENTACAO <= '" & sDtFinal & "' AND" & vbNewLine
        Sql = Sql & " I.COD_LOJA = '" & sLoja & "' AND" & vbNewLine
        Sql = Sql & " I.FLG_MOVIMENTACAO = 'V' AND" & vbNewLine
        Sql = Sql & " I.STS_ITEM_MOVIMENTACAO <> 'C' AND" & vbNewLine
        ' CondicaoVenda's returned text is placed inside IN ( ), so it must produce a value list
        ' or subquery of product codes.
        Sql = Sql & " I.COD_PRODUTO IN (" & CondicaoVenda(strSel, sLoja) & ")" & vbNewLine
        ' Grouping uses the joined company and product columns. Items whose store or product has
        ' no matching row therefore fall into groups with NULL in those columns.
        Sql = Sql & " GROUP BY E.COD_LOJA, E.DSC_LOJA,PB.COD_PRODUTO, PB.DSC_PRODUTO" & vbNewLine
        Sql = Sql & " ORDER BY PB.DSC_PRODUTO" & vbNewLine

        Return Sql
    End Function
End Class
