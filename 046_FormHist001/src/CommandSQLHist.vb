' Builds SQL text for a product stock-history screen, with one shared function per view:
' per-movement detail, opening stock, daily or monthly movement totals, lots of one movement,
' product lookup, and a movement list filtered by product attributes. Most values from the caller
' are spliced in as quoted literals after SqlTexto doubles their single quotes. HistAcerto and
' SelectProdHistorico instead leave named parameters (@CODLOJA, @CODPRODUTO, @DTAMOVIMENTACAO,
' @DTAINICIO, @DTAFINAL) for the caller to bind. RetornaSelecao appends optional filters from a
' PadraoSelecao, and SelectProdHistorico hands it an empty string and adds its result after its
' joins. Five of the seven builders catch exceptions and return an empty string in place of a
' query.
Imports Almevik.ProPublicas

''' <summary>
''' Holds only shared functions and no fields, so no state carries between calls and the builders
''' can be called in any order.
''' </summary>
Public Class CommandSQLHist
    ''' <summary>
    ''' Doubles every single quote so that a value placed between quotes stays one SQL literal; for
    ''' example D'OURO becomes D''OURO. Nothing else in the value is changed.
    ''' </summary>
    Private Shared Function SqlTexto(sValor As String) As String
        Return Replace(sValor, "'", "''")
    End Function

    ''' <summary>
    ''' Returns the item movements of one product in one store over one day or a date range. Left
    ''' joins add note, order, manufacturer, sale, client, movement-header and transfer data, and a
    ''' movement row is kept even when none of these match. sDtaMov and sDtaMovFinal are ByRef but
    ''' are only read here. Dates are text joined to a time, so they must be in a form SQL Server
    ''' parses as a date.
    ''' </summary>
    Public Shared Function Detalhe(sCodloja As String, ByRef sDtaMov As String, ByRef sDtaMovFinal As String, sCodProd As String, sNroLote As String) As String
        Dim sSQL As String
        Try
            ' COD_TRANSLOJA takes the receiving user when the transfer flag is 'E' and the
            ' attended user otherwise. VLR_BRUTO is quantity times item value, and it becomes 0
            ' when either is null. This string ends with WHERE, so each condition appended below
            ' ends in AND until the last one closes the list.
            sSQL = " SELECT " + vbNewLine +
                    " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO, " + vbNewLine +
                    " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO, " + vbNewLine +
                    " TB_ITENS_MOVIMENTACAO.COD_PRODUTO, " + vbNewLine +
                    " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO, " + vbNewLine +
                    " TB_ITENS_MOVIMENTACAO.FLG_OPERACAO, " + vbNewLine +
                    " TB_ITENS_MOVIMENTACAO.DSC_PRODUTO, " + vbNewLine +
                    " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0) AS QTD_PEDIDO, " + vbNewLine +
                    " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_LIQUIDO,0) AS VLR_LIQUIDO, " + vbNewLine +
                    " ISNULL((TB_ITENS_MOVIMENTACAO.QTD_PEDIDO * TB_ITENS_MOVIMENTACAO.VLR_ITEM),0) AS VLR_BRUTO, " + vbNewLine +
                    " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_ESTOQUE_ANTERIOR,0) AS QTD_ESTOQUE_ANTERIOR, " + vbNewLine +
                    " TB_ITENS_MOVIMENTACAO.IDE_SEQFIS, " + vbNewLine +
                    " TB_ITENS_MOVIMENTACAO.COD_LOJA, " + vbNewLine +
                    " TB_ITENS_MOVIMENTACAO.NRO_LOTE, " + vbNewLine +
                    " TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO, " + vbNewLine +
                    " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_PMU,0)AS VLR_PMU, " + vbNewLine +
                    " TB_ITENS_MOVIMENTACAO.COD_VENDEDOR, " + vbNewLine +
                    " ISNULL(TB_ITENS_MOVIMENTACAO.FLG_TROCA,'') AS FLG_TROCA, " + vbNewLine +
                    " TB_PEDIDO.NRO_PEDIDO, " + vbNewLine +
                    " TB_NOTA.COD_USUARIO_SISTEMA, " + vbNewLine +
                    " TB_FABRICANTE.DSC_FANTASIA, " + vbNewLine +
                    " TB_DADOS_VENDAS.COD_CLIENTE, " + vbNewLine +
                    " TB_CLIENTE.NOME_FANTASIA, " + vbNewLine +
                    " TB_MOVIMENTACAO.DSC_MOVIMENTACAO, " + vbNewLine +
                    " TB_MOVIMENTACAO.COD_USUARIO, " + vbNewLine +
                    " (CASE WHEN T.FLAG_TRANSLOJA = 'E' THEN T.COD_USUARIO_RECEBIDO ELSE T.COD_USUARIO_ATENDIDO END) AS COD_TRANSLOJA " + vbNewLine +
                    " FROM TB_ITENS_MOVIMENTACAO  (NOLOCK) " + vbNewLine +
                    " LEFT OUTER JOIN TB_NOTA (NOLOCK) ON " + vbNewLine +
                    " TB_NOTA.NRO_NOTA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " + vbNewLine +
                    " TB_NOTA.COD_LOJA= TB_ITENS_MOVIMENTACAO.COD_LOJA AND " + vbNewLine +
                    " TB_NOTA.DTA_HRA_NOTA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO " + vbNewLine +
                    " LEFT OUTER JOIN TB_PEDIDO  (NOLOCK) ON " + vbNewLine +
                    " TB_PEDIDO.IDE_PEDIDO = TB_NOTA.IDE_PEDIDO AND " + vbNewLine +
                    " TB_PEDIDO.COD_LOJA = TB_NOTA.COD_LOJA " + vbNewLine +
                    " LEFT OUTER JOIN TB_FABRICANTE  (NOLOCK) ON " + vbNewLine +
                    " TB_FABRICANTE.COD_FABRICANTE = TB_NOTA.COD_RELACIONA " + vbNewLine +
                    " LEFT OUTER JOIN TB_DADOS_VENDAS  (NOLOCK) ON " + vbNewLine +
                    " TB_DADOS_VENDAS.NRO_VENDA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " + vbNewLine +
                    " TB_DADOS_VENDAS.COD_LOJA= TB_ITENS_MOVIMENTACAO.COD_LOJA AND " + vbNewLine +
                    " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " + vbNewLine +
                    " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " + vbNewLine +
                    " LEFT OUTER JOIN TB_CLIENTE  (NOLOCK) ON " + vbNewLine +
                    " TB_CLIENTE.COD_CLIENTE = TB_DADOS_VENDAS.COD_CLIENTE " + vbNewLine +
                    " LEFT OUTER JOIN TB_MOVIMENTACAO  (NOLOCK) ON " + vbNewLine +
                    " TB_MOVIMENTACAO.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA AND " + vbNewLine +
                    " TB_MOVIMENTACAO.NRO_MOVIMENTACAO = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " + vbNewLine +
                    " TB_MOVIMENTACAO.DTA_MOVIMENTACAO = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO " + vbNewLine +
                    " LEFT OUTER JOIN TB_TRANSLOJA T (NOLOCK) ON " + vbNewLine +
                    " T.NRO_TRANSLOJA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO " + vbNewLine +
                    " WHERE " + vbNewLine

            ' With no final date the range covers only sDtaMov: for a date D it runs from D
            ' 00:00:00 to D 23:59:59. When a final date F is given, it runs from D 00:00:00 to F
            ' 23:59:59.
            If sDtaMovFinal = String.Empty Then
                sSQL += " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO >= '" & SqlTexto(sDtaMov) & " 00:00:00' and " + vbNewLine +
                        " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO <= '" & SqlTexto(sDtaMov) & " 23:59:59' and " + vbNewLine
            Else
                sSQL += " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO >= '" & SqlTexto(sDtaMov) & " 00:00:00' and " + vbNewLine +
                        " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO <= '" & SqlTexto(sDtaMovFinal) & " 23:59:59' and " + vbNewLine
            End If
            ' An empty lot adds no lot filter. Otherwise a null NRO_LOTE compares as '', so it
            ' never matches a non-empty lot.
            If sNroLote <> String.Empty Then
                sSQL += " ISNULL(TB_ITENS_MOVIMENTACAO.NRO_LOTE,'') = '" & SqlTexto(sNroLote) & "' AND " + vbNewLine
            End If
            ' The last condition carries no trailing AND. Rows with a positive IDE_SEQFIS pass,
            ' negative ones pass only when FLG_TROCA is 'S', and a zero or null IDE_SEQFIS is
            ' excluded.
            sSQL += " TB_ITENS_MOVIMENTACAO.COD_PRODUTO = '" & SqlTexto(sCodProd) & "' AND " + vbNewLine +
                    " TB_ITENS_MOVIMENTACAO.COD_LOJA = '" & SqlTexto(sCodloja) & "' AND " + vbNewLine +
                    " (TB_ITENS_MOVIMENTACAO.IDE_SEQFIS > 0 OR (TB_ITENS_MOVIMENTACAO.IDE_SEQFIS < 0 AND ISNULL(TB_ITENS_MOVIMENTACAO.FLG_TROCA,'') = 'S')) " + vbNewLine

            ' Ascending date order lists the movements in the order they happened.
            sSQL += " ORDER BY TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO " + vbNewLine
        Catch ex As Exception
            ' Any exception during building gives the caller an empty string instead of a partial
            ' query.
            sSQL = String.Empty
        End Try

        Return sSQL
    End Function
    ''' <summary>
    ''' Returns at most one row with three values. The first is the stock before the first
    ''' qualifying movement on or after sDtaInicio. The second is the current store stock (0 when
    ''' there is no stock row). The third is DTA_ULTIMO, the latest movement date for the product in
    ''' that store, which ignores sDtaInicio. There is no Try block, so an exception while building
    ''' reaches the caller.
    ''' </summary>
    Public Shared Function EstoqueInicial(sCodLoja As String, sCodProd As String, sDtaInicio As String) As String
        Dim sSQL As String

        ' In the ORDER BY, the CASE mixes varchar and datetime, so by type precedence the yyyymmdd
        ' text of a FLG_PRIMEIRO = 'S' row converts back to midnight of its day. A flagged row
        ' therefore sorts ahead of unflagged rows later that day. Ties then put 'S' first, then
        ' the lowest IDE_SEQFIS, and TOP 1 keeps the first row. Movements flagged 'N' and rows
        ' with a null QTD_ESTOQUE_ANTERIOR never qualify.
        sSQL = " SELECT " + vbNewLine +
                " TOP 1 ISNULL(I.QTD_ESTOQUE_ANTERIOR,0) AS QTD_ESTOQUE_ANTERIOR,  " + vbNewLine +
                " ISNULL(PE.QTA_ESTOQUE,0) AS QTA_ESTOQUE, " + vbNewLine +
                " (SELECT TOP 1 DTA_MOVIMENTACAO " + vbNewLine +
                "	FROM TB_ITENS_MOVIMENTACAO " + vbNewLine +
                "	WHERE " + vbNewLine +
                "	COD_LOJA =  I.COD_LOJA AND " + vbNewLine +
                "	COD_PRODUTO =  I.COD_PRODUTO  " + vbNewLine +
                "	ORDER BY DTA_MOVIMENTACAO DESC) AS DTA_ULTIMO  " + vbNewLine +
                " FROM TB_ITENS_MOVIMENTACAO I " + vbNewLine +
                " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " + vbNewLine +
                " PE.COD_LOJA = I.COD_LOJA AND " + vbNewLine +
                " PE.COD_PRODUTO = I.COD_PRODUTO " + vbNewLine +
                " WHERE  " + vbNewLine +
                " I.FLG_MOVIMENTACAO NOT IN ('N') AND " + vbNewLine +
                " I.QTD_ESTOQUE_ANTERIOR IS NOT NULL AND " + vbNewLine +
                " I.COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND  " + vbNewLine +
                " I.COD_PRODUTO ='" & SqlTexto(sCodProd) & "' AND " + vbNewLine +
                " I.DTA_MOVIMENTACAO >= '" & SqlTexto(sDtaInicio) & "'  " + vbNewLine +
                " ORDER BY CASE WHEN ISNULL(I.FLG_PRIMEIRO,'N') = 'S' THEN CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112) ELSE DTA_MOVIMENTACAO END , " + vbNewLine +
                " ISNULL(I.FLG_PRIMEIRO,'N') DESC,  I.IDE_SEQFIS " + vbNewLine

        Return sSQL
    End Function
    Public Shared Function HistAcerto() As String
        Dim sSQL As String
        Try
            ' QTD_EMBALAGEM falls back to 1 when null, while the three quantities fall back to 0.
            sSQL = " SELECT ISNULL(QTD_EMBALAGEM,1) AS QTD_EMBALAGEM," + vbNewLine +
                    " ISNULL(QTD_PEDIDO, 0) AS QTD_PEDIDO, " + vbNewLine +
                    " ISNULL(QTD_ESTOQUE, 0) AS QTD_ESTOQUE, " + vbNewLine +
                    " ISNULL(QTD_ESTOQUE_ANTERIOR, 0) AS QTD_ESTOQUE_ANTERIOR, " + vbNewLine +
                    " FLG_OPERACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO " + vbNewLine +
                    " FROM TB_ITENS_MOVIMENTACAO" + vbNewLine +
                    " WHERE" + vbNewLine +
                    " FLG_OPERACAO='A' AND" + vbNewLine +
                    " COD_LOJA=@CODLOJA AND" + vbNewLine +
                    " COD_PRODUTO=@CODPRODUTO AND" + vbNewLine +
                    " DTA_MOVIMENTACAO>=(@DTAMOVIMENTACAO) AND" + vbNewLine +
                    " DTA_MOVIMENTACAO <= (@DTAMOVIMENTACAO +' 23:59:59')"

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL
    End Function

    ''' <summary>
    ''' Returns the lot numbers and entered quantities recorded for one movement, matched on
    ''' product, store, movement number and an exact movement date. Because the date is compared
    ''' with =, it must equal the stored value including its time.
    ''' </summary>
    Public Shared Function Lote(sCodProduto As String, sCodLoja As String, sDtaMov As String, sNroMov As String) As String
        Dim sSQL As String
        Try
            sSQL = " SELECT " + vbNewLine +
                   " QTA_ENTRADA, " + vbNewLine +
                   " NRO_LOTE " + vbNewLine +
                   " FROM TB_LOTE " + vbNewLine +
                   " WHERE " + vbNewLine +
                   " COD_PRODUTO = '" & SqlTexto(sCodProduto) & "' AND " + vbNewLine +
                   " DTA_MOVIMENTACAO = '" & SqlTexto(sDtaMov) & "' AND " + vbNewLine +
                   " COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " + vbNewLine +
                   " NRO_MOVIMENTACAO = '" & SqlTexto(sNroMov) & "' " + vbNewLine
        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL
    End Function
    ''' <summary>
    ''' Totals the entries, exits, sales, returns, exchanges, cancellations and purchases of one
    ''' product in one store between sDtInicio and sDtFinal, both inclusive. When bAnual is False
    ''' the totals are per day, and when it is True they are per month. Both branches share the same
    ''' filters and sums and differ only in the grouping key. A sDtFinal without a time parses as
    ''' midnight, so later movements on that day fall outside the range. There is no Try block.
    ''' </summary>
    Public Shared Function MovProd(sCodloja As String, sCodProd As String, sDtInicio As String, sDtFinal As String, bAnual As Boolean, sNroLote As String) As String
        Dim sSQL As String
        ' In the daily branch each row is one calendar day, keyed by the yyyymmdd text from
        ' CONVERT style 112.
        If Not bAnual Then
            ' QTD_ENTRADA adds entry quantities outside sales and purchases ('V','R') to the rises
            ' of manual adjustments; an 'A'/'M' row going from 10 to 14 adds 4. QTD_SAIDA mirrors
            ' this for 'S' and for falls. QTD_TROCA multiplies by -1, so a stored -2 reports as 2.
            ' QTD_COMPRA multiplies purchase quantity by the item pack size, or by the product's
            ' pack size when that is null; 3 with a pack of 12 gives 36.
            sSQL = " SELECT " + vbNewLine +
                    " I.COD_PRODUTO, " + vbNewLine +
                    " CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112) AS DTA_MOVIMENTACAO, " + vbNewLine +
                    " SUM(CASE WHEN FLG_OPERACAO = 'E' AND FLG_MOVIMENTACAO NOT IN ('V','R') THEN ISNULL(QTD_PEDIDO,0) ELSE 0 END) + " + vbNewLine +
                    " SUM(CASE WHEN FLG_OPERACAO = 'A' AND FLG_MOVIMENTACAO = 'M' AND ISNULL(QTD_ESTOQUE_ANTERIOR,0) < ISNULL(QTD_ESTOQUE,0)  THEN ISNULL(QTD_ESTOQUE,0) - ISNULL(QTD_ESTOQUE_ANTERIOR,0) ELSE 0 END) AS QTD_ENTRADA, " + vbNewLine +
                    " SUM(CASE WHEN FLG_OPERACAO = 'S' AND FLG_MOVIMENTACAO NOT IN ('V','R') THEN ISNULL(QTD_PEDIDO,0) ELSE 0 END) + " + vbNewLine +
                    " SUM(CASE WHEN FLG_OPERACAO = 'A' AND FLG_MOVIMENTACAO = 'M' AND ISNULL(QTD_ESTOQUE_ANTERIOR,0) > ISNULL(QTD_ESTOQUE,0)  THEN ISNULL(QTD_ESTOQUE_ANTERIOR,0) - ISNULL(QTD_ESTOQUE,0) ELSE 0 END) AS QTD_SAIDA, " + vbNewLine +
                    " SUM(CASE WHEN FLG_MOVIMENTACAO = 'V' AND STS_ITEM_MOVIMENTACAO NOT IN ('C','D') AND ISNULL(V.STS_DEVOLUCAO,'X') <> 'D' AND ISNULL(FLG_TROCA,'') <> 'S' THEN ISNULL(QTD_PEDIDO,0) ELSE 0 END) AS QTD_VENDA, " + vbNewLine +
                    " SUM(CASE WHEN FLG_MOVIMENTACAO = 'V' AND STS_ITEM_MOVIMENTACAO = 'D' OR V.STS_DEVOLUCAO ='D' THEN ISNULL(QTD_PEDIDO,0) ELSE 0 END) AS QTD_VENDA_DEVOL, " + vbNewLine +
                    " SUM(CASE WHEN FLG_MOVIMENTACAO = 'V' AND IDE_SEQFIS < 0 AND ISNULL(FLG_TROCA,'') = 'S' THEN ISNULL(QTD_PEDIDO,0) * -1 ELSE 0 END) AS QTD_TROCA, " + vbNewLine +
                    " SUM(CASE WHEN FLG_MOVIMENTACAO = 'V' AND STS_ITEM_MOVIMENTACAO = 'C' THEN QTD_PEDIDO ELSE 0 END) AS QTD_VENDA_CANC, " + vbNewLine +
                    " SUM(CASE WHEN FLG_OPERACAO = 'E' AND FLG_MOVIMENTACAO = 'R'  THEN (ISNULL(QTD_PEDIDO,0) * ISNULL(QTD_EMBALAGEM,PE.QTA_EMBALAGEM)) ELSE 0 END) AS QTD_COMPRA, " + vbNewLine +
                    " ISNULL(PE.QTA_ESTOQUE,0) AS QTA_ESTOQUE " + vbNewLine +
                    " FROM TB_ITENS_MOVIMENTACAO I " + vbNewLine +
                    " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " + vbNewLine +
                    " PE.COD_LOJA = I.COD_LOJA AND " + vbNewLine +
                    " PE.COD_PRODUTO = I.COD_PRODUTO " + vbNewLine +
                    " LEFT OUTER JOIN TB_VENDAS V ON" + vbNewLine +
                    " V.NRO_VENDA = I.NRO_MOVIMENTACAO And" + vbNewLine +
                    " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO And " + vbNewLine +
                    " V.COD_LOJA = I.COD_LOJA " + vbNewLine +
                    " WHERE " + vbNewLine +
                    " I.COD_PRODUTO = '" & SqlTexto(sCodProd) & "' AND " + vbNewLine +
                    " I.COD_LOJA = '" & SqlTexto(sCodloja) & "' AND " + vbNewLine +
                    " I.DTA_MOVIMENTACAO >= '" & SqlTexto(sDtInicio) & "' AND " + vbNewLine +
                    " I.DTA_MOVIMENTACAO < = '" & SqlTexto(sDtFinal) & "' AND " + vbNewLine +
                    " I.FLG_MOVIMENTACAO NOT IN ('N') AND " + vbNewLine

            ' Drops 'I' movements stamped exactly at midnight, while 'I' rows at any other time
            ' remain. The condition has no trailing AND, so the optional lot filter below supplies
            ' its own leading AND.
            sSQL += " NOT (I.FLG_MOVIMENTACAO = 'I' AND CONVERT(VARCHAR,DTA_MOVIMENTACAO,108) = '00:00:00') "

            ' The lot rule is the same as in Detalhe: an empty lot means no filter, and a null lot
            ' compares as ''.
            If sNroLote <> String.Empty Then
                sSQL += " AND " + "ISNULL(I.NRO_LOTE,'') = '" & SqlTexto(sNroLote) & "' "
            End If

            ' QTA_ESTOQUE is grouped because it is selected without an aggregate. The ORDER BY
            ' turns the yyyymmdd text back into a DATE to sort the days chronologically.
            sSQL += " GROUP BY I.COD_PRODUTO,  " + vbNewLine +
                    " 		 CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112),  " + vbNewLine +
                    " 		 ISNULL(PE.QTA_ESTOQUE,0) " + vbNewLine +
                    " ORDER BY CONVERT(DATE,CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112)) " + vbNewLine
        Else
            ' NRO_MES keeps yyyymm, the first six characters of yyyymmdd, and DSC_MES names the
            ' month from characters 5 and 6. Exchanges count as in the daily branch: out of
            ' QTD_VENDA, in QTD_TROCA.
            sSQL = " SELECT " + vbNewLine +
                    " I.COD_PRODUTO, " + vbNewLine +
                    " SUBSTRING(CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112),1,6) AS NRO_MES, " + vbNewLine +
                    " CASE WHEN CONVERT(INT,substring(CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112),5,2)) = 1 THEN 'JANEIRO'
                         WHEN CONVERT(INT,substring(CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112),5,2)) = 2 THEN 'FEVEREIRO'
	                      WHEN CONVERT(INT,substring(CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112),5,2)) = 3 THEN 'MARÇO'
	                      WHEN CONVERT(INT,substring(CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112),5,2)) = 4 THEN 'ABRIL'
	                      WHEN CONVERT(INT,substring(CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112),5,2)) = 5 THEN 'MAIO'
	                      WHEN CONVERT(INT,substring(CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112),5,2)) = 6 THEN 'JUNHO'
	                      WHEN CONVERT(INT,substring(CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112),5,2)) = 7 THEN 'JULHO'
	                      WHEN CONVERT(INT,substring(CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112),5,2)) = 8 THEN 'AGOSTO'
	                      WHEN CONVERT(INT,substring(CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112),5,2)) = 9 THEN 'SETEMBRO'
	                      WHEN CONVERT(INT,substring(CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112),5,2)) = 10 THEN 'OUTUBRO'
	                      WHEN CONVERT(INT,substring(CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112),5,2)) = 11 THEN 'NOVEMBRO'
	                      WHEN CONVERT(INT,substring(CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112),5,2)) = 12 THEN 'DEZEMBRO' END AS DSC_MES, " + vbNewLine +
                    " SUM(CASE WHEN FLG_OPERACAO = 'E' AND FLG_MOVIMENTACAO NOT IN ('V','R') THEN ISNULL(QTD_PEDIDO,0) ELSE 0 END) + " + vbNewLine +
                    " SUM(CASE WHEN FLG_OPERACAO = 'A' AND FLG_MOVIMENTACAO = 'M' AND ISNULL(QTD_ESTOQUE_ANTERIOR,0) < ISNULL(QTD_ESTOQUE,0)  THEN ISNULL(QTD_ESTOQUE,0) - ISNULL(QTD_ESTOQUE_ANTERIOR,0) ELSE 0 END) AS QTD_ENTRADA, " + vbNewLine +
                    " SUM(CASE WHEN FLG_OPERACAO = 'S' AND FLG_MOVIMENTACAO NOT IN ('V','R') THEN ISNULL(QTD_PEDIDO,0) ELSE 0 END) + " + vbNewLine +
                    " SUM(CASE WHEN FLG_OPERACAO = 'A' AND FLG_MOVIMENTACAO = 'M' AND ISNULL(QTD_ESTOQUE_ANTERIOR,0) > ISNULL(QTD_ESTOQUE,0)  THEN ISNULL(QTD_ESTOQUE_ANTERIOR,0) - ISNULL(QTD_ESTOQUE,0) ELSE 0 END) AS QTD_SAIDA, " + vbNewLine +
                    " SUM(CASE WHEN FLG_MOVIMENTACAO = 'V' AND STS_ITEM_MOVIMENTACAO NOT IN ('C','D') AND ISNULL(V.STS_DEVOLUCAO,'X') <> 'D' AND ISNULL(FLG_TROCA,'') <> 'S' THEN ISNULL(QTD_PEDIDO,0) ELSE 0 END) AS QTD_VENDA, " + vbNewLine +
                    " SUM(CASE WHEN FLG_MOVIMENTACAO = 'V' AND STS_ITEM_MOVIMENTACAO = 'D' OR V.STS_DEVOLUCAO ='D' THEN ISNULL(QTD_PEDIDO,0) ELSE 0 END) AS QTD_VENDA_DEVOL, " + vbNewLine +
                    " SUM(CASE WHEN FLG_MOVIMENTACAO = 'V' AND IDE_SEQFIS < 0 AND ISNULL(FLG_TROCA,'') = 'S' THEN ISNULL(QTD_PEDIDO,0) * -1 ELSE 0 END) AS QTD_TROCA, " + vbNewLine +
                    " SUM(CASE WHEN FLG_MOVIMENTACAO = 'V' AND STS_ITEM_MOVIMENTACAO = 'C' THEN QTD_PEDIDO ELSE 0 END) AS QTD_VENDA_CANC, " + vbNewLine +
                    " SUM(CASE WHEN FLG_OPERACAO = 'E' AND FLG_MOVIMENTACAO = 'R'  THEN (ISNULL(QTD_PEDIDO,0) * ISNULL(QTD_EMBALAGEM,PE.QTA_EMBALAGEM)) ELSE 0 END) AS QTD_COMPRA, " + vbNewLine +
                    " ISNULL(PE.QTA_ESTOQUE,0) AS QTA_ESTOQUE " + vbNewLine +
                    " FROM TB_ITENS_MOVIMENTACAO I " + vbNewLine +
                    " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " + vbNewLine +
                    " PE.COD_LOJA = I.COD_LOJA AND " + vbNewLine +
                    " PE.COD_PRODUTO = I.COD_PRODUTO " + vbNewLine +
                    " LEFT OUTER JOIN TB_VENDAS V ON" + vbNewLine +
                    " V.NRO_VENDA = I.NRO_MOVIMENTACAO And" + vbNewLine +
                    " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO And " + vbNewLine +
                    " V.COD_LOJA = I.COD_LOJA " + vbNewLine +
                    " WHERE " + vbNewLine +
                    " I.COD_PRODUTO = '" & SqlTexto(sCodProd) & "' AND " + vbNewLine +
                    " I.COD_LOJA = '" & SqlTexto(sCodloja) & "' AND " + vbNewLine +
                    " I.DTA_MOVIMENTACAO >= '" & SqlTexto(sDtInicio) & "' AND " + vbNewLine +
                    " I.DTA_MOVIMENTACAO < = '" & SqlTexto(sDtFinal) & "' AND " + vbNewLine +
                    " I.FLG_MOVIMENTACAO NOT IN ('N') AND " + vbNewLine

            ' This is the same exclusion of midnight 'I' movements used in the daily branch.
            sSQL += " NOT (I.FLG_MOVIMENTACAO = 'I' AND CONVERT(VARCHAR,DTA_MOVIMENTACAO,108) = '00:00:00') "

            ' An empty lot adds no filter here either.
            If sNroLote <> String.Empty Then
                sSQL += " AND " + "ISNULL(I.NRO_LOTE,'') = '" & SqlTexto(sNroLote) & "' "
            End If

            ' Rows group by year and month and sort by year and month, so over a range spanning
            ' two years the months stay in chronological order.
            sSQL += " GROUP BY I.COD_PRODUTO,  " + vbNewLine +
                    "       substring(CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112),1,6), " + vbNewLine +
                    " 		 SUBSTRING(CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112),5,2),  " + vbNewLine +
                    " 		 ISNULL(PE.QTA_ESTOQUE,0) " + vbNewLine +
                    " ORDER BY SUBSTRING(CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112),1,6) " + vbNewLine
        End If

        ' Either branch's text is returned as built, with no empty-string fallback.
        Return sSQL
    End Function
    ''' <summary>
    ''' Searches active ('A') products in store sCodLoja, and DISTINCT collapses the duplicates the
    ''' joins can create. If bLote is set, sCodProduto is matched anywhere inside lot numbers.
    ''' Otherwise, if TestNumero accepts the trimmed text, the match is an exact code, or an
    ''' alternative code when bAlternativo is set. Otherwise it is a description prefix. bLote is a
    ''' String tested as a Boolean, so "True", "False" or numeric text is needed, and any other text
    ''' throws, which the Catch turns into an empty string.
    ''' </summary>
    Public Shared Function Produto(sCodProduto As String, sCodLoja As String, bAlternativo As Boolean, bLote As String) As String
        Dim sSQL As String
        Try
            ' TB_PRODUTO_ESTOQUE is left joined, but the WHERE below filters on its store and
            ' status. As a result, products with no stock row in this store drop out.
            sSQL = " SELECT  DISTINCT  TB_PRODUTO_BASICO.COD_PRODUTO, " + vbNewLine +
                    " TB_PRODUTO_BASICO.DSC_PRODUTO, " + vbNewLine +
                    " ISNULL(TB_PRODUTO_BASICO.DSC_TECNICO,'') AS DSC_TECNICO, " + vbNewLine +
                    " ISNULL(TB_PRODUTO_BASICO.COD_UNIDADE,'') AS COD_UNIDADE, " + vbNewLine +
                    " ISNULL(TB_PRODUTO_BASICO.COD_TIPO_PRODUTO,'') AS COD_TIPO_PRODUTO, " + vbNewLine +
                    " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA, 0) AS VALOR_VENDA, " + vbNewLine +
                    " TB_FABRICANTE.DSC_FANTASIA , " + vbNewLine +
                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE, 0) AS QTA_ESTOQUE, " + vbNewLine +
                    " ISNULL(TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO,'') AS DSC_LINHA_PRODUTO, " + vbNewLine +
                    " ISNULL(TB_ENDERECO_PRODUTO.DSC_ENDERECO_PRODUTO,'') AS DSC_ENDERECO_PRODUTO " + vbNewLine +
                    " FROM TB_PRODUTO_BASICO (NOLOCK)" + vbNewLine +
                    " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) ON " + vbNewLine +
                    " TB_PRODUTO_BASICO.COD_PRODUTO=TB_PRODUTO_ESTOQUE.COD_PRODUTO " + vbNewLine +
                    " LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) ON " + vbNewLine +
                    " TB_PRODUTO_BASICO.COD_FABRICANTE = TB_FABRICANTE.COD_FABRICANTE " + vbNewLine +
                    " LEFT OUTER JOIN TB_LINHA_PRODUTO (NOLOCK) ON " + vbNewLine +
                    " TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO " + vbNewLine +
                    " LEFT OUTER JOIN TB_ENDERECO_PRODUTO (NOLOCK) ON " + vbNewLine +
                    " TB_ENDERECO_PRODUTO.COD_ENDERECO_PRODUTO = TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO " + vbNewLine


            ' This join supplies TB_CODIGO_ALTERNATIVO for the exact alternative-code match
            ' further down. It is matched on the stock row's store.
            If bAlternativo Then
                sSQL += " LEFT OUTER JOIN TB_CODIGO_ALTERNATIVO" + vbNewLine +
                        " ON  TB_PRODUTO_BASICO.COD_PRODUTO = TB_CODIGO_ALTERNATIVO.COD_PRODUTO " + vbNewLine +
                        " AND  TB_PRODUTO_ESTOQUE.COD_LOJA = TB_CODIGO_ALTERNATIVO.COD_LOJA " + vbNewLine
            End If

            ' This join supplies NRO_LOTE for the lot search, covering every lot of the product in
            ' the stock row's store.
            If bLote Then
                sSQL += " LEFT OUTER JOIN TB_LOTE (NOLOCK) ON " + vbNewLine +
                        " TB_LOTE.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND " + vbNewLine +
                        " TB_LOTE.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO " + vbNewLine
            End If

            ' The trailing AND leaves exactly one search condition to be appended below to close
            ' the WHERE.
            sSQL += " WHERE " + vbNewLine +
                    " TB_PRODUTO_ESTOQUE.COD_LOJA ='" & SqlTexto(sCodLoja) & "' AND " + vbNewLine +
                    " TB_PRODUTO_ESTOQUE.STATUS_PRODUTO='A' AND" + vbNewLine

            If bLote Then
                ' Wildcards on both sides match the text anywhere in the lot number; for example
                ' "12" matches lot "A123".
                sSQL += " NRO_LOTE LIKE '%" & SqlTexto(Trim(sCodProduto)) & "%'"
            ElseIf Auxiliares.Publicas.objAUX.TestNumero(Trim(sCodProduto)) Then
                If bAlternativo Then
                    sSQL += " TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO = '" & SqlTexto(Trim(sCodProduto)) & "'"
                Else
                    sSQL += " TB_PRODUTO_BASICO.COD_PRODUTO = '" & SqlTexto(Trim(sCodProduto)) & "'"
                End If
            Else
                ' This is a prefix match only: "DIP" matches descriptions that start with DIP, not
                ' ones that merely contain it.
                sSQL += " DSC_PRODUTO LIKE '" & SqlTexto(Trim(sCodProduto)) & "%' "
            End If

            ' Results are listed alphabetically by description.
            sSQL += " ORDER BY DSC_PRODUTO "

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL
    End Function
    ''' <summary>
    ''' Appends one condition to sString, which is ByRef and changed in place, for each filled field
    ''' of strutura. Each test looks for "WHERE" at an index above 0 to choose between " AND" and "
    ''' WHERE". Starting from an empty string, the first clause begins with a space, so its WHERE
    ''' sits at index 1 and every later clause uses AND. The search is case-sensitive and also finds
    ''' WHERE inside spliced values.
    ''' </summary>
    Public Shared Sub RetornaSelecao(ByRef sString As String, strutura As PadraoSelecao)
        ' Both bounds start at 0, and the > 0 tests below treat 0 as no bound.
        Dim decestinicio, decestfinal As Decimal
        Try

            If strutura.sAtributo1 <> "" Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString += " AND TB_PRODUTO_BASICO.COD_ATRIBUTO_1 = '" & SqlTexto(strutura.sAtributo1) & "' "
                Else
                    sString += " WHERE TB_PRODUTO_BASICO.COD_ATRIBUTO_1 = '" & SqlTexto(strutura.sAtributo1) & "' "
                End If
            End If

            If strutura.sAtributo2 <> "" Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString += " AND TB_PRODUTO_BASICO.COD_ATRIBUTO_2 = '" & SqlTexto(strutura.sAtributo2) & "' "
                Else
                    sString += " WHERE TB_PRODUTO_BASICO.COD_ATRIBUTO_2 = '" & SqlTexto(strutura.sAtributo2) & "' "
                End If
            End If
            If strutura.sClassificacao <> "" Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString += " AND TB_PRODUTO_BASICO.COD_CLASSIFICACAO = '" & SqlTexto(strutura.sClassificacao) & "' "
                Else
                    sString += " WHERE TB_PRODUTO_BASICO.COD_CLASSIFICACAO = '" & SqlTexto(strutura.sClassificacao) & "' "
                End If

            End If
            If strutura.sCurvaqtd <> "" Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString += " AND TB_PRODUTO_ESTOQUE.CURVA_ABCQ = '" & SqlTexto(strutura.sCurvaqtd) & "' "
                Else
                    sString += " WHERE TB_PRODUTO_ESTOQUE.CURVA_ABCQ = '" & SqlTexto(strutura.sCurvaqtd) & "' "
                End If
            End If
            ' For this field and the two price-date fields, the text "0,00" counts as not set,
            ' just like an empty string.
            If strutura.sCurvavalor <> "" AndAlso strutura.sCurvavalor <> "0,00" Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString += " AND TB_PRODUTO_ESTOQUE.CURVA_ABCV = '" & SqlTexto(strutura.sCurvavalor) & "' "
                Else
                    sString += " WHERE TB_PRODUTO_ESTOQUE.CURVA_ABCV = '" & SqlTexto(strutura.sCurvavalor) & "' "
                End If
            End If
            ' DTA_ALTERACAO_VALOR is unqualified, so exactly one table in the receiving query must
            ' have that column.
            If strutura.sDataprecode <> "" AndAlso strutura.sDataprecode <> "0,00" Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString += " AND DTA_ALTERACAO_VALOR >= '" & SqlTexto(strutura.sDataprecode) & "' "
                Else
                    sString += " WHERE DTA_ALTERACAO_VALOR >= '" & SqlTexto(strutura.sDataprecode) & "' "
                End If
            End If
            If strutura.sDataprecoate <> "" AndAlso strutura.sDataprecoate <> "0,00" Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString += " AND DTA_ALTERACAO_VALOR <= '" & SqlTexto(strutura.sDataprecoate) & "' "
                Else
                    sString += " WHERE DTA_ALTERACAO_VALOR <= '" & SqlTexto(strutura.sDataprecoate) & "' "
                End If
            End If
            ' Text bounds compare under the column's collation. With a range from "B" to "C",
            ' descriptions starting with B are kept, but "CA" is excluded because "CA" sorts after
            ' "C".
            If strutura.sDescricaode <> "" Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString += " AND TB_PRODUTO_BASICO.DSC_PRODUTO >= '" & SqlTexto(strutura.sDescricaode) & "' "
                Else
                    sString += " WHERE TB_PRODUTO_BASICO.DSC_PRODUTO >= '" & SqlTexto(strutura.sDescricaode) & "' "
                End If
            End If
            If strutura.sDescricaoate <> "" Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString += " AND TB_PRODUTO_BASICO.DSC_PRODUTO <= '" & SqlTexto(strutura.sDescricaoate) & "' "
                Else
                    sString += " WHERE TB_PRODUTO_BASICO.DSC_PRODUTO <= '" & SqlTexto(strutura.sDescricaoate) & "' "
                End If
            End If
            If strutura.sEndereco <> "" Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString += " AND TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO = '" & SqlTexto(strutura.sEndereco) & "' "
                Else
                    sString += " WHERE TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO = '" & SqlTexto(strutura.sEndereco) & "' "
                End If
            End If
            ' Convert.ToDecimal uses the current culture, and non-numeric text throws, which sends
            ' control to the Catch. A zero or negative bound is ignored by the later tests.
            If strutura.sEstDe <> String.Empty Then
                decestinicio = Convert.ToDecimal(strutura.sEstDe)
            End If
            If strutura.sEstAte <> String.Empty Then
                decestfinal = Convert.ToDecimal(strutura.sEstAte)
            End If
            ' Decimal.ToString follows the current culture, so any comma becomes a dot; 12,5 is
            ' written as '12.5'. The value is quoted and compared with the stock quantity.
            If decestfinal > 0 Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString += " AND TB_PRODUTO_ESTOQUE.QTA_ESTOQUE <= '" & Replace(decestfinal.ToString(), ",", ".") & "' "
                Else
                    sString += " WHERE TB_PRODUTO_ESTOQUE.QTA_ESTOQUE <= '" & Replace(decestfinal.ToString(), ",", ".") & "' "
                End If
            End If
            If decestinicio > 0 Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString += " AND TB_PRODUTO_ESTOQUE.QTA_ESTOQUE >= '" & Replace(decestinicio.ToString(), ",", ".") & "' "
                Else
                    sString += " WHERE TB_PRODUTO_ESTOQUE.QTA_ESTOQUE >= '" & Replace(decestinicio.ToString(), ",", ".") & "' "
                End If
            End If
            If strutura.sGrupo <> "" Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString += " AND TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO = '" & SqlTexto(strutura.sGrupo) & "' "
                Else
                    sString += " WHERE TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO = '" & SqlTexto(strutura.sGrupo) & "' "
                End If
            End If
            If strutura.sKit <> "" Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString += " AND TB_PRODUTO_ESTOQUE.FLAG_KIT = '" & SqlTexto(strutura.sKit) & "' "
                Else
                    sString += " WHERE TB_PRODUTO_ESTOQUE.FLAG_KIT = '" & SqlTexto(strutura.sKit) & "' "
                End If
            End If
            If strutura.sLinha <> "" Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString += " AND TB_PRODUTO_BASICO.COD_LINHA_PRODUTO = '" & SqlTexto(strutura.sLinha) & "' "
                Else
                    sString += " WHERE TB_PRODUTO_BASICO.COD_LINHA_PRODUTO = '" & SqlTexto(strutura.sLinha) & "' "
                End If
            End If
            If strutura.sTipo <> "" Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString += " AND TB_PRODUTO_BASICO.COD_TIPO_PRODUTO = '" & SqlTexto(strutura.sTipo) & "' "
                Else
                    sString += " WHERE TB_PRODUTO_BASICO.COD_TIPO_PRODUTO = '" & SqlTexto(strutura.sTipo) & "' "
                End If
            End If
            If strutura.sFabricante <> "" Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString += " AND TB_PRODUTO_BASICO.COD_FABRICANTE = '" & SqlTexto(strutura.sFabricante) & "' "
                Else
                    sString += " WHERE TB_PRODUTO_BASICO.COD_FABRICANTE = '" & SqlTexto(strutura.sFabricante) & "' "
                End If
            End If
            ' Prices are written as bare numbers, unlike the quoted stock bounds. The comma-to-dot
            ' replacement gives, for example, 9.9 rather than 9,9.
            If strutura.dPrecode > 0 Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString += " AND TB_PRODUTO_ESTOQUE.VALOR_VENDA >= " & Replace(strutura.dPrecode.ToString, ",", ".").Replace(",", ".") & " "
                Else
                    sString += " WHERE TB_PRODUTO_ESTOQUE.VALOR_VENDA >= " & Replace(strutura.dPrecode.ToString, ",", ".").Replace(",", ".") & " "
                End If
            End If
            If strutura.dPrecoate > 0 Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString += " AND TB_PRODUTO_ESTOQUE.VALOR_VENDA <= " & Replace(strutura.dPrecoate.ToString, ",", ".").Replace(",", ".") & " "
                Else
                    sString += " WHERE TB_PRODUTO_ESTOQUE.VALOR_VENDA <= " & Replace(strutura.dPrecoate.ToString, ",", ".").Replace(",", ".") & " "
                End If
            End If

            ' DSC_DETALHE and, below, TB_PROMO_PRODUTO must be available in the FROM part of the
            ' query that receives these clauses.
            If strutura.sSubstancia <> "" Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString += " AND DSC_DETALHE = '" & SqlTexto(strutura.sSubstancia) & "' "
                Else
                    sString += " WHERE DSC_DETALHE = '" & SqlTexto(strutura.sSubstancia) & "' "
                End If
            End If
            ' The status value is trimmed before comparison, so " A " matches 'A'.
            If strutura.sStatus <> "" Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString += " AND TB_PRODUTO_ESTOQUE.STATUS_PRODUTO = '" & SqlTexto(Trim(strutura.sStatus)) & "' "
                Else
                    sString += " WHERE TB_PRODUTO_ESTOQUE.STATUS_PRODUTO = '" & SqlTexto(Trim(strutura.sStatus)) & "' "
                End If
            End If
            ' The promotion code is trimmed before comparison.
            If strutura.sCodPromo <> "" Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString += " AND TB_PROMO_PRODUTO.COD_PROMOCAO = '" & SqlTexto(Trim(strutura.sCodPromo)) & "' "
                Else
                    sString += " WHERE TB_PROMO_PRODUTO.COD_PROMOCAO = '" & SqlTexto(Trim(strutura.sCodPromo)) & "' "
                End If
            End If
        Catch ex As Exception
            ' On any exception sString becomes empty, discarding both the filters appended so far
            ' and any text the caller passed in.
            sString = String.Empty
        End Try
    End Sub

    Public Shared Function SelectProdHistorico(strSelecao As PadraoSelecao) As String
        Dim sSQL As String
        Dim sSelecao As String = String.Empty

        Try
            sSQL = " SELECT " + vbNewLine +
                    " TB_ITENS_MOVIMENTACAO.COD_PRODUTO," + vbNewLine +
                    " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO, 0) AS QTD_PEDIDO, " + vbNewLine +
                    " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_ESTOQUE, 0) AS QTD_ESTOQUE, " + vbNewLine +
                    " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_ESTOQUE_ANTERIOR, 0) AS QTD_ESTOQUE_ANTERIOR, " + vbNewLine +
                    " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO, " + vbNewLine +
                    " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO, " + vbNewLine +
                    " TB_ITENS_MOVIMENTACAO.FLG_OPERACAO, " + vbNewLine +
                    " TB_PRODUTO_BASICO.DSC_PRODUTO, " + vbNewLine +
                    " TB_FABRICANTE.DSC_FANTASIA, " + vbNewLine +
                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) AS QTA_ESTOQUE " + vbNewLine +
                    " FROM TB_ITENS_MOVIMENTACAO" + vbNewLine +
                    " LEFT OUTER JOIN TB_PRODUTO_BASICO ON " + vbNewLine +
                    " TB_PRODUTO_BASICO.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO " + vbNewLine +
                    " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " + vbNewLine +
                    " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO AND " + vbNewLine +
                    " TB_PRODUTO_ESTOQUE.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA " + vbNewLine +
                    " LEFT OUTER JOIN TB_OPERACAO_FISCAL ON " + vbNewLine +
                    " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " + vbNewLine +
                    " TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S' AND " + vbNewLine +
                    " TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " + vbNewLine +
                    " LEFT OUTER JOIN TB_FABRICANTE ON " + vbNewLine +
                    " TB_FABRICANTE.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE " + vbNewLine +
                    " LEFT OUTER JOIN TB_ENDERECO_PRODUTO ON " + vbNewLine +
                    " TB_ENDERECO_PRODUTO.COD_ENDERECO_PRODUTO = TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO " + vbNewLine

            ' sSelecao starts empty, so the first filter RetornaSelecao adds opens with WHERE.
            RetornaSelecao(sSelecao, strSelecao)


            sSQL += sSelecao
            ' The base query contains no WHERE, so "WHERE" appears only when some filter was set.
            ' With no filters the date conditions open the clause with WHERE; with a group filter
            ' set the text reads "WHERE TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO = 'x' AND" followed by
            ' the dates.
            If sSQL.IndexOf("WHERE") >= 0 Then
                sSQL += " AND " + vbNewLine
            Else
                sSQL &= " WHERE " + vbNewLine
            End If

            ' The day bounds run from 00:00:00 on the start date to 23:59:59 on the end date. The
            ' result is sorted by movement time, then by description.
            sSQL += " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO >= (@DTAINICIO +' 00:00:00') AND" + vbNewLine +
                " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO <= (@DTAFINAL +' 23:59:59') AND" + vbNewLine +
                " TB_ITENS_MOVIMENTACAO.COD_LOJA =@CODLOJA" + vbNewLine +
                " AND TB_ITENS_MOVIMENTACAO.FLG_OPERACAO<>'A'" + vbNewLine +
                " ORDER BY TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO, TB_PRODUTO_BASICO.DSC_PRODUTO" + vbNewLine

        Catch ex As Exception
            ' A failure while building, including one inside RetornaSelecao's filters, returns an
            ' empty string.
            sSQL = ""
        End Try

        Return sSQL
    End Function

End Class
