' Builds SQL Server query text for product stock lookups, invoice headers, invoice items and
' orders; each shared function on the partial StringConexao class returns the text and does not
' run it. MovProduto and Pedido put their arguments straight into the text, passing each quoted
' value through TextoSql. Nota and NotaProduto return fixed text with @-named placeholders that
' the caller must bind as command parameters. Every function catches exceptions and returns an
' empty string, so callers must treat an empty result as a failure and not as a query. MovProduto
' also reads decimal-place counts from ProPublicas and a status test from StatusPedido when it is
' called, so their current values shape the text it produces.
Imports Auxiliares

Partial Public Class StringConexao

    ''' <summary>
    ''' Builds the product search against stock in store sCodLoja. The WHERE clause comes from three
    ''' choices checked in turn: bCodAlter (search by alternative code), an empty sTipo (free search
    ''' on code or description), or sTipo "C"/"D" (exact match). A status filter and a sort by
    ''' description are then appended.
    ''' </summary>
    Shared Function MovProduto(ByVal sCodLoja As String, sPesquisa As String, bCodAlter As Boolean, sCodFab As String, sTipo As String, sStatus As String, Optional iDias As Integer = 1, Optional bEspecial As Boolean = False, Optional sCodDest As String = "") As String
        ' The column list keeps both a rounded and a raw copy of prices. VALOR_VENDA is cast to
        ' DECIMAL(12, ProPublicas.iCasasVlr) while VALOR_VENDA1 is unrounded, so with iCasasVlr =
        ' 2 a stored 10.456 comes back as 10.46 and as 10.456. QTA_ESTOQUE is cast the same way
        ' with ProPublicas.iCasasQtd. Many numeric columns are wrapped in ISNULL so that missing
        ' values read as zero, or as one for packaging, margin and conversion.
        Try
            ' The demand columns are multiplied by iDias inside the SQL, so a calculated demand of
            ' 3 with iDias = 7 yields QTA_DEMANDA_CALCULADA_DIA = 21, and the default of 1 leaves
            ' it unchanged. FLAG_ARREDONDAMENTO and FLAG_PROPRIO are mapped to letters: 'S'
            ' becomes 'A' or 'P', and anything else, null included, becomes 'T'. @CODALTERNATIVO
            ' is a text marker, not a bound parameter. It is swapped out further down depending on
            ' bCodAlter, so it has to stay in the select list.
            Dim sSQL As String = " SELECT " & vbCrLf &
                                    " TB_PRODUTO_BASICO.COD_PRODUTO, " & vbCrLf &
                                    " TB_PRODUTO_BASICO.COD_LINHA_PRODUTO, " & vbCrLf &
                                    " TB_PRODUTO_BASICO.COD_ATRIBUTO_1, " & vbCrLf &
                                    " TB_PRODUTO_BASICO.COD_ATRIBUTO_2, " & vbCrLf &
                                    " TB_PRODUTO_BASICO.COD_FABRICANTE, " & vbCrLf &
                                    " TB_PRODUTO_BASICO.COD_UNIDADE, " & vbCrLf &
                                    " TB_PRODUTO_BASICO.DSC_PRODUTO, " & vbCrLf &
                                    " TB_PRODUTO_BASICO.DSC_OBSERVACAO, " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_BASICO.DSC_TECNICO, TB_PRODUTO_BASICO.DSC_PRODUTO) AS DSC_TECNICO, " & vbCrLf &
                                    " TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO, " & vbCrLf &
                                    " TB_PRODUTO_BASICO.COD_TIPO_PRODUTO, " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_BASICO.QTA_INFO, 0) AS QTA_INFO, " & vbCrLf &
                                    " TB_PRODUTO_BASICO.DTA_ULT_ALTERACAO, " & vbCrLf &
                                    " TB_PRODUTO_BASICO.COD_CLASSIFICACAO, " & vbCrLf &
                                    " TB_PRODUTO_BASICO.FLAG_ARREDONDAMENTO, " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_BASICO.NRO_ALTURA, 0) As NRO_ALTURA, " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_BASICO.NRO_LARGURA, 0) As NRO_LARGURA, " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_BASICO.NRO_COMPRIMENTO, 0) As NRO_COMPRIMENTO, " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_BASICO.COD_LOJA_REMOTA,'') AS COD_LOJA_REMOTA, " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_BASICO.COD_TUSS,'') AS COD_TUSS, " & vbCrLf &
                                    " TB_PRODUTO_BASICO.COD_LARGURA, " & vbCrLf &
                                    " TB_PRODUTO_BASICO.COD_ALTURA, " & vbCrLf &
                                    " TB_PRODUTO_BASICO.COD_COMPRIMENTO, " & vbCrLf &
                                    " TB_PRODUTO_BASICO.FLAG_PROPRIO, " & vbCrLf &
                                    " (Case When ISNULL(TB_PRODUTO_BASICO.FLAG_ARREDONDAMENTO,'N') = 'S' THEN 'A' ELSE 'T' END) AS FLG_ARREDONDAMENTO, " & vbCrLf &
                                    " (CASE WHEN ISNULL(TB_PRODUTO_BASICO.FLAG_PROPRIO,'N') = 'S' THEN 'P' ELSE 'T' END) AS FLG_PROPRIO, " & vbCrLf &
                                    " TB_PRODUTO_BASICO.FLG_REDUCAO, " & vbCrLf &
                                    " TB_PRODUTO_BASICO.DSC_CEST, " & vbCrLf &
                                    " TB_PRODUTO_BASICO.COD_UNIDADE_MEDIDA, " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.COD_PRODUTO, " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.COD_LOJA, " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.DTA_COMPRA, " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.DTA_ATUAL, " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.DTA_VALIDADE, " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.FLAG_MAXIMO, " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.FLG_MARGEM, " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_ESTOQUE.FLAG_KIT,'N') AS FLG_KIT, " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_ESTOQUE.FLAG_KIT,'N') AS FLAG_KIT, " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_ESTOQUE.PORCENTO_DESCONTO, 0) AS PORCENTO_DESCONTO, " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_ESTOQUE.DESCONTO_MAXIMO,0) AS DESCONTO_MAXIMO, " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PRECO_ANTERIOR,0) AS VALOR_PRECO_ANTERIOR, " & vbCrLf &
                                    " CONVERT(DECIMAL(12," & ProPublicas.iCasasVlr & "),ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA, 0)) AS VALOR_VENDA, " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA, 0) AS VALOR_VENDA1, " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_DESCONTO_1, 0) AS VALOR_DESCONTO_1, " & vbCrLf &
                                    " CONVERT(DECIMAL(12," & ProPublicas.iCasasVlr & "),ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA, 0)) AS VALOR_COMPRA, " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA, 0) AS VALOR_COMPRA1, " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.CURVA_ABCQ, " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.CURVA_ABCV, " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.CURVA_RANKQ, " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.CURVA_RANKV, " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.DTA_ESTOQUE_ZERADO, " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_COMPRA, " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_ENTRADA, " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_VENDA, " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.FLAG_ENDERECO, " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_CALCULADA * " & iDias & ",0) AS QTA_DEMANDA_CALCULADA_DIA, " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA * " & iDias & ",0) AS QTA_DEMANDA_INFORMADA_DIA,  " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_CALCULADA, 0) AS QTA_DEMANDA_CALCULADA, " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA, 0) AS QTA_DEMANDA_INFORMADA, " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMPE, 0) AS QTA_EMPE, " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_FALTA, 0) AS QTA_FALTA, " & vbCrLf &
                                    " CONVERT(DECIMAL(11," & ProPublicas.iCasasQtd & "),ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE, 0)) AS QTA_ESTOQUE, " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE_MINIMO, 0) AS QTA_ESTOQUE_MINIMO, " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_PENDENTE, 0) AS QTA_PENDENTE, " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU, 0) AS VALOR_PMU, " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.COD_LOTE, " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.FLAG_ETIQUETA, " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.FLAG_CONTROLE, " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.DTA_ALTERACAO_VALOR, " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.DTA_ULT_ALTERACAO, " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM, " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_ESTOQUE.PER_MARGEM,1) AS PER_MARGEM, " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_ESTOQUE.PER_CONVERSOR, 1) AS PER_CONVERSOR, " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.STATUS_PRODUTO, " & vbCrLf &
                                    " PE.STATUS_PRODUTO AS STATUS_DESTINO , " & vbCrLf &
                                    " TB_PRODUTO_DETALHE.DSC_DETALHE, " & vbCrLf &
                                    " TB_PRODUTO_DETALHE.DSC_OBS1, " & vbCrLf &
                                    " TB_PRODUTO_DETALHE.COD_DETALHE, " & vbCrLf &
                                    " TB_EMPRESAS.DSC_LOJA, " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_RELACIONA.QTA_DETALHE,0) AS QTA_DETALHE, " & vbCrLf &
                                    " @CODALTERNATIVO, " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO, " & vbCrLf &
                                    " TB_FABRICANTE.DSC_FANTASIA, " & vbCrLf &
                                    " TB_ATRIBUTO_1.DSC_ATRIBUTO_1, " & vbCrLf &
                                    " TB_ATRIBUTO_2.DSC_ATRIBUTO_2, " & vbCrLf &
                                    " TB_TIPO_PRODUTO.DSC_TIPO_PRODUTO, " & vbCrLf &
                                    " TB_ENDERECO_PRODUTO.DSC_ENDERECO_PRODUTO, " & vbCrLf
            ' Tax fields prefer the product-specific row in TB_DADOS_OPERACAO and fall back to the
            ' classification-wide row in TB_OPERACAO_FISCAL when the product row has no value. The
            ' rate is exposed twice, as PER_TRIBUTACAO and TRIBUTACAO, and is 0 when neither table
            ' has one.
            sSQL &= " (CASE WHEN TB_DADOS_OPERACAO.COD_SITUACAO IS NOT NULL THEN TB_DADOS_OPERACAO.COD_SITUACAO ELSE TB_OPERACAO_FISCAL.COD_SITUACAO END) AS COD_SITUACAO,  " & vbCrLf &
                                    " ISNULL((CASE WHEN TB_DADOS_OPERACAO.PER_TRIBUTACAO IS NOT NULL THEN TB_DADOS_OPERACAO.PER_TRIBUTACAO ELSE TB_OPERACAO_FISCAL.PER_TRIBUTACAO END),0) AS PER_TRIBUTACAO,  " & vbCrLf &
                                    " (CASE WHEN TB_DADOS_OPERACAO.COD_TRIBUTACAO IS NOT NULL THEN TB_DADOS_OPERACAO.COD_TRIBUTACAO ELSE TB_OPERACAO_FISCAL.COD_TRIBUTACAO END) AS COD_TRIBUTACAO,  " & vbCrLf &
                                    " ISNULL((CASE WHEN TB_DADOS_OPERACAO.PER_TRIBUTACAO IS NOT NULL THEN TB_DADOS_OPERACAO.PER_TRIBUTACAO ELSE TB_OPERACAO_FISCAL.PER_TRIBUTACAO END),0) AS TRIBUTACAO,  " & vbCrLf &
                                    " ISNULL(TB_OPERACAO_FISCAL.VLR_IPI,0) AS VALOR_IPI, " & vbCrLf &
                                    " TB_OPERACAO_FISCAL.COD_SITUACAO, " & vbCrLf
            sSQL &= " TB_CLASSIFICACAO.DSC_CLASSIFICACAO, " & vbCrLf &
                    " TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO " & vbCrLf
            ' Every join is LEFT OUTER and read with NOLOCK. TB_PRODUTO_ESTOQUE is joined once for
            ' sCodLoja and again as PE for sCodDest, which is where STATUS_DESTINO comes from; it
            ' is null when sCodDest has no stock row. TB_OPERACAO_FISCAL is limited to the
            ' FLG_PRINCIPAL = 'S' row of the stock row's store. TB_DADOS_OPERACAO must match that
            ' row on every operation flag plus the product, which lets the CASE columns above
            ' choose between them. A product with several TB_PRODUTO_RELACIONA rows appears once
            ' per related detail.
            sSQL += " FROM TB_PRODUTO_BASICO (NOLOCK) " & vbCrLf &
                                    " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) ON " & vbCrLf &
                                    " TB_PRODUTO_BASICO.COD_PRODUTO=TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.COD_LOJA = '" & TextoSql(Trim(sCodLoja)) & "' " & vbCrLf &
                                    " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON " & vbCrLf &
                                    " PE.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO AND " & vbCrLf &
                                    " PE.COD_LOJA = '" & TextoSql(Trim(sCodDest)) & "' " & vbCrLf &
                                    " LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) ON " & vbCrLf &
                                    " TB_FABRICANTE.COD_FABRICANTE=TB_PRODUTO_BASICO.COD_FABRICANTE " & vbCrLf &
                                    " LEFT OUTER JOIN TB_PRODUTO_RELACIONA (NOLOCK) ON " & vbCrLf &
                                    " TB_PRODUTO_BASICO.COD_PRODUTO = TB_PRODUTO_RELACIONA.COD_PRODUTO " & vbCrLf &
                                    " LEFT OUTER JOIN TB_PRODUTO_DETALHE (NOLOCK) ON " & vbCrLf &
                                    " TB_PRODUTO_RELACIONA.COD_DETALHE = TB_PRODUTO_DETALHE.COD_DETALHE " & vbCrLf &
                                    " LEFT OUTER JOIN TB_EMPRESAS (NOLOCK) ON " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.COD_LOJA=TB_EMPRESAS.COD_LOJA " & vbCrLf &
                                    " LEFT OUTER JOIN TB_OPERACAO_FISCAL (NOLOCK) ON " & vbCrLf &
                                    " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & vbCrLf &
                                    " TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S' AND " & vbCrLf &
                                    " TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & vbCrLf &
                                    " LEFT OUTER JOIN TB_DADOS_OPERACAO (NOLOCK) ON " & vbCrLf &
                                    " TB_DADOS_OPERACAO.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & vbCrLf &
                                    " TB_DADOS_OPERACAO.FLG_TIPO_OPERACAO = TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO AND " & vbCrLf &
                                    " TB_DADOS_OPERACAO.FLG_OPERACAO = TB_OPERACAO_FISCAL.FLG_OPERACAO AND " & vbCrLf &
                                    " TB_DADOS_OPERACAO.FLG_CGCPF = TB_OPERACAO_FISCAL.FLG_CGCPF AND " & vbCrLf &
                                    " TB_DADOS_OPERACAO.FLG_ESTADO = TB_OPERACAO_FISCAL.FLG_ESTADO AND " & vbCrLf &
                                    " TB_DADOS_OPERACAO.COD_LOJA = TB_OPERACAO_FISCAL.COD_LOJA AND " & vbCrLf &
                                    " TB_DADOS_OPERACAO.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO " & vbCrLf &
                                    " LEFT OUTER JOIN TB_CLASSIFICACAO (NOLOCK) ON " & vbCrLf &
                                    " TB_CLASSIFICACAO.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO " & vbCrLf &
                                    " LEFT OUTER JOIN TB_ATRIBUTO_1 (NOLOCK) ON " & vbCrLf &
                                    " TB_ATRIBUTO_1.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1 " & vbCrLf &
                                    " LEFT OUTER JOIN TB_ATRIBUTO_2 (NOLOCK) ON " & vbCrLf &
                                    " TB_ATRIBUTO_2.COD_ATRIBUTO_2 = TB_PRODUTO_BASICO.COD_ATRIBUTO_2 " & vbCrLf &
                                    " LEFT OUTER JOIN TB_TIPO_PRODUTO (NOLOCK) ON " & vbCrLf &
                                    " TB_TIPO_PRODUTO.COD_TIPO_PRODUTO = TB_PRODUTO_BASICO.COD_TIPO_PRODUTO " & vbCrLf &
                                    " LEFT OUTER JOIN TB_ENDERECO_PRODUTO (NOLOCK) ON " & vbCrLf &
                                    " TB_ENDERECO_PRODUTO.COD_ENDERECO_PRODUTO = TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO " & vbCrLf &
                                    " LEFT OUTER JOIN TB_LINHA_PRODUTO (NOLOCK) ON " & vbCrLf &
                                    " TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO " & vbCrLf
            ' With bCodAlter, sPesquisa is treated as an alternative code of manufacturer sCodFab.
            ' The marker becomes the joined column, and sTipo and bEspecial are ignored.
            If bCodAlter = True Then
                sSQL = sSQL.Replace("@CODALTERNATIVO", "TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO")
                sSQL &= " LEFT OUTER JOIN TB_CODIGO_ALTERNATIVO (NOLOCK) ON " & vbCrLf &
                        " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_CODIGO_ALTERNATIVO.COD_PRODUTO AND " & vbCrLf &
                        " TB_PRODUTO_ESTOQUE.COD_LOJA = TB_CODIGO_ALTERNATIVO.COD_LOJA AND " & vbCrLf
                ' sCodFab is trimmed with the String method here, so a Nothing value throws and
                ' the Catch returns an empty string. This condition closes the join, which is why
                ' the previous fragment ends with AND.
                sSQL &= " TB_CODIGO_ALTERNATIVO.COD_FABRICANTE = '" & TextoSql(sCodFab.Trim) & "' " & vbCrLf
                ' The store appears both in the join and in this WHERE, so only alternative codes
                ' registered for sCodLoja match, and products without a stock row there drop out.
                sSQL &= " WHERE " & vbCrLf &
                        " TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO = '" & TextoSql(Trim(sPesquisa)) & "' AND" & vbCrLf &
                        " TB_PRODUTO_ESTOQUE.COD_LOJA = '" & TextoSql(Trim(sCodLoja)) & "' "
            Else
                ' Without bCodAlter, the marker becomes a correlated subquery that returns one
                ' alternative code for the product, store and manufacturer. This keeps products
                ' with several codes from being repeated, and COD_ALTERNATIVO is null when there
                ' is none.
                sSQL = sSQL.Replace("@CODALTERNATIVO", "(SELECT TOP 1 COD_ALTERNATIVO FROM TB_CODIGO_ALTERNATIVO (NOLOCK) " & vbCrLf &
                                                       " WHERE  " & vbCrLf &
                                                       " COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & vbCrLf &
                                                       " COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND " & vbCrLf &
                                                       " TB_CODIGO_ALTERNATIVO.COD_FABRICANTE = '" & TextoSql(sCodFab) & "') AS COD_ALTERNATIVO")
                ' An empty sTipo means free search. VB treats Nothing as equal to "", so a Nothing
                ' sTipo or sPesquisa also takes these empty-string branches.
                If sTipo = "" Then
                    If sPesquisa <> "" Then
                        ' When the first character passes TestNumero, the text is taken as an
                        ' exact product code, so "123" gives COD_PRODUTO = '123'. Otherwise it is
                        ' a description pattern. A search made only of spaces fails the Trim test
                        ' and goes to the description branch.
                        If sPesquisa.Trim <> String.Empty AndAlso Publicas.objAUX.TestNumero(sPesquisa.Substring(0, 1)) Then
                            sSQL &= " WHERE TB_PRODUTO_BASICO.COD_PRODUTO = '" & TextoSql(Trim(sPesquisa)) & "' "
                        Else
                            ' bEspecial widens the match from a prefix to a substring: "ABC" gives
                            ' LIKE '%ABC%' instead of LIKE 'ABC%'.
                            If bEspecial Then
                                sSQL &= " WHERE DSC_PRODUTO like " + "'%" + TextoSql(Trim(sPesquisa)) + "%' "
                            Else
                                sSQL &= " WHERE DSC_PRODUTO like " + "'" + TextoSql(Trim(sPesquisa)) + "%' "
                            End If
                        End If
                        ' Both branches above opened the WHERE, so the store filter joins with
                        ' AND. Because it tests TB_PRODUTO_ESTOQUE.COD_LOJA in the WHERE, products
                        ' with no stock row for sCodLoja are excluded despite the left join.
                        sSQL &= " AND TB_PRODUTO_ESTOQUE.COD_LOJA = '" & TextoSql(Trim(sCodLoja)) & "' "
                    Else
                        ' With no search text, the result is every product that has a stock row in
                        ' sCodLoja.
                        sSQL &= " WHERE TB_PRODUTO_ESTOQUE.COD_LOJA = '" & TextoSql(Trim(sCodLoja)) & "'"
                    End If
                Else
                    ' sTipo is upper-cased, so "c" and "C" behave alike. "C" compares the whole
                    ' product code and "D" the whole description, both exactly after trimming.
                    Select Case sTipo.ToUpper
                        Case "C"
                            sSQL &= " WHERE " & vbCrLf &
                                    " TB_PRODUTO_BASICO.COD_PRODUTO = '" & TextoSql(Trim(sPesquisa)) & "' "
                        Case "D"
                            sSQL &= " WHERE " & vbCrLf &
                                    " TB_PRODUTO_BASICO.DSC_PRODUTO = '" & TextoSql(Trim(sPesquisa)) & "' "
                    End Select
                    ' Only "C" and "D" wrote a WHERE above, so any other sTipo starts the clause
                    ' here and returns the store's products without using sPesquisa.
                    If sTipo.ToUpper = "C" OrElse sTipo.ToUpper = "D" Then
                        sSQL &= " AND TB_PRODUTO_ESTOQUE.COD_LOJA = '" & TextoSql(Trim(sCodLoja)) & "' "
                    Else
                        sSQL &= " WHERE TB_PRODUTO_ESTOQUE.COD_LOJA = '" & TextoSql(Trim(sCodLoja)) & "' "
                    End If
                End If
            End If
            ' Every path above has opened a WHERE, so the status test is appended with AND. It is
            ' added when sStatus is "A" or "E", or whenever StatusPedido() returns an empty
            ' string. In that last case sStatus is compared exactly as given after trimming.
            If sStatus = "A" OrElse sStatus = "E" OrElse StatusPedido() = String.Empty Then
                sSQL &= " AND TB_PRODUTO_ESTOQUE.STATUS_PRODUTO = '" & TextoSql(Trim(sStatus)) & "' " & vbCrLf
            End If
            ' The sort goes last because it must follow the complete WHERE clause.
            sSQL &= "ORDER BY DSC_PRODUTO "

            Return sSQL

        Catch ex As Exception

            ' Any exception while building the text, such as a Nothing sCodFab when bCodAlter is
            ' set, yields an empty string, which callers must check before executing.
            Return String.Empty

        End Try
    End Function


    Public Shared Function Nota() As String
        Try
            ' Columns are named explicitly, so callers reading by name get exactly this set.
            ' Unlike MovProduto, no NOLOCK hint is used.
            Dim sSQL As String = " SELECT " & vbCrLf &
                                 " COD_LOJA, " & vbCrLf &
                                 " COD_RELACIONA, " & vbCrLf &
                                 " COD_FRETE, " & vbCrLf &
                                 " COD_MAQ, " & vbCrLf &
                                 " DSC_ADICIONAL, " & vbCrLf &
                                 " DSC_BAIRRO, " & vbCrLf &
                                 " DSC_COMPLEMENTO_TRANS, " & vbCrLf &
                                 " DSC_ENDERECO_TRANS, " & vbCrLf &
                                 " DSC_FANTASIA_TRANS, " & vbCrLf &
                                 " DSC_INSCRICAO_TRANS, " & vbCrLf &
                                 " DSC_MARCA_TRANS, " & vbCrLf &
                                 " DSC_MUNICIPIO_TRANS, " & vbCrLf &
                                 " DTA_EMISSAO, " & vbCrLf &
                                 " DTA_HRA_NOTA, " & vbCrLf &
                                 " DTA_VENCIMENTO, " & vbCrLf &
                                 " FLAG_SITUACAO, " & vbCrLf &
                                 " IDE_PEDIDO, " & vbCrLf &
                                 " KEY_ELETRONICA, " & vbCrLf &
                                 " KEY_VALIDACAO, " & vbCrLf &
                                 " NRO_CEP, " & vbCrLf &
                                 " NRO_CFOP, " & vbCrLf &
                                 " NRO_CNPJ, " & vbCrLf &
                                 " NRO_CNPJ_TRANS, " & vbCrLf &
                                 " NRO_FONE_TRANS, " & vbCrLf &
                                 " NRO_MODELO, " & vbCrLf &
                                 " NRO_NOTA, " & vbCrLf &
                                 " NRO_PERIODO, " & vbCrLf &
                                 " NRO_SERIE, " & vbCrLf &
                                 " NRO_SSERIE, " & vbCrLf &
                                 " NRO_TRANS, " & vbCrLf &
                                 " PLC_VEICULO, " & vbCrLf &
                                 " QTA_PRODUTO, " & vbCrLf &
                                 " QTA_ITENS, " & vbCrLf &
                                 " QTA_PARCELA, " & vbCrLf &
                                 " QTA_TRANS, " & vbCrLf &
                                 " QTA_PESO_LIQUIDO, " & vbCrLf &
                                 " QTA_PESO_BRUTO, " & vbCrLf &
                                 " UF_NOTA, " & vbCrLf &
                                 " UF_TRANS, " & vbCrLf &
                                 " UF_ENDERECO, " & vbCrLf &
                                 " VLR_BASE, " & vbCrLf &
                                 " VLR_BASE_RETIDA, " & vbCrLf &
                                 " VLR_BRUTO, " & vbCrLf &
                                 " VLR_DESCONTO, " & vbCrLf &
                                 " VLR_DESPESAS, " & vbCrLf &
                                 " VLR_FRETE, " & vbCrLf &
                                 " VLR_FRETE_TRANS, " & vbCrLf &
                                 " VLR_LIQUIDO, " & vbCrLf &
                                 " VLR_ICMS, " & vbCrLf &
                                 " VLR_ISENTO, " & vbCrLf &
                                 " VLR_NOTA, " & vbCrLf &
                                 " VLR_OUTROS, " & vbCrLf &
                                 " VLR_PARCELA, " & vbCrLf &
                                 " VLR_REPASSE, " & vbCrLf &
                                 " VLR_SUBSTITUICAO, " & vbCrLf &
                                 " VLR_SUBSTITUIDO, " & vbCrLf &
                                 " FLAG_RELACIONA, " & vbCrLf &
                                 " VLR_SEGU" & vbCrLf &
                                 " FROM TB_NOTA " & vbCrLf &
                                 " WHERE " & vbCrLf &
                                 " NRO_NOTA = @NRONOTA AND " & vbCrLf &
                                      " NRO_CNPJ = @NROCNPJ AND " & vbCrLf &
                                      " COD_RELACIONA = @CODRELACIONA AND " & vbCrLf &
                                      " FLAG_RELACIONA = @FLAGRELACIONA AND " & vbCrLf &
                                      " COD_LOJA = @CODLOJA "
            Return sSQL
        Catch ex As Exception
            ' Same failure convention as the other builders: an empty string in place of query
            ' text.
            Return String.Empty
        End Try
    End Function

    Public Shared Function NotaProduto() As String
        Try
            Dim sSQL As String = " SELECT " & vbCrLf &
                                 " TB_ITENS_MOVIMENTACAO.NRO_CNPJ, " & vbCrLf &
                                 " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO, " & vbCrLf &
                                 " TB_ITENS_MOVIMENTACAO.NRO_CFOP, " & vbCrLf &
                                 " TB_ITENS_MOVIMENTACAO.COD_PRODUTO, " & vbCrLf &
                                 " TB_ITENS_MOVIMENTACAO.QTD_PEDIDO, " & vbCrLf &
                                 " TB_ITENS_MOVIMENTACAO.VLR_PRODUTO, " & vbCrLf &
                                 " TB_ITENS_MOVIMENTACAO.VLR_DESCONTO, " & vbCrLf &
                                 " TB_ITENS_MOVIMENTACAO.VLR_BASE, " & vbCrLf &
                                 " TB_ITENS_MOVIMENTACAO.VLR_SUBSTITUICAO, " & vbCrLf &
                                 " TB_ITENS_MOVIMENTACAO.VLR_IPI, " & vbCrLf &
                                 " TB_ITENS_MOVIMENTACAO.PER_TRIBUTACAO, " & vbCrLf &
                                 " TB_ITENS_MOVIMENTACAO.COD_TRIBUTACAO, " & vbCrLf &
                                 " TB_ITENS_MOVIMENTACAO.DSC_PRODUTO, " & vbCrLf &
                                 " TB_ITENS_MOVIMENTACAO.COD_UNIDADE, " & vbCrLf &
                                 " TB_ITENS_MOVIMENTACAO.COD_SITUACAO, " & vbCrLf &
                                 " TB_ITENS_MOVIMENTACAO.VLR_LIQUIDO, " & vbCrLf &
                                 " TB_ITENS_MOVIMENTACAO.VLR_ICMS, " & vbCrLf &
                                 " TB_ITENS_MOVIMENTACAO.VLR_MVA, " & vbCrLf &
                                 " TB_ITENS_MOVIMENTACAO.COD_LOJA " & vbCrLf &
                                      " FROM TB_ITENS_MOVIMENTACAO " & vbCrLf &
                                      " WHERE " & vbCrLf &
                                      " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = @NRONOTA AND " & vbCrLf &
                                      " TB_ITENS_MOVIMENTACAO.COD_LOJA = @CODLOJA AND " & vbCrLf &
                                      " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO = @DTAMOVIMENTACAO AND " & vbCrLf &
                                      " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = @FLGMOVIMENTACAO "
            Return sSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds the order list for store sCodLoja whose COD_RELACIONA equals sCodFab. sFlagRelaciona
    ''' and sStatus are optional filters that are skipped when empty, and bOrdenar adds a sort.
    ''' Every value except sStatus goes through TextoSql and between quotes.
    ''' </summary>
    Public Shared Function Pedido(ByVal sCodFab As String, ByVal sFlagRelaciona As String, ByVal sCodLoja As String, sStatus As String, Optional bOrdenar As Boolean = False) As String
        Try
            ' CONTROLADO is a scalar subquery over the order's products. Because it keeps only
            ' FLAG_CONTROLE = 'S', DISTINCT leaves at most one value: 'S' when any product in the
            ' order has a stock row flagged that way, otherwise null. TB_PRODUTO_ESTOQUE isn't
            ' limited by store here, so a flagged row in any store counts. The store and
            ' counterpart filters are repeated on the alias TB_PEDIDO2.
            Dim sSQL As String = " SELECT " & vbCrLf &
                                 " TB_PEDIDO.IDE_PEDIDO, " & vbCrLf &
                                 " TB_PEDIDO.NRO_PEDIDO, " & vbCrLf &
                                 " TB_PEDIDO.COD_RELACIONA, " & vbCrLf &
                                 " TB_PEDIDO.COD_USER, " & vbCrLf &
                                 " TB_PEDIDO.DTA_EMISSAO, " & vbCrLf &
                                 " TB_PEDIDO.DSC_CABECARIO, " & vbCrLf &
                                 " TB_PEDIDO.DTA_ENTREGA, " & vbCrLf &
                                 " TB_PEDIDO.FLAG_TAB, " & vbCrLf &
                                 " TB_PEDIDO.STATUS_PEDIDO, " & vbCrLf &
                                 " TB_PEDIDO.PER_DESF, " & vbCrLf &
                                 " TB_PEDIDO.PER_DES1, " & vbCrLf &
                                 " TB_PEDIDO.PER_DES2, " & vbCrLf &
                                 " TB_PEDIDO.PER_DES3, " & vbCrLf &
                                 " TB_PEDIDO.FLAG_RELACIONA, " & vbCrLf &
                                 " isnull(TB_PEDIDO.VLR_FRETE,0) AS VLR_FRETE, " & vbCrLf &
                                 " ISNULL(TB_PEDIDO.VLR_RETIDO,0) AS VLR_RETIDO, " & vbCrLf &
                                 " ISNULL(TB_PEDIDO.VLR_OUTROS,0) AS VLR_OUTROS, " & vbCrLf &
                                 " ISNULL(TB_PEDIDO.VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO, " & vbCrLf &
                                 " ISNULL(TB_PEDIDO.VLR_BRUTO,0) AS VLR_BRUTO, " & vbCrLf &
                                 " ISNULL(TB_PEDIDO.VLR_LIQUIDO,0) AS VLR_LIQUIDO, " & vbCrLf &
                                 " ISNULL(TB_PEDIDO.VLR_IPI,0) AS VLR_IPI, " & vbCrLf &
                                 " ISNULL(TB_PEDIDO.VLR_REPASSE,0) AS VLR_REPASSE, " & vbCrLf &
                                 " ISNULL(TB_PEDIDO.VLR_DESF,0) AS VLR_DESF, " & vbCrLf &
                                 " ISNULL(TB_PEDIDO.VLR_DES1,0) AS VLR_DES1, " & vbCrLf &
                                 " ISNULL(TB_PEDIDO.VLR_DES2,0) AS VLR_DES2, " & vbCrLf &
                                 " ISNULL(TB_PEDIDO.VLR_DES3,0) AS VLR_DES3, " & vbCrLf &
                                 " TB_PEDIDO.FLAG_PEDIDO, " & vbCrLf &
                                 " TB_PEDIDO.COD_LOJA, " & vbCrLf &
                                 " TB_PEDIDO.DTA_PRAZO_ENTREGA, " & vbCrLf &
                                 " (SELECT DISTINCT(TB_PRODUTO_ESTOQUE.FLAG_CONTROLE)" & vbCrLf &
                                 "  FROM" & vbTab & vbCrLf &
                                 " " & vbTab & vbTab & vbTab & "TB_PEDIDO TB_PEDIDO2," & vbCrLf &
                                 "            TB_PEDIDO_PRODUTO," & vbCrLf &
                                 "            TB_PRODUTO_ESTOQUE" & vbCrLf &
                                 "  WHERE" & vbTab & vbCrLf &
                                 " " & vbTab & vbTab & vbTab & "TB_PEDIDO2.IDE_PEDIDO = TB_PEDIDO.IDE_PEDIDO" & vbCrLf &
                                 "  AND" & vbTab & vbTab & "TB_PEDIDO_PRODUTO.IDE_PEDIDO = TB_PEDIDO2.IDE_PEDIDO" & vbCrLf &
                                 "  AND" & vbTab & vbTab & "TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PEDIDO_PRODUTO.COD_PRODUTO" & vbCrLf &
                                 "  AND" & vbTab & vbTab & "TB_PRODUTO_ESTOQUE.FLAG_CONTROLE = 'S'          " & vbCrLf &
                                 "  AND      TB_PEDIDO2.COD_LOJA = '" & TextoSql(sCodLoja) & "'" & vbCrLf &
                                 "  AND      TB_PEDIDO2.COD_RELACIONA = '" & TextoSql(sCodFab) & "' " & vbCrLf
            ' This filter belongs to the subquery and must be appended before the closing
            ' parenthesis below; appended later it would apply to the outer query instead.
            If sFlagRelaciona <> String.Empty Then
                sSQL &= " AND TB_PEDIDO2.FLAG_RELACIONA = '" & TextoSql(sFlagRelaciona) & "' " & vbCrLf
            End If
            ' Closes the CONTROLADO subquery and starts the outer query over TB_PEDIDO.
            sSQL &= " ) AS CONTROLADO" & vbCrLf &
                    " FROM TB_PEDIDO " & vbCrLf
            sSQL &= " WHERE " & vbCrLf &
                    " TB_PEDIDO.COD_LOJA = '" & TextoSql(sCodLoja) & "'" & vbCrLf &
                    " AND TB_PEDIDO.COD_RELACIONA = '" & TextoSql(sCodFab) & "' " & vbCrLf
            ' FLAG_RELACIONA is unqualified but resolves to TB_PEDIDO, the only table in this
            ' FROM.
            If sFlagRelaciona <> String.Empty Then
                sSQL &= " AND FLAG_RELACIONA = '" & TextoSql(sFlagRelaciona) & "' "
            End If

            ' sStatus is inserted as written inside IN (...), so it must already be a
            ' comma-separated list of SQL literals. For example, "'A','F'" gives STATUS_PEDIDO IN
            ' ('A','F').
            If sStatus <> String.Empty Then
                sSQL &= " AND STATUS_PEDIDO IN (" & sStatus & ")"
            End If

            ' With bOrdenar, rows come out by STATUS_PEDIDO descending, then newest emission
            ' first. Without it the text has no ORDER BY, so no order is guaranteed.
            If bOrdenar Then
                sSQL &= " ORDER BY TB_PEDIDO.STATUS_PEDIDO DESC, TB_PEDIDO.DTA_EMISSAO DESC "
            End If

            Return sSQL
        Catch ex As Exception
            ' As in the other builders, an exception yields an empty string rather than query
            ' text.
            Return String.Empty
        End Try
    End Function

End Class
