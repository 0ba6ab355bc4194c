' Builds T-SQL text for a store's sales and stock database. The text covers reports by product
' line and product, ABC curve and rank updates, demand figures, cash-register rows in
' TB_DADOS_CAIXA, clean-up of TB_ORCAMENTOS and its child tables, a monthly inventory snapshot,
' and a rollback of the billing date. Every method is Shared and only returns a string; nothing
' here opens a connection or executes, so the caller runs the text. Several results are
' multi-statement batches whose statement order matters. Some pairs share state through the
' database: UpdateFaturamento and UpdateBkpNroOrcamento save the current values that Restauracao
' later puts back, and SelectOrcamentoUso counts the rows DeletaOrcamentoUso removes.
Imports System.Data.SqlClient
Imports EvteVik.ClassGeral


''' <summary>
''' Holds no fields or instance state, so the class itself imposes no call order. Any order that
''' matters comes from the data the generated statements read and write, such as saving a backup
''' before restoring it. Arguments are written straight into quoted literals, so each one must
''' already be in the exact text form the column holds. Every Try-wrapped builder except the
''' four-argument Demanda returns String.Empty when an exception occurs, so a caller should treat an
''' empty result as "no command".
''' </summary>
Public Class ClassComando

    'RELATORIOS GERENCIAIS
    Public Shared Function Curva(ByVal sLoja As String) As String
        Dim Sql As String

        Sql = " SELECT " & vbNewLine &
              " COD_LOJA, " & vbNewLine &
              " IDE_ABC, " & vbNewLine &
              " FLG_ABC, " & vbNewLine &
              " PER_ABC " & vbNewLine &
              " FROM TB_CURVAS " & vbNewLine &
              " WHERE " & vbNewLine &
              " COD_LOJA = '" & sLoja & "' " & vbNewLine &
              " ORDER BY IDE_ABC " & vbNewLine

        Return Sql

    End Function

    ''' <summary>
    ''' Gives one row per product line found among the store's active stock items ('A' in
    ''' STATUS_PRODUTO), with units and net value sold from sDtInicio inclusive up to sDtFinal
    ''' exclusive. A product with no line is grouped under code '' with the description
    ''' 'INDETERMINADA'. The WHERE clause tests PE columns, so products with no TB_PRODUTO_ESTOQUE
    ''' row for this store drop out even though the join is LEFT OUTER.
    ''' </summary>
    Public Shared Function Linha(ByVal sLoja As String, ByVal sDtInicio As String,
                                 ByVal sDtFinal As String) As String
        Dim Sql As String

        ' The two correlated subqueries differ only in the summed column, QTD_PEDIDO or
        ' VLR_LIQUIDO. Each picks sale items of this store with FLG_MOVIMENTACAO 'V', whose sale
        ' is not 'C' in STS_VENDA and has a NULL or empty STS_DEVOLUCAO. It matches them to the
        ' outer group through the product's line, with NULL mapped to '' on both sides. The inner
        ' IN list reads TB_PRODUTO_BASICO without a store or status filter, so a line's totals
        ' include sales of its inactive products. ISNULL turns a line with no sales into 0 instead
        ' of NULL.
        Sql = " SELECT " & vbNewLine &
              " ISNULL(PB.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbNewLine &
              " ISNULL(LP.DSC_LINHA_PRODUTO,'INDETERMINADA') AS DSC_LINHA_PRODUTO, " & vbNewLine &
              " ISNULL((SELECT SUM(QTD_PEDIDO)  " & vbNewLine &
              " 		FROM TB_VENDAS V  " & vbNewLine &
              " 		LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON " & vbNewLine &
              " 		I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbNewLine &
              " 		I.COD_LOJA = V.COD_LOJA AND " & vbNewLine &
              " 		I.NRO_MOVIMENTACAO = V.NRO_VENDA " & vbNewLine &
              " 		WHERE  " & vbNewLine &
              " 		I.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND  " & vbNewLine &
              " 		I.DTA_MOVIMENTACAO < '" & sDtFinal & "' AND  " & vbNewLine &
              " 		I.FLG_MOVIMENTACAO = 'V' AND  " & vbNewLine &
              " 		I.COD_LOJA = '" & sLoja & "' AND  " & vbNewLine &
              " 		V.STS_VENDA <> 'C' AND " & vbNewLine &
              " 		(V.STS_DEVOLUCAO IS NULL OR V.STS_DEVOLUCAO = '') AND " & vbNewLine &
              " 		I.COD_PRODUTO IN (SELECT COD_PRODUTO  " & vbNewLine &
              " 					    FROM TB_PRODUTO_BASICO  " & vbNewLine &
              " 						WHERE  " & vbNewLine &
              " 						ISNULL(COD_LINHA_PRODUTO,'') = ISNULL(PB.COD_LINHA_PRODUTO,''))),0) AS QTD_VENDIDO, " & vbNewLine &
              " ISNULL((SELECT SUM(VLR_LIQUIDO)  " & vbNewLine &
              " 		FROM TB_VENDAS V  " & vbNewLine &
              " 		LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON " & vbNewLine &
              " 		I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbNewLine &
              " 		I.COD_LOJA = V.COD_LOJA AND " & vbNewLine &
              " 		I.NRO_MOVIMENTACAO = V.NRO_VENDA " & vbNewLine &
              " 		WHERE  " & vbNewLine &
              " 		I.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND  " & vbNewLine &
              " 		I.DTA_MOVIMENTACAO < '" & sDtFinal & "' AND  " & vbNewLine &
              " 		I.FLG_MOVIMENTACAO = 'V' AND  " & vbNewLine &
              " 		I.COD_LOJA = '" & sLoja & "' AND  " & vbNewLine &
              " 		(V.STS_DEVOLUCAO IS NULL OR V.STS_DEVOLUCAO = '') AND " & vbNewLine &
              " 		V.STS_VENDA <> 'C' AND " & vbNewLine &
              " 		I.COD_PRODUTO IN (SELECT COD_PRODUTO  " & vbNewLine &
              " 					      FROM TB_PRODUTO_BASICO  " & vbNewLine &
              " 						  WHERE  " & vbNewLine &
              " 						  ISNULL(COD_LINHA_PRODUTO,'') = ISNULL(PB.COD_LINHA_PRODUTO,''))),0) AS VLR_VENDIDO " & vbNewLine &
              " FROM TB_PRODUTO_BASICO PB " & vbNewLine &
              " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbNewLine &
              " PE.COD_PRODUTO = PB.COD_PRODUTO " & vbNewLine &
              " LEFT OUTER JOIN TB_LINHA_PRODUTO LP ON " & vbNewLine &
              " LP.COD_LINHA_PRODUTO = PB.COD_LINHA_PRODUTO " & vbNewLine &
              " WHERE " & vbNewLine &
              " PE.STATUS_PRODUTO = 'A' AND " & vbNewLine &
              " PE.COD_LOJA = '" & sLoja & "' " & vbNewLine &
              " GROUP BY ISNULL(PB.COD_LINHA_PRODUTO,''), ISNULL(LP.DSC_LINHA_PRODUTO,'INDETERMINADA') " & vbNewLine &
              " ORDER BY ISNULL(LP.DSC_LINHA_PRODUTO,'INDETERMINADA') " & vbNewLine

        ' The range is half-open (>= start, < end). Passing the start of the first wanted day and
        ' the start of the day after the last one therefore covers whole days, and consecutive
        ' periods never count a sale twice.
        Return Sql

    End Function
    ''' <summary>
    ''' Lists every product stocked in the store with its own units and net value sold in the
    ''' half-open range sDtInicio to sDtFinal. The sale filters are the same as in Linha, but unlike
    ''' Linha there is no STATUS_PRODUTO test, so inactive stock rows appear too, with zero sales if
    ''' none were made.
    ''' </summary>
    Public Shared Function Produto(ByVal sLoja As String, ByVal sDtInicio As String,
                                 ByVal sDtFinal As String) As String
        Dim Sql As String

        ' The subqueries correlate on PE.COD_LOJA and PE.COD_PRODUTO, so each row sums only that
        ' product's sales in this store. Sorting by line ascending and then QTD_VENDIDO descending
        ' puts each line's products from best to worst seller. For example, a line holding
        ' products selling 50, 20 and 0 units returns them in that order, which a caller can walk
        ' to assign ranks per line.
        Sql = " SELECT " & vbNewLine &
              " COD_LOJA, " & vbNewLine &
              " ISNULL(COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbNewLine &
              " PE.COD_PRODUTO, " & vbNewLine &
              " ISNULL((SELECT SUM(QTD_PEDIDO)  FROM TB_VENDAS V  " & vbNewLine &
              " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON  " & vbNewLine &
              " I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND  " & vbNewLine &
              " I.COD_LOJA = V.COD_LOJA AND  " & vbNewLine &
              " I.NRO_MOVIMENTACAO = V.NRO_VENDA  " & vbNewLine &
              " WHERE  V.COD_LOJA = PE.COD_LOJA AND " &
              " (V.STS_DEVOLUCAO IS NULL OR V.STS_DEVOLUCAO = '') AND " &
              " I.COD_PRODUTO = PE.COD_PRODUTO AND " &
              " I.FLG_MOVIMENTACAO = 'V' AND " &
              " I.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND " &
              " I.DTA_MOVIMENTACAO < '" & sDtFinal & "' AND V.STS_VENDA <> 'C'),0) AS QTD_VENDIDO, " & vbNewLine &
              " ISNULL((SELECT SUM(VLR_LIQUIDO)  FROM TB_VENDAS V  " & vbNewLine &
              " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON  " & vbNewLine &
              " I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND  " & vbNewLine &
              " I.COD_LOJA = V.COD_LOJA AND  " & vbNewLine &
              " I.NRO_MOVIMENTACAO = V.NRO_VENDA  " & vbNewLine &
              " WHERE  V.COD_LOJA = PE.COD_LOJA AND " &
              " (V.STS_DEVOLUCAO IS NULL OR V.STS_DEVOLUCAO = '') AND " &
              " I.COD_PRODUTO = PE.COD_PRODUTO AND " &
              " I.FLG_MOVIMENTACAO = 'V' AND " &
              " I.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND " &
              " I.DTA_MOVIMENTACAO < '" & sDtFinal & "' AND V.STS_VENDA <> 'C'),0) AS VLR_VENDIDO " & vbNewLine &
              " FROM TB_PRODUTO_BASICO PB " & vbNewLine &
              " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbNewLine &
              " PE.COD_PRODUTO = PB.COD_PRODUTO " & vbNewLine &
              " WHERE " & vbNewLine &
              " PE.COD_LOJA = '" & sLoja & "' " & vbNewLine &
              " GROUP BY COD_LOJA,COD_LINHA_PRODUTO, PE.COD_PRODUTO " & vbNewLine &
              " ORDER BY COD_LINHA_PRODUTO ASC , QTD_VENDIDO DESC " & vbNewLine

        Return Sql

    End Function
    ''' <summary>
    ''' Writes the quantity and value curve letters and ranks for one product of one store. All four
    ''' values are quoted as text, whatever type the columns hold. When no row matches sLoja and
    ''' sProduto, the statement runs but changes nothing.
    ''' </summary>
    Public Shared Function UpdateCurva(ByVal sCURVA_ABCQ As String, ByVal sCURVA_RANKQ As String,
                                       ByVal sCURVA_ABCV As String, ByVal sCURVA_RANKV As String,
                                       ByVal sProduto As String, ByVal sLoja As String) As String
        Dim Sql As String

        ' If building the string throws, the method returns String.Empty instead of rethrowing.
        Try
            Sql = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbNewLine &
                  " CURVA_ABCQ='" & sCURVA_ABCQ & "'," & vbNewLine &
                  " CURVA_RANKQ ='" & sCURVA_RANKQ & "'," & vbNewLine &
                  " CURVA_ABCV='" & sCURVA_ABCV & "'," & vbNewLine &
                  " CURVA_RANKV ='" & sCURVA_RANKV & "'" & vbNewLine &
                  " WHERE " & vbNewLine &
                  " COD_LOJA ='" & sLoja & "' AND " & vbNewLine &
                  " COD_PRODUTO='" & sProduto & "'" & vbNewLine
        Catch ex As Exception
            ' The empty result is the only failure signal this method gives its caller.
            Sql = String.Empty
        End Try

        Return Sql

    End Function

    ''' <summary>
    ''' Sets the same curve letters and ranks on every active product of the store whose line equals
    ''' sLinha. It is used where a whole line shares one classification, unlike UpdateCurva, which
    ''' targets one product. The line is compared after ISNULL(...,''), so passing sLinha = ''
    ''' updates the products that have no line, matching the '' code that Linha reports for them.
    ''' </summary>
    Public Shared Function UpdateCurvaLinha(ByVal sABCQ As String, ByVal sRANKQ As String, ByVal sABCV As String, ByVal sRANKV As String, ByVal sLinha As String, ByVal sLoja As String) As String


        Dim Sql As String
        ' The SET list order differs from UpdateCurva (ABCQ, ABCV, RANKQ, RANKV), but each value
        ' goes to its named column, so only the parameter order of the two methods must be
        ' respected by callers. Only rows with STATUS_PRODUTO 'A' are touched.
        Sql = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbNewLine &
            " CURVA_ABCQ = '" & sABCQ & "', " & vbNewLine &
             " CURVA_ABCV = '" & sABCV & "', " & vbNewLine &
              " CURVA_RANKQ = '" & sRANKQ & "', " & vbNewLine &
               " CURVA_RANKV = '" & sRANKV & "' " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_LOJA = '" & sLoja & "' AND " & vbNewLine &
                " STATUS_PRODUTO = 'A' AND " & vbNewLine &
                " COD_PRODUTO IN (SELECT  " & vbNewLine &
                " COD_PRODUTO  " & vbNewLine &
                " FROM TB_PRODUTO_BASICO " & vbNewLine &
                " WHERE " & vbNewLine &
                " ISNULL(COD_LINHA_PRODUTO,'') = '" & sLinha & "') " & vbNewLine

        Return Sql
    End Function
    ''' <summary>
    ''' Returns one batch of three INSERTs that records a monthly inventory for a store under number
    ''' sNroInv on date sDtaInv. The batch writes a header in TB_INVENTARIO, one
    ''' TB_INVENTARIO_PRODUTO row per stocked product, and one TB_ITENS_MOVIMENTACAO row per stocked
    ''' product. Running it twice with the same number inserts the rows again; the builder does not
    ''' check whether the inventory already exists.
    ''' </summary>
    Public Shared Function InvMensal(ByVal sNroInv As String, ByVal sDtaInv As String, ByVal sCodLoja As String) As String
        Dim Sql As String
        Try
            ' The header row is written with status 'F', type 'F', the fixed user code 'VALNEVIK'
            ' and zero stock and informed values. The caller supplies only the number, the date
            ' and the store.
            Sql = " INSERT INTO TB_INVENTARIO( " & vbNewLine &
                    "  NRO_INVENTARIO, " & vbNewLine &
                    "  STATUS_INVENTARIO, " & vbNewLine &
                    "  TIP_INVENTARIO, " & vbNewLine &
                    "  DTA_MOVIMENTACAO, " & vbNewLine &
                    "  COD_USUARIO, " & vbNewLine &
                    "  VLR_ESTOQUE, " & vbNewLine &
                    "  VLR_INFORMADO, " & vbNewLine &
                    "  COD_LOJA, " & vbNewLine &
                    "  DTA_ULT_ALTERACAO) " & vbNewLine &
                    "  VALUES ( " & vbNewLine &
                    "  '" & sNroInv & "' , " & vbNewLine &
                    "  'F', " & vbNewLine &
                    "  'F', " & vbNewLine &
                    "  '" & sDtaInv & "', " & vbNewLine &
                    "  'VALNEVIK', " & vbNewLine &
                    "  0, " & vbNewLine &
                    "  0, " & vbNewLine &
                    "  '" & sCodLoja & "', " & vbNewLine &
                    "  GETDATE()) " & vbNewLine

            ' Copies every product with a stock row in this store, taking the current QTA_ESTOQUE
            ' as QTD_ESTOQUE and QTA_ESTOQUE_MINIMO as stored. Informed quantity and sequence
            ' start at 0, page at 1, and item status at 'A'. The WHERE test on E.COD_LOJA drops
            ' products with no stock row for the store.
            Sql += " INSERT INTO TB_INVENTARIO_PRODUTO( " & vbNewLine &
                    "  NRO_INVENTARIO, " & vbNewLine &
                    "  COD_LOJA, " & vbNewLine &
                    "  COD_PRODUTO, " & vbNewLine &
                    "  DSC_PRODUTO, " & vbNewLine &
                    "  QTD_ESTOQUE, " & vbNewLine &
                    "  QTD_INFORMADO, " & vbNewLine &
                    "  NRO_SEQ, " & vbNewLine &
                    "  STATUS_INVENTARIO_PRODUTO, " & vbNewLine &
                    "  QTA_ESTOQUE_MINIMO, " & vbNewLine &
                    "  NRO_PAGINA, " & vbNewLine &
                    "  DTA_ULT_ALTERACAO) " & vbNewLine &
                    "  ((SELECT  " & vbNewLine &
                    "  '" & sNroInv & "', " & vbNewLine &
                    "  E.COD_LOJA, " & vbNewLine &
                    "  B.COD_PRODUTO, " & vbNewLine &
                    "  B.DSC_PRODUTO, " & vbNewLine &
                    "  E.QTA_ESTOQUE, " & vbNewLine &
                    "  0, " & vbNewLine &
                    "  0, " & vbNewLine &
                    "  'A', " & vbNewLine &
                    "  E.QTA_ESTOQUE_MINIMO, " & vbNewLine &
                    "  1, " & vbNewLine &
                    "  GETDATE() " & vbNewLine &
                    "  FROM TB_PRODUTO_BASICO B  " & vbNewLine &
                    "  LEFT OUTER JOIN TB_PRODUTO_ESTOQUE E ON " & vbNewLine &
                    "  E.COD_PRODUTO = B.COD_PRODUTO " & vbNewLine &
                    "  WHERE  " & vbNewLine &
                    "  E.COD_LOJA = '" & sCodLoja & "' " & vbNewLine &
                    "  )) " & vbNewLine

            ' Writes one movement row per stocked product, with FLG_MOVIMENTACAO 'I', DSC_OPERACAO
            ' 'INVENTARIO MENSAL' and QTD_PEDIDO 0. Because the reports in this class that sum
            ' sales filter on FLG_MOVIMENTACAO = 'V', these rows never enter their totals.
            ' VLR_ITEM and VLR_COMPRA both take the purchase price, and QTD_ESTOQUE and
            ' QTD_ESTOQUE_ANTERIOR both take the current stock, each with NULL mapped to 0. The
            ' current curve letters and ranks are copied onto each row.
            Sql += " INSERT INTO TB_ITENS_MOVIMENTACAO (  " & vbNewLine &
                    "  NRO_MOVIMENTACAO,  " & vbNewLine &
                    "  COD_LOJA, " & vbNewLine &
                    "  COD_PRODUTO, " & vbNewLine &
                    "  FLG_MOVIMENTACAO, " & vbNewLine &
                    "  DTA_MOVIMENTACAO, " & vbNewLine &
                    "  IDE_SEQFIS, " & vbNewLine &
                    "  DSC_PRODUTO, " & vbNewLine &
                    "  PER_DESC_1, " & vbNewLine &
                    "  PER_DESC_2, " & vbNewLine &
                    "  PER_DESC_3, " & vbNewLine &
                    "  VLR_DESC_1, " & vbNewLine &
                    "  VLR_DESC_2, " & vbNewLine &
                    "  VLR_DESC_3, " & vbNewLine &
                    "  VLR_DESC_CAIXA, " & vbNewLine &
                    "  VLR_DESC_TOTAL, " & vbNewLine &
                    "  COD_VENDEDOR, " & vbNewLine &
                    "  VLR_ITEM, " & vbNewLine &
                    "  VLR_LIQUIDO, " & vbNewLine &
                    "  QTD_ESTOQUE, " & vbNewLine &
                    "  QTD_ESTOQUE_ANTERIOR, " & vbNewLine &
                    "  STS_ITEM_MOVIMENTACAO, " & vbNewLine &
                    "  DIA_DURACAO, " & vbNewLine &
                    "  VLR_PMU, " & vbNewLine &
                    "  VLR_COMPRA,  " & vbNewLine &
                    "  QTD_EMBALAGEM,  " & vbNewLine &
                    "  DSC_CLASSIFICACAO,  " & vbNewLine &
                    "  NRO_CFOP,  " & vbNewLine &
                    "  VLR_IPI,  " & vbNewLine &
                    "  COD_TRIBUTACAO, " & vbNewLine &
                    "  COD_UNIDADE, " & vbNewLine &
                    "  COD_SITUACAO, " & vbNewLine &
                    "  PER_TRIBUTACAO, " & vbNewLine &
                    "  PER_SITUACAO, " & vbNewLine &
                    "  COD_MVA, " & vbNewLine &
                    "  QTD_PEDIDO, " & vbNewLine &
                    "  COD_ORIGEM, " & vbNewLine &
                    "  DSC_OPERACAO, " & vbNewLine &
                    "  COD_PIS, " & vbNewLine &
                    "  COD_COFINS, " & vbNewLine &
                    "  FLG_PIS, " & vbNewLine &
                    "  FLG_COFINS, " & vbNewLine &
                    "  FLG_OPERACAO, " & vbNewLine &
                    "  VLR_BASE,  " & vbNewLine &
                    "  FLG_CONTROLE,  " & vbNewLine &
                    "  FLG_PRIMEIRO,  " & vbNewLine &
                    "  DTA_ULT_ALTERACAO, " & vbNewLine &
                    "  CURVA_ABCQ, " & vbNewLine &
                    "  CURVA_ABCV, " & vbNewLine &
                    "  CURVA_RANKQ, " & vbNewLine &
                    "  CURVA_RANKV) " & vbNewLine &
                    "  (( SELECT " & vbNewLine &
                    "  '" & sNroInv & "',  " & vbNewLine &
                    "  E.COD_LOJA, " & vbNewLine &
                    "  B.COD_PRODUTO, " & vbNewLine &
                    "  'I', " & vbNewLine &
                    "  '" & sDtaInv & "', " & vbNewLine &
                    "  0, " & vbNewLine &
                    "  B.DSC_PRODUTO, " & vbNewLine &
                    "  0, " & vbNewLine &
                    "  0, " & vbNewLine &
                    "  0, " & vbNewLine &
                    "  0, " & vbNewLine &
                    "  0, " & vbNewLine &
                    "  0, " & vbNewLine &
                    "  0, " & vbNewLine &
                    "  0, " & vbNewLine &
                    "  'XXXX', " & vbNewLine &
                    "  ISNULL(E.VALOR_COMPRA,0), " & vbNewLine &
                    "  0, " & vbNewLine &
                    "  ISNULL(E.QTA_ESTOQUE,0), " & vbNewLine &
                    "  ISNULL(E.QTA_ESTOQUE,0), " & vbNewLine &
                    "  'Q', " & vbNewLine &
                    "  0, " & vbNewLine &
                    "  ISNULL(E.VALOR_PMU,0), " & vbNewLine &
                    "  ISNULL(E.VALOR_COMPRA,0), " & vbNewLine &
                    "  NULL, " & vbNewLine &
                    "  NULL, " & vbNewLine &
                    "  NULL, " & vbNewLine &
                    "  NULL, " & vbNewLine &
                    "  NULL, " & vbNewLine &
                    "  NULL, " & vbNewLine &
                    "  NULL, " & vbNewLine &
                    "  NULL, " & vbNewLine &
                    "  NULL, " & vbNewLine &
                    "  NULL, " & vbNewLine &
                    "  0, " & vbNewLine &
                    "  NULL, " & vbNewLine &
                    "  'INVENTARIO MENSAL', " & vbNewLine &
                    "  NULL, " & vbNewLine &
                    "  NULL, " & vbNewLine &
                    "  NULL, " & vbNewLine &
                    "  NULL, " & vbNewLine &
                    "  'E', " & vbNewLine &
                    "  0, " & vbNewLine &
                    "  NULL, " & vbNewLine &
                    "  (CASE WHEN (SELECT COUNT(*) FROM TB_ITENS_MOVIMENTACAO " & _
                    " WHERE " & _
                    " COD_LOJA = '" & sCodLoja & "' AND " & _
                    " DTA_MOVIMENTACAO >= '" & sDtaInv & " 00:00:00' AND " & _
                    " DTA_MOVIMENTACAO <= '" & sDtaInv & " 23:59:59') = 0 THEN 'S' ELSE 'N' END), " & vbNewLine &
                    "  GETDATE(), " & vbNewLine &
                    "  E.CURVA_ABCQ, " & vbNewLine &
                    "  E.CURVA_ABCV, " & vbNewLine &
                    "  E.CURVA_RANKQ, " & vbNewLine &
                    "  E.CURVA_RANKV " & vbNewLine &
                    "  FROM TB_PRODUTO_BASICO B  " & vbNewLine &
                    "  LEFT OUTER JOIN TB_PRODUTO_ESTOQUE E ON " & vbNewLine &
                    "  E.COD_PRODUTO = B.COD_PRODUTO " & vbNewLine &
                    "  WHERE  " & vbNewLine &
                    "  E.COD_LOJA = '" & sCodLoja & "' )) " & vbNewLine

        Catch ex As Exception
            ' The error path returns String.Empty. The three INSERTs are then never produced, so a
            ' caller cannot get a partial batch.
            Sql = String.Empty
        End Try
        ' FLG_PRIMEIRO is 'S' only when the store has no movement rows between 00:00:00 and
        ' 23:59:59 of sDtaInv; otherwise it is 'N'. Because " 00:00:00" is appended to sDtaInv,
        ' the date must be passed without a time part. The same text is stored as
        ' DTA_MOVIMENTACAO, so these rows sit at midnight of that day.
        Return Sql
    End Function

    ''' <summary>
    ''' Computes the next inventory number for a store as the largest existing NRO_INVENTARIO cast
    ''' to INT, plus 1. For example, a store whose highest number is '41' gets 42, and a store with
    ''' no inventories gets ISNULL(NULL,0)+1 = 1. Every stored NRO_INVENTARIO of that store must
    ''' convert to INT, or the CAST raises an error when the query runs. The server's GETDATE()
    ''' comes back alongside as DATA.
    ''' </summary>
    Public Shared Function NroInventario(ByVal sCodLoja As String) As String
        Dim Sql As String
        Try
            Sql = " SELECT" & vbNewLine &
                    " (ISNULL(MAX(CAST(NRO_INVENTARIO AS INT)),0)+1) AS NRO_INVENTARIO, " & vbNewLine &
                    " GETDATE() AS DATA " & vbNewLine &
                    " FROM TB_INVENTARIO" & vbNewLine &
                    " WHERE" & vbNewLine &
                    " COD_LOJA = '" & sCodLoja & "' "

        Catch ex As Exception
            Sql = String.Empty
        End Try
        Return Sql
    End Function

    ''' <summary>
    ''' Lists the distinct calendar days, as yyyymmdd text from CONVERT style 112, on which the
    ''' store has any sale from sData onward. The number of rows returned is the number of days with
    ''' sales. For example, sales on three separate days give three rows, however many sales each
    ''' day had. sData must be a date without a time, since " 00:00:00" is appended to it.
    ''' </summary>
    Public Shared Function DiasTrabalhados(ByVal sLoja As String, ByVal sData As String) As String
        Dim Sql As String
        Try
            Sql = " SELECT " & vbNewLine &
                    " CONVERT(VARCHAR, DTA_HRA_VENDA,112) AS DATA   " & vbNewLine &
                    " FROM TB_VENDAS  " & vbNewLine &
                    " WHERE " & _
                    " DTA_HRA_VENDA >= '" & sData & " 00:00:00' AND " & vbNewLine &
                    " COD_LOJA='" & sLoja & "'" & vbNewLine & _
                    " GROUP BY COD_LOJA, CONVERT(VARCHAR, DTA_HRA_VENDA,112)" & vbNewLine
        Catch ex As Exception
            Sql = String.Empty
        End Try
        Return Sql
    End Function

    ''' <summary>
    ''' Lists the store's active products with their stored calculated demand (0 when NULL), units
    ''' sold and units returned between sData and sFinal. Both ends are inclusive here, unlike the
    ''' half-open range in Linha and Produto.
    ''' </summary>
    Public Shared Function Demanda(ByVal sLoja As String, ByVal sData As String, ByVal sFinal As String) As String
        Dim Sql As String
        ' The two subqueries split sale items by STS_DEVOLUCAO. A NULL value or any value other
        ' than 'D' counts as sold, and 'D' counts as returned, so each item lands in exactly one
        ' of the two sums. For example, a product with 10 units in ordinary sales and 2 in sales
        ' marked 'D' gets QTD_VENDIDA 10 and QTD_DEVOLVIDA 2. Neither sum filters on STS_VENDA.
        Sql = " SELECT " & vbNewLine &
             " PB.COD_PRODUTO, " & vbNewLine &
             " PB.DSC_PRODUTO, " & vbNewLine &
             " ISNULL(PE.QTA_DEMANDA_CALCULADA,0) AS QTA_DEMANDA_CALCULADA, " & vbNewLine &
             " ISNULL((SELECT SUM(QTD_PEDIDO) FROM TB_VENDAS V  " & vbNewLine &
             " 							   LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON  " & vbNewLine &
             " 							   I.NRO_MOVIMENTACAO = V.NRO_VENDA AND " & vbNewLine &
             " 							   I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbNewLine &
             " 							   I.COD_LOJA = V.COD_LOJA " & vbNewLine &
             " 							   WHERE " & vbNewLine &
             " 							   (V.STS_DEVOLUCAO IS NULL OR " & vbNewLine &
             " 							   V.STS_DEVOLUCAO <> 'D') AND " & vbNewLine &
             " 							   V.DTA_HRA_VENDA >= '" & sData & "' AND " & vbNewLine &
             "                         V.DTA_HRA_VENDA <= '" & sFinal & "' AND " & vbNewLine &
             " 							   V.COD_LOJA = PE.COD_LOJA AND " & vbNewLine &
             " 							   I.COD_PRODUTO = PE.COD_PRODUTO AND " & vbNewLine &
             "                         I.FLG_MOVIMENTACAO = 'V'),0) AS QTD_VENDIDA, " & vbNewLine &
             " ISNULL((SELECT SUM(QTD_PEDIDO) FROM TB_VENDAS V  " & vbNewLine &
             " 							   LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON  " & vbNewLine &
             " 							   I.NRO_MOVIMENTACAO = V.NRO_VENDA AND " & vbNewLine &
             " 							   I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbNewLine &
             " 							   I.COD_LOJA = V.COD_LOJA " & vbNewLine &
             " 							   WHERE " & vbNewLine &
             " 							   V.STS_DEVOLUCAO IS NOT NULL AND " & vbNewLine &
             " 							   V.STS_DEVOLUCAO = 'D' AND " & vbNewLine &
             " 							   V.DTA_HRA_VENDA >= '" & sData & "' AND " & vbNewLine &
             "                         V.DTA_HRA_VENDA <= '" & sFinal & "' AND " & vbNewLine &
             " 							   V.COD_LOJA = PE.COD_LOJA AND " & vbNewLine &
             " 							   I.COD_PRODUTO = PE.COD_PRODUTO AND " & vbNewLine &
             "                         I.FLG_MOVIMENTACAO = 'V'),0) AS QTD_DEVOLVIDA " & vbNewLine &
             " FROM TB_PRODUTO_BASICO PB " & vbNewLine &
             " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbNewLine &
             " PE.COD_PRODUTO = PB.COD_PRODUTO " & vbNewLine &
             " WHERE " & vbNewLine &
             " PE.COD_LOJA = '" & sLoja & "' AND " & vbNewLine &
             " PE.STATUS_PRODUTO = 'A' " & vbNewLine &
             " ORDER BY PB.DSC_PRODUTO " & vbNewLine

        Return Sql

    End Function
    ''' <summary>
    ''' Overload that writes both the calculated and the informed demand of one product in one
    ''' store. The IF EXISTS guard means a missing stock row simply leaves the database unchanged.
    ''' Unlike the other builders, a failure here is rethrown as a new Exception whose message
    ''' starts with "Erro Demanda" followed by the original message, so callers must catch it rather
    ''' than test for an empty string.
    ''' </summary>
    Public Shared Function Demanda(ByVal sCodLoja As String, ByVal sCodProduto As String, ByVal dDemandac As Decimal, ByVal dDemandaf As Decimal) As String
        Try
            ' Decimal.ToString() follows the current culture, so under a culture with a comma
            ' decimal separator 12,5 becomes "12,5". Replacing the comma gives "12.5", the form
            ' T-SQL reads as a number.
            Return " IF EXISTS (SELECT COD_PRODUTO FROM TB_PRODUTO_ESTOQUE  WHERE  " & _
                      "COD_PRODUTO = '" & sCodProduto & "' AND  " & _
                      "COD_LOJA = '" & sCodLoja & "') " & vbNewLine & _
                      " BEGIN " & vbNewLine & _
                      "       UPDATE TB_PRODUTO_ESTOQUE SET " & vbNewLine & _
                      "       QTA_DEMANDA_CALCULADA = " & dDemandac.ToString().Replace(",", ".") & ", " & vbNewLine & _
                      "       QTA_DEMANDA_INFORMADA = " & dDemandaf.ToString().Replace(",", ".") & " " & vbNewLine & _
                      "       WHERE " & vbNewLine & _
                      "       COD_PRODUTO = '" & sCodProduto & "' AND " & vbNewLine & _
                      "       COD_LOJA = '" & sCodLoja & "' " & vbNewLine & _
                      " END " & vbNewLine

        Catch ex As Exception
            Throw New Exception("Erro Demanda" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Sets only QTA_DEMANDA_CALCULADA for one product in one store, using the same comma-to-dot
    ''' conversion as the Demanda overload. There is no existence guard, so an absent stock row
    ''' means the UPDATE affects zero rows.
    ''' </summary>
    Public Shared Function UpdateDemanda(ByVal sLoja As String, ByVal sCodProduto As String, ByVal dDemanda As Decimal) As String
        Dim Sql As String
        Try
            Sql = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbNewLine &
                    " QTA_DEMANDA_CALCULADA=" & dDemanda.ToString.Replace(",", ".") & vbNewLine &
                    " WHERE " & vbNewLine &
                    " COD_PRODUTO ='" & sCodProduto & "' AND " & vbNewLine &
                    " COD_LOJA='" & sLoja & "'" & vbNewLine
        Catch ex As Exception
            Sql = String.Empty
        End Try


        Return Sql
    End Function

    ''' <summary>
    ''' Returns a batch that empties two groups of TB_ORCAMENTOS rows for one store. The first group
    ''' is every row whose status is 'U' or 'X', whatever its date. The second is rows with status
    ''' 'O' or 'V' dated on or before sDtaOrcamento. The declared return type is Object, but the
    ''' value is always the built string.
    ''' </summary>
    Public Shared Function DeletaOrcamentoUso(ByVal sCodloja As String, ByVal sDtaOrcamento As String)
        Dim Sql As Object

        ' For each group, card links are cleared and child rows deleted before the parent
        ' TB_ORCAMENTOS rows. The child statements pick their rows through an IN subquery on
        ' TB_ORCAMENTOS, so deleting the parents first would leave those subqueries empty and the
        ' children in place. TB_CARTAO_ORCAMENTO rows are kept; only their NRO_ORCAMENTO and
        ' DTA_ORCAMENTO are set to NULL.
        Sql = " UPDATE TB_CARTAO_ORCAMENTO SET " & vbNewLine &
          " NRO_ORCAMENTO=NULL, " & vbNewLine &
          " DTA_ORCAMENTO=NULL, " & vbNewLine &
          " DTA_ULT_ALTERACAO=GETDATE() " & vbNewLine &
          " WHERE  " & vbNewLine &
          " NRO_ORCAMENTO IN (SELECT NRO_ORCAMENTO FROM TB_ORCAMENTOS " & vbNewLine &
          " WHERE " & vbNewLine &
          " STS_ORCAMENTO IN('U','X') AND " & vbNewLine &
          " COD_LOJA='" & sCodloja & "') " & vbNewLine

        ' TB_ENTREGAS, TB_ITENS_ORCAMENTO and TB_ITENS_RECEITA are matched by NRO_ORCAMENTO
        ' through the subquery and also filtered on their own COD_LOJA. This keeps rows of another
        ' store that share an order number out of the delete.
        Sql &= " DELETE TB_ENTREGAS " & vbNewLine &
                " WHERE " & vbNewLine &
                " NRO_ORCAMENTO IN (SELECT NRO_ORCAMENTO FROM TB_ORCAMENTOS " &
                " WHERE " & vbNewLine &
                " STS_ORCAMENTO IN('U','X') AND " & vbNewLine &
                " COD_LOJA= '" & sCodloja & "') AND " & vbNewLine &
                " COD_LOJA ='" & sCodloja & "' " & vbNewLine

        Sql &= " DELETE TB_ITENS_ORCAMENTO " & vbNewLine &
                " WHERE " & vbNewLine &
                " NRO_ORCAMENTO IN (SELECT NRO_ORCAMENTO FROM TB_ORCAMENTOS " & vbNewLine &
                " WHERE " & vbNewLine &
                " STS_ORCAMENTO IN('U','X') AND " & vbNewLine &
                " COD_LOJA='" & sCodloja & "') AND " & vbNewLine &
                " COD_LOJA= '" & sCodloja & "' " & vbNewLine

        Sql &= " DELETE TB_ITENS_RECEITA " & vbNewLine &
                " WHERE " & vbNewLine &
                " NRO_ORCAMENTO IN (SELECT NRO_ORCAMENTO FROM TB_ORCAMENTOS " & vbNewLine &
                " WHERE " & vbNewLine &
                " STS_ORCAMENTO IN('U','X') AND " & vbNewLine &
                " COD_LOJA='" & sCodloja & "') AND " & vbNewLine &
                " COD_LOJA='" & sCodloja & "' " & vbNewLine

        ' Removes the 'U' and 'X' parents last, after all their dependent rows above.
        Sql &= " DELETE TB_ORCAMENTOS  " & vbNewLine &
                " WHERE " & vbNewLine &
                " STS_ORCAMENTO IN('U','X') AND " & vbNewLine &
                " COD_LOJA='" & sCodloja & "' " & vbNewLine
        '-------------------------------------ORCAMENTO OP E V---------------------------------------'

        Sql &= " DELETE TB_ENTREGAS " & vbNewLine &
                " WHERE " & vbNewLine &
                " DTA_ORCAMENTO <= '" & sDtaOrcamento & "' AND " & vbNewLine &
                " NRO_ORCAMENTO IN (SELECT NRO_ORCAMENTO FROM TB_ORCAMENTOS  WHERE " & vbNewLine &
                " STS_ORCAMENTO IN('O','V') AND " & vbNewLine &
                " COD_LOJA= '" & sCodloja & "') AND " & vbNewLine &
                " COD_LOJA ='" & sCodloja & "' " & vbNewLine

        ' In the second group the subqueries select 'O' and 'V' orders of the store at any date.
        ' The outer DTA_ORCAMENTO <= sDtaOrcamento test on each child table is what limits the
        ' clean-up by date. For example, an 'O' order dated one day after the cutoff keeps its
        ' deliveries, items, card link and header.
        Sql &= " UPDATE TB_CARTAO_ORCAMENTO SET " & vbNewLine &
              " NRO_ORCAMENTO=NULL, " & vbNewLine &
              " DTA_ORCAMENTO=NULL, " & vbNewLine &
              " DTA_ULT_ALTERACAO=GETDATE() " & vbNewLine &
              " WHERE  " & vbNewLine &
              " DTA_ORCAMENTO <= '" & sDtaOrcamento & "' AND " & vbNewLine &
              " NRO_ORCAMENTO IN (SELECT NRO_ORCAMENTO FROM TB_ORCAMENTOS " & vbNewLine &
              " WHERE " & vbNewLine &
              " STS_ORCAMENTO IN('O','V') AND " & vbNewLine &
              " COD_LOJA='" & sCodloja & "') " & vbNewLine

        Sql &= " DELETE TB_ITENS_ORCAMENTO " & vbNewLine &
                " WHERE " & vbNewLine &
                " DTA_ORCAMENTO <= '" & sDtaOrcamento & "' AND " & vbNewLine &
                " NRO_ORCAMENTO IN (SELECT NRO_ORCAMENTO FROM TB_ORCAMENTOS " & vbNewLine &
                " WHERE " & vbNewLine &
                " STS_ORCAMENTO IN('O','V') AND " & vbNewLine &
                " COD_LOJA='" & sCodloja & "') AND " & vbNewLine &
                " COD_LOJA= '" & sCodloja & "' " & vbNewLine

        Sql &= " DELETE TB_ITENS_RECEITA " & vbNewLine &
                " WHERE " & vbNewLine &
                " DTA_ORCAMENTO <= '" & sDtaOrcamento & "' AND " & vbNewLine &
                " NRO_ORCAMENTO IN (SELECT NRO_ORCAMENTO FROM TB_ORCAMENTOS " & vbNewLine &
                " WHERE " & vbNewLine &
                " STS_ORCAMENTO IN('O','V') AND " & vbNewLine &
                " COD_LOJA='" & sCodloja & "') AND " & vbNewLine &
                " COD_LOJA= '" & sCodloja & "' " & vbNewLine

        ' The parent delete repeats the date, status and store tests, so exactly the orders whose
        ' children were handled above are removed.
        Sql &= " DELETE TB_ORCAMENTOS  " & vbNewLine &
                " WHERE " & vbNewLine &
                " DTA_ORCAMENTO <= '" & sDtaOrcamento & "' AND " & vbNewLine &
                " STS_ORCAMENTO IN('O','V') AND " & vbNewLine &
                " COD_LOJA= '" & sCodloja & "' " & vbNewLine

        ' Returns the concatenated batch; nothing has executed at this point.
        Return Sql

    End Function

    ''' <summary>
    ''' Returns a batch that opens one TB_DADOS_CAIXA row for the given user in the store. The row
    ''' has status 'I', the current time as opening date, no closing date and every amount at 0. The
    ''' payment flags are fixed literals, not taken from any argument.
    ''' </summary>
    Public Shared Function InsertCaixa(ByVal sCodLoja As String, ByVal sCodUsuario As String) As String
        Dim Sql As String
        Try
            ' @CODTERMINAL takes the first COD_TERMINAL that TOP 1 finds for the store; with no
            ' ORDER BY, which terminal that is depends on the server. A store with no terminal
            ' leaves the variable NULL, and the row is inserted with a NULL COD_TERMINAL.
            Sql = " DECLARE @CODTERMINAL VARCHAR(2) " & vbNewLine &
                  " SELECT @CODTERMINAL = (SELECT TOP 1 COD_TERMINAL FROM TB_TERMINAL WHERE COD_LOJA='" & sCodLoja & "') " & vbNewLine &
                  " INSERT INTO TB_DADOS_CAIXA (" & vbNewLine &
                  " COD_LOJA,  COD_USUARIO_SISTEMA, " & vbNewLine &
                  " COD_TERMINAL,  DTA_ABERTURA, " & vbNewLine &
                  " DTA_FECHAMENTO,  FLG_DESCONTO, " & vbNewLine &
                  " FLG_DINHEIRO,  FLG_CHEQUE, " & vbNewLine &
                  " FLG_CHEQUE_ON,  FLG_CARTAO, " & vbNewLine &
                  " FLG_CARTAO_ON,  FLG_CONTA_CORRENTE, " & vbNewLine &
                  " FLG_OUTROS,  FLG_ALTERA_VENDEDOR, " & vbNewLine &
                  " PER_DESCONTO_MAXIMO,  STS_CAIXA, " & vbNewLine &
                  " VLR_SALDO,  VLR_LIMITE_SANGRIA, " & vbNewLine &
                  " VLR_DINHEIRO_VENDAS,  VLR_DINHEIRO_ENTRADA, " & vbNewLine &
                  " VLR_DINHEIRO_SAIDA,  VLR_DINHEIRO_DEVOLUCAO, " & vbNewLine &
                  " VLR_CHEQUE_VENDAS, VLR_CHEQUE_ENTRADA, " & vbNewLine &
                  " VLR_CHEQUE_SAIDA,  VLR_CHEQUE_DEVOLUCAO, " & vbNewLine &
                  " VLR_CHEQUEON_VENDAS,  VLR_CHEQUEON_ENTRADA, " & vbNewLine &
                  " VLR_CHEQUEON_SAIDA,  VLR_CHEQUEON_DEVOLUCAO, " & vbNewLine &
                  " VLR_CARTAO_VENDAS,  VLR_CARTAO_ENTRADA, " & vbNewLine &
                  " VLR_CARTAO_SAIDA,  VLR_CARTAO_DEVOLUCAO, " & vbNewLine &
                  " VLR_CARTAOON_VENDAS,  VLR_CARTAOON_ENTRADA, " & vbNewLine &
                  " VLR_CARTAOON_SAIDA,  VLR_CARTAOON_DEVOLUCAO, " & vbNewLine &
                  " VLR_CONVENIO_VENDAS,  VLR_CONVENIO_ENTRADA, " & vbNewLine &
                  " VLR_CONVENIO_SAIDA,  VLR_CONVENIO_DEVOLUCAO, " & vbNewLine &
                  " VLR_CORRENTE_VENDAS,  VLR_CORRENTE_ENTRADA, " & vbNewLine &
                  " VLR_CORRENTE_SAIDA,  VLR_CORRENTE_DEVOLUCAO, " & vbNewLine &
                  " VLR_CLIENTE_VENDAS,  VLR_CLIENTE_ENTRADA, " & vbNewLine &
                  " VLR_CLIENTE_SAIDA,  VLR_CLIENTE_DEVOLUCAO, " & vbNewLine &
                  " VLR_OUTROS_VENDAS,  VLR_OUTROS_ENTRADA, " & vbNewLine &
                  " VLR_OUTROS_SAIDA,  VLR_OUTROS_DEVOLUCAO, " & vbNewLine &
                  " DTA_ULT_ALTERACAO,  FLG_DIGITA_QUANTIDADE " & vbNewLine &
                  " ) VALUES ( " & vbNewLine &
                  " '" & sCodLoja & "',  '" & sCodUsuario & "', " & vbNewLine &
                  " @CODTERMINAL,  GETDATE(), " & vbNewLine &
                  " NULL,  'N', " & vbNewLine &
                  " 'S',  'S', " & vbNewLine &
                  " 'N',  'S', " & vbNewLine &
                  " 'N',  'S', " & vbNewLine &
                  " 'S',  'N', " & vbNewLine &
                  " 0,  'I', " & vbNewLine &
                  " 0,  0, " & vbNewLine &
                  " 0,  0, " & vbNewLine &
                  " 0,  0, " & vbNewLine &
                  " 0,  0, " & vbNewLine &
                  " 0,  0, " & vbNewLine &
                  " 0,  0, " & vbNewLine &
                  " 0,  0, " & vbNewLine &
                  " 0,  0, " & vbNewLine &
                  " 0,  0, " & vbNewLine &
                  " 0,  0, " & vbNewLine &
                  " 0,  0, " & vbNewLine &
                  " 0,  0, " & vbNewLine &
                  " 0,  0, " & vbNewLine &
                  " 0,  0, " & vbNewLine &
                  " 0,  0, " & vbNewLine &
                  " 0,  0, " & vbNewLine &
                  " 0,  0, " & vbNewLine &
                  " 0,  0, " & vbNewLine &
                  " 0,  0, " & vbNewLine &
                  " GETDATE(),  'N') " & vbNewLine
        Catch ex As Exception
            Sql = String.Empty
        End Try
        Return Sql
    End Function

    ''' <summary>
    ''' Lists the cash rows of a store whose STS_CAIXA is in sStsCaixa, with the user's name and the
    ''' cash and cheque balances. The declared return type is Object, but on success the value is
    ''' the built string.
    ''' </summary>
    Public Shared Function SelectCaixa(ByVal sCodloja As String, ByVal sStsCaixa As String)
        Dim Sql As Object
        Try

            ' sStsCaixa is placed inside IN ( ) without added quotes, so the caller must pass a
            ' ready list such as 'A','I'. Each balance is sales plus entries minus withdrawals
            ' minus returns; for example 100 + 20 - 5 - 0 gives 115. ISNULL wraps the whole
            ' expression, so a NULL in any one of the four columns makes the balance 0, not a
            ' partial sum.
            Sql = "   SELECT DC.COD_USUARIO_SISTEMA," & vbNewLine &
                  "     U.DSC_USUARIO_SISTEMA," & vbNewLine &
                  "     ISNULL(DC.VLR_DINHEIRO_VENDAS + DC.VLR_DINHEIRO_ENTRADA - DC.VLR_DINHEIRO_SAIDA - DC.VLR_DINHEIRO_DEVOLUCAO, 0) AS SALDO_DINHEIRO," & vbNewLine &
                  "     ISNULL(DC.VLR_CHEQUE_VENDAS + DC.VLR_CHEQUE_ENTRADA - DC.VLR_CHEQUE_SAIDA - DC.VLR_CHEQUE_DEVOLUCAO, 0) AS SALDO_CHEQUE" & vbNewLine &
                  "  FROM TB_DADOS_CAIXA DC" & vbNewLine &
                  "     LEFT OUTER JOIN TB_USUARIO_SISTEMA U" & vbNewLine &
                  "        ON U.COD_USUARIO_SISTEMA=DC.COD_USUARIO_SISTEMA " & vbNewLine &
                  "  WHERE DC.COD_LOJA='" & sCodloja & "' AND DC.STS_CAIXA IN (" & sStsCaixa & ")" & vbNewLine

        Catch ex As Exception
            Sql = String.Empty
        End Try
        Return Sql
    End Function
    ''' <summary>
    ''' Checks whether the system user 'LOJA' is active ('A' in ST_REG) and has access to the store.
    ''' The LEFT JOIN plus the "OR COD_LOJA IS NULL" test also returns a row when 'LOJA' has no
    ''' access rows at all, with a NULL COD_LOJA. DISTINCT collapses duplicate access rows into one.
    ''' </summary>
    Public Shared Function SelectCaixaLoja(ByVal sCodLoja As String) As String
        Dim Sql As String
        Try
            Sql = " SELECT  DISTINCT A.COD_LOJA,   US.ST_REG  " & vbNewLine &
              " FROM TB_USUARIO_SISTEMA US " & vbNewLine &
              " LEFT OUTER JOIN TB_ACESSOS A ON " & vbNewLine &
              " A.COD_USUARIO_SISTEMA = US.COD_USUARIO_SISTEMA " & vbNewLine &
              " WHERE " &
              " US.COD_USUARIO_SISTEMA='LOJA' AND " &
              " US.ST_REG='A' AND " & vbNewLine &
              " (COD_LOJA='" & sCodLoja & "' OR COD_LOJA IS NULL)"

        Catch ex As Exception
            Sql = String.Empty
        End Try
        Return Sql
    End Function

    ''' <summary>
    ''' bAll chooses between every TB_EMPRESAS column and only DTA_FATURAMENTO for the store. Both
    ''' variants share the same FROM and WHERE appended below.
    ''' </summary>
    Public Shared Function SelectLoja(ByVal sCodLoja As String, ByVal bAll As Boolean) As String
        Dim Sql As String
        Try
            If bAll Then
                Sql = " SELECT TB_EMPRESAS.* " & vbNewLine
            Else
                Sql = " SELECT DTA_FATURAMENTO " & vbNewLine
            End If
            ' The FROM and WHERE are added after the If, so both branches produce a complete
            ' SELECT.
            Sql &= " FROM TB_EMPRESAS " & vbNewLine &
                   " WHERE " &
                   " COD_LOJA='" & sCodLoja & "'"

        Catch ex As Exception
            Sql = String.Empty
        End Try
        Return Sql
    End Function

    ''' <summary>
    ''' Lists the store's orders dated up to the end of sData whose status is not 'Q', 'C' or 'D'.
    ''' Appending " 23:59:59" makes the whole of sData count, so sData must be passed without a time
    ''' part.
    ''' </summary>
    Public Shared Function SelectOrcamentoAberto(ByVal sCodLoja As String, ByVal sData As String) As String
        Dim Sql As String
        Try
            Sql = " SELECT " &
                  " NRO_ORCAMENTO, " &
                  " DTA_ORCAMENTO " &
                  " FROM TB_ORCAMENTOS " & vbNewLine &
                  " WHERE  " &
                  " COD_LOJA='" & sCodLoja & "'" & vbNewLine &
                  "  AND DTA_ORCAMENTO<='" & sData & " 23:59:59'" & vbNewLine &
                  "  AND STS_ORCAMENTO NOT IN ('Q','C','D')" & vbNewLine

        Catch ex As Exception
            Sql = String.Empty
        End Try
        Return Sql
    End Function

    ''' <summary>
    ''' Counts the store's TB_ORCAMENTOS rows with status 'U' or 'X', the same set that the first
    ''' group of DeletaOrcamentoUso removes. A result of 0 means that group would delete nothing.
    ''' The query always returns one row, even when the store has no orders.
    ''' </summary>
    Public Shared Function SelectOrcamentoUso(ByVal sCodLoja As String) As String
        Dim Sql As String
        Try
            Sql = " SELECT " &
                  " COUNT(*) AS USO" &
                  " FROM TB_ORCAMENTOS " & vbNewLine &
                  " WHERE  " &
                  " COD_LOJA='" & sCodLoja & "'" & vbNewLine &
                  "  AND STS_ORCAMENTO IN ('U','X')" & vbNewLine

        Catch ex As Exception
            Sql = String.Empty
        End Try
        Return Sql
    End Function
    ''' <summary>
    ''' Copies each TB_NUMERO_SEQ row's NRO_SEQUENCIAL into its own NRO_SEQUENCIAL_BACKUP for every
    ''' terminal and sequence type of the store. The subquery correlates on store, terminal and
    ''' type, so each row receives its own current value. Restauracao later reads this backup only
    ''' for type 'O'.
    ''' </summary>
    Public Shared Function UpdateBkpNroOrcamento(ByVal sCodLoja As String)
        Dim Sql As Object
        Try
            Sql = " UPDATE TB_NUMERO_SEQ  SET " & vbNewLine &
                  " NRO_SEQUENCIAL_BACKUP=(SELECT S.NRO_SEQUENCIAL " & vbNewLine &
                        "                            FROM TB_NUMERO_SEQ S" & vbNewLine &
                        "                             WHERE S.COD_LOJA = TB_NUMERO_SEQ.COD_LOJA " & vbNewLine &
                        "                             AND S.COD_TERMINAL=TB_NUMERO_SEQ.COD_TERMINAL " & vbNewLine &
                        "                             AND S.COD_TIPO_SEQUENCIAL =TB_NUMERO_SEQ.COD_TIPO_SEQUENCIAL), " & vbNewLine &
                  " DTA_ULT_ALTERACAO = GETDATE()" & vbNewLine &
                  " WHERE " & vbNewLine &
                  " TB_NUMERO_SEQ.COD_LOJA='" & sCodLoja & "'" & vbNewLine

        Catch ex As Exception
            Sql = String.Empty
        End Try
        Return Sql
    End Function
    ''' <summary>
    ''' Adds the cheque and cash amounts to the entry totals and adds sSaldo to VLR_SALDO, only on
    ''' the store's 'LOJA' cash row. The amounts are appended to existing values, so running the
    ''' statement twice adds them twice. Each amount must be non-empty numeric text; the comma is
    ''' turned into a dot, so "12,50" becomes 12.50.
    ''' </summary>
    Public Shared Function UpdateCaixaLoja(ByVal sCodLoja As String, ByVal sVlrCheque As String,
                                           ByVal sVlrDinheiro As String, ByVal sSaldo As String) As String
        Dim Sql As String
        Try
            Sql = " UPDATE TB_DADOS_CAIXA SET " & vbNewLine &
                  " VLR_CHEQUE_ENTRADA = VLR_CHEQUE_ENTRADA +" & sVlrCheque.Replace(",", ".") & ", " & vbNewLine &
                  " VLR_DINHEIRO_ENTRADA =VLR_DINHEIRO_ENTRADA+" & sVlrDinheiro.Replace(",", ".") & ", " & vbNewLine &
                  " VLR_SALDO =VLR_SALDO+" & sSaldo.Replace(",", ".") & ", " & vbNewLine &
                  " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                  " WHERE  COD_LOJA='" & sCodLoja & "' AND " &
                  " COD_USUARIO_SISTEMA = 'LOJA'"


        Catch ex As Exception
            Sql = String.Empty
        End Try
        Return Sql
    End Function
    ''' <summary>
    ''' Moves the current DTA_FATURAMENTO into DTA_FATURAMENTO_ANTERIOR and stores sFatat as the new
    ''' date. Both assignments read the row's values as they were before the UPDATE, so the old date
    ''' is kept rather than overwritten. Restauracao reverses exactly this step.
    ''' </summary>
    Public Shared Function UpdateFaturamento(ByVal sCodLoja As String, ByVal sFatat As String)
        Dim Sql As Object
        Try
            Sql = " UPDATE TB_EMPRESAS SET" & vbNewLine &
                  " DTA_FATURAMENTO_ANTERIOR = DTA_FATURAMENTO," & vbNewLine &
                  " DTA_FATURAMENTO ='" & sFatat & "'," & vbNewLine &
                  " DTA_ULT_ALTERACAO = GETDATE()" & vbNewLine &
                  " WHERE " &
                  " COD_LOJA='" & sCodLoja & "'" & vbNewLine

        Catch ex As Exception
            Sql = String.Empty
        End Try
        Return Sql
    End Function
    ''' <summary>
    ''' Selects the 'LOJA' cash row of the store. An empty result means that row does not exist,
    ''' which a caller can test before running UpdateCaixaLoja, since that UPDATE changes nothing
    ''' without it.
    ''' </summary>
    Public Shared Function VerificaCaixaLoja(ByVal sCodLoja As String) As String
        Dim Sql As String
        Try
            Sql = " SELECT " &
                  " COD_USUARIO_SISTEMA " &
                  " FROM TB_DADOS_CAIXA " & vbNewLine &
                  " WHERE " &
                  " COD_LOJA='" & sCodLoja & "' AND " &
                  " COD_USUARIO_SISTEMA = 'LOJA'"

        Catch ex As Exception
            Sql = String.Empty
        End Try
        Return Sql
    End Function
    ''' <summary>
    ''' Closes cash rows of the store by zeroing every sales, entry, withdrawal and return counter
    ''' and VLR_SALDO. It also sets STS_CAIXA to 'F' and stamps the closing time. sCaixa is wrapped
    ''' in one pair of quotes inside IN( ), so as passed it matches one user code. The declared
    ''' return type is Object.
    ''' </summary>
    Public Shared Function ZeraCaixa(ByVal sCodLoja As String, ByVal sCaixa As String)
        Dim Sql As Object
        Try
            Sql = "  UPDATE TB_DADOS_CAIXA SET " & vbNewLine &
                  " VLR_CARTAO_DEVOLUCAO=0, " & vbNewLine &
                  " VLR_CARTAO_ENTRADA=0," & vbNewLine &
                  " VLR_CARTAO_SAIDA=0," & vbNewLine &
                  " VLR_CARTAO_VENDAS=0," & vbNewLine &
                  " VLR_CARTAOON_DEVOLUCAO=0," & vbNewLine &
                  " VLR_CARTAOON_ENTRADA=0," & vbNewLine &
                  " VLR_CARTAOON_SAIDA=0," & vbNewLine &
                  " VLR_CARTAOON_VENDAS=0," & vbNewLine &
                  " VLR_CHEQUE_DEVOLUCAO=0," & vbNewLine &
                  " VLR_CHEQUE_ENTRADA=0," & vbNewLine &
                  " VLR_CHEQUE_SAIDA=0," & vbNewLine &
                  " VLR_CHEQUE_VENDAS=0," & vbNewLine &
                  " VLR_CHEQUEON_DEVOLUCAO=0," & vbNewLine &
                  " VLR_CHEQUEON_ENTRADA=0," & vbNewLine &
                  " VLR_CHEQUEON_SAIDA=0," & vbNewLine &
                  " VLR_CHEQUEON_VENDAS=0," & vbNewLine &
                  " VLR_CLIENTE_DEVOLUCAO=0," & vbNewLine &
                  " VLR_CLIENTE_ENTRADA=0," & vbNewLine &
                  " VLR_CLIENTE_SAIDA=0," & vbNewLine &
                  " VLR_CLIENTE_VENDAS=0," & vbNewLine &
                  " VLR_CONVENIO_DEVOLUCAO=0," & vbNewLine &
                  " VLR_CONVENIO_ENTRADA=0," & vbNewLine &
                  " VLR_CONVENIO_SAIDA=0," & vbNewLine &
                  " VLR_CONVENIO_VENDAS=0," & vbNewLine &
                  " VLR_CORRENTE_DEVOLUCAO=0," & vbNewLine &
                  " VLR_CORRENTE_ENTRADA=0," & vbNewLine &
                  " VLR_CORRENTE_SAIDA=0," & vbNewLine &
                  " VLR_CORRENTE_VENDAS=0," & vbNewLine &
                  " VLR_DINHEIRO_DEVOLUCAO=0," & vbNewLine &
                  " VLR_DINHEIRO_ENTRADA=0," & vbNewLine &
                  " VLR_DINHEIRO_SAIDA=0," & vbNewLine &
                  " VLR_DINHEIRO_VENDAS=0," & vbNewLine &
                  " VLR_OUTROS_DEVOLUCAO=0," & vbNewLine &
                  " VLR_OUTROS_ENTRADA=0," & vbNewLine &
                  " VLR_OUTROS_SAIDA=0," & vbNewLine &
                  " VLR_OUTROS_VENDAS = 0, VLR_SALDO=0," & vbNewLine &
                  " STS_CAIXA = 'F'," & vbNewLine &
                  " DTA_FECHAMENTO=GETDATE(), " & vbNewLine &
                  " DTA_ULT_ALTERACAO = GETDATE()" & vbNewLine &
                  " WHERE  COD_LOJA ='" & sCodLoja & "' AND " &
                  " COD_USUARIO_SISTEMA IN('" & sCaixa & "') " & vbNewLine

        Catch ex As Exception
            Sql = String.Empty
        End Try
        Return Sql
    End Function
    ''' <summary>
    ''' Lists terminals whose COD_IMPRESSORA_FISCAL is not in sTipo. sTipo goes into NOT IN ( )
    ''' without added quotes, so the caller supplies the full list in SQL form. Rows whose
    ''' COD_IMPRESSORA_FISCAL is NULL are not returned, because NOT IN yields unknown for them.
    ''' </summary>
    Public Shared Function SelectTerminalNotIn(ByVal sTipo As String)
        Dim Sql As Object
        Try
            Sql = "SELECT COD_TERMINAL FROM TB_TERMINAL WHERE COD_IMPRESSORA_FISCAL not in (" & sTipo & ")"

        Catch ex As Exception
            Sql = String.Empty
        End Try
        Return Sql
    End Function

    Public Shared Function Restauracao() As String
        Dim Sql As String
        Try
            ' Restores DTA_FATURAMENTO from DTA_FATURAMENTO_ANTERIOR and clears the latter.
            ' Running this twice with no UpdateFaturamento in between therefore leaves
            ' DTA_FATURAMENTO NULL.
            Sql = " UPDATE TB_EMPRESAS SET" & vbNewLine &
                  "     DTA_FATURAMENTO = DTA_FATURAMENTO_ANTERIOR," & vbNewLine &
                  "     DTA_FATURAMENTO_ANTERIOR = NULL," & vbNewLine &
                  "     DTA_ULT_ALTERACAO = GETDATE()" & vbNewLine &
                  " WHERE COD_LOJA=@CODLOJA" & vbNewLine
            ' Restores only sequence type 'O' from the backup written by UpdateBkpNroOrcamento.
            ' ISNULL(...,0) means that a row with no backup has its sequence reset to 0 rather
            ' than left alone.
            Sql &= " UPDATE TB_NUMERO_SEQ SET" & vbNewLine &
                  "     NRO_SEQUENCIAL = ISNULL(NRO_SEQUENCIAL_BACKUP,0)," & vbNewLine &
                  "     NRO_SEQUENCIAL_BACKUP = NULL," & vbNewLine &
                  "     DTA_ULT_ALTERACAO = GETDATE()" & vbNewLine &
                  " WHERE COD_LOJA=@CODLOJA" & vbNewLine &
                  "     AND COD_TIPO_SEQUENCIAL='O'" & vbNewLine

            ' Logs the restoration in TB_OCORRENCIA with type 'Z'. @CODUSUARIO fills both
            ' COD_RELACIONADO and COD_USUARIO.
            Sql &= " INSERT INTO TB_OCORRENCIA (" & vbNewLine &
                  "     DSC_OCORRENCIA," & vbNewLine &
                  "     DTA_OCORRENCIA," & vbNewLine &
                  "     COD_LOJA," & vbNewLine &
                  "     COD_TIPO_OCORRENCIA," & vbNewLine &
                  "     COD_RELACIONADO," & vbNewLine &
                  "     DTA_ULT_ALTERACAO," & vbNewLine &
                  "     COD_USUARIO)" & vbNewLine &
                  "  VALUES(" & vbNewLine &
                  "     @DSCOCORRENCIA," & vbNewLine &
                  "     GETDATE()," & vbNewLine &
                  "     @CODLOJA," & vbNewLine &
                  "     'Z', " & vbNewLine &
                  "     @CODUSUARIO," & vbNewLine &
                  "     GETDATE()," & vbNewLine &
                  "     @CODUSUARIO)" & vbNewLine

            ' Removes everything dated strictly after @DATA; rows dated exactly @DATA stay. Item,
            ' recipe and delivery rows are deleted and card links cleared before TB_ORCAMENTOS.
            ' The card update finds its rows through EXISTS on TB_ORCAMENTOS, so it must run while
            ' those parent rows still exist. Moving the final DELETE earlier would leave the links
            ' set.
            Sql &= "  DELETE TB_ITENS_ORCAMENTO" &
                   "  WHERE DTA_ORCAMENTO>@DATA" &
                   " AND COD_LOJA =@CODLOJA" & vbNewLine &
                   "  DELETE TB_ITENS_RECEITA " &
                   " WHERE DTA_ORCAMENTO>@DATA" &
                   " AND COD_LOJA =@CODLOJA " & vbNewLine &
                   "  DELETE TB_ENTREGAS" &
                   " WHERE DTA_ORCAMENTO>@DATA" &
                   " AND COD_LOJA =@CODLOJA" & vbNewLine &
                   "  UPDATE TB_CARTAO_ORCAMENTO" &
                   " SET NRO_ORCAMENTO=NULL," &
                   " DTA_ORCAMENTO=NULL," &
                   " DTA_ULT_ALTERACAO=GETDATE() WHERE  DTA_ORCAMENTO>@DATA" &
                   " AND EXISTS (SELECT 1 FROM TB_ORCAMENTOS O WHERE O.NRO_ORCAMENTO = TB_CARTAO_ORCAMENTO.NRO_ORCAMENTO" &
                   " AND O.DTA_ORCAMENTO = TB_CARTAO_ORCAMENTO.DTA_ORCAMENTO AND O.COD_LOJA =@CODLOJA)" & vbNewLine &
                   "  DELETE TB_ORCAMENTOS" &
                   " WHERE DTA_ORCAMENTO>@DATA" &
                   " AND COD_LOJA =@CODLOJA" & vbNewLine
        Catch ex As Exception
            ' On an exception the whole batch is replaced by String.Empty, so nothing partial is
            ' returned.
            Sql = String.Empty
        End Try
        Return Sql
    End Function

    ''' <summary>
    ''' Returns at most one movement number of the store dated after midnight at the start of sData.
    ''' The query tests whether any such movement exists, and an empty result means none. The
    ''' comparison is strict, so a row stamped exactly 00:00:00 is not counted.
    ''' </summary>
    Public Shared Function SelectMovimentacao(ByVal sData As String, ByVal sCodLoja As String) As String
        Dim Sql As String
        Try
            Sql = "SELECT TOP 1 NRO_MOVIMENTACAO FROM TB_ITENS_MOVIMENTACAO " & vbNewLine &
                  " WHERE DTA_MOVIMENTACAO>'" & sData & " 00:00:00' " & vbNewLine &
                  "   AND COD_LOJA='" & sCodLoja & "'"
        Catch ex As Exception
            Sql = String.Empty
        End Try
        Return Sql
    End Function

    ''' <summary>
    ''' Lists discount authorisations of type 'K' or 'Y' whose text contains 'AUTORIZOU DESCONTO',
    ''' within the inclusive range sDtInicio to sDtFinal. Each row carries the order number read
    ''' from its text and the matching sale, if one exists.
    ''' </summary>
    Public Shared Function AutoriDesconto(ByVal sCodLoja As String, ByVal sDtInicio As String, ByVal sDtFinal As String) As String
        Dim Sql As String
        ' DSC_OCORRENCIA is the text before 'DO ORÇAMENTO :', left-trimmed. This depends on each
        ' matching row containing that marker; when CHARINDEX returns 0, the length passed to
        ' SUBSTRING is -1 and the server raises an error. NRO_ORCAMENTO starts 11 characters after
        ' the position of 'ORÇAMENTO :', the marker's own length, so it begins just past the
        ' colon.
        Sql = " SELECT" & vbNewLine &
              " C.COD_OCORRENCIA," & vbNewLine &
              " C.DTA_OCORRENCIA," & vbNewLine &
              " C.DSC_OCORRENCIA AS DSC_OCORRENCIA1," & vbNewLine &
              " LTRIM(SUBSTRING(DSC_OCORRENCIA,1,CHARINDEX('DO ORÇAMENTO :',DSC_OCORRENCIA,1) -1)) as DSC_OCORRENCIA, " & vbNewLine &
              " C.COD_LOJA," & vbNewLine &
              " C.COD_TIPO_OCORRENCIA," & vbNewLine &
              " C.COD_RELACIONADO," & vbNewLine &
              " C.COD_USUARIO," & vbNewLine &
              " ISNULL(V.NRO_VENDA,'') AS NRO_VENDA," & vbNewLine &
              " ISNULL(V.DTA_HRA_VENDA,'19000101') AS DTA_HRA_VENDA, " & vbNewLine &
              " LTRIM(SUBSTRING(DSC_OCORRENCIA,CHARINDEX('ORÇAMENTO :',DSC_OCORRENCIA,1) + 11, LEN(CONVERT(VARCHAR(MAX),DSC_OCORRENCIA)) - (CHARINDEX('ORÇAMENTO :',DSC_OCORRENCIA,1) + 11))) AS NRO_ORCAMENTO " & vbNewLine &
              " FROM TB_OCORRENCIA C (NOLOCK)" & vbNewLine &
              " LEFT OUTER JOIN TB_VENDAS V (NOLOCK) ON" & vbNewLine &
              " V.COD_LOJA = C.COD_LOJA AND" & vbNewLine &
              " V.NRO_ORCAMENTO = LTRIM(SUBSTRING(DSC_OCORRENCIA,CHARINDEX('ORÇAMENTO :',DSC_OCORRENCIA,1) + 11, LEN(CONVERT(VARCHAR(MAX),DSC_OCORRENCIA)) - (CHARINDEX('ORÇAMENTO :',DSC_OCORRENCIA,1) + 11))) AND" & vbNewLine &
              " CONVERT(VARCHAR,V.DTA_HRA_VENDA,112) = CONVERT(VARCHAR,C.DTA_OCORRENCIA,112)" & vbNewLine &
              " WHERE" & vbNewLine &
              " C.COD_LOJA = '" & sCodLoja & "' AND" & vbNewLine &
              " C.DTA_OCORRENCIA >= '" & sDtInicio & "' AND " & vbNewLine &
              " C.DTA_OCORRENCIA <= '" & sDtFinal & "' AND " & vbNewLine &
              " C.COD_TIPO_OCORRENCIA IN ('K','Y') AND" & vbNewLine &
              " C.DSC_OCORRENCIA LIKE '%AUTORIZOU DESCONTO%'" & vbNewLine &
              " ORDER BY C.DTA_OCORRENCIA, C.COD_OCORRENCIA" & vbNewLine

        ' The sale is joined on store, the extracted number and the same calendar day by CONVERT
        ' style 112. With no match, NRO_VENDA comes back '' and DTA_HRA_VENDA '19000101'. The
        ' NOLOCK hints read both tables without taking shared locks.
        Return Sql
    End Function

    ''' <summary>
    ''' Returns one batch of six SELECTs, so the caller receives six result sets in this order: cash
    ''' movements by type and payment method, and values by product line. Then come counts of sold
    ''' and returned item rows by line, followed by sold and returned quantities by line. The same
    ''' date rules apply to all six. bKit filters the last five but not the cash set.
    ''' </summary>
    Public Shared Function DadosCaixa(ByVal sCodLoja As String, ByVal sDataDe As String, ByVal sDataAte As String, ByVal bKit As Boolean) As String
        Dim Sql As String
        ' Withdrawals ('S' in TIPO_MOVCAIXA) are summed as negatives and everything else as
        ' positive. A non-numeric COD_CAIXA is shown as 99999, and an empty DSC_MOVCAIXA falls
        ' back to the payment method's name. Grouping includes TIPO_MOVCAIXA, so an entry of 100
        ' and a withdrawal of 30 in the same method give two rows, +100 and -30.
        Sql = " SELECT " & vbNewLine &
              " C.COD_LOJA, " & vbNewLine &
              " E.DSC_LOJA, " & vbNewLine &
              " C.TIPO_MOVCAIXA,  " & vbNewLine &
              " (CASE WHEN C.TIPO_MOVCAIXA = 'S' THEN 'SAÍDA' ELSE 'ENTRADA' END) AS DSC_OPERACAO, " & vbNewLine &
              " (CASE WHEN ISNUMERIC(C.COD_CAIXA) = 1 THEN C.COD_CAIXA ELSE 99999 END) AS COD_CAIXA,  " & vbNewLine &
              " CASE WHEN ISNULL(C.DSC_MOVCAIXA, '') = '' THEN M.DSC_MEIO_PAGTO ELSE C.DSC_MOVCAIXA END  AS DSC_MOVCAIXA, " & vbNewLine &
              " C.COD_MEIO_PAGAMENTO, " & vbNewLine &
              " SUM(CASE WHEN C.TIPO_MOVCAIXA = 'S' THEN VLR_MOVCAIXA * -1 ELSE VLR_MOVCAIXA END) AS VLR_CAIXA " & vbNewLine &
              " FROM TB_CAIXA C " & vbNewLine &
              " LEFT OUTER JOIN TB_MEIOS_PAGTO M ON " & vbNewLine &
              " M.COD_MEIO_PAGTO = C.COD_MEIO_PAGAMENTO " & vbNewLine &
              " LEFT OUTER JOIN TB_EMPRESAS E ON " & vbNewLine &
              " E.COD_LOJA = C.COD_LOJA " & vbNewLine &
              " WHERE " & vbNewLine &
              " C.COD_LOJA = '" & sCodLoja & "' " & vbNewLine

        ' Date rules, repeated in every set: sDataDe alone matches that single day through CONVERT
        ' style 112, so it must then be yyyymmdd text. sDataDe with sDataAte gives an inclusive
        ' range. sDataAte alone gives only an upper bound, and neither adds no date filter.
        If Not sDataDe = String.Empty AndAlso sDataAte = String.Empty Then
            Sql &= " AND CONVERT(VARCHAR,C.DTA_HRA_VENDA,112) = '" & sDataDe & "' " & vbNewLine
        ElseIf Not sDataDe = String.Empty Then
            Sql &= " AND C.DTA_HRA_VENDA >= '" & sDataDe & "' " & vbNewLine
        End If

        ' The upper bound is added whenever sDataAte is set, independently of the branch chosen
        ' above.
        If Not sDataAte = String.Empty Then
            Sql &= " AND C.DTA_HRA_VENDA <= '" & sDataAte & "' " & vbNewLine
        End If

        ' Ordering by TIPO_MOVCAIXA descending puts the 'S' rows before the others.
        Sql &= " GROUP BY C.COD_LOJA, " &
               " E.DSC_LOJA, " &
               " C.TIPO_MOVCAIXA, " &
               " C.COD_CAIXA, " &
               " C.COD_MEIO_PAGAMENTO, " &
               " M.DSC_MEIO_PAGTO, " &
               " C.DSC_MOVCAIXA " & vbNewLine &
               " ORDER BY C.TIPO_MOVCAIXA DESC, " &
               " CASE WHEN ISNULL(C.DSC_MOVCAIXA, '') = '' THEN M.DSC_MEIO_PAGTO ELSE C.DSC_MOVCAIXA END " & vbNewLine

        ' TABELA DE LINHAS '
        Sql &= " SELECT " & vbNewLine &
               " IM.COD_LOJA, " & vbNewLine &
               " E.DSC_LOJA, " & vbNewLine &
               " ISNULL(PB.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO , " & vbNewLine &
               " ISNULL(L.DSC_LINHA_PRODUTO,'INDETERMINADA') AS DSC_LINHA_PRODUTO, " & vbNewLine &
               " SUM(CASE WHEN V.STS_VENDA = 'D' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D' THEN  (IM.VLR_LIQUIDO * -1) ELSE IM.VLR_LIQUIDO END ) AS VLR_LIQUIDO, " & vbNewLine &
               " SUM(CASE WHEN V.STS_VENDA = 'D' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D' THEN (IM.QTD_PEDIDO * -1) ELSE IM.QTD_PEDIDO END ) AS QTD_PEDIDO, " & vbNewLine &
               " 0 AS QTD_VENDA, " & vbNewLine &
               " 0.000 AS QTD_MEDIA_VENDA, " & vbNewLine &
               " 0.000 AS QTD_MEDIA_ITENS, " & vbNewLine &
               " 0.000 AS QTD_ITENS_VENDA " & vbNewLine &
               " FROM TB_ITENS_MOVIMENTACAO IM  " & vbNewLine &
               " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON " & vbNewLine &
               " PB.COD_PRODUTO = IM.COD_PRODUTO " & vbNewLine &
               " LEFT OUTER JOIN TB_LINHA_PRODUTO L ON " & vbNewLine &
               " L.COD_LINHA_PRODUTO = PB.COD_LINHA_PRODUTO " & vbNewLine &
               " LEFT OUTER JOIN TB_EMPRESAS E ON " & vbNewLine &
               " E.COD_LOJA = IM.COD_LOJA " & vbNewLine &
               " LEFT OUTER JOIN TB_VENDAS V ON " & vbNewLine &
               " V.COD_LOJA = IM.COD_LOJA AND " & vbNewLine &
               " V.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO And " & vbNewLine &
               " V.NRO_VENDA = IM.NRO_MOVIMENTACAO " & vbNewLine &
               " WHERE " & vbNewLine &
               " IM.FLG_MOVIMENTACAO = 'V'AND " & vbNewLine &
               " IM.COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine &
               " IM.STS_ITEM_MOVIMENTACAO <> 'C' AND " & vbNewLine &
               " V.STS_VENDA <> 'C' " & vbNewLine

        ' In the line set, returned sales ('D' in STS_VENDA or STS_DEVOLUCAO) count as negative
        ' value and quantity. For example, 5 units sold and 2 returned in one line net to 3. The
        ' WHERE test on V.STS_VENDA excludes items with no matching TB_VENDAS row, because NULL <>
        ' 'C' is not true. QTD_VENDA and the three average columns are constant zeros; the 0.000
        ' literals give them a three-decimal numeric type.
        If Not sDataDe = String.Empty AndAlso sDataAte = String.Empty Then
            Sql &= " AND CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) = '" & sDataDe & "' " & vbNewLine
        ElseIf Not sDataDe = String.Empty Then
            Sql &= " AND IM.DTA_MOVIMENTACAO >= '" & sDataDe & "' " & vbNewLine
        End If

        If Not sDataAte = String.Empty Then
            Sql &= " AND IM.DTA_MOVIMENTACAO <= '" & sDataAte & "' " & vbNewLine
        End If

        ' With bKit False, only items with an IDE_SEQFIS greater than 0 are kept; NULL counts as 0
        ' and is dropped.
        If Not bKit Then
            Sql &= " AND ISNULL(IM.IDE_SEQFIS,0) > 0 " & vbNewLine
        End If

        ' Lines are grouped and ordered by description, with products lacking a line grouped under
        ' 'INDETERMINADA'.
        Sql &= " GROUP BY IM.COD_LOJA, " &
               " E.DSC_LOJA, " &
               " ISNULL(PB.COD_LINHA_PRODUTO,'') , " &
               " ISNULL(L.DSC_LINHA_PRODUTO,'INDETERMINADA') " & vbNewLine &
               " ORDER BY ISNULL(L.DSC_LINHA_PRODUTO,'INDETERMINADA') " & vbNewLine

        'TABELA KANBAN VENDA "SOMENTE O QUE NÃO FOI DEVOLVIDO OU CANCELADO""

        Sql &= " SELECT " & vbNewLine &
               " ISNULL(P.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbNewLine &
               " COUNT(*) AS QTD_VENDA " & vbNewLine &
               " FROM TB_VENDAS V " & vbNewLine &
               " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON " & vbNewLine &
               " I.NRO_MOVIMENTACAO = V.NRO_VENDA AND " & vbNewLine &
               " I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbNewLine &
               " I.COD_LOJA = V.COD_LOJA " & vbNewLine &
               " LEFT OUTER JOIN TB_PRODUTO_BASICO P ON " & vbNewLine &
               " I.COD_PRODUTO = P.COD_PRODUTO  " & vbNewLine &
               " WHERE " & vbNewLine &
               " V.COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine &
               " V.STS_VENDA NOT IN ('C','D') AND " & vbNewLine &
               " ISNULL(V.STS_DEVOLUCAO,'') <> 'D' " & vbNewLine

        ' COUNT(*) runs over the sale-to-item join, so it counts item rows, not sales. A sale with
        ' three items adds 3 to its line. This set keeps sales that are neither 'C' nor 'D' in
        ' STS_VENDA and not 'D' in STS_DEVOLUCAO.
        If Not sDataDe = String.Empty AndAlso sDataAte = String.Empty Then
            Sql &= " AND CONVERT(VARCHAR,V.DTA_HRA_VENDA,112) = '" & sDataDe & "' " & vbNewLine
        ElseIf Not sDataDe = String.Empty Then
            Sql &= " AND V.DTA_HRA_VENDA >= '" & sDataDe & "' " & vbNewLine
        End If

        If Not sDataAte = String.Empty Then
            Sql &= " AND V.DTA_HRA_VENDA <= '" & sDataAte & "' " & vbNewLine
        End If

        ' The IDE_SEQFIS filter applies to the joined item, so with bKit False a sale's items
        ' without a sequence are not counted.
        If Not bKit Then
            Sql &= " AND ISNULL(I.IDE_SEQFIS,0) > 0 " & vbNewLine
        End If

        ' Groups by store and line code, with NULL lines mapped to ''. Only one store can appear
        ' because of the WHERE test.
        Sql &= " GROUP BY I.COD_LOJA, " &
               " ISNULL(P.COD_LINHA_PRODUTO,'') " & vbNewLine &
               " ORDER BY ISNULL(P.COD_LINHA_PRODUTO,'') " & vbNewLine

        ' TABELA KANBAN DEVOLVIDO '
        Sql &= " SELECT " & vbNewLine &
               " ISNULL(P.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbNewLine &
               " COUNT(*) AS QTD_VENDA " & vbNewLine &
               " FROM TB_VENDAS V " & vbNewLine &
               " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON " & vbNewLine &
               " I.NRO_MOVIMENTACAO = V.NRO_VENDA AND " & vbNewLine &
               " I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbNewLine &
               " I.COD_LOJA = V.COD_LOJA " & vbNewLine &
               " LEFT OUTER JOIN TB_PRODUTO_BASICO P ON " & vbNewLine &
               " I.COD_PRODUTO = P.COD_PRODUTO  " & vbNewLine &
               " WHERE " & vbNewLine &
               " V.COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine &
               " (V.STS_VENDA = 'D' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D') " & vbNewLine

        ' This set is the mirror of the previous one: it keeps only sales marked 'D' in either
        ' status column and counts their item rows per line.
        If Not sDataDe = String.Empty AndAlso sDataAte = String.Empty Then
            Sql &= " AND CONVERT(VARCHAR,V.DTA_HRA_VENDA,112) = '" & sDataDe & "' " & vbNewLine
        ElseIf Not sDataDe = String.Empty Then
            Sql &= " AND V.DTA_HRA_VENDA >= '" & sDataDe & "' " & vbNewLine
        End If

        If Not sDataAte = String.Empty Then
            Sql &= " AND V.DTA_HRA_VENDA <= '" & sDataAte & "' " & vbNewLine
        End If

        If Not bKit Then
            Sql &= " AND ISNULL(I.IDE_SEQFIS,0) > 0 " & vbNewLine
        End If

        ' Uses the same grouping and ordering as the sold-count set, so the two sets line up by
        ' line code.
        Sql &= " GROUP BY I.COD_LOJA, " &
               " ISNULL(P.COD_LINHA_PRODUTO,'') " & vbNewLine &
               " ORDER BY ISNULL(P.COD_LINHA_PRODUTO,'') " & vbNewLine

        'KANBAN EM VALOR VENDA DE ITENS"

        Sql &= " SELECT " & vbNewLine &
               " ISNULL(P.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbNewLine &
               " SUM(QTD_PEDIDO) AS QTD_ITENS " & vbNewLine &
               " FROM TB_ITENS_MOVIMENTACAO I " & vbNewLine &
               " LEFT OUTER JOIN TB_PRODUTO_BASICO P ON " & vbNewLine &
               " I.COD_PRODUTO = P.COD_PRODUTO  " & vbNewLine &
               " LEFT OUTER JOIN TB_VENDAS V ON " & vbNewLine &
               " V.COD_LOJA = I.COD_LOJA AND " & vbNewLine &
               " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO And " & vbNewLine &
               " V.NRO_VENDA = I.NRO_MOVIMENTACAO " & vbNewLine &
               " WHERE " & vbNewLine &
               " I.COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine &
               " I.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine &
               " V.STS_VENDA NOT IN ('C','D') AND " & vbNewLine &
               " ISNULL(V.STS_DEVOLUCAO,'') <> 'D' " & vbNewLine

        ' Sums QTD_PEDIDO per line over sold items, using the same sale status exclusions as the
        ' sold-count set. Unlike the count, this adds quantities, so one item row of 4 units adds
        ' 4.
        If Not sDataDe = String.Empty AndAlso sDataAte = String.Empty Then
            Sql &= " AND CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112) = '" & sDataDe & "' " & vbNewLine
        ElseIf Not sDataDe = String.Empty Then
            Sql &= " AND I.DTA_MOVIMENTACAO >= '" & sDataDe & "' " & vbNewLine
        End If

        If Not sDataAte = String.Empty Then
            Sql &= " AND I.DTA_MOVIMENTACAO <= '" & sDataAte & "' " & vbNewLine
        End If

        If Not bKit Then
            Sql &= " AND ISNULL(I.IDE_SEQFIS,0) > 0 " & vbNewLine
        End If

        ' Results are ordered by line code, like the two count sets.
        Sql &= " GROUP BY I.COD_LOJA, " &
               " ISNULL(P.COD_LINHA_PRODUTO,'') " & vbNewLine &
               " ORDER BY ISNULL(P.COD_LINHA_PRODUTO,'') " & vbNewLine

        ' KANBAN DEVOLVIDO EM VALOR DE ITENS '
        Sql &= " SELECT " & vbNewLine &
               " ISNULL(P.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbNewLine &
               " SUM(QTD_PEDIDO) AS QTD_ITENS " & vbNewLine &
               " FROM TB_ITENS_MOVIMENTACAO I " & vbNewLine &
               " LEFT OUTER JOIN TB_PRODUTO_BASICO P ON " & vbNewLine &
               " I.COD_PRODUTO = P.COD_PRODUTO  " & vbNewLine &
               " LEFT OUTER JOIN TB_VENDAS V ON " & vbNewLine &
               " V.COD_LOJA = I.COD_LOJA AND " & vbNewLine &
               " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO And " & vbNewLine &
               " V.NRO_VENDA = I.NRO_MOVIMENTACAO " & vbNewLine &
               " WHERE " & vbNewLine &
               " I.COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine &
               " I.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine &
               " ( V.STS_VENDA = 'D' OR" &
               " ISNULL(V.STS_DEVOLUCAO,'') = 'D') " & vbNewLine

        ' Sums returned quantities per line, for items whose sale is 'D' in either status column.
        If Not sDataDe = String.Empty AndAlso sDataAte = String.Empty Then
            Sql &= " AND CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112) = '" & sDataDe & "' " & vbNewLine
        ElseIf Not sDataDe = String.Empty Then
            Sql &= " AND I.DTA_MOVIMENTACAO >= '" & sDataDe & "' " & vbNewLine
        End If

        If Not sDataAte = String.Empty Then
            Sql &= " AND I.DTA_MOVIMENTACAO <= '" & sDataAte & "' " & vbNewLine
        End If

        If Not bKit Then
            Sql &= " AND ISNULL(I.IDE_SEQFIS,0) > 0 " & vbNewLine
        End If

        ' This is the sixth and final result set of the batch.
        Sql &= " GROUP BY I.COD_LOJA, " &
               " ISNULL(P.COD_LINHA_PRODUTO,'') " & vbNewLine &
               " ORDER BY ISNULL(P.COD_LINHA_PRODUTO,'') " & vbNewLine

        ' Only the built text is returned. The caller must read all six result sets, in order, to
        ' use the report.
        Return Sql
    End Function

    ''' <summary>
    ''' Lists order items marked 'C' whose order became a sale in the store between the start of
    ''' sDataIni and the end of sDataFim, excluding sales that were cancelled or returned. Names of
    ''' the seller and the cashier come from scalar subqueries on TB_USUARIO_SISTEMA. Both dates
    ''' must be passed without a time part.
    ''' </summary>
    Public Shared Function ItensCancelados(ByVal sLoja As String, ByVal sDataIni As String, ByVal sDataFim As String) As String
        Dim Sql As String
        Try
            ' The WHERE tests on V columns drop items whose order has no sale, even though the
            ' joins are LEFT OUTER. Grouping includes I.VLR_ITEM, so the same product sold at two
            ' prices in one sale gives two rows.
            Sql = "SELECT I.COD_PRODUTO, " & vbNewLine &
                  "  I.DSC_PRODUTO, " & vbNewLine &
                  "  SUM(I.QTD_PEDIDO) AS QTD_PEDIDO, " & vbNewLine &
                  "  V.NRO_VENDA, " & vbNewLine &
                  "  I.COD_VENDEDOR, " & vbNewLine &
                  "  V.COD_CAIXA, " & vbNewLine &
                  "  V.STS_VENDA, " & vbNewLine &
                  "  (SELECT DSC_USUARIO_SISTEMA FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA =I.COD_VENDEDOR )AS DSC_VENDEDOR, " & vbNewLine &
                  "  (SELECT DSC_USUARIO_SISTEMA FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA =V.COD_CAIXA ) AS DSC_CAIXA, " & vbNewLine &
                  "  ISNULL(I.VLR_ITEM,0) AS VLR_LIQUIDO " & vbNewLine &
                  "FROM TB_ITENS_ORCAMENTO I " & vbNewLine &
                  "  LEFT OUTER JOIN TB_ORCAMENTOS  O " & vbNewLine &
                  "     ON O.NRO_ORCAMENTO = I.NRO_ORCAMENTO" & vbNewLine &
                  "     AND O.DTA_ORCAMENTO= I.DTA_ORCAMENTO" & vbNewLine &
                  "     AND O.COD_LOJA = I.COD_LOJA " & vbNewLine &
                  "  LEFT OUTER JOIN TB_VENDAS  V " & vbNewLine &
                  "     ON V.NRO_ORCAMENTO = O.NRO_ORCAMENTO" & vbNewLine &
                  "     AND V.DTA_ORCAMENTO= O.DTA_ORCAMENTO" & vbNewLine &
                  "     AND V.COD_LOJA = O.COD_LOJA" & vbNewLine &
                  "  WHERE I.STS_ITEM_ORCAMENTO ='C'" & vbNewLine &
                  "     AND V.STS_VENDA <> 'C'" & vbNewLine &
                  "     AND I.COD_LOJA='" & sLoja & "'" & vbNewLine &
                  "     AND V.DTA_HRA_VENDA >='" & sDataIni & " 00:00:00'" & vbNewLine &
                  "     AND V.DTA_HRA_VENDA <='" & sDataFim & " 23:59:59'" & vbNewLine &
                  "     AND V.STS_VENDA <> 'D' " & vbNewLine &
                  "     AND ISNULL(V.STS_DEVOLUCAO,'') <> 'D' " & vbNewLine &
                  " GROUP BY V.COD_LOJA, V.NRO_VENDA, V.DTA_ORCAMENTO," & vbNewLine &
                  "           I.COD_PRODUTO,I.DSC_PRODUTO, I.COD_VENDEDOR, V.COD_CAIXA,V.STS_VENDA, I.VLR_ITEM " & vbNewLine &
                  "  ORDER BY DSC_PRODUTO"

        Catch ex As Exception
            Sql = String.Empty
        End Try
        Return Sql
    End Function

    ''' <summary>
    ''' Totals sold items per store and product in the inclusive range, across every store, since
    ''' there is no store filter. VLR_BRUTO sums quantity times unit price; for example 3 units at
    ''' 10 add 30 before discounts.
    ''' </summary>
    Public Shared Function ProdutosVda(ByVal sDtaInicial As String, ByVal sDtaFinal As String, ByVal bKit As Boolean) As String
        Dim Sql As String

        ' Item rows that are 'C' or 'D' are excluded. ISNULL(V.STS_DEVOLUCAO,'') = '' drops items
        ' of sales with any return status, while items with no matching sale pass the test.
        Sql = " SELECT " & vbNewLine &
              " I.COD_LOJA, " & vbNewLine &
              " I.COD_PRODUTO, " & vbNewLine &
              " I.DSC_PRODUTO, " & vbNewLine &
              " SUM(I.QTD_PEDIDO * I.VLR_ITEM) AS VLR_BRUTO, " & vbNewLine &
              " SUM(I.VLR_LIQUIDO) AS VLR_LIQUIDO, " & vbNewLine &
              " SUM(I.VLR_DESC_TOTAL) AS VLR_DESC_TOTAL, " & vbNewLine &
              " SUM(I.QTD_PEDIDO) AS QTD_PEDIDO " & vbNewLine &
              " FROM TB_ITENS_MOVIMENTACAO I " & vbNewLine &
              " LEFT OUTER JOIN TB_VENDAS V ON " & vbNewLine &
              " V.NRO_VENDA = I.NRO_MOVIMENTACAO AND " & vbNewLine &
              " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO AND " & vbNewLine &
              " V.COD_LOJA = I.COD_LOJA " & vbNewLine &
              " WHERE " & vbNewLine &
              " I.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine &
              " I.DTA_MOVIMENTACAO >= '" & sDtaInicial & "' AND " & vbNewLine &
              " I.DTA_MOVIMENTACAO <= '" & sDtaFinal & "' AND " & vbNewLine &
              " I.STS_ITEM_MOVIMENTACAO NOT IN ('C','D') AND " & vbNewLine &
              " ISNULL(V.STS_DEVOLUCAO,'') = '' " & vbNewLine
        ' With bKit False, only items with a positive IDE_SEQFIS are counted, as in DadosCaixa.
        If Not bKit Then
            Sql &= " AND ISNULL(I.IDE_SEQFIS,0) > 0 " & vbNewLine
        End If
        ' Results are grouped per store and product and ordered by product description.
        Sql &= " GROUP BY I.COD_LOJA, I.COD_PRODUTO, I.DSC_PRODUTO " & vbNewLine &
               " ORDER BY I.DSC_PRODUTO " & vbNewLine

        Return Sql
    End Function

    ''' <summary>
    ''' Lists, for every store, order items that are 'C' or 'D' in STS_ITEM_ORCAMENTO or belong to a
    ''' sale with a return status of 'D'. Orders are selected by DTA_ORCAMENTO in the inclusive
    ''' range. Each row carries the seller's and cashier's names.
    ''' </summary>
    Public Shared Function ProdutoCanc(ByVal sDtaInicial As String, ByVal sDtaFinal As String) As String
        Dim Sql As String

        ' Starts from TB_VENDAS, so only orders that became sales can appear. VLR_DESC_TOTAL adds
        ' the three discount values; ISNULL wraps the sum, so a NULL in any one of them gives 0
        ' rather than the other two added.
        Sql = "  SELECT  " & vbNewLine &
              "  V.COD_LOJA,  " & vbNewLine &
              "  V.NRO_VENDA,  " & vbNewLine &
              "  V.DTA_HRA_VENDA,  " & vbNewLine &
              "  OP.COD_PRODUTO,  " & vbNewLine &
              "  OP.DSC_PRODUTO,  " & vbNewLine &
              "  OP.COD_VENDEDOR,  " & vbNewLine &
              "  V.COD_CAIXA,  " & vbNewLine &
              "  UV.DSC_USUARIO_SISTEMA AS DSC_VENDEDOR,  " & vbNewLine &
              "  UC.DSC_USUARIO_SISTEMA AS DSC_CAIXA,  " & vbNewLine &
              "  ISNULL(OP.QTD_PEDIDO,0) AS QTD_PEDIDO,  " & vbNewLine &
              "  ISNULL(OP.VLR_ITEM,0) AS VLR_ITEM,  " & vbNewLine &
              "  ISNULL(OP.VLR_LIQUIDO,0) AS VLR_LIQUIDO,  " & vbNewLine &
              "  ISNULL((OP.VLR_DESC_1 + OP.VLR_DESC_2 + OP.VLR_DESC_3 ) ,0) AS VLR_DESC_TOTAL  " & vbNewLine &
              "  FROM TB_VENDAS V " & vbNewLine &
              "  LEFT OUTER JOIN TB_ORCAMENTOS O ON " & vbNewLine &
              "  O.NRO_ORCAMENTO = V.NRO_ORCAMENTO AND " & vbNewLine &
              "  O.DTA_ORCAMENTO = V.DTA_ORCAMENTO AND " & vbNewLine &
              "  O.COD_LOJA = V.COD_LOJA " & vbNewLine &
              "  LEFT OUTER JOIN TB_ITENS_ORCAMENTO OP ON " & vbNewLine &
              "  OP.NRO_ORCAMENTO = O.NRO_ORCAMENTO AND " & vbNewLine &
              "  OP.DTA_ORCAMENTO = O.DTA_ORCAMENTO AND " & vbNewLine &
              "  OP.COD_LOJA = O.COD_LOJA " & vbNewLine &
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

        ' The rows are ordered by product description and then order number, so one product's
        ' cancelled or returned items appear together.
        Return Sql

    End Function

End Class
