' Builds, but does not run, a SQL Server query for register 1601. The query totals sold item value
' per payment participant code for one store and date range. It counts only sales paid by payment
' methods 3, 6 or 12, and each group key is "V" plus either the title's bank code or the supplied
' Pix code. All four text inputs are quote-escaped before being placed into the SQL. The optional
' flag adds one extra filter between the WHERE clause and the GROUP BY. The caller gets back the
' finished query text to execute.
Partial Public Class Comandos_ICMS_IPI

    ''' <summary>
    ''' TOT_VS splits each item by payment row. For example, an item of quantity 2 at 50 in a sale
    ''' paid with 60 and 40 (PT total 100) adds 100 × 60 / 100 = 60 to the first row's group and 40
    ''' to the second. TOT_ISS and TOT_OUTROS are always zero.
    ''' </summary>
    Public Shared Function Reg1601(sDtaInicial As String, sDtaFinal As String, sCodLoja As String, sCodPix As String, Optional bHomol As Boolean = False) As String

        Dim sSQL As String = ""

        ' Each parameter goes straight into a quoted SQL literal, so a single quote is doubled to
        ' keep it from closing the literal early. This must happen before any concatenation below.
        sDtaInicial = Replace(sDtaInicial, "'", "''")
        sDtaFinal = Replace(sDtaFinal, "'", "''")
        sCodLoja = Replace(sCodLoja, "'", "''")
        sCodPix = Replace(sCodPix, "'", "''")

        ' Methods 3 and 6 take the bank code from the title of the same payment row; method 12
        ' takes sCodPix. Each item counts for the share of the sale that the row's title (or, with
        ' no title, the payment itself) paid, out of all the sale's payments (PT). ISNULL keeps
        ' NOT IN from dropping items with no status. Dates must have no time part, so the range
        ' covers whole days.
        sSQL = " SELECT " & vbCrLf & _
                         " '1601' AS REG_1601, " & vbCrLf & _
                         " 'V'+ CASE WHEN P.COD_MEIO_PAGAMENTO IN ('3','6') THEN T.COD_BANCO ELSE '" & sCodPix & "' END  AS  COD_PART_IP,  " & vbCrLf & _
                         " 'V'+ CASE WHEN P.COD_MEIO_PAGAMENTO IN ('3','6') THEN T.COD_BANCO ELSE '" & sCodPix & "' END  AS  COD_PART_IT,  " & vbCrLf & _
                         " SUM(ISNULL(IM.QTD_PEDIDO, 0) * ISNULL(IM.VLR_ITEM, 0) * ISNULL(T.VLR_TITULO, P.VLR_PAGAMENTO) / PT.VLR_TOTAL) As TOT_VS, " & vbCrLf & _
                         " 0 as TOT_ISS, " & vbCrLf & _
                         " 0 AS TOT_OUTROS " & vbCrLf & _
                         " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM " & vbCrLf & _
                         " LEFT OUTER JOIN TB_VENDAS  (NOLOCK)  VD ON " & vbCrLf & _
                         " VD.COD_LOJA = IM.COD_LOJA AND " & vbCrLf & _
                         " VD.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO And " & vbCrLf & _
                         " VD.NRO_VENDA = IM.NRO_MOVIMENTACAO " & vbCrLf & _
                         " LEFT OUTER JOIN TB_DADOS_VENDAS (NOLOCK)  DV On " & vbCrLf & _
                         " DV.COD_LOJA = IM.COD_LOJA AND " & vbCrLf & _
                         " DV.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO And " & vbCrLf & _
                         " DV.NRO_VENDA = IM.NRO_MOVIMENTACAO AND " & vbCrLf & _
                         " DV.FLG_DADOS_VENDAS In ('I') " & vbCrLf & _
                         " LEFT OUTER JOIN TB_PAGAMENTOS P (NOLOCK) ON  " & vbCrLf & _
                         " P.COD_LOJA = VD.COD_LOJA AND " & vbCrLf & _
                         " P.DTA_HRA_MOVIMENTACAO = VD.DTA_HRA_VENDA And " & vbCrLf & _
                         " P.NRO_PAGAMENTO = VD.NRO_VENDA " & vbCrLf & _
                         " LEFT OUTER JOIN (SELECT COD_LOJA, DTA_HRA_MOVIMENTACAO, NRO_PAGAMENTO, SUM(VLR_PAGAMENTO) AS VLR_TOTAL FROM TB_PAGAMENTOS (NOLOCK) " & vbCrLf & _
                         " GROUP BY COD_LOJA, DTA_HRA_MOVIMENTACAO, NRO_PAGAMENTO) PT ON " & vbCrLf & _
                         " PT.COD_LOJA = P.COD_LOJA AND " & vbCrLf & _
                         " PT.DTA_HRA_MOVIMENTACAO = P.DTA_HRA_MOVIMENTACAO And " & vbCrLf & _
                         " PT.NRO_PAGAMENTO = P.NRO_PAGAMENTO " & vbCrLf & _
                         " LEFT OUTER JOIN TB_TITULO_FINANCEIRO T (NOLOCK) On " & vbCrLf & _
                         " T.COD_LOJA = P.COD_LOJA AND " & vbCrLf & _
                         " T.NRO_PAGAMENTO = P.NRO_PAGAMENTO And " & vbCrLf & _
                         " T.DTA_HRA_MOVIMENTACAO = P.DTA_HRA_MOVIMENTACAO AND " & vbCrLf & _
                         " T.IDE_SEQFIS = P.IDE_SEQFIS " & vbCrLf & _
                         " LEFT OUTER JOIN TB_TERMINAL TE (NOLOCK) ON " & vbCrLf & _
                         " TE.COD_TERMINAL = VD.COD_TERMINAL AND " & vbCrLf & _
                         " TE.COD_LOJA = VD.COD_LOJA " & vbCrLf & _
                         " WHERE " & vbCrLf & _
                         " IM.COD_LOJA ='" & sCodLoja & "' AND " & vbCrLf & _
                         " IM.FLG_MOVIMENTACAO ='V' AND " & vbCrLf & _
                         " IM.DTA_MOVIMENTACAO >= '" & sDtaInicial & " 00:00:00' AND " & vbCrLf & _
                         " IM.DTA_MOVIMENTACAO <= '" & sDtaFinal & " 23:59:59' " & vbTab & "AND " & vbCrLf & _
                         " ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C','D')  AND " & vbCrLf & _
                         " ISNULL(VD.STS_DEVOLUCAO,'') NOT IN ('D') AND " & vbCrLf & _
                         " P.COD_MEIO_PAGAMENTO IN ('3','6','12') " & vbCrLf

        ' TE is left-joined, so when bHomol is set, rows whose terminal type is NULL also fail the
        ' <> 'H' test and are dropped. The filter has to be added here, before GROUP BY is
        ' appended, because it extends the WHERE clause.
        If bHomol Then sSQL &= " AND TE.FLG_TIPO_TERMINAL <> 'H' " & vbCrLf

        ' The GROUP BY and ORDER BY repeat the exact CASE expression from the SELECT, because a
        ' non-aggregated select expression must match the grouping. COD_PART_IP and COD_PART_IT
        ' share one key, so bank-code rows fall into one group per bank and all method 12 rows
        ' fall into a single "V" + sCodPix group.
        sSQL = sSQL & " GROUP BY 'V'+ CASE WHEN P.COD_MEIO_PAGAMENTO IN ('3','6') THEN T.COD_BANCO ELSE '" & sCodPix & "' END " & vbCrLf & _
                      " ORDER BY 'V'+ CASE WHEN P.COD_MEIO_PAGAMENTO IN ('3','6') THEN T.COD_BANCO ELSE '" & sCodPix & "' END " & vbCrLf

        ' Assigning to the function name sets the string that the function returns.
        Reg1601 = sSQL

    End Function

End Class
