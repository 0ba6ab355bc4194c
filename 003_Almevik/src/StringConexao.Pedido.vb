' Builds SQL Server command texts for order lines, the financial titles of an order, next-number
' lookups and alternative product codes, each returned as one string whose clauses are joined by
' vbCrLf. Except for the three-argument PegaTitulo, the texts carry named placeholders such as
' @NROPEDIDO, so the caller must bind each one before running it. The methods hold no state and
' can be called in any order. Each body sits in a Try block whose Catch returns String.Empty, so
' callers may see an empty command text instead of an exception.
Partial Public Class StringConexao

    Public Shared Function PedidoProduto() As String
        Try

            Return " SELECT " & vbCrLf &
                   " COD_PRODUTO, " & vbCrLf &
                   " DSC_PRODUTO, " & vbCrLf &
                   " NRO_LINDT, " & vbCrLf &
                   " IDE_PEDIDO, " & vbCrLf &
                   " QTA_ATENDIDA, " & vbCrLf &
                   " QTA_EMBALAGEM, " & vbCrLf &
                   " QTA_PEDIDA, " & vbCrLf &
                   " QTA_PENDENTE, " & vbCrLf &
                   " STATUS_PEDIDO_PRODUTO, " & vbCrLf &
                   " VLR_DESC1, " & vbCrLf &
                   " VLR_DESC2, " & vbCrLf &
                   " VLR_DESC3, " & vbCrLf &
                   " VLR_VENDA, " & vbCrLf &
                   " NRO_PEDIDO, " & vbCrLf &
                   " COD_LOJA " & vbCrLf &
                   " FROM TB_PEDIDO_PRODUTO " & vbCrLf &
                   " WHERE " & vbCrLf &
                   " NRO_PEDIDO = @NROPEDIDO AND " & vbCrLf &
                   " IDE_PEDIDO = @IDEPEDIDO "

        Catch ex As Exception : Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Having no As clause, this function's declared return type is Object, though the value it
    ''' returns is the same kind of SQL string as the others.
    ''' </summary>
    Public Shared Function PedFinanceiro()
        Try

            ' Selects the financial titles of one order, matched on five parameters: order,
            ' related code (bound through @CODFABRICANTE), emission date, store and title flag.
            ' Discount, surcharge, interest, title and payment values default to 0 and are renamed
            ' VLR_DESC, VLR_NMMOR, VLR_NMMUL, VLR_TITULO and VALOR_PGT, so readers must use those
            ' aliases. Rows come sorted by current installment number.
            Return " SELECT " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.COD_BANCO, " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.NRO_CGCPF, " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.COD_LOJA, " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.COD_BAIXA, " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.FLG_DATA_FIXA, " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.DTA_PAGAMENTO_ANTERIOR, " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.DTA_PAGAMENTO, " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.DTA_VENCIMENTO, " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.DTA_EMISSAO, " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.DSC_OBSERVACAO, " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.NRO_DOCUMENTO_PAGO, " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.NRO_TITULO_BANCARIO, " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.NRO_TITULO_FINANCEIRO, " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.NRO_PARCELA, " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.NRO_PARCELA_ATUAL, " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.NRO_PERIODO, " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.STS_TITULO_FINANCEIRO, " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.FLG_CTA, " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.FLG_SERVICO, " & vbCrLf &
                   " ISNULL(TB_TITULO_FINANCEIRO.VLR_DESCONTO,0) AS VLR_DESC, " & vbCrLf &
                   " ISNULL(TB_TITULO_FINANCEIRO.VLR_ACRESCIMO,0) AS VLR_NMMOR, " & vbCrLf &
                   " ISNULL(TB_TITULO_FINANCEIRO. VLR_JUROS, 0 ) AS VLR_NMMUL, " & vbCrLf &
                   " ISNULL(TB_TITULO_FINANCEIRO.VLR_TITULO, 0) AS VLR_TITULO, " & vbCrLf &
                   " ISNULL(TB_TITULO_FINANCEIRO.VLR_PAGAMENTO, 0 ) AS VALOR_PGT, " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.COD_RELACIONADO, " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.NRO_PEDIDO, " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.VLR_PEDIDO, " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.COD_SALDO " & vbCrLf &
                   " FROM TB_TITULO_FINANCEIRO " & vbCrLf &
                   " WHERE " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.NRO_PEDIDO = @NROPEDIDO AND " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.COD_RELACIONADO = @CODFABRICANTE AND " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.DTA_EMISSAO = @DTAEMISSAO AND " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.COD_LOJA = @CODLOJA AND " & vbCrLf &
                   " TB_TITULO_FINANCEIRO.FLG_TITULO_FINANCEIRO = @FLGTITULOFINANCEIRO " & vbCrLf &
                   " ORDER BY TB_TITULO_FINANCEIRO.NRO_PARCELA_ATUAL "

        Catch ex As Exception : Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Inlines the store and related codes as quoted literals. Each single quote is doubled first,
    ''' so a value such as A'B becomes 'A''B' and stays one literal.
    ''' </summary>
    Public Shared Function PegaTitulo(sCodloja As String, sFlgTitulo As String, sCodRel As String) As String
        Try

            ' Computes the next title number. ISNUMERIC drops rows such as '' or 'A3'. The CASE
            ' then converts only values made of digits alone, so strings that ISNUMERIC accepts,
            ' such as '1.5' or '1e5', never reach CONVERT. For '7', '12', '1.5' and 'A3', the
            ' maximum is 12 and the result is 13. With no matching rows, ISNULL turns the null
            ' maximum into 0, giving 1.
            Return " SELECT " & vbCrLf &
                   " ISNULL(MAX(CASE WHEN NRO_TITULO_FINANCEIRO NOT LIKE '%[^0-9]%' THEN CONVERT(BIGINT,NRO_TITULO_FINANCEIRO) END),0) + 1 AS NRO_TITULO " & vbCrLf &
                   " FROM TB_TITULO_FINANCEIRO " & vbCrLf &
                   " WHERE " & vbCrLf &
                   " COD_LOJA = '" & Replace(sCodloja, "'", "''") & "' AND " & vbCrLf &
                   " COD_RELACIONADO = '" & Replace(sCodRel, "'", "''") & "' AND " & vbCrLf &
                   " ISNUMERIC(NRO_TITULO_FINANCEIRO) = 1 "
        Catch ex As Exception : Return String.Empty
        End Try
    End Function

    Public Shared Function PegaTitulo() As String
        Try

            Return " SELECT " & vbCrLf &
                   " ISNULL(MAX(CASE WHEN NRO_TITULO_FINANCEIRO NOT LIKE '%[^0-9]%' THEN CONVERT(BIGINT,NRO_TITULO_FINANCEIRO) END),0) + 1 AS NRO_TITULO " & vbCrLf &
                   " FROM TB_TITULO_FINANCEIRO " & vbCrLf &
                   " WHERE " & vbCrLf &
                   " COD_LOJA = @CODLOJA AND " & vbCrLf &
                   " FLG_TITULO_FINANCEIRO = @FLGTITULOFINANCEIRO AND " & vbCrLf &
                   " COD_RELACIONADO = @CODRELACIONADO AND " & vbCrLf &
                   " ISNUMERIC(NRO_TITULO_FINANCEIRO) = 1 "
        Catch ex As Exception : Return String.Empty
        End Try
    End Function

    Public Shared Function PedProduto() As String
        Try

            ' Every join is LEFT OUTER, so each order line appears even when stock, product, order
            ' or fiscal rows are missing. Numeric columns from those tables then fall back to 0
            ' through ISNULL. Two columns share the alias QTA_EMBALAGEM: the first from the order
            ' line, the second from stock. A lookup by name cannot tell them apart.
            Return " SELECT " & vbCrLf &
                   " TB_PEDIDO_PRODUTO.COD_PRODUTO, " & vbCrLf &
                   " TB_PEDIDO_PRODUTO.DSC_PRODUTO, " & vbCrLf &
                   " ISNULL(TB_PRODUTO_BASICO.DSC_TECNICO, '') AS DSC_TECNICO, " & vbCrLf &
                   " TB_PEDIDO_PRODUTO.NRO_LINDT, " & vbCrLf &
                   " TB_PEDIDO_PRODUTO.IDE_PEDIDO, " & vbCrLf &
                   " ISNULL (TB_PEDIDO_PRODUTO.QTA_ATENDIDA, 0 ) AS QTA_ATENDIDA, " & vbCrLf &
                   " ISNULL (TB_PEDIDO_PRODUTO.QTA_EMBALAGEM, 0 ) AS QTA_EMBALAGEM, " & vbCrLf &
                   " ISNULL (TB_PEDIDO_PRODUTO.QTA_PEDIDA, 0 ) AS QTA_PEDIDA, " & vbCrLf &
                   " ISNULL (TB_PEDIDO_PRODUTO.QTA_PENDENTE, 0 ) AS QTA_PENDENTE, " & vbCrLf &
                   " TB_PEDIDO_PRODUTO.STATUS_PEDIDO_PRODUTO, " & vbCrLf &
                   " ISNULL (TB_PEDIDO_PRODUTO.VLR_DESC1, 0 ) AS VLR_DESC1, " & vbCrLf &
                   " ISNULL (TB_PEDIDO_PRODUTO.VLR_DESC2, 0 ) AS VLR_DESC2, " & vbCrLf &
                   " ISNULL (TB_PEDIDO_PRODUTO.VLR_DESC3, 0 ) AS VLR_DESC3, " & vbCrLf &
                   " ISNULL (TB_PEDIDO_PRODUTO.VLR_VENDA, 0 ) AS VLR_VENDA, " & vbCrLf &
                   " TB_PEDIDO_PRODUTO.NRO_PEDIDO, " & vbCrLf &
                   " TB_PEDIDO_PRODUTO.COD_LOJA , " & vbCrLf &
                   " ISNULL (TB_PRODUTO_ESTOQUE.VALOR_COMPRA, 0 ) AS VALOR_COMPRA, " & vbCrLf &
                   " TB_OPERACAO_FISCAL.COD_TRIBUTACAO, " & vbCrLf &
                   " ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS TRIBUTACAO, " & vbCrLf &
                   " TB_PRODUTO_ESTOQUE.FLAG_CONTROLE, " & vbCrLf &
                   " TB_PRODUTO_ESTOQUE.FLG_MARGEM, " & vbCrLf &
                   " ISNULL (TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM, 0 ) AS QTA_EMBALAGEM, " & vbCrLf &
                   " ISNULL (TB_PRODUTO_ESTOQUE.QTA_ESTOQUE, 0 ) AS QTA_ESTOQUE, " & vbCrLf &
                   " ISNULL (TB_PRODUTO_ESTOQUE.PER_CONVERSOR, 0 ) AS PER_CONVERSOR, " & vbCrLf &
                   " TB_OPERACAO_FISCAL.COD_SITUACAO, " & vbCrLf &
                   " ISNULL (TB_OPERACAO_FISCAL.VLR_IPI, 0 ) AS VALOR_IPI, " & vbCrLf &
                   " ISNULL (TB_PRODUTO_ESTOQUE.VALOR_PMU, 0 ) AS VALOR_PMU, " & vbCrLf &
                   " TB_PRODUTO_BASICO.COD_UNIDADE, " & vbCrLf &
                   " ('1102') AS CFOP , " & vbCrLf &
                   " (SELECT TOP 1 COD_ALTERNATIVO FROM TB_CODIGO_ALTERNATIVO " & vbCrLf &
                   " WHERE " & vbCrLf &
                   " COD_PRODUTO = TB_PEDIDO_PRODUTO.COD_PRODUTO AND  " & vbCrLf &
                   " COD_LOJA = TB_PEDIDO_PRODUTO.COD_LOJA AND  " & vbCrLf &
                   " COD_FABRICANTE = TB_PEDIDO.COD_RELACIONA) AS COD_ALTERNATIVO , " & vbCrLf &
                   " ISNULL(TB_MVA.PER_ESTADUAL,0) AS PER_ESTADUAL, " & vbCrLf &
                   " ISNULL(TB_MVA.PER_INTER_ESTADUAL,0) AS PER_INTER_ESTADUAL " & vbCrLf &
                   " FROM TB_PEDIDO_PRODUTO  " & vbCrLf &
                   " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbCrLf &
                   " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PEDIDO_PRODUTO.COD_PRODUTO AND " & vbCrLf &
                   " TB_PRODUTO_ESTOQUE.COD_LOJA = TB_PEDIDO_PRODUTO.COD_LOJA " & vbCrLf &
                   " LEFT OUTER JOIN TB_PRODUTO_BASICO ON " & vbCrLf &
                   " TB_PRODUTO_BASICO.COD_PRODUTO = TB_PEDIDO_PRODUTO.COD_PRODUTO " & vbCrLf &
                   " LEFT OUTER JOIN TB_PEDIDO ON " & vbCrLf &
                   " TB_PEDIDO.NRO_PEDIDO = TB_PEDIDO_PRODUTO.NRO_PEDIDO AND " & vbCrLf &
                   " TB_PEDIDO.IDE_PEDIDO = TB_PEDIDO_PRODUTO.IDE_PEDIDO " & vbCrLf &
                   " LEFT OUTER JOIN TB_OPERACAO_FISCAL ON " & vbCrLf &
                   " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & vbCrLf &
                   " TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S' AND " & vbCrLf &
                   " TB_OPERACAO_FISCAL.COD_LOJA = TB_PEDIDO_PRODUTO.COD_LOJA " & vbCrLf &
                   " LEFT OUTER JOIN TB_MVA ON " & vbCrLf &
                   " TB_MVA.COD_MVA = TB_OPERACAO_FISCAL.COD_MVA AND " & vbCrLf &
                   " TB_MVA.COD_LOJA = TB_PEDIDO_PRODUTO.COD_LOJA " & vbCrLf &
                   " WHERE " & vbCrLf &
                   " TB_PEDIDO_PRODUTO.NRO_PEDIDO = @NROPEDIDO AND " & vbCrLf &
                   " TB_PEDIDO_PRODUTO.IDE_PEDIDO = @IDEPEDIDO "
        Catch ex As Exception : Return String.Empty
        End Try
    End Function

    Public Shared Function NextPed() As String
        Try
            ' Next order number for a store and related code, as the highest existing number plus
            ' one: '41' gives 42, and no orders gives 1. Unlike PegaTitulo there is no digit
            ' filter, so every NRO_PEDIDO in the matched rows must convert to int for the query to
            ' succeed.
            Return " SELECT " & vbCrLf &
                   " (ISNULL(MAX(CAST(NRO_PEDIDO as int)),0) + 1 ) as NRO_PEDIDO " & vbCrLf &
                   " FROM TB_PEDIDO " & vbCrLf &
                   " WHERE " & vbCrLf &
                   " COD_LOJA = @CODLOJA AND " & vbCrLf &
                   " COD_RELACIONA = @CODRELACIONA "

        Catch ex As Exception : Return String.Empty
        End Try
    End Function

    Public Shared Function RecAlternativo() As String
        Try

            ' Looks up alternative codes by product, store and manufacturer. Nothing limits the
            ' result to one row, so callers may receive several codes.
            Return " SELECT " & vbCrLf &
                   " COD_ALTERNATIVO " & vbCrLf &
                   " FROM TB_CODIGO_ALTERNATIVO " & vbCrLf &
                   " WHERE " & vbCrLf &
                   " COD_PRODUTO = @CODPRODUTO AND " & vbCrLf &
                   " COD_LOJA = @CODLOJA AND " & vbCrLf &
                   " COD_FABRICANTE = @CODFABRICANTE "
        Catch ex As Exception : Return String.Empty
        End Try
    End Function

    Public Shared Function RecInsertAlternativo() As String
        Try

            ' Inserts an alternative code from four bound parameters. The status is fixed at 'A'
            ' and the change date comes from GETDATE() on the database server, not from the client
            ' clock.
            Return " INSERT INTO TB_CODIGO_ALTERNATIVO( " & vbCrLf &
                "COD_PRODUTO, " & vbCrLf &
                "COD_ALTERNATIVO, " & vbCrLf &
                "COD_FABRICANTE, " & vbCrLf &
                "STATUS_ALTERNATIVO, " & vbCrLf &
                "DTA_ULT_ALTERACAO, " & vbCrLf &
                "COD_LOJA) " & vbCrLf &
                "VALUES ( " & vbCrLf &
                "@CODPRODUTO, " & vbCrLf &
                "@CODALTERNATIVO, " & vbCrLf &
                "@CODFABRICANTE, " & vbCrLf &
                " 'A'," & vbCrLf &
                " GETDATE()," & vbCrLf &
                "@CODLOJA) "
        Catch ex As Exception : Return String.Empty
        End Try
    End Function

End Class
