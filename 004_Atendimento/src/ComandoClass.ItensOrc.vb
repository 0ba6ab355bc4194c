' Builds, but does not run, the SQL text that loads the item lines of stored budgets for one
' store, joined with product, stock, promotion, fiscal, prescription, lot and seller data. The
' caller passes the store code, lists of budget numbers and dates, the destination state used for
' the reduction lookup, and whether exchange lines are wanted. The single shared method assembles
' the statement in fixed chunks and returns it as a string. Fiscal codes are resolved inside the
' query with a three-level precedence, and exchange lines come back with a negated value and
' status 'T'. Any exception yields an empty string, so callers must treat empty as failure rather
' than as a query.
Imports Conexao.ConexaoClass
Imports System.Data.SqlClient
Imports Auxiliares.Apoio
Imports Atendimento.UI.Apoio
Imports Almevik
Imports Identificacao
Imports Integracao.Entidades


Partial Public Class ComandoClass

    ''' <summary>
    ''' Returns one SELECT statement whose rows are ordered by IDE_SEQFIS. sCodLoja and sUFDest are
    ''' placed inside quoted literals after each single quote is doubled, so a value such as A'B
    ''' becomes A''B. sOrcamento and sDtOrcamento are inserted exactly as given inside IN (...). The
    ''' caller must therefore pass a ready comma-separated list of SQL values, for example 12, 15
    ''' for two budgets, with date entries already quoted. An empty list produces IN (), which the
    ''' server rejects. bTroca changes only the WHERE clause.
    ''' </summary>
    Public Shared Function SelectItensOrc(ByVal sCodLoja As String, ByVal sOrcamento As String, ByVal sDtOrcamento As String, ByVal sUFDest As String, Optional ByVal bTroca As Boolean = False) As String
        ' Grows through several appends; only the finished text is returned, and no connection is
        ' opened here.
        Dim sSql As String

        ' Only the string building is guarded, and the text is not checked here, so a syntax
        ' problem in the SQL surfaces when the caller executes it.
        Try

            ' DISTINCT matters because TB_PROMO_LOJA and TB_PROMO_PRODUTO are joined below without
            ' contributing any column, so several matching promotion rows would otherwise repeat
            ' the same item line; lines that differ in any selected column still all appear.
            ' Nullable stock columns fold to neutral values, with QTA_EMBALAGEM defaulting to 1
            ' rather than 0. When NRO_TROCA is filled, the status is forced to 'T' and VLR_ITEM is
            ' negated, so 12.50 becomes -12.50 and summing VLR_ITEM over the lines subtracts the
            ' exchanged value. CFOP comes from C1, the product-specific DO row, when present, else
            ' from C through the store's principal OP row.
            sSql = " SELECT  DISTINCT " & vbCrLf &
                   " I.COD_LOJA, " & vbCrLf &
                   "  B.COD_TIPO_PRODUTO, I.COD_PRODUTO, " & vbCrLf &
                   "  B.DSC_PRODUTO, " & vbCrLf &
                   "  B.DSC_TECNICO, " & vbCrLf &
                   "  B.COD_FABRICANTE, " & vbCrLf &
                   "  F.DSC_FANTASIA, " & vbCrLf &
                   "  B.FLAG_ARREDONDAMENTO, " & vbCrLf &
                   "  ISNULL(B.COD_LOJA_REMOTA,'') AS COD_LOJA_REMOTA, " & vbCrLf &
                   "  CASE WHEN ISNULL(NRO_TROCA,'') <> '' THEN 'T' ELSE I.STS_ITEM_ORCAMENTO END AS STS_ITEM_ORCAMENTO, " & vbCrLf &
                   "  ISNULL(E.QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & vbCrLf &
                   "  ISNULL(E.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM, " & vbCrLf &
                   "  ISNULL(E.VALOR_PMU,0) AS VALOR_PMU, " & vbCrLf &
                   "  ISNULL(E.VALOR_COMPRA,0) AS VALOR_COMPRA, " & vbCrLf &
                   " ISNULL(E.VALOR_SUBSTITUICAO_RETIDA, 0) AS VALOR_SUBSTITUICAO_RETIDA, " & vbCrLf &
                   " ISNULL(E.VALOR_ICMS_RETIDA, 0) AS VALOR_ICMS_RETIDA, " & vbCrLf &
                   " ISNULL(E.VALOR_ICMS_SUBSTITUTO, 0) AS VALOR_ICMS_SUBSTITUTO, " & vbCrLf &
                   "  ISNULL(I.QTD_PEDIDO,0) AS QTD_PEDIDO, " & vbCrLf &
                   "  I.COD_PROMOCAO, " & vbCrLf &
                   "  PM.FLAG_TABELA, " & vbCrLf &
                   "  I.IDE_SEQFIS, " & vbCrLf &
                   "  ISNULL(I.VLR_LIQUIDO,0) AS VLR_LIQUIDO, " & vbCrLf &
                   "  CASE WHEN ISNULL(NRO_TROCA,'') = '' THEN ISNULL(I.VLR_ITEM,0) ELSE ISNULL(I.VLR_ITEM,0) * -1 END AS VLR_ITEM, " & vbCrLf &
                   "  ISNULL(I.PER_DESC_1,0) AS PER_DESC_1, " & vbCrLf &
                   "  ISNULL(I.PER_DESC_2,0) AS PER_DESC_2, " & vbCrLf &
                   "  ISNULL(I.PER_DESC_3,0) AS PER_DESC_3, " & vbCrLf &
                   "  ISNULL(I.VLR_DESC_1,0) AS VLR_DESC_1, " & vbCrLf &
                   "  ISNULL(I.VLR_DESC_2,0) AS VLR_DESC_2, " & vbCrLf &
                   "  ISNULL(I.VLR_DESC_3,0) AS VLR_DESC_3, " & vbCrLf &
                   "  ISNULL(I.VLR_REEMBOLSO,0) AS VLR_REEMBOLSO, " & vbCrLf &
                   "  I.COD_VENDEDOR, " & vbCrLf &
                   "  I.COD_ADMINISTRADOR, " & vbCrLf &
                   " (CASE WHEN C1.COD_CFOP IS NOT NULL THEN C1.COD_CFOP ELSE C.COD_CFOP END) AS COD_CFOP, " & vbCrLf &
                   " (CASE WHEN C1.DSC_CFOP IS NOT NULL THEN C1.DSC_CFOP ELSE C.DSC_CFOP END) AS DSC_CFOP, " & vbCrLf &
                   "  CL.DSC_CLASSIFICACAO, " & vbCrLf &
                   "  TB_IMPOSTO.DSC_FONTE, " & vbCrLf &
                   "  TB_IMPOSTO.DSC_CHAVE, " & vbCrLf &
                   "  ISNULL(TB_IMPOSTO.PER_NACIONAL,0) AS PER_NACIONAL, " & vbCrLf &
                   "  ISNULL(TB_IMPOSTO.PER_ESTADUAL,0) AS PER_ESTADUAL, " & vbCrLf &
                   "  ISNULL(TB_IMPOSTO.PER_MUNICIPAL,0) AS PER_MUNICIPAL, " & vbCrLf &
                   "  TB_IMPOSTO.DSC_FONTE, " & vbCrLf &
                   "  TB_IMPOSTO.DSC_CHAVE, " & vbCrLf &
                   "  ISNULL(B.DSC_CEST,'') AS DSC_CEST, " & vbCrLf

            ' These values come from the store's principal operation OP. When no OP row matches
            ' the product's classification, codes become empty strings and rates become 0. PER_PIS
            ' and PER_COFINS come from rate tables matched on both code and OP.FLG_OPERACAO, so a
            ' code with no rate row for that operation kind also yields 0.
            sSql &= "  ISNULL(OP.COD_ORIGEM,'') AS COD_ORIGEM, " & vbCrLf &
                    "  ISNULL(OP.COD_MVA,'') AS COD_MVA, " & vbCrLf &
                    "  ISNULL(OP.COD_PIS,'') AS COD_PIS, " & vbCrLf &
                    "  ISNULL(TB_PIS.PER_PIS,0) AS PER_PIS, " & vbCrLf &
                    "  ISNULL(OP.FLG_PIS,'') AS FLG_PIS, " & vbCrLf &
                    "  ISNULL(OP.COD_COFINS,'') AS COD_COFINS, " & vbCrLf &
                    "  ISNULL(TB_COFINS.PER_COFINS,0) AS PER_COFINS, " & vbCrLf &
                    "  ISNULL(OP.VLR_IPI,0) AS VLR_IPI, " & vbCrLf &
                    "  ISNULL(OP.PER_SITUACAO,0) AS PER_SITUACAO, " & vbCrLf

            ' Each of these three columns picks its source in the same order. First, for a store
            ' whose TB_EMPRESAS row has UF 'SC' and COD_REGIME '1', a TB_PRODUTO_AUXILIAR row with
            ' remaining stock wins. For example, QTA_ESTOQUE 10 and QTA_VENDIDO 4 leave 6 and
            ' select PA, while 4 and 4 leave 0 and do not. If either quantity is null the
            ' comparison is unknown and PA is skipped. Otherwise the product-specific DO value is
            ' used when not null, then OP. In PER_TRIBUTACAO the ISNULL covers only the DO/OP
            ' branch, so a null PA.PER_TRIBUTACAO is returned as null.
            sSql &= " CASE WHEN TB_EMPRESAS.UF = 'SC' AND TB_EMPRESAS.COD_REGIME = '1' AND PA.COD_PRODUTO IS NOT NULL AND (PA.QTA_ESTOQUE - PA.QTA_VENDIDO) > 0 " &
                    " THEN PA.COD_SITUACAO " &
                    " ELSE (CASE WHEN DO.COD_SITUACAO IS NOT NULL " &
                    " THEN DO.COD_SITUACAO " &
                    " ELSE OP.COD_SITUACAO END) END AS COD_SITUACAO, " & vbCrLf &
                    " CASE When TB_EMPRESAS.UF = 'SC' AND TB_EMPRESAS.COD_REGIME = '1' AND PA.COD_PRODUTO IS NOT NULL AND (PA.QTA_ESTOQUE - PA.QTA_VENDIDO) > 0 " &
                    " THEN PA.COD_TRIBUTACAO " &
                    " ELSE (CASE WHEN DO.COD_TRIBUTACAO IS NOT NULL " &
                    " THEN DO.COD_TRIBUTACAO " &
                    " ELSE OP.COD_TRIBUTACAO END) END AS COD_TRIBUTACAO, " & vbCrLf &
                    " CASE WHEN TB_EMPRESAS.UF = 'SC' AND TB_EMPRESAS.COD_REGIME = '1' AND PA.COD_PRODUTO IS NOT NULL AND (PA.QTA_ESTOQUE - PA.QTA_VENDIDO) > 0 " &
                    " THEN PA.PER_TRIBUTACAO " &
                    " ELSE ISNULL((CASE WHEN DO.PER_TRIBUTACAO IS NOT NULL " &
                    " THEN DO.PER_TRIBUTACAO " &
                    " ELSE OP.PER_TRIBUTACAO END),0) END AS PER_TRIBUTACAO, " & vbCrLf

            ' FLAG_MAXIMO and FLAG_DESCONTO treat both null and empty as 'S'. QTD_UTILIZACAO_DIA
            ' follows TB_PRODUTO_RELACIONA.FLAG_DETALHE. For a value other than 'G' it is
            ' QTA_DETALHE divided by DIA_DURACAO, truncated by ROUND(...,0,1) and FLOOR, so 30
            ' over 10 gives 3; a null or non-positive duration gives 0, which also avoids dividing
            ' by zero. For 'G', and also for a null flag because the comparison is then unknown,
            ' it is DIA_DURACAO times QTA_DETALHE, so 10 times 2 gives 20, with a missing
            ' QTA_DETALHE counting as 1. VALOR_VENDA repeats the signed VLR_ITEM rule.
            sSql &= "  ISNULL(OP.FLG_COFINS,'') AS FLG_COFINS, " & vbCrLf &
                    "  E.FLAG_KIT, " & vbCrLf &
                    "  (CASE WHEN ISNULL(E.FLAG_MAXIMO,'S') = '' THEN 'S' ELSE ISNULL(E.FLAG_MAXIMO,'S') END) AS FLAG_MAXIMO, " & vbCrLf &
                    "  ISNULL(E.DESCONTO_MAXIMO,0) AS DESCONTO_MAXIMO," & vbCrLf &
                    "  ISNULL(E.PORCENTO_DESCONTO,0) AS PORCENTO_DESCONTO," & vbCrLf &
                    "  (CASE WHEN ISNULL(LP.FLAG_DESCONTO,'S') = '' THEN 'S' ELSE ISNULL(LP.FLAG_DESCONTO,'S') END) AS FLAG_DESCONTO, " & vbCrLf &
                    "  ISNULL(LP.PER_DESCONTO,0) AS PER_DESCONTO, " & vbCrLf &
                    "  E.FLAG_CONTROLE, " & vbCrLf &
                    "  P.COD_MS, " & vbCrLf &
                    "  P.COD_RECEITUARIO, " & vbCrLf &
                    "  B.COD_UNIDADE, " & vbCrLf &
                    "  B.COD_LINHA_PRODUTO," & vbCrLf &
                    "  E.COD_ENDERECO_PRODUTO, " & vbCrLf &
                    "  ISNULL(E.PER_MARGEM,0) AS PER_MARGEM, " & vbCrLf &
                    "  R.COD_CID, " & vbCrLf &
                    "  I.DIA_DURACAO, " & vbCrLf &
                    "  CASE " & vbCrLf &
                    "     WHEN (TB_PRODUTO_RELACIONA.FLAG_DETALHE <> 'G') THEN " & vbCrLf &
                    "        CASE " & vbCrLf &
                    "           WHEN (I.DIA_DURACAO IS NULL OR I.DIA_DURACAO <= 0) THEN 0 " & vbCrLf &
                    "           ELSE " & vbCrLf &
                    "              FLOOR(ROUND(ISNULL(QTA_DETALHE, 0) / I.DIA_DURACAO, 0, 1)) " & vbCrLf &
                    "        END " & vbCrLf &
                    "     ELSE FLOOR(ROUND(ISNULL(I.DIA_DURACAO, 0) * ISNULL(QTA_DETALHE, 1), 0, 1)) " & vbCrLf &
                    "  END AS QTD_UTILIZACAO_DIA, " & vbCrLf &
                    "  R.DSC_PACIENTE, " & vbCrLf &
                    "  R.DSC_COMPRADOR, " & vbCrLf &
                    "  R.DSC_PACIENTE, " & vbCrLf &
                    "  I.DTA_DURACAO, " & vbCrLf &
                    "  R.DSC_NOTIFICACAO, " & vbCrLf &
                    "  R.DTA_RECEITA, " & vbCrLf &
                    "  R.FLG_PROLONGADO, " & vbCrLf &
                    "  R.FLG_SEXO, " & vbCrLf &
                    "  R.NRO_DOCUMENTO, " & vbCrLf &
                    "  R.NRO_CRM, " & vbCrLf &
                    "  I.NRO_LOTE, " & vbCrLf &
                    "  CASE WHEN I.DTA_VENCIMENTO IS NULL THEN " &
                    " CONVERT(VARCHAR,LO.DTA_VENCIMENTO,112) ELSE CONVERT(VARCHAR,I.DTA_VENCIMENTO,112) END AS DTA_VENCIMENTO, " & vbCrLf &
                    "  CASE WHEN I.DTA_FABRICACAO IS NULL THEN " &
                    " CONVERT(VARCHAR,LO.DTA_FABRICACAO,112) ELSE CONVERT(VARCHAR,I.DTA_FABRICACAO,112) END AS DTA_FABRICACAO, " & vbCrLf &
                    "  I.COD_CPG, " & vbCrLf &
                    "  R.COD_UF, " & vbCrLf &
                    "  R.NRO_IDADE, " & vbCrLf &
                    "  R.COD_ORGAO, " & vbCrLf &
                    "  R.COD_TIPO_DOCUMENTO , " & vbCrLf &
                    "  R.COD_CLIENTE, " & vbCrLf &
                    "  R.COD_DEPENDENTE, " & vbCrLf &
                    "  R.NRO_CEP, " & vbCrLf &
                    "  R.NOME_LOGRADOURO, " & vbCrLf &
                    "  R.NRO_IMOVEL, " & vbCrLf &
                    "  R.BAIRRO, " & vbCrLf &
                    "  R.MUNICIPIO, " & vbCrLf &
                    "  R.NRO_FONE, " & vbCrLf &
                    "  R.IDE_RECEITA, " & vbCrLf &
                    "  R.DSC_OBSERVACAO, " & vbCrLf &
                    "  I.NRO_TROCA, " & vbCrLf &
                    "  CASE WHEN ISNULL(NRO_TROCA,'') = '' THEN ISNULL(I.VLR_ITEM,0) ELSE ISNULL(I.VLR_ITEM,0) * -1 END AS VALOR_VENDA, " & vbCrLf &
                    "  ISNULL(R.QTD_RECEITA,0) AS QTD_RECEITA, " & vbCrLf &
                    "  E.CURVA_ABCQ, " & vbCrLf &
                    "  E.CURVA_ABCV," & vbCrLf &
                    "  E.CURVA_RANKQ," & vbCrLf &
                    "  E.CURVA_RANKV," & vbCrLf &
                    "  I.DTA_ORCAMENTO," & vbCrLf &
                    "  I.NRO_ORCAMENTO, " & vbCrLf &
                    "  I.NRO_AUTORIZACAO, " & vbCrLf &
                    "  I.DTA_TRANSACAO, " & vbCrLf &
                    "  I.DSC_OPERADORA, " & vbCrLf &
                    "  I.NRO_NSU, " & vbCrLf &
                    "  I.STS_PBM, " & vbCrLf &
                    "  ISNULL(I.QTD_IMPRIME,0) AS QTD_IMPRIME, " & vbCrLf &
                    "  EP.DSC_ENDERECO_PRODUTO , " & vbCrLf &
                    " ISNULL(LO.NRO_MOVIMENTACAO,'') AS NRO_MOVIMENTACAO, " & vbCrLf &
                    " (CONVERT(VARCHAR,LO.DTA_MOVIMENTACAO,112) + ' ' + CONVERT(VARCHAR,LO.DTA_MOVIMENTACAO,108)) AS DTA_MOVIMENTACAO, " & vbCrLf &
                    " ISNULL(TB_REDUCAO.PER_REDUCAO, 0) AS PER_REDUCAO, " & vbCrLf &
                    " ISNULL(VE.DSC_USUARIO_SISTEMA,'') AS DSC_VENDEDOR, " & vbCrLf &
                    "  CONVERT(VARCHAR(MAX),ISNULL(IA.DSC_OBSERVACAO,'')) AS DSC_OBSERVACAO_INTEGRACAO, " & vbCrLf &
                    "  CONVERT(VARCHAR(MAX),ISNULL(IA.DSC_NFE_MENSAGEM,'')) AS DSC_NFE_MENSAGEM, " & vbCrLf &
                    "  ISNULL(IA.NRO_CFOP,'') AS NRO_CFOP_INTEGRACAO " & vbCrLf &
                    "     FROM TB_ITENS_ORCAMENTO I " & vbCrLf &
                    "  LEFT OUTER JOIN TB_ITENS_AUXILIAR IA (NOLOCK) ON " & vbCrLf &
                    "     IA.COD_LOJA = I.COD_LOJA AND " & vbCrLf &
                    "     IA.DTA_ORCAMENTO = I.DTA_ORCAMENTO AND " & vbCrLf &
                    "     IA.NRO_ORCAMENTO = I.NRO_ORCAMENTO AND " & vbCrLf &
                    "     IA.COD_PRODUTO = I.COD_PRODUTO AND " & vbCrLf &
                    "     IA.IDE_SEQFIS = I.IDE_SEQFIS " & vbCrLf &
                    "  LEFT OUTER JOIN TB_PRODUTO_BASICO B  " & vbCrLf &
                    "     ON B.COD_PRODUTO = I.COD_PRODUTO  " & vbCrLf &
                    "  LEFT OUTER JOIN TB_FABRICANTE F ON " & vbCrLf &
                    "  F.COD_FABRICANTE = B.COD_FABRICANTE " & vbCrLf &
                    "  LEFT OUTER JOIN TB_PRODUTO_ESTOQUE E " & vbCrLf &
                    "     ON E.COD_PRODUTO = I.COD_PRODUTO " & vbCrLf &
                    "     AND E.COD_LOJA = I.COD_LOJA " & vbCrLf &
                    "  LEFT OUTER JOIN TB_PROMO_LOJA PL  " & vbCrLf &
                    "     ON PL.COD_LOJA = I.COD_LOJA " & vbCrLf &
                    "     AND PL.COD_PROMOCAO = I.COD_PROMOCAO " & vbCrLf &
                    "  LEFT OUTER JOIN TB_PROMO_PRODUTO PP " & vbCrLf &
                    "     ON PP.COD_PRODUTO = I.COD_PRODUTO " & vbCrLf &
                    "     AND PP.COD_PROMOCAO = I.COD_PROMOCAO " & vbCrLf &
                    "  LEFT OUTER JOIN TB_PROMOCAO PM " & vbCrLf &
                    "     ON PM.COD_PROMOCAO = I.COD_PROMOCAO " & vbCrLf &
                    "  LEFT OUTER JOIN TB_OPERACAO_FISCAL OP " & vbCrLf &
                    "     ON OP.COD_CLASSIFICACAO  = B.COD_CLASSIFICACAO  " & vbCrLf &
                    "     AND OP.COD_LOJA=I.COD_LOJA  " & vbCrLf &
                    "     AND OP.FLG_PRINCIPAL = 'S' " & vbCrLf &
                    " LEFT OUTER JOIN TB_DADOS_OPERACAO DO ON " & vbCrLf &
                    " DO.COD_CLASSIFICACAO = OP.COD_CLASSIFICACAO AND " & vbCrLf &
                    " DO.FLG_TIPO_OPERACAO = OP.FLG_TIPO_OPERACAO AND " & vbCrLf &
                    " DO.FLG_OPERACAO = OP.FLG_OPERACAO AND " & vbCrLf &
                    " DO.FLG_CGCPF = OP.FLG_CGCPF AND " & vbCrLf &
                    " DO.FLG_ESTADO = OP.FLG_ESTADO AND " & vbCrLf &
                    " DO.COD_LOJA = OP.COD_LOJA AND " & vbCrLf &
                    " DO.COD_PRODUTO = B.COD_PRODUTO " & vbCrLf &
                    " LEFT OUTER JOIN TB_CFOP AS C1 ON " & vbCrLf &
                    " C1.IDE_CFOP=DO.IDE_CFOP" & vbCrLf &
                    "  LEFT OUTER JOIN TB_PIS " & vbCrLf &
                    "     ON TB_PIS.COD_PIS  = OP.COD_PIS " & vbCrLf &
                    "     AND TB_PIS.FLAG_PIS  = OP.FLG_OPERACAO " & vbCrLf &
                    "  LEFT OUTER JOIN TB_COFINS " & vbCrLf &
                    "     ON TB_COFINS.COD_COFINS  = OP.COD_COFINS " & vbCrLf &
                    "     AND TB_COFINS.FLAG_COFINS  = OP.FLG_OPERACAO " & vbCrLf &
                    "  LEFT OUTER JOIN TB_CLASSIFICACAO CL " & vbCrLf &
                    "     ON CL.COD_CLASSIFICACAO  = B.COD_CLASSIFICACAO " & vbCrLf &
                    "  LEFT OUTER JOIN TB_CFOP C " & vbCrLf &
                    "     ON C.IDE_CFOP = OP.IDE_CFOP " & vbCrLf &
                    "  LEFT OUTER JOIN TB_LINHA_PRODUTO LP " & vbCrLf &
                    "     ON LP.COD_LINHA_PRODUTO = B.COD_LINHA_PRODUTO " & vbCrLf &
                    "  LEFT OUTER JOIN TB_CONTROLADO P" & vbCrLf &
                    "     ON P.COD_PRODUTO = B.COD_PRODUTO  AND " & vbCrLf &
                    "        P.COD_LOJA = I.COD_LOJA " & vbCrLf

            ' Prescription data R is matched per item line, including IDE_SEQFIS, so two lines of
            ' the same product in one budget each carry their own prescription. TB_IMPOSTO is
            ' limited to rows whose validity range contains today and whose UF equals the store's
            ' own state, not sUFDest. The dates are compared as yyyymmdd text, so time of day is
            ' ignored and both ends are inclusive. TB_PRODUTO_RELACIONA is joined on product
            ' alone, so several rows there for one product can yield one output line per distinct
            ' QTD_UTILIZACAO_DIA.
            sSql &= "  LEFT OUTER JOIN TB_ITENS_RECEITA R" & vbCrLf &
                    "     ON R.COD_PRODUTO = I.COD_PRODUTO  " & vbCrLf &
                    "     AND R.COD_LOJA= I.COD_LOJA  " & vbCrLf &
                    "     AND R.NRO_ORCAMENTO =I.NRO_ORCAMENTO" & vbCrLf &
                    "     AND R.DTA_ORCAMENTO = I.DTA_ORCAMENTO " & vbCrLf &
                    "     AND R.IDE_SEQFIS = I.IDE_SEQFIS " & vbCrLf &
                    "  LEFT OUTER JOIN TB_EMPRESAS " & vbCrLf &
                    "     ON TB_EMPRESAS.COD_LOJA = I.COD_LOJA" & vbCrLf &
                    "  LEFT OUTER JOIN TB_IMPOSTO " & vbCrLf &
                    "     ON TB_IMPOSTO.DSC_CLASSIFICACAO=CL.DSC_CLASSIFICACAO" & vbCrLf &
                    "     AND CONVERT(VARCHAR,TB_IMPOSTO.DTA_INICIO, 112)<= CONVERT(VARCHAR, GETDATE(), 112)" & vbCrLf &
                    "     AND CONVERT(VARCHAR,TB_IMPOSTO.DTA_FINAL, 112)>= CONVERT(VARCHAR, GETDATE(), 112)" & vbCrLf &
                    "     AND TB_IMPOSTO.UF = TB_EMPRESAS.UF" & vbCrLf &
                    " LEFT OUTER JOIN TB_PRODUTO_RELACIONA " & vbCrLf &
                    "     ON TB_PRODUTO_RELACIONA.COD_PRODUTO = I.COD_PRODUTO " & vbCrLf &
                    " LEFT OUTER JOIN TB_ENDERECO_PRODUTO EP ON " & vbCrLf &
                    "    EP.COD_ENDERECO_PRODUTO = E.COD_ENDERECO_PRODUTO " & vbCrLf

            ' Lot LO is joined only when it is active ('A') with positive quantity. The movement
            ' used is the one stored on the item in NRO_MOV_LOTE and DTA_MOV_LOTE. When those are
            ' null, each subquery takes the first active lot movement ordered by DTA_MOVIMENTACAO
            ' then NRO_MOVIMENTACAO, which is the oldest. Expiry and manufacture dates prefer the
            ' item's own and fall back to this lot's, both as yyyymmdd text. When no lot
            ' qualifies, the LO columns are null, NRO_MOVIMENTACAO becomes '' and those dates come
            ' only from the item.
            sSql &= " LEFT OUTER JOIN TB_LOTE LO (NOLOCK) ON " & vbCrLf &
                    " LO.NRO_LOTE = I.NRO_LOTE AND " & vbCrLf &
                    " LO.COD_PRODUTO = I.COD_PRODUTO AND " & vbCrLf &
                    " LO.COD_LOJA = I.COD_LOJA AND " & vbCrLf &
                    " LO.STATUS_LOTE = 'A' AND " & vbCrLf &
                    " ISNULL(LO.QTA_LOTE,0) > 0 AND " & vbCrLf &
                    " LO.NRO_MOVIMENTACAO = CASE WHEN I.NRO_MOV_LOTE IS NOT NULL " & vbCrLf &
                    "                                                        THEN I.NRO_MOV_LOTE " & vbCrLf &
                    "                                                        ELSE (SELECT TOP 1 NRO_MOVIMENTACAO FROM TB_LOTE " & vbCrLf &
                    "                                                                                  WHERE " & vbCrLf &
                    "                                                                                  COD_LOJA = I.COD_LOJA AND " & vbCrLf &
                    "                                                                                  COD_PRODUTO = I.COD_PRODUTO AND " & vbCrLf &
                    "                                                                                  NRO_LOTE = I.NRO_LOTE AND " & vbCrLf &
                    "                                                                                  STATUS_LOTE = 'A' AND " & vbCrLf &
                    "                                                                                  ISNULL(QTA_LOTE,0) > 0 ORDER BY DTA_MOVIMENTACAO, NRO_MOVIMENTACAO) END AND " & vbCrLf &
                    " LO.DTA_MOVIMENTACAO = CASE WHEN I.DTA_MOV_LOTE IS NOT NULL " & vbCrLf &
                    "                                                        THEN I.DTA_MOV_LOTE " & vbCrLf &
                    "                                                        ELSE (SELECT TOP 1 DTA_MOVIMENTACAO FROM TB_LOTE " & vbCrLf &
                    "                                                                                  WHERE " & vbCrLf &
                    "                                                                                  COD_LOJA = I.COD_LOJA AND " & vbCrLf &
                    "                                                                                  COD_PRODUTO = I.COD_PRODUTO AND " & vbCrLf &
                    "                                                                                  NRO_LOTE = I.NRO_LOTE AND " & vbCrLf &
                    "                                                                                  STATUS_LOTE = 'A' AND " & vbCrLf &
                    "                                                                                  ISNULL(QTA_LOTE,0) > 0 ORDER BY DTA_MOVIMENTACAO, NRO_MOVIMENTACAO) END  " & vbCrLf

            ' PA feeds the state-specific tax override in the fiscal columns. It is keyed through
            ' the stock row E, so an item without a stock row for the store never gets the
            ' override.
            sSql &= " LEFT OUTER JOIN TB_PRODUTO_AUXILIAR PA (NOLOCK) ON " & vbCrLf &
                    " PA.COD_PRODUTO = E.COD_PRODUTO AND " & vbCrLf &
                    " PA.COD_LOJA = E.COD_LOJA " & vbCrLf

            ' Reduction rate for the caller's destination state, with quotes in sUFDest doubled
            ' before insertion. When there is no row for that state, PER_REDUCAO is 0.
            sSql &= " LEFT OUTER JOIN TB_REDUCAO (NOLOCK) ON " & vbCrLf &
                    " TB_REDUCAO.COD_PRODUTO = E.COD_PRODUTO AND " & vbCrLf &
                    " TB_REDUCAO.COD_LOJA = E.COD_LOJA AND " & vbCrLf &
                    " TB_REDUCAO.UF = '" & Replace(sUFDest, "'", "''") & "' " & vbCrLf

            ' Supplies DSC_VENDEDOR from the item's COD_VENDEDOR; a seller with no user row gives
            ' ''.
            sSql &= " LEFT OUTER JOIN TB_USUARIO_SISTEMA (NOLOCK) VE ON " & vbCrLf &
                    " VE.COD_USUARIO_SISTEMA = I.COD_VENDEDOR " & vbCrLf

            ' The two branches differ only in the exchange filter. Without bTroca, lines with a
            ' filled NRO_TROCA are dropped, so the negated values and 'T' status above can appear
            ' only when bTroca is True.
            If Not bTroca Then
                ' Both branches filter by store and by the given budget lists, and drop lines
                ' whose QTD_PEDIDO is null or 0. Ordering by IDE_SEQFIS alone means that when
                ' several budgets are listed, their lines interleave by sequence number instead of
                ' grouping per budget.
                sSql &=
                    "  WHERE I.COD_LOJA='" & Replace(sCodLoja, "'", "''") & "' " & vbCrLf &
                    "     AND I.DTA_ORCAMENTO IN (" & sDtOrcamento & ") " & vbCrLf &
                    "     AND I.NRO_ORCAMENTO IN (" & sOrcamento & ")" & vbCrLf &
                    "     AND ISNULL(I.QTD_PEDIDO,0) <> 0 " & vbCrLf &
                    "     AND ISNULL(I.NRO_TROCA,'') = '' " & vbCrLf &
                    "  ORDER BY I.IDE_SEQFIS"
            Else
                ' Exchange mode keeps regular and exchange lines together. Each exchange line is
                ' recognisable by STS_ITEM_ORCAMENTO 'T' and a negative VLR_ITEM and VALOR_VENDA.
                sSql &=
                    "  WHERE I.COD_LOJA='" & Replace(sCodLoja, "'", "''") & "' " & vbCrLf &
                    "     AND I.DTA_ORCAMENTO IN (" & sDtOrcamento & ") " & vbCrLf &
                    "     AND I.NRO_ORCAMENTO IN (" & sOrcamento & ")" & vbCrLf &
                    "     AND ISNULL(I.QTD_PEDIDO,0) <> 0 " & vbCrLf &
                    "  ORDER BY I.IDE_SEQFIS"
            End If

        Catch ex As Exception
            ' An empty string is the failure result, and callers must check for it before
            ' executing.
            sSql = ""
        End Try

        Return sSql

    End Function

End Class
