' Builds SQL Server T-SQL command text for store reports, inventory and title numbering, lot
' lookups, curve updates, payment listings, financial title settlement and invoice reads, and
' returns it as a string without running it. Each method builds its string on its own from its
' arguments. No state is shared, and the methods can be called in any order. Most values are
' written straight into quoted literals. SelecionaNfe and Nota_Venda instead leave named
' parameters (@CODLOJA, @DTAULTALTERACAO, @IDENOTA), which whoever runs the command must bind. On
' failure some methods return String.Empty, Mensal throws a new exception, and the rest have no
' handler.
Imports Auxiliares
Imports Almevik
Imports clseCommerce
Imports ImpressoraFiscal
Imports System.ServiceModel
Partial Public Class ClassCommand

    ''' <summary>
    ''' Returns a query for the next inventory number of one store: the highest NRO_INVENTARIO cast
    ''' to INT, plus one. With stored numbers 7 and 12 it yields 13. With no rows MAX is NULL,
    ''' ISNULL turns it into 0, and the result is 1. DATA carries the server's current time
    ''' alongside. Any stored value that is not integer text makes the CAST fail when the command
    ''' runs, not here.
    ''' </summary>
    Public Shared Function NroInventario(ByVal sCodLoja As String) As String
        Try


            Dim strCommand As String

            strCommand = " SELECT" & vbCrLf & _
                         " (ISNULL(MAX(CAST(NRO_INVENTARIO AS INT)),0)+1) AS NRO_INVENTARIO, " & vbCrLf & _
                         " GETDATE() AS DATA " & vbCrLf & _
                         " FROM TB_INVENTARIO (NOLOCK) " & vbCrLf & _
                         " WHERE" & vbCrLf & _
                         " COD_LOJA = '" & sCodLoja & "' "

            Return strCommand

        Catch ex As Exception

            ' The Try only covers string concatenation, so callers must treat an empty result as
            ' "no command" rather than send it.
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Lists every product stock row of one store with the quantity and net value sold between
    ''' sDtInicio (inclusive) and sDtFinal (exclusive). Rows are sorted by product line and then by
    ''' quantity sold descending, so within each line the best sellers come first and unsold items
    ''' come last.
    ''' </summary>
    Public Shared Function Produto(ByVal sLoja As String, ByVal sDtInicio As String, ByVal sDtFinal As String) As String

        Dim strCmd As String

        ' Both correlated subqueries tie to the outer row through PE.COD_LOJA and PE.COD_PRODUTO.
        ' They match sales to items on date, store and number, drop sales with status C or D and
        ' any sale marked as returned, and count only items flagged 'V'. They must keep identical
        ' filters so that quantity and value describe the same sales. A product with no qualifying
        ' sale gets 0 in both columns through ISNULL.
        strCmd = " SELECT " & vbCrLf & _
                " COD_LOJA, " & vbCrLf & _
                " ISNULL(COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbCrLf & _
                " PE.COD_PRODUTO, " & vbCrLf & _
                " ISNULL((SELECT SUM(QTD_PEDIDO) " & _
                " FROM TB_VENDAS V (NOLOCK) " & vbCrLf & _
                           " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I (NOLOCK) ON  " & vbCrLf & _
                           " I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND  " & vbCrLf & _
                           " I.COD_LOJA = V.COD_LOJA AND  " & vbCrLf & _
                           " I.NRO_MOVIMENTACAO = V.NRO_VENDA  " & vbCrLf & _
                           " WHERE " & _
                           " V.COD_LOJA = PE.COD_LOJA AND " & _
                           " V.STS_VENDA NOT IN ('C', 'D') AND " & _
                           " (V.STS_DEVOLUCAO IS NULL OR V.STS_DEVOLUCAO = '') AND " & _
                           " I.COD_PRODUTO = PE.COD_PRODUTO AND " & _
                           " I.FLG_MOVIMENTACAO = 'V' AND " & _
                           " I.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND " & _
                           " I.DTA_MOVIMENTACAO < '" & sDtFinal & "'),0) AS QTD_VENDIDO, " & vbCrLf & _
                " ISNULL((SELECT SUM(VLR_LIQUIDO) " & _
                " FROM TB_VENDAS V (NOLOCK) " & vbCrLf & _
                           " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I (NOLOCK) ON  " & vbCrLf & _
                           " I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND  " & vbCrLf & _
                           " I.COD_LOJA = V.COD_LOJA AND  " & vbCrLf & _
                           " I.NRO_MOVIMENTACAO = V.NRO_VENDA  " & vbCrLf & _
                           " WHERE " & _
                           " V.COD_LOJA = PE.COD_LOJA AND " & _
                           " V.STS_VENDA NOT IN ('C', 'D') AND " & _
                           " (V.STS_DEVOLUCAO IS NULL OR V.STS_DEVOLUCAO = '') AND " & _
                           " I.COD_PRODUTO = PE.COD_PRODUTO AND " & _
                           " I.FLG_MOVIMENTACAO = 'V' AND " & _
                           " I.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND " & _
                           " I.DTA_MOVIMENTACAO < '" & sDtFinal & "'),0) AS VLR_VENDIDO " & vbCrLf & _
                " FROM TB_PRODUTO_BASICO PB (NOLOCK) " & vbCrLf & _
                " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON " & vbCrLf & _
                " PE.COD_PRODUTO = PB.COD_PRODUTO " & vbCrLf & _
                " WHERE " & vbCrLf & _
                " PE.COD_LOJA = '" & sLoja & "' " & vbCrLf & _
                " GROUP BY COD_LOJA,COD_LINHA_PRODUTO, PE.COD_PRODUTO " & vbCrLf & _
                " ORDER BY COD_LINHA_PRODUTO ASC , QTD_VENDIDO DESC " & vbCrLf

        Return strCmd
    End Function

    ''' <summary>
    ''' Returns the lots of a product in a store, earliest due date first. The server decides at run
    ''' time whether sCodProd is a product code stocked in the store; if not, it is treated as an
    ''' alternative code and mapped to a product through TB_CODIGO_ALTERNATIVO. Lot number,
    ''' manufacture date and due date filter only when given. bDev False keeps only lots with
    ''' STATUS_LOTE 'A', while True admits every status. Both branches append the same optional
    ''' filters and must be changed together.
    ''' </summary>
    Public Shared Function Lote(ByVal sCodLoja As String, ByVal sCodProd As String, ByVal sNroLote As String, ByVal bDev As Boolean, ByVal sDtFab As String, ByVal sDtVenc As String) As String

        Dim strCommand As String

        Try

            ' Every text argument, including the optional filters, is replaced by the result of
            ' SqlTexto before the emptiness checks below and before it is spliced into the
            ' command.
            sCodLoja = SqlTexto(sCodLoja)
            sCodProd = SqlTexto(sCodProd)
            sNroLote = SqlTexto(sNroLote)
            sDtFab = SqlTexto(sDtFab)
            sDtVenc = SqlTexto(sDtVenc)

            ' One IF EXISTS command covers both code kinds, so the caller needs a single round
            ' trip and always reads one result set.
            strCommand = " IF EXISTS (SELECT COD_PRODUTO FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = '" & sCodLoja & "' AND COD_PRODUTO = '" & sCodProd & "') " & vbCrLf & _
                         " BEGIN " & vbCrLf

            strCommand = strCommand & " SELECT " & vbCrLf & _
                                      " NRO_LOTE, " & vbCrLf & _
                                      " COD_PRODUTO , " & vbCrLf & _
                                      " STATUS_LOTE, " & vbCrLf & _
                                      " ISNULL(QTA_LOTE,0) AS QTA_LOTE, " & vbCrLf & _
                                      " COD_LOJA, " & vbCrLf & _
                                      " DTA_VENCIMENTO, " & vbCrLf & _
                                      " DTA_FABRICACAO, " & vbCrLf & _
                                      " DTA_ULT_ALTERACAO, " & vbCrLf & _
                                      " NRO_MOVIMENTACAO, " & vbCrLf & _
                                      " DTA_MOVIMENTACAO, " & vbCrLf & _
                                      " QTA_ENTRADA " & vbCrLf & _
                                      " FROM TB_LOTE (NOLOCK) " & vbCrLf & _
                                      " WHERE " & vbCrLf & _
                                      " COD_PRODUTO = '" & sCodProd & "' AND " & vbCrLf & _
                                      " COD_LOJA = '" & sCodLoja & "' " & vbCrLf

            ' An empty value skips that filter. VB string comparison treats Nothing as equal to
            ' String.Empty, so Nothing also skips it.
            If sNroLote <> String.Empty Then
                strCommand = strCommand & " AND NRO_LOTE = '" & sNroLote & "' "
            End If

            If sDtFab <> String.Empty Then
                strCommand = strCommand & " AND DTA_FABRICACAO = '" & sDtFab & "' "
            End If

            If sDtVenc <> String.Empty Then
                strCommand = strCommand & " AND DTA_VENCIMENTO = '" & sDtVenc & "' "
            End If

            ' In this branch bDev True means lots of any status are returned.
            If Not bDev Then
                strCommand = strCommand & " AND STATUS_LOTE  = 'A' " & vbCrLf
            End If

            ' ORDER BY has to come after every optional filter and before the END that closes this
            ' BEGIN block.
            strCommand = strCommand & " ORDER BY DTA_VENCIMENTO "

            strCommand = strCommand & " END " & vbCrLf & _
                                      " ELSE " & vbCrLf & _
                                      " BEGIN " & vbCrLf

            ' The alternative-code branch. TOP 1 has no ORDER BY, so if one alternative code maps
            ' to several products, any one of them may be chosen. If none matches, the subquery is
            ' NULL, the comparison fails, and the result set is empty.
            strCommand = strCommand & " SELECT " & vbCrLf & _
                                      " NRO_LOTE, " & vbCrLf & _
                                      " COD_PRODUTO , " & vbCrLf & _
                                      " STATUS_LOTE, " & vbCrLf & _
                                      " ISNULL(QTA_LOTE,0) AS QTA_LOTE, " & vbCrLf & _
                                      " COD_LOJA, " & vbCrLf & _
                                      " DTA_VENCIMENTO, " & vbCrLf & _
                                      " DTA_FABRICACAO, " & vbCrLf & _
                                      " DTA_ULT_ALTERACAO, " & vbCrLf & _
                                      " NRO_MOVIMENTACAO, " & vbCrLf & _
                                      " DTA_MOVIMENTACAO, " & vbCrLf & _
                                      " QTA_ENTRADA " & vbCrLf & _
                                      " FROM TB_LOTE (NOLOCK) " & vbCrLf & _
                                      " WHERE " & vbCrLf & _
                                      " COD_PRODUTO = (SELECT TOP 1 COD_PRODUTO FROM TB_CODIGO_ALTERNATIVO WHERE COD_ALTERNATIVO = '" & sCodProd & "' AND COD_LOJA = '" & sCodLoja & "') AND " & vbCrLf & _
                                      " COD_LOJA = '" & sCodLoja & "' " & vbCrLf

            If sNroLote <> String.Empty Then
                strCommand = strCommand & " AND NRO_LOTE = '" & sNroLote & "' "
            End If

            If sDtFab <> String.Empty Then
                strCommand = strCommand & " AND DTA_FABRICACAO = '" & sDtFab & "' "
            End If

            If sDtVenc <> String.Empty Then
                strCommand = strCommand & " AND DTA_VENCIMENTO = '" & sDtVenc & "' "
            End If

            If Not bDev Then
                strCommand = strCommand & " AND STATUS_LOTE  = 'A' " & vbCrLf
            End If

            strCommand = strCommand & " ORDER BY DTA_VENCIMENTO "

            strCommand = strCommand & " END " & vbCrLf

        Catch ex As Exception
            ' Any failure while building the text leaves an empty command for the caller.
            strCommand = String.Empty
        End Try

        Return strCommand

    End Function

    ''' <summary>
    ''' Writes the four curve and rank values onto the product's stock row in one store, as quoted
    ''' text. IF EXISTS makes the command do nothing when the product is not stocked there; no row
    ''' is ever inserted.
    ''' </summary>
    Public Shared Function Mensal(ByVal sCodLoja As String, ByVal sCodProduto As String, ByVal sAbcq As String, ByVal sAbcv As String, ByVal sRankq As String, ByVal sRankv As String) As String
        Try

            Dim strCmd As String

            strCmd = " IF EXISTS (SELECT COD_PRODUTO FROM TB_PRODUTO_ESTOQUE (NOLOCK) " & _
                     " WHERE " & _
                     " COD_PRODUTO = '" & sCodProduto & "' AND " & _
                     " COD_LOJA = '" & sCodLoja & "') " & vbCrLf & _
                     " BEGIN " & vbCrLf & _
                     "       UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
                     "       CURVA_ABCQ = '" & sAbcq & "', " & vbCrLf & _
                     "       CURVA_ABCV = '" & sAbcv & "', " & vbCrLf & _
                     "       CURVA_RANKQ = '" & sRankq & "', " & vbCrLf & _
                     "       CURVA_RANKV = '" & sRankv & "' " & vbCrLf & _
                     "       WHERE " & vbCrLf & _
                     "       COD_PRODUTO = '" & sCodProduto & "' AND " & vbCrLf & _
                     "       COD_LOJA = '" & sCodLoja & "' " & vbCrLf & _
                     " END " & vbCrLf

            Return strCmd
        Catch ex As Exception
            ' Rethrows as a new exception whose message starts with "Erro Mensal" followed by the
            ' original message.
            Throw New Exception("Erro Mensal" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the highest numeric title number for a related code in a store, or 0 when none
    ''' qualifies. Only values that ISNUMERIC accepts and that contain no comma or period reach the
    ''' BIGINT conversion. For example, from "15", "A3" and "7.0" only "15" counts, because "A3"
    ''' fails ISNUMERIC and "7.0" contains a period, so the result is 15.
    ''' </summary>
    Public Shared Function PegaTitulo(ByVal sCodloja As String, ByVal sCodRelacionado As String) As String
        Try
            Dim strCommand As String

            strCommand = " SELECT ISNULL(MAX(CONVERT(BIGINT,NRO_TITULO_FINANCEIRO)), 0) AS NRO_TITULO_FINANCEIRO " & _
                  " FROM TB_TITULO_FINANCEIRO (NOLOCK) " & _
                  " WHERE " & _
                  " COD_RELACIONADO = '" & sCodRelacionado & "' AND " & _
                  " COD_LOJA = '" & sCodloja & "' AND " & _
                  " ISNUMERIC(NRO_TITULO_FINANCEIRO) = 1 AND " & vbCrLf & _
                  " CHARINDEX(',',NRO_TITULO_FINANCEIRO,1) = 0 AND " & vbCrLf & _
                  " CHARINDEX('.',NRO_TITULO_FINANCEIRO,1) = 0 "


            Return strCommand

        Catch ex As Exception
            ' As in the other builders, an exception while building the text gives back an empty
            ' string.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Summarises sales by product line for one store over the half-open range from sDtInicio to
    ''' sDtFinal. The outer rows come only from active stock products of the store and are grouped
    ''' to one row per line. A NULL line becomes '', and a line without a description is labelled
    ''' 'INDETERMINADA', which is also the sort key.
    ''' </summary>
    Public Shared Function Linha(ByVal sLoja As String, ByVal sDtInicio As String, ByVal sDtFinal As String) As String

        Dim strCmd As String

        ' Each subquery counts items of every product in TB_PRODUTO_BASICO whose line matches the
        ' outer line, compared with ISNULL on both sides. That way products with no line are
        ' summed together under ''. Sales with status C or D and returned sales are excluded, as
        ' in Produto.
        strCmd = " SELECT " & vbCrLf & _
                " ISNULL(PB.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbCrLf & _
                " ISNULL(LP.DSC_LINHA_PRODUTO,'INDETERMINADA') AS DSC_LINHA_PRODUTO, " & vbCrLf & _
                " ISNULL((SELECT SUM(QTD_PEDIDO)  " & vbCrLf & _
                " 		FROM TB_VENDAS V  (NOLOCK) " & vbCrLf & _
                           " 		LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I (NOLOCK) ON " & vbCrLf & _
                           " 		I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbCrLf & _
                           " 		I.COD_LOJA = V.COD_LOJA AND " & vbCrLf & _
                           " 		I.NRO_MOVIMENTACAO = V.NRO_VENDA " & vbCrLf & _
                           " 		WHERE  " & vbCrLf & _
                           " 		I.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND  " & vbCrLf & _
                           " 		I.DTA_MOVIMENTACAO < '" & sDtFinal & "' AND  " & vbCrLf & _
                           " 		I.FLG_MOVIMENTACAO = 'V' AND  " & vbCrLf & _
                           " 		I.COD_LOJA = '" & sLoja & "' AND  " & vbCrLf & _
                           " 		V.STS_VENDA NOT IN ('C','D') AND " & vbCrLf & _
                           " 		(V.STS_DEVOLUCAO IS NULL OR V.STS_DEVOLUCAO = '') AND " & vbCrLf & _
                           " 		I.COD_PRODUTO IN (SELECT COD_PRODUTO  " & vbCrLf & _
                           " 					    FROM TB_PRODUTO_BASICO (NOLOCK) " & vbCrLf & _
                           " 						WHERE  " & vbCrLf & _
                           " 						ISNULL(COD_LINHA_PRODUTO,'') = ISNULL(PB.COD_LINHA_PRODUTO,''))),0) AS QTD_VENDIDO, " & vbCrLf & _
                " ISNULL((SELECT SUM(VLR_LIQUIDO)  " & vbCrLf & _
                " 		FROM TB_VENDAS V  (NOLOCK) " & vbCrLf & _
                           " 		LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I (NOLOCK) ON " & vbCrLf & _
                           " 		I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbCrLf & _
                           " 		I.COD_LOJA = V.COD_LOJA AND " & vbCrLf & _
                           " 		I.NRO_MOVIMENTACAO = V.NRO_VENDA " & vbCrLf & _
                           " 		WHERE  " & vbCrLf & _
                           " 		I.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND  " & vbCrLf & _
                           " 		I.DTA_MOVIMENTACAO < '" & sDtFinal & "' AND  " & vbCrLf & _
                           " 		I.FLG_MOVIMENTACAO = 'V' AND  " & vbCrLf & _
                           " 		I.COD_LOJA = '" & sLoja & "' AND  " & vbCrLf & _
                           " 		(V.STS_DEVOLUCAO IS NULL OR V.STS_DEVOLUCAO = '') AND " & vbCrLf & _
                           " 		V.STS_VENDA NOT IN ('C','D') AND " & vbCrLf & _
                           " 		I.COD_PRODUTO IN (SELECT COD_PRODUTO  " & vbCrLf & _
                           " 					      FROM TB_PRODUTO_BASICO (NOLOCK) " & vbCrLf & _
                           " 						  WHERE  " & vbCrLf & _
                           " 						  ISNULL(COD_LINHA_PRODUTO,'') = ISNULL(PB.COD_LINHA_PRODUTO,''))),0) AS VLR_VENDIDO " & vbCrLf & _
                " FROM TB_PRODUTO_BASICO PB (NOLOCK) " & vbCrLf & _
                " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON " & vbCrLf & _
                " PE.COD_PRODUTO = PB.COD_PRODUTO " & vbCrLf & _
                " LEFT OUTER JOIN TB_LINHA_PRODUTO LP (NOLOCK) ON " & vbCrLf & _
                " LP.COD_LINHA_PRODUTO = PB.COD_LINHA_PRODUTO " & vbCrLf & _
                " WHERE " & vbCrLf & _
                " PE.STATUS_PRODUTO = 'A' AND " & vbCrLf & _
                " PE.COD_LOJA = '" & sLoja & "' " & vbCrLf & _
                " GROUP BY ISNULL(PB.COD_LINHA_PRODUTO,''), ISNULL(LP.DSC_LINHA_PRODUTO,'INDETERMINADA') " & vbCrLf & _
                " ORDER BY ISNULL(LP.DSC_LINHA_PRODUTO,'INDETERMINADA') " & vbCrLf

        Return strCmd
    End Function
    ''' <summary>
    ''' Has no As clause, so the declared return type is Object although the value built is a
    ''' String. Finds the client's responsible user and that user's commission-group percentage for
    ''' the given store and product line. Because the WHERE tests G columns, no row is returned when
    ''' the group has no entry for that store and line. ISNULL gives 0 only when a matching entry
    ''' holds a NULL percentage.
    ''' </summary>
    Public Shared Function Responsavel(ByVal sCodloja As String, ByVal sCodcliente As String, ByVal sCodLinha As String)
        Dim strCommand As String

        strCommand = " SELECT " & vbCrLf & _
                     " C.COD_RESPONSAVEL, " & vbCrLf & _
                     " ISNULL(G.VL_PERC_COMISSAO,0) AS VL_PERC_COMISSAO " & vbCrLf & _
                     " FROM TB_CLIENTE C (NOLOCK) " & vbCrLf & _
                     " LEFT OUTER JOIN TB_USUARIO_SISTEMA U (NOLOCK) ON " & vbCrLf & _
                     " U.COD_USUARIO_SISTEMA = C.COD_RESPONSAVEL " & vbCrLf & _
                     " LEFT OUTER JOIN TB_GRUPO_COMISSAO_LINHA G (NOLOCK) ON " & vbCrLf & _
                     " G.COD_GRUPO_COMISSAO = U.COD_GRUPO_COMISSAO " & vbCrLf & _
                     " WHERE " & vbCrLf & _
                     " C.COD_CLIENTE = '" & sCodcliente & "' AND  " & vbCrLf & _
                     " G.COD_LOJA = '" & sCodloja & "' AND  " & vbCrLf & _
                     " G.COD_LINHA_PRODUTO = '" & sCodLinha & "' " & vbCrLf


        Return strCommand
    End Function

    ''' <summary>
    ''' Lists one store's payments between the two bounds, both inclusive, unlike the half-open
    ''' ranges of Produto and Linha. The movement time comes back as text built from style 103
    ''' (dd/mm/yyyy) and style 108 (hh:mi:ss) joined by a space. The payment type is the payment
    ''' method's COD_WEB, or 'PR' when no method matches or the code is NULL.
    ''' </summary>
    Public Shared Function Pagamento(ByVal sdtInicio As String, ByVal sDtFinal As String, ByVal sCodLoja As String) As String

        Dim strCommand As String

        strCommand = " SELECT " & vbCrLf & _
                     " NRO_PAGAMENTO, " & vbCrLf & _
                     " CONVERT(VARCHAR,DTA_HRA_MOVIMENTACAO,103) + ' ' + CONVERT(VARCHAR,DTA_HRA_MOVIMENTACAO,108) AS DTA_HRA_MOVIMENTACAO, " & vbCrLf & _
                     " COD_LOJA, " & vbCrLf & _
                     " ISNULL(COD_WEB,'PR') AS COD_TIPO_PAGAMENTO, " & vbCrLf & _
                     " VLR_PAGAMENTO " & vbCrLf & _
                     " FROM TB_PAGAMENTOS P (NOLOCK) " & vbCrLf & _
                     " LEFT OUTER JOIN TB_MEIOS_PAGTO PM (NOLOCK) ON " & vbCrLf & _
                     " PM.COD_MEIO_PAGTO = P.COD_MEIO_PAGAMENTO " & vbCrLf & _
                     " WHERE " & vbCrLf & _
                     " COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf & _
                     " DTA_HRA_MOVIMENTACAO >= '" & sdtInicio & "' AND " & vbCrLf & _
                     " DTA_HRA_MOVIMENTACAO <= '" & sDtFinal & "' " & vbCrLf

        Return strCommand

    End Function

    ''' <summary>
    ''' Builds an upsert for a financial title keyed by number, flag and related code. The IF EXISTS
    ''' test does not include COD_LOJA, so a matching title in any store takes the update path.
    ''' </summary>
    Public Shared Function Quitacao(ByVal strTit As ClassEstrutura.TB_TITULO_FINANCEIRO) As String

        Dim strCommand As String

        Try


            ' The text fields are replaced by SqlTexto results on the parameter before any of them
            ' is spliced in. The decimal fields are written separately.
            strTit.sNRO_TITULO_FINANCEIRO = SqlTexto(strTit.sNRO_TITULO_FINANCEIRO)
            strTit.sFLG_TITULO_FINANCEIRO = SqlTexto(strTit.sFLG_TITULO_FINANCEIRO)
            strTit.sCOD_RELACIONADO = SqlTexto(strTit.sCOD_RELACIONADO)
            strTit.sDTA_PAGAMENTO = SqlTexto(strTit.sDTA_PAGAMENTO)
            strTit.sSTS_TITULO_FINANCEIRO = SqlTexto(strTit.sSTS_TITULO_FINANCEIRO)
            strTit.sDSC_OBSERVACAO = SqlTexto(strTit.sDSC_OBSERVACAO)
            strTit.sCOD_LOJA = SqlTexto(strTit.sCOD_LOJA)

            strCommand = " IF EXISTS(SELECT NRO_TITULO_FINANCEIRO FROM TB_TITULO_FINANCEIRO (NOLOCK) " & vbCrLf & _
                         " WHERE " & vbCrLf & _
                         " NRO_TITULO_FINANCEIRO = '" & strTit.sNRO_TITULO_FINANCEIRO & "' AND " & vbCrLf & _
                         " FLG_TITULO_FINANCEIRO = '" & strTit.sFLG_TITULO_FINANCEIRO & "' AND " & vbCrLf & _
                         " COD_RELACIONADO = '" & strTit.sCOD_RELACIONADO & "') " & vbCrLf & _
                         " BEGIN " & vbCrLf

            ' The update path overwrites the payment date, status, observation, amount paid and
            ' discount. Title value, increment, interest and title date keep their stored values.
            strCommand = strCommand & " UPDATE TB_TITULO_FINANCEIRO SET " & vbCrLf & _
                                      " DTA_PAGAMENTO = '" & strTit.sDTA_PAGAMENTO & "', " & vbCrLf & _
                                      " STS_TITULO_FINANCEIRO = '" & strTit.sSTS_TITULO_FINANCEIRO & "', " & vbCrLf & _
                                      " DSC_OBSERVACAO = '" & strTit.sDSC_OBSERVACAO & "', " & vbCrLf & _
                                      " VLR_PAGAMENTO = " & strTit.dVLR_PAGAMENTO.ToString.Replace(",", ".") & "," & vbCrLf & _
                                      " VLR_DESCONTO = " & strTit.dVLR_DESCONTO.ToString.Replace(",", ".") & "" & vbCrLf & _
                                      " WHERE " & vbCrLf & _
                                      " NRO_TITULO_FINANCEIRO = '" & strTit.sNRO_TITULO_FINANCEIRO & "' AND " & vbCrLf & _
                                      " FLG_TITULO_FINANCEIRO = '" & strTit.sFLG_TITULO_FINANCEIRO & "' AND " & vbCrLf & _
                                      " COD_RELACIONADO = '" & strTit.sCOD_RELACIONADO & "' " & vbCrLf

            strCommand = strCommand & " END " & vbCrLf

            strCommand = strCommand & " ELSE " & vbCrLf & _
                                      " BEGIN " & vbCrLf


            ' The insert path stamps DTA_TITULO_FINANCEIRO with the server's current date, stores
            ' the paid amount as both VLR_PAGAMENTO and VLR_TITULO, appends " ** " to the
            ' observation and sets NRO_PARCELA_ATUAL to 0. The value list must stay in the same
            ' order as the column list above it.
            strCommand = strCommand & " INSERT INTO TB_TITULO_FINANCEIRO( " & vbCrLf & _
                                      " COD_LOJA, " & vbCrLf & _
                                      " DTA_TITULO_FINANCEIRO, " & vbCrLf & _
                                      " DTA_PAGAMENTO , " & vbCrLf & _
                                      " NRO_TITULO_FINANCEIRO, " & vbCrLf & _
                                      " FLG_TITULO_FINANCEIRO, " & vbCrLf & _
                                      " COD_RELACIONADO, " & vbCrLf & _
                                      " STS_TITULO_FINANCEIRO, " & vbCrLf & _
                                      " DSC_OBSERVACAO, " & vbCrLf & _
                                      " VLR_PAGAMENTO, " & vbCrLf & _
                                      " VLR_TITULO, " & vbCrLf & _
                                      " VLR_DESCONTO, " & vbCrLf & _
                                      " VLR_ACRESCIMO, " & vbCrLf & _
                                      " VLR_JUROS, " & vbCrLf & _
                                      " NRO_PARCELA_ATUAL) " & vbCrLf & _
                                      " VALUES( " & vbCrLf & _
                                      "'" & strTit.sCOD_LOJA & "', " & vbCrLf & _
                                      "GETDATE(), " & vbCrLf & _
                                      "'" & strTit.sDTA_PAGAMENTO & "', " & vbCrLf & _
                                      "'" & strTit.sNRO_TITULO_FINANCEIRO & "', " & vbCrLf & _
                                      "'" & strTit.sFLG_TITULO_FINANCEIRO & "', " & vbCrLf & _
                                      "'" & strTit.sCOD_RELACIONADO & "' ," & vbCrLf & _
                                      "'" & strTit.sSTS_TITULO_FINANCEIRO & "', " & vbCrLf & _
                                      "'" & strTit.sDSC_OBSERVACAO & " ** ', " & strTit.dVLR_PAGAMENTO.ToString.Replace(",", ".") & ", " & vbCrLf & _
                                       strTit.dVLR_PAGAMENTO.ToString.Replace(",", ".") & ", " & vbCrLf & _
                                       strTit.dVLR_DESCONTO.ToString.Replace(",", ".") & ", " & vbCrLf & _
                                       strTit.dVLR_ACRESCIMO.ToString.Replace(",", ".") & ", " & vbCrLf & _
                                       strTit.dVLR_JUROS.ToString.Replace(",", ".") & ", " & vbCrLf & _
                                  "0) " & vbCrLf

            strCommand = strCommand & " END " & vbCrLf


            Return strCommand

        Catch ex As Exception
            ' A failure anywhere in building, including in SqlTexto, returns an empty string
            ' instead of a partial command.
            Return String.Empty
        End Try

    End Function


    Public Shared Function SelecionaNfe(ByVal bData As Boolean) As String
        Dim strCmd As String

        strCmd = " SELECT " & vbCrLf & _
                 " NRO_NFE, " & vbCrLf & _
                 " COD_LOJA, " & vbCrLf & _
                 " STS_NFE, " & vbCrLf & _
                 " NRO_SERIE, " & vbCrLf & _
                 " NRO_MODELO, " & vbCrLf & _
                 " COD_USUARIO_SISTEMA, " & vbCrLf & _
                 " DTA_ULT_ALTERACAO " & vbCrLf & _
                 " FROM TB_NFE (NOLOCK) " & vbCrLf & _
                 " WHERE " & vbCrLf & _
                 " COD_LOJA = @CODLOJA AND " & vbCrLf & _
                 " STS_NFE IN('Q','C') " & vbCrLf

        If bData Then
            strCmd = strCmd & " AND DTA_ULT_ALTERACAO >= @DTAULTALTERACAO " & vbCrLf
        End If

        Return strCmd

    End Function

    ''' <summary>
    ''' Returns the lot number and the lot's dates recorded on one movement item, found by product,
    ''' movement number, store, fiscal sequence and movement date together. The integer sequence is
    ''' written unquoted, and the text keys pass through SqlTexto first.
    ''' </summary>
    Public Shared Function PegaLote(ByVal sCodProduto As String, ByVal sNroMovimentaca As String, ByVal sCodloja As String, ByVal iDeseqfis As Integer, ByVal sDtMovimentacao As String) As String
        Try


            Dim strCommand As String

            sCodProduto = SqlTexto(sCodProduto)
            sNroMovimentaca = SqlTexto(sNroMovimentaca)
            sCodloja = SqlTexto(sCodloja)
            sDtMovimentacao = SqlTexto(sDtMovimentacao)

            strCommand = " SELECT " & vbCrLf & _
                         " I.NRO_LOTE, " & vbCrLf & _
                         " I.DTA_VENCIMENTO, " & vbCrLf & _
                         " I.DTA_FABRICACAO " & vbCrLf & _
                         " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) I " & vbCrLf & _
                         " WHERE " & _
                         " I.COD_PRODUTO = '" & sCodProduto & "' AND " & vbCrLf & _
                         " I.NRO_MOVIMENTACAO = '" & sNroMovimentaca & "' AND " & vbCrLf & _
                         " I.COD_LOJA = '" & sCodloja & "' AND " & vbCrLf & _
                         " I.IDE_SEQFIS = " & iDeseqfis & " AND " & _
                         " I.DTA_MOVIMENTACAO = '" & sDtMovimentacao & "'"

            Return strCommand

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Exports the active products of one store with line, attribute and maker descriptions, stock,
    ''' prices and the promotional price.
    ''' </summary>
    Public Shared Function Produto_Integracao(ByVal sLoja As String, ByVal sDtInicio As String, ByVal sDtFinal As String) As String

        Dim strCmd As String

        ' A negative stock becomes 0, so -3 is exported as 0, and missing prices become 0. The
        ' promotion join picks, per product, the promotion with the lowest VLR_FINAL among those
        ' for this store or flagged FLAG_SHARE 'M' whose validity covers the store's
        ' DTA_FATURAMENTO. Promotion dates come only from promotions with FLAG_IDENTIFICA 'S', so
        ' for other promotions VLR_FINAL is filled while DTA_INIVAL and DTA_FIMVAL are NULL.
        strCmd = " SELECT" & vbCrLf & _
                 " PB.COD_PRODUTO," & vbCrLf & _
                 " PB.DSC_PRODUTO," & vbCrLf & _
                 " PB.DSC_TECNICO," & vbCrLf & _
                 " PB.COD_LINHA_PRODUTO," & vbCrLf & _
                 " L.DSC_LINHA_PRODUTO," & vbCrLf & _
                 " PB.COD_ATRIBUTO_1," & vbCrLf & _
                 " A.DSC_ATRIBUTO_1," & vbCrLf & _
                 " (CASE WHEN ISNULL(PE.QTA_ESTOQUE,0) < 0 THEN 0 ELSE ISNULL(PE.QTA_ESTOQUE,0) END) AS QTA_ESTOQUE," & vbCrLf & _
                 " ISNULL(PE.VALOR_COMPRA,0) AS VALOR_COMPRA," & vbCrLf & _
                 " ISNULL(PE.VALOR_VENDA,0) AS VALOR_VENDA," & vbCrLf & _
                 " PE.STATUS_PRODUTO," & vbCrLf & _
                 " ISNULL(PP.VLR_FINAL,0) AS VLR_FINAL," & vbCrLf & _
                 " P.DTA_FIMVAL," & vbCrLf & _
                 " P.DTA_INIVAL," & vbCrLf & _
                 " F.COD_FABRICANTE, " & vbCrLf & _
                 " F.DSC_FANTASIA " & vbCrLf & _
                 " FROM TB_PRODUTO_BASICO PB (NOLOCK) " & vbCrLf & _
                 " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON" & vbCrLf & _
                 " PE.COD_PRODUTO = PB.COD_PRODUTO" & vbCrLf & _
                 " LEFT OUTER JOIN TB_EMPRESAS E (NOLOCK) ON" & vbCrLf & _
                 " E.COD_LOJA = PE.COD_LOJA" & vbCrLf & _
                 " LEFT OUTER JOIN TB_LINHA_PRODUTO L (NOLOCK) ON" & vbCrLf & _
                 " L.COD_LINHA_PRODUTO = PB.COD_LINHA_PRODUTO" & vbCrLf & _
                 " LEFT OUTER JOIN TB_ATRIBUTO_1 A (NOLOCK) ON" & vbCrLf & _
                 " A.COD_ATRIBUTO_1 = PB.COD_ATRIBUTO_1" & vbCrLf & _
                 " LEFT OUTER JOIN TB_PROMO_PRODUTO PP (NOLOCK) ON " & vbCrLf & _
                 " PP.COD_PRODUTO = PB.COD_PRODUTO AND " & vbCrLf & _
                 " PP.COD_PROMOCAO = (SELECT TOP 1 TB_PROMO_PRODUTO.COD_PROMOCAO FROM TB_PROMO_PRODUTO (NOLOCK) " & vbCrLf & _
                 " 											 LEFT OUTER JOIN TB_PROMOCAO (NOLOCK) ON " & vbCrLf & _
                 " 											 TB_PROMOCAO.COD_PROMOCAO = TB_PROMO_PRODUTO.COD_PROMOCAO " & vbCrLf & _
                 " 											 LEFT OUTER JOIN TB_PROMO_LOJA (NOLOCK) ON " & vbCrLf & _
                 " 											 TB_PROMO_LOJA.COD_PROMOCAO = TB_PROMO_PRODUTO.COD_PROMOCAO   " & vbCrLf & _
                 " 											 WHERE   " & vbCrLf & _
                 " 											 (TB_PROMO_LOJA.COD_LOJA = PE.COD_LOJA OR TB_PROMOCAO.FLAG_SHARE = 'M') AND " & vbCrLf & _
                 " 											 COD_PRODUTO = PE.COD_PRODUTO  AND " & vbCrLf & _
                 " 											 TB_PROMOCAO.DTA_INIVAL <= E.DTA_FATURAMENTO AND " & vbCrLf & _
                 " 											 TB_PROMOCAO.DTA_FIMVAL >= E.DTA_FATURAMENTO " & vbCrLf & _
                 " 											 ORDER BY VLR_FINAL)  " & vbCrLf & _
                 " LEFT OUTER JOIN TB_PROMO_LOJA PL (NOLOCK) ON " & vbCrLf & _
                 " PL.COD_LOJA = PE.COD_LOJA AND " & vbCrLf & _
                 " PL.COD_PROMOCAO = PP.COD_PROMOCAO " & vbCrLf & _
                 " LEFT OUTER JOIN TB_PROMOCAO P (NOLOCK) ON " & vbCrLf & _
                 " P.COD_PROMOCAO = PP.COD_PROMOCAO AND " & vbCrLf & _
                 " P.FLAG_IDENTIFICA = 'S' " & vbCrLf & _
                 " LEFT OUTER JOIN TB_FABRICANTE F (NOLOCK) ON " & vbCrLf & _
                 " F.COD_FABRICANTE = PB.COD_FABRICANTE " & vbCrLf & _
                 " WHERE" & vbCrLf & _
                 " PE.COD_LOJA = '" & sLoja & "' AND" & vbCrLf & _
                 " PE.STATUS_PRODUTO = 'A'" & vbCrLf

        ' An empty start or end date drops that bound, and with both empty the whole active
        ' catalogue is exported. Each bound accepts a change on either the basic or the stock row.
        ' So a product whose basic row changed after the start and whose stock row changed before
        ' the end passes both bounds, even if neither change lies in the window.
        If sDtInicio <> String.Empty Then
            strCmd = strCmd & " AND (PB.DTA_ULT_ALTERACAO >= '" & sDtInicio & "' OR " & _
                      " PE.DTA_ULT_ALTERACAO >= '" & sDtInicio & "') "
        End If

        If sDtFinal <> String.Empty Then
            strCmd = strCmd & " AND (PB.DTA_ULT_ALTERACAO <= '" & sDtFinal & "' OR " & _
                      " PE.DTA_ULT_ALTERACAO <= '" & sDtFinal & "') "
        End If

        ' Sorting by description is appended last, after the optional date bounds.
        strCmd = strCmd & " ORDER BY PB.DSC_PRODUTO" & vbCrLf

        Return strCmd
    End Function

    Public Shared Function Nota_Venda() As String
        Dim strCommand As String

        strCommand = "SELECT " & vbCrLf & _
                     " COD_LOJA, " & vbCrLf & _
                     " COD_RELACIONA, " & vbCrLf & _
                     " COD_FRETE, " & vbCrLf & _
                     " COD_MAQ, " & vbCrLf & _
                     " DSC_ADICIONAL, " & vbCrLf & _
                     " DSC_BAIRRO, " & vbCrLf & _
                     " DSC_COMPLEMENTO_TRANS, " & vbCrLf & _
                     " DSC_ENDERECO_TRANS, " & vbCrLf & _
                     " DSC_FANTASIA_TRANS, " & vbCrLf & _
                     " DSC_INSCRICAO_TRANS, " & vbCrLf & _
                     " DSC_MARCA_TRANS, " & vbCrLf & _
                     " DSC_MUNICIPIO_TRANS, " & vbCrLf & _
                     " DTA_EMISSAO, " & vbCrLf & _
                     " DTA_HRA_NOTA, " & vbCrLf & _
                     " DTA_VENCIMENTO, " & vbCrLf & _
                     " FLAG_SITUACAO, " & vbCrLf & _
                     " FLAG_RELACIONA, " & vbCrLf & _
                     " FLAG_OPERACAO, " & vbCrLf & _
                     " isnull(IDE_PEDIDO, 0) as ide_pedido, " & vbCrLf & _
                     " IDE_NOTA, " & vbCrLf & _
                     " KEY_ELETRONICA, " & vbCrLf & _
                     " KEY_VALIDACAO, " & vbCrLf & _
                     " NRO_CEP, " & vbCrLf & _
                     " NRO_CFOP, " & vbCrLf & _
                     " NRO_CNPJ, " & vbCrLf & _
                     " NRO_CNPJ_TRANS, " & vbCrLf & _
                     " NRO_FONE_TRANS, " & vbCrLf & _
                     " NRO_MODELO, " & vbCrLf & _
                     " NRO_NOTA, " & vbCrLf & _
                     " ISNULL(NRO_PERIODO,0) AS NRO_PERIODO, " & vbCrLf & _
                     " NRO_SERIE, " & vbCrLf & _
                     " NRO_SSERIE, " & vbCrLf & _
                     " NRO_TRANS, " & vbCrLf & _
                     " PLC_VEICULO, " & vbCrLf & _
                     " ISNULL(QTA_PRODUTO,0) AS QTA_PRODUTO, " & vbCrLf & _
                     " ISNULL(QTA_ITENS,0) AS QTA_ITENS, " & vbCrLf & _
                     " ISNULL(QTA_PARCELA,0) AS QTA_PARCELA, " & vbCrLf & _
                     " ISNULL(QTA_TRANS,0) AS QTA_TRANS, " & vbCrLf & _
                     " ISNULL(QTA_PESO_LIQUIDO,0) AS QTA_PESO_LIQUIDO, " & vbCrLf & _
                     " ISNULL(QTA_PESO_BRUTO,0) AS QTA_PESO_BRUTO, " & vbCrLf & _
                     " UF_NOTA, " & vbCrLf & _
                     " UF_TRANS, " & vbCrLf & _
                     " UF_ENDERECO, " & vbCrLf & _
                     " ISNULL(VLR_BASE,0) AS VLR_BASE, " & vbCrLf & _
                     " ISNULL(VLR_BASE_RETIDA,0) AS VLR_BASE_RETIDA, " & vbCrLf & _
                     " ISNULL(VLR_BRUTO,0) AS VLR_BRUTO, " & vbCrLf & _
                     " ISNULL(VLR_DESCONTO,0) AS VLR_DESCONTO, " & vbCrLf & _
                     " ISNULL(VLR_DESPESAS,0) AS VLR_DESPESAS, " & vbCrLf & _
                     " ISNULL(VLR_FRETE,0) AS VLR_FRETE, " & vbCrLf & _
                     " ISNULL(VLR_FRETE_TRANS,0) AS VLR_FRETE_TRANS, " & vbCrLf & _
                     " ISNULL(VLR_LIQUIDO,0) AS VLR_LIQUIDO, " & vbCrLf & _
                     " ISNULL(VLR_ICMS,0) AS VLR_ICMS, " & vbCrLf & _
                     " ISNULL(VLR_ISENTO,0) AS VLR_ISENTO, " & vbCrLf & _
                     " ISNULL(VLR_NOTA,0) AS VLR_NOTA, " & vbCrLf & _
                     " ISNULL(VLR_OUTROS,0) AS VLR_OUTROS, " & vbCrLf & _
                     " ISNULL(VLR_PARCELA,0) AS VLR_PARCELA, " & vbCrLf & _
                     " ISNULL(VLR_REPASSE,0) AS VLR_REPASSE, " & vbCrLf & _
                     " ISNULL(VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO, " & vbCrLf & _
                     " ISNULL(VLR_SEGU,0) AS VLR_SEGU, " & vbCrLf & _
                     " ISNULL(VLR_SUBSTITUIDO,0) AS VLR_SUBSTITUIDO, " & vbCrLf & _
                     " COD_USUARIO_SISTEMA, " & vbCrLf & _
                     " DTA_ULT_ALTERACAO, " & vbCrLf & _
                     " ISNULL(VLR_DESCONTO_GERAL,0) AS VLR_DESCONTO_GERAL, " & vbCrLf & _
                     " ISNULL(VLR_IPI, 0) AS  VLR_IPI" & vbCrLf & _
                     " FROM TB_NOTA (NOLOCK) " & vbCrLf & _
                     " WHERE " & vbCrLf & _
                     " IDE_NOTA = @IDENOTA " & vbCrLf

        Return strCommand

    End Function


End Class
