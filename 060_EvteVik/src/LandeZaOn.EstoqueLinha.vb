' Builds SQL Server query text for store and product-line reports on stock coverage and sales, and
' returns it as a string for the caller to run. Each shared function normalizes its filter
' arguments with ListaLiteral or Literal, then concatenates a fixed base query with optional IN
' filters, grouping and ordering. EstLinhaCTE joins two common table expressions, one for stock
' days and one for net sales, into a single result. EstLinhaCurva computes both figures in one
' query and splits them by ABC curve. FichaTecnica breaks sales and returns down by seller. The
' functions share no state, so they can be called in any order.
Partial Public Class LandeZaOn

#Region "SELECTS"

#Region "EST"
    ''' <summary>
    ''' Returns a WITH query: cte_linhas holds stock days per store and line, cte_linhas_devolucao
    ''' holds sales, discounts and returns per store and line, and the final SELECT joins them. If
    ''' building the text throws, it returns an empty string instead of a query.
    ''' </summary>
    Public Shared Function EstLinhaCTE(sCodLoja As String, _
                                       sAtributo1 As String, _
                                       sFabricante As String, _
                                       sCodLinha As String, _
                                       sDtInicial As String, _
                                       sDtFinal As String) As String

        ' Holds the body of the first CTE, then is overwritten with the body of the second, so
        ' each body must be fully spliced into sCTE before the next assignment.
        Dim Select_Vendas_Divisao_Teste As String
        ' The list filters are converted here, once, and the result is placed between single
        ' quotes inside IN (...) below, so the value must arrive in the form that ListaLiteral
        ' produces.
        sCodLoja = ListaLiteral(sCodLoja)
        sAtributo1 = ListaLiteral(sAtributo1)
        sFabricante = ListaLiteral(sFabricante)
        sCodLinha = ListaLiteral(sCodLinha)
        ' The dates get a time suffix later (' 00:00:00' and ' 23:59:59'), so they are expected
        ' without a time part; this makes both the first and the last day count in full.
        sDtInicial = Literal(sDtInicial)
        sDtFinal = Literal(sDtFinal)
        Dim sCTE As String = ""

        Try
            ' DIAS divides stock by calculated demand, replacing a null or zero demand with 0.01,
            ' and sums the results per group. For example, stock 30 and demand 5 give 6, while
            ' stock 3 and demand 0 give 3 / 0.01 = 300.
            Select_Vendas_Divisao_Teste = _
            " SELECT " & vbCrLf & _
            "       PE.COD_LOJA, " & vbCrLf & _
            "       E.DSC_LOJA, " & vbCrLf & _
            "       ISNULL(LP.DSC_LINHA_PRODUTO, 'INDETERMINADA') AS DSC_LINHA_PRODUTO, " & _
            " " & vbCrLf & _
            "       ISNULL(PB.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbCrLf & _
            "       SUM((ISNULL(PE.QTA_ESTOQUE,0) / (CASE WHEN ISNULL(PE.QTA_DEMANDA_CALCULADA,0) = 0 THEN 0.01 ELSE PE.QTA_DEMANDA_CALCULADA END ))) AS DIAS " & vbCrLf & _
            "    FROM TB_LINHA_PRODUTO LP (NOLOCK) " & vbCrLf & _
            "    LEFT OUTER JOIN TB_PRODUTO_BASICO PB (NOLOCK) ON " & vbCrLf & _
            "       PB.COD_LINHA_PRODUTO = LP.COD_LINHA_PRODUTO " & vbCrLf & _
            "    LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON " & vbCrLf & _
            "       PE.COD_PRODUTO = PB.COD_PRODUTO " & vbCrLf & _
            "    LEFT OUTER JOIN TB_EMPRESAS E (NOLOCK) ON  " & vbCrLf & _
            "       E.COD_LOJA = PE.COD_LOJA " & vbCrLf & _
            "    WHERE " & vbCrLf & _
            "       PE.STATUS_PRODUTO = 'A' " & vbCrLf

            ' Each filter is appended only when its list is non-empty, so an empty argument means
            ' no restriction on that column. The base WHERE already holds a condition, so each
            ' filter starts with AND.
            If sCodLinha <> String.Empty Then
                Select_Vendas_Divisao_Teste &= _
                "       AND PB.COD_LINHA_PRODUTO IN ('" & sCodLinha & "') " & vbCrLf
            End If

            If sCodLoja <> String.Empty Then
                Select_Vendas_Divisao_Teste &= _
                "       AND PE.COD_LOJA IN ('" & sCodLoja & "') " & vbCrLf
            End If

            If sFabricante <> String.Empty Then
                Select_Vendas_Divisao_Teste &= _
                "       AND PB.COD_FABRICANTE IN ('" & sFabricante & "') " & vbCrLf
            End If

            If sAtributo1 <> String.Empty Then
                Select_Vendas_Divisao_Teste &= _
                "       AND PB.COD_ATRIBUTO_1 IN ('" & sAtributo1 & "') " & vbCrLf
            End If


            ' LP.DSC_LINHA_PRODUTO is grouped raw while the SELECT wraps it in ISNULL. Rows with
            ' no line description therefore all fall into the single NULL group, which is shown as
            ' 'INDETERMINADA'.
            Select_Vendas_Divisao_Teste &= _
            "    GROUP BY " & vbCrLf & _
            "       E.DSC_LOJA, " & vbCrLf & _
            "       PE.COD_LOJA, " & vbCrLf & _
            "       LP.DSC_LINHA_PRODUTO, " & vbCrLf & _
            "       ISNULL(PB.COD_LINHA_PRODUTO,'') " & vbCrLf

            ' The column list maps the SELECT columns by position (store code, store name, line
            ' description, line code, days), so any change to the SELECT order must also change
            ' this list. The trailing comma is required because a second CTE follows.
            sCTE &= _
            " With cte_linhas( " & vbCrLf & _
            "    cod_loja, " & vbCrLf & _
            "    dsc_loja, " & vbCrLf & _
            "    dsc_linha_produto, " & vbCrLf & _
            "    cod_linha_produto, " & vbCrLf & _
            "    dias " & vbCrLf & _
            "    ) As " & vbCrLf & _
            " (" & vbCrLf & _
                    Select_Vendas_Divisao_Teste & _
            " ), " & vbCrLf

            '--VENDAS
            Select_Vendas_Divisao_Teste = _
            " Select " & vbCrLf & _
            "       IM.COD_LOJA, " & vbCrLf & _
            "       E.DSC_LOJA, " & vbCrLf & _
            "       ISNULL(PB.COD_LINHA_PRODUTO,'') AS COD_LINHA, " & vbCrLf & _
            "       ISNULL(LP.DSC_LINHA_PRODUTO,'INDETERMINADA') AS DSC_LINHA, " & vbCrLf & _
            "       CASE WHEN CASE WHEN IM.STS_ITEM_MOVIMENTACAO <> 'D' THEN 'Q' ELSE 'D' END <> 'D' AND ISNULL(STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(SUM(IM.VLR_DESC_TOTAL)," & _
            "0.00) ELSE 0 END AS VAL_DESC, " & vbCrLf & _
            "       Case WHEN CASE WHEN IM.STS_ITEM_MOVIMENTACAO <> 'D' THEN 'Q' ELSE 'D' END <> 'D' AND ISNULL(STS_DEVOLUCAO,'') <> 'D' THEN " & vbCrLf & _
            "             Case WHEN E.FLG_ARREDONDAMENTO = 'N' " & vbCrLf & _
            "                THEN " & vbCrLf & _
            "                   ISNULL(SUM(ROUND(QTD_PEDIDO * VLR_ITEM, 2, 1)), 0.000) " & vbCrLf & _
            "                Else " & vbCrLf & _
            "                   ISNULL(SUM(ROUND(QTD_PEDIDO * VLR_ITEM, 2)), 0.000) " & vbCrLf & _
            "             End " & vbCrLf & _
            "          Else " & vbCrLf & _
            "             0 " & vbCrLf & _
            "          End As VAL_VENDA, " & vbCrLf & _
            "       Case WHEN CASE WHEN IM.STS_ITEM_MOVIMENTACAO <> 'D' THEN 'Q' ELSE 'D' END = 'D' OR ISNULL(STS_DEVOLUCAO,'') = 'D' THEN " & _
            "ISNULL(SUM(ROUND(IM.VLR_LIQUIDO,2)),0.00) ELSE 0 " & _
            "END AS VAL_DEV " & vbCrLf & _
            "    From " & vbCrLf & _
            "       TB_ITENS_MOVIMENTACAO (NOLOCK) IM " & vbCrLf & _
            "    Left OUTER JOIN TB_EMPRESAS E (NOLOCK) ON E.COD_LOJA = IM.COD_LOJA " & vbCrLf & _
            "    Left OUTER JOIN TB_PRODUTO_BASICO PB (NOLOCK) ON PB.COD_PRODUTO = IM.COD_PRODUTO " & vbCrLf & _
            "    Left OUTER JOIN TB_LINHA_PRODUTO LP (NOLOCK) ON LP.COD_LINHA_PRODUTO = PB.COD_LINHA_PRODUTO " & vbCrLf & _
            "    Left OUTER JOIN TB_USUARIO_SISTEMA US (NOLOCK) ON US.COD_USUARIO_SISTEMA = IM.COD_VENDEDOR " & vbCrLf & _
            "    Left OUTER JOIN TB_VENDAS V ON " & vbCrLf & _
            "       V.COD_LOJA = IM.COD_LOJA And " & vbCrLf & _
            "       V.NRO_VENDA = IM.NRO_MOVIMENTACAO And " & vbCrLf & _
            "       V.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO " & vbCrLf & _
            "    WHERE " & vbCrLf & _
            "       IM.DTA_MOVIMENTACAO >= '" & sDtInicial & " 00:00:00' " & vbCrLf & _
            "       AND IM.DTA_MOVIMENTACAO <= '" & sDtFinal & " 23:59:59' " & vbCrLf & _
            "       AND IM.FLG_MOVIMENTACAO = 'V' " & vbCrLf & _
            "       AND IM.STS_ITEM_MOVIMENTACAO NOT IN ('C') " & vbCrLf & _
            "       AND IM.IDE_SEQFIS >= 0 " & vbCrLf

            ' These filters repeat those of the stock CTE so that both CTEs cover the same stores,
            ' lines, manufacturers and attributes. Unlike the stock CTE, the line filter here
            ' tests LP rather than PB.
            If sCodLoja <> String.Empty Then
                Select_Vendas_Divisao_Teste &= _
                "       AND IM.COD_LOJA IN ('" & sCodLoja & "') " & vbCrLf
            End If

            If sCodLinha <> String.Empty Then
                Select_Vendas_Divisao_Teste &= _
                "      AND LP.COD_LINHA_PRODUTO IN ('" & sCodLinha & "') " & vbCrLf
            End If

            If sFabricante <> String.Empty Then
                Select_Vendas_Divisao_Teste &= _
                "       AND PB.COD_FABRICANTE IN ('" & sFabricante & "') " & vbCrLf
            End If

            If sAtributo1 <> String.Empty Then
                Select_Vendas_Divisao_Teste &= _
                "       AND PB.COD_ATRIBUTO_1 IN ('" & sAtributo1 & "') " & vbCrLf
            End If

            ' Grouping on the Q/D status, STS_DEVOLUCAO and the rounding flag splits sales and
            ' returns into separate rows. This lets each CASE in the SELECT test per-row values
            ' next to the SUMs: a row is a sale when the mapped status is not 'D' and
            ' STS_DEVOLUCAO is not 'D', and it is a return otherwise.
            Select_Vendas_Divisao_Teste &= _
            "    GROUP BY " & vbCrLf & _
            "       IM.COD_LOJA, " & vbCrLf & _
            "       E.DSC_LOJA, " & vbCrLf & _
            "       LP.DSC_LINHA_PRODUTO, " & vbCrLf & _
            "       PB.COD_LINHA_PRODUTO, " & vbCrLf & _
            "       CASE WHEN IM.STS_ITEM_MOVIMENTACAO <> 'D' THEN 'Q' ELSE 'D' END, " & vbCrLf & _
            "       E.FLG_ARREDONDAMENTO, " & vbCrLf & _
            "       sts_devolucao " & vbCrLf

            ' The final query sums val_venda - val_dev - val_desc over every matching row. For
            ' example, a sale row with venda 100 and desc 5 gives 95, a return row with dev 20
            ' gives -20, and the total for the line is 75. A line with no movements gets NULL from
            ' the left join, which ISNULL turns into 0. The zero constants give the result the
            ' same extra columns that EstLinhaCurva returns.
            sCTE &= _
            " cte_linhas_devolucao( " & vbCrLf & _
            "    COD_LOJA, " & vbCrLf & _
            "    DSC_LOJA, " & vbCrLf & _
            "    cod_linha_produto, " & vbCrLf & _
            "    dsc_linha_produto, " & vbCrLf & _
            "    val_desc, " & vbCrLf & _
            "    val_venda, " & vbCrLf & _
            "    VAL_dev) As " & vbCrLf & _
            " ( " & vbCrLf & _
                    Select_Vendas_Divisao_Teste & _
            " ) " & vbCrLf & _
            " Select " & vbCrLf & _
            "       ctel.cod_loja, " & vbCrLf & _
            "       ctel.dsc_loja, " & vbCrLf & _
            "       ctel.dsc_linha_produto, " & vbCrLf & _
            "       ctel.cod_linha_produto, " & vbCrLf & _
            "       isnull(sum(cteld.val_venda - cteld.val_dev - cteld.val_desc), 0) As vendas, " & vbCrLf & _
            "       ctel.dias, " & vbCrLf & _
            "       0 as QTD_ITENS, " & vbCrLf & _
            "       0.00 as QTA_ESTOQUE, " & vbCrLf & _
            "       0.00 as VALOR_COMPRA, " & vbCrLf & _
            "       0.00 as VALOR_VENDA, " & vbCrLf & _
            "       0.00 as VALOR_PMU, " & vbCrLf & _
            "       0.00 as TOTAL " & vbCrLf & _
            "    From cte_linhas ctel " & vbCrLf & _
            "    Left outer join cte_linhas_devolucao cteld On " & vbCrLf & _
            "       cteld.cod_loja = ctel.cod_loja And " & vbCrLf & _
            "       cteld.cod_linha_produto = ctel.cod_linha_produto " & vbCrLf & _
            "    group by " & vbCrLf & _
            "       ctel.cod_loja, " & vbCrLf & _
            "       ctel.dsc_loja, " & vbCrLf & _
            "       ctel.dsc_linha_produto, " & vbCrLf & _
            "       ctel.cod_linha_produto, " & vbCrLf & _
            "       ctel.dias " & vbCrLf & _
            "    ORDER BY " & vbCrLf & _
            "       DSC_LOJA, " & vbCrLf & _
            "       DSC_LINHA_PRODUTO " & vbCrLf & _
            " " & vbCrLf

        Catch ex As Exception
            ' Any exception while building the text gives back an empty string rather than a
            ' partial query.
            sCTE = ""
        End Try

        ' The returned value is the full WITH statement, or an empty string if building it failed.
        Return sCTE
    End Function

    ''' <summary>
    ''' Returns one query that computes net sales per product through a derived table and stock days
    ''' per store, line and ABC curve. Unlike EstLinhaCTE, this function has no Try block.
    ''' </summary>
    Public Shared Function EstLinhaCurva(sCodLoja As String, _
                                       sAtributo1 As String, _
                                       sFabricante As String, _
                                       sCodLinha As String, _
                                       sDtInicial As String, _
                                       sDtFinal As String) As String

        Dim Select_Vendas_Linha_V14 As String
        sCodLoja = ListaLiteral(sCodLoja)
        sAtributo1 = ListaLiteral(sAtributo1)
        sFabricante = ListaLiteral(sFabricante)
        sCodLinha = ListaLiteral(sCodLinha)
        sDtInicial = Literal(sDtInicial)
        sDtFinal = Literal(sDtFinal)

        Select_Vendas_Linha_V14 = _
         " SELECT " & vbCrLf & _
            " E.DSC_LOJA, " & vbCrLf & _
            " PE.COD_LOJA, " & vbCrLf & _
            " ISNULL(LP.DSC_LINHA_PRODUTO, 'INDETERMINADA') AS DSC_LINHA_PRODUTO,  " & vbCrLf & _
            " ISNULL(PB.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbCrLf & _
            " SUM(ISNULL(I.VENDAS, 0)) AS VENDAS,  " & vbCrLf & _
            " SUM((ISNULL(PE.QTA_ESTOQUE,0) / (CASE WHEN ISNULL(PE.QTA_DEMANDA_CALCULADA,0) = 0 THEN 0.01 ELSE PE.QTA_DEMANDA_CALCULADA END ))) AS DIAS, " & vbCrLf & _
            " 0 AS QTD_ITENS, " & vbCrLf & _
            " 0.00 AS QTA_ESTOQUE, " & vbCrLf & _
            " 0.00 AS VALOR_COMPRA, " & vbCrLf & _
            " 0.00 AS VALOR_VENDA, " & vbCrLf & _
            " 0.00 AS VALOR_PMU, " & vbCrLf & _
            " 0.00 AS TOTAL, " & vbCrLf & _
            " Case When ISNULL(PE.CURVA_ABCQ,'D') = '' THEN 'D' ELSE ISNULL(PE.CURVA_ABCQ,'D') END AS CURVA_ABCQ " & vbCrLf & _
            " FROM TB_LINHA_PRODUTO LP (NOLOCK) " & vbCrLf & _
            " LEFT OUTER JOIN TB_PRODUTO_BASICO PB (NOLOCK) ON " & vbCrLf & _
            " PB.COD_LINHA_PRODUTO = LP.COD_LINHA_PRODUTO " & vbCrLf & _
            " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON " & vbCrLf & _
            " PE.COD_PRODUTO = PB.COD_PRODUTO " & vbCrLf & _
            " LEFT OUTER JOIN (SELECT COD_PRODUTO, COD_LOJA, " & vbCrLf & _
            " SUM(CASE WHEN STS_ITEM_MOVIMENTACAO = 'D' THEN VLR_LIQUIDO * -1 ELSE VLR_LIQUIDO END) AS VENDAS " & vbCrLf & _
            " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & vbCrLf & _
            " WHERE " & vbCrLf & _
            " DTA_MOVIMENTACAO >= '" & sDtInicial & " 00:00:00' AND  " & vbCrLf & _
            " DTA_MOVIMENTACAO <= '" & sDtFinal & " 23:59:59' AND " & vbCrLf & _
            " FLG_MOVIMENTACAO = 'V' AND " & vbCrLf & _
            " STS_ITEM_MOVIMENTACAO <> 'C' " & vbCrLf & _
            " GROUP BY COD_PRODUTO, COD_LOJA) I ON " & vbCrLf & _
            " I.COD_PRODUTO = PE.COD_PRODUTO AND " & vbCrLf & _
            " I.COD_LOJA = PE.COD_LOJA " & vbCrLf & _
            " LEFT OUTER JOIN TB_EMPRESAS E (NOLOCK) ON  " & vbCrLf & _
            " E.COD_LOJA = PE.COD_LOJA " & vbCrLf & _
            " WHERE " & vbCrLf & _
            " PE.STATUS_PRODUTO = 'A' " & vbCrLf

        ' The base query already contains "WHERE", so this check always finds it and each filter
        ' is joined with " AND ". These pieces carry no vbCrLf and sit on the same text line as
        ' the condition before them.
        If sCodLinha <> String.Empty Then
            If Select_Vendas_Linha_V14.IndexOf("WHERE") >= 0 Then
                Select_Vendas_Linha_V14 &= " AND "
            Else
                Select_Vendas_Linha_V14 &= " WHERE "
            End If

            Select_Vendas_Linha_V14 &= _
            " PB.COD_LINHA_PRODUTO IN ('" & sCodLinha & "') "
        End If

        If sCodLoja <> String.Empty Then
            If Select_Vendas_Linha_V14.IndexOf("WHERE") >= 0 Then
                Select_Vendas_Linha_V14 &= " AND "
            Else
                Select_Vendas_Linha_V14 &= " WHERE "
            End If

            Select_Vendas_Linha_V14 &= _
            " PE.COD_LOJA IN ('" & sCodLoja & "') "
        End If

        If sFabricante <> String.Empty Then
            If Select_Vendas_Linha_V14.IndexOf("WHERE") >= 0 Then
                Select_Vendas_Linha_V14 &= " AND "
            Else
                Select_Vendas_Linha_V14 &= " WHERE "
            End If

            Select_Vendas_Linha_V14 &= _
            " PB.COD_FABRICANTE IN ('" & sFabricante & "') "
        End If

        If sAtributo1 <> String.Empty Then
            If Select_Vendas_Linha_V14.IndexOf("WHERE") >= 0 Then
                Select_Vendas_Linha_V14 &= " AND "
            Else
                Select_Vendas_Linha_V14 &= " WHERE "
            End If

            Select_Vendas_Linha_V14 &= _
            " PB.COD_ATRIBUTO_1 IN ('" & sAtributo1 & "') "
        End If

        ' The GROUP BY repeats the exact CASE expression for the curve, which is needed because
        ' SQL Server groups only on expressions that match the SELECT. Rows are sorted by store
        ' name, then line description.
        Select_Vendas_Linha_V14 &= _
            " GROUP BY E.DSC_LOJA, " & _
            " PE.COD_LOJA, " & _
            " LP.DSC_LINHA_PRODUTO, " & _
            " ISNULL(PB.COD_LINHA_PRODUTO,''), " & vbCrLf & _
            " Case When ISNULL(PE.CURVA_ABCQ,'D') = '' THEN 'D' ELSE ISNULL(PE.CURVA_ABCQ,'D') END " & vbCrLf & _
            " ORDER BY E.DSC_LOJA, LP.DSC_LINHA_PRODUTO " & vbCrLf


        ' The returned value is the complete query text, ending after the ORDER BY clause.
        Return Select_Vendas_Linha_V14
    End Function


    ''' <summary>
    ''' Returns, typed as Object, a query of sales and returns per store, line and seller for the
    ''' given period. The dates are inserted unchanged, with no Literal call and no time suffix,
    ''' while each list filter goes through ListaLiteral only when it is used.
    ''' </summary>
    Public Shared Function FichaTecnica(sCodLoja As String, sCodLinha As String, ByVal sDtInicio As String, ByVal sDtFinal As String, ByVal sVendedor As String) As Object
        Dim Select_Ficha_Tecnica As Object

        Try
            ' When the seller code has no match in TB_USUARIO_SISTEMA, the name falls back to
            ' 'VENDEDOR ' followed by the code, so code 17 shows as 'VENDEDOR 17', and a null code
            ' shows as 'VENDEDOR ' with nothing after it.
            Select_Ficha_Tecnica = _
            " SELECT  " & vbCrLf & _
            " IM.COD_LOJA, " & vbCrLf & _
            " ISNULL(IM.COD_VENDEDOR,'') AS COD_VENDEDOR, " & vbCrLf & _
            " ISNULL((SELECT DSC_USUARIO_SISTEMA FROM TB_USUARIO_SISTEMA (NOLOCK) " & _
            " WHERE  COD_USUARIO_SISTEMA = ISNULL(IM.COD_VENDEDOR,'')), " & vbCrLf & _
            "                         'VENDEDOR ' + ISNULL(IM.COD_VENDEDOR,'')) AS DSC_USUARIO_SISTEMA, " & vbCrLf & _
            "  E.DSC_LOJA, " & vbCrLf & _
            "  ISNULL(PB.COD_LINHA_PRODUTO,'') AS COD_LINHA, " & vbCrLf & _
            "  ISNULL(LP.DSC_LINHA_PRODUTO,'INDETERMINADA') AS DSC_LINHA, " & vbCrLf

            ' Each sale figure (quantity, discount, gross value, other charges, freight, net
            ' value) and each return figure (other charges, freight, net value) is guarded by the
            ' same Q/D test. A grouped row therefore fills either the sale columns or the return
            ' columns, and leaves the rest at 0.
            Select_Ficha_Tecnica &= _
            " CASE WHEN CASE WHEN IM.STS_ITEM_MOVIMENTACAO <> 'D' THEN 'Q' ELSE 'D' END <> 'D' AND ISNULL(STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(SUM(IM.QTD_PEDIDO),0) ELSE 0 END AS QTD_VENDA,  " & vbCrLf & _
            " CASE WHEN CASE WHEN IM.STS_ITEM_MOVIMENTACAO <> 'D' THEN 'Q' ELSE 'D' END <> 'D' AND ISNULL(STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(SUM(IM.VLR_DESC_TOTAL),0.00) ELSE 0 END AS VAL_DESC,  " & vbCrLf & _
            " CASE WHEN CASE WHEN IM.STS_ITEM_MOVIMENTACAO <> 'D' THEN 'Q' ELSE 'D' END <> 'D' AND ISNULL(STS_DEVOLUCAO,'') <> 'D' THEN" & vbCrLf & _
            "    CASE WHEN E.FLG_ARREDONDAMENTO = 'N' THEN  " & vbCrLf & _
            "       ISNULL(SUM(ROUND(QTD_PEDIDO* VLR_ITEM,2,1)),0.000)" & vbCrLf & _
            "    ELSE" & vbCrLf & _
            "       ISNULL(SUM(ROUND(QTD_PEDIDO* VLR_ITEM,2)),0.000)" & vbCrLf & _
            "    END" & vbCrLf & _
            " ELSE 0 END AS VAL_VENDA,   " & vbCrLf & _
            " CASE WHEN CASE WHEN IM.STS_ITEM_MOVIMENTACAO <> 'D' THEN 'Q' ELSE 'D' END <> 'D' AND ISNULL(STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(SUM(ROUND(ISNULL(IM.VLR_OUTROS,0),2)),0.00) ELSE 0 " & _
            "END AS VAL_OUTROS,  " & vbCrLf & _
            " CASE WHEN CASE WHEN IM.STS_ITEM_MOVIMENTACAO <> 'D' THEN 'Q' ELSE 'D' END <> 'D' AND ISNULL(STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(SUM(ROUND(ISNULL(IM.VLR_FRETE,0),2)),0.00) ELSE 0 " & _
            "END AS VAL_FRETE,  " & vbCrLf & _
            " CASE WHEN CASE WHEN IM.STS_ITEM_MOVIMENTACAO <> 'D' THEN 'Q' ELSE 'D' END <> 'D' AND ISNULL(STS_DEVOLUCAO,'') <> 'D' THEN ISNULL(SUM(ROUND(IM.VLR_LIQUIDO,2)),0.00) ELSE 0 " & _
            "END AS VAL_LIQUIDO,  " & vbCrLf & _
            "  0.000 AS QTD_VENDA1, " & vbCrLf & _
            " CASE WHEN CASE WHEN IM.STS_ITEM_MOVIMENTACAO <> 'D' THEN 'Q' ELSE 'D' END = 'D' OR ISNULL(STS_DEVOLUCAO,'') = 'D' THEN ISNULL(SUM(ROUND(ISNULL(IM.VLR_OUTROS,0),2)),0.00) " & _
            "ELSE 0 END AS VAL_DEV_OUTROS," & vbCrLf & _
            " CASE WHEN CASE WHEN IM.STS_ITEM_MOVIMENTACAO <> 'D' THEN 'Q' ELSE 'D' END = 'D' OR ISNULL(STS_DEVOLUCAO,'') = 'D' THEN ISNULL(SUM(ROUND(ISNULL(IM.VLR_FRETE,0),2)),0.00) " & _
            "ELSE 0 END AS VAL_DEV_FRETE," & vbCrLf & _
            " CASE WHEN CASE WHEN IM.STS_ITEM_MOVIMENTACAO <> 'D' THEN 'Q' ELSE 'D' END = 'D' OR ISNULL(STS_DEVOLUCAO,'') = 'D' THEN ISNULL(SUM(ROUND(IM.VLR_LIQUIDO,2)),0.00) " & _
            "ELSE 0 END AS VAL_DEV," & vbCrLf & _
            "  0.000 AS QTD_LINHA,  " & vbCrLf & _
            "  0.000 AS QTD_VENDEDOR, " & vbCrLf & _
            "  0.000 AS VAL_META_USU," & vbCrLf & _
            "  0.000 AS META_LOJA," & vbCrLf & _
            "  0.000 AS VAL_META_LINHA, " & vbCrLf & _
            " CASE WHEN IM.STS_ITEM_MOVIMENTACAO <> 'D' THEN 'Q' ELSE 'D' END AS STS_ITEM_MOVIMENTACAO " & vbCrLf

            ' This function has no day-boundary suffix, so the caller's sDtInicio and sDtFinal
            ' strings set the exact range, including any time part. Rows whose fiscal sequence is
            ' negative are left out, as are cancelled items ('C').
            Select_Ficha_Tecnica &= _
            " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM " & vbCrLf & _
            " LEFT OUTER JOIN TB_EMPRESAS E ON E.COD_LOJA = IM.COD_LOJA " & vbCrLf & _
            " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON PB.COD_PRODUTO = IM.COD_PRODUTO " & vbCrLf & _
            " LEFT OUTER JOIN TB_LINHA_PRODUTO LP ON LP.COD_LINHA_PRODUTO = PB.COD_LINHA_PRODUTO  " & vbCrLf & _
            " LEFT OUTER JOIN TB_USUARIO_SISTEMA US ON US.COD_USUARIO_SISTEMA = IM.COD_VENDEDOR " & vbCrLf & _
            " LEFT OUTER JOIN TB_VENDAS V ON " & vbCrLf & _
            " V.COD_LOJA = IM.COD_LOJA AND " & vbCrLf & _
            " V.NRO_VENDA = IM.NRO_MOVIMENTACAO AND  " & vbCrLf & _
            " V.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO " & vbCrLf & _
            " WHERE IM.DTA_MOVIMENTACAO >= '" & sDtInicio & "' " & vbCrLf & _
            " AND IM.DTA_MOVIMENTACAO <=  '" & sDtFinal & "'" & vbCrLf & _
            " AND IM.FLG_MOVIMENTACAO = 'V' " & vbCrLf & _
            " AND IM.STS_ITEM_MOVIMENTACAO NOT IN ('C') " & vbCrLf & _
            " AND IM.IDE_SEQFIS >= 0 " & vbCrLf

            ' Only store, line and seller filters exist here; an empty argument leaves that column
            ' unrestricted.
            If sCodLoja <> String.Empty Then
                Select_Ficha_Tecnica &= _
                "    AND IM.COD_LOJA IN ('" & ListaLiteral(sCodLoja) & "')   " & vbCrLf
            End If

            If sCodLinha <> String.Empty Then
                Select_Ficha_Tecnica &= _
                "   AND LP.COD_LINHA_PRODUTO IN ( '" & ListaLiteral(sCodLinha) & "')   " & vbCrLf
            End If

            If sVendedor <> String.Empty Then
                Select_Ficha_Tecnica &= _
                " AND IM.COD_VENDEDOR IN ('" & ListaLiteral(sVendedor) & "') " & vbCrLf
            End If

            ' The grouping includes the seller name expression, the mapped Q/D status, the
            ' rounding flag and STS_DEVOLUCAO. Without them the per-row CASE tests in the SELECT
            ' would not be valid beside the aggregates.
            Select_Ficha_Tecnica &= _
            " GROUP BY E.DSC_LOJA, " & _
            " IM.COD_LOJA, " & _
            " LP.DSC_LINHA_PRODUTO, " & _
            " PB.COD_LINHA_PRODUTO, " & _
            " ISNULL(us.DSC_USUARIO_SISTEMA, 'VENDEDOR ' + ISNULL(IM.COD_VENDEDOR,'')), " & _
            " ISNULL(IM.COD_VENDEDOR,''), " & vbCrLf & _
            " CASE WHEN IM.STS_ITEM_MOVIMENTACAO <> 'D' THEN 'Q' ELSE 'D' END, " & vbCrLf & _
            " E.FLG_ARREDONDAMENTO, " & vbCrLf & _
            " STS_DEVOLUCAO  " & vbCrLf

            ' Only the store name sets the order, so the order of rows within a store is not
            ' defined by the query.
            Select_Ficha_Tecnica &= _
            " ORDER BY E.DSC_LOJA"

        Catch ex As Exception
            ' On failure the Object holds String.Empty rather than Nothing.
            Select_Ficha_Tecnica = String.Empty
        End Try

        ' Callers get back either the full query string or an empty string.
        Return Select_Ficha_Tecnica
    End Function
#End Region

#End Region
End Class
