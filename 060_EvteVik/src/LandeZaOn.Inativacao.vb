' Builds SQL Server command text as strings for three store-level tasks: listing zero-stock
' products with optional sales and quote totals, rebuilding a store's rows in an auxiliary product
' table from a fixed list of code pairs, and writing an inventory header. Every function here only
' assembles text and returns it. Inativa also passes its text and the selection object to
' StringConexao.RetornaSelecao before it appends the sort. User text is put into literals after
' doubling its single quotes, while @CODLOJA in Inativa stays a named parameter that the executing
' code must bind. The functions share no state, so their call order does not matter.
Imports System.Data.SqlClient
Imports Apoio
Imports Almevik
Imports Conexao.SQLCONEXAO
Imports Fiscal
Imports Clientes
Imports Produtos

Partial Public Class LandeZaOn
#Region "Welsarel Card"
#End Region

#Region "Retaguarda"
   Public Shared Function Inativa(oSel As ProPublicas.PadraoSelecao) As String
      Dim sSQL As String = ""
      ' An empty Char array converts to an empty string, so each fragment starts empty until a
      ' branch below fills it.
      Dim sVenda As String = New Char() {}
      Dim sOrcamento As String = New Char() {}
      Dim sNRODias As String = New Char() {}
      Dim sVenc As String = New Char() {}
      Try
         ' DISTINCT matters because the left joins to movement, quote and lot rows can repeat a
         ' product many times. None of their columns is selected, so DISTINCT folds those repeats
         ' back to one row per product and stock combination.
         sSQL = " SELECT " & vbNewLine
         sSQL &= " DISTINCT TB_PRODUTO_BASICO.COD_PRODUTO, " & " " & vbNewLine
         sSQL &= " TB_PRODUTO_BASICO.DSC_PRODUTO," & " " & vbNewLine
         sSQL &= " TB_PRODUTO_ESTOQUE.STATUS_PRODUTO," & " " & vbNewLine
         sSQL &= " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & " " & vbNewLine
         sSQL &= " TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO, " & " " & vbNewLine
         sSQL &= " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_COMPRA," & " " & vbNewLine
         sSQL &= " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_VENDA, " & " " & vbNewLine
         sSQL &= " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA,0) AS VALOR_COMPRA," & " " & vbNewLine
         sSQL &= " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA, " & " " & vbNewLine
         sSQL &= " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU,0) AS VALOR_PMU," & " "
         sSQL &= "  ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE_MINIMO,0) AS QTA_ESTOQUE_MINIMO," & " " & vbNewLine
         ' oSel.dDias goes into the text as a literal through its default string conversion and
         ' comes back unchanged as NRO_DIAS. It does not filter anything in this query.
         sSQL &= oSel.dDias & " AS NRO_DIAS, " & vbNewLine
         sSQL &= " @VENDA, " & " " & vbNewLine
         sSQL &= " @ORCAMENTO " & vbNewLine
         sSQL &= " FROM TB_PRODUTO_BASICO" & " " & vbNewLine
         sSQL &= " LEFT OUTER JOIN TB_ATRIBUTO_1 ON  " & " " & vbNewLine
         sSQL &= " TB_ATRIBUTO_1.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1" & " " & vbNewLine
         sSQL &= " LEFT OUTER JOIN TB_ATRIBUTO_2 ON  " & " " & vbNewLine
         sSQL &= " TB_ATRIBUTO_2.COD_ATRIBUTO_2 = TB_PRODUTO_BASICO.COD_ATRIBUTO_2" & " " & vbNewLine
         sSQL &= " LEFT OUTER JOIN TB_FABRICANTE ON  " & " " & vbNewLine
         sSQL &= " TB_FABRICANTE.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE" & " " & vbNewLine
         sSQL &= " LEFT OUTER JOIN TB_LINHA_PRODUTO ON  " & " " & vbNewLine
         sSQL &= " TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO" & " " & vbNewLine

         ' With a promotion code, the stock, movement, quote and fiscal rows are reached through
         ' TB_PROMO_PRODUTO rather than directly through TB_PRODUTO_BASICO. A product outside the
         ' promotion then has a null stock row, and the stock filters in WHERE drop it.
         If oSel.sCodPromo <> String.Empty Then
            sSQL &= " LEFT OUTER JOIN TB_PROMOCAO ON" & " " & vbNewLine
            ' The promotion is joined on a constant, so every product row pairs with that single
            ' promotion row. The join to TB_PROMO_PRODUTO on both product and promotion is what
            ' ties a product to it.
            sSQL &= " TB_PROMOCAO.COD_PROMOCAO = '" & Replace(oSel.sCodPromo, "'", "''") & "'" & " " & vbNewLine
            sSQL &= " LEFT OUTER JOIN TB_PROMO_LOJA ON" & " " & vbNewLine
            sSQL &= " TB_PROMO_LOJA.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO " &
                     " LEFT OUTER JOIN TB_PROMO_PRODUTO ON" & " " & vbNewLine
            sSQL &= " TB_PROMO_PRODUTO.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO AND" & " " & vbNewLine
            sSQL &= " TB_PROMO_PRODUTO.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO" & " " & vbNewLine
            sSQL &= " LEFT OUTER JOIN TB_PRODUTO_RELACIONA ON" & " " & vbNewLine
            sSQL &= " TB_PRODUTO_RELACIONA.COD_PRODUTO = TB_PROMO_PRODUTO.COD_PRODUTO" & " " & vbNewLine
            sSQL &= " LEFT OUTER JOIN TB_PRODUTO_DETALHE ON" & " " & vbNewLine
            sSQL &= " TB_PRODUTO_DETALHE.COD_DETALHE = TB_PRODUTO_RELACIONA.COD_DETALHE" & " " & vbNewLine
            sSQL &= " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & " " & vbNewLine
            sSQL &= " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PROMO_PRODUTO.COD_PRODUTO" & " " & vbNewLine
            ' Movement and quote rows are matched on the store of the stock row, so rows from
            ' other stores never join in.
            sSQL &= " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO ON" & vbNewLine
            sSQL &= " TB_ITENS_MOVIMENTACAO.COD_PRODUTO = TB_PROMO_PRODUTO.COD_PRODUTO AND" & " " & vbNewLine
            sSQL &= " TB_ITENS_MOVIMENTACAO.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA" & " " & vbNewLine
            sSQL &= " LEFT OUTER JOIN TB_ITENS_ORCAMENTO ON" & vbNewLine
            sSQL &= " TB_ITENS_ORCAMENTO.COD_PRODUTO = TB_PROMO_PRODUTO.COD_PRODUTO AND" & " " & vbNewLine
            sSQL &= " TB_ITENS_ORCAMENTO.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA" & " " & vbNewLine
            ' The fiscal operation join accepts only the row marked principal for the product's
            ' classification and the same store. Its columns are not selected here.
            sSQL &= " LEFT OUTER JOIN TB_OPERACAO_FISCAL ON " &
                     " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " &
                     " TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S' AND " &
                     " TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & vbNewLine
         Else
            ' Without a promotion, stock hangs directly off the basic product row and movements
            ' and quotes hang off the stock row. This keeps them tied to the same product and
            ' store.
            sSQL &= " LEFT OUTER JOIN TB_PRODUTO_RELACIONA ON" & " " & vbNewLine
            sSQL &= " TB_PRODUTO_RELACIONA.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO" & " " & vbNewLine
            sSQL &= " LEFT OUTER JOIN TB_PRODUTO_DETALHE ON" & " " & vbNewLine
            sSQL &= " TB_PRODUTO_DETALHE.COD_DETALHE = TB_PRODUTO_RELACIONA.COD_DETALHE" & " " & vbNewLine
            sSQL &= " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & " " & vbNewLine
            sSQL &= " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO" & " " & vbNewLine
            sSQL &= " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO ON" & vbNewLine
            sSQL &= " TB_ITENS_MOVIMENTACAO.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND" & " " & vbNewLine
            sSQL &= " TB_ITENS_MOVIMENTACAO.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA  " & vbNewLine
            sSQL &= " LEFT OUTER JOIN TB_ITENS_ORCAMENTO ON" & vbNewLine
            sSQL &= " TB_ITENS_ORCAMENTO.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND" & " " & vbNewLine
            sSQL &= " TB_ITENS_ORCAMENTO.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA  " & vbNewLine
            sSQL &= " LEFT OUTER JOIN TB_OPERACAO_FISCAL ON " &
                     " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & vbNewLine
            sSQL &= " TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S' AND " &
                     " TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & vbNewLine
         End If
         ' Only whether sVencimento is filled matters here; its value is never written into the
         ' query. The lot join adds rows per lot of the product in that store, and DISTINCT
         ' collapses them again.
         If oSel.sVencimento <> String.Empty Then
            sSQL &= " LEFT OUTER JOIN TB_LOTE ON" & " " & vbNewLine
            sSQL &= " TB_LOTE.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND" & " " & vbNewLine
            sSQL &= " TB_LOTE.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO " & vbNewLine
         End If
         sSQL &= " WHERE" & " " & vbNewLine
         ' A null control flag counts as 'N', so stock rows without a flag stay in the list. Only
         ' an explicit 'S' excludes the row.
         sSQL &= " ISNULL(TB_PRODUTO_ESTOQUE.FLAG_CONTROLE,'N') <> 'S' AND " & vbNewLine
         ' The correlated subquery looks for any movement of the same product and store with
         ' FLG_CONTROLE 'S'. When none exists, ISNULL turns the empty result into 'N' and the row
         ' passes. A single flagged movement is enough to exclude the product from that store.
         sSQL &= " ISNULL((SELECT TOP 1 FLG_CONTROLE FROM TB_ITENS_MOVIMENTACAO " &
                  " WHERE " &
                  " COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " &
                  " COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND " &
                  " FLG_CONTROLE = 'S'),'N') <> 'S' AND " & vbNewLine
         ' The comparison has no ISNULL, so a stock row with null quantity is excluded as well.
         ' Only an explicit zero matches.
         sSQL &= " TB_PRODUTO_ESTOQUE.QTA_ESTOQUE = 0 AND" & " " & vbNewLine
         ' This filter on the left-joined stock table removes products that have no stock row for
         ' the store. @CODLOJA is left in the text for the caller to bind.
         sSQL &= " TB_PRODUTO_ESTOQUE.COD_LOJA = @CODLOJA " & vbNewLine

         If oSel.sVendaate <> String.Empty OrElse oSel.sVendade <> String.Empty Then

            If oSel.bVenda Then
               ' This correlated sum adds QTD_PEDIDO over the movements of the current product in
               ' the stock row's store. ISNULL makes a product with no matching movements show 0
               ' instead of null.
               sVenda = "(SELECT ISNULL(SUM(QTD_PEDIDO),0) " &
                        "  FROM TB_ITENS_MOVIMENTACAO " &
                        " WHERE  COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO AND " &
                        "  COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA  "
               ' Each bound is added on its own, and both are inclusive. With only sVendade given,
               ' the sum covers every movement on or after that value with no upper limit.
               If oSel.sVendade <> String.Empty Then
                  sVenda &= " AND DTA_MOVIMENTACAO >= '" & Replace(oSel.sVendade, "'", "''") & "' "
               End If
               If oSel.sVendaate <> String.Empty Then
                  sVenda &= " AND DTA_MOVIMENTACAO <= '" & Replace(oSel.sVendaate, "'", "''") & "'"
               End If
               sVenda &= " ) AS QTD_VENDA, 'S' AS VENDA "
            Else
               sVenda = "0 AS QTD_VENDA, 'N' AS VENDA "
            End If

            If oSel.bOrcamento Then
               ' Only quote items whose STS_ITEM_ORCAMENTO is 'A' count toward the total. The same
               ' sVendade and sVendaate bounds are applied to DTA_ORCAMENTO instead of the
               ' movement date.
               sOrcamento = "(SELECT ISNULL(SUM(QTD_PEDIDO),0) " &
                            "  FROM TB_ITENS_ORCAMENTO " &
                            " WHERE " &
                            " COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO AND " &
                            "  COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " &
                            " AND " &
                            " STS_ITEM_ORCAMENTO = 'A' "
               If oSel.sVendade <> String.Empty Then
                  sOrcamento &= " AND DTA_ORCAMENTO >= '" & Replace(oSel.sVendade, "'", "''") & "' "
               End If
               If oSel.sVendaate <> String.Empty Then
                  sOrcamento &= " AND DTA_ORCAMENTO <= '" & Replace(oSel.sVendaate, "'", "''") & "'"
               End If
               sOrcamento &= " ) AS QTD_ORCAMENTO, 'S' AS ORCAMENTO "
            Else
               ' The constant keeps the QTD_ORCAMENTO and ORCAMENTO columns present with ORCAMENTO
               ' set to 'N' when quotes were not requested, so the column layout does not change.
               sOrcamento = "0 AS QTD_ORCAMENTO, 'N' AS ORCAMENTO "
            End If
         Else
            sVenda = "0 AS QTD_VENDA, 'N' AS VENDA "
            sOrcamento = "0 AS QTD_ORCAMENTO, 'N' AS ORCAMENTO "
         End If
         If oSel.sCodPromo <> String.Empty Then
            sSQL &= " AND  TB_PROMOCAO.COD_PROMOCAO = '" & Replace(oSel.sCodPromo, "'", "''") & "' AND" & " " & vbNewLine
            ' Only promotions whose FLAG_SHARE is 'M' or 'L' and that are linked to the @CODLOJA
            ' store through TB_PROMO_LOJA qualify.
            sSQL &= " TB_PROMOCAO.FLAG_SHARE IN ('M','L') AND" & " " & vbNewLine
            sSQL &= " TB_PROMO_LOJA.COD_LOJA = @CODLOJA " & vbNewLine
         End If
         ' Replace swaps every occurrence of each marker. Each marker appears once in the text, so
         ' exactly one sales expression and one quote expression end up in the select list.
         sSQL = sSQL.Replace("@VENDA", sVenda)
         sSQL = sSQL.Replace("@ORCAMENTO", sOrcamento)

         ' The call receives the text without ORDER BY, together with oSel. Its return value is
         ' not assigned here.
         StringConexao.RetornaSelecao(sSQL, oSel, False)

         ' The sort is appended after the call above, so the returned string ends with ORDER BY on
         ' the product description.
         sSQL &= " ORDER BY TB_PRODUTO_BASICO.DSC_PRODUTO " & vbNewLine
      Catch ex As Exception
         ' Any failure is rethrown as a new exception whose message starts with INATIVA and a line
         ' break, followed by the original message text.
         Throw New Exception($"INATIVA{vbNewLine}{ex.Message}")
      End Try
      ' Callers receive only the command text and must run it themselves, binding @CODLOJA.
      Return sSQL
   End Function

   ''' <summary>
   ''' Returns a two-statement batch for one store. The first statement deletes that store's rows
   ''' from TB_PRODUTO_AUXILIAR, and the second reinserts a fresh snapshot. Because the delete comes
   ''' first, running the batch repeatedly leaves one current set rather than duplicates. The method
   ''' does not execute anything itself.
   ''' </summary>
   Public Shared Function IniciaProdAuxiliar(sCodLoja As String) As String
      ' The store code is quote-doubled and written as a literal, both here and in the WHERE
      ' clause of the insert. It must be the same value in both places so the rows removed are the
      ' rows rebuilt.
      Dim sSQL As String = "DELETE TB_PRODUTO_AUXILIAR WHERE COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "'" & vbNewLine
      ' QTA_VENDIDO starts at 0 and DTA_ULT_ALTERACAO at the server time. The tax columns come
      ' from the store's principal sale operation ('V', 'S') for the product's classification and
      ' are null when none exists. NOLOCK reads without shared locks, so the snapshot can include
      ' uncommitted changes. Only products with a null or 'A' status and positive stock in the
      ' store are copied. A product must also match one DSC_CEST and DSC_CLASSIFICACAO pair
      ' exactly. Example: a product whose CEST is '2003501' passes with any classification,
      ' because that entry has no classification test.
      sSQL &= "INSERT INTO TB_PRODUTO_AUXILIAR(" & vbNewLine &
                 " COD_PRODUTO," & vbNewLine &
                 " COD_LOJA," & vbNewLine &
                 " DSC_PRODUTO," & vbNewLine &
                 " QTA_ESTOQUE," & vbNewLine &
                 " QTA_VENDIDO, " & vbNewLine &
                 " DSC_CEST," & vbNewLine &
                 " DSC_CLASSIFICACAO," & vbNewLine &
                 " COD_TRIBUTACAO, " & vbNewLine &
                 " COD_SITUACAO," & vbNewLine &
                 " PER_TRIBUTACAO, " & vbNewLine &
                 " DTA_ULT_ALTERACAO)" & vbNewLine &
                 " ((SELECT" & vbNewLine &
                 " PB.COD_PRODUTO," & vbNewLine &
                 " PE.COD_LOJA," & vbNewLine &
                 " PB.DSC_PRODUTO," & vbNewLine &
                 " PE.QTA_ESTOQUE," & vbNewLine &
                 " 0," & vbNewLine &
                 " PB.DSC_CEST," & vbNewLine &
                 " C.DSC_CLASSIFICACAO," & vbNewLine &
                 " OP.COD_TRIBUTACAO," & vbNewLine &
                 " OP.COD_SITUACAO," & vbNewLine &
                 " OP.PER_TRIBUTACAO," & vbNewLine &
                 " GETDATE() " & vbNewLine &
                 " FROM TB_PRODUTO_BASICO (NOLOCK) PB " & vbNewLine &
                 " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) PE ON" & vbNewLine &
                 " PE.COD_PRODUTO = PB.COD_PRODUTO" & vbNewLine &
                 " LEFT OUTER JOIN TB_CLASSIFICACAO (NOLOCK) C ON" & vbNewLine &
                 " C.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO" & vbNewLine &
                 " LEFT OUTER JOIN TB_OPERACAO_FISCAL (NOLOCK) OP ON" & vbNewLine &
                 " OP.COD_CLASSIFICACAO = C.COD_CLASSIFICACAO AND" & vbNewLine &
                 " OP.FLG_TIPO_OPERACAO = 'V' AND" & vbNewLine &
                 " OP.COD_LOJA = PE.COD_LOJA AND " & vbNewLine &
                 " OP.FLG_PRINCIPAL = 'S'" & vbNewLine &
                 " WHERE" & vbNewLine &
                 " PE.COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND " & vbNewLine &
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
      ' The string is only returned; the caller decides when and how to run the batch.
      Return sSQL
   End Function

   ''' <summary>
   ''' Builds a batch that first marks the day's movements for the store and then creates the
   ''' inventory header only if that number does not already exist for the store. The date is
   ''' expected as a bare date, because fixed times are appended to it. The decimal amounts are
   ''' written as numeric literals and everything else as quoted text.
   ''' </summary>
   Public Shared Function InsertCabInventario(sNroInv As String, sStatus As String, sTipInv As String, sDtaInv As String,
                                              sCodUser As String, dVlrEstoque As Decimal, dVlrInf As Decimal,
                                              sCodLoja As String
                                             ) As String
      Dim sSQL As String
      Try
         ' Every movement in the store dated within sDtaInv gets FLG_PRIMEIRO 'N'. The range is
         ' built by appending ' 00:00:00' and ' 23:59:59' to the same date text, so a value that
         ' already contains a time would produce an invalid literal. This update runs whether or
         ' not the header below is inserted.
         sSQL = " UPDATE TB_ITENS_MOVIMENTACAO SET " & vbNewLine &
                " FLG_PRIMEIRO = 'N' " & vbNewLine &
                " WHERE " & vbNewLine &
                " DTA_MOVIMENTACAO >= '" & Replace(sDtaInv, "'", "''") & " 00:00:00' AND " & vbNewLine &
                " DTA_MOVIMENTACAO <= '" & Replace(sDtaInv, "'", "''") & " 23:59:59' AND " & vbNewLine &
                " COD_LOJA ='" & Replace(sCodLoja, "'", "''") & "' "

         ' The existence check covers only the INSERT between BEGIN and END. Calling again with
         ' the same number and store therefore repeats the update but adds no second header.
         sSQL &= "IF NOT EXISTS (SELECT NRO_INVENTARIO FROM TB_INVENTARIO  " &
                  "WHERE  NRO_INVENTARIO ='" & Replace(sNroInv, "'", "''") & "' AND " &
                  " COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "') " & vbNewLine & "BEGIN " & vbNewLine
         ' ToString uses the current culture. Replacing the comma with a dot turns a result such
         ' as 1234,56 into the literal 1234.56, which SQL Server reads as a number. The default
         ' decimal format has no group separators, so only the decimal comma can appear.
         sSQL &= "INSERT INTO TB_INVENTARIO(" & vbNewLine &
                    " NRO_INVENTARIO," & vbNewLine &
                    " STATUS_INVENTARIO," & vbNewLine &
                    " TIP_INVENTARIO," & vbNewLine &
                    " DTA_MOVIMENTACAO," & vbNewLine &
                    " COD_USUARIO," & vbNewLine &
                    " VLR_ESTOQUE," & vbNewLine &
                    " VLR_INFORMADO," & vbNewLine &
                    " COD_LOJA," & vbNewLine &
                    " DTA_ULT_ALTERACAO)" & vbNewLine &
                    " VALUES (" & vbNewLine &
                    " '" & Replace(sNroInv, "'", "''") & "' ," & vbNewLine &
                    " '" & Replace(sStatus, "'", "''") & "'," & vbNewLine &
                    " '" & Replace(sTipInv, "'", "''") & "'," & vbNewLine &
                    " '" & Replace(sDtaInv, "'", "''") & "'," & vbNewLine &
                    " '" & Replace(sCodUser, "'", "''") & "'," & vbNewLine &
                    dVlrEstoque.ToString.Replace(",", ".") & "," & vbNewLine &
                    dVlrInf.ToString.Replace(",", ".") & "," & vbNewLine &
                    " '" & Replace(sCodLoja, "'", "''") & "'," & vbNewLine &
                    " GETDATE())" & vbNewLine &
                    " END " & vbNewLine
      Catch ex As Exception
         ' A failure while building the text returns an empty string instead of throwing, so
         ' callers must treat empty as failure and not run it.
         sSQL = String.Empty
      End Try
      ' Returns the batch for the caller to execute. Nothing is written to the database here.
      Return sSQL
   End Function
#End Region

#Region "Loja"
#End Region

End Class
