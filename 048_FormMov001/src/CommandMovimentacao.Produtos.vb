' Builds SQL Server SELECT statements as strings for fiscal operation lookup, PIS code checks, the
' in-stock product list of a store, the components of a kit and the items of a movement. The
' functions only return query text; the caller runs it and reads columns by the aliases set here.
' Every caller value passes through TextoSql and is placed inside single quotes, so all filters
' compare against string literals. Operacao_Fiscal and Produto return an empty string when
' building fails, which callers must check before executing.
Partial Public Class CommandMovimentacao

    ''' <summary>
    ''' Returns the query for fiscal operation rows that match all six filters at once:
    ''' classification, store, operation type, operation, state flag and CPF/CNPJ flag. The two LEFT
    ''' OUTER JOINs only add CFOP and classification descriptions. An operation without a matching
    ''' CFOP row still comes back, with COD_CFOP and DSC_CFOP as NULL.
    ''' </summary>
    Public Shared Function Operacao_Fiscal(ByVal sCodLoja As String, ByVal sClassificacao As String, ByVal sEstado As String, ByVal sTipoOperacao As String, sOperacao As String, sCgcpf As String) As String
        ' Only string building sits inside the Try. On any exception the function returns
        ' String.Empty instead of propagating, so a caller must treat an empty result as failure
        ' and not execute it.
        Try
            ' PER_TRIBUTACAO, PER_SITUACAO and VLR_IPI come back as 0 when NULL, so numeric
            ' readers need no DBNull check for those three. The other fiscal codes and flags may
            ' still be NULL.
            Operacao_Fiscal = " SELECT " & vbCrLf & _
            " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO, " & vbCrLf & _
            " TB_OPERACAO_FISCAL.IDE_CFOP, " & vbCrLf & _
            " TB_OPERACAO_FISCAL.COD_TRIBUTACAO, " & vbCrLf & _
            " TB_OPERACAO_FISCAL.COD_SITUACAO, " & vbCrLf & _
            " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO, " & vbCrLf & _
            " TB_OPERACAO_FISCAL.FLG_OPERACAO, " & vbCrLf & _
            " TB_OPERACAO_FISCAL.COD_ORIGEM, " & vbCrLf & _
            " TB_OPERACAO_FISCAL.COD_MVA, " & vbCrLf & _
            " ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & vbCrLf & _
            " ISNULL(TB_OPERACAO_FISCAL.PER_SITUACAO,0) AS PER_SITUACAO, " & vbCrLf & _
            " TB_OPERACAO_FISCAL.FLG_CGCPF, " & vbCrLf & _
            " TB_OPERACAO_FISCAL.FLG_PRINCIPAL, " & vbCrLf & _
            " TB_OPERACAO_FISCAL.FLG_ESTADO, " & vbCrLf & _
            " ISNULL(TB_OPERACAO_FISCAL.VLR_IPI,0) AS VLR_IPI, " & vbCrLf & _
            " TB_OPERACAO_FISCAL.DSC_OPERACAO, " & vbCrLf & _
            " TB_OPERACAO_FISCAL.FLG_DEFAULT, " & vbCrLf & _
            " TB_OPERACAO_FISCAL.COD_PIS, " & vbCrLf & _
            " TB_OPERACAO_FISCAL.FLG_PIS, " & vbCrLf & _
            " TB_OPERACAO_FISCAL.COD_COFINS, " & vbCrLf & _
            " TB_OPERACAO_FISCAL.FLG_COFINS, " & vbCrLf & _
            " TB_OPERACAO_FISCAL.COD_LOJA, " & vbCrLf & _
            " TB_CFOP.COD_CFOP, " & vbCrLf & _
            " TB_CFOP.DSC_CFOP, " & vbCrLf & _
            " TB_CLASSIFICACAO.DSC_CLASSIFICACAO " & vbCrLf & _
            " FROM TB_OPERACAO_FISCAL  " & vbCrLf & _
            " LEFT OUTER JOIN TB_CFOP ON " & vbCrLf & _
            " TB_CFOP.IDE_CFOP =  TB_OPERACAO_FISCAL.IDE_CFOP " & vbCrLf & _
            " LEFT OUTER JOIN TB_CLASSIFICACAO ON " & vbCrLf & _
            " TB_CLASSIFICACAO.COD_CLASSIFICACAO = TB_OPERACAO_FISCAL.COD_CLASSIFICACAO " & vbCrLf & _
            " WHERE  " & vbCrLf & _
            " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = '" & TextoSql(sClassificacao) & "' AND " & vbCrLf & _
            " TB_OPERACAO_FISCAL.COD_LOJA = '" & TextoSql(sCodLoja) & "' AND " & vbCrLf & _
            " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO = '" & TextoSql(sTipoOperacao) & "' AND " & vbCrLf & _
            " TB_OPERACAO_FISCAL.FLG_OPERACAO = '" & TextoSql(sOperacao) & "'  AND  " & vbCrLf & _
            " TB_OPERACAO_FISCAL.FLG_ESTADO = '" & TextoSql(sEstado) & "'  AND  " & vbCrLf & _
            " TB_OPERACAO_FISCAL.FLG_CGCPF = '" & TextoSql(sCgcpf) & "' " & vbCrLf

        Catch ex As Exception
            ' An empty string is the only failure signal; the exception itself is discarded.
            Operacao_Fiscal = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Builds an existence check. The result holds a row for each TB_PIS entry whose code and
    ''' FLAG_PIS both equal the arguments, so an empty result means the pair is not registered. Only
    ''' COD_PIS is selected, so the query answers presence rather than supplying PIS details.
    ''' </summary>
    Public Shared Function Pis(ByVal sCodPis As String, ByVal sFlg As String) As String
        Pis = " SELECT  COD_PIS  FROM TB_PIS  WHERE  COD_PIS = '" & TextoSql(sCodPis) & "' AND  FLAG_PIS = '" & TextoSql(sFlg) & "' " & vbCrLf
    End Function

    ''' <summary>
    ''' Same check as the two-argument overload with an extra UF equality, so a code registered for
    ''' one state does not satisfy a lookup for another.
    ''' </summary>
    Public Shared Function Pis(ByVal sCodPis As String, ByVal sFlg As String, ByVal sUf As String) As String
        Pis = " SELECT  COD_PIS  FROM TB_PIS  WHERE  COD_PIS = '" & TextoSql(sCodPis) & "' AND  FLAG_PIS = '" & TextoSql(sFlg) & "' AND  UF = '" & TextoSql(sUf) & "' " & vbCrLf
    End Function

    ''' <summary>
    ''' Returns the product list for one store with stock, prices and resolved tax data.
    ''' TB_PRODUTO_BASICO drives the query and every other table is LEFT OUTER joined, so a lookup
    ''' with no match leaves its description columns NULL without dropping the product. A product
    ''' repeats once for each matching row in TB_PRODUTO_RELACIONA and for each principal fiscal
    ''' operation of its classification in that store.
    ''' </summary>
    Public Shared Function ProdEst(ByVal sCodLOja As String) As String
        ' Prices and stock are rounded in SQL to DECIMAL(12, iCasasVlr) and DECIMAL(11,
        ' iCasasQtd), with scales read from Almevik.ProPublicas when the string is built; with
        ' scale 2, a VALOR_VENDA of 10.456 arrives as 10.46. FLAG_ARREDONDAMENTO 'S' becomes
        ' FLG_ARREDONDAMENTO 'A', anything else including NULL becomes 'T'; FLAG_PROPRIO 'S'
        ' becomes 'P', otherwise 'T'. FLAG_KIT appears as both FLG_KIT and FLAG_KIT, defaulting to
        ' 'N'. QTA_EMBALAGEM, PER_MARGEM and PER_CONVERSOR default to 1, not 0. For COD_SITUACAO,
        ' COD_TRIBUTACAO and PER_TRIBUTACAO, a TB_DADOS_OPERACAO value wins over
        ' TB_OPERACAO_FISCAL; TRIBUTACAO repeats that percentage.
        ProdEst = " SELECT " & vbCrLf & _
            " TB_PRODUTO_BASICO.COD_PRODUTO, " & vbCrLf & _
            " TB_PRODUTO_BASICO.COD_LINHA_PRODUTO, " & vbCrLf & _
            " TB_PRODUTO_BASICO.COD_ATRIBUTO_1, " & vbCrLf & _
            " TB_PRODUTO_BASICO.COD_ATRIBUTO_2, " & vbCrLf & _
            " TB_PRODUTO_BASICO.COD_FABRICANTE, " & vbCrLf & _
            " TB_PRODUTO_BASICO.COD_UNIDADE, " & vbCrLf & _
            " TB_PRODUTO_BASICO.DSC_PRODUTO, " & vbCrLf & _
            " TB_PRODUTO_BASICO.DSC_OBSERVACAO, " & vbCrLf & _
            " ISNULL(TB_PRODUTO_BASICO.DSC_TECNICO, TB_PRODUTO_BASICO.DSC_PRODUTO) AS DSC_TECNICO, " & vbCrLf & _
            " TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO, " & vbCrLf & _
            " TB_PRODUTO_BASICO.COD_TIPO_PRODUTO, " & vbCrLf & _
            " ISNULL(TB_PRODUTO_BASICO.QTA_INFO, 0) AS QTA_INFO, " & vbCrLf & _
            " TB_PRODUTO_BASICO.DTA_ULT_ALTERACAO, " & vbCrLf & _
            " TB_PRODUTO_BASICO.COD_CLASSIFICACAO, " & vbCrLf & _
            " TB_PRODUTO_BASICO.FLAG_ARREDONDAMENTO, " & vbCrLf & _
            " ISNULL(TB_PRODUTO_BASICO.NRO_ALTURA, 0) As NRO_ALTURA, " & vbCrLf & _
            " ISNULL(TB_PRODUTO_BASICO.NRO_LARGURA, 0) As NRO_LARGURA, " & vbCrLf & _
            " ISNULL(TB_PRODUTO_BASICO.NRO_COMPRIMENTO, 0) As NRO_COMPRIMENTO, " & vbCrLf & _
            " TB_PRODUTO_BASICO.COD_LARGURA, " & vbCrLf & _
            " TB_PRODUTO_BASICO.COD_ALTURA, " & vbCrLf & _
            " TB_PRODUTO_BASICO.COD_COMPRIMENTO, " & vbCrLf & _
            " TB_PRODUTO_BASICO.FLAG_PROPRIO, " & vbCrLf & _
            " (Case When ISNULL(TB_PRODUTO_BASICO.FLAG_ARREDONDAMENTO,'N') = 'S' THEN 'A' ELSE 'T' END) AS FLG_ARREDONDAMENTO, " & vbCrLf & _
            " (CASE WHEN ISNULL(TB_PRODUTO_BASICO.FLAG_PROPRIO,'N') = 'S' THEN 'P' ELSE 'T' END) AS FLG_PROPRIO, " & vbCrLf & _
            " TB_PRODUTO_BASICO.FLG_REDUCAO, " & vbCrLf & _
            " TB_PRODUTO_BASICO.DSC_CEST, " & vbCrLf & _
            " TB_PRODUTO_BASICO.COD_UNIDADE_MEDIDA, " & vbCrLf & _
            " TB_PRODUTO_ESTOQUE.COD_PRODUTO, " & vbCrLf & _
            " TB_PRODUTO_ESTOQUE.COD_LOJA, " & vbCrLf & _
            " TB_PRODUTO_ESTOQUE.DTA_COMPRA, " & vbCrLf & _
            " TB_PRODUTO_ESTOQUE.DTA_ATUAL, " & vbCrLf & _
            " TB_PRODUTO_ESTOQUE.DTA_VALIDADE, " & vbCrLf & _
            " TB_PRODUTO_ESTOQUE.FLAG_MAXIMO, " & vbCrLf & _
            " TB_PRODUTO_ESTOQUE.FLG_MARGEM, " & vbCrLf & _
            " ISNULL(TB_PRODUTO_ESTOQUE.FLAG_KIT,'N') AS FLG_KIT, " & vbCrLf & _
            " ISNULL(TB_PRODUTO_ESTOQUE.FLAG_KIT,'N') AS FLAG_KIT, " & vbCrLf & _
            " ISNULL(TB_PRODUTO_ESTOQUE.PORCENTO_DESCONTO, 0) AS PORCENTO_DESCONTO, " & vbCrLf & _
            " ISNULL(TB_PRODUTO_ESTOQUE.DESCONTO_MAXIMO,0) AS DESCONTO_MAXIMO, " & vbCrLf & _
            " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PRECO_ANTERIOR,0) AS VALOR_PRECO_ANTERIOR, " & vbCrLf & _
            " CONVERT(DECIMAL(12," & Almevik.ProPublicas.iCasasVlr & "),ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA, 0)) AS VALOR_VENDA, " & vbCrLf & _
            " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_DESCONTO_1, 0) AS VALOR_DESCONTO_1, " & vbCrLf & _
            " CONVERT(DECIMAL(12," & Almevik.ProPublicas.iCasasVlr & "),ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA, 0)) AS VALOR_COMPRA, " & vbCrLf & _
            " TB_PRODUTO_ESTOQUE.CURVA_ABCQ, " & vbCrLf & _
            " TB_PRODUTO_ESTOQUE.CURVA_ABCV, " & vbCrLf & _
            " TB_PRODUTO_ESTOQUE.CURVA_RANKQ, " & vbCrLf & _
            " TB_PRODUTO_ESTOQUE.CURVA_RANKV, " & vbCrLf & _
            " TB_PRODUTO_ESTOQUE.DTA_ESTOQUE_ZERADO, " & vbCrLf & _
            " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_COMPRA, " & vbCrLf & _
            " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_ENTRADA, " & vbCrLf & _
            " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_VENDA, " & vbCrLf & _
            " TB_PRODUTO_ESTOQUE.FLAG_ENDERECO, " & vbCrLf & _
            " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_CALCULADA * 0,0) AS QTA_DEMANDA_CALCULADA_DIA, " & vbCrLf & _
            " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA * 0,0) AS QTA_DEMANDA_INFORMADA_DIA,  " & vbCrLf & _
            " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_CALCULADA, 0) AS QTA_DEMANDA_CALCULADA, " & vbCrLf & _
            " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA, 0) AS QTA_DEMANDA_INFORMADA, " & vbCrLf & _
            " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMPE, 0) AS QTA_EMPE, " & vbCrLf & _
            " ISNULL(TB_PRODUTO_ESTOQUE.QTA_FALTA, 0) AS QTA_FALTA, " & vbCrLf & _
            " CONVERT(DECIMAL(11," & Almevik.ProPublicas.iCasasQtd & "),ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE, 0)) AS QTA_ESTOQUE, " & vbCrLf & _
            " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE_MINIMO, 0) AS QTA_ESTOQUE_MINIMO, " & vbCrLf & _
            " ISNULL(TB_PRODUTO_ESTOQUE.QTA_PENDENTE, 0) AS QTA_PENDENTE, " & vbCrLf & _
            " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU, 0) AS VALOR_PMU, " & vbCrLf & _
            " TB_PRODUTO_ESTOQUE.COD_LOTE, " & vbCrLf & _
            " TB_PRODUTO_ESTOQUE.FLAG_ETIQUETA, " & vbCrLf & _
            " TB_PRODUTO_ESTOQUE.FLAG_CONTROLE, " & vbCrLf & _
            " TB_PRODUTO_ESTOQUE.DTA_ALTERACAO_VALOR, " & vbCrLf & _
            " TB_PRODUTO_ESTOQUE.DTA_ULT_ALTERACAO, " & vbCrLf & _
            " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM, " & vbCrLf & _
            " ISNULL(TB_PRODUTO_ESTOQUE.PER_MARGEM,1) AS PER_MARGEM, " & vbCrLf & _
            " ISNULL(TB_PRODUTO_ESTOQUE.PER_CONVERSOR, 1) AS PER_CONVERSOR, " & vbCrLf & _
            " TB_PRODUTO_ESTOQUE.STATUS_PRODUTO, " & vbCrLf & _
            " TB_PRODUTO_DETALHE.DSC_DETALHE, " & vbCrLf & _
            " TB_PRODUTO_DETALHE.DSC_OBS1, " & vbCrLf & _
            " TB_PRODUTO_DETALHE.COD_DETALHE, " & vbCrLf & _
            " TB_EMPRESAS.DSC_LOJA, " & vbCrLf & _
            " ISNULL(TB_PRODUTO_RELACIONA.QTA_DETALHE,0) AS QTA_DETALHE, " & vbCrLf & _
            " TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO, " & vbCrLf & _
            " ISNULL(TB_MVA.PER_ESTADUAL, 0 ) AS PER_ESTADUAL, " & vbCrLf & _
            " ISNULL(TB_MVA.PER_INTER_ESTADUAL, 0) AS PER_INTER_ESTADUAL, " & vbCrLf & _
            " TB_FABRICANTE.DSC_FANTASIA, " & vbCrLf & _
            " TB_ATRIBUTO_1.DSC_ATRIBUTO_1, " & vbCrLf & _
            " TB_ATRIBUTO_2.DSC_ATRIBUTO_2, " & vbCrLf & _
            " TB_TIPO_PRODUTO.DSC_TIPO_PRODUTO, " & vbCrLf & _
            " TB_ENDERECO_PRODUTO.DSC_ENDERECO_PRODUTO, " & vbCrLf & _
            " (CASE WHEN TB_DADOS_OPERACAO.COD_SITUACAO IS NOT NULL THEN TB_DADOS_OPERACAO.COD_SITUACAO ELSE TB_OPERACAO_FISCAL.COD_SITUACAO END) AS COD_SITUACAO,  " & vbCrLf & _
            " ISNULL((CASE WHEN TB_DADOS_OPERACAO.PER_TRIBUTACAO IS NOT NULL THEN TB_DADOS_OPERACAO.PER_TRIBUTACAO ELSE TB_OPERACAO_FISCAL.PER_TRIBUTACAO END),0) AS PER_TRIBUTACAO,  " & vbCrLf & _
            " (CASE WHEN TB_DADOS_OPERACAO.COD_TRIBUTACAO IS NOT NULL THEN TB_DADOS_OPERACAO.COD_TRIBUTACAO ELSE TB_OPERACAO_FISCAL.COD_TRIBUTACAO END) AS COD_TRIBUTACAO,  " & vbCrLf & _
            " ISNULL((CASE WHEN TB_DADOS_OPERACAO.PER_TRIBUTACAO IS NOT NULL THEN TB_DADOS_OPERACAO.PER_TRIBUTACAO ELSE TB_OPERACAO_FISCAL.PER_TRIBUTACAO END),0) AS TRIBUTACAO,  " & vbCrLf

        ' The store filter sits in the stock join's ON clause and is the only argument trimmed
        ' before quoting. The fiscal join keeps only operations with FLG_PRINCIPAL = 'S' for the
        ' product's classification and store. TB_DADOS_OPERACAO must then match that operation on
        ' every flag plus the product code, which is what lets the CASE columns above override per
        ' product. TB_MVA is keyed by the operation's MVA code and store, and its percentages
        ' become 0 when absent. This second COD_SITUACAO is the raw classification value, so the
        ' result has two columns of that name.
        ProdEst = ProdEst & " ISNULL(TB_OPERACAO_FISCAL.VLR_IPI,0) AS VALOR_IPI, " & vbCrLf & _
            " TB_OPERACAO_FISCAL.COD_SITUACAO, " & vbCrLf & _
            " TB_CLASSIFICACAO.DSC_CLASSIFICACAO, " & vbCrLf & _
            " TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO " & vbCrLf & _
            " FROM TB_PRODUTO_BASICO " & vbCrLf & _
            " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbCrLf & _
            " TB_PRODUTO_BASICO.COD_PRODUTO=TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & vbCrLf & _
            " TB_PRODUTO_ESTOQUE.COD_LOJA = '" & TextoSql(Trim(sCodLOja)) & "' " & vbCrLf & _
            " LEFT OUTER JOIN TB_FABRICANTE ON " & vbCrLf & _
            " TB_FABRICANTE.COD_FABRICANTE=TB_PRODUTO_BASICO.COD_FABRICANTE " & vbCrLf & _
            " LEFT OUTER JOIN TB_PRODUTO_RELACIONA ON " & vbCrLf & _
            " TB_PRODUTO_BASICO.COD_PRODUTO = TB_PRODUTO_RELACIONA.COD_PRODUTO " & vbCrLf & _
            " LEFT OUTER JOIN TB_PRODUTO_DETALHE ON " & vbCrLf & _
            " TB_PRODUTO_RELACIONA.COD_DETALHE = TB_PRODUTO_DETALHE.COD_DETALHE " & vbCrLf & _
            " LEFT OUTER JOIN TB_EMPRESAS ON " & vbCrLf & _
            " TB_PRODUTO_ESTOQUE.COD_LOJA=TB_EMPRESAS.COD_LOJA " & vbCrLf & _
            " LEFT OUTER JOIN TB_OPERACAO_FISCAL ON " & vbCrLf & _
            " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & vbCrLf & _
            " TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S' AND " & vbCrLf & _
            " TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & vbCrLf & _
            " LEFT OUTER JOIN TB_DADOS_OPERACAO ON " & vbCrLf & _
            " TB_DADOS_OPERACAO.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & vbCrLf & _
            " TB_DADOS_OPERACAO.FLG_TIPO_OPERACAO = TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO AND " & vbCrLf & _
            " TB_DADOS_OPERACAO.FLG_OPERACAO = TB_OPERACAO_FISCAL.FLG_OPERACAO AND " & vbCrLf & _
            " TB_DADOS_OPERACAO.FLG_CGCPF = TB_OPERACAO_FISCAL.FLG_CGCPF AND " & vbCrLf & _
            " TB_DADOS_OPERACAO.FLG_ESTADO = TB_OPERACAO_FISCAL.FLG_ESTADO AND " & vbCrLf & _
            " TB_DADOS_OPERACAO.COD_LOJA = TB_OPERACAO_FISCAL.COD_LOJA AND " & vbCrLf & _
            " TB_DADOS_OPERACAO.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO " & vbCrLf & _
            " LEFT OUTER JOIN TB_CLASSIFICACAO ON " & vbCrLf & _
            " TB_CLASSIFICACAO.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO " & vbCrLf & _
            " LEFT OUTER JOIN TB_MVA ON " & vbCrLf & _
            " TB_MVA.COD_MVA = TB_OPERACAO_FISCAL.COD_MVA  AND " & vbCrLf & _
            " TB_MVA.COD_LOJA = TB_OPERACAO_FISCAL.COD_LOJA " & vbCrLf & _
            " LEFT OUTER JOIN TB_ATRIBUTO_1 ON " & vbCrLf & _
            " TB_ATRIBUTO_1.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1 " & vbCrLf & _
            " LEFT OUTER JOIN TB_ATRIBUTO_2 ON " & vbCrLf & _
            " TB_ATRIBUTO_2.COD_ATRIBUTO_2 = TB_PRODUTO_BASICO.COD_ATRIBUTO_2 " & vbCrLf & _
            " LEFT OUTER JOIN TB_TIPO_PRODUTO ON " & vbCrLf & _
            " TB_TIPO_PRODUTO.COD_TIPO_PRODUTO = TB_PRODUTO_BASICO.COD_TIPO_PRODUTO " & vbCrLf & _
            " LEFT OUTER JOIN TB_ENDERECO_PRODUTO ON " & vbCrLf & _
            " TB_ENDERECO_PRODUTO.COD_ENDERECO_PRODUTO = TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO " & vbCrLf & _
            " LEFT OUTER JOIN TB_LINHA_PRODUTO ON " & vbCrLf & _
            " TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO " & vbCrLf

        ' These conditions test stock columns, so a product without a stock row for the store is
        ' dropped: its STATUS_PRODUTO is NULL and fails = 'A'. For example, an active product
        ' whose QTA_ESTOQUE is NULL or 0 is excluded, while one holding 0.5 is kept. Rows are
        ' sorted by product description.
        ProdEst += " WHERE " & vbCrLf & _
            " STATUS_PRODUTO = 'A' AND " & vbCrLf & _
            " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) > 0 " & vbCrLf & _
            " ORDER BY DSC_PRODUTO " & vbCrLf

    End Function

    ''' <summary>
    ''' Returns the component lines of one kit in one store: the TB_KIT rows whose COD_KIT equals
    ''' sCodProd. Each row is joined to its product, to that store's stock row, and to a fiscal
    ''' operation fixed to FLG_TIPO_OPERACAO 'B' with the given operation, CPF/CNPJ and state flags.
    ''' Those flag filters sit in the ON clause, so a component without a matching operation still
    ''' appears, with NULL tax codes and an empty COD_CFOP, rather than disappearing.
    ''' </summary>
    Public Shared Function ProdutoKit(ByVal sCodProd As String, ByVal sCodLoja As String, ByVal sFlgCnpj As String, _
                                      ByVal sFlgEstado As String, ByVal sFlgOperacao As String)

        ' Defaults here differ from ProdEst: QTA_EMBALAGEM falls back to 0, FLAG_CONTROLE to 'N',
        ' and COD_CFOP and DSC_CLASSIFICACAO to empty strings. QTA_PEDIDO is the component
        ' quantity from TB_KIT, or 0 when NULL. Stock is read in the kit row's store, which the
        ' WHERE clause pins to sCodLoja.
        ProdutoKit = " SELECT " & vbCrLf & _
            " PB.COD_PRODUTO, " & vbCrLf & _
            " PB.DSC_PRODUTO, " & vbCrLf & _
            " ISNULL(CF.COD_CFOP,'') AS COD_CFOP, " & vbCrLf & _
            " ISNULL(K.QTA_PEDIDO,0) AS QTA_PEDIDO, " & vbCrLf & _
            " ISNULL(PE.VALOR_VENDA,0) AS VALOR_VENDA, " & vbCrLf & _
            " OP.COD_TRIBUTACAO, " & vbCrLf & _
            " ISNULL(OP.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & vbCrLf & _
            " OP.COD_SITUACAO, " & vbCrLf & _
            " PB.COD_UNIDADE, " & vbCrLf & _
            " ISNULL(PE.QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & vbCrLf & _
            " ISNULL(PE.QTA_EMBALAGEM,0) AS QTA_EMBALAGEM, " & vbCrLf & _
            " ISNULL(PE.FLAG_CONTROLE,'N') AS FLAG_CONTROLE, " & vbCrLf & _
            " ISNULL(PE.VALOR_PMU,0) AS VALOR_PMU, " & vbCrLf & _
            " ISNULL(C.DSC_CLASSIFICACAO,'') AS DSC_CLASSIFICACAO " & vbCrLf & _
            " FROM TB_KIT K " & vbCrLf & _
            " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON " & vbCrLf & _
            " PB.COD_PRODUTO = K.COD_PRODUTO " & vbCrLf & _
            " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbCrLf & _
            " PE.COD_PRODUTO = PB.COD_PRODUTO AND " & vbCrLf & _
            " PE.COD_LOJA = K.COD_LOJA " & vbCrLf & _
            " LEFT OUTER JOIN TB_OPERACAO_FISCAL OP ON " & vbCrLf & _
            " OP.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO AND " & vbCrLf & _
            " OP.COD_LOJA = PE.COD_LOJA AND " & vbCrLf & _
            " OP.FLG_TIPO_OPERACAO = 'B' AND " & vbCrLf & _
            " OP.FLG_OPERACAO = '" & TextoSql(sFlgOperacao) & "' AND " & vbCrLf & _
            " OP.FLG_CGCPF = '" & TextoSql(sFlgCnpj) & "' AND " & vbCrLf & _
            " OP.FLG_ESTADO = '" & TextoSql(sFlgEstado) & "' " & vbCrLf & _
            " LEFT OUTER JOIN TB_CFOP CF ON " & vbCrLf & _
            " CF.IDE_CFOP = OP.IDE_CFOP " & vbCrLf & _
            " LEFT OUTER JOIN TB_CLASSIFICACAO C ON " & vbCrLf & _
            " C.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO " & vbCrLf & _
            " WHERE " & vbCrLf & _
            " K.COD_KIT = '" & TextoSql(sCodProd) & "' AND " & vbCrLf & _
            " K.COD_LOJA = '" & TextoSql(sCodLoja) & "' " & vbCrLf

    End Function

    ''' <summary>
    ''' Returns the item lines of one movement, identified by number, store and date and restricted
    ''' to FLG_MOVIMENTACAO = 'M', with product, tax reduction, controlled-product and lot details.
    ''' sDtMov is compared as a quoted literal against DTA_MOVIMENTACAO, so it must be in a form SQL
    ''' Server converts to that column's type. sUfDest only selects the TB_REDUCAO row, so
    ''' PER_REDUCAO is 0 when the destination state has no reduction for the product.
    ''' </summary>
    Public Shared Function Produto(ByVal sCodloja As String, ByVal sNroMov As String, _
                                   ByVal sDtMov As String, ByVal sUfDest As String) As String
        ' As in Operacao_Fiscal, any exception while building the text yields String.Empty.
        Try
            ' VLR_COMPRA falls back to the store's current TB_PRODUTO_ESTOQUE.VALOR_COMPRA when
            ' the item has none recorded, so an item saved without a cost shows the present cost.
            ' QTD_EMBALAGEM defaults to 1, while the other monetary and quantity fields default to
            ' 0.
            Produto = " SELECT " & vbCrLf & _
             " TB_ITENS_MOVIMENTACAO.COD_PRODUTO, " & vbCrLf & _
             " TB_ITENS_MOVIMENTACAO.COD_LOJA, " & vbCrLf & _
             " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO, " & vbCrLf & _
             " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO, " & vbCrLf & _
             " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_EMBALAGEM,1) AS QTD_EMBALAGEM, " & vbCrLf & _
             " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0) AS QTD_PEDIDO, " & vbCrLf & _
             " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_ITEM,0) AS VLR_ITEM, " & vbCrLf & _
             " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_LIQUIDO,0) AS VLR_LIQUIDO, " & vbCrLf & _
             " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_1,0) AS VLR_DESC_1, " & vbCrLf & _
             " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_2,0) AS VLR_DESC_2, " & vbCrLf & _
             " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_3,0) AS VLR_DESC_3, " & vbCrLf & _
             " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_CAIXA,0) AS VLR_DESC_CAIXA, " & vbCrLf & _
             " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_TOTAL,0) AS VLR_DESC_TOTAL, " & vbCrLf & _
             " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_PMU,0) AS VLR_PMU, " & vbCrLf & _
             " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO, " & vbCrLf & _
             " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESPESAS,0) AS VLR_DESPESAS, " & vbCrLf & _
             " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_COMPRA,TB_PRODUTO_ESTOQUE.VALOR_COMPRA) AS VLR_COMPRA, " & vbCrLf & _
             " TB_ITENS_MOVIMENTACAO.IDE_SEQFIS, " & vbCrLf & _
             " TB_ITENS_MOVIMENTACAO.NRO_LOTE, " & vbCrLf & _
             " TB_ITENS_MOVIMENTACAO.FLG_CONTROLE, " & vbCrLf & _
             " TB_PRODUTO_BASICO.COD_UNIDADE, " & vbCrLf & _
             " TB_ITENS_MOVIMENTACAO.DSC_PRODUTO, " & vbCrLf & _
             " TB_PRODUTO_BASICO.COD_CLASSIFICACAO, " & vbCrLf

            ' The result holds two NRO_LOTE columns: the item's own value above, and this one from
            ' the matched TB_LOTE row, which is an empty string when no lot row matched.
            ' TB_CONTROLADO and TB_REDUCAO are read with NOLOCK, so these joins take no shared
            ' locks. COD_MS is empty when the product has no controlled entry in the store.
            Produto = Produto & " ISNULL(TB_PRODUTO_BASICO.DSC_CEST,'') AS DSC_CEST, " & vbCrLf & _
             " ISNULL(L.NRO_LOTE,'') AS NRO_LOTE, " & vbCrLf & _
             " L.DTA_VENCIMENTO, " & vbCrLf & _
             " L.DTA_FABRICACAO, " & vbCrLf & _
             " ISNULL(TB_REDUCAO.PER_REDUCAO,0) AS PER_REDUCAO, " & vbCrLf & _
             " ISNULL(TB_CONTROLADO.COD_MS,'') AS COD_MS " & vbCrLf & _
             " FROM TB_ITENS_MOVIMENTACAO " & vbCrLf & _
             " LEFT OUTER JOIN TB_PRODUTO_BASICO ON " & vbCrLf & _
             " TB_PRODUTO_BASICO.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO " & vbCrLf & _
             " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbCrLf & _
             " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO AND " & vbCrLf & _
             " TB_PRODUTO_ESTOQUE.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA " & vbCrLf & _
             " LEFT OUTER JOIN TB_CONTROLADO (NOLOCK) ON " & vbCrLf & _
             " TB_CONTROLADO.COD_PRODUTO=TB_PRODUTO_BASICO.COD_PRODUTO AND" & vbCrLf & _
             " TB_CONTROLADO.COD_LOJA=TB_ITENS_MOVIMENTACAO.COD_LOJA" & vbCrLf & _
             " LEFT OUTER JOIN TB_REDUCAO (NOLOCK) ON " & vbCrLf & _
             " TB_REDUCAO.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & vbCrLf & _
             " TB_REDUCAO.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND " & vbCrLf & _
             " TB_REDUCAO.UF = '" & TextoSql(sUfDest) & "' " & vbCrLf

            ' The lot join narrows to one row when several rows share the lot number. Both
            ' correlated subqueries order that product's lot rows in the store by STATUS_LOTE,
            ' then DTA_VENCIMENTO, and take the first. The join then requires both the due date
            ' and the last-alteration date to equal that first row's values. For example, given
            ' lot rows with status 'A' due in March and status 'B' due in January, the 'A' row is
            ' chosen because status sorts before date. DTA_VENCIMENTO and DTA_FABRICACAO are NULL
            ' when nothing matched.
            Produto = Produto & "	LEFT OUTER JOIN TB_LOTE (NOLOCK) L ON     " & vbCrLf & _
        "		L.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND           " & vbCrLf & _
        "		L.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND     " & vbCrLf & _
             "    L.NRO_LOTE = TB_ITENS_MOVIMENTACAO.NRO_LOTE AND " & vbCrLf & _
             "    L.DTA_VENCIMENTO = (SELECT TOP 1 DTA_VENCIMENTO FROM TB_LOTE " & _
             " WHERE " & _
             " COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO AND " & _
             " COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & _
             " NRO_LOTE = TB_ITENS_MOVIMENTACAO.NRO_LOTE " & vbCrLf & _
             " ORDER BY STATUS_LOTE, DTA_VENCIMENTO) AND " & vbCrLf & _
             "    L.DTA_ULT_ALTERACAO = (SELECT TOP 1 DTA_ULT_ALTERACAO FROM TB_LOTE " & _
             " WHERE " & _
             " COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO AND " & _
             " COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & _
             " NRO_LOTE = TB_ITENS_MOVIMENTACAO.NRO_LOTE " & vbCrLf & _
             " ORDER BY STATUS_LOTE, DTA_VENCIMENTO) " & vbCrLf & _
             " WHERE " & vbCrLf & _
             " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = '" & TextoSql(sNroMov) & "' AND " & vbCrLf & _
             " TB_ITENS_MOVIMENTACAO.COD_LOJA = '" & TextoSql(sCodloja) & "' AND " & vbCrLf & _
             " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO = '" & TextoSql(sDtMov) & "' AND " & vbCrLf & _
             " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'M' " & vbCrLf

        Catch ex As Exception
            ' String.Empty signals that building failed; no partial query is returned.
            Produto = String.Empty
        End Try


    End Function



End Class
