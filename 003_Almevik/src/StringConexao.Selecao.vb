' Builds the text of one T-SQL SELECT that returns products with their per-store stock, prices,
' fiscal data and, when asked, promotion and lot data, and hands it back through the ByRef
' sSelecao. The single method adds to the statement in a fixed order: the column list, then FROM
' with left joins, then a placeholder for the lot join, then the criteria from RetornaSelecao,
' then the store and product filters, then an optional ORDER BY, and last the lot join put into
' the placeholder. Flags decide which columns and joins go in, and each optional column block is
' added under the same condition as the join that supplies its tables. Text values go into the
' statement as literals, with single quotes doubled.
Imports Sistema.ProPublicas

Partial Public Class StringConexao

    ''' <summary>
    ''' sSelecao is overwritten, not appended to: whatever the caller passes in is replaced by the
    ''' new statement. Strutura supplies the promotion code and type and the expiry month, and it is
    ''' also passed on to RetornaSelecao. bTributacao set to True drops the
    ''' PIS/COFINS/CFOP/IBPT/prescription columns and their joins but keeps COD_SITUACAO,
    ''' COD_TRIBUTACAO and PER_TRIBUTACAO. bLote adds NRO_LOTE and DTA_VENCIMENTO, and sUFDest
    ''' overrides the state used to match TB_REDUCAO.
    ''' </summary>
    Public Shared Function SelectSelecao(ByRef sSelecao As String, ByVal Strutura As PadraoSelecao, ByVal sCodLoja As String, Optional ByVal bAlternativo As Boolean = False, Optional ByVal bTributacao As Boolean = False, Optional ByVal sCodProd As String = "", Optional ByVal bInventario As Boolean = False, Optional ByVal bPromo As Boolean = False, Optional ByVal sUFDest As String = "", Optional ByVal bLote As Boolean = False) As Boolean

        ' dtmVencimento and strDia are used only when Strutura.sVencimento is given. strFiltroLote
        ' left empty also acts as the flag for "no expiry-month lot join", which is tested at the
        ' placeholder step and at the default lot join.
        Dim dtmVencimento As Date = Nothing
        Dim strDia As String = New String(CStr(String.Empty).ToCharArray), strFiltroLote As String = New String(CStr(String.Empty).ToCharArray)

        Try
            ' The result is set to False first, but the method either reaches Return True or
            ' throws, so callers never get False back.
            SelectSelecao = False

            ' Every column fragment ends with a comma and vbCrLf, because more columns may follow.
            ' TB_GRUPO_PRODUTO.DSC_GRUPO_PRODUTO, added after the FROM is reached, is the one
            ' column with no comma, so it must stay last. ISNULL gives numeric defaults of 0, or 1
            ' for QTA_EMBALAGEM and PER_CONVERSOR. The CASE columns turn FLAG_ARREDONDAMENTO 'S'
            ' into 'A' and anything else into 'T'. A null or empty FLAG_MAXIMO or FLAG_DESCONTO
            ' becomes 'S'. The CONVERT precision comes from iCasasVlr and iCasasQtd; with
            ' iCasasVlr = 2, VALOR_VENDA comes back as DECIMAL(13,2).
            sSelecao = " SELECT " & vbCrLf &
                       " TB_FABRICANTE.DSC_FANTASIA, " & vbCrLf &
                       " TB_ATRIBUTO_1.DSC_ATRIBUTO_1, " & vbCrLf &
                       " TB_ATRIBUTO_2.DSC_ATRIBUTO_2, " & vbCrLf &
                       " TB_ENDERECO_PRODUTO.DSC_ENDERECO_PRODUTO, " & vbCrLf &
                       " TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO, " & vbCrLf &
                       " TB_PRODUTO_BASICO.COD_PRODUTO, " & vbCrLf &
                       " TB_PRODUTO_BASICO.COD_LINHA_PRODUTO, " & vbCrLf &
                       " TB_PRODUTO_BASICO.COD_ATRIBUTO_1, " & vbCrLf &
                       " TB_PRODUTO_BASICO.COD_ATRIBUTO_2, " & vbCrLf &
                       " TB_PRODUTO_BASICO.COD_FABRICANTE, " & vbCrLf &
                       " TB_PRODUTO_BASICO.COD_UNIDADE, " & vbCrLf &
                       " TB_PRODUTO_BASICO.DSC_PRODUTO, " & vbCrLf &
                       " TB_PRODUTO_BASICO.DSC_TECNICO, " & vbCrLf &
                       " TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO, " & vbCrLf &
                       " TB_PRODUTO_BASICO.COD_TIPO_PRODUTO, " & vbCrLf &
                       " TB_PRODUTO_BASICO.DSC_OBSERVACAO, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_BASICO.QTA_INFO, 0) AS QTA_INFO, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_BASICO.NRO_ALTURA, 0) AS NRO_ALTURA, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_BASICO.NRO_LARGURA, 0) AS NRO_LARGURA, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_BASICO.NRO_COMPRIMENTO, 0) AS NRO_COMPRIMENTO, " & vbCrLf &
                       " TB_PRODUTO_BASICO.DTA_ULT_ALTERACAO, " & vbCrLf &
                       " TB_PRODUTO_BASICO.COD_CLASSIFICACAO, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_BASICO.FLAG_ARREDONDAMENTO,'T') AS FLAG_ARREDONDAMENTO, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_BASICO.FLAG_PROPRIO,'T') AS FLAG_PROPRIO, " & vbCrLf &
                       " (CASE WHEN ISNULL(TB_PRODUTO_BASICO.FLAG_ARREDONDAMENTO,'N') = 'S' THEN 'A' ELSE 'T' END) AS FLG_ARREDONDAMENTO, " & vbCrLf &
                       " (CASE WHEN ISNULL(TB_PRODUTO_BASICO.FLAG_PROPRIO,'N') = 'S' THEN 'P' ELSE 'T' END) AS FLG_PROPRIO, " & vbCrLf &
                       " TB_PRODUTO_BASICO.COD_UNIDADE_MEDIDA, " & vbCrLf &
                       " TB_PRODUTO_BASICO.COD_LARGURA, " & vbCrLf &
                       " TB_PRODUTO_BASICO.COD_ALTURA, " & vbCrLf &
                       " TB_PRODUTO_BASICO.COD_COMPRIMENTO, " & vbCrLf &
                       " TB_PRODUTO_BASICO.FLG_REDUCAO, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_BASICO.DSC_CEST,'') AS DSC_CEST, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_BASICO.COD_TUSS,'') AS COD_TUSS, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_BASICO.COD_LOJA_REMOTA,'') AS COD_LOJA_REMOTA, " & vbCrLf &
                       " TB_PRODUTO_ESTOQUE.COD_PRODUTO, " & vbCrLf &
                       " TB_PRODUTO_ESTOQUE.COD_LOJA, " & vbCrLf &
                       " TB_PRODUTO_ESTOQUE.DTA_COMPRA, " & vbCrLf &
                       " TB_PRODUTO_ESTOQUE.DTA_ATUAL, " & vbCrLf &
                       " TB_PRODUTO_ESTOQUE.DTA_VALIDADE, " & vbCrLf &
                       " (CASE WHEN ISNULL(TB_PRODUTO_ESTOQUE.FLAG_MAXIMO,'S') = '' THEN 'S' ELSE ISNULL(TB_PRODUTO_ESTOQUE.FLAG_MAXIMO,'S') END) AS FLAG_MAXIMO, " & vbCrLf &
                       " TB_PRODUTO_ESTOQUE.FLAG_CONTROLE, " & vbCrLf &
                       " TB_PRODUTO_ESTOQUE.FLAG_KIT, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_ESTOQUE.PORCENTO_DESCONTO, 0) AS PORCENTO_DESCONTO, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_ESTOQUE.DESCONTO_MAXIMO,0) AS DESCONTO_MAXIMO, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PRECO_ANTERIOR,0) AS VALOR_PRECO_ANTERIOR, " & vbCrLf &
                       " CONVERT(DECIMAL(13," & iCasasVlr & "),ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA, 0)) AS VALOR_VENDA, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_DESCONTO_1, 0) AS VALOR_DESCONTO_1, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA, 0) AS VALOR_COMPRA, " & vbCrLf &
                       " TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO, " & vbCrLf &
                       " TB_PRODUTO_ESTOQUE.CURVA_ABCQ, " & vbCrLf &
                       " TB_PRODUTO_ESTOQUE.CURVA_ABCV, " & vbCrLf &
                       " TB_PRODUTO_ESTOQUE.CURVA_RANKQ, " & vbCrLf &
                       " TB_PRODUTO_ESTOQUE.CURVA_RANKV, " & vbCrLf &
                       " TB_PRODUTO_ESTOQUE.DTA_ESTOQUE_ZERADO, " & vbCrLf &
                       " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_COMPRA, " & vbCrLf &
                       " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_ENTRADA, " & vbCrLf &
                       " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_VENDA, " & vbCrLf &
                       " TB_PRODUTO_ESTOQUE.FLAG_ENDERECO, " & vbCrLf &
                       " TB_PRODUTO_ESTOQUE.FLG_MARGEM, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU, 0) AS VALOR_PMU, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_CALCULADA, 0) AS QTA_DEMANDA_CALCULADA, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA, 0) AS QTA_DEMANDA_INFORMADA, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMPE, 0) AS QTA_EMPE, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_ESTOQUE.QTA_FALTA, 0) AS QTA_FALTA, " & vbCrLf &
                       " CONVERT(DECIMAL(11," & iCasasQtd & "),ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE, 0)) AS QTA_ESTOQUE, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE, 0) AS ESTOQUE_REAL, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE_MINIMO, 0) AS QTA_ESTOQUE_MINIMO, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_ESTOQUE.QTA_PENDENTE, 0) AS QTA_PENDENTE, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU, 0) AS VALOR_PMU, " & vbCrLf &
                       " TB_PRODUTO_ESTOQUE.COD_LOTE, " & vbCrLf &
                       " TB_PRODUTO_ESTOQUE.FLAG_ETIQUETA, " & vbCrLf &
                       " TB_PRODUTO_ESTOQUE.DTA_ALTERACAO_VALOR, " & vbCrLf &
                       " TB_PRODUTO_ESTOQUE.DTA_ULT_ALTERACAO, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_ESTOQUE.PER_MARGEM, 0) AS PER_MARGEM, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_ESTOQUE.PER_CONVERSOR, 1) AS PER_CONVERSOR, " & vbCrLf &
                       " TB_PRODUTO_ESTOQUE.STATUS_PRODUTO, " & vbCrLf &
                       " TB_PRODUTO_ESTOQUE.DTA_ALTERACAO_VENDA, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA_ANTERIOR, 0) AS VALOR_VENDA_ANTERIOR, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_ESTOQUE.FLAG_FIDELIDADE,'N') AS FLAG_FIDELIDADE, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_SUBSTITUICAO_RETIDA, 0) AS VALOR_SUBSTITUICAO_RETIDA, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_ICMS_RETIDA, 0) AS VALOR_ICMS_RETIDA, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_ICMS_SUBSTITUTO, 0) AS VALOR_ICMS_SUBSTITUTO, " & vbCrLf &
                       " TB_PRODUTO_DETALHE.DSC_DETALHE, " & vbCrLf &
                       " TB_PRODUTO_DETALHE.DSC_OBS1, " & vbCrLf &
                       " TB_PRODUTO_DETALHE.COD_DETALHE, " & vbCrLf &
                       " TB_CLASSIFICACAO.DSC_CLASSIFICACAO, " & vbCrLf &
                       " TB_EMPRESAS.DSC_LOJA, " & vbCrLf &
                       " TB_EMPRESAS.DSC_FANTASIA AS FANTASIA_EMPRESA, " & vbCrLf &
                       " (CASE WHEN ISNULL(TB_LINHA_PRODUTO.FLAG_DESCONTO,'S') = '' THEN 'S' ELSE ISNULL(TB_LINHA_PRODUTO.FLAG_DESCONTO,'S') END) AS FLAG_DESCONTO, " & vbCrLf &
                       " ISNULL(TB_LINHA_PRODUTO.PER_DESCONTO,0) AS PER_DESCONTO_LINHA, " & vbCrLf &
                       " TB_PRODUTO_RELACIONA.FLAG_DETALHE, " & vbCrLf &
                       " ISNULL(TB_PRODUTO_RELACIONA.QTA_DETALHE,0) AS QTA_DETALHE," & vbCrLf &
                       " ISNULL(TB_PRODUTO_RELACIONA.QTD_DURACAO,0) AS QTD_DURACAO," & vbCrLf &
                       " TB_UNIDADE_MEDIDA.DSC_UNIDADE_MEDIDA, " & vbCrLf &
                       " '' AS NRO_NSU, " & vbCrLf &
                       " ISNULL(TB_REDUCAO.PER_REDUCAO, 0) AS PER_REDUCAO, " & vbCrLf

            ' These columns read TB_LOTE, which appears only through the lot join put into the
            ' @LOTE placeholder. bLote always causes that placeholder to be added. Style 103
            ' returns the expiry as dd/mm/yyyy text, and a row with no matching lot gives empty
            ' strings.
            If bLote Then
                sSelecao = sSelecao & " ISNULL(TB_LOTE.NRO_LOTE,'') AS NRO_LOTE, " & vbCrLf &
                                      " ISNULL(Convert(VARCHAR, TB_LOTE.DTA_VENCIMENTO, 103),'') AS DTA_VENCIMENTO, " & vbCrLf
            End If

            ' The promotion columns must match the join added later under the same tests. Both
            ' places treat a type other than "L" as a per-product promotion, and in VB a Nothing
            ' type also compares unequal to "L".
            If Strutura.sCodPromo <> String.Empty Then
                If Strutura.sTipoPromo <> "L" Then
                    ' VLR_FINAL is 0 when the product has no row in the promotion. VLR_FINAL1
                    ' falls back to the normal sale price, so callers get a usable price either
                    ' way.
                    sSelecao = sSelecao & " ISNULL(TB_PROMO_PRODUTO.VLR_FINAL, 0) AS VLR_FINAL,"
                    sSelecao = sSelecao & " ISNULL(TB_PROMO_PRODUTO.VLR_FINAL, ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA, 0)) AS VLR_FINAL1,"
                Else
                    ' The line promotion takes a percentage off the sale price; for example,
                    ' VALOR_VENDA 50.00 with NRO_DESCONTO 10 gives 50.00 - 5.00 = 45.00. When the
                    ' line has no discount row, VLR_FINAL is NULL and VLR_FINAL1 gives the plain
                    ' VALOR_VENDA.
                    sSelecao = sSelecao & "CONVERT(DECIMAL(12,2),TB_PRODUTO_ESTOQUE.VALOR_VENDA - (TB_PRODUTO_ESTOQUE.VALOR_VENDA * (TB_PROMO_LINHA.NRO_DESCONTO / 100))) AS VLR_FINAL,"
                    sSelecao = sSelecao & "CONVERT(DECIMAL(12,2),CASE WHEN TB_PROMO_LINHA.NRO_DESCONTO IS NULL THEN ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA, 0) ELSE TB_PRODUTO_ESTOQUE.VALOR_VENDA - (TB_PRODUTO_ESTOQUE.VALOR_VENDA * (TB_PROMO_LINHA.NRO_DESCONTO / 100)) END) AS VLR_FINAL1,"
                End If
            Else
                ' Without a promotion code only VLR_FINAL exists, as the constant 0, written with
                ' T-SQL's alias = expression form. VLR_FINAL1 is not selected at all in this case.
                sSelecao = sSelecao & "VLR_FINAL = 0,"
            End If

            ' This column needs TB_CODIGO_ALTERNATIVO, which is joined further down under the same
            ' bAlternativo test.
            If bAlternativo Then
                sSelecao = sSelecao & " TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO," & vbCrLf
            End If

            ' The full fiscal block needs TB_PIS, TB_COFINS, TB_CFOP, TB_CFOP1, TB_IMPOSTO and
            ' TB_RECEITUARIO. Those are joined only in the matching Not bTributacao branch of the
            ' FROM part.
            If Not bTributacao Then

                ' For CFOP, the product-specific operation (TB_CFOP1, reached through
                ' TB_DADOS_OPERACAO) wins over the store's main operation (TB_CFOP). The choice is
                ' made field by field on whether the TB_CFOP1 value is null.
                sSelecao = sSelecao &
                                "  TB_OPERACAO_FISCAL.COD_ORIGEM," & vbCrLf &
                                "  TB_OPERACAO_FISCAL.COD_MVA," & vbCrLf &
                                "  TB_OPERACAO_FISCAL.COD_PIS," & vbCrLf &
                                "  ISNULL(TB_PIS.PER_PIS,0) AS PER_PIS," & vbCrLf &
                                "  TB_OPERACAO_FISCAL.FLG_PIS," & vbCrLf &
                                "  TB_OPERACAO_FISCAL.COD_COFINS," & vbCrLf &
                                "  ISNULL(TB_COFINS.PER_COFINS,0) AS PER_COFINS," & vbCrLf &
                                "  TB_OPERACAO_FISCAL.FLG_COFINS," & vbCrLf &
                                "  ISNULL(TB_OPERACAO_FISCAL.VLR_IPI,0) AS VLR_IPI," & vbCrLf &
                                "  ISNULL(TB_OPERACAO_FISCAL.PER_SITUACAO,0) AS PER_SITUACAO," & vbCrLf &
                                " (CASE WHEN TB_CFOP1.IDE_CFOP IS NOT NULL THEN TB_CFOP1.IDE_CFOP ELSE TB_CFOP.IDE_CFOP END) AS IDE_CFOP, " & vbCrLf &
                                " (CASE WHEN TB_CFOP1.COD_CFOP IS NOT NULL THEN TB_CFOP1.COD_CFOP ELSE TB_CFOP.COD_CFOP END) AS COD_CFOP, " & vbCrLf &
                                " (CASE WHEN TB_CFOP1.DSC_CFOP IS NOT NULL THEN TB_CFOP1.DSC_CFOP ELSE TB_CFOP.DSC_CFOP END) AS DSC_CFOP, " & vbCrLf

                ' Each of the three fiscal codes is chosen in this order of preference. First
                ' comes TB_PRODUTO_AUXILIAR, but only for a store in SC with COD_REGIME '1' whose
                ' auxiliary row still has stock left. Then comes the product's own
                ' TB_DADOS_OPERACAO value, and then the store's main TB_OPERACAO_FISCAL value. For
                ' example, auxiliary QTA_ESTOQUE 10 with QTA_VENDIDO 10 gives 0, which is not
                ' above zero, so the next source is used.
                sSelecao = sSelecao & " CASE WHEN TB_EMPRESAS.UF = 'SC' AND TB_EMPRESAS.COD_REGIME = '1' AND TB_PRODUTO_AUXILIAR.COD_PRODUTO IS NOT NULL AND (TB_PRODUTO_AUXILIAR.QTA_ESTOQUE - TB_PRODUTO_AUXILIAR.QTA_VENDIDO) > 0  " & "THEN TB_PRODUTO_AUXILIAR.COD_SITUACAO  ELSE (CASE WHEN TB_DADOS_OPERACAO.COD_SITUACAO IS NOT NULL  " & "THEN TB_DADOS_OPERACAO.COD_SITUACAO  ELSE TB_OPERACAO_FISCAL.COD_SITUACAO END) END AS COD_SITUACAO, " & vbCrLf &
                                  " CASE When TB_EMPRESAS.UF = 'SC' AND TB_EMPRESAS.COD_REGIME = '1' AND TB_PRODUTO_AUXILIAR.COD_PRODUTO IS NOT NULL AND (TB_PRODUTO_AUXILIAR.QTA_ESTOQUE - TB_PRODUTO_AUXILIAR.QTA_VENDIDO) > 0  " & "THEN TB_PRODUTO_AUXILIAR.COD_TRIBUTACAO  ELSE (CASE WHEN TB_DADOS_OPERACAO.COD_TRIBUTACAO IS NOT NULL  " & "THEN TB_DADOS_OPERACAO.COD_TRIBUTACAO  ELSE TB_OPERACAO_FISCAL.COD_TRIBUTACAO END) END AS COD_TRIBUTACAO, " & vbCrLf &
                                  " CASE WHEN TB_EMPRESAS.UF = 'SC' AND TB_EMPRESAS.COD_REGIME = '1' AND TB_PRODUTO_AUXILIAR.COD_PRODUTO IS NOT NULL AND (TB_PRODUTO_AUXILIAR.QTA_ESTOQUE - TB_PRODUTO_AUXILIAR.QTA_VENDIDO) > 0  " & "THEN TB_PRODUTO_AUXILIAR.PER_TRIBUTACAO  ELSE ISNULL((CASE WHEN TB_DADOS_OPERACAO.PER_TRIBUTACAO IS NOT NULL  " & "THEN TB_DADOS_OPERACAO.PER_TRIBUTACAO  ELSE TB_OPERACAO_FISCAL.PER_TRIBUTACAO END),0) END AS PER_TRIBUTACAO, " & vbCrLf

                ' These columns come from the controlled-product, prescription and tax-estimate
                ' tables. A product with no row in them gets NULL text columns and 0 percentages.
                sSelecao = sSelecao &
                                "  TB_CONTROLADO.COD_MS," & vbCrLf &
                                "  TB_CONTROLADO.COD_RECEITUARIO," & vbCrLf &
                                "  TB_RECEITUARIO.DSC_RECEITUARIO," & vbCrLf &
                                "  ISNULL(TB_CONTROLADO.QTD_PADRAO,0) AS QTD_PADRAO," & vbCrLf &
                                "  TB_IMPOSTO.DSC_FONTE, " & vbCrLf &
                                "  TB_IMPOSTO.DSC_CHAVE, " & vbCrLf &
                                "  ISNULL(TB_IMPOSTO.PER_NACIONAL,0) AS PER_NACIONAL, " & vbCrLf &
                                "  ISNULL(TB_IMPOSTO.PER_ESTADUAL,0) AS PER_ESTADUAL, " & vbCrLf &
                                "  ISNULL(TB_IMPOSTO.PER_MUNICIPAL,0) AS PER_MUNICIPAL, " & vbCrLf
            Else

                ' This is the same three-way choice of fiscal codes as in the other branch. It is
                ' kept here because those columns are selected whether or not bTributacao is set.
                sSelecao = sSelecao & " CASE WHEN TB_EMPRESAS.UF = 'SC' AND TB_EMPRESAS.COD_REGIME = '1' AND TB_PRODUTO_AUXILIAR.COD_PRODUTO IS NOT NULL AND (TB_PRODUTO_AUXILIAR.QTA_ESTOQUE - TB_PRODUTO_AUXILIAR.QTA_VENDIDO) > 0  " & "THEN TB_PRODUTO_AUXILIAR.COD_SITUACAO  ELSE (CASE WHEN TB_DADOS_OPERACAO.COD_SITUACAO IS NOT NULL  " & "THEN TB_DADOS_OPERACAO.COD_SITUACAO  ELSE TB_OPERACAO_FISCAL.COD_SITUACAO END) END AS COD_SITUACAO, " & vbCrLf &
                                  " CASE When TB_EMPRESAS.UF = 'SC' AND TB_EMPRESAS.COD_REGIME = '1' AND TB_PRODUTO_AUXILIAR.COD_PRODUTO IS NOT NULL AND (TB_PRODUTO_AUXILIAR.QTA_ESTOQUE - TB_PRODUTO_AUXILIAR.QTA_VENDIDO) > 0  " & "THEN TB_PRODUTO_AUXILIAR.COD_TRIBUTACAO  ELSE (CASE WHEN TB_DADOS_OPERACAO.COD_TRIBUTACAO IS NOT NULL  " & "THEN TB_DADOS_OPERACAO.COD_TRIBUTACAO  ELSE TB_OPERACAO_FISCAL.COD_TRIBUTACAO END) END AS COD_TRIBUTACAO, " & vbCrLf &
                                  " CASE WHEN TB_EMPRESAS.UF = 'SC' AND TB_EMPRESAS.COD_REGIME = '1' AND TB_PRODUTO_AUXILIAR.COD_PRODUTO IS NOT NULL AND (TB_PRODUTO_AUXILIAR.QTA_ESTOQUE - TB_PRODUTO_AUXILIAR.QTA_VENDIDO) > 0  " & "THEN TB_PRODUTO_AUXILIAR.PER_TRIBUTACAO  ELSE ISNULL((CASE WHEN TB_DADOS_OPERACAO.PER_TRIBUTACAO IS NOT NULL  " & "THEN TB_DADOS_OPERACAO.PER_TRIBUTACAO  ELSE TB_OPERACAO_FISCAL.PER_TRIBUTACAO END),0) END AS PER_TRIBUTACAO, " & vbCrLf

            End If

            ' From here on every table is LEFT OUTER JOINed from TB_PRODUTO_BASICO, so a product
            ' with no stock, class or store row is still returned with nulls, unless a later
            ' filter removes it. TB_EMPRESAS is reached through the stock row's COD_LOJA. The
            ' TB_REDUCAO join ends with AND on purpose: the next step must append its state
            ' condition.
            sSelecao = sSelecao &
                       " TB_GRUPO_PRODUTO.DSC_GRUPO_PRODUTO " & vbCrLf &
                       " FROM TB_PRODUTO_BASICO " & vbCrLf &
                       " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbCrLf &
                       " TB_PRODUTO_BASICO.COD_PRODUTO=TB_PRODUTO_ESTOQUE.COD_PRODUTO " & vbCrLf &
                       " LEFT OUTER JOIN TB_CLASSIFICACAO ON " & vbCrLf &
                       " TB_CLASSIFICACAO.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO " & vbCrLf &
                       " LEFT OUTER JOIN TB_PRODUTO_RELACIONA ON " & vbCrLf &
                       " TB_PRODUTO_BASICO.COD_PRODUTO = TB_PRODUTO_RELACIONA.COD_PRODUTO " & vbCrLf &
                       " LEFT OUTER JOIN TB_PRODUTO_DETALHE ON " & vbCrLf &
                       " TB_PRODUTO_RELACIONA.COD_DETALHE = TB_PRODUTO_DETALHE.COD_DETALHE " & vbCrLf &
                       " LEFT OUTER JOIN TB_EMPRESAS ON " & vbCrLf &
                       " TB_PRODUTO_ESTOQUE.COD_LOJA=TB_EMPRESAS.COD_LOJA " & vbCrLf &
                       " LEFT OUTER JOIN TB_FABRICANTE ON " & vbCrLf &
                       " TB_FABRICANTE.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE " & vbCrLf &
                       " LEFT OUTER JOIN TB_LINHA_PRODUTO ON " & vbCrLf &
                       " TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO " & vbCrLf &
                       " LEFT OUTER JOIN TB_ATRIBUTO_1 ON " & vbCrLf &
                       " TB_ATRIBUTO_1.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1 " & vbCrLf &
                       " LEFT OUTER JOIN TB_ATRIBUTO_2 ON " & vbCrLf &
                       " TB_ATRIBUTO_2.COD_ATRIBUTO_2= TB_PRODUTO_BASICO.COD_ATRIBUTO_2 " & vbCrLf &
                       " LEFT OUTER JOIN TB_ENDERECO_PRODUTO ON " & vbCrLf &
                       " TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO = TB_ENDERECO_PRODUTO.COD_ENDERECO_PRODUTO " & vbCrLf &
                       " LEFT OUTER JOIN TB_GRUPO_PRODUTO ON " & vbCrLf &
                       " TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO = TB_GRUPO_PRODUTO.COD_GRUPO_PRODUTO " & vbCrLf &
                       " LEFT OUTER JOIN TB_UNIDADE_MEDIDA ON " & vbCrLf &
                       " TB_UNIDADE_MEDIDA.COD_UNIDADE_MEDIDA = TB_PRODUTO_BASICO.COD_UNIDADE_MEDIDA " & vbCrLf &
                       " LEFT OUTER JOIN TB_REDUCAO ON " & vbCrLf &
                       " TB_REDUCAO.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND " & vbCrLf &
                       " TB_REDUCAO.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO AND " & vbCrLf


            ' This completes the TB_REDUCAO join. A given destination state is matched as a
            ' literal; otherwise the store's own state from TB_EMPRESAS is used.
            If sUFDest <> String.Empty Then
                sSelecao = sSelecao & " TB_REDUCAO.UF = '" & sUFDest.Replace("'", "''") & "' " & vbCrLf
            Else
                sSelecao = sSelecao & " TB_REDUCAO.UF = TB_EMPRESAS.UF " & vbCrLf
            End If

            ' The join is on both product and store, so COD_ALTERNATIVO is the code for the row's
            ' store. It matches the column added above under the same flag.
            If bAlternativo Then
                sSelecao = sSelecao & " LEFT OUTER JOIN TB_CODIGO_ALTERNATIVO On " & vbCrLf &
                                      " TB_CODIGO_ALTERNATIVO.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO And " & vbCrLf &
                                      " TB_CODIGO_ALTERNATIVO.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & vbCrLf
            End If

            ' TB_OPERACAO_FISCAL is limited to the store's row marked FLG_PRINCIPAL 'S'.
            ' TB_DADOS_OPERACAO must match it on every operation flag and on the product, so a
            ' product-specific override applies only to that same operation.
            If Not bTributacao Then
                ' TB_PIS and TB_COFINS are keyed by code and also by the operation's FLG_OPERACAO.
                ' TB_IMPOSTO is matched by the class description text and the store's state. Its
                ' validity window compares yyyymmdd strings (style 112), so the first and last
                ' days count and the time of day is ignored.
                sSelecao = sSelecao & " LEFT OUTER JOIN TB_OPERACAO_FISCAL " & vbCrLf &
                                      "  On  TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO" & vbCrLf &
                                      "  And TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA" & vbCrLf &
                                      "  And TB_OPERACAO_FISCAL.FLG_PRINCIPAL='S'" & vbCrLf &
                                      "  LEFT OUTER JOIN TB_DADOS_OPERACAO ON " & vbCrLf &
                                      "  TB_DADOS_OPERACAO.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & vbCrLf &
                                      "  TB_DADOS_OPERACAO.FLG_TIPO_OPERACAO = TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO AND " & vbCrLf &
                                      "  TB_DADOS_OPERACAO.FLG_OPERACAO = TB_OPERACAO_FISCAL.FLG_OPERACAO AND " & vbCrLf &
                                      "  TB_DADOS_OPERACAO.FLG_CGCPF = TB_OPERACAO_FISCAL.FLG_CGCPF AND " & vbCrLf &
                                      "  TB_DADOS_OPERACAO.FLG_ESTADO = TB_OPERACAO_FISCAL.FLG_ESTADO AND " & vbCrLf &
                                      "  TB_DADOS_OPERACAO.COD_LOJA = TB_OPERACAO_FISCAL.COD_LOJA AND " & vbCrLf &
                                      "  TB_DADOS_OPERACAO.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO " & vbCrLf &
                                      " LEFT OUTER JOIN TB_CFOP " & vbCrLf &
                                      "  ON TB_CFOP.IDE_CFOP=TB_OPERACAO_FISCAL.IDE_CFOP" & vbCrLf &
                                      " LEFT OUTER JOIN TB_CFOP AS TB_CFOP1 " & vbCrLf &
                                      "  ON TB_CFOP1.IDE_CFOP=TB_DADOS_OPERACAO.IDE_CFOP" & vbCrLf &
                                      " LEFT OUTER JOIN TB_COFINS " & vbCrLf &
                                      "  ON TB_COFINS.COD_COFINS=TB_OPERACAO_FISCAL.COD_COFINS" & vbCrLf &
                                      "  AND TB_COFINS.FLAG_COFINS=TB_OPERACAO_FISCAL.FLG_OPERACAO" & vbCrLf &
                                      " LEFT OUTER JOIN TB_PIS " & vbCrLf &
                                      "  ON TB_PIS.COD_PIS=TB_OPERACAO_FISCAL.COD_PIS" & vbCrLf &
                                      "  AND TB_PIS.FLAG_PIS=TB_OPERACAO_FISCAL.FLG_OPERACAO" & vbCrLf &
                                      " LEFT OUTER JOIN TB_IMPOSTO " & vbCrLf &
                                      "  ON TB_IMPOSTO.DSC_CLASSIFICACAO=TB_CLASSIFICACAO.DSC_CLASSIFICACAO" & vbCrLf &
                                      "  AND TB_IMPOSTO.UF=TB_EMPRESAS.UF" & vbCrLf &
                                      "  AND CONVERT(VARCHAR,TB_IMPOSTO.DTA_INICIO, 112)<= CONVERT(VARCHAR, GETDATE(), 112)" & vbCrLf &
                                      "  AND CONVERT(VARCHAR,TB_IMPOSTO.DTA_FINAL, 112)>= CONVERT(VARCHAR, GETDATE(), 112)" & vbCrLf

                ' The prescription type is reached only through TB_CONTROLADO, so a product that
                ' is not controlled gets NULL for both.
                sSelecao = sSelecao & " LEFT OUTER JOIN TB_CONTROLADO " & vbCrLf &
                                      "  ON TB_CONTROLADO.COD_PRODUTO=TB_PRODUTO_BASICO.COD_PRODUTO" & vbCrLf &
                                      "  AND TB_CONTROLADO.COD_LOJA=TB_PRODUTO_ESTOQUE.COD_LOJA" & vbCrLf &
                                      " LEFT OUTER JOIN TB_RECEITUARIO " & vbCrLf &
                                      "  ON TB_RECEITUARIO.COD_RECEITUARIO=TB_CONTROLADO.COD_RECEITUARIO" & vbCrLf
            Else

                ' The join conditions here are the same as in the other branch, so the fiscal
                ' codes are chosen the same way with or without bTributacao. The PIS, COFINS, CFOP
                ' and tax-estimate tables are left out.
                sSelecao = sSelecao & " LEFT OUTER JOIN TB_OPERACAO_FISCAL " & vbCrLf &
                                      " ON  TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO" & vbCrLf &
                                      " AND  TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA" & vbCrLf &
                                      " AND TB_OPERACAO_FISCAL.FLG_PRINCIPAL='S' " & vbCrLf &
                                      " LEFT OUTER JOIN TB_DADOS_OPERACAO ON " & vbCrLf &
                                      " TB_DADOS_OPERACAO.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & vbCrLf &
                                      " TB_DADOS_OPERACAO.FLG_TIPO_OPERACAO = TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO AND " & vbCrLf &
                                      " TB_DADOS_OPERACAO.FLG_OPERACAO = TB_OPERACAO_FISCAL.FLG_OPERACAO AND " & vbCrLf &
                                      " TB_DADOS_OPERACAO.FLG_CGCPF = TB_OPERACAO_FISCAL.FLG_CGCPF AND " & vbCrLf &
                                      " TB_DADOS_OPERACAO.FLG_ESTADO = TB_OPERACAO_FISCAL.FLG_ESTADO AND " & vbCrLf &
                                      " TB_DADOS_OPERACAO.COD_LOJA = TB_OPERACAO_FISCAL.COD_LOJA AND " & vbCrLf &
                                      " TB_DADOS_OPERACAO.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO " & vbCrLf

                ' TB_CONTROLADO is still joined here, though its columns are selected only in the
                ' other branch.
                sSelecao = sSelecao & " LEFT OUTER JOIN TB_CONTROLADO ON " & vbCrLf &
                                      " TB_CONTROLADO.COD_PRODUTO=TB_PRODUTO_BASICO.COD_PRODUTO AND " & vbCrLf &
                                      "  TB_CONTROLADO.COD_LOJA=TB_PRODUTO_ESTOQUE.COD_LOJA" & vbCrLf

            End If

            ' TB_PROMOCAO joins only when the code matches, the status is 'A', and its end date is
            ' not before the store's billing date. A null on either date is replaced by GETDATE().
            ' If the promotion fails these tests, every promotion column falls back as described
            ' at the column list.
            If Strutura.sCodPromo <> String.Empty Then
                sSelecao = sSelecao &
                                    " LEFT OUTER JOIN TB_PROMOCAO ON " & vbCrLf &
                                    " TB_PROMOCAO.COD_PROMOCAO = '" & Strutura.sCodPromo.Replace("'", "''") & "' AND " & vbCrLf &
                                    " ISNULL(TB_PROMOCAO.DTA_FIMVAL, GETDATE()) >= ISNULL(TB_EMPRESAS.DTA_FATURAMENTO,GETDATE()) " & vbCrLf &
                                    " AND ISNULL(TB_PROMOCAO.STATUS_PROMOCAO,'') = 'A' " & vbCrLf &
                                    " LEFT OUTER JOIN TB_PROMO_LOJA ON " & vbCrLf &
                                    " TB_PROMO_LOJA.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO AND " & vbCrLf &
                                    " TB_PROMO_LOJA.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA  " & vbCrLf
                ' The test for Nothing keeps this choice the same as the one made for the
                ' promotion columns above, where a Nothing type also gives the per-product
                ' columns.
                If Strutura.sTipoPromo Is Nothing OrElse Strutura.sTipoPromo <> "L" Then
                    ' Per-product promotion prices are matched on the stock row's product and the
                    ' promotion found above.
                    sSelecao = sSelecao &
                                " LEFT OUTER JOIN TB_PROMO_PRODUTO ON " & vbCrLf &
                                " TB_PROMO_PRODUTO.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & vbCrLf &
                                " TB_PROMO_PRODUTO.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO " & vbCrLf
                Else
                    ' A line promotion matches by the product's line. Every product in that line
                    ' gets the same NRO_DESCONTO.
                    sSelecao = sSelecao &
                                " LEFT OUTER JOIN TB_PROMO_LINHA ON " & vbCrLf &
                                " TB_PROMO_LINHA.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO AND " & vbCrLf &
                                " TB_PROMO_LINHA.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO " & vbCrLf
                End If
            End If

            ' sVencimento is read as a yyyymm month; "01" is appended to form that month's first
            ' day. The upper bound uses Substring(0, 6), so a value shorter than six characters
            ' throws, and the error comes back through the Catch below.
            If Strutura.sVencimento IsNot Nothing AndAlso Strutura.sVencimento <> String.Empty Then
                dtmVencimento = oData.SToD(Strutura.sVencimento & "01")
                ' This gives the last day of the month, which closes the range. For example,
                ' sVencimento "202402" gives the bounds '20240201' and '20240229 23:59:59', since
                ' February 2024 has 29 days.
                strDia = Date.DaysInMonth(dtmVencimento.Year, dtmVencimento.Month)

                ' Three correlated subqueries use the same TOP 1 ordering (expiry, lot, movement
                ' number, movement date) to pick one movement row of an active lot expiring in
                ' that month. The join then has to match all three keys, so at most that one
                ' TB_LOTE row joins to each product and store.
                strFiltroLote = " LEFT OUTER JOIN TB_LOTE ON " &
                    " TB_LOTE.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " &
                    " TB_LOTE.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND " &
                    " DTA_VENCIMENTO >= '" & Strutura.sVencimento.Replace("'", "''") & "01' AND " &
                    " DTA_VENCIMENTO <= '" & Strutura.sVencimento.Substring(0, 6).Replace("'", "''") & strDia & " 23:59:59' AND " &
                    " TB_LOTE.NRO_LOTE = (SELECT TOP 1 NRO_LOTE FROM TB_LOTE WHERE COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND STATUS_LOTE = 'A' AND DTA_VENCIMENTO >= '" & Strutura.sVencimento.Replace("'", "''") & "01' AND DTA_VENCIMENTO <= '" & Strutura.sVencimento.Substring(0, 6).Replace("'", "''") & strDia & " 23:59:59' ORDER BY DTA_VENCIMENTO, NRO_LOTE, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO) AND " &
                    " TB_LOTE.NRO_MOVIMENTACAO = (SELECT TOP 1 NRO_MOVIMENTACAO FROM TB_LOTE WHERE COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND STATUS_LOTE = 'A' AND DTA_VENCIMENTO >= '" & Strutura.sVencimento.Replace("'", "''") & "01' AND DTA_VENCIMENTO <= '" & Strutura.sVencimento.Substring(0, 6).Replace("'", "''") & strDia & " 23:59:59' ORDER BY DTA_VENCIMENTO, NRO_LOTE, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO) AND " &
                    " TB_LOTE.DTA_MOVIMENTACAO = (SELECT TOP 1 DTA_MOVIMENTACAO FROM TB_LOTE WHERE COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND STATUS_LOTE = 'A' AND DTA_VENCIMENTO >= '" & Strutura.sVencimento.Replace("'", "''") & "01' AND DTA_VENCIMENTO <= '" & Strutura.sVencimento.Substring(0, 6).Replace("'", "''") & strDia & " 23:59:59' ORDER BY DTA_VENCIMENTO, NRO_LOTE, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO) "
            End If
            ' The placeholder is needed when either lot join will be used: the expiry-month join
            ' built above, or the default one built after the filters when only bLote is set.
            If strFiltroLote <> String.Empty OrElse bLote Then
                ' Placeholder in the join position. It is swapped for the lot join after the
                ' filters and ordering are added, so the WHERE of the lot subqueries is not taken
                ' for the query's own by RetornaSelecao and the filters below.
                sSelecao = sSelecao & "@LOTE " & vbCrLf
            End If


            ' This join is always present, because every COD_SITUACAO, COD_TRIBUTACAO and
            ' PER_TRIBUTACAO expression reads TB_PRODUTO_AUXILIAR.
            sSelecao = sSelecao & " LEFT OUTER JOIN TB_PRODUTO_AUXILIAR (NOLOCK) ON " & vbCrLf &
                                  " TB_PRODUTO_AUXILIAR.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & vbCrLf &
                                  " TB_PRODUTO_AUXILIAR.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & vbCrLf

            ' RetornaSelecao runs after all joins and before the store and product filters. Those
            ' filters check the text it leaves behind for WHERE before adding their own condition.
            RetornaSelecao(sSelecao, Strutura, bPromo)

            If sCodLoja <> "" Then
                ' Decides whether the store filter opens the WHERE clause or extends one added by
                ' RetornaSelecao. The test is a case-sensitive search over the whole text built so
                ' far.
                If sSelecao.IndexOf("WHERE") > 0 Then
                    ' Restricting TB_PRODUTO_ESTOQUE.COD_LOJA in the WHERE also drops products
                    ' with no stock row, even though that table is left-joined.
                    sSelecao = sSelecao & " AND " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.COD_LOJA = '" & sCodLoja.Replace("'", "''") & "' " & vbCrLf
                Else
                    sSelecao = sSelecao & " WHERE " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.COD_LOJA = '" & sCodLoja.Replace("'", "''") & "' " & vbCrLf
                End If
            End If

            ' The product filter uses the same WHERE-or-AND test as the store filter. It is
            ' applied after the store filter, so when both are given the second one always joins
            ' with AND.
            If sCodProd <> String.Empty Then
                If sSelecao.IndexOf("WHERE") > 0 Then
                    sSelecao = sSelecao & " AND " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.COD_PRODUTO = '" & sCodProd.Replace("'", "''") & "' " & vbCrLf
                Else
                    sSelecao = sSelecao & " WHERE " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.COD_PRODUTO = '" & sCodProd.Replace("'", "''") & "' " & vbCrLf
                End If
            End If


            ' The ORDER BY must come after every WHERE condition. The lot join that goes into the
            ' placeholder sits earlier in the text, so putting it in afterwards does not disturb
            ' this.
            If bInventario Then
                sSelecao = sSelecao & " ORDER BY TB_PRODUTO_BASICO.DSC_PRODUTO " & vbCrLf
            End If

            ' Without an expiry month, picks per product and store the active lot with stock
            ' left (QTA_LOTE above zero) that expires first. Products with no such lot still come
            ' back, with NRO_LOTE and DTA_VENCIMENTO as empty strings.
            If strFiltroLote = String.Empty AndAlso bLote Then

                ' The two subqueries use the same TOP 1 ordering by DTA_VENCIMENTO, so NRO_LOTE
                ' and DTA_MOVIMENTACAO are taken from the same earliest-expiring row.
                strFiltroLote = " LEFT OUTER JOIN TB_LOTE (NOLOCK) ON " & vbCrLf &
                             " TB_LOTE.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & vbCrLf &
                             " TB_LOTE.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND " & vbCrLf &
                             " TB_LOTE.STATUS_LOTE = 'A' AND " & vbCrLf &
                             " TB_LOTE.QTA_LOTE > 0 AND " & vbCrLf &
                             " NRO_LOTE = (SELECT TOP 1 NRO_LOTE FROM TB_LOTE WHERE COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND STATUS_LOTE = 'A' AND QTA_LOTE > 0 ORDER BY DTA_VENCIMENTO ) AND " & vbCrLf &
                             " DTA_MOVIMENTACAO = (SELECT TOP 1 DTA_MOVIMENTACAO FROM TB_LOTE WHERE COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND STATUS_LOTE = 'A' AND QTA_LOTE > 0 ORDER BY DTA_VENCIMENTO ) " & vbCrLf
            End If
            ' The lot join goes into the placeholder only now, after all searches for WHERE are
            ' done. With no lot option, strFiltroLote is empty and the text holds no placeholder,
            ' so nothing changes.
            sSelecao = sSelecao.Replace("@LOTE", strFiltroLote)

            ' On success sSelecao holds the finished statement, and it is not run here.
            Return True
        Catch ex As Exception
            ' Any failure, such as a short sVencimento, is thrown again as a new Exception. It
            ' carries only the method name and the original message text.
            Throw (New Exception("SelectSelecao" & vbCrLf & ex.Message))
        End Try

    End Function

End Class
