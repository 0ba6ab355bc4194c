' Builds SQL text for stock-movement screens: product lookup per store, a movement report,
' fiscal-operation (CFOP) rules for a product, and movements still waiting for a return note. Each
' function only assembles and returns a string; none opens a connection or runs the query. Some
' values are inlined into the text with single quotes doubled, and others are left as @-parameters
' that the caller must bind before running the query. On any exception each function returns an
' empty string, so callers must treat an empty result as a failure rather than as a query.
Imports Auxiliares

Partial Public Class CommandMovimentacao

    ''' <summary>
    ''' Returns the active products of one store, filtered by a code or a description prefix. When
    ''' bAlternativo is set, a numeric sProduto is matched against the store's alternative codes
    ''' instead of the product code. Every row has TB_PRODUTO_ESTOQUE.COD_LOJA equal to sCodLoja, so
    ''' a product with no stock row for that store is excluded even though the join is an outer
    ''' join.
    ''' </summary>
    Public Shared Function ProdMov(sCodLoja As String, sProduto As String, Optional ByVal bAlternativo As Boolean = False) As String
        Dim ssql As String

        ' The fiscal join is limited to FLG_PRINCIPAL 'S', so each product and store pair matches
        ' only fiscal rows marked as principal.
        Try
            ' Purchase cost is given per unit. A cost of 12.00 with QTA_EMBALAGEM 6 gives 2.00,
            ' and a null or zero pack quantity divides by 1.
            ssql = " SELECT " & vbCrLf &
             " TB_PRODUTO_BASICO.COD_PRODUTO, " & vbCrLf &
             " TB_PRODUTO_BASICO.COD_PRODUTO, " & vbCrLf &
             " TB_PRODUTO_BASICO.DSC_PRODUTO, " & vbCrLf &
             " TB_PRODUTO_BASICO.DSC_TECNICO, " & vbCrLf &
             " TB_PRODUTO_BASICO.COD_FABRICANTE, " & vbCrLf &
             " TB_PRODUTO_BASICO.COD_UNIDADE, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU,0) AS VALOR_PMU, " & vbCrLf &
             " (ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA,0) / " & vbCrLf &
             " ISNULL(NULLIF(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,0),1)) AS VALOR_COMPRA, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,0) AS QTA_EMBALAGEM, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.PER_MARGEM,0) AS PER_MARGEM, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.PER_CONVERSOR,0) AS PER_CONVERSOR, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.PORCENTO_DESCONTO,0) AS PORCENTO_DESCONTO, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.DESCONTO_MAXIMO,0) AS DESCONTO_MAXIMO, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_DESCONTO_1,0) AS VALOR_DESCONTO_1, " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.DTA_VALIDADE, " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.DTA_ATUAL, " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.FLAG_CONTROLE, " & vbCrLf &
             " TB_ATRIBUTO_1.DSC_ATRIBUTO_1, " & vbCrLf &
             " TB_ATRIBUTO_2.DSC_ATRIBUTO_2, " & vbCrLf &
             " TB_FABRICANTE.DSC_FANTASIA, " & vbCrLf &
             " TB_ENDERECO_PRODUTO.DSC_ENDERECO_PRODUTO, " & vbCrLf &
             " TB_TIPO_PRODUTO.DSC_TIPO_PRODUTO, " & vbCrLf &
             " ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & vbCrLf &
             " ISNULL(TB_OPERACAO_FISCAL.VLR_IPI,0) AS VLR_IPI, " & vbCrLf &
             " TB_OPERACAO_FISCAL.COD_TRIBUTACAO, " & vbCrLf &
             " TB_OPERACAO_FISCAL.COD_SITUACAO " & vbCrLf &
             " FROM TB_PRODUTO_BASICO " & vbCrLf &
             " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO " & vbCrLf &
             " LEFT OUTER JOIN TB_ATRIBUTO_1 ON " & vbCrLf &
             " TB_ATRIBUTO_1.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1 " & vbCrLf &
             " LEFT OUTER JOIN TB_ATRIBUTO_2 ON " & vbCrLf &
             " TB_ATRIBUTO_2.COD_ATRIBUTO_2 = TB_PRODUTO_BASICO.COD_ATRIBUTO_2 " & vbCrLf &
             " LEFT OUTER JOIN TB_FABRICANTE ON " & vbCrLf &
             " TB_FABRICANTE.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE " & vbCrLf &
             " LEFT OUTER JOIN TB_ENDERECO_PRODUTO ON " & vbCrLf &
             " TB_ENDERECO_PRODUTO.COD_ENDERECO_PRODUTO = TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO " & vbCrLf &
             " LEFT OUTER JOIN TB_TIPO_PRODUTO ON " & vbCrLf &
             " TB_TIPO_PRODUTO.COD_TIPO_PRODUTO = TB_PRODUTO_BASICO.COD_TIPO_PRODUTO " & vbCrLf &
             " LEFT OUTER JOIN TB_EMPRESAS ON " & vbCrLf &
             " TB_EMPRESAS.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & vbCrLf &
             " LEFT OUTER JOIN TB_OPERACAO_FISCAL ON " & vbCrLf &
             " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & vbCrLf &
             " TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND " & vbCrLf &
             " TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S' "

            ' The alternative-code join is appended after the fiscal join and before any WHERE.
            ' Its match uses the stock row's store, so an alternative code is looked up per store.
            If bAlternativo Then
                'Codigo Alternativo
                ssql += " LEFT OUTER JOIN TB_CODIGO_ALTERNATIVO" & vbCrLf &
                " ON  TB_PRODUTO_BASICO.COD_PRODUTO = TB_CODIGO_ALTERNATIVO.COD_PRODUTO " & vbCrLf &
                " AND  TB_PRODUTO_ESTOQUE.COD_LOJA = TB_CODIGO_ALTERNATIVO.COD_LOJA "
            End If


            'Produto
            If Publicas.objAUX.TestNumero(Trim(sProduto)) Then

                ' The Publicas.objAUX.TestNumero helper decides between an exact code match and a
                ' description search. For example, "123" becomes COD_PRODUTO = '123', or
                ' COD_ALTERNATIVO = '123' when bAlternativo is set.
                If bAlternativo Then
                    'Codigo Alternativo
                    ssql = ssql & " WHERE " & vbCrLf &
                    " TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO = '" & Replace(Trim(sProduto), "'", "''") & "' "
                Else
                    ' The code is compared as quoted text after trimming, with any embedded quote
                    ' doubled.
                    ssql = ssql & " WHERE " & vbCrLf &
                    " TB_PRODUTO_BASICO.COD_PRODUTO = '" & Replace(Trim(sProduto), "'", "''") & "' "
                End If

            Else
                ' A blank product adds no product filter, so the query lists every active product
                ' of the store.
                If Trim(sProduto) = String.Empty Then
                Else
                    ' Non-numeric input is a prefix search. For example, "O'Bri" becomes LIKE
                    ' 'O''Bri%', with the quote doubled so the literal stays closed.
                    ssql = ssql & " WHERE " & vbCrLf &
                    " TB_PRODUTO_BASICO.DSC_PRODUTO LIKE '" & Replace(Trim(sProduto), "'", "''") & "%' "
                End If
            End If


            ' The base SELECT contains no "WHERE", so finding one here means a product filter was
            ' added. The store condition must then join it with AND instead of opening a second
            ' WHERE.
            If ssql.IndexOf("WHERE") > 0 Then
                ssql = ssql & " AND TB_PRODUTO_ESTOQUE.COD_LOJA ='" & Replace(Trim(sCodLoja), "'", "''") & "' "
            Else
                ssql = ssql & " WHERE " & vbCrLf &
                " TB_PRODUTO_ESTOQUE.COD_LOJA ='" & Replace(Trim(sCodLoja), "'", "''") & "' "
            End If


            ' After the store step a WHERE is always present, so the status filter is added with
            ' AND and only rows with STATUS_PRODUTO 'A' are kept.
            If ssql.IndexOf("WHERE") > 0 Then
                ssql += " AND TB_PRODUTO_ESTOQUE.STATUS_PRODUTO = 'A' "
            Else
                ssql += " WHERE " & vbCrLf &
                " TB_PRODUTO_ESTOQUE.STATUS_PRODUTO = 'A' "
            End If

            ' ORDER BY must come last, after every condition has been appended.
            ssql += "ORDER BY TB_PRODUTO_BASICO.DSC_PRODUTO "

        Catch ex As Exception
            ssql = String.Empty
        End Try

        Return ssql
    End Function

    Public Shared Function RelMovimentacao(sDtInicial As String, sDtFinal As String)
        Dim ssql
        Try
            ' The item join matches movement number, date and store, and keeps only
            ' FLG_MOVIMENTACAO 'M'. Being an outer join, a movement with no such items still gives
            ' one row, with null item columns. Pack quantities of null or 0 come back as 1, so a
            ' caller can divide by them without a zero check.
            ssql = " SELECT " & vbCrLf &
             " TB_MOVIMENTACAO.NRO_MOVIMENTACAO, " & vbCrLf &
             " TB_MOVIMENTACAO.COD_USUARIO, " & vbCrLf &
             " TB_MOVIMENTACAO.DSC_MOVIMENTACAO, " & vbCrLf &
             " TB_MOVIMENTACAO.FLG_OPERACAO, " & vbCrLf &
             " TB_MOVIMENTACAO.DTA_MOVIMENTACAO, " & vbCrLf &
             " TB_MOVIMENTACAO.NRO_NOTA, " & vbCrLf &
             " TB_MOVIMENTACAO.DTA_HRA_NOTA, " & vbCrLf &
             " TB_MOVIMENTACAO.COD_LOJA, " & vbCrLf &
             " TB_EMPRESAS.DSC_LOJA, " & vbCrLf &
             " TB_PRODUTO_BASICO.DSC_PRODUTO, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA,0) AS VALOR_COMPRA, " & vbCrLf &
             " CASE WHEN ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,0) = 0 THEN 1 ELSE ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,0) END AS QTA_EMBALAGEM, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU,0) AS VALOR_PMU, " & vbCrLf &
             " TB_OCORRENCIA_ESTOQUE.FLAG_OPERACAO, " & vbCrLf &
             " TB_OCORRENCIA_ESTOQUE.FLAG_PSICO, " & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.COD_PRODUTO, " & vbCrLf &
             " CASE WHEN ISNULL(TB_ITENS_MOVIMENTACAO.QTD_EMBALAGEM,1) = 0 THEN 1 ELSE ISNULL(TB_ITENS_MOVIMENTACAO.QTD_EMBALAGEM,1) END AS QTD_EMBALAGEM, " & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0) AS QTA_MOVIMENTACAO, " & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_ITEM,0) AS VLR_VENDA, " & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_COMPRA,0) AS VLR_COMPRA, " & vbCrLf &
             " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_PMU,0) AS VLR_PMU " & vbCrLf &
             " FROM TB_MOVIMENTACAO " & vbCrLf &
             " LEFT OUTER JOIN TB_EMPRESAS ON " & vbCrLf &
             " TB_EMPRESAS.COD_LOJA = TB_MOVIMENTACAO.COD_LOJA " & vbCrLf &
             " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO ON " & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = TB_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO = TB_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.COD_LOJA = TB_MOVIMENTACAO.COD_LOJA AND " & vbCrLf &
             " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'M' " & vbCrLf &
             " LEFT OUTER JOIN TB_PRODUTO_BASICO ON " & vbCrLf &
             " TB_PRODUTO_BASICO.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO " & vbCrLf &
             " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO AND " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.COD_LOJA = TB_MOVIMENTACAO.COD_LOJA " & vbCrLf &
             " LEFT OUTER JOIN TB_OCORRENCIA_ESTOQUE ON " & vbCrLf &
             " TB_OCORRENCIA_ESTOQUE.COD_OCORRENCIA_ESTOQUE = TB_MOVIMENTACAO.COD_OCORRENCIA_ESTOQUE " & vbCrLf &
             " WHERE " & vbCrLf &
             " TB_MOVIMENTACAO.COD_OCORRENCIA_ESTOQUE = @CODOCORRENCIAESTOQUE AND " & vbCrLf &
             " TB_MOVIMENTACAO.COD_LOJA = @CODLOJA "
            ' The date strings are expected without a time part. The start bound gets " 00:00:00"
            ' and the end bound gets " 23:59:59", so the whole final day is included. An empty
            ' string leaves that side of the range open.
            If sDtInicial <> String.Empty Then
                ssql = ssql & " AND TB_MOVIMENTACAO.DTA_MOVIMENTACAO >= '" & Replace(sDtInicial, "'", "''") & " 00:00:00' "
            End If
            If sDtFinal <> String.Empty Then
                ssql = ssql & " AND TB_MOVIMENTACAO.DTA_MOVIMENTACAO <= '" & Replace(sDtFinal, "'", "''") & " 23:59:59' "
            End If
            ' Rows are ordered by movement date only, so items sharing a date have no defined
            ' order.
            ssql = ssql & " ORDER BY TB_MOVIMENTACAO.DTA_MOVIMENTACAO "
        Catch ex As Exception
            ssql = String.Empty
        End Try
        Return ssql
    End Function

    Public Shared Function SelectCFop(sTipo As String)
        Dim ssql


        Try
            ' The product is reached through the classification, so every fiscal row for that
            ' classification and store is returned, and a product with no classification yields no
            ' rows. The WHERE on TB_PRODUTO_BASICO drops unmatched outer-join rows. The CFOP join
            ' stays optional, so COD_CFOP may be null.
            ssql = " SELECT " & vbCrLf &
             " TB_CFOP.COD_CFOP," & vbCrLf &
             " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO," & vbCrLf &
             " TB_OPERACAO_FISCAL.IDE_CFOP," & vbCrLf &
             " TB_OPERACAO_FISCAL.COD_TRIBUTACAO," & vbCrLf &
             " TB_OPERACAO_FISCAL.COD_SITUACAO, " & vbCrLf &
             " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO, " & vbCrLf &
             " TB_OPERACAO_FISCAL.FLG_OPERACAO," & vbCrLf &
             " TB_OPERACAO_FISCAL.COD_ORIGEM," & vbCrLf &
             " TB_OPERACAO_FISCAL.COD_MVA," & vbCrLf &
             " ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO," & vbCrLf &
             " ISNULL(TB_OPERACAO_FISCAL.PER_SITUACAO,0) AS PER_SITUACAO," & vbCrLf &
             " TB_OPERACAO_FISCAL.FLG_CGCPF," & vbCrLf &
             " TB_OPERACAO_FISCAL.FLG_PRINCIPAL," & vbCrLf &
             " TB_OPERACAO_FISCAL.FLG_ESTADO," & vbCrLf &
             " ISNULL(TB_OPERACAO_FISCAL.VLR_IPI,0) AS TB_OPERACAO_FISCAL," & vbCrLf &
             " TB_OPERACAO_FISCAL.DSC_OPERACAO," & vbCrLf &
             " TB_OPERACAO_FISCAL.FLG_DEFAULT," & vbCrLf &
             " TB_OPERACAO_FISCAL.COD_PIS," & vbCrLf &
             " TB_OPERACAO_FISCAL.FLG_PIS," & vbCrLf &
             " TB_OPERACAO_FISCAL.COD_COFINS," & vbCrLf &
             " TB_OPERACAO_FISCAL.FLG_COFINS," & vbCrLf &
             " TB_OPERACAO_FISCAL.COD_LOJA," & vbCrLf &
             " TB_OPERACAO_FISCAL.DTA_ULT_ALTERACAO" & vbCrLf &
             " FROM TB_OPERACAO_FISCAL" & vbCrLf &
             " LEFT OUTER JOIN TB_PRODUTO_BASICO" & vbCrLf &
             " ON TB_PRODUTO_BASICO.COD_CLASSIFICACAO = TB_OPERACAO_FISCAL.COD_CLASSIFICACAO" & vbCrLf &
             " LEFT OUTER JOIN TB_CFOP" & vbCrLf &
             " ON TB_CFOP.IDE_CFOP = TB_OPERACAO_FISCAL.IDE_CFOP" & vbCrLf &
             " WHERE TB_PRODUTO_BASICO.COD_PRODUTO=@CODPRODUTO" & vbCrLf &
             " AND TB_OPERACAO_FISCAL.COD_LOJA = @CODLOJA" & vbCrLf &
             " AND TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO='" & Replace(sTipo, "'", "''") & "'"
        Catch ex As Exception
            ssql = String.Empty
        End Try

        Return ssql
    End Function
    ''' <summary>
    ''' Returns the fiscal data of a product for one store, movement type and operation flag. All
    ''' four filters are @-parameters bound by the caller, so no argument is taken.
    ''' </summary>
    Public Shared Function SelectDados()
        Dim ssql

        Try
            ' Columns are split over two appends; the first part ends on a separator and an empty
            ' string so the DSC_CEST column can follow it.
            ssql = "SELECT TB_PRODUTO_BASICO.COD_PRODUTO," & vbCrLf &
            " TB_PRODUTO_BASICO.COD_CLASSIFICACAO," & vbCrLf &
            " TB_CLASSIFICACAO.DSC_CLASSIFICACAO, " & vbCrLf &
            " TB_OPERACAO_FISCAL.IDE_CFOP," & vbCrLf &
            " TB_CFOP.COD_CFOP, " & vbCrLf &
            " TB_CFOP.DSC_CFOP, " & vbCrLf &
             " TB_OPERACAO_FISCAL.COD_TRIBUTACAO," & vbCrLf &
              " TB_OPERACAO_FISCAL.COD_SITUACAO, " & vbCrLf &
              " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO," & vbCrLf &
              " TB_OPERACAO_FISCAL.FLG_OPERACAO," & vbCrLf &
               " TB_OPERACAO_FISCAL.COD_MVA," & vbCrLf &
              " ISNULL(TB_OPERACAO_FISCAL.PER_SITUACAO,0) AS PER_SITUACAO," & vbCrLf &
                " ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & vbCrLf &
            " ISNULL(TB_OPERACAO_FISCAL.VLR_IPI,0) AS VLR_IPI, " & vbCrLf &
            " TB_OPERACAO_FISCAL.COD_ORIGEM, " & vbCrLf &
            ""

            ' A null CEST comes back as an empty string rather than null. The classification
            ' description joins only when the product and the fiscal row share the same
            ' classification.
            ssql &= " ISNULL(TB_PRODUTO_BASICO.DSC_CEST,'') AS DSC_CEST " & vbCrLf &
            " FROM TB_PRODUTO_BASICO" & vbCrLf &
            " LEFT OUTER JOIN TB_OPERACAO_FISCAL" & vbCrLf &
            " ON TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO" & vbCrLf &
            " LEFT OUTER JOIN TB_CFOP" & vbCrLf &
            " ON TB_CFOP.IDE_CFOP = TB_OPERACAO_FISCAL.IDE_CFOP" & vbCrLf &
            " LEFT OUTER JOIN TB_CLASSIFICACAO" & vbCrLf &
            " ON TB_CLASSIFICACAO.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND" & vbCrLf &
            " TB_CLASSIFICACAO.COD_CLASSIFICACAO = TB_OPERACAO_FISCAL.COD_CLASSIFICACAO" & vbCrLf

            ' Filters on TB_OPERACAO_FISCAL turn its outer join into a required match, so a
            ' product with no matching fiscal row returns nothing.
            ssql &= " WHERE TB_PRODUTO_BASICO.COD_PRODUTO=@CODPRODUTO " & vbCrLf &
            " AND TB_OPERACAO_FISCAL.COD_LOJA =@CODLOJA " & vbCrLf &
            " AND TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO =@FLGMOVIMENTACAO " & vbCrLf &
            " AND TB_OPERACAO_FISCAL.FLG_OPERACAO=@FLGOPERACAO"
        Catch ex As Exception
            ssql = String.Empty
        End Try

        Return ssql
    End Function

    ''' <summary>
    ''' Returns the movements of one store and occurrence that have no note number yet, each with
    ''' supplier, state and related-note data. bPedido chooses between movements that have an order
    ''' number and movements that do not.
    ''' </summary>
    Public Shared Function SelectDevNota(ByVal sCodLoja As String, ByVal sCodOcorrencia As String, bPedido As Boolean) As String
        Dim ssql As String
        Try

            ' DISTINCT removes rows repeated by the joins. Supplier and state come from the note's
            ' related supplier when one is found, and otherwise from the movement's own related
            ' supplier (alias F1 with UF1).
            ssql = " SELECT DISTINCT " & vbCrLf &
            " TB_MOVIMENTACAO.NRO_MOVIMENTACAO," & vbCrLf &
            " TB_MOVIMENTACAO.NRO_PEDIDO," & vbCrLf &
            " TB_MOVIMENTACAO.NRO_NOTA, " & vbCrLf &
            " TB_MOVIMENTACAO.DTA_HRA_NOTA, " & vbCrLf &
            " ISNULL(TB_FABRICANTE.DSC_FANTASIA,F1.DSC_FANTASIA) AS DSC_FANTASIA , " & vbCrLf &
            " ISNULL(TB_FABRICANTE.COD_FABRICANTE, F1.COD_FABRICANTE) AS COD_FABRICANTE, " & vbCrLf &
            " ISNULL(TB_FABRICANTE.CNPJCPF, F1.CNPJCPF) AS CNPJCPF, " & vbCrLf &
            " TB_MOVIMENTACAO.DTA_MOVIMENTACAO, " & vbCrLf &
            " TB_MOVIMENTACAO.COD_OCORRENCIA_ESTOQUE, " & vbCrLf &
            " (ISNULL(TB_MOVIMENTACAO.NRO_MOVIMENTACAO,'0') + '-' + ISNULL(ISNULL(TB_FABRICANTE.COD_FABRICANTE, F1.COD_FABRICANTE),'0')) AS IDE, " & vbCrLf &
            " TB_NOTA.NRO_NOTA AS NRO_DEV, " & vbCrLf &
            " TB_NOTA.DTA_EMISSAO, " & vbCrLf &
            " TB_NOTA.KEY_ELETRONICA, " & vbCrLf &
            " TB_NOTA.NRO_SERIE, " & vbCrLf &
            " ISNULL(TB_UF.COD_UF, UF1.COD_UF) AS COD_UF " & vbCrLf &
            " FROM TB_MOVIMENTACAO " & vbCrLf &
            " LEFT OUTER JOIN TB_NOTA ON " & vbCrLf &
            " TB_NOTA.IDE_PEDIDO  = TB_MOVIMENTACAO.NRO_PEDIDO AND " & vbCrLf &
            " TB_NOTA.COD_LOJA = TB_MOVIMENTACAO.COD_LOJA  " & vbCrLf &
            " LEFT OUTER JOIN TB_FABRICANTE ON  " & vbCrLf &
            " TB_FABRICANTE.COD_FABRICANTE = TB_NOTA.COD_RELACIONA " & vbCrLf &
            " LEFT OUTER JOIN TB_FABRICANTE F1 ON  " & vbCrLf &
            " F1.COD_FABRICANTE = TB_MOVIMENTACAO.COD_RELACIONADO " & vbCrLf &
            " LEFT OUTER JOIN TB_UF ON " & vbCrLf &
            " TB_UF.UF = TB_FABRICANTE.UF " & vbCrLf &
            " LEFT OUTER JOIN TB_UF UF1 ON " & vbCrLf &
            " UF1.UF = F1.UF " & vbCrLf

            ' The occurrence must equal sCodOcorrencia and must also exist in
            ' TB_OCORRENCIA_ESTOQUE. A movement whose NRO_NOTA is an empty string or null counts
            ' as having no note yet.
            ssql &= " WHERE " & vbCrLf &
            " COD_OCORRENCIA_ESTOQUE IN " & vbCrLf &
            " (SELECT COD_OCORRENCIA_ESTOQUE FROM TB_OCORRENCIA_ESTOQUE " & vbCrLf &
            " WHERE  COD_OCORRENCIA_ESTOQUE ='" & Replace(sCodOcorrencia, "'", "''") & "') AND " & vbCrLf &
            " TB_MOVIMENTACAO.COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "'  AND " & vbCrLf &
            "  (TB_MOVIMENTACAO.NRO_NOTA='' OR " & vbCrLf &
            "   TB_MOVIMENTACAO.NRO_NOTA IS NULL)" & vbCrLf
            ' With bPedido, only movements holding a non-empty order number are kept. Otherwise,
            ' only movements whose order number is null or empty are kept. The two branches never
            ' overlap.
            If bPedido Then
                ssql &= " AND TB_MOVIMENTACAO.NRO_PEDIDO <> '' AND TB_MOVIMENTACAO.NRO_PEDIDO IS NOT NULL "
            Else
                ssql &= " AND (TB_MOVIMENTACAO.NRO_PEDIDO IS NULL OR TB_MOVIMENTACAO.NRO_PEDIDO = '')"
            End If

        Catch ex As Exception
            ' An empty string here tells the caller the query could not be built.
            ssql = String.Empty
        End Try
        Return ssql
    End Function
End Class
