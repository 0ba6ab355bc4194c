' Builds, without running it, an item query for budget lines chosen by a free SQL condition rather
' than by store and budget lists. It selects nearly the same product, stock, promotion, fiscal,
' prescription and lot columns as the overload that takes budget lists. It never returns exchange
' lines, takes fiscal codes only from the store's principal operation or the state override, and
' reads expiry and manufacture dates from the item alone. The function name doubles as the result
' variable, built in several appends and reset to empty on any exception.
Imports Conexao.Conexao
Imports Auxiliares.Auxiliar
Imports ImpressoraFiscal

Partial Public Class ComandoClass

    ''' <summary>
    ''' sCondicao is appended inside parentheses after the fixed filters, so an OR within it cannot
    ''' widen past them. For example, I.NRO_ORCAMENTO = 5 OR I.NRO_ORCAMENTO = 6 still returns only
    ''' non-exchange lines with a nonzero quantity. It is inserted as given, so it must be valid SQL
    ''' over the aliases used here, such as I, B, E and OP. An empty condition adds no filter, so
    ''' lines from every store and budget qualify. sUFDest is quoted after single quotes are doubled
    ''' and only selects the TB_REDUCAO rate.
    ''' </summary>
    Public Shared Function SelectItensOrc(sCondicao As String, sUFDest As String) As String
        ' Only string building happens here. The rows carry no COD_LOJA or DSC_VENDEDOR column, so
        ' code that reads results from both overloads cannot rely on those fields.
        Try
            ' DISTINCT collapses duplicates from TB_PROMO_LOJA and TB_PROMO_PRODUTO, which are
            ' joined without contributing columns. DSC_TECNICO falls back to DSC_PRODUTO when
            ' null. VLR_ITEM and VALOR_VENDA keep their stored sign, consistent with the WHERE
            ' clause excluding exchange lines, and CFOP comes only from C via OP. Fiscal columns
            ' choose PA for an 'SC' store with COD_REGIME '1' when PA.QTA_ESTOQUE minus
            ' PA.QTA_VENDIDO is positive, for example 8 minus 3; otherwise they use OP. The outer
            ' ISNULL turns a missing code into '' and a missing rate into 0, while COD_ORIGEM,
            ' COD_PIS and similar OP columns stay null.
            SelectItensOrc = " SELECT  DISTINCT " & vbCrLf & _
                             "  B.COD_TIPO_PRODUTO, I.COD_PRODUTO, " & vbCrLf & _
                             "  B.DSC_PRODUTO, " & vbCrLf & _
                             " ISNULL(B.DSC_TECNICO,B.DSC_PRODUTO) AS DSC_TECNICO, " & vbCrLf & _
                             "  B.FLAG_ARREDONDAMENTO, " & vbCrLf & _
                             "  B.COD_FABRICANTE, " & vbCrLf & _
                             "  F.DSC_FANTASIA, " & vbCrLf & _
                             "  CASE WHEN ISNULL(NRO_TROCA,'') <> '' THEN 'T' ELSE I.STS_ITEM_ORCAMENTO END AS STS_ITEM_ORCAMENTO, " & vbCrLf & _
                             "  ISNULL(E.QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & vbCrLf & _
                             "  ISNULL(E.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM, " & vbCrLf & _
                             "  ISNULL(E.VALOR_PMU,0) AS VALOR_PMU, " & vbCrLf & _
                             "  ISNULL(E.VALOR_COMPRA,0) AS VALOR_COMPRA, " & vbCrLf & _
                             " ISNULL(E.VALOR_SUBSTITUICAO_RETIDA, 0) AS VALOR_SUBSTITUICAO_RETIDA, " & vbCrLf & _
                             " ISNULL(E.VALOR_ICMS_RETIDA, 0) AS VALOR_ICMS_RETIDA, " & vbCrLf & _
                             " ISNULL(E.VALOR_ICMS_SUBSTITUTO, 0) AS VALOR_ICMS_SUBSTITUTO, " & vbCrLf & _
                             "  ISNULL(I.QTD_PEDIDO,0) AS QTD_PEDIDO, " & vbCrLf & _
                             "  I.COD_PROMOCAO, " & vbCrLf & _
                             "  PM.FLAG_TABELA, " & vbCrLf & _
                             "  I.IDE_SEQFIS, " & vbCrLf & _
                             "  ISNULL(I.VLR_LIQUIDO,0) AS VLR_LIQUIDO, " & vbCrLf & _
                             "  ISNULL(I.VLR_ITEM,0) AS VLR_ITEM, " & vbCrLf & _
                             "  ISNULL(I.PER_DESC_1,0) AS PER_DESC_1, " & vbCrLf & _
                             "  ISNULL(I.PER_DESC_2,0) AS PER_DESC_2, " & vbCrLf & _
                             "  ISNULL(I.PER_DESC_3,0) AS PER_DESC_3, " & vbCrLf & _
                             "  ISNULL(I.VLR_DESC_1,0) AS VLR_DESC_1, " & vbCrLf & _
                             "  ISNULL(I.VLR_DESC_2,0) AS VLR_DESC_2, " & vbCrLf & _
                             "  ISNULL(I.VLR_DESC_3,0) AS VLR_DESC_3, " & vbCrLf & _
                             "  ISNULL(I.VLR_REEMBOLSO,0) AS VLR_REEMBOLSO, " & vbCrLf & _
                             "  I.COD_VENDEDOR, " & vbCrLf & _
                             "  I.COD_ADMINISTRADOR, " & vbCrLf & _
                             "  C.COD_CFOP, " & vbCrLf & _
                             "  C.DSC_CFOP, " & vbCrLf & _
                             "  CL.DSC_CLASSIFICACAO, " & vbCrLf & _
                             "  TB_IMPOSTO.DSC_FONTE, " & vbCrLf & _
                             "  TB_IMPOSTO.DSC_CHAVE, " & vbCrLf & _
                             "  ISNULL(TB_IMPOSTO.PER_NACIONAL,0) AS PER_NACIONAL, " & vbCrLf & _
                             "  ISNULL(TB_IMPOSTO.PER_ESTADUAL,0) AS PER_ESTADUAL, " & vbCrLf & _
                             "  ISNULL(TB_IMPOSTO.PER_MUNICIPAL,0) AS PER_MUNICIPAL, " & vbCrLf & _
                             "  TB_IMPOSTO.DSC_FONTE, " & vbCrLf & _
                             "  TB_IMPOSTO.DSC_CHAVE, " & vbCrLf & _
                             "  ISNULL(B.DSC_CEST,'') AS DSC_CEST, " & vbCrLf & _
                             "  OP.COD_ORIGEM, " & vbCrLf & _
                             "  OP.COD_MVA, " & vbCrLf & _
                             "  OP.COD_PIS, " & vbCrLf & _
                             "  ISNULL(TB_PIS.PER_PIS,0) AS PER_PIS, " & vbCrLf & _
                             "  OP.FLG_PIS, " & vbCrLf & _
                             "  OP.COD_COFINS, " & vbCrLf & _
                             "  ISNULL(TB_COFINS.PER_COFINS,0) AS PER_COFINS, " & vbCrLf & _
                             "  ISNULL(OP.VLR_IPI,0) AS VLR_IPI, " & vbCrLf & _
                             "  ISNULL(OP.PER_SITUACAO,0) AS PER_SITUACAO, " & vbCrLf & _
                             " ISNULL(CASE WHEN TB_EMPRESAS.UF = 'SC' AND TB_EMPRESAS.COD_REGIME = '1' AND PA.COD_PRODUTO IS NOT NULL AND (PA.QTA_ESTOQUE - PA.QTA_VENDIDO) > 0 THEN PA.COD_SITUACAO ELSE OP.COD_SITUACAO END,'') AS COD_SITUACAO, " & vbCrLf & _
                             " ISNULL(CASE When TB_EMPRESAS.UF = 'SC' AND TB_EMPRESAS.COD_REGIME = '1' AND PA.COD_PRODUTO IS NOT NULL AND (PA.QTA_ESTOQUE - PA.QTA_VENDIDO) > 0 THEN PA.COD_TRIBUTACAO ELSE OP.COD_TRIBUTACAO END,'') AS COD_TRIBUTACAO, " & vbCrLf & _
                             " ISNULL(CASE WHEN TB_EMPRESAS.UF = 'SC' AND TB_EMPRESAS.COD_REGIME = '1' AND PA.COD_PRODUTO IS NOT NULL AND (PA.QTA_ESTOQUE - PA.QTA_VENDIDO) > 0 THEN PA.PER_TRIBUTACAO ELSE OP.PER_TRIBUTACAO END,0) AS PER_TRIBUTACAO, " & vbCrLf & _
                             "  OP.FLG_COFINS, " & vbCrLf & _
                             "  E.FLAG_KIT, " & vbCrLf & _
                             "  (CASE WHEN ISNULL(E.FLAG_MAXIMO,'S') = '' THEN 'S' ELSE ISNULL(E.FLAG_MAXIMO,'S') END) AS FLAG_MAXIMO, " & vbCrLf & _
                             "  ISNULL(E.DESCONTO_MAXIMO,0) AS DESCONTO_MAXIMO," & vbCrLf & _
                             "  ISNULL(E.PORCENTO_DESCONTO,0) AS PORCENTO_DESCONTO," & vbCrLf & _
                             "  (CASE WHEN ISNULL(LP.FLAG_DESCONTO,'S') = '' THEN 'S' ELSE ISNULL(LP.FLAG_DESCONTO,'S') END) AS FLAG_DESCONTO, " & vbCrLf & _
                             "  ISNULL(LP.PER_DESCONTO,0) AS PER_DESCONTO, " & vbCrLf & _
                             "  E.FLAG_CONTROLE, " & vbCrLf & _
                             "  P.COD_MS, " & vbCrLf & _
                             "  P.COD_RECEITUARIO, " & vbCrLf & _
                             "  B.COD_UNIDADE, " & vbCrLf & _
                             "  B.COD_LINHA_PRODUTO," & vbCrLf & _
                             "  E.COD_ENDERECO_PRODUTO, " & vbCrLf & _
                             "  ISNULL(E.PER_MARGEM,0) AS PER_MARGEM, " & vbCrLf & _
                             "  R.COD_CID, " & vbCrLf & _
                             "  ISNULL(I.DIA_DURACAO,0) AS DIA_DURACAO, " & vbCrLf & _
                             "  CASE " & vbCrLf & _
                             "     WHEN (TB_PRODUTO_RELACIONA.FLAG_DETALHE <> 'G') THEN " & vbCrLf & _
                             "        CASE " & vbCrLf & _
                             "           WHEN (I.DIA_DURACAO IS NULL OR I.DIA_DURACAO <= 0) THEN 0 " & vbCrLf & _
                             "           ELSE " & vbCrLf & _
                             "              FLOOR(ROUND(ISNULL(QTA_DETALHE, 0) / I.DIA_DURACAO, 0, 1)) " & vbCrLf & _
                             "        END " & vbCrLf & _
                             "     ELSE FLOOR(ROUND(ISNULL(I.DIA_DURACAO, 0) * ISNULL(QTA_DETALHE, 1), 0, 1)) " & vbCrLf & _
                             "  END AS QTD_UTILIZACAO_DIA, " & vbCrLf & _
                             "  R.DSC_PACIENTE, " & vbCrLf & _
                             "  R.DSC_COMPRADOR, " & vbCrLf & _
                             "  R.DSC_PACIENTE, " & vbCrLf & _
                             "  I.DTA_DURACAO, " & vbCrLf & _
                             "  R.DSC_NOTIFICACAO, " & vbCrLf & _
                             "  R.DTA_RECEITA, " & vbCrLf & _
                             "  R.FLG_PROLONGADO, " & vbCrLf & _
                             "  R.FLG_SEXO, " & vbCrLf & _
                             "  R.NRO_DOCUMENTO, " & vbCrLf & _
                             "  R.NRO_CRM, " & vbCrLf & _
                             "  I.NRO_LOTE, " & vbCrLf & _
                             "  CONVERT(VARCHAR,I.DTA_VENCIMENTO,112) AS DTA_VENCIMENTO, " & vbCrLf & _
                             "  CONVERT(VARCHAR,I.DTA_FABRICACAO,112) AS DTA_FABRICACAO, " & vbCrLf & _
                             "  I.COD_CPG, " & vbCrLf & _
                             "  R.COD_UF, " & vbCrLf & _
                             "  R.NRO_IDADE, " & vbCrLf & _
                             "  R.COD_ORGAO, " & vbCrLf & _
                             "  R.COD_TIPO_DOCUMENTO , " & vbCrLf & _
                             "  R.COD_CLIENTE, " & vbCrLf & _
                             "  R.COD_DEPENDENTE, " & vbCrLf & _
                             "  R.NRO_CEP, " & vbCrLf & _
                             "  R.NOME_LOGRADOURO, " & vbCrLf & _
                             "  R.NRO_IMOVEL, " & vbCrLf & _
                             "  R.BAIRRO, " & vbCrLf & _
                             "  R.MUNICIPIO, " & vbCrLf & _
                             "  R.NRO_FONE, " & vbCrLf & _
                             "  R.IDE_RECEITA, " & vbCrLf & _
                             "  R.DSC_OBSERVACAO, " & vbCrLf & _
                             "  I.NRO_TROCA, " & vbCrLf & _
                             "  ISNULL(I.VLR_ITEM,0) AS VALOR_VENDA, " & vbCrLf & _
                             "  ISNULL(R.QTD_RECEITA,0) AS QTD_RECEITA, " & vbCrLf & _
                             "  E.CURVA_ABCQ, " & vbCrLf & _
                             "  E.CURVA_ABCV," & vbCrLf & _
                             "  E.CURVA_RANKQ," & vbCrLf & _
                             "  E.CURVA_RANKV," & vbCrLf & _
                             "  I.DTA_ORCAMENTO," & vbCrLf & _
                             "  I.NRO_ORCAMENTO, " & vbCrLf & _
                             "  I.NRO_AUTORIZACAO, " & vbCrLf & _
                             "  I.DTA_TRANSACAO, " & vbCrLf & _
                             "  I.DSC_OPERADORA, " & vbCrLf & _
                             "  I.NRO_NSU, " & vbCrLf & _
                             "  I.STS_PBM, " & vbCrLf & _
                             "  ISNULL(I.QTD_IMPRIME,0) AS QTD_IMPRIME, " & vbCrLf & _
                             "  EP.DSC_ENDERECO_PRODUTO, " & vbCrLf & _
                             "  ISNULL(LO.NRO_MOVIMENTACAO,'') AS NRO_MOVIMENTACAO, " & vbCrLf & _
                             "  (CONVERT(VARCHAR,LO.DTA_MOVIMENTACAO,112) + ' ' + CONVERT(VARCHAR,LO.DTA_MOVIMENTACAO,108)) AS DTA_MOVIMENTACAO, " & vbCrLf & _
                             "  ISNULL(TB_REDUCAO.PER_REDUCAO, 0) AS PER_REDUCAO, " & vbCrLf & _
                             "    CONVERT(VARCHAR(MAX),ISNULL(IA.DSC_OBSERVACAO,'')) AS DSC_OBSERVACAO_INTEGRACAO, " & vbCrLf & _
                             "    CONVERT(VARCHAR(MAX),ISNULL(IA.DSC_NFE_MENSAGEM,'')) AS DSC_NFE_MENSAGEM, " & vbCrLf & _
                             "    ISNULL(IA.NRO_CFOP,'') AS NRO_CFOP_INTEGRACAO " & vbCrLf & _
                             " FROM TB_ITENS_ORCAMENTO I " & vbCrLf & _
                             "  LEFT OUTER JOIN TB_ITENS_AUXILIAR IA (NOLOCK) ON " & vbCrLf & _
                             "     IA.COD_LOJA = I.COD_LOJA AND " & vbCrLf & _
                             "     IA.DTA_ORCAMENTO = I.DTA_ORCAMENTO AND " & vbCrLf & _
                             "     IA.NRO_ORCAMENTO = I.NRO_ORCAMENTO AND " & vbCrLf & _
                             "     IA.COD_PRODUTO = I.COD_PRODUTO AND " & vbCrLf & _
                             "     IA.IDE_SEQFIS = I.IDE_SEQFIS " & vbCrLf & _
                             "  LEFT OUTER JOIN TB_PRODUTO_BASICO B  " & vbCrLf & _
                             "     ON B.COD_PRODUTO = I.COD_PRODUTO  " & vbCrLf & _
                             "  LEFT OUTER JOIN TB_FABRICANTE F ON " & vbCrLf & _
                             "  F.COD_FABRICANTE = B.COD_FABRICANTE " & vbCrLf & _
                             "  LEFT OUTER JOIN TB_PRODUTO_ESTOQUE E " & vbCrLf & _
                             "     ON E.COD_PRODUTO = I.COD_PRODUTO " & vbCrLf & _
                             "     AND E.COD_LOJA = I.COD_LOJA " & vbCrLf & _
                             "  LEFT OUTER JOIN TB_PROMO_LOJA PL  " & vbCrLf & _
                             "     ON PL.COD_LOJA = I.COD_LOJA " & vbCrLf & _
                             "     AND PL.COD_PROMOCAO = I.COD_PROMOCAO " & vbCrLf & _
                             "  LEFT OUTER JOIN TB_PROMO_PRODUTO PP " & vbCrLf & _
                             "     ON PP.COD_PRODUTO = I.COD_PRODUTO " & vbCrLf & _
                             "     AND PP.COD_PROMOCAO = I.COD_PROMOCAO " & vbCrLf & _
                             "  LEFT OUTER JOIN TB_PROMOCAO PM " & vbCrLf & _
                             "     ON PM.COD_PROMOCAO = I.COD_PROMOCAO " & vbCrLf & _
                             "  LEFT OUTER JOIN TB_OPERACAO_FISCAL OP " & vbCrLf & _
                             "     ON OP.COD_CLASSIFICACAO  = B.COD_CLASSIFICACAO  " & vbCrLf & _
                             "     AND OP.COD_LOJA=I.COD_LOJA  " & vbCrLf & _
                             "     AND OP.FLG_PRINCIPAL = 'S' " & vbCrLf & _
                             "  LEFT OUTER JOIN TB_PIS " & vbCrLf & _
                             "     ON TB_PIS.COD_PIS  = OP.COD_PIS " & vbCrLf & _
                             "     AND TB_PIS.FLAG_PIS  = OP.FLG_OPERACAO " & vbCrLf & _
                             "  LEFT OUTER JOIN TB_COFINS " & vbCrLf & _
                             "     ON TB_COFINS.COD_COFINS  = OP.COD_COFINS " & vbCrLf & _
                             "     AND TB_COFINS.FLAG_COFINS  = OP.FLG_OPERACAO " & vbCrLf & _
                             "  LEFT OUTER JOIN TB_CLASSIFICACAO CL " & vbCrLf & _
                             "     ON CL.COD_CLASSIFICACAO  = B.COD_CLASSIFICACAO " & vbCrLf & _
                             "  LEFT OUTER JOIN TB_CFOP C " & vbCrLf & _
                             "     ON C.IDE_CFOP = OP.IDE_CFOP " & vbCrLf & _
                             "  LEFT OUTER JOIN TB_LINHA_PRODUTO LP " & vbCrLf & _
                             "     ON LP.COD_LINHA_PRODUTO = B.COD_LINHA_PRODUTO " & vbCrLf & _
                             "  LEFT OUTER JOIN TB_CONTROLADO P" & vbCrLf & _
                             "     ON P.COD_PRODUTO = B.COD_PRODUTO  AND " & vbCrLf & _
                             "        P.COD_LOJA = I.COD_LOJA " & vbCrLf
            ' QTD_UTILIZACAO_DIA in the column list depends on FLAG_DETALHE. For a value other
            ' than 'G' it is QTA_DETALHE over DIA_DURACAO, truncated, so 45 over 15 gives 3; a
            ' null or non-positive duration gives 0. Otherwise, including a null flag, it is the
            ' duration times QTA_DETALHE, with a missing QTA_DETALHE counting as 1. DIA_DURACAO
            ' itself is returned as 0 when null. Prescription rows are matched per line through
            ' IDE_SEQFIS. TB_IMPOSTO rows must be valid today, by inclusive yyyymmdd comparison,
            ' and belong to the store's own state.
            SelectItensOrc = SelectItensOrc & _
                             "  LEFT OUTER JOIN TB_ITENS_RECEITA R" & vbCrLf & _
                             "     ON R.COD_PRODUTO = I.COD_PRODUTO  " & vbCrLf & _
                             "     AND R.COD_LOJA= I.COD_LOJA  " & vbCrLf & _
                             "     AND R.NRO_ORCAMENTO =I.NRO_ORCAMENTO" & vbCrLf & _
                             "     AND R.DTA_ORCAMENTO = I.DTA_ORCAMENTO " & vbCrLf & _
                             "     AND R.IDE_SEQFIS = I.IDE_SEQFIS " & vbCrLf & _
                             "  LEFT OUTER JOIN TB_EMPRESAS " & vbCrLf & _
                             "     ON TB_EMPRESAS.COD_LOJA = I.COD_LOJA" & vbCrLf & _
                             "  LEFT OUTER JOIN TB_IMPOSTO " & vbCrLf & _
                             "     ON TB_IMPOSTO.DSC_CLASSIFICACAO=CL.DSC_CLASSIFICACAO" & vbCrLf & _
                             "     AND CONVERT(VARCHAR,TB_IMPOSTO.DTA_INICIO, 112)<= CONVERT(VARCHAR, GETDATE(), 112)" & vbCrLf & _
                             "     AND CONVERT(VARCHAR,TB_IMPOSTO.DTA_FINAL, 112)>= CONVERT(VARCHAR, GETDATE(), 112)" & vbCrLf & _
                             "     AND TB_IMPOSTO.UF = TB_EMPRESAS.UF" & vbCrLf & _
                             " LEFT OUTER JOIN TB_PRODUTO_RELACIONA " & vbCrLf & _
                             "     ON TB_PRODUTO_RELACIONA.COD_PRODUTO = I.COD_PRODUTO " & vbCrLf & _
                             " LEFT OUTER JOIN TB_ENDERECO_PRODUTO EP ON " & vbCrLf & _
                             "    EP.COD_ENDERECO_PRODUTO = E.COD_ENDERECO_PRODUTO " & vbCrLf
            ' The lot must be active with positive quantity and is matched by movement number
            ' only. That number is the item's NRO_MOV_LOTE when set, else a TOP 1 pick among the
            ' active lots of that product, store and lot number. The movement date is not part of
            ' the match. The lot feeds only NRO_MOVIMENTACAO and DTA_MOVIMENTACAO, which are ''
            ' and null when no lot qualifies. PA is keyed through the stock row E, so the state
            ' override needs a stock row for the store.
            SelectItensOrc = SelectItensOrc & _
                             " LEFT OUTER JOIN TB_LOTE LO (NOLOCK) ON " & vbCrLf & _
                             " LO.NRO_LOTE = I.NRO_LOTE AND " & vbCrLf & _
                             " LO.COD_PRODUTO = I.COD_PRODUTO AND " & vbCrLf & _
                             " LO.COD_LOJA = I.COD_LOJA AND " & vbCrLf & _
                             " LO.STATUS_LOTE = 'A' AND " & vbCrLf & _
                             " ISNULL(LO.QTA_LOTE,0) > 0 AND " & vbCrLf & _
                             "  LO.NRO_MOVIMENTACAO = Case When I.NRO_MOV_LOTE Is Not NULL " & vbCrLf & _
                             "                                                        THEN I.NRO_MOV_LOTE " & vbCrLf & _
                             "                                                        Else (Select TOP 1 NRO_MOVIMENTACAO FROM TB_LOTE " & vbCrLf & _
                             "                                                                                  WHERE" & vbCrLf & _
                             "                                                                                  COD_LOJA = I.COD_LOJA And" & vbCrLf & _
                             "                                                                                  COD_PRODUTO = I.COD_PRODUTO And" & vbCrLf & _
                             "                                                                                  NRO_LOTE = I.NRO_LOTE And" & vbCrLf & _
                             "                                                                                  STATUS_LOTE = 'A' AND " & vbCrLf & _
                             "                                                                                  ISNULL(QTA_LOTE, 0) > 0) End  " & vbCrLf & _
                             " LEFT OUTER JOIN TB_PRODUTO_AUXILIAR PA (NOLOCK) On " & vbCrLf & _
                             " PA.COD_PRODUTO = E.COD_PRODUTO And " & vbCrLf & _
                             " PA.COD_LOJA = E.COD_LOJA " & vbCrLf
            ' PER_REDUCAO is looked up for the destination state passed in sUFDest; with no
            ' matching row it is 0.
            SelectItensOrc = SelectItensOrc & _
                             " LEFT OUTER JOIN TB_REDUCAO (NOLOCK) ON " & vbCrLf & _
                             " TB_REDUCAO.COD_PRODUTO = E.COD_PRODUTO AND " & vbCrLf & _
                             " TB_REDUCAO.COD_LOJA = E.COD_LOJA AND " & vbCrLf & _
                             " TB_REDUCAO.UF ='" & Replace(sUFDest, "'", "''") & "' " & vbCrLf
            ' These two filters always apply, whatever sCondicao holds: lines whose QTD_PEDIDO is
            ' null or 0 are excluded, and so are lines carrying any NRO_TROCA.
            SelectItensOrc = SelectItensOrc & _
                             "  WHERE " & vbCrLf & _
                             "  ISNULL(I.QTD_PEDIDO,0) <> 0  And " & vbCrLf & _
                             "  ISNULL(I.NRO_TROCA,'') = '' " & vbCrLf

            ' VB string comparison treats Nothing as equal to String.Empty, so both skip the
            ' condition. A string of spaces is still appended and yields AND ( ), which the server
            ' rejects.
            If sCondicao <> String.Empty Then
                ' The parentheses keep the caller's condition grouped as one term of the AND
                ' chain.
                SelectItensOrc = SelectItensOrc & " AND (" & sCondicao & ") " & vbCrLf
            End If

            ' Sorting by budget date, then number, then IDE_SEQFIS keeps each budget's lines
            ' together in fiscal sequence when the condition spans several budgets, unlike the
            ' list-based query, which sorts by IDE_SEQFIS alone.
            SelectItensOrc = SelectItensOrc & "  ORDER BY I.DTA_ORCAMENTO, I.NRO_ORCAMENTO, I.IDE_SEQFIS"

        Catch ex As Exception
            ' String.Empty is the failure result, and callers must check for it before executing.
            SelectItensOrc = String.Empty
        End Try
    End Function

End Class
