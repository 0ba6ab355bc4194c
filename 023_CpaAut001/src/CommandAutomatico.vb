' Builds SQL Server command text for an automatic purchasing screen: product and stock queries,
' supplier discount lookups, sale and receipt totals over four date windows, a minimum stock
' update, an insert-or-update of order due dates, and a store name lookup. No function here runs a
' query; each returns a string that the caller executes, binding any @ parameters left in the
' text, such as @CODLOJA. Text values are embedded through TrataAspas, and decimals are rendered
' with a dot. Most builders catch exceptions and return an empty string, so callers should check
' for an empty result before executing. The store-scoped discount queries and the quote setting
' read the shared ProPublicas.sCodLoja.
Imports Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Almevik
Imports Almevik.ProPublicas

''' <summary>
''' Shared, stateless builders of SQL text. Every function rebuilds its string on each call, so
''' calls can come in any order.
''' </summary>
Public Class CommandAutomatico

#Region "Declaration"

    Public Shared Function CompraAutomatica(ByVal bNumero As Boolean, ByVal iDias As Integer, Optional ByVal bAlternativo As Boolean = False) As String
        Try
            ' The ISNULL defaults fill gaps left by the outer joins: stock, demand, pending,
            ' shortage and prices fall back to 0, the package quantity to 1, and the unit to 'UN'.
            ' The fiscal join matches on the stock row's store, so only that store's principal
            ' operation (FLG_PRINCIPAL = 'S') supplies the tax columns.
            CompraAutomatica = " SELECT " & _
        " TB_PRODUTO_BASICO.COD_PRODUTO, " & _
        "  TB_PRODUTO_BASICO.DSC_PRODUTO," & _
        "  TB_PRODUTO_BASICO.DSC_TECNICO," & _
        "  ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & _
        "  ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM, " & _
        "  TB_PRODUTO_BASICO.COD_LINHA_PRODUTO," & _
        "  TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO, " & _
        "  TB_PRODUTO_BASICO.COD_FABRICANTE," & _
        "  ISNULL(TB_PRODUTO_BASICO.COD_UNIDADE,'UN') AS COD_UNIDADE," & _
        "  TB_FABRICANTE.DSC_FANTASIA, " & _
        "  TB_PRODUTO_ESTOQUE.COD_LOJA," & _
        "  ISNULL(TB_PRODUTO_ESTOQUE.PER_MARGEM,0) AS PER_MARGEM," & _
        "  ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_CALCULADA * " & iDias & ",0) AS QTA_DEMANDA_CALCULADA," & _
        "  ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA * " & iDias & ",0) AS QTA_DEMANDA_INFORMADA, " & _
        "  ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_CALCULADA ,0) AS QTA_DEMANDA_CALCULADA_DIA, " & vbNewLine & _
        " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA  ,0) AS QTA_DEMANDA_INFORMADA_DIA,  " & vbNewLine & _
        " ISNULL(TB_PRODUTO_ESTOQUE.QTA_PENDENTE,0) AS QTA_PENDENTE, " & _
        "  ISNULL(TB_PRODUTO_ESTOQUE.QTA_FALTA,0) AS QTA_FALTA," & _
        "  TB_OPERACAO_FISCAL.COD_TRIBUTACAO, " & _
        "  ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS TRIBUTACAO," & _
        "  TB_PRODUTO_ESTOQUE.CURVA_ABCQ, " & _
        "   TB_PRODUTO_ESTOQUE.CURVA_ABCV," & _
        "   TB_PRODUTO_ESTOQUE.CURVA_RANKQ, " & _
        "   TB_PRODUTO_ESTOQUE.CURVA_RANKV, " & _
        "  TB_PRODUTO_BASICO.COD_ATRIBUTO_1," & _
        "   TB_ATRIBUTO_1.DSC_ATRIBUTO_1," & _
        "  TB_PRODUTO_BASICO.COD_ATRIBUTO_2," & _
        "  TB_ATRIBUTO_2.DSC_ATRIBUTO_2," & _
        "  TB_PRODUTO_ESTOQUE.CURVA_ABCQ, " & _
        "  TB_PRODUTO_ESTOQUE.CURVA_RANKQ, " & _
        "  TB_PRODUTO_ESTOQUE.CURVA_ABCV, " & _
        "  TB_PRODUTO_ESTOQUE.CURVA_RANKV, " & _
        "  TB_PRODUTO_ESTOQUE.DTA_ULTIMA_COMPRA," & _
        "  TB_PRODUTO_ESTOQUE.DTA_ULTIMA_VENDA, " & _
        "  ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA,0) AS VALOR_COMPRA," & _
        "  ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA, " & _
        "  ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU,0) AS VALOR_PMU, " & _
        "  ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE_MINIMO,0) AS QTA_ESTOQUE_MINIMO " & _
        " FROM TB_PRODUTO_BASICO " & _
        " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON  " & _
        " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO " & _
        " LEFT OUTER JOIN TB_ATRIBUTO_1 ON   " & _
        " TB_ATRIBUTO_1.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1 " & _
        " LEFT OUTER JOIN TB_ATRIBUTO_2 ON   " & _
        " TB_ATRIBUTO_2.COD_ATRIBUTO_2 = TB_PRODUTO_BASICO.COD_ATRIBUTO_2 " & _
        " LEFT OUTER JOIN TB_FABRICANTE ON   " & _
        " TB_FABRICANTE.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE " & _
        " LEFT OUTER JOIN TB_LINHA_PRODUTO ON   " & _
        " TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO " & _
                                                                    " LEFT OUTER JOIN TB_OPERACAO_FISCAL ON " & _
                                                                    " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & _
                                                                    " TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S' AND " & _
                                                                    " TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA "

            ' The alternative-code join is added only when asked for, because it is needed only
            ' for the alternative-code filter below. It matches by product and by the stock row's
            ' store.
            If bAlternativo = True Then
                CompraAutomatica += " LEFT OUTER JOIN TB_CODIGO_ALTERNATIVO" & vbNewLine & _
                    " ON  TB_PRODUTO_BASICO.COD_PRODUTO = TB_CODIGO_ALTERNATIVO.COD_PRODUTO " & vbNewLine & _
                    " AND  TB_PRODUTO_ESTOQUE.COD_LOJA = TB_CODIGO_ALTERNATIVO.COD_LOJA " & vbNewLine
            End If

            ' These conditions test TB_PRODUTO_ESTOQUE columns. Because of that, a product with no
            ' stock row for @CODLOJA, or with a status other than 'A', is dropped even though the
            ' join is an outer join.
            CompraAutomatica += " WHERE " & _
        " TB_PRODUTO_ESTOQUE.COD_LOJA = @CODLOJA AND " & _
        " TB_PRODUTO_ESTOQUE.STATUS_PRODUTO = 'A' "


            ' Exactly one of @CODPRODUTO or @DSCPRODUTO ends up in the text, so the caller must
            ' bind the one that matches the bNumero value it passed.
            If bNumero = True Then
                If bAlternativo = True Then
                    CompraAutomatica &= " AND TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO = @CODPRODUTO "
                Else
                    CompraAutomatica &= " AND TB_PRODUTO_BASICO.COD_PRODUTO = @CODPRODUTO "
                End If
            Else
                CompraAutomatica &= " AND TB_PRODUTO_BASICO.DSC_PRODUTO LIKE @DSCPRODUTO "
            End If

            CompraAutomatica &= " ORDER BY TB_PRODUTO_BASICO.DSC_PRODUTO "
        Catch ex As Exception
            CompraAutomatica = -String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Returns an empty string on every call.
    ''' </summary>
    Public Shared Function CoteFacil() As String
        Dim s As String = ""


        Return s

    End Function


    ''' <summary>
    ''' Lists each distinct supplier that has discount rows for the current store
    ''' (ProPublicas.sCodLoja), with the supplier's fantasy name taken from TB_FABRICANTE. Rows with
    ''' a null supplier are excluded.
    ''' </summary>
    Public Shared Function Fornecedor_Desconto() As String
        Try
            ' The store code is quoted into the text rather than bound as a parameter, so the
            ' returned string runs without parameters.
            Fornecedor_Desconto = " SELECT " & vbNewLine & _
            " DISTINCT TB_FORNECEDOR_DESCONTO.COD_FORNECEDOR, " & vbNewLine & _
            " TB_FABRICANTE.DSC_FANTASIA " & vbNewLine & _
            " FROM TB_FORNECEDOR_DESCONTO " & vbNewLine & _
            " LEFT OUTER JOIN TB_FABRICANTE ON " & vbNewLine & _
            " TB_FABRICANTE.COD_FABRICANTE = TB_FORNECEDOR_DESCONTO.COD_FORNECEDOR " & vbNewLine & _
            " WHERE " & vbNewLine & _
            " TB_FORNECEDOR_DESCONTO.COD_FORNECEDOR IS NOT NULL AND " & vbNewLine & _
            " TB_FORNECEDOR_DESCONTO.COD_LOJA = '" & TrataAspas(ProPublicas.sCodLoja) & "' "
        Catch ex As Exception
            ' On any failure the caller gets an empty string instead of partial SQL.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the discount rules of supplier sCodFab that apply to product sCodProduto in the
    ''' current store. A single product can match several rules, so several rows, each with its own
    ''' PER_DESCONTO, may come back for the same supplier.
    ''' </summary>
    Public Shared Function Fornecedor_Desconto(ByVal sCodProduto As String, ByVal sCodFab As String) As String
        Try
            Fornecedor_Desconto = " SELECT " & vbNewLine & _
                " TB_FORNECEDOR_DESCONTO.COD_FORNECEDOR, " & vbNewLine & _
                " TB_FABRICANTE.DSC_FANTASIA, " & vbNewLine & _
                " ISNULL(PER_DESCONTO,0) AS PER_DESCONTO, " & vbNewLine & _
                " TB_FORNECEDOR_DESCONTO.COD_FABRICANTE, " & vbNewLine & _
                " TB_FORNECEDOR_DESCONTO.COD_LINHA_PRODUTO, " & vbNewLine & _
                " TB_FORNECEDOR_DESCONTO.COD_ATRIBUTO_1, " & vbNewLine & _
                " TB_PRODUTO_BASICO.DSC_PRODUTO " & vbNewLine & _
                " FROM TB_PRODUTO_BASICO " & vbNewLine

            ' A discount row applies when each of its manufacturer, line and attribute columns
            ' either equals the product's value or is NULL, which acts as a wildcard. The accepted
            ' combinations are all seven written out below. For example, a rule with only
            ' COD_FABRICANTE set matches every product of that manufacturer, and a rule with all
            ' three null matches every product.
            Fornecedor_Desconto += " LEFT OUTER JOIN TB_FORNECEDOR_DESCONTO on " & vbNewLine & _
                " (TB_FORNECEDOR_DESCONTO.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE AND " & vbNewLine & _
                "  TB_FORNECEDOR_DESCONTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO AND" & vbNewLine & _
                "  TB_FORNECEDOR_DESCONTO.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1) OR " & vbNewLine & _
                " (TB_FORNECEDOR_DESCONTO.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE AND " & vbNewLine & _
                "  TB_FORNECEDOR_DESCONTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO AND" & vbNewLine & _
                "  TB_FORNECEDOR_DESCONTO.COD_ATRIBUTO_1 IS NULL) OR " & vbNewLine & _
                " (TB_FORNECEDOR_DESCONTO.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE AND " & vbNewLine & _
                "  TB_FORNECEDOR_DESCONTO.COD_LINHA_PRODUTO IS NULL AND" & vbNewLine & _
                "  TB_FORNECEDOR_DESCONTO.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1) OR" & vbNewLine & _
                " (TB_FORNECEDOR_DESCONTO.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE AND " & vbNewLine & _
                "  TB_FORNECEDOR_DESCONTO.COD_LINHA_PRODUTO IS NULL AND" & vbNewLine & _
                "  TB_FORNECEDOR_DESCONTO.COD_ATRIBUTO_1 IS NULL) OR" & vbNewLine & _
                " (TB_FORNECEDOR_DESCONTO.COD_FABRICANTE IS NULL AND " & vbNewLine & _
                "  TB_FORNECEDOR_DESCONTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO AND" & vbNewLine & _
                "  TB_FORNECEDOR_DESCONTO.COD_ATRIBUTO_1 IS NULL) OR" & vbNewLine & _
                " (TB_FORNECEDOR_DESCONTO.COD_FABRICANTE IS NULL AND " & vbNewLine & _
                "  TB_FORNECEDOR_DESCONTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO AND" & vbNewLine & _
                "  TB_FORNECEDOR_DESCONTO.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1) OR " & vbNewLine & _
                " (TB_FORNECEDOR_DESCONTO.COD_FABRICANTE IS NULL AND   TB_FORNECEDOR_DESCONTO.COD_LINHA_PRODUTO IS NULL AND    TB_FORNECEDOR_DESCONTO.COD_ATRIBUTO_1 IS NULL) " & vbNewLine

            ' COD_FORNECEDOR IS NOT NULL drops the product rows left with no matching rule by the
            ' outer join. The supplier filter then keeps only the requested supplier's rules.
            Fornecedor_Desconto += " LEFT OUTER JOIN TB_FABRICANTE ON " & vbNewLine & _
                " TB_FABRICANTE.COD_FABRICANTE = TB_FORNECEDOR_DESCONTO.COD_FORNECEDOR " & vbNewLine & _
                " WHERE " & vbNewLine & _
                " TB_FORNECEDOR_DESCONTO.COD_FORNECEDOR IS NOT NULL AND " & vbNewLine & _
                " TB_PRODUTO_BASICO.COD_PRODUTO ='" & TrataAspas(sCodProduto) & "' AND " & vbNewLine & _
                " TB_FORNECEDOR_DESCONTO.COD_FORNECEDOR = '" & TrataAspas(sCodFab) & "' AND " & vbNewLine & _
                " TB_FORNECEDOR_DESCONTO.COD_LOJA = '" & TrataAspas(ProPublicas.sCodLoja) & "'" & vbNewLine
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function StringCompraAut(ByVal oSel As ProPublicas.PadraoSelecao, ByVal bFalta As Boolean) As String
        ' These hold the column expressions that later replace the @VENDA and @ORCAMENTO tokens in
        ' the SELECT list. sConfigOrcamento receives the quote setting read further down.
        Dim sDataVenda As String = New String("")
        Dim sSugestao As String = New String("")
        Dim sDataOrcamento As String = New String("")
        Dim sConfigOrcamento As String = New String("")
        Try
            ' dDias is formatted and then has its commas changed to dots, so a culture that writes
            ' 7,5 still produces 7.5 in the SQL. Here the multiplied demand carries the _DIA
            ' aliases and the raw daily rate carries the plain names, the reverse of
            ' CompraAutomatica. QTD_ENCOMENDA is the sum of ordered minus delivered quantities for
            ' the product in its store, and 0 when there are none.
            StringCompraAut = " SELECT " & vbNewLine & _
                " DISTINCT TB_PRODUTO_BASICO.COD_PRODUTO,  " & vbNewLine & _
                " TB_PRODUTO_BASICO.DSC_PRODUTO, " & vbNewLine & _
                " TB_PRODUTO_BASICO.DSC_TECNICO, " & vbNewLine & _
                " TB_PRODUTO_BASICO.COD_UNIDADE, " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.COD_LOJA, " & _
                " TB_PRODUTO_ESTOQUE.STATUS_PRODUTO, " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) AS QTA_ESTOQUE,  " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM,  " & vbNewLine & _
                " TB_PRODUTO_BASICO.COD_LINHA_PRODUTO, " & vbNewLine & _
                " TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO,  " & vbNewLine & _
                " TB_PRODUTO_BASICO.COD_FABRICANTE, " & vbNewLine & _
                " TB_FABRICANTE.DSC_FANTASIA,  " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.PER_MARGEM,0) AS PER_MARGEM, " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_CALCULADA * " & oSel.dDias.ToString.Replace(",", ".") & ",0) AS QTA_DEMANDA_CALCULADA_DIA, " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA * " & oSel.dDias.ToString.Replace(",", ".") & " ,0) AS QTA_DEMANDA_INFORMADA_DIA,  " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_CALCULADA ,0) AS QTA_DEMANDA_CALCULADA, " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA  ,0) AS QTA_DEMANDA_INFORMADA,  " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.QTA_PENDENTE,0) AS QTA_PENDENTE,  " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.QTA_FALTA,0) AS QTA_FALTA, " & vbNewLine & _
                " TB_OPERACAO_FISCAL.COD_TRIBUTACAO,  " & vbNewLine & _
                " ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS TRIBUTACAO, " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.CURVA_ABCQ,   " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.CURVA_ABCV,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.CURVA_RANKQ,   " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.CURVA_RANKV,  " & vbNewLine & _
                " TB_PRODUTO_BASICO.COD_ATRIBUTO_1,  " & vbNewLine & _
                " TB_ATRIBUTO_1.DSC_ATRIBUTO_1, " & vbNewLine & _
                " TB_PRODUTO_BASICO.COD_ATRIBUTO_2, " & vbNewLine & _
                " TB_ATRIBUTO_2.DSC_ATRIBUTO_2, " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.CURVA_ABCQ,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.CURVA_RANKQ,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.CURVA_ABCV,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.CURVA_RANKV,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_COMPRA, " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_VENDA,  " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA,0) AS VALOR_COMPRA, " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA,  " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU,0) AS VALOR_PMU, " & _
                "  ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE_MINIMO,0) AS QTA_ESTOQUE_MINIMO, " & vbNewLine & _
                oSel.dDias.ToString.Replace(",", ".") & " AS NRO_DIAS, " & vbNewLine & _
                " ISNULL((SELECT SUM(ISNULL(QTD_ENCOMENDA,0) - ISNULL(QTD_ENTREGA,0)) " & _
                " FROM TB_ENCOMENDAS (NOLOCK) " & _
                " WHERE " & _
                " COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO AND " & _
                " COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA),0) AS QTD_ENCOMENDA, " & vbNewLine & _
                " @VENDA,  " & vbNewLine & _
                " @ORCAMENTO " & vbNewLine & _
                " FROM TB_PRODUTO_BASICO (NOLOCK)" & vbNewLine & _
                " LEFT OUTER JOIN TB_ATRIBUTO_1 (NOLOCK) ON   " & vbNewLine & _
                " TB_ATRIBUTO_1.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1 " & vbNewLine & _
                " LEFT OUTER JOIN TB_ATRIBUTO_2 (NOLOCK) ON   " & vbNewLine & _
                " TB_ATRIBUTO_2.COD_ATRIBUTO_2 = TB_PRODUTO_BASICO.COD_ATRIBUTO_2 " & vbNewLine & _
                " LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) ON   " & vbNewLine & _
                " TB_FABRICANTE.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE " & vbNewLine & _
                " LEFT OUTER JOIN TB_LINHA_PRODUTO (NOLOCK) ON   " & vbNewLine & _
                " TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO " & vbNewLine

            ' With a promotion, TB_PRODUTO_ESTOQUE and the movement and quote joins hang off
            ' TB_PROMO_PRODUTO. Products outside the promotion therefore get no stock row and are
            ' removed by the store filter in the WHERE.
            If oSel.sCodPromo <> String.Empty Then 'Existe uma promocao

                ' The promotion code is a constant in the join condition, so every product row
                ' pairs with that one promotion row. The promotion's store rows are joined too and
                ' are filtered to @CODLOJA later.
                StringCompraAut += " LEFT OUTER JOIN TB_PROMOCAO (NOLOCK) ON " & vbNewLine & _
                    " TB_PROMOCAO.COD_PROMOCAO = '" & TrataAspas(oSel.sCodPromo) & "' " & vbNewLine & _
                    " LEFT OUTER JOIN TB_PROMO_LOJA (NOLOCK) ON " & vbNewLine & _
                    " TB_PROMO_LOJA.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO " & _
                    " LEFT OUTER JOIN TB_PROMO_PRODUTO (NOLOCK) ON " & vbNewLine & _
                    " TB_PROMO_PRODUTO.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO AND " & vbNewLine & _
                    " TB_PROMO_PRODUTO.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO " & vbNewLine & _
                    " LEFT OUTER JOIN TB_PRODUTO_RELACIONA (NOLOCK) ON " & vbNewLine & _
                    " TB_PRODUTO_RELACIONA.COD_PRODUTO = TB_PROMO_PRODUTO.COD_PRODUTO " & vbNewLine & _
                    " LEFT OUTER JOIN TB_PRODUTO_DETALHE (NOLOCK) ON " & vbNewLine & _
                    " TB_PRODUTO_DETALHE.COD_DETALHE = TB_PRODUTO_RELACIONA.COD_DETALHE " & vbNewLine & _
                    " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) ON  " & vbNewLine & _
                    " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PROMO_PRODUTO.COD_PRODUTO " & vbNewLine & _
                    " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO (NOLOCK) ON" & vbNewLine & _
                    " TB_ITENS_MOVIMENTACAO.COD_PRODUTO = TB_PROMO_PRODUTO.COD_PRODUTO AND " & vbNewLine & _
                    " TB_ITENS_MOVIMENTACAO.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & vbNewLine & _
                    " LEFT OUTER JOIN TB_ITENS_ORCAMENTO (NOLOCK) ON" & vbNewLine & _
                    " TB_ITENS_ORCAMENTO.COD_PRODUTO = TB_PROMO_PRODUTO.COD_PRODUTO AND " & vbNewLine & _
                    " TB_ITENS_ORCAMENTO.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & vbNewLine & _
                    " LEFT OUTER JOIN TB_ORCAMENTOS (NOLOCK) ON " & vbNewLine & _
                    " TB_ORCAMENTOS.COD_LOJA = TB_ITENS_ORCAMENTO.COD_LOJA AND " & vbNewLine & _
                    " TB_ORCAMENTOS.NRO_ORCAMENTO = TB_ITENS_ORCAMENTO.NRO_ORCAMENTO AND " & vbNewLine & _
                    " TB_ORCAMENTOS.DTA_ORCAMENTO = TB_ITENS_ORCAMENTO.DTA_ORCAMENTO " & vbNewLine & _
                    " LEFT OUTER JOIN TB_OPERACAO_FISCAL (NOLOCK) ON " & _
                    " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & _
                    " TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S' AND " & _
                    " TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & vbNewLine

            Else 'Nao existe uma promocao

                ' Without a promotion, stock comes straight from the product. The movement and
                ' quote rows joined here are one-to-many per product, and DISTINCT in the SELECT
                ' collapses the repeated product rows they produce.
                StringCompraAut += " LEFT OUTER JOIN TB_PRODUTO_RELACIONA (NOLOCK) ON " & vbNewLine & _
                    " TB_PRODUTO_RELACIONA.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO " & vbNewLine & _
                    " LEFT OUTER JOIN TB_PRODUTO_DETALHE (NOLOCK) ON " & vbNewLine & _
                    " TB_PRODUTO_DETALHE.COD_DETALHE = TB_PRODUTO_RELACIONA.COD_DETALHE " & vbNewLine & _
                    " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) ON  " & vbNewLine & _
                    " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO " & vbNewLine & _
                    " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO (NOLOCK) ON" & vbNewLine & _
                    " TB_ITENS_MOVIMENTACAO.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & vbNewLine & _
                    " TB_ITENS_MOVIMENTACAO.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA  " & vbNewLine & _
                    " LEFT OUTER JOIN TB_ITENS_ORCAMENTO (NOLOCK) ON" & vbNewLine & _
                    " TB_ITENS_ORCAMENTO.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & vbNewLine & _
                    " TB_ITENS_ORCAMENTO.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA  " & vbNewLine & _
                    " LEFT OUTER JOIN TB_ORCAMENTOS (NOLOCK) ON " & vbNewLine & _
                    " TB_ORCAMENTOS.COD_LOJA = TB_ITENS_ORCAMENTO.COD_LOJA AND " & vbNewLine & _
                    " TB_ORCAMENTOS.NRO_ORCAMENTO = TB_ITENS_ORCAMENTO.NRO_ORCAMENTO AND " & vbNewLine & _
                    " TB_ORCAMENTOS.DTA_ORCAMENTO = TB_ITENS_ORCAMENTO.DTA_ORCAMENTO " & vbNewLine & _
                    " LEFT OUTER JOIN TB_OPERACAO_FISCAL (NOLOCK) ON " & _
                    " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & vbNewLine & _
                    " TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S' AND " & _
                    " TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & vbNewLine

            End If

            ' Open orders (STS_ENCOMENDA = 'A') are joined here so that the bFalta condition in
            ' the WHERE can test them.
            If bFalta = True Then
                StringCompraAut += " LEFT OUTER JOIN TB_ENCOMENDAS (NOLOCK) ON " & vbNewLine & _
                    " TB_ENCOMENDAS.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & vbNewLine & _
                    " TB_ENCOMENDAS.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND " & vbNewLine & _
                    " TB_ENCOMENDAS.STS_ENCOMENDA = 'A' " & vbNewLine
            End If

            ' An expiry filter needs the store's lot rows, so TB_LOTE is joined only when
            ' oSel.sVencimento is set.
            If oSel.sVencimento <> String.Empty Then
                StringCompraAut += " LEFT OUTER JOIN TB_LOTE (NOLOCK) ON " & vbNewLine & _
                    " TB_LOTE.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND " & vbNewLine & _
                    " TB_LOTE.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO " & vbNewLine
            End If

            StringCompraAut += " WHERE " & vbNewLine & _
            " TB_PRODUTO_ESTOQUE.COD_LOJA = @CODLOJA " & vbNewLine

            ' Sale and quote totals are computed only when at least one period bound is given.
            ' Otherwise both columns become a constant 0 with the flag 'N'.
            If oSel.sVendaate <> String.Empty OrElse oSel.sVendade <> String.Empty Then

                If oSel.bVenda = True Then


                    ' Sums the quantity sold (FLG_MOVIMENTACAO = 'V') of the row's product in the
                    ' row's store, leaving out items with status 'C' and treating a null status as
                    ' not cancelled.
                    sDataVenda = "(SELECT ISNULL(SUM(QTD_PEDIDO),0) " & _
                            "  FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & _
                            " WHERE " & _
                            " COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO AND " & _
                            "  COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND " & vbNewLine & _
                            " FLG_MOVIMENTACAO='V' AND " & vbNewLine & _
                            " ISNULL(STS_ITEM_MOVIMENTACAO,'') NOT IN ('C') "

                    ' Each bound is optional and inclusive. With only sVendade = '2020-01-01', the
                    ' sum covers every sale on or after that date.
                    If oSel.sVendade <> String.Empty Then
                        sDataVenda &= " AND DTA_MOVIMENTACAO >= '" & TrataAspas(oSel.sVendade) & "' "
                    End If

                    If oSel.sVendaate <> String.Empty Then
                        sDataVenda &= " AND DTA_MOVIMENTACAO <= '" & TrataAspas(oSel.sVendaate) & "'"
                    End If

                    ' Closes the correlated subquery and pairs it with the flag column VENDA =
                    ' 'S', so the result tells whether the total was computed.
                    sDataVenda &= " ) AS QTD_VENDA," & _
                    " 'S' AS VENDA "
                Else
                    sDataVenda = "0 AS QTD_VENDA," & _
                    " 'N' AS VENDA "
                End If

                ' Quote totals count only quotes that have no sale in TB_VENDAS, found by store,
                ' quote number and quote date.
                If oSel.bOrcamento = True Then
                    ' Reads the COMPRA/ORCAMENTO text setting for the current store into
                    ' sConfigOrcamento. A non-empty value changes both the quote filter and the
                    ' date column used below.
                    ProPublicas.Configuracao(Nothing, "COMPRA", "ORCAMENTO", sConfigOrcamento, ProPublicas.ConfiguracaoEnum.Texto, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.SqlServer, "R")
                    If sConfigOrcamento <> String.Empty Then


                        ' When the setting holds text, only quotes whose FLG_EXPEDICAO equals that
                        ' text are summed, and the period is applied to DTA_ULT_ALTERACAO.
                        sDataOrcamento = "(SELECT ISNULL(SUM(QTD_PEDIDO),0) " & _
                                "  FROM TB_ITENS_ORCAMENTO (NOLOCK) " & _
                                " WHERE " & _
                                " COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO AND " & _
                                "  COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & _
                                " AND " & _
                                " (SELECT TOP 1 NRO_VENDA FROM TB_VENDAS WHERE COD_LOJA = TB_ITENS_ORCAMENTO.COD_LOJA AND NRO_ORCAMENTO = TB_ITENS_ORCAMENTO.NRO_ORCAMENTO AND DTA_ORCAMENTO = TB_ITENS_ORCAMENTO.DTA_ORCAMENTO) IS NULL "

                        If sConfigOrcamento <> String.Empty Then
                            sDataOrcamento &= " AND (SELECT TOP 1 ISNULL(FLG_EXPEDICAO,'') FROM TB_ORCAMENTOS WHERE COD_LOJA = TB_ITENS_ORCAMENTO.COD_LOJA AND NRO_ORCAMENTO = TB_ITENS_ORCAMENTO.NRO_ORCAMENTO AND DTA_ORCAMENTO = TB_ITENS_ORCAMENTO.DTA_ORCAMENTO ) = '" & TrataAspas(sConfigOrcamento) & "' "
                        End If

                        If oSel.sVendade <> String.Empty Then
                            sDataOrcamento &= " AND DTA_ULT_ALTERACAO >= '" & TrataAspas(oSel.sVendade) & "' "
                        End If

                        If oSel.sVendaate <> String.Empty Then
                            sDataOrcamento &= " AND DTA_ULT_ALTERACAO <= '" & TrataAspas(oSel.sVendaate) & "'"
                        End If
                    Else
                        ' When the setting is empty, every quote not turned into a sale is summed,
                        ' and the period is applied to the quote date DTA_ORCAMENTO instead.
                        sDataOrcamento = "(SELECT ISNULL(SUM(QTD_PEDIDO),0) " & _
                                "  FROM TB_ITENS_ORCAMENTO (NOLOCK) " & _
                                " WHERE " & _
                                " COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO AND " & _
                                "  COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & _
                                " AND " & _
                                " (SELECT TOP 1 NRO_VENDA FROM TB_VENDAS WHERE COD_LOJA = TB_ITENS_ORCAMENTO.COD_LOJA AND NRO_ORCAMENTO = TB_ITENS_ORCAMENTO.NRO_ORCAMENTO AND DTA_ORCAMENTO = TB_ITENS_ORCAMENTO.DTA_ORCAMENTO) IS NULL "

                        If oSel.sVendade <> String.Empty Then
                            sDataOrcamento &= " AND DTA_ORCAMENTO >= '" & TrataAspas(oSel.sVendade) & "' "
                        End If

                        If oSel.sVendaate <> String.Empty Then
                            sDataOrcamento &= " AND DTA_ORCAMENTO <= '" & TrataAspas(oSel.sVendaate) & "'"
                        End If
                    End If


                    ' Closes whichever quote subquery was built and adds the ORCAMENTO = 'S' flag
                    ' column.
                    sDataOrcamento &= " ) AS QTD_ORCAMENTO," & _
                                        " 'S' AS ORCAMENTO "
                Else
                    sDataOrcamento = "0 AS QTD_ORCAMENTO," & _
                    " 'N' AS ORCAMENTO "
                End If

            Else
                sDataVenda = "0 AS QTD_VENDA," & _
                    " 'N' AS VENDA "

                sDataOrcamento = "0 AS QTD_ORCAMENTO," & _
                    " 'N' AS ORCAMENTO "
            End If


            ' Keeps only rows of the chosen promotion that are flagged 'M' or 'L' in FLAG_SHARE
            ' and that have a store row for @CODLOJA.
            If oSel.sCodPromo <> String.Empty Then
                StringCompraAut += " AND " & _
                " TB_PROMOCAO.COD_PROMOCAO = '" & TrataAspas(oSel.sCodPromo) & "' AND " & vbNewLine & _
                " TB_PROMOCAO.FLAG_SHARE IN ('M','L') AND " & vbNewLine & _
                " TB_PROMO_LOJA.COD_LOJA = @CODLOJA " & vbNewLine
            End If

            ' Keeps products that have an open order or a positive QTA_FALTA. The previous
            ' fragment ends with a newline, so the AND without a leading space still parses.
            If bFalta = True Then
                StringCompraAut += "AND " & _
                " (TB_ENCOMENDAS.STS_ENCOMENDA = 'A' OR " & vbNewLine & _
                "  TB_PRODUTO_ESTOQUE.QTA_FALTA > 0) " & vbNewLine
            End If

            ' The tokens are plain text, not bound parameters, so they must be replaced before the
            ' query runs. @VENDA is replaced first; it is not part of the text "@ORCAMENTO", so
            ' the two replacements cannot interfere.
            StringCompraAut = StringCompraAut.Replace("@VENDA", sDataVenda)
            StringCompraAut = StringCompraAut.Replace("@ORCAMENTO", sDataOrcamento)

            ' Runs after the WHERE is complete and before the ORDER BY is appended, so ORDER BY
            ' stays the last clause of the statement.
            StringConexao.RetornaSelecao(StringCompraAut, oSel, False)
            StringCompraAut += " ORDER BY TB_PRODUTO_BASICO.DSC_PRODUTO " & vbNewLine

        Catch ex As Exception
            ' Any failure, including in the configuration read, yields an empty string.
            StringCompraAut = String.Empty
        End Try

    End Function

    Public Shared Function Quinzena() As String
        Try
            ' Sales ('V') sum QTD_PEDIDO, while receipts ('R') multiply by QTD_EMBALAGEM to count
            ' units rather than packages. Each subquery is wrapped in ISNULL, so an empty window
            ' returns 0 instead of NULL.
            Quinzena = "select " & vbNewLine & _
                "isnull((select sum(QTD_PEDIDO) from  TB_ITENS_MOVIMENTACAO " & vbNewLine & _
                "         where " & vbNewLine & _
                "				 COD_LOJA = @codloja and  " & vbNewLine & _
                "				 DTA_MOVIMENTACAO > @dtsegunda and  " & vbNewLine & _
                "				 DTA_MOVIMENTACAO <= @dtprimeira and " & vbNewLine & _
                "				 FLG_MOVIMENTACAO = 'V' and " & vbNewLine & _
                "				 COD_PRODUTO = @codproduto),0) primeira_venda, " & vbNewLine & _
                "isnull((select sum(QTD_PEDIDO * QTD_EMBALAGEM) from  TB_ITENS_MOVIMENTACAO  " & vbNewLine & _
                "         where " & vbNewLine & _
                "				 COD_LOJA = @codloja and  " & vbNewLine & _
                "				 DTA_MOVIMENTACAO > @dtsegunda and  " & vbNewLine & _
                "				 DTA_MOVIMENTACAO <= @dtprimeira and " & vbNewLine & _
                "				 FLG_MOVIMENTACAO = 'R'and " & vbNewLine & _
                "				 COD_PRODUTO = @codproduto),0) primeira_compra, " & vbNewLine & _
                "isnull((select sum(QTD_PEDIDO) from  TB_ITENS_MOVIMENTACAO  " & vbNewLine & _
                "         where " & vbNewLine & _
                "				 COD_LOJA = @codloja and  " & vbNewLine & _
                "				 DTA_MOVIMENTACAO > @dtTERCEIRA and  " & vbNewLine & _
                "				 DTA_MOVIMENTACAO <= @dtSEGUNDA and " & vbNewLine & _
                "				 FLG_MOVIMENTACAO = 'V'and " & vbNewLine & _
                "				 COD_PRODUTO = @codproduto),0) segunda_venda, " & vbNewLine & _
                "isnull((select sum(QTD_PEDIDO * QTD_EMBALAGEM) from  TB_ITENS_MOVIMENTACAO  " & vbNewLine & _
                "         where " & vbNewLine & _
                "				 COD_LOJA = @codloja and  " & vbNewLine & _
                "				 DTA_MOVIMENTACAO > @dtTERCEIRA and  " & vbNewLine & _
                "				 DTA_MOVIMENTACAO <= @dtSEGUNDA and " & vbNewLine & _
                "				 FLG_MOVIMENTACAO = 'R'and " & vbNewLine & _
                "				 COD_PRODUTO = @codproduto),0) segunda_compra, " & vbNewLine & _
                "isnull((select sum(QTD_PEDIDO) from  TB_ITENS_MOVIMENTACAO  " & vbNewLine & _
                "         where " & vbNewLine & _
                "				 COD_LOJA = @codloja and  " & vbNewLine & _
                "				 DTA_MOVIMENTACAO > @dtquarta and  " & vbNewLine & _
                "				 DTA_MOVIMENTACAO <= @dtterceira and " & vbNewLine & _
                "				 FLG_MOVIMENTACAO = 'V'and " & vbNewLine & _
                "				 COD_PRODUTO = @codproduto),0) terceira_venda, " & vbNewLine & _
                "isnull((select sum(QTD_PEDIDO * QTD_EMBALAGEM) from  TB_ITENS_MOVIMENTACAO  " & vbNewLine & _
                "         where " & vbNewLine & _
                "				 COD_LOJA = @codloja and  " & vbNewLine & _
                "				 DTA_MOVIMENTACAO > @dtquarta and  " & vbNewLine & _
                "				 DTA_MOVIMENTACAO <= @dtterceira and " & vbNewLine & _
                "				 FLG_MOVIMENTACAO = 'R'and " & vbNewLine & _
                "				 COD_PRODUTO = @codproduto),0) terceira_compra, " & vbNewLine & _
                "isnull((select sum(QTD_PEDIDO) from  TB_ITENS_MOVIMENTACAO  " & vbNewLine & _
                "         where " & vbNewLine & _
                "				 COD_LOJA = @codloja and  " & vbNewLine & _
                "				 DTA_MOVIMENTACAO > @dtqUINTA and  " & vbNewLine & _
                "				 DTA_MOVIMENTACAO <= @dtquarta and " & vbNewLine & _
                "				 FLG_MOVIMENTACAO = 'V'and " & vbNewLine & _
                "				 COD_PRODUTO = @codproduto),0) quarta_venda, " & vbNewLine & _
                "isnull((select sum(QTD_PEDIDO * QTD_EMBALAGEM) from  TB_ITENS_MOVIMENTACAO  " & vbNewLine & _
                "         where " & vbNewLine & _
                "				 COD_LOJA = @codloja and  " & vbNewLine & _
                "				 DTA_MOVIMENTACAO > @dtqUINTA and  " & vbNewLine & _
                "				 DTA_MOVIMENTACAO <= @dtquarta and " & vbNewLine & _
                "				 FLG_MOVIMENTACAO = 'R'and " & vbNewLine & _
                "				 COD_PRODUTO = @codproduto),0) quarta_compra " & vbNewLine

        Catch ex As Exception
            Quinzena = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Builds an UPDATE that sets both the minimum stock and the informed demand of one product in
    ''' one store. Both decimals are written with a dot, so 12,5 becomes 12.5.
    ''' </summary>
    Public Shared Function UpdateMinimo(ByVal dMinimo As Decimal, ByVal dDemInf As Decimal, ByVal sCodLoja As String, ByVal sCodProd As String) As String
        Try
            UpdateMinimo = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbNewLine & _
                " QTA_ESTOQUE_MINIMO = " & dMinimo.ToString.Replace(",", ".") & ", " & vbNewLine & _
                " QTA_DEMANDA_INFORMADA = " & dDemInf.ToString.Replace(",", ".") & vbNewLine & _
                " WHERE " & vbNewLine & _
                " COD_LOJA = '" & TrataAspas(sCodLoja) & "' AND " & vbNewLine & _
                " COD_PRODUTO = '" & TrataAspas(sCodProd) & "' "

        Catch ex As Exception
            UpdateMinimo = String.Empty
        End Try

    End Function
    ''' <summary>
    ''' Maps a month number to its name in upper-case Portuguese, so 3 gives "MARÇO". Any value
    ''' outside 1 to 12 gives an empty string.
    ''' </summary>
    Public Shared Function VerificaMes(ByVal iMes As Integer) As String
        Select Case iMes
            Case Is = 1
                Return "JANEIRO"
            Case Is = 2
                Return "FEVEREIRO"
            Case Is = 3
                Return "MARÇO"
            Case Is = 4
                Return "ABRIL"
            Case Is = 5
                Return "MAIO"
            Case Is = 6
                Return "JUNHO"
            Case Is = 7
                Return "JULHO"
            Case Is = 8
                Return "AGOSTO"
            Case Is = 9
                Return "SETEMBRO"
            Case Is = 10
                Return "OUTUBRO"
            Case Is = 11
                Return "NOVEMBRO"
            Case Is = 12
                Return "DEZEMBRO"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Builds a script that inserts or updates one due-date row of an order. The row is keyed by
    ''' order, store, COD_RELACIONA and IDE_SEQFIS. On insert and on update, DTA_ULT_ALTERACAO is
    ''' set to GETDATE(). This builder has no Try, so an exception reaches the caller.
    ''' </summary>
    Public Shared Function Vencimento(ByVal iIDE_PEDIDO As Integer, _
                                      ByVal sCOD_LOJA As String, _
                                      ByVal sCOD_RELACIONA As String, _
                                      ByVal iIDE_SEQFIS As Integer, _
                                      ByVal sDTA_VENCIMENTO As String, _
                                      ByVal dVLR_VALOR As Decimal, _
                                      ByVal iNRO_PARCELA As Integer) As String
        ' The existence check quotes the integer keys while the INSERT and UPDATE write them bare;
        ' SQL Server converts the quoted digits when comparing. VLR_VALOR uses a dot as the
        ' decimal separator, and the date string is embedded as it was given.
        Vencimento = "IF NOT EXISTS (SELECT IDE_PEDIDO FROM TB_PEDIDO_VENCIMENTO " & vbNewLine & _
                                 "                                 WHERE " & vbNewLine & _
                                 "								 IDE_PEDIDO = '" & iIDE_PEDIDO & "' AND " & vbNewLine & _
                                 "								 COD_LOJA = '" & TrataAspas(sCOD_LOJA) & "' AND " & vbNewLine & _
                                 "								 COD_RELACIONA = '" & TrataAspas(sCOD_RELACIONA) & "' AND " & vbNewLine & _
                                 "								 IDE_SEQFIS = '" & iIDE_SEQFIS & "')" & vbNewLine &
                      "BEGIN" & vbNewLine & _
                      "		INSERT INTO TB_PEDIDO_VENCIMENTO(" & vbNewLine & _
                      "					IDE_PEDIDO," & vbNewLine & _
                      "					COD_LOJA," & vbNewLine & _
                      "					COD_RELACIONA," & vbNewLine & _
                      "					IDE_SEQFIS," & vbNewLine & _
                      "					DTA_VENCIMENTO," & vbNewLine & _
                      "					VLR_VALOR," & vbNewLine & _
                      "					NRO_PARCELA," & vbNewLine & _
                      "					DTA_ULT_ALTERACAO)" & vbNewLine & _
                      "					VALUES(" & vbNewLine & _
                      "					" & iIDE_PEDIDO & "," & vbNewLine & _
                      "					'" & TrataAspas(sCOD_LOJA) & "'," & vbNewLine & _
                      "					'" & TrataAspas(sCOD_RELACIONA) & "'," & vbNewLine & _
                      "					" & iIDE_SEQFIS & "," & vbNewLine & _
                      "					'" & TrataAspas(sDTA_VENCIMENTO) & "'," & vbNewLine & _
                      "					" & dVLR_VALOR.ToString.Replace(",", ".") & "," & vbNewLine & _
                      "					" & iNRO_PARCELA & "," & vbNewLine & _
                      "					GETDATE())" & vbNewLine & _
                      "END" & vbNewLine & _
                      "ELSE" & vbNewLine & _
                      "BEGIN" & vbNewLine & _
                      "		UPDATE TB_PEDIDO_VENCIMENTO SET" & vbNewLine & _
                      "		DTA_VENCIMENTO = '" & TrataAspas(sDTA_VENCIMENTO) & "'," & vbNewLine & _
                      "		VLR_VALOR = " & dVLR_VALOR.ToString.Replace(",", ".") & "," & vbNewLine & _
                      "		NRO_PARCELA = " & iNRO_PARCELA & "," & vbNewLine & _
                      "		DTA_ULT_ALTERACAO = GETDATE()" & vbNewLine & _
                      "		WHERE " & vbNewLine & _
                      "		IDE_PEDIDO = " & iIDE_PEDIDO & " AND " & vbNewLine & _
                      "		COD_LOJA = '" & TrataAspas(sCOD_LOJA) & "' AND " & vbNewLine & _
                      "		COD_RELACIONA = '" & TrataAspas(sCOD_RELACIONA) & "' AND " & vbNewLine & _
                      "		IDE_SEQFIS = " & iIDE_SEQFIS & vbNewLine & _
                      "END" & vbNewLine
    End Function

    ''' <summary>
    ''' Builds the lookup of a store's description by its code.
    ''' </summary>
    Public Shared Function DscLoja(ByVal sCodLoja As String) As String
        Try
            DscLoja = " SELECT DSC_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = '" & TrataAspas(sCodLoja) & "'"
        Catch ex As Exception
            DscLoja = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a SQL string literal: D'AGUA becomes
    ''' D''AGUA. Every quoted literal in this class passes through it.
    ''' </summary>
    Private Shared Function TrataAspas(ByVal sValor As String) As String
        Return Replace(sValor, "'", "''")
    End Function
#End Region
#Region "Metodos Publicos"
#End Region
#Region "Eventos"
#End Region
End Class
