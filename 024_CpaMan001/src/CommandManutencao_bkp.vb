' Builds SQL command text for order maintenance through four shared functions that keep no state,
' so they can be called in any order. Three return fixed text with named placeholders (@CODLOJA,
' @IDEPEDIDO, @NRONOTA, @FLGMOVIMENTACAO), and the caller must bind these before running it. The
' fourth places its two arguments directly into the text as quoted literals. The order query lists
' a store's orders with invoice, manufacturer and store data. The two item queries each take an
' order's IDE_PEDIDO. Every function returns String.Empty if building the text throws, so an empty
' string signals failure.
Imports Auxiliares.Publicas

Public Class CommandManutencao_bkp


#Region "Metodos Publicos"

    Public Shared Function PedidoManutencao() As String

        Try
            ' ISNULL turns a missing order amount into 0, so those order columns are never null.
            ' The invoice columns are left raw and are null when no invoice matches. VLR_OUTROS
            ' and VLR_SUBSTITUICAO appear twice, once from the order and once from the invoice, so
            ' reading them by name needs care. The store's CNPJ is renamed CNPJLOJA to keep it
            ' apart from the invoice's NRO_CNPJ.
            Return " SELECT " & _
                   " TB_PEDIDO.IDE_PEDIDO, " & _
                   " TB_PEDIDO.NRO_PEDIDO, " & _
                   " TB_PEDIDO.COD_RELACIONA,  " & _
                   " TB_PEDIDO.COD_USER,  " & _
                   " TB_PEDIDO.DTA_EMISSAO,  " & _
                   " TB_PEDIDO.DSC_CABECARIO,  " & _
                   " TB_PEDIDO.DTA_ENTREGA,  " & _
                   " TB_PEDIDO.FLAG_TAB,  " & _
                   " TB_PEDIDO.STATUS_PEDIDO,  " & _
                   " TB_PEDIDO.PER_DESF,  " & _
                   " TB_PEDIDO.PER_DES1,  " & _
                   " TB_PEDIDO.PER_DES2,  " & _
                   " TB_PEDIDO.PER_DES3,  " & _
                   " TB_PEDIDO.COD_LOJA, " & _
                   " ISNULL(TB_PEDIDO.VLR_FRETE,0) AS VLR_FRETE,  " & _
                   " ISNULL(TB_PEDIDO.VLR_RETIDO,0) AS VLR_RETIDO,  " & _
                   " ISNULL(TB_PEDIDO.VLR_OUTROS,0) AS VLR_OUTROS,  " & _
                   " ISNULL(TB_PEDIDO.VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO, " & _
                   " ISNULL(TB_PEDIDO.VLR_BRUTO,0) AS VLR_BRUTO,  " & _
                   " ISNULL(TB_PEDIDO.VLR_LIQUIDO,0) AS VLR_LIQUIDO,  " & _
                   " ISNULL(TB_PEDIDO.VLR_IPI,0) AS VLR_IPI,  " & _
                   " ISNULL(TB_PEDIDO.VLR_REPASSE,0) AS VLR_REPASSE, " & _
                   " ISNULL(TB_PEDIDO.VLR_DESF,0) AS VLR_DESF,  " & _
                   " ISNULL(TB_PEDIDO.VLR_DES1,0) AS VLR_DES1,  " & _
                   " ISNULL(TB_PEDIDO.VLR_DES2,0) AS VLR_DES2,  " & _
                   " ISNULL(TB_PEDIDO.VLR_DES3,0) AS VLR_DES3,  " & _
                   " TB_PEDIDO.FLAG_PEDIDO,  " & _
                   " TB_NOTA.NRO_CNPJ,  " & _
                   " TB_NOTA.DTA_HRA_NOTA,  " & _
                   " TB_NOTA.UF_NOTA,  " & _
                   " TB_NOTA.NRO_MODELO, " & _
                   " TB_NOTA.NRO_SERIE,  " & _
                   " TB_NOTA.NRO_SSERIE,  " & _
                   " TB_NOTA.NRO_NOTA,  " & _
                   " TB_NOTA.NRO_CFOP,  " & _
                   " TB_NOTA.VLR_NOTA,  " & _
                   " TB_NOTA.VLR_BASE,  " & _
                   " TB_NOTA.VLR_ICMS,  " & _
                   " TB_NOTA.VLR_ISENTO,  " & _
                   " TB_NOTA.VLR_OUTROS,  " & _
                   " TB_NOTA.FLAG_SITUACAO,  " & _
                   " TB_NOTA.FLAG_RELACIONA,  " & _
                   " TB_NOTA.VLR_BASE_RETIDA,  " & _
                   " TB_NOTA.VLR_SUBSTITUICAO,  " & _
                   " TB_FABRICANTE.INSCRICAO_ESTADUAL, " & _
                   " TB_FABRICANTE.DSC_FANTASIA, " & _
                   " TB_FABRICANTE.CNPJCPF, " & _
                   " TB_FABRICANTE.DSC_RAZAO, " & _
                   " (TB_FABRICANTE.DSC_EMAIL) EMAIL_FABRICANTE, " & _
                   " (TB_EMPRESAS.NRO_CNPJ) AS CNPJLOJA, " & _
                   " CONVERT(VARCHAR,TB_EMPRESAS.PWD_EMAIL) PWD_EMAIL, " & _
                   " TB_EMPRESAS.DSC_EMAIL, " & _
                   " TB_EMPRESAS.SMTP_EMAIL, " & _
                   " TB_EMPRESAS.DSC_RAZAO_SOCIAL " & _
                   " FROM TB_PEDIDO " & _
                   " LEFT OUTER JOIN TB_NOTA ON  " & _
                   " TB_NOTA.COD_LOJA = TB_PEDIDO.COD_LOJA AND  " & _
                   " TB_NOTA.IDE_PEDIDO = TB_PEDIDO.IDE_PEDIDO " & _
                   " LEFT OUTER JOIN TB_FABRICANTE ON " & _
                   " TB_FABRICANTE.COD_FABRICANTE = TB_PEDIDO.COD_RELACIONA " & _
                   " LEFT OUTER JOIN TB_ARQUIVO_EMAIL ON " & _
                   " TB_ARQUIVO_EMAIL.COD_FABRICANTE = TB_FABRICANTE.COD_FABRICANTE " & _
                   " LEFT OUTER JOIN TB_EMPRESAS ON " & _
                   " TB_EMPRESAS.COD_LOJA = TB_PEDIDO.COD_LOJA " & _
                   " WHERE " & _
                   " TB_PEDIDO.COD_LOJA = @CODLOJA AND " & _
                   " TB_PEDIDO.STATUS_PEDIDO IN ('F', 'G', 'R')"

        Catch ex As Exception
            ' Any exception while building the text yields an empty string instead of propagating
            ' to the caller.
            Return String.Empty
        End Try

    End Function

    Public Shared Function NotaProduto() As String

        Try
            ' Each fragment ends with vbCrLf, so the text spans several lines; SQL reads the
            ' breaks as whitespace, and the leading spaces keep tokens apart either way.
            Return " SELECT " & vbCrLf & _
                " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0) AS QTD_PEDIDO, " & vbCrLf & _
                " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA, " & vbCrLf & _
                " TB_PRODUTO_ESTOQUE.COD_PRODUTO, " & vbCrLf & _
                " TB_PRODUTO_BASICO.DSC_PRODUTO " & vbCrLf & _
                " FROM TB_NOTA " & vbCrLf & _
                " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO ON " & vbCrLf & _
                " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = TB_NOTA.NRO_NOTA AND " & vbCrLf & _
                " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO = TB_NOTA.DTA_HRA_NOTA AND " & vbCrLf & _
                " TB_ITENS_MOVIMENTACAO.COD_LOJA = TB_NOTA.COD_LOJA " & vbCrLf & _
                " LEFT OUTER JOIN TB_PRODUTO_BASICO ON " & vbCrLf & _
                " TB_PRODUTO_BASICO.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO " & vbCrLf & _
                " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbCrLf & _
                " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO AND " & vbCrLf & _
                " TB_PRODUTO_ESTOQUE.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA " & vbCrLf & _
                " WHERE " & vbCrLf & _
                " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = @FLGMOVIMENTACAO AND " & vbCrLf & _
                " TB_NOTA.NRO_NOTA = @NRONOTA AND " & vbCrLf & _
                " TB_NOTA.IDE_PEDIDO = @IDEPEDIDO " & vbCrLf
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    Public Shared Function PedidoProdManutencao() As String
        Try
            ' TB_FABRICANTE is joined twice. Unaliased, it gives the product's manufacturer as
            ' DSC_FANTASIA. As F, it gives the party on the invoice (COD_RELACIONA), returned as
            ' DSC_FORNECEDOR so the two names do not clash. The alternative code hangs on the
            ' unaliased manufacturer join, so a product without a manufacturer gets no alternative
            ' code. PER_TRIBUTACAO comes back renamed TRIBUTACAO and reads 0 when absent.
            Return " SELECT " & _
                  " TB_PEDIDO_PRODUTO.COD_PRODUTO, " & _
                  " TB_PEDIDO_PRODUTO.NRO_LINDT, " & _
                  " TB_PEDIDO_PRODUTO.NRO_CFOP, " & _
                  " ISNULL(TB_PEDIDO_PRODUTO.QTA_ATENDIDA, 0) AS QTA_ATENDIDA, " & _
                  " ISNULL(TB_PEDIDO_PRODUTO.QTA_PEDIDA,0) AS QTA_PEDIDA, " & _
                  " ISNULL(TB_PEDIDO_PRODUTO.QTA_PENDENTE, 0 ) AS QTA_PENDENTE, " & _
                  " ISNULL(TB_PEDIDO_PRODUTO.VLR_VENDA, 0 ) AS VLR_VENDA, " & _
                  " ISNULL(TB_PEDIDO_PRODUTO.VLR_DESC1, 0 ) AS VLR_DESC1, " & _
                  "TB_PRODUTO_BASICO.COD_LINHA_PRODUTO, " & _
                  " TB_PRODUTO_BASICO.COD_ATRIBUTO_1, " & _
                  " TB_PRODUTO_BASICO.COD_ATRIBUTO_2, " & _
                  " TB_PRODUTO_BASICO.COD_FABRICANTE, " & _
                  " TB_PRODUTO_BASICO.DSC_PRODUTO, " & _
                  " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,0) AS QTA_EMBALAGEM, " & _
                  " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA, 0) AS VALOR_VENDA, " & _
                  " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA,0) AS VALOR_COMPRA, " & _
                  " TB_PRODUTO_ESTOQUE.CURVA_ABCQ, " & _
                  " TB_PRODUTO_ESTOQUE.CURVA_ABCV, " & _
                  " TB_PRODUTO_ESTOQUE.CURVA_RANKQ, " & _
                  " TB_PRODUTO_ESTOQUE.CURVA_RANKV, " & _
                  " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_COMPRA, " & _
                  " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_VENDA, " & _
                  " TB_OPERACAO_FISCAL.COD_TRIBUTACAO, " & _
                  " ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS TRIBUTACAO, " & _
                  " ISNULL(TB_PRODUTO_ESTOQUE.PER_MARGEM,0) AS PER_MARGEM, " & _
                  " TB_PRODUTO_ESTOQUE.DTA_ESTOQUE_ZERADO, " & _
                  " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & _
                  " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE_MINIMO,0) AS QTA_ESTOQUE_MINIMO, " & _
                  " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_CALCULADA,0) AS QTA_DEMANDA_CALCULADA, " & _
                  " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA,0) AS QTA_DEMANDA_INFORMADA, " & _
                  " TB_FABRICANTE.DSC_FANTASIA, " & _
                  " TB_ATRIBUTO_1.DSC_ATRIBUTO_1, " & _
                  " TB_ATRIBUTO_2.DSC_ATRIBUTO_2, " & _
                  " TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO, " & _
                  " TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO, " & _
                  " (F.DSC_FANTASIA) AS DSC_FORNECEDOR, " & _
                  " TB_NOTA.NRO_NOTA " & _
                  " FROM TB_PEDIDO_PRODUTO " & _
                  " LEFT OUTER JOIN TB_PRODUTO_BASICO ON " & _
                  " TB_PRODUTO_BASICO.COD_PRODUTO = TB_PEDIDO_PRODUTO.COD_PRODUTO " & _
                  " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & _
                  " TB_PRODUTO_ESTOQUE.COD_LOJA = TB_PEDIDO_PRODUTO.COD_LOJA AND " & _
                  " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PEDIDO_PRODUTO.COD_PRODUTO " & _
                  " LEFT OUTER JOIN TB_FABRICANTE ON " & _
                  " TB_FABRICANTE.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE " & _
                  " LEFT OUTER JOIN TB_NOTA ON " & _
                  " TB_NOTA.COD_LOJA = TB_PEDIDO_PRODUTO.COD_LOJA AND " & _
                  " TB_NOTA.IDE_PEDIDO = TB_PEDIDO_PRODUTO.IDE_PEDIDO " & _
                  " LEFT OUTER JOIN TB_FABRICANTE F ON " & _
                  " F.COD_FABRICANTE = TB_NOTA.COD_RELACIONA " & _
                  " LEFT OUTER JOIN TB_ATRIBUTO_1 ON " & _
                  " TB_ATRIBUTO_1.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1 " & _
                  " LEFT OUTER JOIN TB_ATRIBUTO_2 ON " & _
                  " TB_ATRIBUTO_2.COD_ATRIBUTO_2 = TB_PRODUTO_BASICO.COD_ATRIBUTO_2 " & _
                  " LEFT OUTER JOIN TB_LINHA_PRODUTO ON " & _
                  " TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO " & _
                  " LEFT OUTER JOIN TB_OPERACAO_FISCAL ON " & _
                  " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & _
                  " TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S' AND " & _
                  " TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & _
                  " LEFT OUTER JOIN TB_CODIGO_ALTERNATIVO ON " & _
                  " TB_CODIGO_ALTERNATIVO.COD_FABRICANTE = TB_FABRICANTE.COD_FABRICANTE AND " & _
                  " TB_CODIGO_ALTERNATIVO.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO AND " & _
                  " TB_CODIGO_ALTERNATIVO.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & _
                  " WHERE " & _
                  " TB_PEDIDO_PRODUTO.IDE_PEDIDO = @IDEPEDIDO "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds a product search for one store by assigning to the function name in steps. It starts
    ''' with the base SELECT, then adds one WHERE test chosen from sPesquisa, and ends with the
    ''' store filter, the status filter and the sort.
    ''' </summary>
    Public Shared Function ProdutoManutencao(ByVal sCodLoja As String, ByVal sPesquisa As String) As String
        Try
            ' TB_PRODUTO_ESTOQUE is joined on product only, giving one row per store; the store
            ' test added at the end keeps just sCodLoja's row. Because that test sits in WHERE,
            ' products without a stock row for that store are dropped despite the LEFT join.
            ' COD_PRODUTO is selected from both tables, so the result holds two columns with that
            ' name. QTA_EMBALAGEM and PER_CONVERSOR default to 1 rather than 0, the neutral value
            ' for a factor.
            ProdutoManutencao = " SELECT " & _
               " TB_PRODUTO_BASICO.COD_PRODUTO, " & _
               " TB_PRODUTO_BASICO.COD_LINHA_PRODUTO, " & _
               " TB_PRODUTO_BASICO.COD_ATRIBUTO_1, " & _
               " TB_PRODUTO_BASICO.COD_ATRIBUTO_2, " & _
               " TB_PRODUTO_BASICO.COD_FABRICANTE, " & _
               " TB_PRODUTO_BASICO.COD_UNIDADE, " & _
               " TB_PRODUTO_BASICO.DSC_PRODUTO, " & _
               " TB_PRODUTO_BASICO.DSC_TECNICO, " & _
               " TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO, " & _
               " TB_PRODUTO_BASICO.COD_TIPO_PRODUTO, " & _
               " ISNULL(TB_PRODUTO_BASICO.QTA_INFO, 0) AS QTA_INFO, " & _
               " TB_PRODUTO_BASICO.DTA_ULT_ALTERACAO, " & _
               " TB_PRODUTO_BASICO.COD_CLASSIFICACAO, " & _
               " TB_PRODUTO_BASICO.FLAG_ARREDONDAMENTO, " & _
               " TB_PRODUTO_BASICO.FLAG_PROPRIO, " & _
               " TB_PRODUTO_BASICO.COD_UNIDADE_MEDIDA, " & _
               " TB_PRODUTO_ESTOQUE.COD_PRODUTO, " & _
               " TB_PRODUTO_ESTOQUE.COD_LOJA, " & _
               " TB_PRODUTO_ESTOQUE.DTA_COMPRA, " & _
               " TB_PRODUTO_ESTOQUE.DTA_ATUAL, " & _
               " TB_PRODUTO_ESTOQUE.DTA_VALIDADE, " & _
               " TB_PRODUTO_ESTOQUE.FLAG_MAXIMO, " & _
               " TB_PRODUTO_ESTOQUE.FLAG_KIT, " & _
               " ISNULL(TB_PRODUTO_ESTOQUE.PORCENTO_DESCONTO, 0) AS PORCENTO_DESCONTO, " & _
               " ISNULL(TB_PRODUTO_ESTOQUE.DESCONTO_MAXIMO,0) AS DESCONTO_MAXIMO, " & _
               " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PRECO_ANTERIOR,0) AS VALOR_PRECO_ANTERIOR, " & _
               " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA, 0) AS VALOR_VENDA, " & _
               " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_DESCONTO_1, 0) AS VALOR_DESCONTO_1, " & _
               " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA, 0) AS VALOR_COMPRA, " & _
               " TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO, " & _
               " TB_OPERACAO_FISCAL.COD_SITUACAO, " & _
               " TB_PRODUTO_ESTOQUE.CURVA_ABCQ, " & _
               " TB_PRODUTO_ESTOQUE.CURVA_ABCV, " & _
               " TB_PRODUTO_ESTOQUE.CURVA_RANKQ, " & _
               " TB_PRODUTO_ESTOQUE.CURVA_RANKV, " & _
               " TB_PRODUTO_ESTOQUE.DTA_ESTOQUE_ZERADO, " & _
               " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_COMPRA, " & _
               " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_ENTRADA, " & _
               " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_VENDA, " & _
               " TB_OPERACAO_FISCAL.COD_TRIBUTACAO, " & _
               " ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS TRIBUTACAO, " & _
               " TB_PRODUTO_ESTOQUE.FLAG_ENDERECO, " & _
               " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_CALCULADA, 0) AS QTA_DEMANDA_CALCULADA, " & _
               " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA, 0) AS QTA_DEMANDA_INFORMADA, " & _
               " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMPE, 0) AS QTA_EMPE, " & _
               " ISNULL(TB_PRODUTO_ESTOQUE.QTA_FALTA, 0) AS QTA_FALTA, " & _
               " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE, 0) AS QTA_ESTOQUE, " & _
               " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE_MINIMO, 0) AS QTA_ESTOQUE_MINIMO, " & _
               " ISNULL(TB_PRODUTO_ESTOQUE.QTA_PENDENTE, 0) AS QTA_PENDENTE, " & _
               " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU, 0) AS VALOR_PMU, " & _
               " ISNULL(TB_OPERACAO_FISCAL.VLR_IPI,0) AS VALOR_IPI, " & _
               " TB_PRODUTO_ESTOQUE.COD_LOTE, " & _
               " TB_PRODUTO_ESTOQUE.FLAG_ETIQUETA, " & _
               " TB_PRODUTO_ESTOQUE.FLAG_CONTROLE, " & _
               " TB_PRODUTO_ESTOQUE.DTA_ALTERACAO_VALOR, " & _
               " TB_PRODUTO_ESTOQUE.DTA_ULT_ALTERACAO, " & _
               " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM, " & _
               " TB_PRODUTO_ESTOQUE.PER_MARGEM, " & _
               " ISNULL(TB_PRODUTO_ESTOQUE.PER_CONVERSOR, 1) AS PER_CONVERSOR, " & _
               " TB_PRODUTO_ESTOQUE.STATUS_PRODUTO, " & _
               " TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO, " & _
               " TB_FABRICANTE.DSC_FANTASIA, " & _
               " TB_ATRIBUTO_1.DSC_ATRIBUTO_1, " & _
               " TB_ATRIBUTO_2.DSC_ATRIBUTO_2 " & _
               " FROM TB_PRODUTO_BASICO " & _
               " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & _
               " TB_PRODUTO_BASICO.COD_PRODUTO=TB_PRODUTO_ESTOQUE.COD_PRODUTO " & _
               " LEFT OUTER JOIN TB_LINHA_PRODUTO ON " & _
               " TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO " & _
               " LEFT OUTER JOIN TB_FABRICANTE ON " & _
               " TB_FABRICANTE.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE " & _
               " LEFT OUTER JOIN TB_ATRIBUTO_1 ON " & _
               " TB_ATRIBUTO_1.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1 " & _
               " LEFT OUTER JOIN TB_ATRIBUTO_2 ON " & _
               " TB_ATRIBUTO_2.COD_ATRIBUTO_2 = TB_PRODUTO_BASICO.COD_ATRIBUTO_2 " & _
               " LEFT OUTER JOIN TB_OPERACAO_FISCAL ON " & _
               " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & _
               " TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S' AND " & _
               " TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA "

            ' A non-empty search that objAUX.TestNumero accepts is matched as an exact product
            ' code. Anything else, including Nothing, which VB compares equal to String.Empty,
            ' falls to the description prefix match. For example, if TestNumero accepts "123", the
            ' test becomes COD_PRODUTO = '123'.
            If sPesquisa <> String.Empty AndAlso objAUX.TestNumero(sPesquisa) Then
                ' Trim removes outer spaces, and each single quote is doubled so it stays inside
                ' the literal.
                ProdutoManutencao = ProdutoManutencao & " WHERE " & _
                                     " TB_PRODUTO_BASICO.COD_PRODUTO = '" & Replace(Trim(sPesquisa), "'", "''") & "' "
            Else
                ' Prefix match on the description: "Paraf" becomes LIKE 'Paraf%', and an empty
                ' search becomes LIKE '%', which matches every non-null description. Quotes are
                ' doubled here too, so O'RING becomes 'O''RING%'.
                ProdutoManutencao = ProdutoManutencao & " WHERE " & _
                                     " TB_PRODUTO_BASICO.DSC_PRODUTO LIKE '" & Replace(Trim(sPesquisa), "'", "''") & "%' "
            End If

            ' This is appended after either WHERE branch, so the single AND always follows exactly
            ' one search test. The store code is trimmed and quote-doubled the same way. Only
            ' products with STATUS_PRODUTO 'A' remain, and rows are sorted by description.
            ProdutoManutencao = ProdutoManutencao & " AND" & _
                                                        " TB_PRODUTO_ESTOQUE.COD_LOJA = '" & Replace(Trim(sCodLoja), "'", "''") & "' " & _
                                                         " AND TB_PRODUTO_ESTOQUE.STATUS_PRODUTO = 'A'  ORDER BY TB_PRODUTO_BASICO.DSC_PRODUTO"

        Catch ex As Exception
            ' On any exception the partly built value is discarded and String.Empty is returned
            ' instead.
            Return String.Empty
        End Try

    End Function

#End Region

End Class
