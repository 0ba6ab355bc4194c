' Builds SQL text pieces: types A and B open correlated subqueries that sum item quantity or sale
' value, and type C wraps caller-supplied columns in a SELECT over one client's consumers.
Partial Public Class ComandoTxt

    Public Shared Function Maior_Compra(ByVal sTipo As String,
                                         ByVal sQtd As String,
                                         ByVal sVlr As String,
                                         ByVal sCodCliente As String) As String

        Try

            Dim sValor As String

            ' ToUpper makes the type letter case-insensitive, and a Nothing sTipo throws here,
            ' which is caught below.
            Select Case sTipo.ToUpper

                Case "A" '*** Quantidade de produtos

                    ' The text stays open inside ISNULL( and after AND, so the caller must append
                    ' the remaining condition and the closing parts; TB_CONSUMIDOR_SEC.COD_CLIENTE
                    ' points to the outer query's row because the inner copy is aliased CONSU.
                    sValor = " ISNULL(
 (SELECT SUM(QTD_PEDIDO) 
 FROM TB_ITENS_MOVIMENTACAO 
 LEFT OUTER JOIN TB_DADOS_VENDAS ON 
 TB_DADOS_VENDAS.NRO_VENDA=TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND 
 TB_DADOS_VENDAS.COD_LOJA=TB_ITENS_MOVIMENTACAO.COD_LOJA AND 
 TB_DADOS_VENDAS.DTA_HRA_VENDA=TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND 
 TB_DADOS_VENDAS.STS_VENDA=TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO AND 
 TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' 
 LEFT OUTER JOIN TB_CONSUMIDOR_SEC AS CONSU ON 
 CONSU.COD_CONSUMIDOR = TB_DADOS_VENDAS.COD_CONSUMIDOR AND 
 CONSU.COD_CLIENTE = TB_DADOS_VENDAS.COD_CLIENTE 
 WHERE 
 TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND 
 TB_DADOS_VENDAS.COD_CLIENTE =  TB_CONSUMIDOR_SEC.COD_CLIENTE AND "

                Case "B" '*** Valor de produtos

                    ' Same shape as type A, but it sums sale value from TB_VENDAS and has no
                    ' movement flag filter.
                    sValor = " ISNULL(
 (SELECT SUM(VLR_VENDA) 
 FROM TB_VENDAS 
 LEFT OUTER JOIN TB_DADOS_VENDAS ON 
 TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND 
 TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND 
 TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND 
 TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA AND 
 TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' 
 LEFT OUTER JOIN TB_CONSUMIDOR_SEC AS CONSU ON 
 CONSU.COD_CONSUMIDOR = TB_DADOS_VENDAS.Cod_CONSUMIDOR AND 
 CONSU.COD_CLIENTE = TB_DADOS_VENDAS.Cod_CLIENTE 
 WHERE 
 TB_DADOS_VENDAS.Cod_CLIENTE =  TB_CONSUMIDOR_SEC.COD_CLIENTE AND "

                Case "C"

                    ' sQtd and sVlr are inserted verbatim after "COD_DEPENDENTE,", so they must
                    ' carry their own separating commas; quotes in the client code are doubled, so
                    ' 12'3 becomes 12''3.
                    sValor = " SELECT 
 NOME_CONSUMIDOR, 
 COD_DEPENDENTE, 
" & sQtd & sVlr & " FROM TB_CONSUMIDOR_SEC 
 WHERE 
 COD_CLIENTE ='" & Replace(sCodCliente, "'", "''") & "' AND 
 COD_CONSUMIDOR = COD_CONSUMIDOR_RELAC "

                Case Else

                    ' Unknown types return an empty string, the same result as a caught error.
                    sValor = String.Empty

            End Select

            Return sValor

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

End Class
