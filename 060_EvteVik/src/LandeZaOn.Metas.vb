' Builds SQL Server query text for the sales and goal reports of one store. Each function only
' returns a string; the caller executes it. MaiorVda, MaiorQtd and NivelServico each join several
' SELECT statements into one batch, so the caller gets several result sets, which it must read in
' the order the statements appear. NivelServico also declares T-SQL variables at the top of its
' batch that later statements read, so that text has to run as a single batch. Store and date
' arguments pass through Literal, and list arguments through ListaLiteral, before they are placed
' between single quotes.
Imports System.Data.SqlClient

Partial Public Class LandeZaOn

    ''' <summary>
    ''' Returns three result sets for sales of store sLoja between sDtInicio and sDtFinal, both
    ''' bounds inclusive. Sales with STS_VENDA C or D, or with STS_DEVOLUCAO D, are left out. The
    ''' sets are: the sale with the largest item total, the sale with the smallest item total, and
    ''' every sale ordered by total discount, largest first. VLR_VENDA in each row is summed from
    ''' TB_ITENS_MOVIMENTACAO, not read from the stored V.VLR_VENDA. If sDtFinal holds only a date,
    ''' SQL Server reads it as midnight, so sales later that day fall outside the range.
    ''' </summary>
    Public Shared Function MaiorVda(ByVal sLoja As String, ByVal sDtInicio As String, ByVal sDtFinal As String) As String

        Dim sSql As String

        ' The three arguments are rewritten once here, and the rewritten values are reused in
        ' every place they appear in all three statements below.
        sLoja = Literal(sLoja)
        sDtInicio = Literal(sDtInicio)
        sDtFinal = Literal(sDtFinal)

        ' First result set. The outer query groups by I.COD_VENDEDOR, so a sale whose item rows
        ' carry two different COD_VENDEDOR values comes back as two rows, each with the totals of
        ' its own items.
        sSql = " SELECT" & vbNewLine &
               " V.NRO_VENDA," & vbNewLine &
               " V.DTA_HRA_VENDA," & vbNewLine &
               " V.COD_LOJA," & vbNewLine &
               " SUM(QTD_PEDIDO * VLR_ITEM) AS VLR_VENDA," & vbNewLine &
               " V.COD_CAIXA," & vbNewLine &
               " ISNULL(V.PER_DSC_CAIXA,0) AS PER_DESC_CAIXA, " & vbNewLine &
               " (COUNT(*)) AS QTD_ITENS," & vbNewLine &
               " SUM(ISNULL(I.QTD_PEDIDO,0)) AS QTD_PRODUTOS," & vbNewLine &
               " SUM(ISNULL(VLR_DESC_CAIXA,0)) AS VLR_DESC_CAIXA," & vbNewLine &
               " SUM(ISNULL(VLR_DESC_TOTAL,0)) AS VLR_DESC_TOTAL," & vbNewLine &
               " ISNULL(U.DSC_USUARIO_SISTEMA,'') AS DSC_CAIXA," & vbNewLine &
               " ISNULL(U1.DSC_USUARIO_SISTEMA,'') AS DSC_VENDEDOR," & vbNewLine &
               " ISNULL(I.COD_VENDEDOR,'') AS COD_VENDEDOR " & vbNewLine &
               " FROM TB_VENDAS V (NOLOCK) " & vbNewLine &
               " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I(NOLOCK)  ON" & vbNewLine &
               " I.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine &
               " I.COD_LOJA = V.COD_LOJA AND " & vbNewLine &
               " I.NRO_MOVIMENTACAO = V.NRO_VENDA AND " & vbNewLine &
               " I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA" & vbNewLine &
               " LEFT OUTER JOIN TB_USUARIO_SISTEMA U (NOLOCK) ON" & vbNewLine &
               " U.COD_USUARIO_SISTEMA = V.COD_CAIXA" & vbNewLine &
               " LEFT OUTER JOIN TB_USUARIO_SISTEMA U1 (NOLOCK) ON" & vbNewLine &
               " U1.COD_USUARIO_SISTEMA = I.COD_VENDEDOR" & vbNewLine &
               " WHERE" & vbNewLine &
               " V.COD_LOJA = '" & sLoja & "' AND" & vbNewLine &
               " V.DTA_HRA_VENDA >= '" & sDtInicio & "' AND" & vbNewLine &
               " V.DTA_HRA_VENDA <= '" & sDtFinal & "' AND " & vbNewLine &
               " V.STS_VENDA NOT IN ('C','D') AND " & vbNewLine &
               " ISNULL(V.STS_DEVOLUCAO,'') <> 'D' AND " & vbNewLine

        ' The subquery picks the sale number whose item rows give the highest SUM(QTD_PEDIDO *
        ' VLR_ITEM) in the period, using the same store, date and status filters as the outer
        ' query. It returns only NRO_MOVIMENTACAO, so the outer query matches on the number within
        ' the date range. Example: two qualifying sales with item totals 120 and 80 yield the
        ' first. On a tie, TOP 1 picks one of them in no defined order. If no sale qualifies, the
        ' subquery yields NULL, the comparison matches nothing and this result set is empty.
        sSql += "V.NRO_VENDA = (SELECT " & vbNewLine &
                " TOP 1" & vbNewLine &
                " NRO_MOVIMENTACAO" & vbNewLine &
                " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & vbNewLine &
                " LEFT OUTER JOIN TB_VENDAS (NOLOCK) ON " & vbNewLine &
                " TB_VENDAS.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA AND  " & vbNewLine &
                " TB_VENDAS.NRO_VENDA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND  " & vbNewLine &
                " TB_VENDAS.DTA_HRA_VENDA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  " & vbNewLine &
                " WHERE" & vbNewLine &
                " TB_ITENS_MOVIMENTACAO.COD_LOJA = '" & sLoja & "' AND" & vbNewLine &
                " DTA_movimentacao >= '" & sDtInicio & "' AND" & vbNewLine &
                " DTA_movimentacao <= '" & sDtFinal & "' AND" & vbNewLine &
                " FLG_MOVIMENTACAO = 'V' AND " & vbNewLine &
                " TB_VENDAS.STS_VENDA NOT IN ('C','D') AND " & vbNewLine &
                " ISNULL(TB_VENDAS.STS_DEVOLUCAO,'') <> 'D'  " & vbNewLine &
                " GROUP BY NRO_MOVIMENTACAO, DTA_MOVIMENTACAO" & vbNewLine &
                " ORDER BY SUM(QTD_PEDIDO * VLR_ITEM) DESC)" & vbNewLine

        ' This GROUP BY closes the first statement. The next SELECT follows without a separator,
        ' which SQL Server accepts as a separate statement in the same batch and returns as the
        ' next result set.
        sSql += " GROUP BY V.NRO_VENDA," & vbNewLine &
                " V.DTA_HRA_VENDA," & vbNewLine &
                " V.COD_LOJA," & vbNewLine &
                " V.VLR_VENDA," & vbNewLine &
                " V.COD_CAIXA," & vbNewLine &
                " I.COD_VENDEDOR," & vbNewLine &
                " ISNULL(V.PER_DSC_CAIXA,0), " & vbNewLine &
                " U.DSC_USUARIO_SISTEMA, " & vbNewLine &
                " U1.DSC_USUARIO_SISTEMA" & vbNewLine

        ' Second result set. It is identical to the first except that the subquery orders ASC, so
        ' it returns the sale with the smallest item total. When only one sale qualifies, the
        ' first two result sets show the same sale.
        sSql += " SELECT " & vbNewLine &
                " V.NRO_VENDA," & vbNewLine &
                " V.DTA_HRA_VENDA," & vbNewLine &
                " V.COD_LOJA," & vbNewLine &
                " SUM(QTD_PEDIDO * VLR_ITEM) AS VLR_VENDA," & vbNewLine &
                " V.COD_CAIXA," & vbNewLine &
                " ISNULL(V.PER_DSC_CAIXA,0) AS PER_DESC_CAIXA, " & vbNewLine &
                " (COUNT(*)) AS QTD_ITENS," & vbNewLine &
                " SUM(ISNULL(I.QTD_PEDIDO,0)) AS QTD_PRODUTOS," & vbNewLine &
                " SUM(ISNULL(VLR_DESC_TOTAL,0)) AS VLR_DESC_TOTAL," & vbNewLine &
                " SUM(ISNULL(VLR_DESC_CAIXA,0)) AS VLR_DESC_CAIXA," & vbNewLine &
                " U.DSC_USUARIO_SISTEMA AS DSC_CAIXA," & vbNewLine &
                " U1.DSC_USUARIO_SISTEMA AS DSC_VENDEDOR," & vbNewLine &
                " I.COD_VENDEDOR" & vbNewLine &
                " FROM TB_VENDAS V (NOLOCK) " & vbNewLine &
                " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I (NOLOCK) ON" & vbNewLine &
                " I.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine &
                " I.COD_LOJA = V.COD_LOJA AND " & vbNewLine &
                " I.NRO_MOVIMENTACAO = V.NRO_VENDA AND " & vbNewLine &
                " I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA" & vbNewLine &
                " LEFT OUTER JOIN TB_USUARIO_SISTEMA U (NOLOCK) ON" & vbNewLine &
                " U.COD_USUARIO_SISTEMA = V.COD_CAIXA" & vbNewLine &
                " LEFT OUTER JOIN TB_USUARIO_SISTEMA U1 (NOLOCK) ON" & vbNewLine &
                " U1.COD_USUARIO_SISTEMA = I.COD_VENDEDOR" & vbNewLine &
                " WHERE" & vbNewLine &
                " V.COD_LOJA = '" & sLoja & "' AND" & vbNewLine &
                " V.DTA_HRA_VENDA >= '" & sDtInicio & "' AND" & vbNewLine &
                " V.DTA_HRA_VENDA <= '" & sDtFinal & "' AND " & vbNewLine &
                " V.STS_VENDA NOT IN ('C','D') AND " & vbNewLine &
                " ISNULL(V.STS_DEVOLUCAO,'') <> 'D' AND " & vbNewLine

        ' Ordering ASC instead of DESC is the only difference from the subquery of the first
        ' result set.
        sSql += "V.NRO_VENDA = (SELECT " & vbNewLine &
                " TOP 1" & vbNewLine &
                " NRO_MOVIMENTACAO" & vbNewLine &
                " FROM TB_ITENS_MOVIMENTACAO (NOLOCK)" & vbNewLine &
                " LEFT OUTER JOIN TB_VENDAS (NOLOCK) ON " & vbNewLine &
                " TB_VENDAS.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA AND  " & vbNewLine &
                " TB_VENDAS.NRO_VENDA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND  " & vbNewLine &
                " TB_VENDAS.DTA_HRA_VENDA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  " & vbNewLine &
                " WHERE" & vbNewLine &
                " TB_ITENS_MOVIMENTACAO.COD_LOJA = '" & sLoja & "' AND" & vbNewLine &
                " DTA_movimentacao >= '" & sDtInicio & "' AND" & vbNewLine &
                " DTA_movimentacao <= '" & sDtFinal & "' AND" & vbNewLine &
                " FLG_MOVIMENTACAO = 'V' AND " & vbNewLine &
                " TB_VENDAS.STS_VENDA NOT IN ('C','D') AND " & vbNewLine &
                " ISNULL(TB_VENDAS.STS_DEVOLUCAO,'') <> 'D'  " & vbNewLine &
                " GROUP BY NRO_MOVIMENTACAO, DTA_MOVIMENTACAO" & vbNewLine &
                " ORDER BY SUM(QTD_PEDIDO * VLR_ITEM) ASC)" & vbNewLine

        sSql += " GROUP BY V.NRO_VENDA," & vbNewLine &
                " V.DTA_HRA_VENDA," & vbNewLine &
                " V.COD_LOJA," & vbNewLine &
                " V.VLR_VENDA," & vbNewLine &
                " V.COD_CAIXA," & vbNewLine &
                " I.COD_VENDEDOR," & vbNewLine &
                " ISNULL(V.PER_DSC_CAIXA,0), " & vbNewLine &
                " U.DSC_USUARIO_SISTEMA, " & vbNewLine &
                " U1.DSC_USUARIO_SISTEMA" & vbNewLine

        ' Third result set: every qualifying sale in the period, ordered by summed VLR_DESC_TOTAL,
        ' largest first. No subquery restricts the sale number here. Because the item join is
        ' LEFT, a sale with no matching item rows still appears, with VLR_VENDA NULL and QTD_ITENS
        ' 1, since COUNT(*) counts the single joined row.
        sSql += " SELECT " & vbNewLine &
                " V.NRO_VENDA," & vbNewLine &
                " V.DTA_HRA_VENDA," & vbNewLine &
                " V.COD_LOJA," & vbNewLine &
                " SUM(QTD_PEDIDO * VLR_ITEM) AS VLR_VENDA," & vbNewLine &
                " V.COD_CAIXA," & vbNewLine &
                " ISNULL(V.PER_DSC_CAIXA,0) AS PER_DESC_CAIXA," & vbNewLine &
                " COUNT(*) AS QTD_ITENS," & vbNewLine &
                " SUM(ISNULL(I.QTD_PEDIDO,0)) AS QTD_PRODUTOS," & vbNewLine &
                " SUM(ISNULL(VLR_DESC_TOTAL,0)) AS VLR_DESC_TOTAL," & vbNewLine &
                " SUM(ISNULL(VLR_DESC_CAIXA,0)) AS VLR_DESC_CAIXA," & vbNewLine &
                " U.DSC_USUARIO_SISTEMA AS DSC_CAIXA," & vbNewLine &
                " U1.DSC_USUARIO_SISTEMA AS DSC_VENDEDOR," & vbNewLine &
                " I.COD_VENDEDOR" & vbNewLine &
                " FROM TB_VENDAS V (NOLOCK) " & vbNewLine &
                " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I (NOLOCK) ON" & vbNewLine &
                " I.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine &
                " I.COD_LOJA = V.COD_LOJA AND " & vbNewLine &
                " I.NRO_MOVIMENTACAO = V.NRO_VENDA AND " & vbNewLine &
                " I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA" & vbNewLine &
                " LEFT OUTER JOIN TB_USUARIO_SISTEMA U (NOLOCK) ON" & vbNewLine &
                " U.COD_USUARIO_SISTEMA = V.COD_CAIXA" & vbNewLine &
                " LEFT OUTER JOIN TB_USUARIO_SISTEMA U1 (NOLOCK) ON" & vbNewLine &
                " U1.COD_USUARIO_SISTEMA = I.COD_VENDEDOR" & vbNewLine &
                " WHERE" & vbNewLine &
                " V.COD_LOJA = '" & sLoja & "' AND" & vbNewLine &
                " V.DTA_HRA_VENDA >= '" & sDtInicio & "' AND" & vbNewLine &
                " V.DTA_HRA_VENDA <= '" & sDtFinal & "' AND " & vbNewLine &
                " V.STS_VENDA NOT IN ('C','D') AND " & vbNewLine &
                " ISNULL(V.STS_DEVOLUCAO,'') <> 'D' " & vbNewLine &
                " GROUP BY V.NRO_VENDA," & vbNewLine &
                " V.DTA_HRA_VENDA," & vbNewLine &
                " V.COD_LOJA," & vbNewLine &
                " V.VLR_VENDA," & vbNewLine &
                " V.COD_CAIXA," & vbNewLine &
                " I.COD_VENDEDOR," & vbNewLine &
                " ISNULL(V.PER_DSC_CAIXA,0), " & vbNewLine &
                " U.DSC_USUARIO_SISTEMA, " & vbNewLine &
                " U1.DSC_USUARIO_SISTEMA" & vbNewLine &
                " ORDER BY SUM(ISNULL(VLR_DESC_TOTAL,0)) DESC " & vbNewLine

        Return sSql

    End Function

    ''' <summary>
    ''' Returns two result sets for store sLoja between the inclusive bounds sDtInicio and sDtFinal,
    ''' both grouped by hour of day. CONVERT style 108 formats the time as hh:mi:ss,
    ''' SUBSTRING(...,1,2) keeps the hour and ':00' is appended, so 14:37:05 becomes 14:00. Rows
    ''' from different days that share an hour are added together into one row.
    ''' </summary>
    Public Shared Function MaiorQtd(ByVal sLoja As String, ByVal sDtInicio As String, ByVal sDtFinal As String) As String

        Dim sSql As String

        ' Same Literal rewriting as in MaiorVda; each rewritten value is used in both statements.
        sLoja = Literal(sLoja)
        sDtInicio = Literal(sDtInicio)
        sDtFinal = Literal(sDtFinal)

        ' First result set: the number of TB_VENDAS rows per hour, busiest hour first. Unlike
        ' MaiorVda, there is no STS_VENDA or STS_DEVOLUCAO condition, so every sale row of the
        ' store in the range is counted.
        sSql = " SELECT" & vbNewLine &
               " SUBSTRING(CONVERT(VARCHAR,DTA_HRA_VENDA,108),1,2) + ':00' AS HORA," & vbNewLine &
               " COUNT(*) as QTD_VENDA" & vbNewLine &
               " FROM TB_VENDAS (NOLOCK) " & vbNewLine &
               " WHERE" & vbNewLine &
               " COD_LOJA = '" & sLoja & "' AND" & vbNewLine &
               " DTA_HRA_VENDA >= '" & sDtInicio & "' AND" & vbNewLine &
               " DTA_HRA_VENDA <= '" & sDtFinal & "'" & vbNewLine &
               " GROUP BY SUBSTRING(CONVERT(VARCHAR,DTA_HRA_VENDA,108),1,2)" & vbNewLine &
               " ORDER BY COUNT(*) DESC" & vbNewLine

        ' Second result set: item quantities and values per hour, from movement rows with
        ' FLG_MOVIMENTACAO 'V', ordered by quantity. VLR_DESCONTO multiplies the sum of the three
        ' per-unit discounts by the quantity: discounts 1.00, 0.50 and 0 with QTD_PEDIDO 3 give
        ' 4.50. If any of the three discounts is NULL, the addition is NULL for that row and SUM
        ' skips it.
        sSql += " SELECT" & vbNewLine &
                " SUBSTRING(CONVERT(VARCHAR,DTA_MOVIMENTACAO,108),1,2) + ':00' AS HORA," & vbNewLine &
                " SUM(QTD_PEDIDO) AS QTD_PEDIDO," & vbNewLine &
                " SUM(VLR_LIQUIDO) AS VLR_LIQUIDO," & vbNewLine &
                " SUM(VLR_ITEM * QTD_PEDIDO) AS VLR_BRUTO," & vbNewLine &
                " SUM(VLR_DESC_CAIXA) AS VLR_DESC_CAIXA," & vbNewLine &
                " SUM((VLR_DESC_1 + VLR_DESC_2 + VLR_DESC_3) * QTD_PEDIDO) AS VLR_DESCONTO," & vbNewLine &
                " SUM(VLR_DESC_TOTAL) AS VLR_DESC_TOTAL" & vbNewLine &
                " FROM  TB_ITENS_MOVIMENTACAO I (NOLOCK) " & vbNewLine &
                " WHERE" & vbNewLine &
                " I.COD_LOJA = '" & sLoja & "' AND" & vbNewLine &
                " I.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND" & vbNewLine &
                " I.DTA_MOVIMENTACAO <= '" & sDtFinal & "' AND" & vbNewLine &
                " I.FLG_MOVIMENTACAO = 'V'" & vbNewLine &
                " GROUP BY SUBSTRING(CONVERT(VARCHAR,DTA_MOVIMENTACAO,108),1,2)" & vbNewLine &
                " ORDER BY SUM(QTD_PEDIDO) DESC" & vbNewLine

        Return sSql

    End Function

    ''' <summary>
    ''' Returns monthly goals per product line from TB_METAS: rows with FLG_TIPO_RELACIONADO 'L' and
    ''' an empty COD_USUARIO_SISTEMA. COD_RELACIONADO is exposed as COD_LINHA_PRODUTO, and NULL
    ''' goals appear as 0.00 in VAL_META_LINHA.
    ''' </summary>
    Public Shared Function MetaLinha(ByVal sCodLoja As String, ByVal sCodLinha As String, ByVal sDtInicio As String, ByVal sDtFinal As String) As String

        Dim sSql As String

        sSql = " SELECT" & vbNewLine &
               " MET.COD_LOJA," & vbNewLine &
               " MET.COD_RELACIONADO AS COD_LINHA_PRODUTO," & vbNewLine &
               " ISNULL(MET.VLR_META,0.00)  AS VAL_META_LINHA" & vbNewLine &
               " FROM TB_METAS (NOLOCK) MET " & vbNewLine &
               " WHERE" & vbNewLine

        ' An empty sCodLoja adds no store condition, so goals of all stores come back. A Nothing
        ' value compares equal to String.Empty in VB and behaves the same way. Each optional
        ' condition ends in AND, so the fixed conditions below can always follow the WHERE.
        If sCodLoja <> String.Empty Then
            sSql += " MET.COD_LOJA IN ('" & ListaLiteral(sCodLoja) & "') AND  " & vbNewLine
        End If

        ' Same rule for sCodLinha, which is matched against COD_RELACIONADO. The text from
        ' ListaLiteral goes between the opening and closing quote inside IN (...).
        If sCodLinha <> String.Empty Then
            sSql += " MET.COD_RELACIONADO IN ( '" & ListaLiteral(sCodLinha) & "') AND  " & vbNewLine
        End If

        ' Only the first eight characters of sDtInicio are compared with DTA_MES, so the goal
        ' month is chosen by that prefix. An sDtInicio shorter than eight characters makes
        ' Substring throw ArgumentOutOfRangeException, and a Nothing value throws
        ' NullReferenceException.
        sSql += " MET.COD_USUARIO_SISTEMA = '' " & vbNewLine &
                " AND MET.FLG_TIPO_RELACIONADO = 'L' " & vbNewLine &
                " AND MET.DTA_MES = '" & sDtInicio.Substring(0, 8) & "'" & vbNewLine

        Return sSql

    End Function

    ''' <summary>
    ''' Returns per-user goals from TB_METAS with FLG_TIPO_RELACIONADO 'G'. COD_USUARIO_SISTEMA is
    ''' exposed as COD_VENDEDOR, and NULL goals appear as 0.00 in VAL_META_USU. The optional store
    ''' and line conditions work as in MetaLinha.
    ''' </summary>
    Public Shared Function MetaUsuario(ByVal sCodLoja As String, ByVal sCodLinha As String, ByVal sDtInicio As String, ByVal sDtFinal As String) As String

        Dim sSql As String

        sSql = " SELECT" & vbNewLine &
               " MET.COD_USUARIO_SISTEMA AS COD_VENDEDOR," & vbNewLine &
               " MET.COD_LOJA," & vbNewLine &
               " MET.COD_RELACIONADO AS COD_LINHA_PRODUTO," & vbNewLine &
               " ISNULL(MET.VLR_META,0.00)  AS VAL_META_USU" & vbNewLine &
               " FROM TB_METAS (NOLOCK) MET " & vbNewLine &
               " WHERE" & vbNewLine

        If sCodLoja <> String.Empty Then
            sSql += " MET.COD_LOJA IN ('" & ListaLiteral(sCodLoja) & "') AND  " & vbNewLine
        End If

        If sCodLinha <> String.Empty Then
            sSql += " MET.COD_RELACIONADO IN ( '" & ListaLiteral(sCodLinha) & "') AND  " & vbNewLine
        End If

        ' The fixed conditions require an empty COD_RELACIONADO. The month is again the first
        ' eight characters of sDtInicio, with the same Substring exceptions as in MetaLinha.
        sSql += " MET.FLG_TIPO_RELACIONADO = 'G' " & vbNewLine &
                " AND MET.COD_RELACIONADO = ''" & vbNewLine &
                " AND MET.DTA_MES = '" & sDtInicio.Substring(0, 8) & "'" & vbNewLine

        Return sSql

    End Function

    Public Shared Function NivelServico(ByVal sCodLoja As String, ByVal sDtFinal As String) As String

        Dim sSql As String

        sCodLoja = Literal(sCodLoja)
        sDtFinal = Literal(sDtFinal)

        ' @CURVAQ and @CURVAV are the lowest FLG_ABC in TB_CURVAS with PER_ABC 0 for IDE_ABC 'Q'
        ' and 'V'; these lookups are not filtered by store. @DTAINV is the yyyymmdd date (style
        ' 112) of the newest movement with FLG_MOVIMENTACAO 'I', DSC_OPERACAO 'INVENTARIO MENSAL'
        ' and time exactly 00:00:00, at or before sDtFinal. If none exists, @DTAINV stays NULL,
        ' DTA_MOVIMENTACAO = NULL never holds, and both result sets come back empty.
        sSql = " DECLARE @CURVAQ VARCHAR(2), @CURVAV VARCHAR(2), @DTAINV VARCHAR(20)" & vbNewLine &
               " SELECT @CURVAQ = (SELECT TOP 1 FLG_ABC FROM TB_CURVAS " & vbNewLine &
               StrDup(8, vbTab) & "WHERE " & vbNewLine &
               StrDup(8, vbTab) & "IDE_ABC = 'Q' AND " & vbNewLine &
               StrDup(8, vbTab) & "PER_ABC = 0 ORDER BY FLG_ABC)," & vbNewLine &
               vbTab & "   @CURVAV = (SELECT TOP 1 FLG_ABC FROM TB_CURVAS " & vbNewLine &
               StrDup(8, vbTab) & "WHERE " & vbNewLine &
               StrDup(8, vbTab) & "IDE_ABC = 'V' AND " & vbNewLine &
               StrDup(8, vbTab) & "PER_ABC = 0 ORDER BY FLG_ABC)," & vbNewLine &
               vbTab & "   @DTAINV = (SELECT TOP 1 convert(varchar,DTA_MOVIMENTACAO,112) FROM TB_ITENS_MOVIMENTACAO " & vbNewLine &
               StrDup(8, vbTab) & "WHERE" & vbNewLine &
               StrDup(8, vbTab) & "COD_LOJA = '" & sCodLoja & "' AND" & vbNewLine &
               StrDup(8, vbTab) & "FLG_MOVIMENTACAO = 'I' AND" & vbNewLine &
               StrDup(8, vbTab) & "DTA_MOVIMENTACAO <= '" & sDtFinal & "' AND" & vbNewLine &
               StrDup(8, vbTab) & "CONVERT(VARCHAR,DTA_MOVIMENTACAO,108) = '00:00:00'AND " & vbNewLine &
               "                       DSC_OPERACAO = 'INVENTARIO MENSAL' " & vbNewLine &
               StrDup(8, vbTab) & "ORDER BY DTA_MOVIMENTACAO DESC)" & vbNewLine

        ' First result set: one row per product line and ABC-Q curve, with the count of inventory
        ' rows and summed QTD_ESTOQUE. The CASE maps both NULL and '' to @CURVAQ, while a value
        ' such as 'B' stays 'B'. The same CASE is repeated in the TB_CURVAS join, GROUP BY and
        ' ORDER BY so all four agree. PER_ABC comes from TB_CURVAS for that curve and store.
        ' QTD_ZEROS, PER_NIVEL and PER_GERAL are constant zeros that this query does not compute.
        sSql += " SELECT" & vbNewLine &
                " LP.COD_LINHA_PRODUTO, " & vbNewLine &
                " LP.DSC_LINHA_PRODUTO," & vbNewLine &
                " (CASE WHEN ISNULL(I.CURVA_ABCQ,@CURVAQ) = '' THEN @CURVAQ ELSE ISNULL(I.CURVA_ABCQ,@CURVAQ) END) AS CURVA_ABCQ," & vbNewLine &
                " COUNT(*) AS QTD_ITENS," & vbNewLine &
                " 0 AS QTD_ZEROS," & vbNewLine &
                " SUM(I.QTD_ESTOQUE) AS QTD_PRODUTOS," & vbNewLine &
                " C.PER_ABC," & vbNewLine &
                " 0.00 AS PER_NIVEL," & vbNewLine &
                " 0.00 AS PER_GERAL" & vbNewLine &
                " FROM TB_ITENS_MOVIMENTACAO I (NOLOCK)" & vbNewLine &
                " LEFT OUTER JOIN TB_PRODUTO_BASICO PB (NOLOCK) ON " & vbNewLine &
                " PB.COD_PRODUTO = I.COD_PRODUTO " & vbNewLine &
                " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON" & vbNewLine &
                " PE.COD_PRODUTO = I.COD_PRODUTO AND" & vbNewLine &
                " PE.COD_LOJA = I.COD_LOJA" & vbNewLine &
                " LEFT OUTER JOIN TB_LINHA_PRODUTO LP (NOLOCK) ON" & vbNewLine &
                " LP.COD_LINHA_PRODUTO = ISNULL(PB.COD_LINHA_PRODUTO,'')" & vbNewLine &
                " LEFT OUTER JOIN TB_CURVAS C (NOLOCK) ON" & vbNewLine &
                " C.FLG_ABC = (CASE WHEN ISNULL(I.CURVA_ABCQ,@CURVAQ) = '' THEN @CURVAQ ELSE ISNULL(I.CURVA_ABCQ,@CURVAQ) END) AND" & vbNewLine &
                " C.IDE_ABC = 'Q' AND" & vbNewLine &
                " C.COD_LOJA = I.COD_LOJA" & vbNewLine &
                " WHERE" & vbNewLine &
                " I.COD_LOJA = '" & sCodLoja & "' AND" & vbNewLine &
                " DTA_MOVIMENTACAO = @DTAINV AND " & vbNewLine &
                " ISNULL(PE.STATUS_PRODUTO,'') = 'A' " & vbNewLine &
                " GROUP BY LP.COD_LINHA_PRODUTO, LP.DSC_LINHA_PRODUTO, (CASE WHEN ISNULL(I.CURVA_ABCQ,@CURVAQ) = '' THEN @CURVAQ ELSE ISNULL(I.CURVA_ABCQ,@CURVAQ) END), C.PER_ABC" & vbNewLine &
                " ORDER BY LP.DSC_LINHA_PRODUTO, (CASE WHEN ISNULL(I.CURVA_ABCQ,@CURVAQ) = '' THEN @CURVAQ ELSE ISNULL(I.CURVA_ABCQ,@CURVAQ) END)" & vbNewLine

        ' Second result set: one row per inventoried product, ordered by line description and then
        ' product description. CURVA_ABCV falls back to @CURVAV only when NULL, so an empty string
        ' stays empty, unlike CURVA_ABCQ. QTD_ESTOQUE is taken from, in order: the newest movement
        ' of that product and store at or before sDtFinal; else the oldest one at or after it;
        ' else the inventory row's own value. Example: earlier movements with stock 7 and then 5
        ' give 5.
        sSql += " SELECT" & vbNewLine &
                " I.COD_PRODUTO," & vbNewLine &
                " I.DSC_PRODUTO," & vbNewLine &
                " ISNULL(LP.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO," & vbNewLine &
                " (CASE WHEN ISNULL(I.CURVA_ABCQ,@CURVAQ) = '' THEN @CURVAQ ELSE ISNULL(I.CURVA_ABCQ,@CURVAQ) END) AS CURVA_ABCQ," & vbNewLine &
                " ISNULL(I.CURVA_ABCV,@CURVAV) AS CURVA_ABCV," & vbNewLine &
                " LP.DSC_LINHA_PRODUTO," & vbNewLine &
                " ISNULL(ISNULL((SELECT TOP 1 QTD_ESTOQUE FROM TB_ITENS_MOVIMENTACAO " & vbNewLine &
                " " & StrDup(6, vbTab) & "  WHERE " & vbNewLine &
                " " & StrDup(6, vbTab) & "  COD_PRODUTO = I.COD_PRODUTO AND " & vbNewLine &
                " " & StrDup(6, vbTab) & "  DTA_MOVIMENTACAO <= '" & sDtFinal & "' AND " & vbNewLine &
                " " & StrDup(6, vbTab) & "  COD_LOJA = I.COD_LOJA " & vbNewLine &
                " " & StrDup(6, vbTab) & "  ORDER BY DTA_MOVIMENTACAO DESC)," & vbNewLine &
                " " & vbTab & vbTab & "(SELECT TOP 1 QTD_ESTOQUE FROM TB_ITENS_MOVIMENTACAO " & vbNewLine &
                " " & StrDup(6, vbTab) & "  WHERE " & vbNewLine &
                " " & StrDup(6, vbTab) & "  COD_PRODUTO = I.COD_PRODUTO AND " & vbNewLine &
                " " & StrDup(6, vbTab) & "  DTA_MOVIMENTACAO >= '" & sDtFinal & "' AND " & vbNewLine &
                " " & StrDup(6, vbTab) & "  COD_LOJA = I.COD_LOJA " & vbNewLine &
                " " & StrDup(6, vbTab) & "  ORDER BY DTA_MOVIMENTACAO ASC)),I.QTD_ESTOQUE) AS QTD_ESTOQUE" & vbNewLine &
                " FROM TB_ITENS_MOVIMENTACAO I (NOLOCK)" & vbNewLine &
                " LEFT OUTER JOIN TB_PRODUTO_BASICO PB (NOLOCK) ON " & vbNewLine &
                " PB.COD_PRODUTO = I.COD_PRODUTO " & vbNewLine &
                " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON" & vbNewLine &
                " PE.COD_PRODUTO = I.COD_PRODUTO AND" & vbNewLine &
                " PE.COD_LOJA = I.COD_LOJA" & vbNewLine &
                " LEFT OUTER JOIN TB_LINHA_PRODUTO LP (NOLOCK) ON" & vbNewLine &
                " LP.COD_LINHA_PRODUTO = ISNULL(PB.COD_LINHA_PRODUTO,'')" & vbNewLine &
                " WHERE" & vbNewLine &
                " I.COD_LOJA = '" & sCodLoja & "' AND" & vbNewLine &
                " DTA_MOVIMENTACAO = @DTAINV AND " & vbNewLine &
                " ISNULL(PE.STATUS_PRODUTO,'') = 'A' " & vbNewLine &
                " GROUP BY  I.COD_LOJA, " & vbNewLine &
                " I.COD_PRODUTO, " & vbNewLine &
                " I.DSC_PRODUTO, " & vbNewLine &
                " ISNULL(LP.COD_LINHA_PRODUTO,''), " & vbNewLine &
                " (CASE WHEN ISNULL(I.CURVA_ABCQ,@CURVAQ) = '' THEN @CURVAQ ELSE ISNULL(I.CURVA_ABCQ,@CURVAQ) END), " & vbNewLine &
                " ISNULL(I.CURVA_ABCV,@CURVAV), " & vbNewLine &
                " LP.DSC_LINHA_PRODUTO, " & vbNewLine &
                " I.QTD_ESTOQUE " & vbNewLine &
                " ORDER BY LP.DSC_LINHA_PRODUTO, I.DSC_PRODUTO" & vbNewLine

        Return sSql

    End Function

End Class
