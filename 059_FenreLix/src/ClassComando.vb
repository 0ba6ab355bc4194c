' Builds SQL Server command text for a store-management database and returns it as strings for a
' caller to run. The areas covered are ABC curves, demand, monthly inventory, budgets and their
' dispatch, cash registers, the daily closing flag and sales reports. Most functions put their
' arguments straight into quoted literals; SelectFechamentoDiarioAutorizado,
' UpdateFechamentoDiarioLiberado and Restauracao instead use @ parameters that the caller must
' bind. Some functions depend on each other through shared tables: NroInventario yields the next
' number InvMensal needs, IniciaProdAuxiliar feeds Gravavendido and GeraLista, and Restauracao
' undoes UpdateFaturamento and UpdateBkpNroOrcamento. Many builders catch exceptions and return an
' empty string instead of a command.
Imports Almevik
Imports Auxiliares

''' <summary>
''' Has no fields or instance members and every function is Shared. Results depend only on the
''' arguments, except where ProPublicas.iCasasVlr and Publicas.objDATA are read while the text is
''' built.
''' </summary>
Public Class ClassComando

    ''' <summary>
    ''' Returns the ABC curve bands set up for one store, ordered by IDE_ABC so they come back in
    ''' their stored sequence. sLoja is placed inside a quoted literal as written, and an unknown
    ''' store gives an empty result, not an error.
    ''' </summary>
    Public Shared Function Curva(ByVal sLoja As String) As String
        Curva = " SELECT " & vbNewLine & _
                " COD_LOJA, " & vbNewLine & _
                " IDE_ABC, " & vbNewLine & _
                " FLG_ABC, " & vbNewLine & _
                " PER_ABC " & vbNewLine & _
                " FROM TB_CURVAS " & vbNewLine & _
                " WHERE " & vbNewLine & _
                " COD_LOJA = '" & sLoja & "' " & vbNewLine & _
                " ORDER BY IDE_ABC " & vbNewLine
    End Function

    ''' <summary>
    ''' Summarises sales by product line for one store within a half-open window: movements stamped
    ''' at sDtInicio count, those stamped at sDtFinal do not. Lines are taken from the store's
    ''' active stock rows, so a line with no active product in that store gets no row even if it had
    ''' sales. Products without a line fall into the '' code, labelled INDETERMINADA, and '' is the
    ''' value UpdateCurvaLinha takes to reach those same products.
    ''' </summary>
    Public Shared Function Linha(ByVal sLoja As String, ByVal sDtInicio As String, ByVal sDtFinal As String) As String
        ' Each total is a correlated subquery, so its sum does not depend on how many stock rows
        ' the group holds. It sums sales of every product whose line, with NULL mapped to '',
        ' equals the group's line, including inactive products. It skips sales with STS_VENDA 'C'
        ' and sales whose STS_DEVOLUCAO is neither NULL nor empty. ISNULL turns a line with no
        ' qualifying sales into 0.
        Linha = " SELECT " & vbNewLine & _
                " ISNULL(PB.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbNewLine & _
                " ISNULL(LP.DSC_LINHA_PRODUTO,'INDETERMINADA') AS DSC_LINHA_PRODUTO, " & vbNewLine & _
                " ISNULL((SELECT SUM(QTD_PEDIDO)  " & vbNewLine & _
                " 		FROM TB_VENDAS V  " & vbNewLine & _
                " 		LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON " & vbNewLine & _
                " 		I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbNewLine & _
                " 		I.COD_LOJA = V.COD_LOJA AND " & vbNewLine & _
                " 		I.NRO_MOVIMENTACAO = V.NRO_VENDA " & vbNewLine & _
                " 		WHERE  " & vbNewLine & _
                " 		I.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND  " & vbNewLine & _
                " 		I.DTA_MOVIMENTACAO < '" & sDtFinal & "' AND  " & vbNewLine & _
                " 		I.FLG_MOVIMENTACAO = 'V' AND  " & vbNewLine & _
                " 		I.COD_LOJA = '" & sLoja & "' AND  " & vbNewLine & _
                " 		V.STS_VENDA <> 'C' AND " & vbNewLine & _
                " 		(V.STS_DEVOLUCAO IS NULL OR V.STS_DEVOLUCAO = '') AND " & vbNewLine & _
                " 		I.COD_PRODUTO IN (SELECT COD_PRODUTO  " & vbNewLine & _
                " 					    FROM TB_PRODUTO_BASICO  " & vbNewLine & _
                " 						WHERE  " & vbNewLine & _
                " 						ISNULL(COD_LINHA_PRODUTO,'') = ISNULL(PB.COD_LINHA_PRODUTO,''))),0) AS QTD_VENDIDO, " & vbNewLine & _
                " ISNULL((SELECT SUM(VLR_LIQUIDO)  " & vbNewLine & _
                " 		FROM TB_VENDAS V  " & vbNewLine & _
                " 		LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON " & vbNewLine & _
                " 		I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbNewLine & _
                " 		I.COD_LOJA = V.COD_LOJA AND " & vbNewLine & _
                " 		I.NRO_MOVIMENTACAO = V.NRO_VENDA " & vbNewLine & _
                " 		WHERE  " & vbNewLine & _
                " 		I.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND  " & vbNewLine & _
                " 		I.DTA_MOVIMENTACAO < '" & sDtFinal & "' AND  " & vbNewLine & _
                " 		I.FLG_MOVIMENTACAO = 'V' AND  " & vbNewLine & _
                " 		I.COD_LOJA = '" & sLoja & "' AND  " & vbNewLine & _
                " 		(V.STS_DEVOLUCAO IS NULL OR V.STS_DEVOLUCAO = '') AND " & vbNewLine & _
                " 		V.STS_VENDA <> 'C' AND " & vbNewLine & _
                " 		I.COD_PRODUTO IN (SELECT COD_PRODUTO  " & vbNewLine & _
                " 					      FROM TB_PRODUTO_BASICO  " & vbNewLine & _
                " 						  WHERE  " & vbNewLine & _
                " 						  ISNULL(COD_LINHA_PRODUTO,'') = ISNULL(PB.COD_LINHA_PRODUTO,''))),0) AS VLR_VENDIDO " & vbNewLine & _
                " FROM TB_PRODUTO_BASICO PB " & vbNewLine & _
                " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbNewLine & _
                " PE.COD_PRODUTO = PB.COD_PRODUTO " & vbNewLine & _
                " LEFT OUTER JOIN TB_LINHA_PRODUTO LP ON " & vbNewLine & _
                " LP.COD_LINHA_PRODUTO = PB.COD_LINHA_PRODUTO " & vbNewLine & _
                " WHERE " & vbNewLine & _
                " PE.STATUS_PRODUTO = 'A' AND " & vbNewLine & _
                " PE.COD_LOJA = '" & sLoja & "' " & vbNewLine & _
                " GROUP BY ISNULL(PB.COD_LINHA_PRODUTO,''), ISNULL(LP.DSC_LINHA_PRODUTO,'INDETERMINADA') " & vbNewLine & _
                " ORDER BY ISNULL(LP.DSC_LINHA_PRODUTO,'INDETERMINADA') " & vbNewLine
    End Function

    ''' <summary>
    ''' Lists every product with a stock row in the store, active or not, with its line, sold
    ''' quantity and net value in the half-open window [sDtInicio, sDtFinal). Sales are attached in
    ''' the join condition rather than in the WHERE, so a product with no sales still appears and
    ''' the outer ISNULL gives it 0. Unlike Linha, this query never reads TB_VENDAS, so sale status
    ''' and return flags play no part; only item rows with FLG_MOVIMENTACAO 'V' count.
    ''' </summary>
    Public Shared Function Produto(ByVal sLoja As String, ByVal sDtInicio As String, ByVal sDtFinal As String) As String
        ' Ordering by line ascending and then QTD_VENDIDO descending keeps each line together with
        ' its best seller first: products of one line selling 40, 12 and 0 units come out in that
        ' order. (NOLOCK) reads without waiting for other transactions' locks and can see rows
        ' that are not yet committed.
        Produto = " SELECT " & vbNewLine & _
                    " PE.COD_LOJA, " & vbNewLine & _
                    " ISNULL(PB.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbNewLine & _
                    " PE.COD_PRODUTO, " & vbNewLine & _
                    "ISNULL(SUM(ISNULL(QTD_PEDIDO,0)),0.00) AS QTD_VENDIDO, " & vbNewLine & _
                    " ISNULL(SUM(ISNULL(VLR_LIQUIDO,0)),0.00) AS VLR_VENDIDO " & vbNewLine & _
                    " FROM TB_PRODUTO_BASICO PB (NOLOCK) " & vbNewLine & _
                    " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON " & vbNewLine & _
                    " PE.COD_PRODUTO = PB.COD_PRODUTO " & vbNewLine & _
                    " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I (NOLOCK) ON " & vbNewLine & _
                    " I.COD_PRODUTO = PB.COD_PRODUTO And " & vbNewLine & _
                    " I.COD_LOJA = PE.COD_LOJA AND " & vbNewLine & _
                    " I.FLG_MOVIMENTACAO = 'V' AND  " & vbNewLine & _
                    " I.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND  " & vbNewLine & _
                    " I.DTA_MOVIMENTACAO < '" & sDtFinal & "' " & vbNewLine & _
                    " WHERE " & vbNewLine & _
                    " PE.COD_LOJA = '" & sLoja & "' " & vbNewLine & _
                    " GROUP BY PE.COD_LOJA,PB.COD_LINHA_PRODUTO, PE.COD_PRODUTO " & vbNewLine & _
                    " ORDER BY PB.COD_LINHA_PRODUTO ASC , QTD_VENDIDO DESC " & vbNewLine
    End Function

    ''' <summary>
    ''' Writes the quantity and value ABC classes and ranks for one product in one store. All four
    ''' values are wrapped in quotes, so the ranks travel as text. If no stock row matches the store
    ''' and product, nothing is updated and no error is raised.
    ''' </summary>
    Public Shared Function UpdateCurva(ByVal sCURVA_ABCQ As String, sCURVA_RANKQ As String, sCURVA_ABCV As String, sCURVA_RANKV As String, ByVal sProduto As String, ByVal sLoja As String) As String
        Try
            UpdateCurva = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbNewLine & _
                          " CURVA_ABCQ='" & sCURVA_ABCQ & "'," & vbNewLine & _
                          " CURVA_RANKQ ='" & sCURVA_RANKQ & "'," & vbNewLine & _
                          " CURVA_ABCV='" & sCURVA_ABCV & "'," & vbNewLine & _
                          " CURVA_RANKV ='" & sCURVA_RANKV & "'" & vbNewLine & _
                          " WHERE " & vbNewLine & _
                          " COD_LOJA ='" & sLoja & "' AND " & vbNewLine & _
                          " COD_PRODUTO='" & sProduto & "'" & vbNewLine
        Catch ex As Exception
            ' An exception while building yields an empty string instead of a statement.
            UpdateCurva = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Applies one set of classes and ranks to all active products of a line in a store. It matches
    ''' COD_PRODUTO against products whose line, with NULL mapped to '', equals sLinha. Passing ''
    ''' therefore reaches the products without a line, the group Linha reports as INDETERMINADA. The
    ''' four columns are the same as in UpdateCurva, only listed in a different order.
    ''' </summary>
    Public Shared Function UpdateCurvaLinha(ByVal sABCQ As String, ByVal sRANKQ As String, ByVal sABCV As String, ByVal sRANKV As String, ByVal sLinha As String, ByVal sLoja As String) As String
        ' Because of the STATUS_PRODUTO 'A' test, inactive products of the line keep whatever
        ' classes they had before.
        UpdateCurvaLinha = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbNewLine & _
                           " CURVA_ABCQ = '" & sABCQ & "', " & vbNewLine & _
                           " CURVA_ABCV = '" & sABCV & "', " & vbNewLine & _
                           " CURVA_RANKQ = '" & sRANKQ & "', " & vbNewLine & _
                           " CURVA_RANKV = '" & sRANKV & "' " & vbNewLine & _
                           " WHERE " & vbNewLine & _
                           " COD_LOJA = '" & sLoja & "' AND " & vbNewLine & _
                           " STATUS_PRODUTO = 'A' AND " & vbNewLine & _
                           " COD_PRODUTO IN (SELECT  " & vbNewLine & _
                           " COD_PRODUTO  " & vbNewLine & _
                           " FROM TB_PRODUTO_BASICO " & vbNewLine & _
                           " WHERE " & vbNewLine & _
                           " ISNULL(COD_LINHA_PRODUTO,'') = '" & sLinha & "') " & vbNewLine
    End Function

    ''' <summary>
    ''' Opens a monthly inventory in one batch of three INSERTs: a header, a counting line per
    ''' stocked product, and a movement row per stocked product that records its stock. sNroInv goes
    ''' as text into all three tables; NroInventario computes one more than the highest number
    ''' already stored for the store. sDtaInv must be a bare date, because the third INSERT appends
    ''' ' 00:00:00' and ' 23:59:59' to it. In that INSERT, FLG_PRIMEIRO is 'S' when the store has no
    ''' movement rows on that date, and 'N' otherwise.
    ''' </summary>
    Public Shared Function InvMensal(ByVal sNroInv As String, ByVal sDtaInv As String, ByVal sCodLoja As String) As String
        Try
            ' The header gets status and type 'F', a fixed user code literal, zero stock and
            ' informed values, and GETDATE() as its change date, while DTA_MOVIMENTACAO takes
            ' sDtaInv as given.
            InvMensal = " INSERT INTO TB_INVENTARIO( " & vbNewLine & _
                        "  NRO_INVENTARIO, " & vbNewLine & _
                        "  STATUS_INVENTARIO, " & vbNewLine & _
                        "  TIP_INVENTARIO, " & vbNewLine & _
                        "  DTA_MOVIMENTACAO, " & vbNewLine & _
                        "  COD_USUARIO, " & vbNewLine & _
                        "  VLR_ESTOQUE, " & vbNewLine & _
                        "  VLR_INFORMADO, " & vbNewLine & _
                        "  COD_LOJA, " & vbNewLine & _
                        "  DTA_ULT_ALTERACAO) " & vbNewLine & _
                        "  VALUES ( " & vbNewLine & _
                        "  '" & sNroInv & "' , " & vbNewLine & _
                        "  'F', " & vbNewLine & _
                        "  'F', " & vbNewLine & _
                        "  '" & sDtaInv & "', " & vbNewLine & _
                        "  'VALNEVIK', " & vbNewLine & _
                        "  0, " & vbNewLine & _
                        "  0, " & vbNewLine & _
                        "  '" & sCodLoja & "', " & vbNewLine & _
                        "  GETDATE()) " & vbNewLine
            ' Copies each product that has a stock row in the store into the counting list. Each
            ' row gets current stock as QTD_ESTOQUE, 0 counted, sequence 0, status 'A', the
            ' minimum stock and page 1. Although written as a LEFT OUTER JOIN, the WHERE on
            ' E.COD_LOJA drops products without a stock row in this store. The SELECT's values
            ' match the eleven listed columns by position.
            InvMensal = InvMensal & " INSERT INTO TB_INVENTARIO_PRODUTO( " & vbNewLine & _
                       "  NRO_INVENTARIO, " & vbNewLine & _
                       "  COD_LOJA, " & vbNewLine & _
                       "  COD_PRODUTO, " & vbNewLine & _
                       "  DSC_PRODUTO, " & vbNewLine & _
                       "  QTD_ESTOQUE, " & vbNewLine & _
                       "  QTD_INFORMADO, " & vbNewLine & _
                       "  NRO_SEQ, " & vbNewLine & _
                       "  STATUS_INVENTARIO_PRODUTO, " & vbNewLine & _
                       "  QTA_ESTOQUE_MINIMO, " & vbNewLine & _
                       "  NRO_PAGINA, " & vbNewLine & _
                       "  DTA_ULT_ALTERACAO) " & vbNewLine & _
                       "  ((SELECT  " & vbNewLine & _
                       "  '" & sNroInv & "', " & vbNewLine & _
                       "  E.COD_LOJA, " & vbNewLine & _
                       "  B.COD_PRODUTO, " & vbNewLine & _
                       "  B.DSC_PRODUTO, " & vbNewLine & _
                       "  E.QTA_ESTOQUE, " & vbNewLine & _
                       "  0, " & vbNewLine & _
                       "  0, " & vbNewLine & _
                       "  'A', " & vbNewLine & _
                       "  E.QTA_ESTOQUE_MINIMO, " & vbNewLine & _
                       "  1, " & vbNewLine & _
                       "  GETDATE() " & vbNewLine & _
                       "  FROM TB_PRODUTO_BASICO B  " & vbNewLine & _
                       "  LEFT OUTER JOIN TB_PRODUTO_ESTOQUE E ON " & vbNewLine & _
                       "  E.COD_PRODUTO = B.COD_PRODUTO " & vbNewLine & _
                       "  WHERE  " & vbNewLine & _
                       "  E.COD_LOJA = '" & sCodLoja & "' " & vbNewLine & _
                       "  )) " & vbNewLine
            ' Writes an 'I' movement row per stocked product, with the same stock figure in
            ' QTD_ESTOQUE and QTD_ESTOQUE_ANTERIOR, the sale, average and purchase prices, and the
            ' current ABC classes. Values match the fifty listed columns by position, so a new
            ' column needs its value at the same position. QTD_EMBALAGEM is left NULL; GeraLista
            ' handles that by falling back to the stock row's package quantity.
            InvMensal = InvMensal & " INSERT INTO TB_ITENS_MOVIMENTACAO (  " & vbNewLine & _
                       "  NRO_MOVIMENTACAO,  " & vbNewLine & _
                       "  COD_LOJA, " & vbNewLine & _
                       "  COD_PRODUTO, " & vbNewLine & _
                       "  FLG_MOVIMENTACAO, " & vbNewLine & _
                       "  DTA_MOVIMENTACAO, " & vbNewLine & _
                       "  IDE_SEQFIS, " & vbNewLine & _
                       "  DSC_PRODUTO, " & vbNewLine & _
                       "  PER_DESC_1, " & vbNewLine & _
                       "  PER_DESC_2, " & vbNewLine & _
                       "  PER_DESC_3, " & vbNewLine & _
                       "  VLR_DESC_1, " & vbNewLine & _
                       "  VLR_DESC_2, " & vbNewLine & _
                       "  VLR_DESC_3, " & vbNewLine & _
                       "  VLR_DESC_CAIXA, " & vbNewLine & _
                       "  VLR_DESC_TOTAL, " & vbNewLine & _
                       "  COD_VENDEDOR, " & vbNewLine & _
                       "  VLR_ITEM, " & vbNewLine & _
                       "  VLR_LIQUIDO, " & vbNewLine & _
                       "  QTD_ESTOQUE, " & vbNewLine & _
                       "  QTD_ESTOQUE_ANTERIOR, " & vbNewLine & _
                       "  STS_ITEM_MOVIMENTACAO, " & vbNewLine & _
                       "  DIA_DURACAO, " & vbNewLine & _
                       "  VLR_PMU, " & vbNewLine & _
                       "  VLR_COMPRA,  " & vbNewLine & _
                       "  QTD_EMBALAGEM,  " & vbNewLine & _
                       "  DSC_CLASSIFICACAO,  " & vbNewLine & _
                       "  NRO_CFOP,  " & vbNewLine & _
                       "  VLR_IPI,  " & vbNewLine & _
                       "  COD_TRIBUTACAO, " & vbNewLine & _
                       "  COD_UNIDADE, " & vbNewLine & _
                       "  COD_SITUACAO, " & vbNewLine & _
                       "  PER_TRIBUTACAO, " & vbNewLine & _
                       "  PER_SITUACAO, " & vbNewLine & _
                       "  COD_MVA, " & vbNewLine & _
                       "  QTD_PEDIDO, " & vbNewLine & _
                       "  COD_ORIGEM, " & vbNewLine & _
                       "  DSC_OPERACAO, " & vbNewLine & _
                       "  COD_PIS, " & vbNewLine & _
                       "  COD_COFINS, " & vbNewLine & _
                       "  FLG_PIS, " & vbNewLine & _
                       "  FLG_COFINS, " & vbNewLine & _
                       "  FLG_OPERACAO, " & vbNewLine & _
                       "  VLR_BASE,  " & vbNewLine & _
                       "  FLG_CONTROLE,  " & vbNewLine & _
                       "  FLG_PRIMEIRO,  " & vbNewLine & _
                       "  DTA_ULT_ALTERACAO, " & vbNewLine & _
                       "  CURVA_ABCQ, " & vbNewLine & _
                       "  CURVA_ABCV, " & vbNewLine & _
                       "  CURVA_RANKQ, " & vbNewLine & _
                       "  CURVA_RANKV) " & vbNewLine & _
                       "  (( SELECT " & vbNewLine & _
                       "  '" & sNroInv & "',  " & vbNewLine & _
                       "  E.COD_LOJA, " & vbNewLine & _
                       "  B.COD_PRODUTO, " & vbNewLine & _
                       "  'I', " & vbNewLine & _
                       "  '" & sDtaInv & "', " & vbNewLine & _
                       "  0, " & vbNewLine & _
                       "  B.DSC_PRODUTO, " & vbNewLine & _
                       "  0, " & vbNewLine & _
                       "  0, " & vbNewLine & _
                       "  0, " & vbNewLine & _
                       "  0, " & vbNewLine & _
                       "  0, " & vbNewLine & _
                       "  0, " & vbNewLine & _
                       "  0, " & vbNewLine & _
                       "  0, " & vbNewLine & _
                       "  'XXXX', " & vbNewLine & _
                       "  ISNULL(E.VALOR_VENDA,0), " & vbNewLine & _
                       "  0, " & vbNewLine & _
                       "  ISNULL(E.QTA_ESTOQUE,0), " & vbNewLine & _
                       "  ISNULL(E.QTA_ESTOQUE,0), " & vbNewLine & _
                       "  'Q', " & vbNewLine & _
                       "  0, " & vbNewLine & _
                       "  ISNULL(E.VALOR_PMU,0), " & vbNewLine & _
                       "  ISNULL(E.VALOR_COMPRA,0), " & vbNewLine & _
                       "  NULL, " & vbNewLine & _
                       "  NULL, " & vbNewLine & _
                       "  NULL, " & vbNewLine & _
                       "  NULL, " & vbNewLine & _
                       "  NULL, " & vbNewLine & _
                       "  NULL, " & vbNewLine & _
                       "  NULL, " & vbNewLine & _
                       "  NULL, " & vbNewLine & _
                       "  NULL, " & vbNewLine & _
                       "  NULL, " & vbNewLine & _
                       "  0, " & vbNewLine & _
                       "  NULL, " & vbNewLine & _
                       "  'INVENTARIO MENSAL', " & vbNewLine & _
                       "  NULL, " & vbNewLine & _
                       "  NULL, " & vbNewLine & _
                       "  NULL, " & vbNewLine & _
                       "  NULL, " & vbNewLine & _
                       "  'E', " & vbNewLine & _
                       "  0, " & vbNewLine & _
                       "  NULL, " & vbNewLine & _
                       "  (CASE WHEN (SELECT COUNT(*) FROM TB_ITENS_MOVIMENTACAO " & _
                                     " WHERE " & _
                                     " COD_LOJA = '" & sCodLoja & "' AND " & _
                                     " DTA_MOVIMENTACAO >= '" & sDtaInv & " 00:00:00' AND " & _
                                     " DTA_MOVIMENTACAO <= '" & sDtaInv & " 23:59:59') = 0 THEN 'S' ELSE 'N' END), " & vbNewLine & _
                       "  GETDATE(), " & vbNewLine & _
                       "  E.CURVA_ABCQ, " & vbNewLine & _
                       "  E.CURVA_ABCV, " & vbNewLine & _
                       "  E.CURVA_RANKQ, " & vbNewLine & _
                       "  E.CURVA_RANKV " & vbNewLine & _
                       "  FROM TB_PRODUTO_BASICO B  " & vbNewLine & _
                       "  LEFT OUTER JOIN TB_PRODUTO_ESTOQUE E ON " & vbNewLine & _
                       "  E.COD_PRODUTO = B.COD_PRODUTO " & vbNewLine & _
                       "  WHERE  " & vbNewLine & _
                       "  E.COD_LOJA = '" & sCodLoja & "' )) " & vbNewLine
        Catch ex As Exception
            ' Any exception yields an empty string, so no inventory batch is produced.
            InvMensal = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Computes the next inventory number for a store as one more than the highest NRO_INVENTARIO
    ''' read as an integer, and also returns the server time. Stored numbers 7 and 41 give 42; a
    ''' store with no inventory gives ISNULL(NULL,0)+1 = 1. The CAST makes the query fail, rather
    ''' than skip the row, if a stored number is not numeric text.
    ''' </summary>
    Public Shared Function NroInventario(ByVal sCodLoja As String) As String
        Try
            NroInventario = " SELECT" & vbNewLine & _
                            " (ISNULL(MAX(CAST(NRO_INVENTARIO AS INT)),0)+1) AS NRO_INVENTARIO, " & vbNewLine & _
                            " GETDATE() AS DATA " & vbNewLine & _
                            " FROM TB_INVENTARIO" & vbNewLine & _
                            " WHERE" & vbNewLine & _
                            " COD_LOJA = '" & sCodLoja & "' "
        Catch ex As Exception
            NroInventario = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists the distinct calendar days, both ends inclusive, on which the store recorded at least
    ''' one sale; the number of rows is the number of days with sales. Style 112 renders each
    ''' timestamp as yyyymmdd, so sales at different hours of one day fall into one group: three
    ''' sales on one day and one on the next give two rows. A bare date passed as sDtFinal means
    ''' midnight, so later sales that day fall outside.
    ''' </summary>
    Public Shared Function DiasTrabalhados(sLoja As String, ByVal sDtInicial As String, ByVal sDtFinal As String) As String
        Try
            DiasTrabalhados = " SELECT " & vbNewLine & _
                                " CONVERT(VARCHAR, DTA_HRA_VENDA,112) AS DATA   " & vbNewLine & _
                                " FROM TB_VENDAS  " & vbNewLine & _
                                " WHERE  DTA_HRA_VENDA >= '" & sDtInicial & "' AND " & vbNewLine & _
                                " DTA_HRA_VENDA <= '" & sDtFinal & "' AND " & vbNewLine & _
                                " COD_LOJA='" & sLoja & "'" & vbNewLine & _
                                " GROUP BY COD_LOJA, CONVERT(VARCHAR, DTA_HRA_VENDA,112)" & vbNewLine
        Catch ex As Exception
            DiasTrabalhados = String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Reports demand inputs for each active product of a store, ordered by description. It returns
    ''' the stored calculated demand, the last sale date, the server time, and units sold and
    ''' returned between sData and sFinal inclusive. It also returns units sold and returned in the
    ''' sixty days up to the last sale. A sale counts as a return when STS_DEVOLUCAO or STS_VENDA is
    ''' 'D'; the sold totals require STS_VENDA other than 'D' and no 'D' return status.
    ''' </summary>
    Public Shared Function Demanda(ByVal sLoja As String, ByVal sData As String, ByVal sFinal As String, ByVal iDiaEsp As Int32) As String
        ' Both last-sale columns are forced to 0 when the last sale falls after sFinal or more
        ' than iDiaEsp days before today. With iDiaEsp 30, a product last sold 45 days ago reports
        ' 0 whatever its earlier sales. When DTA_ULTIMA_VENDA is NULL, the CASE test is not true
        ' and the ELSE runs; its window bounds become NULL, no row qualifies, and ISNULL returns
        ' 0.
        Demanda = " SELECT " & vbNewLine & _
                  " PB.COD_PRODUTO, " & vbNewLine & _
                  " PB.DSC_PRODUTO, " & vbNewLine & _
                  " ISNULL(PE.QTA_DEMANDA_CALCULADA,0) AS QTA_DEMANDA_CALCULADA, " & vbNewLine & _
                  " PE.DTA_ULTIMA_VENDA, " & vbNewLine & _
                  " GETDATE() AS DTA_ATUAL," & vbNewLine & _
                  " ISNULL((SELECT SUM(QTD_PEDIDO) FROM TB_VENDAS V  " & vbNewLine & _
                  " 							   LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON  " & vbNewLine & _
                  " 							   I.NRO_MOVIMENTACAO = V.NRO_VENDA AND " & vbNewLine & _
                  " 							   I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbNewLine & _
                  " 							   I.COD_LOJA = V.COD_LOJA " & vbNewLine & _
                  " 							   WHERE " & vbNewLine & _
                  " 							   (V.STS_DEVOLUCAO IS NULL OR " & vbNewLine & _
                  " 							   V.STS_DEVOLUCAO <> 'D') AND " & vbNewLine & _
                  "                          V.STS_VENDA <> 'D' AND " & vbNewLine & _
                  " 							   V.DTA_HRA_VENDA >= '" & sData & "' AND " & vbNewLine & _
                  "                          V.DTA_HRA_VENDA <= '" & sFinal & "' AND " & vbNewLine & _
                  " 							   V.COD_LOJA = PE.COD_LOJA AND " & vbNewLine & _
                  " 							   I.COD_PRODUTO = PE.COD_PRODUTO AND " & vbNewLine & _
                  "                          I.FLG_MOVIMENTACAO = 'V'),0) AS QTD_VENDIDA, " & vbNewLine & _
                  " ISNULL((SELECT SUM(QTD_PEDIDO) FROM TB_VENDAS V  " & vbNewLine & _
                  " 							   LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON  " & vbNewLine & _
                  " 							   I.NRO_MOVIMENTACAO = V.NRO_VENDA AND " & vbNewLine & _
                  " 							   I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbNewLine & _
                  " 							   I.COD_LOJA = V.COD_LOJA " & vbNewLine & _
                  " 							   WHERE " & vbNewLine & _
                  " 							   ((V.STS_DEVOLUCAO IS NOT NULL AND " & vbNewLine & _
                  " 							   V.STS_DEVOLUCAO = 'D') OR V.STS_VENDA = 'D') AND " & vbNewLine & _
                  " 							   V.DTA_HRA_VENDA >= '" & sData & "' AND " & vbNewLine & _
                  "                          V.DTA_HRA_VENDA <= '" & sFinal & "' AND " & vbNewLine & _
                  " 							   V.COD_LOJA = PE.COD_LOJA AND " & vbNewLine & _
                  " 							   I.COD_PRODUTO = PE.COD_PRODUTO AND " & vbNewLine & _
                  "                          I.FLG_MOVIMENTACAO = 'V'),0) AS QTD_DEVOLVIDA, " & vbNewLine & _
                  " CASE WHEN PE.DTA_ULTIMA_VENDA > convert(date,'" & sFinal & "') OR DATEDIFF(DAY,PE.DTA_ULTIMA_VENDA,GETDATE()) > " & iDiaEsp & " THEN 0 ELSE ISNULL((SELECT SUM(QTD_PEDIDO) FROM TB_VENDAS V  " & vbNewLine & _
                  " 							   LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON  " & vbNewLine & _
                  " 							   I.NRO_MOVIMENTACAO = V.NRO_VENDA AND " & vbNewLine & _
                  " 							   I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbNewLine & _
                  " 							   I.COD_LOJA = V.COD_LOJA " & vbNewLine & _
                  " 							   WHERE " & vbNewLine & _
                  " 							   (V.STS_DEVOLUCAO IS NULL OR " & vbNewLine & _
                  " 							   V.STS_DEVOLUCAO <> 'D') AND " & vbNewLine & _
                  "                          V.STS_VENDA <> 'D' AND " & vbNewLine & _
                  " 							   V.DTA_HRA_VENDA >= DATEADD(DAY,-60,PE.DTA_ULTIMA_VENDA) AND " & vbNewLine & _
                  "                          V.DTA_HRA_VENDA <= PE.DTA_ULTIMA_VENDA AND " & vbNewLine & _
                  " 							   V.COD_LOJA = PE.COD_LOJA AND " & vbNewLine & _
                  " 							   I.COD_PRODUTO = PE.COD_PRODUTO AND " & vbNewLine & _
                  "                          I.FLG_MOVIMENTACAO = 'V'),0) END AS QTD_ULT_VENDIDA, " & vbNewLine & _
                  " CASE WHEN PE.DTA_ULTIMA_VENDA > convert(date,'" & sFinal & "') OR DATEDIFF(DAY,PE.DTA_ULTIMA_VENDA,GETDATE()) > " & iDiaEsp & " THEN 0 ELSE ISNULL((SELECT SUM(QTD_PEDIDO) FROM TB_VENDAS V  " & vbNewLine & _
                  " 							   LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON  " & vbNewLine & _
                  " 							   I.NRO_MOVIMENTACAO = V.NRO_VENDA AND " & vbNewLine & _
                  " 							   I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbNewLine & _
                  " 							   I.COD_LOJA = V.COD_LOJA " & vbNewLine & _
                  " 							   WHERE " & vbNewLine & _
                  " 							   ((V.STS_DEVOLUCAO IS NOT NULL AND " & vbNewLine & _
                  " 							   V.STS_DEVOLUCAO = 'D') OR V.STS_VENDA = 'D') AND " & vbNewLine & _
                  " 							   V.DTA_HRA_VENDA >= DATEADD(DAY,-60,PE.DTA_ULTIMA_VENDA) AND " & vbNewLine & _
                  "                          V.DTA_HRA_VENDA <= PE.DTA_ULTIMA_VENDA AND " & vbNewLine & _
                  " 							   V.COD_LOJA = PE.COD_LOJA AND " & vbNewLine & _
                  " 							   I.COD_PRODUTO = PE.COD_PRODUTO AND " & vbNewLine & _
                  "                          I.FLG_MOVIMENTACAO = 'V'),0) END AS QTD_ULT_DEVOLVIDA " & vbNewLine & _
                  " FROM TB_PRODUTO_BASICO PB " & vbNewLine & _
                  " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbNewLine & _
                  " PE.COD_PRODUTO = PB.COD_PRODUTO " & vbNewLine & _
                  " WHERE " & vbNewLine & _
                  " PE.COD_LOJA = '" & sLoja & "' AND " & vbNewLine & _
                  " PE.STATUS_PRODUTO = 'A' " & vbNewLine & _
                  " ORDER BY PB.DSC_PRODUTO " & vbNewLine


    End Function

    ''' <summary>
    ''' This overload writes the calculated and informed demand for one product of a store. Decimals
    ''' are rendered in the current culture and any comma becomes a dot, so 12,5 under a comma
    ''' culture is sent unquoted as 12.5.
    ''' </summary>
    Public Shared Function Demanda(ByVal sCodLoja As String, ByVal sCodProduto As String, ByVal dDemandac As Decimal, ByVal dDemandaf As Decimal) As String
        Try
            ' The IF EXISTS and the UPDATE both match on product and store, so when the stock row
            ' is missing the UPDATE is skipped entirely.
            Demanda = " IF EXISTS (SELECT COD_PRODUTO " & _
                    "FROM TB_PRODUTO_ESTOQUE  WHERE  COD_PRODUTO = '" & sCodProduto & "' AND  COD_LOJA = '" & sCodLoja & "') " & vbNewLine & _
                    " BEGIN " & vbNewLine & _
                    "       UPDATE TB_PRODUTO_ESTOQUE SET " & vbNewLine & _
                    "       QTA_DEMANDA_CALCULADA = " & dDemandac.ToString.Replace(",", ".") & ", " & vbNewLine & _
                    "       QTA_DEMANDA_INFORMADA = " & dDemandaf.ToString.Replace(",", ".") & " " & vbNewLine & _
                    "       WHERE " & vbNewLine & _
                    "       COD_PRODUTO = '" & sCodProduto & "' AND " & vbNewLine & _
                    "       COD_LOJA = '" & sCodLoja & "' " & vbNewLine & _
                    " END " & vbNewLine
        Catch ex As Exception
            ' Unlike most builders here, a failure is rethrown with an "Erro Demanda" prefix plus
            ' the original message, so the caller gets an exception, not empty text.
            Throw New Exception("Erro Demanda" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Sets only the calculated demand for one product of a store and leaves the informed demand
    ''' untouched. There is no IF EXISTS guard, so a missing stock row just means zero rows updated.
    ''' </summary>
    Public Shared Function UpdateDemanda(ByVal sLoja As String, ByVal sCodProduto As String, ByVal dDemanda As Decimal) As String
        Try
            ' The decimal is sent unquoted after the same comma-to-dot swap, e.g. 7,25 as 7.25.
            UpdateDemanda = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbNewLine & _
                            " QTA_DEMANDA_CALCULADA=" & dDemanda.ToString.Replace(",", ".") & vbNewLine & _
                            " WHERE " & vbNewLine & _
                            " COD_PRODUTO ='" & sCodProduto & "' AND " & vbNewLine & _
                            " COD_LOJA='" & sLoja & "'" & vbNewLine
        Catch ex As Exception
            UpdateDemanda = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Fetches header and item data for one budget, located by number, exact timestamp and store.
    ''' The header part covers company, attendant, customer and delivery address. Each item row adds
    ''' lot, manufacturer, stock location and notes, and the header columns repeat on every item
    ''' row. The WHERE requires a positive QTD_PEDIDO, so a budget with no items, or only
    ''' zero-quantity ones, returns nothing despite the outer joins.
    ''' </summary>
    Public Shared Function Expedicao(ByVal sNroOrc As String, ByVal sDtaOrc As String, ByVal sCodLoja As String) As String
        ' The delivery address is the customer's TB_ENDERECOS row of type 1, so a customer with
        ' two such rows would double every item row. Item notes come from TB_ITENS_AUXILIAR
        ' matched on the full item key, including IDE_SEQFIS, and rows are ordered by IDE_SEQFIS.
        ' Missing text comes back as '' and missing numbers as 0, except DSC_OBSERVACAO, which
        ' falls back to a single space.
        Expedicao = " SELECT" & vbNewLine & _
                    " O.NRO_ORCAMENTO," & vbNewLine & _
                    " O.DTA_ORCAMENTO," & vbNewLine & _
                    " ISNULL(E.DSC_RAZAO_SOCIAL,'') AS DSC_RAZAO_SOCIAL," & vbNewLine & _
                    " ISNULL(E.NRO_CNPJ,'') AS NRO_CNPJ," & vbNewLine & _
                    " ISNULL(E.NRO_DDD,'') AS DDD_EMPRESA," & vbNewLine & _
                    " ISNULL(E.NRO_TELEFONE,'') AS TEL_EMPRESA," & vbNewLine & _
                    " O.COD_ATENDENTE," & vbNewLine & _
                    " U.DSC_USUARIO_SISTEMA," & vbNewLine & _
                    " ISNULL(O.DSC_OBSERVACAO,' ') AS DSC_OBSERVACAO, " & vbNewLine & _
                    " ISNULL(C.NOME_FANTASIA,'') AS NOME_FANTASIA," & vbNewLine & _
                    " ISNULL(C.CNPJ_CPF,'') AS CNPJ_CPF," & vbNewLine & _
                    " ISNULL(C.NRO_DDD,'') AS NRO_DDD," & vbNewLine & _
                    " ISNULL(C.NRO_FONE,'') AS NRO_FONE," & vbNewLine & _
                    " ISNULL(C.NRO_CELULAR,'') AS NRO_CELULAR," & vbNewLine & _
                    " ISNULL(C.NOME_LOGRADOURO,'') AS NOME_LOGRADOURO," & vbNewLine & _
                    " ISNULL(C.NRO_IMOVEL,'') AS NRO_IMOVEL," & vbNewLine & _
                    " ISNULL(C.NRO_CEP,'') AS NRO_CEP," & vbNewLine & _
                    " ISNULL(C.COMPLEMENTO,'') AS COMPLEMENTO," & vbNewLine & _
                    " ISNULL(C.BAIRRO,'') AS BAIRRO," & vbNewLine & _
                    " ISNULL(C.MUNICIPIO,'') AS MUNICIPIO," & vbNewLine & _
                    " ISNULL(C.UF,'') AS UF," & vbNewLine & _
                    " ISNULL(EN.NOME_LOGRADOURO,'') AS END_ENTREGA," & vbNewLine & _
                    " ISNULL(EN.NRO_IMOVEL,0) AS NRO_ENTREGA," & vbNewLine & _
                    " ISNULL(EN.NRO_CEP,'') CEP_ENTREGA," & vbNewLine & _
                    " ISNULL(EN.BAIRRO,'') AS BAI_ENTREGA," & vbNewLine & _
                    " ISNULL(EN.MUNICIPIO,'') AS MUN_ENTREGA," & vbNewLine & _
                    " ISNULL(EN.COMPL_LOGR,'') AS COMPL_LOGR, " & vbNewLine & _
                    " I.COD_PRODUTO," & vbNewLine & _
                    " I.DSC_PRODUTO," & vbNewLine & _
                    " ISNULL(I.QTD_ATENDIDO,0) AS QTD_ATENDIDO," & vbNewLine & _
                    " ISNULL(I.QTD_PEDIDO,0) AS QTD_PEDIDO," & vbNewLine & _
                    " ISNULL(I.NRO_LOTE,'') AS NRO_LOTE," & vbNewLine & _
                    " ISNULL(I.VLR_ITEM,0) AS VLR_ITEM," & vbNewLine & _
                    " ISNULL(I.VLR_DESC_1,0) AS VLR_DESC_1," & vbNewLine & _
                    " ISNULL(I.VLR_DESC_2,0) AS VLR_DESC_2," & vbNewLine & _
                    " ISNULL(I.VLR_DESC_3,0) AS VLR_DESC_3," & vbNewLine & _
                    " ISNULL(I.VLR_LIQUIDO,0) AS VLR_LIQUIDO," & vbNewLine & _
                    " ISNULL(F.DSC_FANTASIA,'') AS DSC_FANTASIA," & vbNewLine & _
                    " ISNULL(EP.DSC_ENDERECO_PRODUTO,'') AS DSC_ENDERECO_PRODUTO, " & vbNewLine & _
                    " ISNULL(PB.DSC_OBSERVACAO,'') AS DSC_OBSERVACAO_CADASTRO, " & vbNewLine & _
                    " ISNULL(O.TRA_QVOL, 0) AS TRA_QVOL, " & vbNewLine & _
                    " ISNULL(O.TRA_NVOL, '') AS TRA_NVOL, " & vbNewLine & _
                    " ISNULL(O.TRA_PESOL, 0) AS TRA_PESOL, " & vbNewLine & _
                    " ISNULL(O.TRA_PESOB, 0) AS TRA_PESOB, " & vbNewLine & _
                    " ISNULL(PB.DSC_TECNICO,'') AS DSC_TECNICO, " & vbNewLine & _
                    " ISNULL(IA.DSC_OBSERVACAO,'') AS DSC_OBSERVACAO_ITEM " & vbNewLine & _
                    " FROM TB_ORCAMENTOS O" & vbNewLine & _
                    " LEFT OUTER JOIN TB_CLIENTE C ON" & vbNewLine & _
                    " C.COD_CLIENTE = O.COD_CLIENTE " & vbNewLine & _
                    " LEFT OUTER JOIN TB_EMPRESAS E ON" & vbNewLine & _
                    " E.COD_LOJA = O.COD_LOJA" & vbNewLine & _
                    " LEFT OUTER JOIN TB_USUARIO_SISTEMA U ON" & vbNewLine & _
                    " U.COD_USUARIO_SISTEMA = O.COD_ATENDENTE" & vbNewLine & _
                    " LEFT OUTER JOIN TB_ENDERECOS EN ON" & vbNewLine & _
                    " EN.COD_CLIENTE = C.COD_CLIENTE AND" & vbNewLine & _
                    " EN.COD_TIPO_ENDERECO = 1" & vbNewLine & _
                    " LEFT OUTER JOIN TB_ITENS_ORCAMENTO I ON" & vbNewLine & _
                    " I.NRO_ORCAMENTO = O.NRO_ORCAMENTO AND" & vbNewLine & _
                    " I.COD_LOJA = O.COD_LOJA AND" & vbNewLine & _
                    " I.DTA_ORCAMENTO = O.DTA_ORCAMENTO" & vbNewLine & _
                    " LEFT OUTER JOIN TB_ITENS_AUXILIAR IA (NOLOCK) ON " & vbNewLine & _
                    "    IA.COD_LOJA = I.COD_LOJA AND " & vbNewLine & _
                    "    IA.DTA_ORCAMENTO = I.DTA_ORCAMENTO AND " & vbNewLine & _
                    "    IA.NRO_ORCAMENTO = I.NRO_ORCAMENTO AND " & vbNewLine & _
                    "    IA.COD_PRODUTO = I.COD_PRODUTO AND " & vbNewLine & _
                    "    IA.IDE_SEQFIS = I.IDE_SEQFIS " & vbNewLine & _
                    " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON" & vbNewLine & _
                    " PB.COD_PRODUTO = I.COD_PRODUTO " & vbNewLine & _
                    " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbNewLine & _
                    " PE.COD_LOJA = I.COD_LOJA AND " & vbNewLine & _
                    " PE.COD_PRODUTO = I.COD_PRODUTO " & vbNewLine & _
                    " LEFT OUTER JOIN TB_ENDERECO_PRODUTO EP ON " & vbNewLine & _
                    " EP.COD_ENDERECO_PRODUTO = PE.COD_ENDERECO_PRODUTO " & vbNewLine & _
                    " LEFT OUTER JOIN TB_FABRICANTE F ON " & vbNewLine & _
                    " F.COD_FABRICANTE = PB.COD_FABRICANTE" & vbNewLine & _
                    " WHERE" & vbNewLine & _
                    " O.NRO_ORCAMENTO = '" & sNroOrc & "' AND" & vbNewLine & _
                    " O.DTA_ORCAMENTO = '" & sDtaOrc & "' AND" & vbNewLine & _
                    " ISNULL(I.QTD_PEDIDO,0) > 0 AND " & vbNewLine & _
                    " O.COD_LOJA = '" & sCodLoja & "'" & vbNewLine & _
                    " ORDER BY I.IDE_SEQFIS " & vbNewLine
    End Function

    ''' <summary>
    ''' Lists a product's active lots in a store, earliest expiry first, optionally narrowed to one
    ''' lot number.
    ''' </summary>
    Public Shared Function Lote(ByVal sCodLoja As String, ByVal sCodProd As String, ByVal sNroLote As String) As String
        ' Only lots with STATUS_LOTE 'A' are listed; the optional lot-number test is appended
        ' after this condition.
        Lote = " SELECT " & vbNewLine & _
               " NRO_LOTE, " & vbNewLine & _
               " QTA_LOTE, " & vbNewLine & _
               " STATUS_LOTE, " & vbNewLine & _
               " DTA_VENCIMENTO, " & vbNewLine & _
               " DTA_FABRICACAO " & vbNewLine & _
               " FROM TB_LOTE " & vbNewLine & _
               " WHERE " & vbNewLine & _
               " COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine & _
               " COD_PRODUTO = '" & sCodProd & "' AND " & vbNewLine & _
               " STATUS_LOTE = 'A' "
        ' An empty sNroLote leaves the filter off and returns every active lot. VB's string
        ' comparison treats Nothing as equal to String.Empty, so Nothing behaves the same way.
        If sNroLote <> String.Empty Then Lote = Lote & " AND NRO_LOTE = '" & sNroLote & "' "
        ' ORDER BY is appended after the optional filter so the AND clause stays inside the WHERE.
        Lote = Lote & " ORDER BY DTA_VENCIMENTO "
    End Function

    ''' <summary>
    ''' Searches a store's budgets with status 'O' or 'V', with three optional filters, returning
    ''' customer, dependant, attendant, value, PBM and dispatch fields. HORAS combines style 103
    ''' (dd/mm/yyyy) with the first eight characters of style 114 (hh:mi:ss). VLR_VENDA is cast to
    ''' DECIMAL(10, ProPublicas.iCasasVlr), so with 2 places 15.5 comes out as 15.50.
    ''' </summary>
    Public Shared Function PesquisaOrcamento(ByVal sCodloja As String, sOrcamento As String, sDtOrcamento As String, sFlgExpedicao As String) As String
        Try
            ' DISTINCT collapses the copies created by joining items and sales, since no column
            ' from those tables is selected; a budget with five items still yields one row. The
            ' TOP 1 subquery pins the dependant join to a single COD_CONSUMIDOR value for the
            ' client and dependant code.
            PesquisaOrcamento = " SELECT DISTINCT " & vbNewLine & _
                " O.COD_LOJA, " & vbNewLine & _
                " O.STS_ORCAMENTO, " & vbNewLine & _
                " O.NRO_ORCAMENTO, " & vbNewLine & _
                " O.COD_CLIENTE, " & vbNewLine & _
                " C.NOME_FANTASIA, " & vbNewLine & _
                " C.NRO_DDD AS DDD_CLIENTE, " & vbNewLine & _
                " C.NRO_FONE AS FONE_CLIENTE," & vbNewLine & _
                " O.COD_DEPENDENTE AS COD_CONSUMIDOR, " & vbNewLine & _
                " ISNULL(D.NOME_CONSUMIDOR,'') AS NOME_CONSUMIDOR, " & vbNewLine & _
                " O.COD_ATENDENTE AS COD_VENDEDOR, " & vbNewLine & _
                " US.DSC_USUARIO_SISTEMA, " & vbNewLine & _
                " O.DTA_ORCAMENTO, " & vbNewLine & _
                " (CONVERT(VARCHAR,O.DTA_ORCAMENTO,103) + ' ' + CONVERT(CHAR(8),O.DTA_ORCAMENTO,114)) AS HORAS, " & vbNewLine & _
                " CONVERT(CHAR(8),O.DTA_ORCAMENTO,114) AS HORAS1, " & vbNewLine & _
                " CONVERT(DECIMAL(10," & ProPublicas.iCasasVlr & "), " & vbNewLine & _
                " ISNULL(O.VLR_ORCAMENTO,0)) AS VLR_VENDA, " & vbNewLine & _
                " ISNULL(O.VLR_TROCA, 0) AS VLR_TROCA," & vbNewLine & _
                " O.COD_TIPO_DESCONTO, " & vbNewLine & _
                " O.DSC_OBSERVACAO, " & vbNewLine & _
                " O.COD_ENTREGADOR, " & vbNewLine & _
                " ISNULL(O.PER_DESCONTO,0) AS PER_DESCONTO," & vbNewLine & _
                " O.COD_PBM," & vbNewLine & _
                " O.NRO_AUTORIZACAO, " & vbNewLine & _
                " O.NRO_CARTAO AS NRO_CARTAO_PBM, " & vbNewLine & _
                " OP.FLG_FIDELIDADE, " & vbNewLine & _
                " OP.FLG_PROGRAMA, " & vbNewLine & _
                " OP.FLG_SENHA, " & vbNewLine & _
                " OP.COD_CONVENIO, " & vbNewLine & _
                " ISNULL(OP.QTD_PONTOS,0) AS QTD_PONTOS, " & vbNewLine & _
                " ISNULL(O.FLG_EXPEDICAO, '') AS FLG_EXPEDICAO, " & vbNewLine & _
                " ISNULL(O.FLG_IMPRESSAO, 'N') AS FLG_IMPRESSAO, " & vbNewLine & _
                " ISNULL(TRA_QVOL, 0) AS TRA_QVOL, " & vbNewLine & _
                " ISNULL(TRA_NVOL, '') AS TRA_NVOL, " & vbNewLine & _
                " ISNULL(TRA_PESOL, 0) AS TRA_PESOL, " & vbNewLine & _
                " ISNULL(TRA_PESOB, 0) AS TRA_PESOB " & vbNewLine & _
                " FROM TB_ORCAMENTOS O " & vbNewLine & _
                " LEFT OUTER JOIN TB_CLIENTE C " & vbNewLine & _
                " ON  C.COD_CLIENTE = O.COD_CLIENTE " & vbNewLine & _
                " LEFT OUTER JOIN TB_CONSUMIDOR_SEC D ON " & vbNewLine & _
                " D.COD_CLIENTE = C.COD_CLIENTE AND " & vbNewLine & _
                " D.COD_DEPENDENTE = O.COD_DEPENDENTE AND " & vbNewLine & _
                " D.COD_CONSUMIDOR = (SELECT TOP 1 COD_CONSUMIDOR FROM TB_CONSUMIDOR_SEC " & _
                                     "WHERE COD_CLIENTE = C.COD_CLIENTE AND COD_DEPENDENTE = O.COD_DEPENDENTE)" & vbNewLine & _
                " LEFT OUTER JOIN TB_USUARIO_SISTEMA US " & vbNewLine & _
                " ON US.COD_USUARIO_SISTEMA = O.COD_ATENDENTE " & vbNewLine & _
                " LEFT OUTER JOIN TB_ITENS_ORCAMENTO I " & vbNewLine & _
                " ON I.NRO_ORCAMENTO = O.NRO_ORCAMENTO " & vbNewLine & _
                " AND I.DTA_ORCAMENTO = O.DTA_ORCAMENTO " & vbNewLine & _
                " AND I.COD_LOJA = O.COD_LOJA " & vbNewLine & _
                " LEFT OUTER JOIN TB_VENDAS V " & vbNewLine & _
                " ON V.NRO_VENDA = O.NRO_ORCAMENTO " & vbNewLine & _
                " AND V.DTA_HRA_VENDA = O.DTA_ULT_ALTERACAO " & vbNewLine & _
                " AND V.COD_LOJA = O.COD_LOJA " & vbNewLine & _
                " LEFT OUTER JOIN TB_ORCAMENTO_PBM OP ON " & vbNewLine & _
                " OP.NRO_ORCAMENTO = O.NRO_ORCAMENTO AND " & vbNewLine & _
                " OP.DTA_ORCAMENTO = O.DTA_ORCAMENTO AND " & vbNewLine & _
                " OP.COD_LOJA = O.COD_LOJA " & vbNewLine & _
                " WHERE " & vbNewLine & _
                " O.COD_LOJA= '" & sCodloja & "' AND " & vbNewLine & _
                " O.STS_ORCAMENTO IN ('O','V')  " & vbNewLine
            ' Each filter starts with AND because the base text ends inside the WHERE after the
            ' status test; an empty argument skips its filter.
            If sFlgExpedicao <> String.Empty Then
                PesquisaOrcamento = PesquisaOrcamento & " AND O.FLG_EXPEDICAO = '" & sFlgExpedicao & "' "
            End If

            If sOrcamento <> String.Empty Then
                PesquisaOrcamento = PesquisaOrcamento & " AND O.NRO_ORCAMENTO ='" & sOrcamento & "'"
            End If

            ' sDtOrcamento bounds the last-change timestamp DTA_ULT_ALTERACAO, not the budget
            ' date, so an old budget edited after that moment still matches.
            If sDtOrcamento <> String.Empty Then
                PesquisaOrcamento = PesquisaOrcamento & " AND O.DTA_ULT_ALTERACAO>='" & sDtOrcamento & "' " & vbNewLine
            End If
            ' ORDER BY has to come last, after any optional filter has been appended.
            PesquisaOrcamento = PesquisaOrcamento & " ORDER BY DTA_ORCAMENTO, NRO_ORCAMENTO"
        Catch ex As Exception
            ' Failure while building returns an empty string.
            PesquisaOrcamento = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Variant of PesquisaOrcamento that adds customer address, invoice data and a branch for
    ''' budgets already invoiced; only budgets with a positive value qualify. When sOrcamento is
    ''' given, that budget is also accepted in status 'Q' or 'A', provided its sale has an invoice
    ''' number and its date is not before sDataDeFaturados. Without sOrcamento, sDataDeFaturados is
    ''' not used.
    ''' </summary>
    Public Shared Function PesquisaOrcamentos(ByVal sCodloja As String, sOrcamento As String, sDtOrcamento As String, sFlgExpedicao As String, sDataDeFaturados As String) As String
        Try
            ' The sale join normally pairs a budget with the sale stamped at its last change.
            ' Given a budget number, it also accepts a sale carrying the same budget date, even
            ' when the sale's timestamp differs from the last change. Invoice columns fall back to
            ' '' or 0 when TB_NOTA has no match.
            PesquisaOrcamentos = " SELECT DISTINCT " & vbNewLine & _
                " O.COD_LOJA, " & vbNewLine & _
                " O.STS_ORCAMENTO, " & vbNewLine & _
                " O.NRO_ORCAMENTO, " & vbNewLine & _
                " O.COD_CLIENTE, " & vbNewLine & _
                " C.NOME_FANTASIA, " & vbNewLine & _
                " C.NRO_DDD AS DDD_CLIENTE, " & vbNewLine & _
                " C.NRO_FONE AS FONE_CLIENTE," & vbNewLine & _
                " ISNULL(C.MUNICIPIO, '') AS MUNICIPIO_CLIENTE," & vbNewLine & _
                " ISNULL(C.NOME_LOGRADOURO,'') AS ENDERECO_CLIENTE, " & vbNewLine & _
                " ISNULL(C.BAIRRO,'') AS BAIRRO_CLIENTE, " & vbNewLine & _
                " ISNULL(C.NRO_CEP,'') AS CEP_CLIENTE," & vbNewLine & _
                " ISNULL(C.UF, '') AS UF_CLIENTE," & vbNewLine & _
                " O.COD_DEPENDENTE AS COD_CONSUMIDOR, " & vbNewLine & _
                " ISNULL(D.NOME_CONSUMIDOR,'') AS NOME_CONSUMIDOR, " & vbNewLine & _
                " O.COD_ATENDENTE AS COD_VENDEDOR, " & vbNewLine & _
                " US.DSC_USUARIO_SISTEMA, " & vbNewLine & _
                " O.DTA_ORCAMENTO, " & vbNewLine & _
                " (CONVERT(VARCHAR,O.DTA_ORCAMENTO,103) + ' ' + CONVERT(CHAR(8),O.DTA_ORCAMENTO,114)) AS HORAS, " & vbNewLine & _
                " CONVERT(CHAR(8),O.DTA_ORCAMENTO,114) AS HORAS1, " & vbNewLine & _
                " CONVERT(DECIMAL(10," & ProPublicas.iCasasVlr & "), " & vbNewLine & _
                " ISNULL(O.VLR_ORCAMENTO,0)) AS VLR_VENDA, " & vbNewLine & _
                " ISNULL(O.VLR_TROCA, 0) AS VLR_TROCA," & vbNewLine & _
                " O.COD_TIPO_DESCONTO, " & vbNewLine & _
                " O.DSC_OBSERVACAO, " & vbNewLine & _
                " O.COD_ENTREGADOR, " & vbNewLine & _
                " ISNULL(O.PER_DESCONTO,0) AS PER_DESCONTO," & vbNewLine & _
                " O.COD_PBM," & vbNewLine & _
                " O.NRO_AUTORIZACAO, " & vbNewLine & _
                " O.NRO_CARTAO AS NRO_CARTAO_PBM, " & vbNewLine & _
                " OP.FLG_FIDELIDADE, " & vbNewLine & _
                " OP.FLG_PROGRAMA, " & vbNewLine & _
                " OP.FLG_SENHA, " & vbNewLine & _
                " OP.COD_CONVENIO, " & vbNewLine & _
                " ISNULL(OP.QTD_PONTOS,0) AS QTD_PONTOS, " & vbNewLine & _
                " ISNULL(O.FLG_EXPEDICAO, '') AS FLG_EXPEDICAO, " & vbNewLine & _
                " ISNULL(O.FLG_IMPRESSAO, 'N') AS FLG_IMPRESSAO, " & vbNewLine & _
                " ISNULL(TRA_QVOL, 0) AS TRA_QVOL, " & vbNewLine & _
                " ISNULL(TRA_NVOL, '') AS TRA_NVOL, " & vbNewLine & _
                " ISNULL(TRA_PESOL, 0) AS TRA_PESOL, " & vbNewLine & _
                " ISNULL(TRA_PESOB, 0) AS TRA_PESOB, " & vbNewLine & _
                " ISNULL(NTF.NRO_NOTA, '') AS NRO_NOTA, " & vbNewLine & _
                " ISNULL(NTF.DSC_FANTASIA_TRANS, '') AS DSC_FANTASIA_TRANS, " & vbNewLine & _
                " ISNULL(NTF.QTA_TRANS, 0) AS QTA_TRANS, " & vbNewLine & _
                " ISNULL(NTF.IDE_NOTA, 0) AS IDE_NOTA, " & vbNewLine & _
                " ISNULL(NTF.DTA_EMISSAO,'') AS DTA_EMISSAO " & vbNewLine & _
                " FROM TB_ORCAMENTOS O " & vbNewLine & _
                " LEFT OUTER JOIN TB_CLIENTE C On " & vbNewLine & _
                " C.COD_CLIENTE = O.COD_CLIENTE " & vbNewLine & _
                " LEFT OUTER JOIN TB_CONSUMIDOR_SEC D On " & vbNewLine & _
                " D.COD_CLIENTE = C.COD_CLIENTE And " & vbNewLine & _
                " D.COD_DEPENDENTE = O.COD_DEPENDENTE And " & vbNewLine & _
                " D.COD_CONSUMIDOR = (Select TOP 1 COD_CONSUMIDOR FROM TB_CONSUMIDOR_SEC WHERE COD_CLIENTE = C.COD_CLIENTE And COD_DEPENDENTE = O.COD_DEPENDENTE)" & vbNewLine & _
                " LEFT OUTER JOIN TB_USUARIO_SISTEMA US On " & vbNewLine & _
                " US.COD_USUARIO_SISTEMA = O.COD_ATENDENTE " & vbNewLine & _
                " LEFT OUTER JOIN TB_ITENS_ORCAMENTO I On " & vbNewLine & _
                " I.NRO_ORCAMENTO = O.NRO_ORCAMENTO " & vbNewLine & _
                " And I.DTA_ORCAMENTO = O.DTA_ORCAMENTO " & vbNewLine & _
                " And I.COD_LOJA = O.COD_LOJA " & vbNewLine & _
                " LEFT OUTER JOIN TB_VENDAS V On " & vbNewLine & _
                " V.NRO_VENDA = O.NRO_ORCAMENTO " & vbNewLine & _
                " And V.COD_LOJA = O.COD_LOJA " & vbNewLine & _
                " And (V.DTA_HRA_VENDA = O.DTA_ULT_ALTERACAO" & If(sOrcamento <> String.Empty, " Or V.DTA_ORCAMENTO = O.DTA_ORCAMENTO", "") & ") " & vbNewLine & _
                " LEFT OUTER JOIN TB_NOTA NTF On" & vbNewLine & _
                " V.COD_LOJA = NTF.COD_LOJA And " & vbNewLine & _
                " V.IDE_NOTA = NTF.IDE_NOTA" & vbNewLine & _
                " LEFT OUTER JOIN TB_ORCAMENTO_PBM OP On " & vbNewLine & _
                " OP.NRO_ORCAMENTO = O.NRO_ORCAMENTO And " & vbNewLine & _
                " OP.DTA_ORCAMENTO = O.DTA_ORCAMENTO And " & vbNewLine & _
                " OP.COD_LOJA = O.COD_LOJA " & vbNewLine & _
                " WHERE " & vbNewLine & _
                " O.COD_LOJA= '" & sCodloja & "' AND " & vbNewLine & _
                " ISNULL(O.VLR_ORCAMENTO,0) > 0 AND " & vbNewLine & _
                " ( " & vbNewLine & _
                " ( " & vbNewLine & _
                " O.STS_ORCAMENTO IN ('O','V')  " & vbNewLine
            ' The base text opened two parentheses after the value test; the O/V status test and
            ' these optional filters sit inside the inner one.
            If sFlgExpedicao <> String.Empty Then
                PesquisaOrcamentos = PesquisaOrcamentos & " AND O.FLG_EXPEDICAO = '" & sFlgExpedicao & "' " & vbNewLine
            End If

            If sOrcamento <> String.Empty Then
                ' As in PesquisaOrcamento, each optional filter joins with AND inside the inner
                ' parenthesis.
                PesquisaOrcamentos = PesquisaOrcamentos & " AND O.NRO_ORCAMENTO ='" & sOrcamento & "'" & vbNewLine
            End If

            If sDtOrcamento <> String.Empty Then
                PesquisaOrcamentos = PesquisaOrcamentos & " AND O.DTA_ULT_ALTERACAO>='" & sDtOrcamento & "' " & vbNewLine
            End If
            ' Closes the inner group, so the optional filters apply only to the O/V branch and not
            ' to the invoiced branch added below.
            PesquisaOrcamentos = PesquisaOrcamentos & " ) " & vbNewLine
            ' With a budget number, an OR branch adds that same budget in status 'Q' or 'A'. The
            ' WHERE then reads: store AND value > 0 AND ((O/V with filters) OR (Q/A invoiced)).
            If sOrcamento <> String.Empty Then
                PesquisaOrcamentos = PesquisaOrcamentos & " OR " & vbNewLine & _
                " ( " & vbNewLine
                ' This branch skips the dispatch-flag and last-change filters; it requires a
                ' non-empty joined invoice number and a budget date on or after sDataDeFaturados.
                PesquisaOrcamentos = PesquisaOrcamentos & " O.STS_ORCAMENTO IN ('Q','A') " & vbNewLine & _
                " AND O.NRO_ORCAMENTO = '" & sOrcamento & "' " & vbNewLine & _
                " AND ISNULL(NTF.NRO_NOTA, '') <> '' " & vbNewLine & _
                " AND O.DTA_ORCAMENTO >= '" & sDataDeFaturados & "' " & vbNewLine
                PesquisaOrcamentos = PesquisaOrcamentos & " ) " & vbNewLine
            End If
            ' Closes the outer group opened after the value test; it is needed whether or not the
            ' OR branch was added, or the parentheses would not balance.
            PesquisaOrcamentos = PesquisaOrcamentos & " ) " & vbNewLine
            PesquisaOrcamentos = PesquisaOrcamentos & " ORDER BY DTA_ORCAMENTO, NRO_ORCAMENTO"
        Catch ex As Exception
            PesquisaOrcamentos = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Loads the items of one budget with product, manufacturer, stock and prices, promotion,
    ''' fiscal operation with PIS and COFINS rates, and tax rates. It also brings
    ''' controlled-product, prescription, lot, PBM and item-note data. Items with zero quantity and
    ''' items carrying an exchange number (NRO_TROCA) are left out. sOrcamento and sDtOrcamento each
    ''' sit alone inside IN ('...'), so each matches a single value.
    ''' </summary>
    Public Shared Function SelectItensOrc(ByVal sCodLoja As String, ByVal sOrcamento As String, _
                                          ByVal sDtOrcamento As String) As String
        Try
            ' Some joins, such as the promotion rows and related products, add no selected column
            ' but can repeat an item; DISTINCT folds identical repeats. Tax rates come from the
            ' TB_IMPOSTO row for the item's classification and the store's UF whose validity
            ' window covers today; yyyymmdd text sorts like the dates. NULL or empty FLAG_MAXIMO
            ' and FLAG_DESCONTO become 'S'. QTD_UTILIZACAO_DIA multiplies QTA_DETALHE by
            ' DIA_DURACAO, e.g. 2 and 15 give 30.
            SelectItensOrc = " SELECT  DISTINCT " & vbNewLine & _
            "  B.COD_TIPO_PRODUTO, I.COD_PRODUTO, " & vbNewLine & _
            "  B.DSC_PRODUTO, " & vbNewLine & _
            "  ISNULL(B.DSC_TECNICO,B.DSC_PRODUTO) AS DSC_TECNICO, " & vbNewLine & _
            "  B.COD_FABRICANTE, " & vbNewLine & _
            "  F.DSC_FANTASIA, " & vbNewLine & _
            "  B.FLAG_ARREDONDAMENTO, " & vbNewLine & _
            "  I.STS_ITEM_ORCAMENTO, " & vbNewLine & _
            "  ISNULL(E.QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & vbNewLine & _
            "  ISNULL(E.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM, " & vbNewLine & _
            "  ISNULL(E.VALOR_PMU,0) AS VALOR_PMU, " & vbNewLine & _
            "  ISNULL(E.VALOR_COMPRA,0) AS VALOR_COMPRA, " & vbNewLine & _
            "  ISNULL(I.QTD_PEDIDO,0) AS QTD_PEDIDO, " & vbNewLine & _
            "  ISNULL(I.QTD_ATENDIDO,0) AS QTD_ATENDIDO, " & vbNewLine & _
            "  I.COD_PROMOCAO, " & vbNewLine & _
            "  PM.FLAG_TABELA, " & vbNewLine & _
            "  I.IDE_SEQFIS, " & vbNewLine & _
            "  ISNULL(I.VLR_LIQUIDO,0) AS VLR_LIQUIDO, " & vbNewLine & _
            "  ISNULL(I.VLR_ITEM,0) AS VLR_ITEM, " & vbNewLine & _
            "  ISNULL(I.PER_DESC_1,0) AS PER_DESC_1, " & vbNewLine & _
            "  ISNULL(I.PER_DESC_2,0) AS PER_DESC_2, " & vbNewLine & _
            "  ISNULL(I.PER_DESC_3,0) AS PER_DESC_3, " & vbNewLine & _
            "  ISNULL(I.VLR_DESC_1,0) AS VLR_DESC_1, " & vbNewLine & _
            "  ISNULL(I.VLR_DESC_2,0) AS VLR_DESC_2, " & vbNewLine & _
            "  ISNULL(I.VLR_DESC_3,0) AS VLR_DESC_3, " & vbNewLine & _
            "  ISNULL(I.VLR_REEMBOLSO,0) AS VLR_REEMBOLSO, " & vbNewLine & _
            "  I.COD_VENDEDOR, " & vbNewLine & _
            "  I.COD_ADMINISTRADOR, " & vbNewLine & _
            "  C.COD_CFOP, " & vbNewLine & _
            "  C.DSC_CFOP, " & vbNewLine & _
            "  ISNULL(OP.PER_SITUACAO,0) AS PER_SITUACAO, " & vbNewLine & _
            "  OP.COD_SITUACAO, " & vbNewLine & _
            "  CL.DSC_CLASSIFICACAO, " & vbNewLine & _
            "  TB_IMPOSTO.DSC_FONTE, " & vbNewLine & _
            "  TB_IMPOSTO.DSC_CHAVE, " & vbNewLine & _
            "  ISNULL(TB_IMPOSTO.PER_NACIONAL,0) AS PER_NACIONAL, " & vbNewLine & _
            "  ISNULL(TB_IMPOSTO.PER_ESTADUAL,0) AS PER_ESTADUAL, " & vbNewLine & _
            "  ISNULL(TB_IMPOSTO.PER_MUNICIPAL,0) AS PER_MUNICIPAL, " & vbNewLine & _
            "  TB_IMPOSTO.DSC_FONTE, " & vbNewLine & _
            "  TB_IMPOSTO.DSC_CHAVE, " & vbNewLine & _
            "  B.DSC_CEST, " & vbNewLine & _
            "  OP.COD_ORIGEM, " & vbNewLine & _
            "  OP.COD_MVA, " & vbNewLine & _
            "  OP.COD_PIS, " & vbNewLine & _
            "  ISNULL(TB_PIS.PER_PIS,0) AS PER_PIS, " & vbNewLine & _
            "  OP.FLG_PIS, " & vbNewLine & _
            "  OP.COD_COFINS, " & vbNewLine & _
            "  ISNULL(TB_COFINS.PER_COFINS,0) AS PER_COFINS, " & vbNewLine & _
            "  ISNULL(OP.VLR_IPI,0) AS VLR_IPI, " & vbNewLine & _
            "  OP.COD_TRIBUTACAO, " & vbNewLine & _
            "  ISNULL(OP.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & vbNewLine & _
            "  OP.FLG_COFINS, " & vbNewLine & _
            "  E.FLAG_KIT, " & vbNewLine & _
            "  (CASE WHEN ISNULL(E.FLAG_MAXIMO,'S') = '' THEN 'S' ELSE ISNULL(E.FLAG_MAXIMO,'S') END) AS FLAG_MAXIMO, " & vbNewLine & _
            "  ISNULL(E.DESCONTO_MAXIMO,0) AS DESCONTO_MAXIMO," & vbNewLine & _
            "  ISNULL(E.PORCENTO_DESCONTO,0) AS PORCENTO_DESCONTO," & vbNewLine & _
            "  (CASE WHEN ISNULL(LP.FLAG_DESCONTO,'S') = '' THEN 'S' ELSE ISNULL(LP.FLAG_DESCONTO,'S') END) AS FLAG_DESCONTO, " & vbNewLine & _
            "  ISNULL(LP.PER_DESCONTO,0) AS PER_DESCONTO, " & vbNewLine & _
            "  E.FLAG_CONTROLE, " & vbNewLine & _
            "  P.COD_MS, " & vbNewLine & _
            "  P.COD_RECEITUARIO, " & vbNewLine & _
            "  B.COD_UNIDADE, " & vbNewLine & _
            "  B.COD_LINHA_PRODUTO," & vbNewLine & _
            "  E.COD_ENDERECO_PRODUTO, " & vbNewLine & _
            "  ISNULL(E.PER_MARGEM,0) AS PER_MARGEM, " & vbNewLine & _
            "  R.COD_CID, " & vbNewLine & _
            "  I.DIA_DURACAO, " & vbNewLine & _
            "  ISNULL(QTA_DETALHE,0)*ISNULL(I.DIA_DURACAO,0) AS QTD_UTILIZACAO_DIA, " & vbNewLine & _
            "  R.DSC_PACIENTE, " & vbNewLine & _
            "  R.DSC_COMPRADOR, " & vbNewLine & _
            "  R.DSC_PACIENTE, " & vbNewLine & _
            "  I.DTA_DURACAO, " & vbNewLine & _
            "  R.DSC_NOTIFICACAO, " & vbNewLine & _
            "  R.DTA_RECEITA, " & vbNewLine & _
            "  R.FLG_PROLONGADO, " & vbNewLine & _
            "  R.FLG_SEXO, " & vbNewLine & _
            "  R.NRO_DOCUMENTO, " & vbNewLine & _
            "  R.NRO_CRM, " & vbNewLine & _
            "  I.NRO_LOTE, " & vbNewLine & _
            "  CONVERT(VARCHAR,I.DTA_VENCIMENTO,112) AS DTA_VENCIMENTO, " & vbNewLine & _
            "  CONVERT(VARCHAR,I.DTA_FABRICACAO,112) AS DTA_FABRICACAO, " & vbNewLine & _
            "  I.COD_CPG, " & vbNewLine & _
            "  R.COD_UF, " & vbNewLine & _
            "  R.NRO_IDADE, " & vbNewLine & _
            "  R.COD_ORGAO, " & vbNewLine & _
            "  R.COD_TIPO_DOCUMENTO , " & vbNewLine & _
            "  R.COD_CLIENTE, " & vbNewLine & _
            "  R.COD_DEPENDENTE, " & vbNewLine & _
            "  R.NRO_CEP, " & vbNewLine & _
            "  R.NOME_LOGRADOURO, " & vbNewLine & _
            "  R.NRO_IMOVEL, " & vbNewLine & _
            "  R.BAIRRO, " & vbNewLine & _
            "  R.MUNICIPIO, " & vbNewLine & _
            "  R.NRO_FONE, " & vbNewLine & _
            "  R.IDE_RECEITA, " & vbNewLine & _
            "  R.DSC_OBSERVACAO, " & vbNewLine & _
            "  I.NRO_TROCA, " & vbNewLine & _
            "  ISNULL(I.VLR_ITEM,0) AS VALOR_VENDA, " & vbNewLine & _
            "  ISNULL(R.QTD_RECEITA,0) AS QTD_RECEITA, " & vbNewLine & _
            "  E.CURVA_ABCQ, " & vbNewLine & _
            "  E.CURVA_ABCV," & vbNewLine & _
            "  E.CURVA_RANKQ," & vbNewLine & _
            "  E.CURVA_RANKV," & vbNewLine & _
            "  I.DTA_ORCAMENTO," & vbNewLine & _
            "  I.NRO_ORCAMENTO, " & vbNewLine & _
            "  I.NRO_AUTORIZACAO, " & vbNewLine & _
            "  I.DTA_TRANSACAO, " & vbNewLine & _
            "  I.DSC_OPERADORA, " & vbNewLine & _
            "  I.NRO_NSU, " & vbNewLine & _
            "  I.STS_PBM, " & vbNewLine & _
            "  CONVERT(VARCHAR(MAX),ISNULL(IA.DSC_OBSERVACAO,'')) AS DSC_OBSERVACAO_ITEM " & vbNewLine & _
            "     FROM TB_ITENS_ORCAMENTO I " & vbNewLine & _
            "  LEFT OUTER JOIN TB_ITENS_AUXILIAR IA (NOLOCK) ON " & vbNewLine & _
            "     IA.COD_LOJA = I.COD_LOJA AND " & vbNewLine & _
            "     IA.DTA_ORCAMENTO = I.DTA_ORCAMENTO AND " & vbNewLine & _
            "     IA.NRO_ORCAMENTO = I.NRO_ORCAMENTO AND " & vbNewLine & _
            "     IA.COD_PRODUTO = I.COD_PRODUTO AND " & vbNewLine & _
            "     IA.IDE_SEQFIS = I.IDE_SEQFIS " & vbNewLine & _
            "  LEFT OUTER JOIN TB_PRODUTO_BASICO B  " & vbNewLine & _
            "     ON B.COD_PRODUTO = I.COD_PRODUTO  " & vbNewLine & _
            "  LEFT OUTER JOIN TB_FABRICANTE F ON " & vbNewLine & _
            "  F.COD_FABRICANTE = B.COD_FABRICANTE " & vbNewLine & _
            "  LEFT OUTER JOIN TB_PRODUTO_ESTOQUE E " & vbNewLine & _
            "     ON E.COD_PRODUTO = I.COD_PRODUTO " & vbNewLine & _
            "     AND E.COD_LOJA = I.COD_LOJA " & vbNewLine & _
            "  LEFT OUTER JOIN TB_PROMO_LOJA PL  " & vbNewLine & _
            "     ON PL.COD_LOJA = I.COD_LOJA " & vbNewLine & _
            "     AND PL.COD_PROMOCAO = I.COD_PROMOCAO " & vbNewLine & _
            "  LEFT OUTER JOIN TB_PROMO_PRODUTO PP " & vbNewLine & _
            "     ON PP.COD_PRODUTO = I.COD_PRODUTO " & vbNewLine & _
            "     AND PP.COD_PROMOCAO = I.COD_PROMOCAO " & vbNewLine & _
            "  LEFT OUTER JOIN TB_PROMOCAO PM " & vbNewLine & _
            "     ON PM.COD_PROMOCAO = I.COD_PROMOCAO " & vbNewLine & _
            "  LEFT OUTER JOIN TB_OPERACAO_FISCAL OP " & vbNewLine & _
            "     ON OP.COD_CLASSIFICACAO  = B.COD_CLASSIFICACAO  " & vbNewLine & _
            "     AND OP.COD_LOJA=I.COD_LOJA  " & vbNewLine & _
            "     AND OP.FLG_PRINCIPAL = 'S' " & vbNewLine & _
            "  LEFT OUTER JOIN TB_PIS " & vbNewLine & _
            "     ON TB_PIS.COD_PIS  = OP.COD_PIS " & vbNewLine & _
            "     AND TB_PIS.FLAG_PIS  = OP.FLG_OPERACAO " & vbNewLine & _
            "  LEFT OUTER JOIN TB_COFINS " & vbNewLine & _
            "     ON TB_COFINS.COD_COFINS  = OP.COD_COFINS " & vbNewLine & _
            "     AND TB_COFINS.FLAG_COFINS  = OP.FLG_OPERACAO " & vbNewLine & _
            "  LEFT OUTER JOIN TB_CLASSIFICACAO CL " & vbNewLine & _
            "     ON CL.COD_CLASSIFICACAO  = B.COD_CLASSIFICACAO " & vbNewLine & _
            "  LEFT OUTER JOIN TB_CFOP C " & vbNewLine & _
            "     ON C.IDE_CFOP = OP.IDE_CFOP " & vbNewLine & _
            "  LEFT OUTER JOIN TB_LINHA_PRODUTO LP " & vbNewLine & _
            "     ON LP.COD_LINHA_PRODUTO = B.COD_LINHA_PRODUTO " & vbNewLine & _
            "  LEFT OUTER JOIN TB_CONTROLADO P" & vbNewLine & _
            "     ON P.COD_PRODUTO = B.COD_PRODUTO  AND " & vbNewLine & _
            "        P.COD_LOJA = I.COD_LOJA " & vbNewLine & _
            "  LEFT OUTER JOIN TB_ITENS_RECEITA R" & vbNewLine & _
            "     ON R.COD_PRODUTO = I.COD_PRODUTO  " & vbNewLine & _
            "     AND R.COD_LOJA= I.COD_LOJA  " & vbNewLine & _
            "     AND R.NRO_ORCAMENTO =I.NRO_ORCAMENTO" & vbNewLine & _
            "     AND R.DTA_ORCAMENTO = I.DTA_ORCAMENTO " & vbNewLine & _
            "     AND R.IDE_SEQFIS = I.IDE_SEQFIS " & vbNewLine & _
            "  LEFT OUTER JOIN TB_EMPRESAS " & vbNewLine & _
            "     ON TB_EMPRESAS.COD_LOJA = I.COD_LOJA" & vbNewLine & _
            "  LEFT OUTER JOIN TB_IMPOSTO " & vbNewLine & _
            "     ON TB_IMPOSTO.DSC_CLASSIFICACAO=CL.DSC_CLASSIFICACAO" & vbNewLine & _
            "     AND CONVERT(VARCHAR,TB_IMPOSTO.DTA_INICIO, 112)<= CONVERT(VARCHAR, GETDATE(), 112)" & vbNewLine & _
            "     AND CONVERT(VARCHAR,TB_IMPOSTO.DTA_FINAL, 112)>= CONVERT(VARCHAR, GETDATE(), 112)" & vbNewLine & _
            "     AND TB_IMPOSTO.UF = TB_EMPRESAS.UF" & vbNewLine & _
            " LEFT OUTER JOIN TB_PRODUTO_RELACIONA " & vbNewLine & _
            "     ON TB_PRODUTO_RELACIONA.COD_PRODUTO = I.COD_PRODUTO " & vbNewLine & _
            "  WHERE I.COD_LOJA='" & sCodLoja & "' " & vbNewLine & _
            "     AND I.DTA_ORCAMENTO IN ('" & sDtOrcamento & "') " & vbNewLine & _
            "     AND I.NRO_ORCAMENTO IN ('" & sOrcamento & "')" & vbNewLine & _
            "     AND ISNULL(I.QTD_PEDIDO,0) > 0 " & vbNewLine & _
            "     AND ISNULL(I.NRO_TROCA,'') = '' " & vbNewLine & _
            "  ORDER BY I.DTA_ORCAMENTO, I.NRO_ORCAMENTO, I.IDE_SEQFIS"
        Catch ex As Exception
            ' Failure while building returns an empty string.
            SelectItensOrc = String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Sets a budget's print flag and refreshes its change time. There is no As clause, so the
    ''' return type is Object. The WHERE tests DTA_ORCAMENTO for equality, so sDtOrc must carry the
    ''' full stored timestamp, not just the day.
    ''' </summary>
    Public Shared Function UpdateExpedicao(ByVal sCodLoja As String, ByVal sNroOrc As String, ByVal sDtOrc As String, ByVal sFlgImp As String)
        ' Resetting DTA_ULT_ALTERACAO affects PesquisaOrcamento, whose sale join pairs
        ' V.DTA_HRA_VENDA with O.DTA_ULT_ALTERACAO; afterwards that pairing only matches a sale
        ' stamped at the new time.
        UpdateExpedicao = " UPDATE TB_ORCAMENTOS SET " & vbNewLine & _
                          " FLG_IMPRESSAO = '" & sFlgImp & "', " & vbNewLine & _
                          " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine & _
                          " WHERE " & vbNewLine & _
                          " COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine & _
                          " NRO_ORCAMENTO = '" & sNroOrc & "' AND " & vbNewLine & _
                          " DTA_ORCAMENTO = '" & sDtOrc & "' " & vbNewLine
    End Function

    ''' <summary>
    ''' Saves a budget's dispatch flag and transport volumes and weights from a DataRow; the rows
    ''' PesquisaOrcamento returns carry all these columns. TRA_QVOL, TRA_PESOL and TRA_PESOB go
    ''' unquoted after a comma-to-dot swap, so each must render as a number: 3,5 becomes 3.5.
    ''' TRA_NVOL is quoted text. The date is formatted by Publicas.objDATA.DToST with False as its
    ''' second argument.
    ''' </summary>
    Public Shared Function UpdateOrc(ByVal sCodLoja As String, ByVal odrDados As DataRow, ByVal sFlgExp As String) As String
        ' DTA_ULT_ALTERACAO is reset here too, with the same effect on PesquisaOrcamento's sale
        ' pairing as in UpdateExpedicao.
        UpdateOrc = " UPDATE TB_ORCAMENTOS SET " & vbNewLine & _
                    " FLG_EXPEDICAO = '" & sFlgExp & "', " & vbNewLine & _
                    " TRA_QVOL = " & odrDados.Item("TRA_QVOL").ToString.Replace(",", ".") & ", " & vbNewLine & _
                    " TRA_NVOL = '" & odrDados.Item("TRA_NVOL").ToString & "', " & vbNewLine & _
                    " TRA_PESOL = " & odrDados.Item("TRA_PESOL").ToString.Replace(",", ".") & ", " & vbNewLine & _
                    " TRA_PESOB = " & odrDados.Item("TRA_PESOB").ToString.Replace(",", ".") & ", " & vbNewLine & _
                    " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine & _
                    " WHERE " & vbNewLine & _
                    " COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine & _
                    " NRO_ORCAMENTO = '" & odrDados.Item("NRO_ORCAMENTO").ToString & "' AND " & vbNewLine & _
                    " DTA_ORCAMENTO = '" & Publicas.objDATA.DToST(odrDados.Item("DTA_ORCAMENTO"), False) & "' " & vbNewLine
    End Function

    ''' <summary>
    ''' Upserts one budget item. If no row has the same number, date, store, product and IDE_SEQFIS,
    ''' the item is inserted; otherwise its quantities, net value and lot data are updated. Before
    ''' building the text, the key and text members of strItemOrc are overwritten with their
    ''' SQL-ready forms.
    ''' </summary>
    Public Shared Function UpdateOrcItem(ByVal strItemOrc As ClassEstrutura.TB_ITENS_ORCAMENTO) As String
        ' Each block turns Nothing or empty into the keyword NULL and anything else into a quoted
        ' literal: a seller code 12 becomes '12', an empty one NULL. The values can then be
        ' dropped into the statement below without further quoting.
        If strItemOrc.sCOD_ADMINISTRADOR Is Nothing OrElse strItemOrc.sCOD_ADMINISTRADOR = String.Empty Then
            strItemOrc.sCOD_ADMINISTRADOR = "NULL"
        Else
            strItemOrc.sCOD_ADMINISTRADOR = "'" & strItemOrc.sCOD_ADMINISTRADOR & "'"
        End If

        If strItemOrc.sCOD_LOJA Is Nothing OrElse strItemOrc.sCOD_LOJA = String.Empty Then
            strItemOrc.sCOD_LOJA = "NULL"
        Else
            strItemOrc.sCOD_LOJA = "'" & strItemOrc.sCOD_LOJA & "'"
        End If


        If strItemOrc.sCOD_PRODUTO Is Nothing OrElse strItemOrc.sCOD_PRODUTO = String.Empty Then
            strItemOrc.sCOD_PRODUTO = "NULL"
        Else
            strItemOrc.sCOD_PRODUTO = "'" & strItemOrc.sCOD_PRODUTO & "'"
        End If

        If strItemOrc.sCOD_PROMOCAO Is Nothing OrElse strItemOrc.sCOD_PROMOCAO = String.Empty Then
            strItemOrc.sCOD_PROMOCAO = "NULL"
        Else
            strItemOrc.sCOD_PROMOCAO = "'" & strItemOrc.sCOD_PROMOCAO & "'"
        End If

        If strItemOrc.sCOD_VENDEDOR Is Nothing OrElse strItemOrc.sCOD_VENDEDOR = String.Empty Then
            strItemOrc.sCOD_VENDEDOR = "NULL"
        Else
            strItemOrc.sCOD_VENDEDOR = "'" & strItemOrc.sCOD_VENDEDOR & "'"
        End If

        If strItemOrc.sDSC_PRODUTO Is Nothing OrElse strItemOrc.sDSC_PRODUTO = String.Empty Then
            strItemOrc.sDSC_PRODUTO = "NULL"
        Else
            ' Only the description doubles its apostrophes before quoting, so D'AGUA becomes
            ' 'D''AGUA'; the other fields are quoted as they are.
            strItemOrc.sDSC_PRODUTO = "'" & strItemOrc.sDSC_PRODUTO.Replace("'", "''") & "'"
        End If

        If strItemOrc.sDTA_DURACAO Is Nothing OrElse strItemOrc.sDTA_DURACAO = String.Empty Then
            strItemOrc.sDTA_DURACAO = "NULL"
        Else
            strItemOrc.sDTA_DURACAO = "'" & strItemOrc.sDTA_DURACAO & "'"
        End If

        If strItemOrc.sDTA_FABRICACAO Is Nothing OrElse strItemOrc.sDTA_FABRICACAO = String.Empty Then
            strItemOrc.sDTA_FABRICACAO = "NULL"
        Else
            strItemOrc.sDTA_FABRICACAO = "'" & strItemOrc.sDTA_FABRICACAO & "'"
        End If

        If strItemOrc.sDTA_ORCAMENTO Is Nothing OrElse strItemOrc.sDTA_ORCAMENTO = String.Empty Then
            strItemOrc.sDTA_ORCAMENTO = "NULL"
        Else
            strItemOrc.sDTA_ORCAMENTO = "'" & strItemOrc.sDTA_ORCAMENTO & "'"
        End If

        If strItemOrc.sDTA_VENCIMENTO Is Nothing OrElse strItemOrc.sDTA_VENCIMENTO = String.Empty Then
            strItemOrc.sDTA_VENCIMENTO = "NULL"
        Else
            strItemOrc.sDTA_VENCIMENTO = "'" & strItemOrc.sDTA_VENCIMENTO & "'"
        End If


        ' A missing IDE_SEQFIS becomes NULL. Under SQL Server's default ANSI_NULLS, NULL = NULL is
        ' not true, so the existence test then finds no row and the INSERT branch runs. The same
        ' holds for any key field that arrives empty.
        If strItemOrc.sIDE_SEQFIS Is Nothing OrElse strItemOrc.sIDE_SEQFIS = String.Empty Then
            strItemOrc.sIDE_SEQFIS = "NULL"
        Else
            strItemOrc.sIDE_SEQFIS = "'" & strItemOrc.sIDE_SEQFIS & "'"
        End If

        If strItemOrc.sNRO_LOTE Is Nothing OrElse strItemOrc.sNRO_LOTE = String.Empty Then
            strItemOrc.sNRO_LOTE = "NULL"
        Else
            strItemOrc.sNRO_LOTE = "'" & strItemOrc.sNRO_LOTE & "'"
        End If

        If strItemOrc.sNRO_ORCAMENTO Is Nothing OrElse strItemOrc.sNRO_ORCAMENTO = String.Empty Then
            strItemOrc.sNRO_ORCAMENTO = "NULL"
        Else
            strItemOrc.sNRO_ORCAMENTO = "'" & strItemOrc.sNRO_ORCAMENTO & "'"
        End If

        If strItemOrc.sSTS_ITEM_ORCAMENTO Is Nothing OrElse strItemOrc.sSTS_ITEM_ORCAMENTO = String.Empty Then
            strItemOrc.sSTS_ITEM_ORCAMENTO = "NULL"
        Else
            strItemOrc.sSTS_ITEM_ORCAMENTO = "'" & strItemOrc.sSTS_ITEM_ORCAMENTO & "'"
        End If

        If strItemOrc.sNRO_TROCA Is Nothing OrElse strItemOrc.sNRO_TROCA = String.Empty Then
            strItemOrc.sNRO_TROCA = "NULL"
        Else
            strItemOrc.sNRO_TROCA = "'" & strItemOrc.sNRO_TROCA & "'"
        End If

        If strItemOrc.sDTA_TROCA Is Nothing OrElse strItemOrc.sDTA_TROCA = String.Empty Then
            strItemOrc.sDTA_TROCA = "NULL"
        Else
            strItemOrc.sDTA_TROCA = "'" & strItemOrc.sDTA_TROCA & "'"
        End If

        If strItemOrc.sCOD_LOJA_TROCA Is Nothing OrElse strItemOrc.sCOD_LOJA_TROCA = String.Empty Then
            strItemOrc.sCOD_LOJA_TROCA = "NULL"
        Else
            strItemOrc.sCOD_LOJA_TROCA = "'" & strItemOrc.sCOD_LOJA_TROCA & "'"
        End If

        If strItemOrc.sFLG_OPERACAO Is Nothing OrElse strItemOrc.sFLG_OPERACAO = String.Empty Then
            strItemOrc.sFLG_OPERACAO = "NULL"
        Else
            strItemOrc.sFLG_OPERACAO = "'" & strItemOrc.sFLG_OPERACAO & "'"
        End If

        If strItemOrc.sDSC_OPERADORA Is Nothing OrElse strItemOrc.sDSC_OPERADORA = String.Empty Then
            strItemOrc.sDSC_OPERADORA = "NULL"
        Else
            strItemOrc.sDSC_OPERADORA = "'" & strItemOrc.sDSC_OPERADORA & "'"
        End If

        If strItemOrc.sNRO_CARTAO Is Nothing OrElse strItemOrc.sNRO_CARTAO = String.Empty Then
            strItemOrc.sNRO_CARTAO = "NULL"
        Else
            strItemOrc.sNRO_CARTAO = "'" & strItemOrc.sNRO_CARTAO & "'"
        End If

        If strItemOrc.sNRO_NSU Is Nothing OrElse strItemOrc.sNRO_NSU = String.Empty Then
            strItemOrc.sNRO_NSU = "NULL"
        Else
            strItemOrc.sNRO_NSU = "'" & strItemOrc.sNRO_NSU & "'"
        End If

        If strItemOrc.sSTS_PBM Is Nothing OrElse strItemOrc.sSTS_PBM = String.Empty Then
            strItemOrc.sSTS_PBM = "NULL"
        Else
            strItemOrc.sSTS_PBM = "'" & strItemOrc.sSTS_PBM & "'"
        End If

        If strItemOrc.sDTA_TRANSACAO Is Nothing OrElse strItemOrc.sDTA_TRANSACAO = String.Empty Then
            strItemOrc.sDTA_TRANSACAO = "NULL"
        Else
            strItemOrc.sDTA_TRANSACAO = "'" & strItemOrc.sDTA_TRANSACAO & "'"
        End If

        If strItemOrc.sNRO_AUTORIZACAO Is Nothing OrElse strItemOrc.sNRO_AUTORIZACAO = String.Empty Then
            strItemOrc.sNRO_AUTORIZACAO = "NULL"
        Else
            strItemOrc.sNRO_AUTORIZACAO = "'" & strItemOrc.sNRO_AUTORIZACAO & "'"
        End If

        ' The upsert is one IF NOT EXISTS ... BEGIN INSERT ... END ELSE BEGIN UPDATE ... END
        ' batch. This assignment writes the test, the INSERT and the opening of the ELSE block;
        ' the following assignments complete the UPDATE and the final END. Decimals are sent
        ' unquoted after a comma-to-dot swap, e.g. 9,99 as 9.99.
        UpdateOrcItem = "IF NOT EXISTS(SELECT NRO_ORCAMENTO FROM TB_ITENS_ORCAMENTO " & vbNewLine & _
                                      "                                   WHERE" & vbNewLine & _
                                      "								   NRO_ORCAMENTO = " & strItemOrc.sNRO_ORCAMENTO & " AND" & vbNewLine & _
                                      "								   DTA_ORCAMENTO = " & strItemOrc.sDTA_ORCAMENTO & " AND" & vbNewLine & _
                                      "								   COD_LOJA = " & strItemOrc.sCOD_LOJA & " AND" & vbNewLine & _
                                      "								   COD_PRODUTO = " & strItemOrc.sCOD_PRODUTO & " AND" & vbNewLine & _
                                      "								   IDE_SEQFIS = " & strItemOrc.sIDE_SEQFIS & ")" & vbNewLine & _
                        "BEGIN" & vbNewLine & _
                        "		INSERT INTO TB_ITENS_ORCAMENTO(" & vbNewLine & _
                        "					NRO_ORCAMENTO," & vbNewLine & _
                        "					DTA_ORCAMENTO," & vbNewLine & _
                        "					COD_LOJA," & vbNewLine & _
                        "					COD_PRODUTO," & vbNewLine & _
                        "					IDE_SEQFIS," & vbNewLine & _
                        "					DSC_PRODUTO," & vbNewLine & _
                        "					PER_DESC_1," & vbNewLine & _
                        "					PER_DESC_2," & vbNewLine & _
                        "					PER_DESC_3," & vbNewLine & _
                        "					VLR_DESC_1," & vbNewLine & _
                        "					VLR_DESC_2," & vbNewLine & _
                        "					VLR_DESC_3," & vbNewLine & _
                        "					COD_VENDEDOR," & vbNewLine & _
                        "					VLR_ITEM," & vbNewLine & _
                        "					VLR_LIQUIDO," & vbNewLine & _
                        "					STS_ITEM_ORCAMENTO," & vbNewLine & _
                        "					QTD_ATENDIDO," & vbNewLine & _
                        "					QTD_PEDIDO," & vbNewLine & _
                        "					NRO_LOTE," & vbNewLine & _
                        "					DTA_FABRICACAO," & vbNewLine & _
                        "					DTA_VENCIMENTO," & vbNewLine & _
                        "					FLG_OPERACAO)" & vbNewLine & _
                        "					VALUES(" & vbNewLine & _
                        "					" & strItemOrc.sNRO_ORCAMENTO & "," & vbNewLine & _
                        "					" & strItemOrc.sDTA_ORCAMENTO & "," & vbNewLine & _
                        "					" & strItemOrc.sCOD_LOJA & "," & vbNewLine & _
                        "					" & strItemOrc.sCOD_PRODUTO & "," & vbNewLine & _
                        "					" & strItemOrc.sIDE_SEQFIS & "," & vbNewLine & _
                        "					" & strItemOrc.sDSC_PRODUTO & "," & vbNewLine & _
                        "					" & strItemOrc.dPER_DESC_1.ToString.Replace(",", ".") & "," & vbNewLine & _
                        "					" & strItemOrc.dPER_DESC_2.ToString.Replace(",", ".") & "," & vbNewLine & _
                        "					" & strItemOrc.dPER_DESC_3.ToString.Replace(",", ".") & "," & vbNewLine & _
                        "					" & strItemOrc.dVLR_DESC_1.ToString.Replace(",", ".") & "," & vbNewLine & _
                        "					" & strItemOrc.dVLR_DESC_2.ToString.Replace(",", ".") & "," & vbNewLine & _
                        "					" & strItemOrc.dVLR_DESC_3.ToString.Replace(",", ".") & "," & vbNewLine & _
                        "					" & strItemOrc.sCOD_VENDEDOR & "," & vbNewLine & _
                        "					" & strItemOrc.dVLR_ITEM.ToString.Replace(",", ".") & "," & vbNewLine & _
                        "					" & strItemOrc.dVLR_LIQUIDO.ToString.Replace(",", ".") & "," & vbNewLine & _
                        "					" & strItemOrc.sSTS_ITEM_ORCAMENTO & "," & vbNewLine & _
                        "					" & strItemOrc.dQTD_ATENDIDO.ToString.Replace(",", ".") & "," & vbNewLine & _
                        "					" & strItemOrc.dQTD_PEDIDO.ToString.Replace(",", ".") & "," & vbNewLine & _
                        "					" & strItemOrc.sNRO_LOTE & "," & vbNewLine & _
                        "					" & strItemOrc.sDTA_FABRICACAO & "," & vbNewLine & _
                        "					" & strItemOrc.sDTA_VENCIMENTO & "," & vbNewLine & _
                        "					" & strItemOrc.sFLG_OPERACAO & ")" & vbNewLine & _
                        "					" & vbNewLine & _
                        "END" & vbNewLine & _
                        "ELSE" & vbNewLine & _
                        "BEGIN" & vbNewLine
        ' The update branch rewrites only QTD_ATENDIDO, QTD_PEDIDO and VLR_LIQUIDO, plus the lot
        ' columns below; prices, discounts, description and seller keep their inserted values.
        UpdateOrcItem = UpdateOrcItem & " UPDATE TB_ITENS_ORCAMENTO SET " & vbNewLine & _
                                        " QTD_ATENDIDO = " & strItemOrc.dQTD_ATENDIDO.ToString.Replace(",", ".") & ", " & vbNewLine & _
                                        " QTD_PEDIDO = " & strItemOrc.dQTD_PEDIDO.ToString.Replace(",", ".") & ", " & vbNewLine & _
                                        " VLR_LIQUIDO = " & strItemOrc.dVLR_LIQUIDO.ToString.Replace(",", ".") & " " & vbNewLine
        ' By this point sNRO_LOTE holds the keyword NULL or a quoted literal from the block above,
        ' and that text is what this test compares. When the branch runs, lot, fabrication and
        ' expiry are written together, possibly as NULL.
        If strItemOrc.sNRO_LOTE <> String.Empty Then
            UpdateOrcItem = UpdateOrcItem & ", " & _
                        "NRO_LOTE = " & strItemOrc.sNRO_LOTE & ", " & vbNewLine & _
                        " DTA_FABRICACAO = " & strItemOrc.sDTA_FABRICACAO & ", " & vbNewLine & _
                        " DTA_VENCIMENTO = " & strItemOrc.sDTA_VENCIMENTO & " " & vbNewLine
        End If
        ' The WHERE repeats the five key columns of the existence test, so the update touches the
        ' row that test looked for.
        UpdateOrcItem = UpdateOrcItem & " WHERE " & vbNewLine & _
                                        " COD_LOJA = " & strItemOrc.sCOD_LOJA & " AND " & vbNewLine & _
                                        " NRO_ORCAMENTO = " & strItemOrc.sNRO_ORCAMENTO & " AND " & vbNewLine & _
                                        " DTA_ORCAMENTO = " & strItemOrc.sDTA_ORCAMENTO & " AND " & vbNewLine & _
                                        " COD_PRODUTO = " & strItemOrc.sCOD_PRODUTO & " AND " & vbNewLine & _
                                        " IDE_SEQFIS = " & strItemOrc.sIDE_SEQFIS & vbNewLine
        ' Closes the ELSE block opened at the end of the first assignment; without it the batch
        ' does not parse.
        UpdateOrcItem = UpdateOrcItem & "END" & vbNewLine
    End Function

    ''' <summary>
    ''' Purges a store's budgets dated up to sDtaOrcamento in two passes returned as one batch:
    ''' first status 'U' or 'X', then status 'O' or 'V'. Each pass detaches cards in
    ''' TB_CARTAO_ORCAMENTO, deletes deliveries, items, prescription items, PBM data and payments,
    ''' and deletes the budgets last. There is no As clause, so the return type is Object.
    ''' </summary>
    Public Shared Function DeletaOrcamentoUso(ByVal sCodloja As String, sDtaOrcamento As String)
        ' The first pass's dependent statements find their budgets through EXISTS against
        ' TB_ORCAMENTOS, so they must run while the parent rows still exist; deleting
        ' TB_ORCAMENTOS earlier would leave these dependent rows in place.
        DeletaOrcamentoUso = " UPDATE TB_CARTAO_ORCAMENTO SET " & vbNewLine & _
                    " NRO_ORCAMENTO=NULL, " & vbNewLine & _
                    " DTA_ORCAMENTO=NULL, " & vbNewLine & _
                    " DTA_ULT_ALTERACAO=GETDATE() " & vbNewLine & _
                    " WHERE  " & vbNewLine & _
                    " EXISTS (SELECT 1 FROM TB_ORCAMENTOS O " & vbNewLine & _
                    " WHERE O.NRO_ORCAMENTO = TB_CARTAO_ORCAMENTO.NRO_ORCAMENTO AND O.DTA_ORCAMENTO = TB_CARTAO_ORCAMENTO.DTA_ORCAMENTO AND " & vbNewLine & _
                    " STS_ORCAMENTO IN('U','X') AND " & vbNewLine & _
                    " COD_LOJA='" & sCodloja & "' AND  " & vbNewLine & _
                    " DTA_ORCAMENTO <= '" & sDtaOrcamento & "') " & vbNewLine
        ' Deliveries are also filtered on their own COD_LOJA, in addition to the EXISTS test tying
        ' them to the store's budgets.
        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_ENTREGAS " & vbNewLine & _
                    " WHERE " & vbNewLine & _
                    " EXISTS (SELECT 1 FROM TB_ORCAMENTOS O WHERE O.NRO_ORCAMENTO = TB_ENTREGAS.NRO_ORCAMENTO AND O.DTA_ORCAMENTO = TB_ENTREGAS.DTA_ORCAMENTO AND " & vbNewLine & _
                    " STS_ORCAMENTO IN('U','X') AND " & vbNewLine & _
                    " COD_LOJA= '" & sCodloja & "' AND  " & vbNewLine & _
                    " DTA_ORCAMENTO <= '" & sDtaOrcamento & "') AND " & vbNewLine & _
                    " COD_LOJA ='" & sCodloja & "' " & vbNewLine
        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_ITENS_ORCAMENTO " & vbNewLine & _
                    " WHERE " & vbNewLine & _
                    " EXISTS (SELECT 1 FROM TB_ORCAMENTOS O " & vbNewLine & _
                    " WHERE O.NRO_ORCAMENTO = TB_ITENS_ORCAMENTO.NRO_ORCAMENTO AND O.DTA_ORCAMENTO = TB_ITENS_ORCAMENTO.DTA_ORCAMENTO AND " & vbNewLine & _
                    " STS_ORCAMENTO IN('U','X') AND " & vbNewLine & _
                    " COD_LOJA='" & sCodloja & "' AND  " & vbNewLine & _
                    " DTA_ORCAMENTO <= '" & sDtaOrcamento & "') AND " & vbNewLine & _
                    " COD_LOJA= '" & sCodloja & "' " & vbNewLine
        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_ITENS_RECEITA " & vbNewLine & _
                    " WHERE " & vbNewLine & _
                    " EXISTS (SELECT 1 FROM TB_ORCAMENTOS O " & vbNewLine & _
                    " WHERE O.NRO_ORCAMENTO = TB_ITENS_RECEITA.NRO_ORCAMENTO AND O.DTA_ORCAMENTO = TB_ITENS_RECEITA.DTA_ORCAMENTO AND " & vbNewLine & _
                    " STS_ORCAMENTO IN('U','X') AND " & vbNewLine & _
                    " COD_LOJA='" & sCodloja & "' AND  " & vbNewLine & _
                    " DTA_ORCAMENTO <= '" & sDtaOrcamento & "') AND " & vbNewLine & _
                    " COD_LOJA='" & sCodloja & "' " & vbNewLine
        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_ORCAMENTO_PBM " & vbNewLine & _
                    " WHERE " & vbNewLine & _
                    " EXISTS (SELECT 1 FROM TB_ORCAMENTOS O " & vbNewLine & _
                    " WHERE O.NRO_ORCAMENTO = TB_ORCAMENTO_PBM.NRO_ORCAMENTO AND O.DTA_ORCAMENTO = TB_ORCAMENTO_PBM.DTA_ORCAMENTO AND " & vbNewLine & _
                    " STS_ORCAMENTO IN('U','X') AND " & vbNewLine & _
                    " COD_LOJA='" & sCodloja & "' AND  " & vbNewLine & _
                    " DTA_ORCAMENTO <= '" & sDtaOrcamento & "') AND " & vbNewLine & _
                    " COD_LOJA='" & sCodloja & "' " & vbNewLine
        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_PAGTO_ORCAMENTO " & vbNewLine & _
                    " WHERE " & vbNewLine & _
                    " EXISTS (SELECT 1 FROM TB_ORCAMENTOS O " & vbNewLine & _
                    " WHERE O.NRO_ORCAMENTO = TB_PAGTO_ORCAMENTO.NRO_ORCAMENTO AND O.DTA_ORCAMENTO = TB_PAGTO_ORCAMENTO.DTA_ORCAMENTO AND " & vbNewLine & _
                    " STS_ORCAMENTO IN('U','X') AND " & vbNewLine & _
                    " COD_LOJA='" & sCodloja & "' AND  " & vbNewLine & _
                    " DTA_ORCAMENTO <= '" & sDtaOrcamento & "') AND " & vbNewLine & _
                    " COD_LOJA='" & sCodloja & "' " & vbNewLine
        ' The parent delete comes after the six dependent statements of the first pass and uses
        ' the same status, store and date tests.
        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_ORCAMENTOS  " & vbNewLine & _
                    " WHERE " & vbNewLine & _
                    " STS_ORCAMENTO IN('U','X') AND " & vbNewLine & _
                    " COD_LOJA='" & sCodloja & "' AND  " & vbNewLine & _
                    " DTA_ORCAMENTO <= '" & sDtaOrcamento & "' " & vbNewLine
        ' The second pass matches dependent rows by NRO_ORCAMENTO among the store's 'O'/'V'
        ' budgets, with the row's own DTA_ORCAMENTO bounded by sDtaOrcamento, rather than by the
        ' number-and-date pair of the first pass.
        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_ENTREGAS " & vbNewLine & _
                    " WHERE " & vbNewLine & _
                    " DTA_ORCAMENTO <= '" & sDtaOrcamento & "' AND " & vbNewLine & _
                    " NRO_ORCAMENTO IN (SELECT NRO_ORCAMENTO FROM TB_ORCAMENTOS  WHERE " & vbNewLine & _
                    " STS_ORCAMENTO IN('O','V') AND " & vbNewLine & _
                    " COD_LOJA= '" & sCodloja & "') AND " & vbNewLine & _
                    " COD_LOJA ='" & sCodloja & "' " & vbNewLine
        ' This card update filters card rows only by date and by numbers drawn from the store's
        ' 'O'/'V' budgets; TB_CARTAO_ORCAMENTO gets no store condition of its own here.
        DeletaOrcamentoUso = DeletaOrcamentoUso & " UPDATE TB_CARTAO_ORCAMENTO SET " & vbNewLine & _
                    " NRO_ORCAMENTO=NULL, " & vbNewLine & _
                    " DTA_ORCAMENTO=NULL, " & vbNewLine & _
                    " DTA_ULT_ALTERACAO=GETDATE() " & vbNewLine & _
                    " WHERE  " & vbNewLine & _
                    " DTA_ORCAMENTO <= '" & sDtaOrcamento & "' AND " & vbNewLine & _
                    " NRO_ORCAMENTO IN (SELECT NRO_ORCAMENTO FROM TB_ORCAMENTOS " & vbNewLine & _
                    " WHERE " & vbNewLine & _
                    " STS_ORCAMENTO IN('O','V') AND " & vbNewLine & _
                    " COD_LOJA='" & sCodloja & "') " & vbNewLine
        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_ITENS_ORCAMENTO " & vbNewLine & _
                    " WHERE " & vbNewLine & _
                    " DTA_ORCAMENTO <= '" & sDtaOrcamento & "' AND " & vbNewLine & _
                    " NRO_ORCAMENTO IN (SELECT NRO_ORCAMENTO FROM TB_ORCAMENTOS " & vbNewLine & _
                    " WHERE " & vbNewLine & _
                    " STS_ORCAMENTO IN('O','V') AND " & vbNewLine & _
                    " COD_LOJA='" & sCodloja & "') AND " & vbNewLine & _
                    " COD_LOJA= '" & sCodloja & "' " & vbNewLine
        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_ITENS_RECEITA " & vbNewLine & _
                    " WHERE " & vbNewLine & _
                    " DTA_ORCAMENTO <= '" & sDtaOrcamento & "' AND " & vbNewLine & _
                    " NRO_ORCAMENTO IN (SELECT NRO_ORCAMENTO FROM TB_ORCAMENTOS " & vbNewLine & _
                    " WHERE " & vbNewLine & _
                    " STS_ORCAMENTO IN('O','V') AND " & vbNewLine & _
                    " COD_LOJA='" & sCodloja & "') AND " & vbNewLine & _
                    " COD_LOJA= '" & sCodloja & "' " & vbNewLine
        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_ORCAMENTO_PBM " & vbNewLine & _
                    " WHERE " & vbNewLine & _
                    " DTA_ORCAMENTO <= '" & sDtaOrcamento & "' AND " & vbNewLine & _
                    " NRO_ORCAMENTO IN (SELECT NRO_ORCAMENTO FROM TB_ORCAMENTOS " & vbNewLine & _
                    " WHERE " & vbNewLine & _
                    " STS_ORCAMENTO IN('O','V') AND " & vbNewLine & _
                    " COD_LOJA='" & sCodloja & "') AND " & vbNewLine & _
                    " COD_LOJA= '" & sCodloja & "' " & vbNewLine
        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_PAGTO_ORCAMENTO " & vbNewLine & _
                    " WHERE " & vbNewLine & _
                    " DTA_ORCAMENTO <= '" & sDtaOrcamento & "' AND " & vbNewLine & _
                    " NRO_ORCAMENTO IN (SELECT NRO_ORCAMENTO FROM TB_ORCAMENTOS " & vbNewLine & _
                    " WHERE " & vbNewLine & _
                    " STS_ORCAMENTO IN('O','V') AND " & vbNewLine & _
                    " COD_LOJA='" & sCodloja & "') AND " & vbNewLine & _
                    " COD_LOJA= '" & sCodloja & "' " & vbNewLine
        ' The budgets go last again, after the second pass's dependent rows were matched against
        ' them.
        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_ORCAMENTOS  " & vbNewLine & _
                    " WHERE " & vbNewLine & _
                    " DTA_ORCAMENTO <= '" & sDtaOrcamento & "' AND " & vbNewLine & _
                    " STS_ORCAMENTO IN('O','V') AND " & vbNewLine & _
                    " COD_LOJA= '" & sCodloja & "' " & vbNewLine

    End Function

    Public Shared Function InsertCaixa(ByVal sCodLoja As String, ByVal sCodUsuario As String) As String
        Try
            ' @CODTERMINAL is VARCHAR(2), so a longer terminal code is cut to two characters when
            ' assigned.
            InsertCaixa = " DECLARE @CODTERMINAL VARCHAR(2) " & vbNewLine & _
                        " SELECT @CODTERMINAL = (SELECT TOP 1 COD_TERMINAL FROM TB_TERMINAL WHERE COD_LOJA='" & sCodLoja & "') " & vbNewLine & _
                        " INSERT INTO TB_DADOS_CAIXA (" & vbNewLine & _
                        " COD_LOJA, " & _
                        " COD_USUARIO_SISTEMA, " & vbNewLine & _
                        " COD_TERMINAL, " & _
                        " DTA_ABERTURA, " & vbNewLine & _
                        " DTA_FECHAMENTO, " & _
                        " FLG_DESCONTO, " & vbNewLine & _
                        " FLG_DINHEIRO, " & _
                        " FLG_CHEQUE, " & vbNewLine & _
                        " FLG_CHEQUE_ON, " & _
                        " FLG_CARTAO, " & vbNewLine & _
                        " FLG_CARTAO_ON, " & _
                        " FLG_CONTA_CORRENTE, " & vbNewLine & _
                        " FLG_OUTROS, " & _
                        " FLG_ALTERA_VENDEDOR, " & vbNewLine & _
                        " PER_DESCONTO_MAXIMO, " & _
                        " STS_CAIXA, " & vbNewLine & _
                        " VLR_SALDO, " & _
                        " VLR_LIMITE_SANGRIA, " & vbNewLine & _
                        " VLR_DINHEIRO_VENDAS, " & _
                        " VLR_DINHEIRO_ENTRADA, " & vbNewLine & _
                        " VLR_DINHEIRO_SAIDA, " & _
                        " VLR_DINHEIRO_DEVOLUCAO, " & vbNewLine & _
                        " VLR_CHEQUE_VENDAS," & _
                        " VLR_CHEQUE_ENTRADA, " & vbNewLine & _
                        " VLR_CHEQUE_SAIDA, " & _
                        " VLR_CHEQUE_DEVOLUCAO, " & vbNewLine & _
                        " VLR_CHEQUEON_VENDAS, " & _
                        " VLR_CHEQUEON_ENTRADA, " & vbNewLine & _
                        " VLR_CHEQUEON_SAIDA, " & _
                        " VLR_CHEQUEON_DEVOLUCAO, " & vbNewLine & _
                        " VLR_CARTAO_VENDAS, " & _
                        " VLR_CARTAO_ENTRADA, " & vbNewLine & _
                        " VLR_CARTAO_SAIDA, " & _
                        " VLR_CARTAO_DEVOLUCAO, " & vbNewLine & _
                        " VLR_CARTAOON_VENDAS, " & _
                        " VLR_CARTAOON_ENTRADA, " & vbNewLine & _
                        " VLR_CARTAOON_SAIDA, " & _
                        " VLR_CARTAOON_DEVOLUCAO, " & vbNewLine & _
                        " VLR_CONVENIO_VENDAS, " & _
                        " VLR_CONVENIO_ENTRADA, " & vbNewLine & _
                        " VLR_CONVENIO_SAIDA, " & _
                        " VLR_CONVENIO_DEVOLUCAO, " & vbNewLine & _
                        " VLR_CORRENTE_VENDAS, " & _
                        " VLR_CORRENTE_ENTRADA, " & vbNewLine & _
                        " VLR_CORRENTE_SAIDA, " & _
                        " VLR_CORRENTE_DEVOLUCAO, " & vbNewLine & _
                        " VLR_CLIENTE_VENDAS, " & _
                        " VLR_CLIENTE_ENTRADA, " & vbNewLine & _
                        " VLR_CLIENTE_SAIDA, " & _
                        " VLR_CLIENTE_DEVOLUCAO, " & vbNewLine & _
                        " VLR_OUTROS_VENDAS, " & _
                        " VLR_OUTROS_ENTRADA, " & vbNewLine & _
                        " VLR_OUTROS_SAIDA, " & _
                        " VLR_OUTROS_DEVOLUCAO, " & vbNewLine & _
                        " DTA_ULT_ALTERACAO, " & _
                        " FLG_DIGITA_QUANTIDADE " & vbNewLine & _
                        " ) VALUES ( " & vbNewLine & _
                        " '" & sCodLoja & "', " & _
                        " '" & sCodUsuario & "', " & vbNewLine & _
                        " @CODTERMINAL, " & _
                        " GETDATE(), " & vbNewLine & _
                        " NULL, " & _
                        " 'N', " & vbNewLine & _
                        " 'S', " & _
                        " 'S', " & vbNewLine & _
                        " 'N', " & _
                        " 'S', " & vbNewLine & _
                        " 'N', " & _
                        " 'S', " & vbNewLine & _
                        " 'S', " & _
                        " 'N', " & vbNewLine & _
                        " 0, " & _
                        " 'I', " & vbNewLine & _
                        " 0, " & _
                        " 0, " & vbNewLine & _
                        " 0, " & _
                        " 0, " & vbNewLine & _
                        " 0, " & _
                        " 0, " & vbNewLine & _
                        " 0, " & _
                        " 0, " & vbNewLine & _
                        " 0, " & _
                        " 0, " & vbNewLine & _
                        " 0, " & _
                        " 0, " & vbNewLine & _
                        " 0, " & _
                        " 0, " & vbNewLine & _
                        " 0, " & _
                        " 0, " & vbNewLine & _
                        " 0, " & _
                        " 0, " & vbNewLine & _
                        " 0, " & _
                        " 0, " & vbNewLine & _
                        " 0, " & _
                        " 0, " & vbNewLine & _
                        " 0, " & _
                        " 0, " & vbNewLine & _
                        " 0, " & _
                        " 0, " & vbNewLine & _
                        " 0, " & _
                        " 0, " & vbNewLine & _
                        " 0, " & _
                        " 0, " & vbNewLine & _
                        " 0, " & _
                        " 0, " & vbNewLine & _
                        " 0, " & _
                        " 0, " & vbNewLine & _
                        " 0, " & _
                        " 0, " & vbNewLine & _
                        " 0, " & _
                        " 0, " & vbNewLine & _
                        " 0, " & _
                        " 0, " & vbNewLine & _
                        " GETDATE(), " & _
                        " 'N') " & vbNewLine
        Catch ex As Exception
            ' Failure while building returns an empty string.
            InsertCaixa = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists a store's registers whose status is in sStsCaixa, which is pasted raw inside IN (...),
    ''' so the caller passes quoted codes such as 'I','F'. There is no As clause, so the return type
    ''' is Object. Each balance is sales plus entries minus exits minus returns: 500 + 100 − 50 − 20
    ''' = 530 in cash. A NULL in any of the four terms makes the sum NULL, which ISNULL shows as 0.
    ''' </summary>
    Public Shared Function SelectCaixa(ByVal sCodloja As String, ByVal sStsCaixa As String)
        Try
            ' SALDO_DINHEIRO and SALDO_CHEQUE are computed from the counters, not read from
            ' VLR_SALDO.
            SelectCaixa = "   SELECT DC.COD_USUARIO_SISTEMA," & vbNewLine & _
                            "     U.DSC_USUARIO_SISTEMA," & vbNewLine & _
                            "     ISNULL(DC.VLR_DINHEIRO_VENDAS + DC.VLR_DINHEIRO_ENTRADA - DC.VLR_DINHEIRO_SAIDA - DC.VLR_DINHEIRO_DEVOLUCAO, 0) AS SALDO_DINHEIRO," & vbNewLine & _
                            "     ISNULL(DC.VLR_CHEQUE_VENDAS + DC.VLR_CHEQUE_ENTRADA - DC.VLR_CHEQUE_SAIDA - DC.VLR_CHEQUE_DEVOLUCAO, 0) AS SALDO_CHEQUE" & vbNewLine & _
                            "  FROM TB_DADOS_CAIXA DC" & vbNewLine & _
                            "     LEFT OUTER JOIN TB_USUARIO_SISTEMA U" & vbNewLine & _
                            "        ON U.COD_USUARIO_SISTEMA=DC.COD_USUARIO_SISTEMA " & vbNewLine & _
                            "  WHERE DC.COD_LOJA='" & sCodloja & "' AND DC.STS_CAIXA IN (" & sStsCaixa & ")" & vbNewLine
        Catch ex As Exception
            SelectCaixa = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns rows when the system user 'LOJA' exists with ST_REG 'A' and either has an access row
    ''' for this store or has no access rows at all. In the second case the outer join yields a NULL
    ''' COD_LOJA. An empty result means that user is missing, inactive, or tied only to other
    ''' stores; DISTINCT keeps one row per store code.
    ''' </summary>
    Public Shared Function SelectCaixaLoja(ByVal sCodLoja As String) As String
        Try
            SelectCaixaLoja = " SELECT  DISTINCT A.COD_LOJA, " & _
              "  US.ST_REG " & vbNewLine & _
            "FROM TB_USUARIO_SISTEMA US " & vbNewLine & _
            "LEFT OUTER JOIN TB_ACESSOS A ON " & vbNewLine & _
            "A.COD_USUARIO_SISTEMA = US.COD_USUARIO_SISTEMA " & vbNewLine & _
            "WHERE " & _
            " US.COD_USUARIO_SISTEMA='LOJA' AND " & _
            " US.ST_REG='A' AND " & vbNewLine & _
            " (COD_LOJA='" & sCodLoja & "' OR COD_LOJA IS NULL)"
        Catch ex As Exception
            SelectCaixaLoja = String.Empty
        End Try
    End Function

    Public Shared Function SelectFechamentoDiarioAutorizado() As String

        Dim sSql As String


        ' The UPDATE repeats the empty-flag condition. Each branch ends in one SELECT of
        ' flg_fechamento, which returns no row when the store does not exist.
        sSql = " begin transaction " & vbNewLine & " " & vbNewLine &
            " if exists(" & vbNewLine &
            "       select top 1 " & vbNewLine &
            "             flg_fechamento " & vbNewLine &
            "          from " & vbNewLine &
            "             tb_empresas with (XLOCK, ROWLOCK) " & vbNewLine &
            "          where " & vbNewLine &
            "             cod_loja = @codloja " & vbNewLine &
            "             and isnull(flg_fechamento, '') = '') " & vbNewLine &
            " begin " & vbNewLine &
            "    update " & vbNewLine &
            "          tb_empresas " & vbNewLine &
            "       set " & vbNewLine &
            "          flg_fechamento = @flgfechamento " & vbNewLine &
            "       where " & vbNewLine &
            "          cod_loja = @codloja " & vbNewLine &
            "          and isnull(flg_fechamento, '') = '' " & vbNewLine &
            "    select @flgfechamento as flg_fechamento " & vbNewLine & " " & vbNewLine &
            " end " & vbNewLine &
            " else " & vbNewLine &
            " begin " & vbNewLine &
            "    select isnull(flg_fechamento, '') as flg_fechamento " & vbNewLine &
            "       from " & vbNewLine &
            "          tb_empresas " & vbNewLine &
            "       where " & vbNewLine &
            "          cod_loja = @codloja " & vbNewLine & " " & vbNewLine &
            " end " & vbNewLine & " " & vbNewLine &
            " commit transaction " & vbNewLine & "  " & vbNewLine

        SelectFechamentoDiarioAutorizado = sSql

    End Function

    ''' <summary>
    ''' Reads the store's TB_EMPRESAS row: all columns when bAll is True, otherwise only
    ''' DTA_FATURAMENTO, the billing date that UpdateFaturamento, UpdateFatat and Restauracao write.
    ''' </summary>
    Public Shared Function SelectLoja(ByVal sCodLoja As String, bAll As Boolean) As String
        Try
            If bAll Then
                SelectLoja = " SELECT TB_EMPRESAS.* " & vbNewLine
            Else
                SelectLoja = " SELECT DTA_FATURAMENTO " & vbNewLine
            End If
            SelectLoja = SelectLoja & _
        " FROM TB_EMPRESAS " & vbNewLine & _
        " WHERE " & _
        " COD_LOJA='" & sCodLoja & "'"
        Catch ex As Exception
            SelectLoja = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists a store's budgets dated up to the end of sData whose status is not 'Q', 'C' or 'D'.
    ''' </summary>
    Public Shared Function SelectOrcamentoAberto(ByVal sCodLoja As String, ByVal sData As String) As String
        Try
            ' sData must be a bare date, because ' 23:59:59' is appended to it; a budget stamped
            ' within the last fraction of that second is not included.
            SelectOrcamentoAberto = " SELECT " & _
            " NRO_ORCAMENTO, " & _
            " DTA_ORCAMENTO " & _
            " FROM TB_ORCAMENTOS " & vbNewLine & _
            " WHERE   COD_LOJA='" & sCodLoja & "'" & vbNewLine & _
            "  AND DTA_ORCAMENTO<='" & sData & " 23:59:59'" & vbNewLine & _
            "  AND STS_ORCAMENTO NOT IN ('Q','C','D')" & vbNewLine
        Catch ex As Exception
            SelectOrcamentoAberto = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Counts a store's budgets in status 'U' or 'X', the statuses removed by the first pass of
    ''' DeletaOrcamentoUso; USO is 0 when none exist.
    ''' </summary>
    Public Shared Function SelectOrcamentoUso(ByVal sCodLoja As String) As String
        Try
            SelectOrcamentoUso = " SELECT  COUNT(*) AS USO FROM TB_ORCAMENTOS " & vbNewLine & _
            " WHERE   COD_LOJA='" & sCodLoja & "'" & vbNewLine & _
            "  AND STS_ORCAMENTO IN ('U','X')" & vbNewLine
        Catch ex As Exception
            SelectOrcamentoUso = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Copies each of the store's sequence counters into NRO_SEQUENCIAL_BACKUP and stamps the
    ''' change time. There is no As clause, so the return type is Object. The correlated subquery
    ''' matches on store, terminal and type, so each row gets its own NRO_SEQUENCIAL (318 becomes
    ''' backup 318), as long as those three columns identify one row. Restauracao later restores
    ''' type 'O' from this backup.
    ''' </summary>
    Public Shared Function UpdateBkpNroOrcamento(ByVal sCodLoja As String)
        Try
            ' The subquery reads the same table being updated; SQL Server takes the values as they
            ' stood before the statement changed anything.
            UpdateBkpNroOrcamento = " UPDATE TB_NUMERO_SEQ  SET " & vbNewLine & _
                                    " NRO_SEQUENCIAL_BACKUP=(SELECT S.NRO_SEQUENCIAL " & vbNewLine & _
                                    "                            FROM TB_NUMERO_SEQ S" & vbNewLine & _
                                    "                             WHERE S.COD_LOJA = TB_NUMERO_SEQ.COD_LOJA " & vbNewLine & _
                                    "                             AND S.COD_TERMINAL=TB_NUMERO_SEQ.COD_TERMINAL " & vbNewLine & _
                                    "                             AND S.COD_TIPO_SEQUENCIAL =TB_NUMERO_SEQ.COD_TIPO_SEQUENCIAL), " & vbNewLine & _
                                    " DTA_ULT_ALTERACAO = GETDATE()" & vbNewLine & _
                                    " WHERE " & vbNewLine & _
                                    " TB_NUMERO_SEQ.COD_LOJA='" & sCodLoja & "'" & vbNewLine
        Catch ex As Exception
            UpdateBkpNroOrcamento = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Adds cheque, cash and balance amounts to the store's 'LOJA' register row. The amounts arrive
    ''' as text, have commas turned into dots and are sent unquoted, so "150,75" becomes 150.75. A
    ''' Nothing argument throws on Replace and the Catch returns an empty string. VerificaCaixaLoja
    ''' checks whether the row this UPDATE targets exists.
    ''' </summary>
    Public Shared Function UpdateCaixaLoja(ByVal sCodLoja As String, ByVal sVlrCheque As String, ByVal sVlrDinheiro As String, ByVal sSaldo As String) As String
        Try
            ' VLR_SALDO grows by sSaldo independently of the other two amounts; nothing here ties
            ' the three together.
            UpdateCaixaLoja = " UPDATE TB_DADOS_CAIXA SET " & vbNewLine & _
                            " VLR_CHEQUE_ENTRADA = VLR_CHEQUE_ENTRADA +" & _
                            sVlrCheque.Replace(",", ".") & ", " & vbNewLine & _
                            " VLR_DINHEIRO_ENTRADA =VLR_DINHEIRO_ENTRADA+" & _
                            sVlrDinheiro.Replace(",", ".") & ", " & vbNewLine & _
                            " VLR_SALDO =VLR_SALDO+" & sSaldo.Replace(",", ".") & ", " & vbNewLine & _
                            " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine & _
                            " WHERE " & _
                            " COD_LOJA='" & sCodLoja & "' AND " & _
                            " COD_USUARIO_SISTEMA = 'LOJA'"
        Catch ex As Exception
            UpdateCaixaLoja = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Shifts the billing date: the current DTA_FATURAMENTO moves into DTA_FATURAMENTO_ANTERIOR and
    ''' sFatat becomes the new one. There is no As clause, so the return type is Object. SQL Server
    ''' evaluates every right-hand side against the row as it was before the update, so the order of
    ''' the two SET items does not matter. Restauracao reverses this shift.
    ''' </summary>
    Public Shared Function UpdateFaturamento(ByVal sCodLoja As String, ByVal sFatat As String)
        Try
            ' sFatat is quoted and converted by the server, so it must be in a form SQL Server
            ' reads as a date.
            UpdateFaturamento = " UPDATE TB_EMPRESAS SET" & vbNewLine & _
                                " DTA_FATURAMENTO_ANTERIOR = DTA_FATURAMENTO," & vbNewLine & _
                                " DTA_FATURAMENTO ='" & sFatat & "'," & vbNewLine & _
                                " DTA_ULT_ALTERACAO = GETDATE()" & vbNewLine & _
                                " WHERE  COD_LOJA='" & sCodLoja & "'" & vbNewLine
        Catch ex As Exception
            UpdateFaturamento = String.Empty
        End Try
    End Function

    Public Shared Function UpdateFechamentoDiarioLiberado() As String

        Dim sSql As String


        sSql = " update " & vbNewLine &
            "       tb_empresas " & vbNewLine &
            "    set " & vbNewLine &
            "       flg_fechamento = @flgfechamento " & vbNewLine &
            "    where " & vbNewLine &
            "       cod_loja = @codloja " & vbNewLine & " " & vbNewLine

        UpdateFechamentoDiarioLiberado = sSql

    End Function

    ''' <summary>
    ''' Returns the 'LOJA' user code when the store has a register row for that user, and no row
    ''' otherwise; UpdateCaixaLoja updates exactly the row this query finds.
    ''' </summary>
    Public Shared Function VerificaCaixaLoja(ByVal sCodLoja As String) As String
        Try
            VerificaCaixaLoja = " SELECT  COD_USUARIO_SISTEMA " & _
                                " FROM TB_DADOS_CAIXA " & vbNewLine & _
                                " WHERE  COD_LOJA='" & sCodLoja & "' AND " & _
                                " COD_USUARIO_SISTEMA = 'LOJA'"
        Catch ex As Exception
            VerificaCaixaLoja = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Closes registers of a store: it zeroes the four counters of nine payment kinds plus PIX and
    ''' the balance, sets status 'F', and stamps the closing and change times. There is no As
    ''' clause, so the return type is Object. sCaixa sits inside one pair of quotes within IN, so a
    ''' plain value matches a single user code.
    ''' </summary>
    Public Shared Function ZeraCaixa(ByVal sCodLoja As String, ByVal sCaixa As String)
        Try
            ' VLR_LIMITE_SANGRIA is not reset, and the PIX counters zeroed here are not among the
            ' columns InsertCaixa lists.
            ZeraCaixa = "  UPDATE TB_DADOS_CAIXA SET " & vbNewLine & _
                        " VLR_CARTAO_DEVOLUCAO=0, " & vbNewLine & _
                        " VLR_CARTAO_ENTRADA=0," & vbNewLine & _
                        " VLR_CARTAO_SAIDA=0," & vbNewLine & _
                        " VLR_CARTAO_VENDAS=0," & vbNewLine & _
                        " VLR_CARTAOON_DEVOLUCAO=0," & vbNewLine & _
                        " VLR_CARTAOON_ENTRADA=0," & vbNewLine & _
                        " VLR_CARTAOON_SAIDA=0," & vbNewLine & _
                        " VLR_CARTAOON_VENDAS=0," & vbNewLine & _
                        " VLR_CHEQUE_DEVOLUCAO=0," & vbNewLine & _
                        " VLR_CHEQUE_ENTRADA=0," & vbNewLine & _
                        " VLR_CHEQUE_SAIDA=0," & vbNewLine & _
                        " VLR_CHEQUE_VENDAS=0," & vbNewLine & _
                        " VLR_CHEQUEON_DEVOLUCAO=0," & vbNewLine & _
                        " VLR_CHEQUEON_ENTRADA=0," & vbNewLine & _
                        " VLR_CHEQUEON_SAIDA=0," & vbNewLine & _
                        " VLR_CHEQUEON_VENDAS=0," & vbNewLine & _
                        " VLR_CLIENTE_DEVOLUCAO=0," & vbNewLine & _
                        " VLR_CLIENTE_ENTRADA=0," & vbNewLine & _
                        " VLR_CLIENTE_SAIDA=0," & vbNewLine & _
                        " VLR_CLIENTE_VENDAS=0," & vbNewLine & _
                        " VLR_CONVENIO_DEVOLUCAO=0," & vbNewLine & _
                        " VLR_CONVENIO_ENTRADA=0," & vbNewLine & _
                        " VLR_CONVENIO_SAIDA=0," & vbNewLine & _
                        " VLR_CONVENIO_VENDAS=0," & vbNewLine & _
                        " VLR_CORRENTE_DEVOLUCAO=0," & vbNewLine & _
                        " VLR_CORRENTE_ENTRADA=0," & vbNewLine & _
                        " VLR_CORRENTE_SAIDA=0," & vbNewLine & _
                        " VLR_CORRENTE_VENDAS=0," & vbNewLine & _
                        " VLR_DINHEIRO_DEVOLUCAO=0," & vbNewLine & _
                        " VLR_DINHEIRO_ENTRADA=0," & vbNewLine & _
                        " VLR_DINHEIRO_SAIDA=0," & vbNewLine & _
                        " VLR_DINHEIRO_VENDAS=0," & vbNewLine & _
                        " VLR_OUTROS_DEVOLUCAO=0," & vbNewLine & _
                        " VLR_OUTROS_ENTRADA=0," & vbNewLine & _
                        " VLR_OUTROS_SAIDA=0," & vbNewLine & _
                        " VLR_OUTROS_VENDAS = 0, " & vbNewLine & _
                        " VLR_PIX_DEVOLUCAO=0," & vbNewLine & _
                        " VLR_PIX_ENTRADA=0," & vbNewLine & _
                        " VLR_PIX_SAIDA=0," & vbNewLine & _
                        " VLR_PIX_VENDAS = 0, " & vbNewLine & _
                        " VLR_SALDO=0," & vbNewLine & _
                        " STS_CAIXA = 'F'," & vbNewLine & _
                        " DTA_FECHAMENTO=GETDATE(), " & vbNewLine & _
                        " DTA_ULT_ALTERACAO = GETDATE()" & vbNewLine & _
                        " WHERE  COD_LOJA ='" & sCodLoja & "' AND " & _
                        " COD_USUARIO_SISTEMA IN('" & sCaixa & "') " & vbNewLine
        Catch ex As Exception
            ZeraCaixa = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists terminals whose printer code is not in sTipo, a raw comma-separated list placed inside
    ''' NOT IN (...). There is no As clause, so the return type is Object. A terminal with a NULL
    ''' printer code is not returned, because NOT IN is unknown for NULL.
    ''' </summary>
    Public Shared Function SelectTerminalNotIn(ByVal sTipo As String)
        Try
            ' An empty sTipo produces NOT IN (), which SQL Server rejects, so at least one code
            ' must be passed.
            SelectTerminalNotIn = "SELECT COD_TERMINAL FROM TB_TERMINAL WHERE COD_IMPRESSORA_FISCAL not in (" & sTipo & ")"
        Catch ex As Exception
            SelectTerminalNotIn = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Counts a store's sales on one day. The timestamp is rendered with style 112, so sDtFatat
    ''' must be yyyymmdd; any time of that day then matches, and QTD_VENDA 0 means no sales.
    ''' </summary>
    Public Shared Function SelectVda(ByVal sCodLoja As String, ByVal sDtFatat As String) As String
        SelectVda = " SELECT " & vbNewLine & _
                    " count(*) AS QTD_VENDA " & vbNewLine & _
                    " FROM TB_VENDAS " & vbNewLine & _
                    " WHERE " & vbNewLine & _
                    " COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine & _
                    " CONVERT(VARCHAR,DTA_HRA_VENDA,112) = '" & sDtFatat & "' " & vbNewLine
    End Function

    ''' <summary>
    ''' Sets the billing date directly without copying the old value into DTA_FATURAMENTO_ANTERIOR,
    ''' so a later Restauracao falls back to whatever that column already held.
    ''' </summary>
    Public Shared Function UpdateFatat(ByVal sCodLoja As String, ByVal sDtFatat As String) As String
        UpdateFatat = " UPDATE TB_EMPRESAS SET " & vbNewLine & _
                      " DTA_FATURAMENTO ='" & sDtFatat & "' " & vbNewLine & _
                      " WHERE " & vbNewLine & _
                      " COD_LOJA = '" & sCodLoja & "'" & vbNewLine
    End Function

    ''' <summary>
    ''' Rebuilds the auxiliary product table from scratch. The DELETE has no WHERE, so rows of all
    ''' stores go, and the INSERT refills it across stores. It takes active products with positive
    ''' stock whose DSC_CEST and DSC_CLASSIFICACAO form one of the listed pairs. QTA_VENDIDO starts
    ''' at 0 for Gravavendido to fill, and GeraLista reads the result, so this must run before both.
    ''' </summary>
    Public Shared Function IniciaProdAuxiliar() As String
        'LIMPA TABELA DE PRODUTOS AUXILIARES
        IniciaProdAuxiliar = "DELETE TB_PRODUTO_AUXILIAR " & vbNewLine

        ' ISNULL(PE.STATUS_PRODUTO,'A') would accept a missing status, but the positive-stock test
        ' already needs a stock row. The fiscal-operation join has no store condition, so several
        ' matching 'V' principal operations for one classification insert the product more than
        ' once. One entry tests DSC_CEST alone, and several codes appear with more than one
        ' classification.
        IniciaProdAuxiliar = IniciaProdAuxiliar & "INSERT INTO TB_PRODUTO_AUXILIAR(" & vbNewLine & _
                            " COD_PRODUTO," & vbNewLine & _
                            " COD_LOJA," & vbNewLine & _
                            " DSC_PRODUTO," & vbNewLine & _
                            " QTA_ESTOQUE," & vbNewLine & _
                            " QTA_VENDIDO, " & vbNewLine & _
                            " DSC_CEST," & vbNewLine & _
                            " DSC_CLASSIFICACAO," & vbNewLine & _
                            " COD_TRIBUTACAO, " & vbNewLine & _
                            " COD_SITUACAO," & vbNewLine & _
                            " PER_TRIBUTACAO, " & vbNewLine & _
                            " DTA_ULT_ALTERACAO)" & vbNewLine & _
                            " ((SELECT" & vbNewLine & _
                            " PB.COD_PRODUTO," & vbNewLine & _
                            " PE.COD_LOJA," & vbNewLine & _
                            " PB.DSC_PRODUTO," & vbNewLine & _
                            " PE.QTA_ESTOQUE," & vbNewLine & _
                            " 0," & vbNewLine & _
                            " PB.DSC_CEST," & vbNewLine & _
                            " C.DSC_CLASSIFICACAO," & vbNewLine & _
                            " OP.COD_TRIBUTACAO," & vbNewLine & _
                            " OP.COD_SITUACAO," & vbNewLine & _
                            " OP.PER_TRIBUTACAO," & vbNewLine & _
                            " GETDATE() " & vbNewLine & _
                            " FROM TB_PRODUTO_BASICO (NOLOCK) PB " & vbNewLine & _
                            " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) PE ON" & vbNewLine & _
                            " PE.COD_PRODUTO = PB.COD_PRODUTO" & vbNewLine & _
                            " LEFT OUTER JOIN TB_CLASSIFICACAO (NOLOCK) C ON" & vbNewLine & _
                            " C.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO" & vbNewLine & _
                            " LEFT OUTER JOIN TB_OPERACAO_FISCAL (NOLOCK) OP ON" & vbNewLine & _
                            " OP.COD_CLASSIFICACAO = C.COD_CLASSIFICACAO AND" & vbNewLine & _
                            " OP.FLG_TIPO_OPERACAO = 'V' AND" & vbNewLine & _
                            " OP.FLG_PRINCIPAL = 'S'" & vbNewLine & _
                            " WHERE" & vbNewLine & _
                            " ISNULL(PE.STATUS_PRODUTO,'A') = 'A' AND " & vbNewLine &
                            " ISNULL(PE.QTA_ESTOQUE,0) > 0 AND " & vbNewLine &
                            " ((DSC_CEST = '2000100'	AND DSC_CLASSIFICACAO = '12119090') or" & vbNewLine &
                            " (DSC_CEST = '2000101'	AND DSC_CLASSIFICACAO = '12119090') or" & vbNewLine &
                            " (DSC_CEST = '2000200'	AND DSC_CLASSIFICACAO = '27121000') or" & vbNewLine &
                            " (DSC_CEST = '2000300'	AND DSC_CLASSIFICACAO = '28142000') or" & vbNewLine &
                            " (DSC_CEST = '2000400'	AND DSC_CLASSIFICACAO = '28470000') or" & vbNewLine &
                            " (DSC_CEST = '2000500'	AND DSC_CLASSIFICACAO = '30067000') or" & vbNewLine &
                            " (DSC_CEST = '2000600'	AND DSC_CLASSIFICACAO = '3301') or" & vbNewLine &
                            " (DSC_CEST = '2000700'	AND DSC_CLASSIFICACAO = '33030010') or" & vbNewLine &
                            " (DSC_CEST = '2000800'	AND DSC_CLASSIFICACAO = '33030020') or" & vbNewLine &
                            " (DSC_CEST = '2000900'	AND DSC_CLASSIFICACAO = '33041000') or" & vbNewLine &
                            " (DSC_CEST = '2001000'	AND DSC_CLASSIFICACAO = '33042010') or" & vbNewLine &
                            " (DSC_CEST = '2001100'	AND DSC_CLASSIFICACAO = '33042090') or" & vbNewLine &
                            " (DSC_CEST = '2001200'	AND DSC_CLASSIFICACAO = '33043000') or" & vbNewLine &
                            " (DSC_CEST = '2001300'	AND DSC_CLASSIFICACAO = '33049100') or" & vbNewLine &
                            " (DSC_CEST = '2001400'	AND DSC_CLASSIFICACAO = '33049910') or" & vbNewLine &
                            " (DSC_CEST = '2001500'	AND DSC_CLASSIFICACAO = '33049990') or	" & vbNewLine &
                            " (DSC_CEST = '2001600'	AND DSC_CLASSIFICACAO = '33049990') OR" & vbNewLine &
                            " (DSC_CEST = '2001700'	AND DSC_CLASSIFICACAO = '33051000') OR	" & vbNewLine &
                            " (DSC_CEST = '2001800'	AND DSC_CLASSIFICACAO = '33052000') OR	" & vbNewLine &
                            " (DSC_CEST = '2001900'	AND DSC_CLASSIFICACAO = '33053000') OR	" & vbNewLine &
                            " (DSC_CEST = '2002000'	AND DSC_CLASSIFICACAO = '33059000') OR" & vbNewLine &
                            " (DSC_CEST = '2002100'	AND DSC_CLASSIFICACAO = '33059000') OR" & vbNewLine &
                            " (DSC_CEST = '2002200'	AND DSC_CLASSIFICACAO = '33059000') OR	" & vbNewLine &
                            " (DSC_CEST = '2002300'	AND DSC_CLASSIFICACAO = '33061000') OR	" & vbNewLine &
                            " (DSC_CEST = '2002400'	AND DSC_CLASSIFICACAO = '33062000') OR" & vbNewLine &
                            " (DSC_CEST = '2002500'	AND DSC_CLASSIFICACAO = '33069000') OR	" & vbNewLine &
                            " (DSC_CEST = '2002600'	AND DSC_CLASSIFICACAO = '33071000') OR	" & vbNewLine &
                            " (DSC_CEST = '2002700'	AND DSC_CLASSIFICACAO = '33072010') OR	" & vbNewLine &
                            " (DSC_CEST = '2002701'	AND DSC_CLASSIFICACAO = '33072010') OR	" & vbNewLine &
                            " (DSC_CEST = '2002800'	AND DSC_CLASSIFICACAO = '33072010') OR" & vbNewLine &
                            " (DSC_CEST = '2002900'	AND DSC_CLASSIFICACAO = '33072090') OR	" & vbNewLine &
                            " (DSC_CEST = '2002901'	AND DSC_CLASSIFICACAO = '33072090') OR	" & vbNewLine &
                            " (DSC_CEST = '2003000'	AND DSC_CLASSIFICACAO = '33072090') OR	" & vbNewLine &
                            " (DSC_CEST = '2003100'	AND DSC_CLASSIFICACAO = '33073000') OR	" & vbNewLine &
                            " (DSC_CEST = '2003200'	AND DSC_CLASSIFICACAO = '33079000') OR	" & vbNewLine &
                            " (DSC_CEST = '2003201'	AND DSC_CLASSIFICACAO = '33079000') OR	" & vbNewLine &
                            " (DSC_CEST = '2003300'	AND DSC_CLASSIFICACAO = '33079000') OR	" & vbNewLine &
                            " (DSC_CEST = '2003400'	AND DSC_CLASSIFICACAO = '34011190') OR	" & vbNewLine &
                            " (DSC_CEST = '2003401'	AND DSC_CLASSIFICACAO = '34011190') OR	" & vbNewLine &
                            " (DSC_CEST = '2003500'	AND DSC_CLASSIFICACAO = '34011900') OR	" & vbNewLine &
                            " (DSC_CEST = '2003501') OR" & vbNewLine &
                            " (DSC_CEST = '2003600'	AND DSC_CLASSIFICACAO = '34012010') OR" & vbNewLine &
                            " (DSC_CEST = '2003700'	AND DSC_CLASSIFICACAO = '34013000') OR" & vbNewLine &
                            " (DSC_CEST = '2003800'	AND DSC_CLASSIFICACAO = '40149010') OR	" & vbNewLine &
                            " (DSC_CEST = '2003900'	AND DSC_CLASSIFICACAO = '40149090') OR	" & vbNewLine &
                            " (DSC_CEST = '2004000'	AND DSC_CLASSIFICACAO = '39249000') OR	" & vbNewLine &
                            " (DSC_CEST = '2004000'	AND DSC_CLASSIFICACAO = '39269040') OR	" & vbNewLine &
                            " (DSC_CEST = '2004000'	AND DSC_CLASSIFICACAO = '39269090') OR" & vbNewLine &
                            " (DSC_CEST = '2004100'	AND DSC_CLASSIFICACAO = '42021') OR	" & vbNewLine &
                            " (DSC_CEST = '2004200'	AND DSC_CLASSIFICACAO = '48181000') OR	" & vbNewLine &
                            " (DSC_CEST = '2004300'	AND DSC_CLASSIFICACAO = '48181000') OR	" & vbNewLine &
                            " (DSC_CEST = '2004400'	AND DSC_CLASSIFICACAO = '48182000') OR	" & vbNewLine &
                            " (DSC_CEST = '2004500'	AND DSC_CLASSIFICACAO = '48182000') OR	" & vbNewLine &
                            " (DSC_CEST = '2004700'	AND DSC_CLASSIFICACAO = '48189090') OR	" & vbNewLine &
                            " (DSC_CEST = '2004600'	AND DSC_CLASSIFICACAO = '48183000') OR	" & vbNewLine &
                            " (DSC_CEST = '2004800'	AND DSC_CLASSIFICACAO = '96190000') OR	" & vbNewLine &
                            " (DSC_CEST = '2004801'	AND DSC_CLASSIFICACAO = '96190000') OR	" & vbNewLine &
                            " (DSC_CEST = '2004900'	AND DSC_CLASSIFICACAO = '96190000') OR	" & vbNewLine &
                            " (DSC_CEST = '2005000'	AND DSC_CLASSIFICACAO = '96190000') OR	" & vbNewLine &
                            " (DSC_CEST = '2005100'	AND DSC_CLASSIFICACAO = '56012190') OR	" & vbNewLine &
                            " (DSC_CEST = '2005200'	AND DSC_CLASSIFICACAO = '56039290') OR	" & vbNewLine &
                            " (DSC_CEST = '2005300'	AND DSC_CLASSIFICACAO = '82032090') OR	" & vbNewLine &
                            " (DSC_CEST = '2005400'	AND DSC_CLASSIFICACAO = '82141000') OR	" & vbNewLine &
                            " (DSC_CEST = '2005500'	AND DSC_CLASSIFICACAO = '82142000') OR	" & vbNewLine &
                            " (DSC_CEST = '2005600'	AND DSC_CLASSIFICACAO = '90251110') OR	" & vbNewLine &
                            " (DSC_CEST = '2005600'	AND DSC_CLASSIFICACAO = '90251990') OR	" & vbNewLine &
                            " (DSC_CEST = '2005700'	AND DSC_CLASSIFICACAO = '96032') OR	" & vbNewLine &
                            " (DSC_CEST = '2005800'	AND DSC_CLASSIFICACAO = '96032100') OR	" & vbNewLine &
                            " (DSC_CEST = '2005900'	AND DSC_CLASSIFICACAO = '96033000') OR	" & vbNewLine &
                            " (DSC_CEST = '2006000'	AND DSC_CLASSIFICACAO = '96050000') OR	" & vbNewLine &
                            " (DSC_CEST = '2006100'	AND DSC_CLASSIFICACAO = '9615') OR	" & vbNewLine &
                            " (DSC_CEST = '2006200'	AND DSC_CLASSIFICACAO = '96162000') OR	" & vbNewLine &
                            " (DSC_CEST = '2006300'	AND DSC_CLASSIFICACAO = '39233000') OR  	" & vbNewLine &
                            " (DSC_CEST = '2006300'	 AND DSC_CLASSIFICACAO = '39249000') OR 	" & vbNewLine &
                            " (DSC_CEST = '2006300'	AND DSC_CLASSIFICACAO = '39241000') OR	" & vbNewLine &
                            " (DSC_CEST = '2006300'	AND DSC_CLASSIFICACAO = '40149090') OR	" & vbNewLine &
                            " (DSC_CEST = '2006300'	AND DSC_CLASSIFICACAO = '70102000') OR	" & vbNewLine &
                            " (DSC_CEST = '2006400'	AND DSC_CLASSIFICACAO = '82121020') OR	" & vbNewLine &
                            " (DSC_CEST = '2006400'	 AND DSC_CLASSIFICACAO = '82122010') OR	" & vbNewLine &
                            " (DSC_CEST = '1300100'	AND DSC_CLASSIFICACAO = '3003') OR	 " & vbNewLine &
                            " (DSC_CEST = '1300100'	AND DSC_CLASSIFICACAO = '3004') OR	 " & vbNewLine &
                            " (DSC_CEST = '1300101'	AND DSC_CLASSIFICACAO = '3003') OR	 " & vbNewLine &
                            " (DSC_CEST = '1300101'	AND DSC_CLASSIFICACAO = '3004') OR	 " & vbNewLine &
                            " (DSC_CEST = '1300102'	AND DSC_CLASSIFICACAO = '3003') OR	  " & vbNewLine &
                            " (DSC_CEST = '1300102'	AND DSC_CLASSIFICACAO = '3004') OR" & vbNewLine &
                            " (DSC_CEST = '1300200'	AND DSC_CLASSIFICACAO = '3003') OR	 " & vbNewLine &
                            " (DSC_CEST = '1300200'	AND DSC_CLASSIFICACAO = '3004') OR	 " & vbNewLine &
                            " (DSC_CEST = '1300201'	AND DSC_CLASSIFICACAO = '3003') OR	 " & vbNewLine &
                            " (DSC_CEST = '1300201'	AND DSC_CLASSIFICACAO = '3004') OR	 " & vbNewLine &
                            " (DSC_CEST = '1300202'	AND DSC_CLASSIFICACAO = '3003') OR	 " & vbNewLine &
                            " (DSC_CEST = '1300202'	AND DSC_CLASSIFICACAO = '3004') OR	 " & vbNewLine &
                            " (DSC_CEST = '1300300'	AND DSC_CLASSIFICACAO = '3003') OR	 " & vbNewLine &
                            " (DSC_CEST = '1300300'	AND DSC_CLASSIFICACAO = '3004') OR	 " & vbNewLine &
                            " (DSC_CEST = '1300301'	AND DSC_CLASSIFICACAO = '3003') OR	 " & vbNewLine &
                            " (DSC_CEST = '1300301'	AND DSC_CLASSIFICACAO = '3004') OR	 " & vbNewLine &
                            " (DSC_CEST = '1300302'	AND DSC_CLASSIFICACAO = '3003') OR	 " & vbNewLine &
                            " (DSC_CEST = '1300302'	AND DSC_CLASSIFICACAO = '3004') OR	 " & vbNewLine &
                            " (DSC_CEST = '1300400'	AND DSC_CLASSIFICACAO = '3003') OR	 " & vbNewLine &
                            " (DSC_CEST = '1300400'	AND DSC_CLASSIFICACAO = '3004') OR	 " & vbNewLine &
                            " (DSC_CEST = '1300401'	AND DSC_CLASSIFICACAO = '3003') OR	 " & vbNewLine &
                            " (DSC_CEST = '1300401'	AND DSC_CLASSIFICACAO = '3004') OR	  " & vbNewLine &
                            " (DSC_CEST = '1300402'	AND DSC_CLASSIFICACAO = '3003') OR	 " & vbNewLine &
                            " (DSC_CEST = '1300402'	AND DSC_CLASSIFICACAO = '3004') OR	 " & vbNewLine &
                            " (DSC_CEST = '1300500'	AND DSC_CLASSIFICACAO = '30066000') OR" & vbNewLine &
                            " (DSC_CEST = '1300501'	AND DSC_CLASSIFICACAO = '30066000') OR	" & vbNewLine &
                            " (DSC_CEST = '1300502'	AND DSC_CLASSIFICACAO = '30066000') OR	" & vbNewLine &
                            " (DSC_CEST = '1300503'	AND DSC_CLASSIFICACAO = '30066000') OR	" & vbNewLine &
                            " (DSC_CEST = '1300504'	AND DSC_CLASSIFICACAO = '30066000') OR	" & vbNewLine &
                            " (DSC_CEST = '1300505'	AND DSC_CLASSIFICACAO = '30066000') OR	" & vbNewLine &
                            " (DSC_CEST = '1300600'	AND DSC_CLASSIFICACAO = '2936') OR	" & vbNewLine &
                            " (DSC_CEST = '1300700'	AND DSC_CLASSIFICACAO = '300630') OR	" & vbNewLine &
                            " (DSC_CEST = '1300701'	AND DSC_CLASSIFICACAO = '300630') OR	" & vbNewLine &
                            " (DSC_CEST = '1300800'	AND DSC_CLASSIFICACAO = '3002') OR	" & vbNewLine &
                            " (DSC_CEST = '1300801'	AND DSC_CLASSIFICACAO = '3002') OR	" & vbNewLine &
                            " (DSC_CEST = '1300900'	AND DSC_CLASSIFICACAO = '3002') OR	" & vbNewLine &
                            " (DSC_CEST = '1300901'	AND DSC_CLASSIFICACAO = '3002') OR	" & vbNewLine &
                            " (DSC_CEST = '1301000'	AND DSC_CLASSIFICACAO = '30051010') OR	" & vbNewLine &
                            " (DSC_CEST = '1301001'	AND DSC_CLASSIFICACAO = '30051010') OR	" & vbNewLine &
                            " (DSC_CEST = '1301100'	AND DSC_CLASSIFICACAO = '3005') OR	" & vbNewLine &
                            " (DSC_CEST = '1301200'	AND DSC_CLASSIFICACAO = '40151100') OR" & vbNewLine &
                            " (DSC_CEST = '1301200'	AND DSC_CLASSIFICACAO = '40151900') OR	" & vbNewLine &
                            " (DSC_CEST = '1301300'	AND DSC_CLASSIFICACAO = '40141000') OR	" & vbNewLine &
                            " (DSC_CEST = '1301400'	AND DSC_CLASSIFICACAO = '901831') OR	" & vbNewLine &
                            " (DSC_CEST = '1301500'	AND DSC_CLASSIFICACAO = '9018321') OR	" & vbNewLine &
                            " (DSC_CEST = '1301600'	AND DSC_CLASSIFICACAO = '39269090') OR	" & vbNewLine &
                            " (DSC_CEST = '1301600'	 AND DSC_CLASSIFICACAO = '90189099'))))" & vbNewLine
    End Function

    ''' <summary>
    ''' Fills QTA_VENDIDO for each auxiliary row with units sold since a fixed start date for the
    ''' same product, store and tax code, excluding item status 'D' or 'C'. The total is capped at
    ''' the row's stock: 12 sold against stock 8 gives 8, and no sales give 0. Because
    ''' COD_TRIBUTACAO must match, a row whose tax code is NULL finds no sales. The rows must
    ''' already exist, so IniciaProdAuxiliar runs first.
    ''' </summary>
    Public Shared Function Gravavendido() As String
        ' The CASE compares the summed sales with the auxiliary row's stock, so the cap applies to
        ' the total, not to single movements; the outer ISNULL covers products with no matching
        ' sales.
        Gravavendido = " UPDATE TB_PRODUTO_AUXILIAR SET " & vbNewLine & _
                       " QTA_VENDIDO = ISNULL((Select " & _
                       "Case When SUM(QTD_PEDIDO) > TB_PRODUTO_AUXILIAR.QTA_ESTOQUE Then TB_PRODUTO_AUXILIAR.QTA_ESTOQUE Else SUM(QTD_PEDIDO) End  " & vbNewLine & _
                       " FROM TB_ITENS_MOVIMENTACAO  " & vbNewLine & _
                       " WHERE  " & vbNewLine & _
                       " COD_PRODUTO = TB_PRODUTO_AUXILIAR.COD_PRODUTO AND  " & vbNewLine & _
                       " DTA_MOVIMENTACAO >= '20210101' AND  " & vbNewLine & _
                       " FLG_MOVIMENTACAO = 'V' AND  " & vbNewLine & _
                       " COD_TRIBUTACAO = TB_PRODUTO_AUXILIAR.COD_TRIBUTACAO And " & vbNewLine &
                       " COD_LOJA = TB_PRODUTO_AUXILIAR.COD_LOJA AND " & vbNewLine &
                       " STS_ITEM_MOVIMENTACAO NOT IN ('D','C')),0) " & vbNewLine
    End Function

    ''' <summary>
    ''' Reads the auxiliary table with a unit purchase cost, ordered by description. The cost is
    ''' purchase value over package quantity, taken from the product's earliest inventory movement
    ''' ('I') in the store since a fixed date. Each operand separately falls back to the stock row.
    ''' InvMensal writes QTD_EMBALAGEM as NULL, so its rows divide the movement's value by
    ''' TB_PRODUTO_ESTOQUE's package quantity: 24 over 12 gives 2. When neither source yields a
    ''' value, the cost is 0.
    ''' </summary>
    Public Shared Function GeraLista() As String
        ' The subquery finds the earliest qualifying date, and the join takes every 'I' row of
        ' that product and store at that exact timestamp; two such rows would repeat the product.
        GeraLista = " SELECT " & vbNewLine & _
                    " PA.*, " & vbNewLine & _
                    " ISNULL((ISNULL(I.VLR_COMPRA,PE.VALOR_COMPRA) / ISNULL(I.QTD_EMBALAGEM,PE.QTA_EMBALAGEM)),0) AS VLR_COMPRA " & vbNewLine & _
                    " FROM TB_PRODUTO_AUXILIAR PA " & vbNewLine & _
                    " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbNewLine & _
                    " PE.COD_PRODUTO = PA.COD_PRODUTO And " & vbNewLine & _
                    " PE.COD_LOJA = PA.COD_LOJA " & vbNewLine & _
                    " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I On " & vbNewLine & _
                    " I.COD_PRODUTO = PA.COD_PRODUTO AND  " & vbNewLine & _
                    " I.COD_LOJA = PA.COD_LOJA AND " & vbNewLine & _
                    " I.FLG_MOVIMENTACAO = 'I' AND " & vbNewLine & _
                    " I.DTA_MOVIMENTACAO = (SELECT TOP 1 DTA_MOVIMENTACAO FROM TB_ITENS_MOVIMENTACAO  " & vbNewLine & _
                    " WHERE  " & vbNewLine & _
                    " COD_PRODUTO = PA.COD_PRODUTO And " & vbNewLine & _
                    " COD_LOJA = PA.COD_LOJA AND  " & vbNewLine & _
                    " FLG_MOVIMENTACAO = 'I' AND  " & vbNewLine & _
                    " DTA_MOVIMENTACAO >= '20200101'  " & vbNewLine & _
                     " ORDER BY DTA_MOVIMENTACAO) " & vbNewLine & _
                     " ORDER BY DSC_PRODUTO "
    End Function

    Public Shared Function Restauracao() As String
        Try
            ' DTA_FATURAMENTO_ANTERIOR is read before this same UPDATE sets it to NULL, so the
            ' billing date takes the previous value.
            Restauracao = " UPDATE TB_EMPRESAS SET" & vbNewLine & _
                                    "     DTA_FATURAMENTO = DTA_FATURAMENTO_ANTERIOR," & vbNewLine & _
                                    "     DTA_FATURAMENTO_ANTERIOR = NULL," & vbNewLine & _
                                    "     DTA_ULT_ALTERACAO = GETDATE()" & vbNewLine & _
                                    " WHERE COD_LOJA=@CODLOJA" & vbNewLine
            ' ISNULL turns a missing backup into 0, so without an earlier UpdateBkpNroOrcamento
            ' the type 'O' sequence restarts at 0; other sequence types keep their values.
            Restauracao = Restauracao & " UPDATE TB_NUMERO_SEQ SET" & vbNewLine & _
                                        "     NRO_SEQUENCIAL = ISNULL(NRO_SEQUENCIAL_BACKUP,0)," & vbNewLine & _
                                        "     NRO_SEQUENCIAL_BACKUP = NULL," & vbNewLine & _
                                        "     DTA_ULT_ALTERACAO = GETDATE()" & vbNewLine & _
                                        " WHERE COD_LOJA=@CODLOJA" & vbNewLine & _
                                        "     AND COD_TIPO_SEQUENCIAL='O'" & vbNewLine
            ' The user code fills both COD_RELACIONADO and COD_USUARIO, and both timestamps take
            ' GETDATE().
            Restauracao = Restauracao & " INSERT INTO TB_OCORRENCIA (" & vbNewLine & _
                                        "     DSC_OCORRENCIA," & vbNewLine & _
                                        "     DTA_OCORRENCIA," & vbNewLine & _
                                        "     COD_LOJA," & vbNewLine & _
                                        "     COD_TIPO_OCORRENCIA," & vbNewLine & _
                                        "     COD_RELACIONADO," & vbNewLine & _
                                        "     DTA_ULT_ALTERACAO," & vbNewLine & _
                                        "     COD_USUARIO)" & vbNewLine & _
                                        "  VALUES(" & vbNewLine & _
                                        "     @DSCOCORRENCIA," & vbNewLine & _
                                        "     GETDATE()," & vbNewLine & _
                                        "     @CODLOJA," & vbNewLine & _
                                        "     'Z', " & vbNewLine & _
                                        "     @CODUSUARIO," & vbNewLine & _
                                        "     GETDATE()," & vbNewLine & _
                                        "     @CODUSUARIO)" & vbNewLine
            ' The card update comes before the budget delete because its EXISTS needs the budget
            ' rows, and it only touches cards whose budgets belong to @CODLOJA. The item,
            ' prescription and delivery deletes filter on their own date and store, and
            ' TB_ORCAMENTOS goes last.
            Restauracao = Restauracao & "  UPDATE TB_CARTAO_ORCAMENTO" & _
                                        " SET NRO_ORCAMENTO=NULL, DTA_ORCAMENTO=NULL, DTA_ULT_ALTERACAO=GETDATE()" & _
                                        " WHERE  DTA_ORCAMENTO>@DATA AND EXISTS (SELECT 1 FROM TB_ORCAMENTOS O WHERE O.NRO_ORCAMENTO = TB_CARTAO_ORCAMENTO.NRO_ORCAMENTO AND O.DTA_ORCAMENTO = TB_CARTAO_ORCAMENTO.DTA_ORCAMENTO AND O.COD_LOJA =@CODLOJA)" & vbNewLine & _
                                        "  DELETE TB_ITENS_ORCAMENTO " & _
                                        " WHERE DTA_ORCAMENTO>@DATA AND COD_LOJA =@CODLOJA" & vbNewLine & _
                                        "  DELETE TB_ITENS_RECEITA " & _
                                        " WHERE DTA_ORCAMENTO>@DATA AND COD_LOJA =@CODLOJA " & vbNewLine & _
                                        "  DELETE TB_ENTREGAS" & _
                                        " WHERE DTA_ORCAMENTO>@DATA AND COD_LOJA =@CODLOJA" & vbNewLine & _
                                        "  DELETE TB_ORCAMENTOS" & _
                                        " WHERE DTA_ORCAMENTO>@DATA AND COD_LOJA =@CODLOJA"
        Catch ex As Exception
            Restauracao = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns one movement number from the store dated after midnight of sData, which covers that
    ''' day and later except rows stamped exactly at midnight. An empty result means no such
    ''' movement exists. TOP 1 has no ORDER BY, so which number comes back is unspecified.
    ''' </summary>
    Public Shared Function SelectMovimentacao(ByVal sData As String, ByVal sCodLoja As String) As String
        Try
            SelectMovimentacao = "SELECT TOP 1 NRO_MOVIMENTACAO FROM TB_ITENS_MOVIMENTACAO " & vbNewLine & _
                                 " WHERE DTA_MOVIMENTACAO>'" & sData & " 00:00:00' " & vbNewLine & _
                                 "   AND COD_LOJA='" & sCodLoja & "'"
        Catch ex As Exception
            SelectMovimentacao = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists authorisation occurrences of type 'K' or 'Y' whose text contains AUTORIZOU, for the
    ''' store within an inclusive range, and recovers the budget and product from the free text. The
    ''' budget number is what follows the 11-character marker 'ORÇAMENTO :'. In 'X ORÇAMENTO : 123'
    ''' the marker starts at 3, SUBSTRING starts at 14 with length 17 − 13 = 4, and LTRIM leaves
    ''' 123. The description column keeps the text before 'DO ORÇAMENTO :'.
    ''' </summary>
    Public Shared Function AutoriDesconto(ByVal sCodLoja As String, ByVal sDtInicio As String, ByVal sDtFinal As String) As String
        ' The sale is joined by store, the parsed budget number and the same calendar day (style
        ' 112). Without a matching sale, NRO_VENDA falls back to the parsed number, or to '' when
        ' the marker is absent, and DTA_HRA_VENDA falls back to a fixed placeholder date. The
        ' product code is the text between 'NO PRODUTO ' (also 11 characters) and 'DO ORÇAMENTO
        ' :', left-trimmed. Rows are ordered by occurrence time, then by a sale-number expression.
        AutoriDesconto = " SELECT" & vbNewLine & _
                        " C.COD_OCORRENCIA," & vbNewLine & _
                        " C.DTA_OCORRENCIA," & vbNewLine & _
                        " CONVERT(VARCHAR,C.DTA_OCORRENCIA,112) AS DTA_OCOR," & vbNewLine & _
                        " C.DSC_OCORRENCIA AS DSC_OCORRENCIA1," & vbNewLine & _
                        " CASE WHEN CHARINDEX('DO ORÇAMENTO :',DSC_OCORRENCIA,1) > 0 THEN " & _
                        "LTRIM(SUBSTRING(DSC_OCORRENCIA,1, " & vbNewLine &
                        "CHARINDEX('DO ORÇAMENTO :',DSC_OCORRENCIA,1) -1)) ELSE DSC_OCORRENCIA END AS DSC_OCORRENCIA, " & vbNewLine &
                        " C.COD_LOJA," & vbNewLine & _
                        " C.COD_TIPO_OCORRENCIA," & vbNewLine & _
                        " C.COD_RELACIONADO," & vbNewLine & _
                        " C.COD_USUARIO," & vbNewLine & _
                        " ISNULL(V.NRO_VENDA,CASE WHEN CHARINDEX('ORÇAMENTO :',DSC_OCORRENCIA,1) > 0 THEN " &
                        "LTRIM(SUBSTRING(DSC_OCORRENCIA, " & vbNewLine &
                        " CHARINDEX('ORÇAMENTO :',DSC_OCORRENCIA,1) + 11,  " & vbNewLine &
                        " LEN(CONVERT(VARCHAR(MAX),DSC_OCORRENCIA)) - " &
                        "(CHARINDEX('ORÇAMENTO :',DSC_OCORRENCIA,1) + 10))) ELSE '' END) AS NRO_VENDA," & vbNewLine &
                        " ISNULL(V.DTA_HRA_VENDA,'19000101') AS DTA_HRA_VENDA, " & vbNewLine &
                        " PB.COD_PRODUTO, " & vbNewLine &
                        " ISNULL(PB.DSC_PRODUTO,'') AS DSC_PRODUTO " & vbNewLine &
                        " FROM TB_OCORRENCIA C (NOLOCK)" & vbNewLine & _
                        " LEFT OUTER JOIN TB_VENDAS V (NOLOCK) ON" & vbNewLine & _
                        " V.COD_LOJA = C.COD_LOJA AND" & vbNewLine & _
                        " V.NRO_ORCAMENTO = CASE WHEN CHARINDEX('ORÇAMENTO :',DSC_OCORRENCIA,1) > 0 THEN " & _
                        "LTRIM(SUBSTRING(DSC_OCORRENCIA,CHARINDEX('ORÇAMENTO :',DSC_OCORRENCIA,1) + 11, " & _
                        "LEN(CONVERT(VARCHAR(MAX),DSC_OCORRENCIA)) - " & _
                        "(CHARINDEX('ORÇAMENTO :',DSC_OCORRENCIA,1) + 10))) ELSE '' END AND" & vbNewLine & _
                        " CONVERT(VARCHAR,V.DTA_HRA_VENDA,112) = CONVERT(VARCHAR,C.DTA_OCORRENCIA,112)" & vbNewLine &
                        " LEFT OUTER JOIN TB_PRODUTO_BASICO PB (NOLOCK) ON  " & vbNewLine &
                        " PB.COD_PRODUTO = CASE WHEN CHARINDEX('NO PRODUTO ',DSC_OCORRENCIA,1) > 0 THEN " &
                        " LTRIM(SUBSTRING(DSC_OCORRENCIA, " &
                        "CHARINDEX('NO PRODUTO ',DSC_OCORRENCIA,1) + 11, " &
                        "CHARINDEX('DO ORÇAMENTO :',DSC_OCORRENCIA,1) - (CHARINDEX('NO PRODUTO ',DSC_OCORRENCIA,1) + 11))) ELSE '' END " &
                        vbNewLine &
                        " WHERE" & vbNewLine & _
                        " C.COD_LOJA = '" & sCodLoja & "' AND" & vbNewLine & _
                        " C.DTA_OCORRENCIA >= '" & sDtInicio & "' AND " & vbNewLine &
                        " C.DTA_OCORRENCIA <= '" & sDtFinal & "' AND " & vbNewLine & _
                        " C.COD_TIPO_OCORRENCIA IN ('K','Y') AND" & vbNewLine & _
                        " C.DSC_OCORRENCIA LIKE '%AUTORIZOU%'" & vbNewLine & _
                        " ORDER BY C.DTA_OCORRENCIA, " &
                        "ISNULL(V.NRO_VENDA,CASE WHEN CHARINDEX('DO ORÇAMENTO :',DSC_OCORRENCIA,1) > 0 THEN " &
                        "LTRIM(SUBSTRING(DSC_OCORRENCIA, " & vbNewLine &
                        " CHARINDEX('ORÇAMENTO :',DSC_OCORRENCIA,1) + 11,  " & vbNewLine &
                        " LEN(CONVERT(VARCHAR(MAX),DSC_OCORRENCIA)) - " &
                        "(CHARINDEX('ORÇAMENTO :',DSC_OCORRENCIA,1) + 11))) ELSE '' END) " & vbNewLine
    End Function

    ''' <summary>
    ''' Builds a batch of six result sets, returned in this order, for a store over an optional
    ''' period: cash movements by description, then five sets by product line. The line sets give
    ''' net sales value and quantity, number of sales, number of returned sales, units sold and
    ''' units returned. Every set applies the same date rule to its own timestamp column. When bKit
    ''' is False, the five line sets skip rows whose IDE_SEQFIS is NULL or not positive.
    ''' </summary>
    Public Shared Function DadosCaixa(ByVal sCodLoja As String, ByVal sDataDe As String, ByVal sDataAte As String, ByVal bKit As Boolean) As String
        ' COD_CAIXA becomes 99999 when the stored code is not numeric, but grouping still uses the
        ' raw code, so two different non-numeric codes give two rows both showing 99999.
        DadosCaixa = " SELECT " & vbNewLine & _
                    " C.COD_LOJA, " & vbNewLine & _
                    " E.DSC_LOJA, " & vbNewLine & _
                    " C.TIPO_MOVCAIXA,  " & vbNewLine & _
                    " (CASE WHEN C.TIPO_MOVCAIXA = 'S' THEN 'SAÍDA' ELSE 'ENTRADA' END) AS DSC_OPERACAO, " & vbNewLine & _
                    " (CASE WHEN ISNUMERIC(C.COD_CAIXA) = 1 THEN C.COD_CAIXA ELSE 99999 END) AS COD_CAIXA,  " & vbNewLine
        ' The description is the payment method's name when DSC_MOVCAIXA is NULL or empty; for
        ' 'SANGRIA AUTOMATICA' it is that text plus ' - ' and NRO_MOVCAIXA; otherwise it is the
        ' stored text. Exits ('S') are negated, so a withdrawal of 50 gives −50. TIPO_MOVCAIXA is
        ' grouped, so each row holds one movement type, and HAVING drops rows that net to 0.
        DadosCaixa = DadosCaixa & " CASE WHEN ISNULL(C.DSC_MOVCAIXA, '') = '' THEN M.DSC_MEIO_PAGTO WHEN ISNULL(C.DSC_MOVCAIXA, '')= 'SANGRIA AUTOMATICA'  THEN C.DSC_MOVCAIXA + ' - ' + C.NRO_MOVCAIXA ELSE C.DSC_MOVCAIXA END  AS DSC_MOVCAIXA, " & vbNewLine & _
                                  " C.COD_MEIO_PAGAMENTO, " & vbNewLine & _
                                  " SUM(CASE WHEN C.TIPO_MOVCAIXA = 'S' THEN VLR_MOVCAIXA * -1 ELSE VLR_MOVCAIXA END) AS VLR_CAIXA " & vbNewLine & _
                                  " FROM TB_CAIXA C " & vbNewLine & _
                                  " LEFT OUTER JOIN TB_MEIOS_PAGTO M ON " & vbNewLine & _
                                  " M.COD_MEIO_PAGTO = C.COD_MEIO_PAGAMENTO " & vbNewLine & _
                                  " LEFT OUTER JOIN TB_EMPRESAS E ON " & vbNewLine & _
                                  " E.COD_LOJA = C.COD_LOJA " & vbNewLine & _
                                  " WHERE " & vbNewLine & _
                                  " C.COD_LOJA = '" & sCodLoja & "' " & vbNewLine
        ' Date rule: sDataDe alone matches the whole day through the yyyymmdd form, so it must be
        ' yyyymmdd. Both values give an inclusive range, sDataAte alone gives only an upper bound,
        ' and neither leaves the period open.
        If sDataDe <> String.Empty AndAlso sDataAte = String.Empty Then
            DadosCaixa = DadosCaixa & " AND CONVERT(VARCHAR,C.DTA_HRA_VENDA,112) = '" & sDataDe & "' " & vbNewLine
        ElseIf sDataDe <> String.Empty Then
            DadosCaixa = DadosCaixa & " AND C.DTA_HRA_VENDA >= '" & sDataDe & "' " & vbNewLine
        End If
        If sDataAte <> String.Empty Then
            DadosCaixa = DadosCaixa & " AND C.DTA_HRA_VENDA <= '" & sDataAte & "' " & vbNewLine
        End If
        ' The description CASE is repeated in GROUP BY because SQL Server cannot group by a SELECT
        ' alias, and the ORDER BY repeats it as well.
        DadosCaixa = DadosCaixa & " GROUP BY C.COD_LOJA, " & _
                                    " E.DSC_LOJA, " & _
                                    " C.TIPO_MOVCAIXA, " & _
                                    " C.COD_CAIXA, " & _
                                    " C.COD_MEIO_PAGAMENTO, " & _
                                    " CASE WHEN ISNULL(C.DSC_MOVCAIXA, '') = '' THEN M.DSC_MEIO_PAGTO WHEN ISNULL(C.DSC_MOVCAIXA, '')= 'SANGRIA AUTOMATICA'  THEN C.DSC_MOVCAIXA + ' - ' + C.NRO_MOVCAIXA ELSE C.DSC_MOVCAIXA END " & vbNewLine & _
                                    " HAVING " & _
                                    " SUM(CASE WHEN C.TIPO_MOVCAIXA = 'S' THEN VLR_MOVCAIXA * -1 ELSE VLR_MOVCAIXA END) <> 0 " & vbNewLine & _
                                    " ORDER " & _
                                    " BY " & _
                                    " CASE WHEN ISNULL(C.DSC_MOVCAIXA, '') = '' THEN M.DSC_MEIO_PAGTO WHEN ISNULL(C.DSC_MOVCAIXA, '')= 'SANGRIA AUTOMATICA'  THEN C.DSC_MOVCAIXA + ' - ' + C.NRO_MOVCAIXA ELSE C.DSC_MOVCAIXA END " & vbNewLine
        ' Second set: net value and quantity per line, with items of sales marked 'D' in STS_VENDA
        ' or STS_DEVOLUCAO counted negative, so 10 units sold and 2 returned give 8. The
        ' V.STS_VENDA <> 'C' test drops item rows with no matching sale, since NULL fails it.
        ' QTD_VENDA and the average columns are constant zeros.
        DadosCaixa = DadosCaixa & " SELECT " & vbNewLine & _
                                " IM.COD_LOJA, " & vbNewLine & _
                                " E.DSC_LOJA, " & vbNewLine & _
                                " ISNULL(PB.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO , " & vbNewLine & _
                                " ISNULL(L.DSC_LINHA_PRODUTO,'INDETERMINADA') AS DSC_LINHA_PRODUTO, " & vbNewLine & _
                                " SUM(CASE WHEN V.STS_VENDA = 'D' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D' THEN  " & _
                                "(IM.VLR_LIQUIDO * -1) ELSE IM.VLR_LIQUIDO END ) AS VLR_LIQUIDO, " & vbNewLine & _
                                " SUM(CASE WHEN V.STS_VENDA = 'D' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D' THEN " & _
                                "(IM.QTD_PEDIDO * -1) ELSE IM.QTD_PEDIDO END ) AS QTD_PEDIDO, " & vbNewLine & _
                                " 0 AS QTD_VENDA, " & vbNewLine & _
                                " 0.000 AS QTD_MEDIA_VENDA, " & vbNewLine & _
                                " 0.000 AS QTD_MEDIA_ITENS, " & vbNewLine & _
                                " 0.000 AS QTD_ITENS_VENDA " & vbNewLine & _
                                " FROM TB_ITENS_MOVIMENTACAO IM  " & vbNewLine & _
                                " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON " & vbNewLine & _
                                " PB.COD_PRODUTO = IM.COD_PRODUTO " & vbNewLine & _
                                " LEFT OUTER JOIN TB_LINHA_PRODUTO L ON " & vbNewLine & _
                                " L.COD_LINHA_PRODUTO = PB.COD_LINHA_PRODUTO " & vbNewLine & _
                                " LEFT OUTER JOIN TB_EMPRESAS E ON " & vbNewLine & _
                                " E.COD_LOJA = IM.COD_LOJA " & vbNewLine & _
                                " LEFT OUTER JOIN TB_VENDAS V ON " & vbNewLine & _
                                " V.COD_LOJA = IM.COD_LOJA AND " & vbNewLine & _
                                " V.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO And " & vbNewLine & _
                                " V.NRO_VENDA = IM.NRO_MOVIMENTACAO " & vbNewLine & _
                                " WHERE " & vbNewLine & _
                                " IM.FLG_MOVIMENTACAO = 'V'AND " & vbNewLine & _
                                " IM.COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine & _
                                " IM.STS_ITEM_MOVIMENTACAO <> 'C' AND " & vbNewLine & _
                                " V.STS_VENDA <> 'C' " & vbNewLine
        ' The same date rule, applied to the item timestamp IM.DTA_MOVIMENTACAO.
        If sDataDe <> String.Empty AndAlso sDataAte = String.Empty Then
            DadosCaixa = DadosCaixa & " AND CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) = '" & sDataDe & "' " & vbNewLine
        ElseIf sDataDe <> String.Empty Then
            DadosCaixa = DadosCaixa & " AND IM.DTA_MOVIMENTACAO >= '" & sDataDe & "' " & vbNewLine
        End If
        If sDataAte <> String.Empty Then
            DadosCaixa = DadosCaixa & " AND IM.DTA_MOVIMENTACAO <= '" & sDataAte & "' " & vbNewLine
        End If
        ' With bKit False, only items with a positive IDE_SEQFIS are kept; the later sets repeat
        ' this switch.
        If bKit = False Then
            DadosCaixa = DadosCaixa & " AND ISNULL(IM.IDE_SEQFIS,0) > 0 " & vbNewLine
        End If
        DadosCaixa = DadosCaixa & " GROUP BY IM.COD_LOJA, " & _
                                  " E.DSC_LOJA, " & _
                                  " ISNULL(PB.COD_LINHA_PRODUTO,'') , " & _
                                  " ISNULL(L.DSC_LINHA_PRODUTO,'INDETERMINADA') " & vbNewLine & _
                                  " ORDER BY ISNULL(L.DSC_LINHA_PRODUTO,'INDETERMINADA') " & vbNewLine
        ' Third set counts distinct non-canceled, non-returned sales per line. The key joins the
        ' sale number and its style-121 timestamp with '|'. Sale 15 recorded at two different
        ' times counts twice, while several items of one sale count once. A sale with items in two
        ' lines counts in both.
        DadosCaixa = DadosCaixa & " SELECT " & vbNewLine & _
                                  " ISNULL(P.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbNewLine & _
                                  " COUNT(DISTINCT CAST(V.NRO_VENDA AS VARCHAR(50)) + '|' + CONVERT(VARCHAR(30), V.DTA_HRA_VENDA, 121)) AS QTD_VENDA " & vbNewLine & _
                                  " FROM TB_VENDAS V " & vbNewLine & _
                                  " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON " & vbNewLine & _
                                  " I.NRO_MOVIMENTACAO = V.NRO_VENDA AND " & vbNewLine & _
                                  " I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbNewLine & _
                                  " I.COD_LOJA = V.COD_LOJA " & vbNewLine & _
                                  " LEFT OUTER JOIN TB_PRODUTO_BASICO P ON " & vbNewLine & _
                                  " I.COD_PRODUTO = P.COD_PRODUTO  " & vbNewLine & _
                                  " WHERE " & vbNewLine & _
                                  " V.COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine & _
                                  " V.STS_VENDA NOT IN ('C','D') AND " & vbNewLine & _
                                  " ISNULL(V.STS_DEVOLUCAO,'') <> 'D' " & vbNewLine
        ' Here the sale timestamp V.DTA_HRA_VENDA decides whether a sale is counted.
        If sDataDe <> String.Empty AndAlso sDataAte = String.Empty Then
            DadosCaixa = DadosCaixa & " AND CONVERT(VARCHAR,V.DTA_HRA_VENDA,112) = '" & sDataDe & "' " & vbNewLine
        ElseIf sDataDe <> String.Empty Then
            DadosCaixa = DadosCaixa & " AND V.DTA_HRA_VENDA >= '" & sDataDe & "' " & vbNewLine
        End If
        If sDataAte <> String.Empty Then
            DadosCaixa = DadosCaixa & " AND V.DTA_HRA_VENDA <= '" & sDataAte & "' " & vbNewLine
        End If
        If bKit = False Then
            DadosCaixa = DadosCaixa & " AND ISNULL(I.IDE_SEQFIS,0) > 0 " & vbNewLine
        End If
        DadosCaixa = DadosCaixa & " GROUP BY I.COD_LOJA, " & _
                                  " ISNULL(P.COD_LINHA_PRODUTO,'') " & vbNewLine & _
                                  " ORDER BY ISNULL(P.COD_LINHA_PRODUTO,'') " & vbNewLine
        ' Fourth set counts returned sales the same way, taking sales whose STS_VENDA or
        ' STS_DEVOLUCAO is 'D'.
        DadosCaixa = DadosCaixa & " SELECT " & vbNewLine & _
                                  " ISNULL(P.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbNewLine & _
                                  " COUNT(DISTINCT CAST(V.NRO_VENDA AS VARCHAR(50)) + '|' + CONVERT(VARCHAR(30), V.DTA_HRA_VENDA, 121)) AS QTD_VENDA " & vbNewLine & _
                                  " FROM TB_VENDAS V " & vbNewLine & _
                                  " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON " & vbNewLine & _
                                  " I.NRO_MOVIMENTACAO = V.NRO_VENDA AND " & vbNewLine & _
                                  " I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbNewLine & _
                                  " I.COD_LOJA = V.COD_LOJA " & vbNewLine & _
                                  " LEFT OUTER JOIN TB_PRODUTO_BASICO P ON " & vbNewLine & _
                                  " I.COD_PRODUTO = P.COD_PRODUTO  " & vbNewLine & _
                                  " WHERE " & vbNewLine & _
                                  " V.COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine & _
                                  " (V.STS_VENDA = 'D' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D') " & vbNewLine
        If sDataDe <> String.Empty AndAlso sDataAte = String.Empty Then
            DadosCaixa = DadosCaixa & " AND CONVERT(VARCHAR,V.DTA_HRA_VENDA,112) = '" & sDataDe & "' " & vbNewLine
        ElseIf sDataDe <> String.Empty Then
            DadosCaixa = DadosCaixa & " AND V.DTA_HRA_VENDA >= '" & sDataDe & "' " & vbNewLine
        End If
        If sDataAte <> String.Empty Then
            DadosCaixa = DadosCaixa & " AND V.DTA_HRA_VENDA <= '" & sDataAte & "' " & vbNewLine
        End If
        If bKit = False Then
            DadosCaixa = DadosCaixa & " AND ISNULL(I.IDE_SEQFIS,0) > 0 " & vbNewLine
        End If
        DadosCaixa = DadosCaixa & " GROUP BY I.COD_LOJA, " & _
                                  " ISNULL(P.COD_LINHA_PRODUTO,'') " & vbNewLine & _
                                  " ORDER BY ISNULL(P.COD_LINHA_PRODUTO,'') " & vbNewLine
        ' Fifth set sums units sold per line from items whose sale is neither canceled nor
        ' returned. An item without a matching sale drops out, because its NULL STS_VENDA fails
        ' NOT IN.
        DadosCaixa = DadosCaixa & " SELECT " & vbNewLine & _
                                  " ISNULL(P.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbNewLine & _
                                  " SUM(QTD_PEDIDO) AS QTD_ITENS " & vbNewLine & _
                                  " FROM TB_ITENS_MOVIMENTACAO I " & vbNewLine & _
                                  " LEFT OUTER JOIN TB_PRODUTO_BASICO P ON " & vbNewLine & _
                                  " I.COD_PRODUTO = P.COD_PRODUTO  " & vbNewLine & _
                                  " LEFT OUTER JOIN TB_VENDAS V ON " & vbNewLine & _
                                  " V.COD_LOJA = I.COD_LOJA AND " & vbNewLine & _
                                  " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO And " & vbNewLine & _
                                  " V.NRO_VENDA = I.NRO_MOVIMENTACAO " & vbNewLine & _
                                  " WHERE " & vbNewLine & _
                                  " I.COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine & _
                                  " I.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine & _
                                  " V.STS_VENDA NOT IN ('C','D') AND " & vbNewLine & _
                                  " ISNULL(V.STS_DEVOLUCAO,'') <> 'D' " & vbNewLine
        If sDataDe <> String.Empty AndAlso sDataAte = String.Empty Then
            DadosCaixa = DadosCaixa & " AND CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112) = '" & sDataDe & "' " & vbNewLine
        ElseIf sDataDe <> String.Empty Then
            DadosCaixa = DadosCaixa & " AND I.DTA_MOVIMENTACAO >= '" & sDataDe & "' " & vbNewLine
        End If
        If sDataAte <> String.Empty Then
            DadosCaixa = DadosCaixa & " AND I.DTA_MOVIMENTACAO <= '" & sDataAte & "' " & vbNewLine
        End If
        If bKit = False Then
            DadosCaixa = DadosCaixa & " AND ISNULL(I.IDE_SEQFIS,0) > 0 " & vbNewLine
        End If
        DadosCaixa = DadosCaixa & " GROUP BY I.COD_LOJA, " & _
                                  " ISNULL(P.COD_LINHA_PRODUTO,'') " & vbNewLine & _
                                  " ORDER BY ISNULL(P.COD_LINHA_PRODUTO,'') " & vbNewLine
        ' Sixth set sums units of items whose sale is marked 'D' in either status column.
        DadosCaixa = DadosCaixa & " SELECT " & vbNewLine & _
                                  " ISNULL(P.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbNewLine & _
                                  " SUM(QTD_PEDIDO) AS QTD_ITENS " & vbNewLine & _
                                  " FROM TB_ITENS_MOVIMENTACAO I " & vbNewLine & _
                                  " LEFT OUTER JOIN TB_PRODUTO_BASICO P ON " & vbNewLine & _
                                  " I.COD_PRODUTO = P.COD_PRODUTO  " & vbNewLine & _
                                  " LEFT OUTER JOIN TB_VENDAS V ON " & vbNewLine & _
                                  " V.COD_LOJA = I.COD_LOJA AND " & vbNewLine & _
                                  " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO And " & vbNewLine & _
                                  " V.NRO_VENDA = I.NRO_MOVIMENTACAO " & vbNewLine & _
                                  " WHERE " & vbNewLine & _
                                  " I.COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine & _
                                  " I.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine & _
                                  " ( V.STS_VENDA = 'D' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D') " & vbNewLine
        If sDataDe <> String.Empty AndAlso sDataAte = String.Empty Then
            DadosCaixa = DadosCaixa & " AND CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112) = '" & sDataDe & "' " & vbNewLine
        ElseIf sDataDe <> String.Empty Then
            DadosCaixa = DadosCaixa & " AND I.DTA_MOVIMENTACAO >= '" & sDataDe & "' " & vbNewLine
        End If
        If sDataAte <> String.Empty Then
            DadosCaixa = DadosCaixa & " AND I.DTA_MOVIMENTACAO <= '" & sDataAte & "' " & vbNewLine
        End If
        If bKit = False Then
            DadosCaixa = DadosCaixa & " AND ISNULL(I.IDE_SEQFIS,0) > 0 " & vbNewLine
        End If
        DadosCaixa = DadosCaixa & " GROUP BY I.COD_LOJA, " & _
                                  " ISNULL(P.COD_LINHA_PRODUTO,'') " & vbNewLine & _
                                  " ORDER BY ISNULL(P.COD_LINHA_PRODUTO,'') " & vbNewLine

    End Function

    ''' <summary>
    ''' Lists a store's canceled items over a day range. It covers budget items in status 'C' with
    ''' positive quantity that never reached a sale movement, and items of sales in status 'C'
    ''' stamped in the range. sDataIni and sDataFim must be bare dates, since times are appended.
    ''' STS_VENDA shows 'T' for items with an exchange number, otherwise the item status.
    ''' </summary>
    Public Shared Function ItensCancelados(ByVal sLoja As String, ByVal sDataIni As String, ByVal sDataFim As String) As String
        Try
            ' The movement join matches product and IDE_SEQFIS within the sale, and the WHERE's
            ' IM.NRO_MOVIMENTACAO IS NULL then keeps budget items that have no such movement.
            ' Seller and cashier names come from scalar subqueries, which give NULL for unknown
            ' codes.
            ItensCancelados = " SELECT I.COD_PRODUTO, " & vbNewLine & _
                              "  I.DSC_PRODUTO, " & vbNewLine & _
                              "  SUM(I.QTD_PEDIDO) AS QTD_PEDIDO, " & vbNewLine & _
                              "  I.NRO_ORCAMENTO AS NRO_VENDA, " & vbNewLine & _
                              "  I.COD_VENDEDOR, " & vbNewLine & _
                              "  V.COD_CAIXA, " & vbNewLine & _
                              "  ISNULL(I.STS_ITEM_ORCAMENTO,'') AS STS_VENDA1, " & vbNewLine &
                              "  CASE WHEN ISNULL(I.NRO_TROCA,'') <> '' THEN 'T' ELSE ISNULL(I.STS_ITEM_ORCAMENTO,'') END AS STS_VENDA, " & vbNewLine & _
                              "  (SELECT DSC_USUARIO_SISTEMA FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA =I.COD_VENDEDOR )AS DSC_VENDEDOR, " & vbNewLine & _
                              "  (SELECT DSC_USUARIO_SISTEMA FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA =V.COD_CAIXA ) AS DSC_CAIXA, " & vbNewLine & _
                              "  ISNULL(I.VLR_ITEM,0) AS VLR_LIQUIDO " & vbNewLine & _
                              " FROM TB_ITENS_ORCAMENTO I " & vbNewLine & _
                              "  LEFT OUTER JOIN TB_ORCAMENTOS  O " & vbNewLine & _
                              "     ON O.NRO_ORCAMENTO = I.NRO_ORCAMENTO" & vbNewLine & _
                              "     AND O.DTA_ORCAMENTO= I.DTA_ORCAMENTO" & vbNewLine & _
                              "     AND O.COD_LOJA = I.COD_LOJA " & vbNewLine & _
                              "  LEFT OUTER JOIN TB_VENDAS  V " & vbNewLine & _
                              "     ON V.NRO_ORCAMENTO = O.NRO_ORCAMENTO" & vbNewLine &
                              "     AND V.DTA_ORCAMENTO= O.DTA_ORCAMENTO" & vbNewLine &
                              "     AND V.COD_LOJA = O.COD_LOJA" & vbNewLine &
           " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO IM ON " & vbNewLine &
           " IM.NRO_MOVIMENTACAO = V.NRO_VENDA AND " & vbNewLine &
           " IM.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbNewLine &
           " IM.COD_LOJA = V.COD_LOJA AND " & vbNewLine &
           " IM.COD_PRODUTO = I.COD_PRODUTO AND " & vbNewLine &
           " IM.IDE_SEQFIS = I.IDE_SEQFIS AND " & vbNewLine &
           " IM.FLG_MOVIMENTACAO = 'V' " & vbNewLine
            ' Each OR branch carries its own store and date tests: the item's budget date in the
            ' first, the sale timestamp in the second.
            ItensCancelados = ItensCancelados & " WHERE " & vbNewLine & _
                              "   (I.STS_ITEM_ORCAMENTO IN('C') " & vbNewLine & _
                              "    AND I.COD_LOJA='" & sLoja & "'" & vbNewLine & _
                              "    AND I.DTA_ORCAMENTO >= '" & sDataIni & " 00:00:00'" & vbNewLine & _
                              "    AND I.DTA_ORCAMENTO <= '" & sDataFim & " 23:59:59'" & vbNewLine & _
                              "    AND I.QTD_PEDIDO > 0 " & vbNewLine & _
                              "    AND IM.NRO_MOVIMENTACAO IS NULL) or " & vbNewLine & _
                              "   (ISNULL(V.STS_VENDA,'') = 'C' " & vbNewLine & _
                              "    AND V.COD_LOJA ='" & sLoja & "' " & vbNewLine & _
                              "    AND V.DTA_HRA_VENDA >= '" & sDataIni & " 00:00:00' " & vbNewLine & _
                              "    AND V.DTA_HRA_VENDA <= '" & sDataFim & " 23:59:59')  " & vbNewLine
            ' Grouping adds QTD_PEDIDO across rows sharing product, budget, seller, cashier,
            ' status and unit price, so a product entered twice in one budget at the same price
            ' shows once with the combined quantity.
            ItensCancelados = ItensCancelados & " GROUP BY V.COD_LOJA, I.NRO_ORCAMENTO, V.DTA_ORCAMENTO," & vbNewLine & _
                "          I.COD_PRODUTO, I.DSC_PRODUTO, I.COD_VENDEDOR, V.COD_CAIXA, " & vbNewLine & _
                "          ISNULL(I.STS_ITEM_ORCAMENTO,''), " & vbNewLine &
                "          CASE WHEN ISNULL(I.NRO_TROCA,'') <> '' THEN 'T' ELSE ISNULL(I.STS_ITEM_ORCAMENTO,'') END, " & vbNewLine &
                "          I.VLR_ITEM " & vbNewLine &
                " ORDER BY DSC_PRODUTO"
        Catch ex As Exception
            ItensCancelados = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists a store's budgets in an inclusive date range that no sale references by number, store
    ''' and budget date, optionally filtered by dispatch flag, ordered by number then date. The TOP
    ''' 1 subquery is NULL exactly when no such sale exists, so it acts as NOT EXISTS.
    ''' </summary>
    Public Shared Function Orcamentos(ByVal sCodLoja As String, ByVal sDtaInicio As String, ByVal sDtaFinal As String, ByVal sFlgExpedicao As String) As String
        ' VLR_ORCAMENTO is returned without ISNULL, so a budget without a value comes back as
        ' NULL.
        Orcamentos = " SELECT" & vbNewLine & _
            " O.COD_LOJA," & vbNewLine & _
            " O.NRO_ORCAMENTO," & vbNewLine & _
            " O.DTA_ORCAMENTO," & vbNewLine & _
            " O.VLR_ORCAMENTO," & vbNewLine & _
            " ISNULL(C.COD_CLIENTE,'') AS COD_CLIENTE," & vbNewLine & _
            " ISNULL(C.NOME_FANTASIA,'') AS NOME_FANTASIA," & vbNewLine & _
            " U.COD_USUARIO_SISTEMA," & vbNewLine & _
            " U.DSC_USUARIO_SISTEMA" & vbNewLine & _
            " FROM TB_ORCAMENTOS O " & vbNewLine & _
            " LEFT OUTER JOIN TB_CLIENTE C ON" & vbNewLine & _
            " C.COD_CLIENTE = O.COD_CLIENTE" & vbNewLine & _
            " LEFT OUTER JOIN TB_USUARIO_SISTEMA U ON" & vbNewLine & _
            " U.COD_USUARIO_SISTEMA = O.COD_ATENDENTE" & vbNewLine & _
            " WHERE" & vbNewLine & _
            " O.COD_LOJA = '" & sCodLoja & "' AND" & vbNewLine & _
            " O.DTA_ORCAMENTO >= '" & sDtaInicio & "' AND" & vbNewLine & _
            " O.DTA_ORCAMENTO <= '" & sDtaFinal & "' AND" & vbNewLine & _
            " (SELECT TOP 1 NRO_VENDA FROM TB_VENDAS " & _
            " WHERE " & _
            " NRO_ORCAMENTO = O.NRO_ORCAMENTO AND " & _
            " COD_LOJA = O.COD_LOJA AND " & _
            " DTA_ORCAMENTO = O.DTA_ORCAMENTO) Is NULL" & vbNewLine
        ' The flag filter is appended before ORDER BY so it stays in the WHERE.
        If sFlgExpedicao <> String.Empty Then
            Orcamentos = Orcamentos & " AND O.FLG_EXPEDICAO = '" & sFlgExpedicao & "' " & vbNewLine
        End If
        Orcamentos = Orcamentos & " ORDER BY NRO_ORCAMENTO, O.DTA_ORCAMENTO " & vbNewLine
    End Function

    ''' <summary>
    ''' Totals sales per store and product over an inclusive timestamp range: gross as quantity
    ''' times unit value (3 units at 10 give 30), net, discount and quantity. Items in status 'C' or
    ''' 'D' and sales with a non-empty return status are excluded. An item without a matching sale
    ''' passes, since its NULL return status becomes ''.
    ''' </summary>
    Public Shared Function ProdutosVda(ByVal sDtaInicial As String, ByVal sDtaFinal As String, ByVal bKit As Boolean) As String
        ' No store filter is applied, so stores are told apart only by the COD_LOJA grouping.
        ProdutosVda = " SELECT " & vbNewLine & _
                " I.COD_LOJA, " & vbNewLine & _
                " I.COD_PRODUTO, " & vbNewLine & _
                " I.DSC_PRODUTO, " & vbNewLine & _
                " SUM(I.QTD_PEDIDO * I.VLR_ITEM) AS VLR_BRUTO, " & vbNewLine & _
                " SUM(I.VLR_LIQUIDO) AS VLR_LIQUIDO, " & vbNewLine & _
                " SUM(I.VLR_DESC_TOTAL) AS VLR_DESC_TOTAL, " & vbNewLine & _
                " SUM(I.QTD_PEDIDO) AS QTD_PEDIDO " & vbNewLine & _
                " FROM TB_ITENS_MOVIMENTACAO I " & vbNewLine & _
                " LEFT OUTER JOIN TB_VENDAS V ON " & vbNewLine & _
                " V.NRO_VENDA = I.NRO_MOVIMENTACAO AND " & vbNewLine & _
                " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO AND " & vbNewLine & _
                " V.COD_LOJA = I.COD_LOJA " & vbNewLine & _
                " WHERE " & vbNewLine & _
                " I.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine & _
                " I.DTA_MOVIMENTACAO >= '" & sDtaInicial & "' AND " & vbNewLine & _
                " I.DTA_MOVIMENTACAO <= '" & sDtaFinal & "' AND " & vbNewLine & _
                " I.STS_ITEM_MOVIMENTACAO NOT IN ('C','D') AND " & vbNewLine & _
                " ISNULL(V.STS_DEVOLUCAO,'') = '' " & vbNewLine
        ' With bKit False, only items with a positive IDE_SEQFIS are kept.
        If bKit = False Then
            ProdutosVda = ProdutosVda & " AND ISNULL(I.IDE_SEQFIS,0) > 0 " & vbNewLine
        End If
        ProdutosVda = ProdutosVda & " GROUP BY I.COD_LOJA, I.COD_PRODUTO, I.DSC_PRODUTO " & vbNewLine & _
                                    " ORDER BY I.DSC_PRODUTO " & vbNewLine
    End Function

    ''' <summary>
    ''' Lists, across stores, items of sales whose budget is dated in the range and whose item
    ''' status is 'C' or 'D' or whose sale return status is 'D'. VLR_DESC_TOTAL adds the three
    ''' discounts, but a NULL among them makes the sum NULL, shown as 0: discounts 1, 2 and NULL
    ''' give 0, not 3.
    ''' </summary>
    Public Shared Function ProdutoCanc(ByVal sDtaInicial As String, ByVal sDtaFinal As String) As String
        ProdutoCanc = "  SELECT  " & vbNewLine & _
                                                      "  V.COD_LOJA,  " & vbNewLine & _
                                                      "  V.NRO_VENDA,  " & vbNewLine & _
                                                      "  V.DTA_HRA_VENDA,  " & vbNewLine & _
                                                      "  OP.COD_PRODUTO,  " & vbNewLine & _
                                                      "  OP.DSC_PRODUTO,  " & vbNewLine & _
                                                      "  OP.COD_VENDEDOR,  " & vbNewLine & _
                                                      "  V.COD_CAIXA,  " & vbNewLine & _
                                                      "  UV.DSC_USUARIO_SISTEMA AS DSC_VENDEDOR,  " & vbNewLine & _
                                                      "  UC.DSC_USUARIO_SISTEMA AS DSC_CAIXA,  " & vbNewLine & _
                                                      "  ISNULL(OP.QTD_PEDIDO,0) AS QTD_PEDIDO,  " & vbNewLine & _
                                                      "  ISNULL(OP.VLR_ITEM,0) AS VLR_ITEM,  " & vbNewLine & _
                                                      "  ISNULL(OP.VLR_LIQUIDO,0) AS VLR_LIQUIDO,  " & vbNewLine & _
                                                      "  ISNULL((OP.VLR_DESC_1 + OP.VLR_DESC_2 + OP.VLR_DESC_3 ) ,0) AS VLR_DESC_TOTAL  " & vbNewLine & _
                                                      "  FROM TB_VENDAS V " & vbNewLine & _
                                                      "  LEFT OUTER JOIN TB_ORCAMENTOS O ON " & vbNewLine & _
                                                      "  O.NRO_ORCAMENTO = V.NRO_ORCAMENTO AND " & vbNewLine & _
                                                      "  O.DTA_ORCAMENTO = V.DTA_ORCAMENTO AND " & vbNewLine & _
                                                      "  O.COD_LOJA = V.COD_LOJA " & vbNewLine & _
                                                      "  LEFT OUTER JOIN TB_ITENS_ORCAMENTO OP ON " & vbNewLine & _
                                                      "  OP.NRO_ORCAMENTO = O.NRO_ORCAMENTO AND " & vbNewLine & _
                                                      "  OP.DTA_ORCAMENTO = O.DTA_ORCAMENTO AND " & vbNewLine & _
                                                      "  OP.COD_LOJA = O.COD_LOJA " & vbNewLine & _
                                                      "  LEFT OUTER JOIN TB_USUARIO_SISTEMA UV ON  " & vbNewLine &
                                                      "  UV.COD_USUARIO_SISTEMA = OP.COD_VENDEDOR  " & vbNewLine &
                                                      "  LEFT OUTER JOIN TB_USUARIO_SISTEMA UC ON  " & vbNewLine &
                                                      "  UC.COD_USUARIO_SISTEMA = V.COD_CAIXA  " & vbNewLine &
                                                      "  WHERE  " & vbNewLine &
                                                      "  O.DTA_ORCAMENTO >= '" & sDtaInicial & "' AND  " & vbNewLine &
                                                      "  O.DTA_ORCAMENTO <= '" & sDtaFinal & "' AND  " & vbNewLine &
                                                      "  (OP.STS_ITEM_ORCAMENTO IN ('C','D') OR  " & vbNewLine &
                                                      "   ISNULL(V.STS_DEVOLUCAO,'') = 'D' OR  " & vbNewLine &
                                                      "   ISNULL(OP.STS_ITEM_ORCAMENTO,'') = 'C')  " & vbNewLine &
                                                      " ORDER BY OP.DSC_PRODUTO, OP.NRO_ORCAMENTO  " & vbNewLine
    End Function

End Class
