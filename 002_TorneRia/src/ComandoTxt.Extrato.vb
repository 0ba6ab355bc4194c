' Builds SQL command texts for client statements, sale discounts, financial titles and
' observations, and returns each one from a shared function as a plain string for the caller to
' run. The texts carry named parameters such as @CODCLIENTE, @NROVENDA or @CODLOJA, which the
' caller must bind. Extrato is the only function that writes values into the text itself, as
' quoted date bounds. Each function returns String.Empty from its Catch, and the ones that take a
' type letter also return it for an unknown letter, so an empty result means there is no command.
' Most queries link a sale to its TB_DADOS_VENDAS row through number, store, date-time and status,
' with FLG_DADOS_VENDAS 'I'. TB_TITULO_FINANCEIRO, which Inserir_Titulo_Parametro fills, is the
' table that Extrato cases A and C read.
Partial Public Class ComandoTxt

    Public Shared Function Desconto_Venda(ByVal sTipo As String) As String
        Try

            ' ToUpper makes lower-case letters select the same case. A Nothing sTipo throws here
            ' and ends in the Catch.
            Select Case sTipo.ToUpper
                ' DESCONTO is the sale value minus the payments for the same client, consumer,
                ' number, date-time and store: a sale of 100.00 with payments of 60.00 and 30.00
                ' gives 10.00. With no payment rows the inner SUM is NULL, and so is DESCONTO. The
                ' WHERE test on TB_DADOS_VENDAS.COD_CLIENTE drops sales with no matching 'I' row.
                Case "A"
                    Desconto_Venda = "SELECT " & vbCrLf &
                                     " TB_VENDAS.NRO_VENDA, " & vbCrLf &
                                     " (VLR_VENDA - " & vbCrLf &
                                     " (SELECT SUM(VLR_PAGAMENTO) " & vbCrLf &
                                     " FROM TB_PAGAMENTOS " & vbCrLf &
                                     " WHERE " & vbCrLf &
                                     " COD_CLIENTE = TB_DADOS_VENDAS.COD_CLIENTE AND " & vbCrLf &
                                     " COD_CONSUMIDOR = TB_DADOS_VENDAS.COD_CONSUMIDOR  AND " & vbCrLf &
                                     " NRO_PAGAMENTO = TB_VENDAS.NRO_VENDA AND " & vbCrLf &
                                     " DTA_HRA_MOVIMENTACAO = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf &
                                     " COD_LOJA = TB_VENDAS.COD_LOJA)) AS DESCONTO " & vbCrLf &
                                     " FROM TB_VENDAS " & vbCrLf &
                                     " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf &
                                     " TB_DADOS_VENDAS.NRO_VENDA=TB_VENDAS.NRO_VENDA AND " & vbCrLf &
                                     " TB_DADOS_VENDAS.COD_LOJA=TB_VENDAS.COD_LOJA AND " & vbCrLf &
                                     " TB_DADOS_VENDAS.DTA_HRA_VENDA=TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf &
                                     " TB_DADOS_VENDAS.STS_VENDA=TB_VENDAS.STS_VENDA AND " & vbCrLf &
                                     " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf &
                                     " WHERE " & vbCrLf &
                                     " TB_DADOS_VENDAS.COD_CLIENTE= @CODCLIENTE AND " & vbCrLf &
                                     " TB_VENDAS.NRO_VENDA = @NROVENDA AND " & vbCrLf &
                                     " TB_VENDAS.COD_LOJA = @CODLOJA "

                ' Adds the register discount once per item and the three per-unit discounts times
                ' the ordered quantity. An item with VLR_DESC_CAIXA 2.00, VLR_DESC_1 0.50,
                ' QTD_PEDIDO 4 and the other discounts 0 gives 2.00 + 2.00 = 4.00. If any of the
                ' four sums finds no non-NULL value, or no item matches, DESCONTO is NULL, because
                ' adding NULL yields NULL.
                Case "B"
                    Desconto_Venda = " SELECT " & vbCrLf &
                                     " SUM(VLR_DESC_CAIXA) + " & vbCrLf &
                                     " SUM(VLR_DESC_1 * QTD_PEDIDO) + " & vbCrLf &
                                     " SUM(VLR_DESC_2 * QTD_PEDIDO) + " & vbCrLf &
                                     " SUM(VLR_DESC_3 * QTD_PEDIDO) AS DESCONTO " & vbCrLf &
                                     " FROM TB_ITENS_MOVIMENTACAO " & vbCrLf &
                                     " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf &
                                     " TB_DADOS_VENDAS.NRO_VENDA=TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbCrLf &
                                     " TB_DADOS_VENDAS.COD_LOJA=TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & vbCrLf &
                                     " TB_DADOS_VENDAS.DTA_HRA_VENDA=TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbCrLf &
                                     " TB_DADOS_VENDAS.STS_VENDA=TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO AND " & vbCrLf &
                                     " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf &
                                     " WHERE " & vbCrLf &
                                     " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbCrLf &
                                     " COD_CLIENTE=@CODCLIENTE AND " & vbCrLf &
                                     " NRO_MOVIMENTACAO=@NROMOVIMENTACAO AND " & vbCrLf &
                                     " TB_ITENS_MOVIMENTACAO.COD_LOJA = @CODLOJA "

                ' Returns one row with four values side by side: the payment total for client,
                ' sale and store, the sale value, the sale status, and the sum of VLR_DESC_3 over
                ' the sale's 'V' items. The outer SUM has no GROUP BY, so the row comes back even
                ' when no payment matches, with VLR_PAGAMENTO NULL.
                Case "C"
                    ' The two sale subqueries filter by client and number but not by store, and
                    ' each must find at most one row or the server rejects the statement. The
                    ' VLR_DESC_3 subquery matches the client through COD_RELACIONADO and adds the
                    ' raw column values, without the QTD_PEDIDO factor used in case B.
                    Desconto_Venda = "SELECT SUM(VLR_PAGAMENTO) AS VLR_PAGAMENTO, " & vbCrLf &
                                    " (SELECT VLR_VENDA " & vbCrLf &
                                    " FROM TB_VENDAS " & vbCrLf &
                                    " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf &
                                    " TB_DADOS_VENDAS.NRO_VENDA=TB_VENDAS.NRO_VENDA AND " & vbCrLf &
                                    " TB_DADOS_VENDAS.COD_LOJA=TB_VENDAS.COD_LOJA AND " & vbCrLf &
                                    " TB_DADOS_VENDAS.DTA_HRA_VENDA=TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf &
                                    " TB_DADOS_VENDAS.STS_VENDA=TB_VENDAS.STS_VENDA AND " & vbCrLf &
                                    " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf &
                                    " WHERE " & vbCrLf &
                                    " TB_DADOS_VENDAS.COD_CLIENTE = @CODCLIENTE AND " & vbCrLf &
                                    " TB_VENDAS.NRO_VENDA=@NROVENDA) AS VLR_VENDA , " & vbCrLf &
                                    " (SELECT STS_VENDA " & vbCrLf &
                                    " FROM TB_VENDAS " & vbCrLf &
                                    " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf &
                                    " TB_DADOS_VENDAS.NRO_VENDA=TB_VENDAS.NRO_VENDA AND " & vbCrLf &
                                    " TB_DADOS_VENDAS.COD_LOJA=TB_VENDAS.COD_LOJA AND " & vbCrLf &
                                    " TB_DADOS_VENDAS.DTA_HRA_VENDA=TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf &
                                    " TB_DADOS_VENDAS.STS_VENDA=TB_VENDAS.STS_VENDA AND " & vbCrLf &
                                    " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf &
                                    " WHERE " & vbCrLf &
                                    " TB_DADOS_VENDAS.COD_CLIENTE = @CODCLIENTE AND " & vbCrLf &
                                    " TB_VENDAS.NRO_VENDA=@NROVENDA) AS STATUS_VENDA , " & vbCrLf &
                                    " (SELECT SUM(VLR_DESC_3) " & vbCrLf &
                                    " FROM TB_ITENS_MOVIMENTACAO " & vbCrLf &
                                    " WHERE " & vbCrLf &
                                    " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbCrLf &
                                    " COD_RELACIONADO = @CODCLIENTE AND " & vbCrLf &
                                    " NRO_MOVIMENTACAO = @NROVENDA) AS VLR_DESC_3 " & vbCrLf &
                                    " FROM TB_PAGAMENTOS " & vbCrLf &
                                    " WHERE " & vbCrLf &
                                    " COD_CLIENTE=@CODCLIENTE AND " & vbCrLf &
                                    " NRO_PAGAMENTO=@NROVENDA AND " & vbCrLf &
                                    " COD_LOJA = @CODLOJA "

                Case "D"
                    ' Totals VLR_DESC_TOTAL of one movement, identified by store, number and date,
                    ' with no client filter. ISNULL turns an empty sum into 0, so unlike cases A
                    ' to C this discount is never NULL.
                    Desconto_Venda = " SELECT " & vbCrLf &
                                     " ISNULL(SUM(VLR_DESC_TOTAL),0) AS DESCONTO" & vbCrLf &
                                     " FROM TB_ITENS_MOVIMENTACAO " & vbCrLf &
                                     " WHERE " & vbCrLf &
                                     " COD_LOJA = @CODLOJA AND " & vbCrLf &
                                     " NRO_MOVIMENTACAO = @NROMOVIMENTACAO AND " & vbCrLf &
                                     " DTA_MOVIMENTACAO = @DTAMOVIMENTACAO AND" & vbCrLf &
                                     " FLG_MOVIMENTACAO = 'V'" & vbCrLf

                ' Any other letter, including an empty sTipo, gives String.Empty, the same value
                ' the Catch returns.
                Case Else
                    Desconto_Venda = String.Empty
            End Select

        Catch ex As Exception
            ' Reached, for example, when sTipo is Nothing, and the caller then cannot tell this
            ' case from an unknown letter.
            Desconto_Venda = String.Empty
        End Try
    End Function

    Public Shared Function Extrato(ByVal sTipo As String,
                                   ByVal sDtDe As String,
                                   ByVal sDtAte As String) As String

        Try

            Select Case sTipo.ToUpper
                Case "A"
                    ' Starts at TB_TITULO_VENDA and reaches items, sale, sale data, financial
                    ' title and client through outer joins, giving one row per item of each
                    ' title's sale. ISNULL makes missing numeric values read as 0. The WHERE tests
                    ' on the TB_TITULO_FINANCEIRO status and number drop every row without a
                    ' financial title.
                    Extrato = " SELECT " & vbCrLf &
                              " TB_DADOS_VENDAS.COD_CLIENTE,  " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO, " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO, " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.COD_LOJA, " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.DSC_PRODUTO, " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_CAIXA,0) AS VLR_DESC_CAIXA, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_1, 0) AS VLR_DESC_1, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_2,0) AS VLR_DESC_2, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_3,0) AS VLR_DESC_3, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0) AS QTD_PEDIDO, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_ITEM,0) AS VLR_ITEM, " & vbCrLf &
                              " TB_TITULO_VENDA.NRO_TITULO, " & vbCrLf &
                              " ISNULL(TB_VENDAS.COO,0) AS COO,  " & vbCrLf &
                              " ISNULL(TB_VENDAS.VLR_VENDA,0) AS VLR_VENDA , " & vbCrLf &
                              " TB_TITULO_FINANCEIRO.DTA_PAGAMENTO, " & vbCrLf &
                              " TB_TITULO_FINANCEIRO.DTA_TITULO_FINANCEIRO, " & vbCrLf &
                              " (TB_TITULO_FINANCEIRO.COD_LOJA) AS COD_LOJA_GERACAO, " & vbCrLf &
                              " (TB_TITULO_FINANCEIRO.STS_TITULO_FINANCEIRO) AS STATUS_TITULO, " & vbCrLf &
                              " ISNULL(TB_TITULO_FINANCEIRO.VLR_PAGAMENTO,0) AS VALOR_PAGAMENTO, " & vbCrLf &
                              " ISNULL(TB_TITULO_FINANCEIRO.VLR_ACRESCIMO,0) AS VALOR_ACRESCIMO, " & vbCrLf &
                              " ISNULL(TB_TITULO_FINANCEIRO.VLR_JUROS,0) AS VALOR_JUROS, " & vbCrLf &
                              " ISNULL(TB_TITULO_FINANCEIRO.VLR_ENCARGOS,0) AS VALOR_ENCARGOS, " & vbCrLf &
                              " ISNULL(TB_TITULO_FINANCEIRO.VLR_TITULO,0) AS VALOR_TOTAL, " & vbCrLf &
                              " ISNULL(TB_TITULO_FINANCEIRO.VLR_DESCONTO,0) AS VALOR_DESCONTO, " & vbCrLf &
                              " TB_CLIENTE.DTA_VENCIMENTO, " & vbCrLf &
                              " ISNULL(TB_CLIENTE.DIAS_CARENCIA,0) AS DIAS_CARENCIA " & vbCrLf &
                              " FROM TB_TITULO_VENDA  " & vbCrLf &
                              " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO ON " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = TB_TITULO_VENDA.NRO_VENDA AND " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO = TB_TITULO_VENDA.DTA_HRA_VENDA AND " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.COD_LOJA = TB_TITULO_VENDA.COD_LOJA " & vbCrLf &
                              " LEFT OUTER JOIN TB_VENDAS ON " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = TB_VENDAS.NRO_VENDA AND " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.COD_LOJA = TB_VENDAS.COD_LOJA " & vbCrLf &
                              " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf &
                              " TB_DADOS_VENDAS.COD_CLIENTE = TB_TITULO_VENDA.COD_CLIENTE AND " & vbCrLf &
                              " TB_DADOS_VENDAS.NRO_VENDA=TB_VENDAS.NRO_VENDA AND " & vbCrLf &
                              " TB_DADOS_VENDAS.COD_LOJA=TB_VENDAS.COD_LOJA AND " & vbCrLf &
                              " TB_DADOS_VENDAS.DTA_HRA_VENDA=TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf &
                              " TB_DADOS_VENDAS.STS_VENDA=TB_VENDAS.STS_VENDA AND " & vbCrLf &
                              " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf &
                              " LEFT OUTER JOIN TB_TITULO_FINANCEIRO ON " & vbCrLf &
                              " TB_TITULO_FINANCEIRO.COD_RELACIONADO=TB_TITULO_VENDA.COD_CLIENTE AND " & vbCrLf &
                              " TB_TITULO_FINANCEIRO.NRO_TITULO_FINANCEIRO=TB_TITULO_VENDA.NRO_TITULO  AND " & vbCrLf &
                              " TB_TITULO_FINANCEIRO.DTA_TITULO_FINANCEIRO=TB_TITULO_VENDA.DTA_GERACAO_TITULO " & vbCrLf &
                              " LEFT OUTER JOIN TB_CLIENTE ON " & vbCrLf &
                              " TB_CLIENTE.COD_CLIENTE = TB_TITULO_VENDA.COD_CLIENTE " & vbCrLf &
                              " WHERE " & vbCrLf &
                              " TB_TITULO_VENDA.COD_CLIENTE = @CODCLIENTE AND  " & vbCrLf &
                              " TB_TITULO_FINANCEIRO.STS_TITULO_FINANCEIRO IN (@STATUS3,@STATUS1)" & vbCrLf &
                              " AND TB_TITULO_FINANCEIRO.NRO_TITULO_FINANCEIRO IS NOT NULL "


                    ' An empty sDtDe leaves the start open, and so does Nothing, because VB string
                    ' comparison treats Nothing as equal to String.Empty. Each single quote is
                    ' doubled, so ab'c becomes 'ab''c' and stays one literal, which the server
                    ' must be able to convert to the column's type. The bound is inclusive, and
                    ' rows with no item have a NULL date and drop out once a bound is set.
                    If sDtDe <> String.Empty Then
                        Extrato += " AND TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO >= '" & Replace(sDtDe, "'", "''") & "' "
                    End If

                    ' The end bound is handled the same way, and either bound may be given alone.
                    If sDtAte <> String.Empty Then
                        Extrato += " AND TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO <= '" & Replace(sDtAte, "'", "''") & "' "
                    End If

                    ' ORDER BY must follow every appended AND condition, so it is added only after
                    ' both optional bounds. Rows are sorted by movement date, then by product
                    ' description.
                    Extrato += " ORDER BY  " & vbCrLf &
                               " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO, " & vbCrLf &
                               " TB_ITENS_MOVIMENTACAO.DSC_PRODUTO " & vbCrLf


                Case "B"
                    ' Starts from the sold items themselves, so no title is needed, and keeps
                    ' items whose status equals @STATUS1 and whose sale data belongs to the
                    ' client. TB_CLIENTE is reached through the sale data row instead of a title.
                    ' This result has no NRO_TITULO or VALOR_ columns.
                    Extrato = " SELECT " & vbCrLf &
                              " TB_DADOS_VENDAS.COD_CLIENTE,  " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO, " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO, " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.COD_LOJA, " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.DSC_PRODUTO, " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_CAIXA,0) AS VLR_DESC_CAIXA, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_1, 0) AS VLR_DESC_1, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_2,0) AS VLR_DESC_2, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_3,0) AS VLR_DESC_3, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0) AS QTD_PEDIDO, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_ITEM,0) AS VLR_ITEM, " & vbCrLf &
                              " ISNULL(TB_VENDAS.COO,0) AS COO,  " & vbCrLf &
                              " ISNULL(TB_VENDAS.VLR_VENDA,0) AS VLR_VENDA , " & vbCrLf &
                              " TB_CLIENTE.DTA_VENCIMENTO, " & vbCrLf &
                              " ISNULL(TB_CLIENTE.DIAS_CARENCIA,0) AS DIAS_CARENCIA " & vbCrLf &
                              " FROM TB_ITENS_MOVIMENTACAO " & vbCrLf &
                              " LEFT OUTER JOIN TB_VENDAS ON " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = TB_VENDAS.NRO_VENDA AND " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.COD_LOJA = TB_VENDAS.COD_LOJA " & vbCrLf &
                              " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf &
                              " TB_DADOS_VENDAS.NRO_VENDA=TB_VENDAS.NRO_VENDA AND " & vbCrLf &
                              " TB_DADOS_VENDAS.COD_LOJA=TB_VENDAS.COD_LOJA AND " & vbCrLf &
                              " TB_DADOS_VENDAS.DTA_HRA_VENDA=TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf &
                              " TB_DADOS_VENDAS.STS_VENDA=TB_VENDAS.STS_VENDA AND " & vbCrLf &
                              " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf &
                              " LEFT OUTER JOIN TB_CLIENTE ON " & vbCrLf &
                              " TB_CLIENTE.COD_CLIENTE = TB_DADOS_VENDAS.COD_CLIENTE " & vbCrLf &
                              " WHERE " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO = @STATUS1 AND " & vbCrLf &
                              " TB_DADOS_VENDAS.COD_CLIENTE = @CODCLIENTE "


                    ' The same quoted, inclusive bounds as in case A, applied to the item movement
                    ' date.
                    If sDtDe <> String.Empty Then
                        Extrato += " AND TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO >= '" & Replace(sDtDe, "'", "''") & "' "
                    End If

                    If sDtAte <> String.Empty Then
                        Extrato += " AND TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO <= '" & Replace(sDtAte, "'", "''") & "' "
                    End If

                    ' Sorting is again appended last, after the optional bounds.
                    Extrato += " ORDER BY " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO, " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.DSC_PRODUTO "

                Case "C"
                    ' Returns one row with the total VLR_TITULO of the client's titles that have
                    ' COD_ESTADO_TITULO 'S' and status 'A', or 0 through ISNULL when none match. A
                    ' title written by Inserir_Titulo_Parametro counts here when @CODESTADOTITULO
                    ' is 'S' and @STATUSTITULO is 'A'.
                    Extrato = " SELECT " & vbCrLf &
                              " ISNULL(SUM(VLR_TITULO),0) AS VALOR_TOTAL " & vbCrLf &
                              " FROM TB_TITULO_FINANCEIRO " & vbCrLf &
                              " WHERE " & vbCrLf &
                              " COD_RELACIONADO = @CODCLIENTE AND " & vbCrLf &
                              " COD_ESTADO_TITULO ='S' AND " & vbCrLf &
                              " STS_TITULO_FINANCEIRO = 'A'"

                Case Else
                    ' Unknown letters give String.Empty here too, and no date bound is appended on
                    ' this path.
                    Extrato = String.Empty
            End Select

        Catch ex As Exception
            ' A Nothing sTipo ends here. Date arguments that are Nothing never reach Replace,
            ' because the emptiness tests skip them.
            Extrato = String.Empty
        End Try

    End Function

    Public Shared Function Inserir_Obs() As String
        Try
            Inserir_Obs = " INSERT TB_CLI_OBS (" & vbCrLf &
                               " COD_CLIENTE, " & vbCrLf &
                               " COD_TIPO_OBS, " & vbCrLf &
                               " TEXTO " & vbCrLf &
                               " ) VALUES (" & vbCrLf &
                               " @CODCLIENTE, " & vbCrLf &
                               " @CODTIPOOBS, " & vbCrLf &
                               " @TEXTO )"

        Catch ex As Exception
            Inserir_Obs = String.Empty
        End Try
    End Function

    Public Shared Function Inserir_Titulo_Parametro() As String
        Try
            ' The 22 columns pair in order with the 22 VALUES parameters, so adding or moving a
            ' field means editing both lists at the same position. Several parameter names differ
            ' from their columns: @VALORTITULO feeds VLR_TITULO and @STATUSTITULO feeds
            ' STS_TITULO_FINANCEIRO. Extrato case A finds the row again through COD_RELACIONADO,
            ' NRO_TITULO_FINANCEIRO and DTA_TITULO_FINANCEIRO.
            Inserir_Titulo_Parametro = " INSERT INTO TB_TITULO_FINANCEIRO (" & vbCrLf &
                " NRO_TITULO_FINANCEIRO, " & vbCrLf &
                " DTA_TITULO_FINANCEIRO, " & vbCrLf &
                " DTA_VENCIMENTO, " & vbCrLf &
                " DTA_PAGAMENTO, " & vbCrLf &
                " VLR_TITULO, " & vbCrLf &
                " COD_RELACIONADO, " & vbCrLf &
                " COD_CAIXA, " & vbCrLf &
                " VLR_PAGAMENTO, " & vbCrLf &
                " VLR_ENCARGOS, " & vbCrLf &
                " VLR_ACRESCIMO, " & vbCrLf &
                " VLR_DESCONTO, " & vbCrLf &
                " DSC_OBSERVACAO, " & vbCrLf &
                " COD_ESTADO_TITULO, " & vbCrLf &
                " NRO_TITULO_GERADO, " & vbCrLf &
                " STS_TITULO_FINANCEIRO, " & vbCrLf &
                " VLR_JUROS, " & vbCrLf &
                " COD_LOJA, " & vbCrLf &
                " FLG_TITULO_FINANCEIRO, " & vbCrLf &
                " DTA_EMISSAO, " & vbCrLf &
                " NRO_PARCELA, " & vbCrLf &
                " NRO_PARCELA_ATUAL, " & vbCrLf &
                " FLG_CTA " & vbCrLf &
            ") VALUES ( " & vbCrLf &
                " @NROTITULOFINANCEIRO, " & vbCrLf &
                " @DTATITULOFINANCEIRO, " & vbCrLf &
                " @DTAVENCIMENTO, " & vbCrLf &
                " @DTAPAGAMENTO, " & vbCrLf &
                " @VALORTITULO, " & vbCrLf &
                " @CODRELACIONADO, " & vbCrLf &
                " @CODCAIXA, " & vbCrLf &
                " @VALORPAGAMENTO, " & vbCrLf &
                " @VALORENCARGOS, " & vbCrLf &
                " @VALORACRESCIMO, " & vbCrLf &
                " @VALORDESCONTO, " & vbCrLf &
                " @DSCOBSERVACAO, " & vbCrLf &
                " @CODESTADOTITULO,  " & vbCrLf &
                " @NROTITULOGERADO, " & vbCrLf &
                " @STATUSTITULO, " & vbCrLf &
                " @VALORJUROS, " & vbCrLf &
                " @CODLOJA, " & vbCrLf &
                " @FLGTITULOFINANCEIRO, " & vbCrLf &
                " @DTAEMISSAO, " & vbCrLf &
                " @NROPARCELA, " & vbCrLf &
                " @NROPARCELAATUAL, " & vbCrLf &
                " @FLGCTA )"

        Catch ex As Exception
            Inserir_Titulo_Parametro = String.Empty
        End Try
    End Function

    Public Shared Function Itens_Titulo() As String
        Try

            ' Lists every item column of the 'V' movements linked to one title number and client,
            ' one row per item, sorted by movement number. Because the join is outer, a title-sale
            ' link with no matching items still gives one row whose item columns are all NULL.
            Itens_Titulo = " SELECT " & vbCrLf &
                           " TB_ITENS_MOVIMENTACAO.* " & vbCrLf &
                           " FROM TB_TITULO_VENDA " & vbCrLf &
                           " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO ON " & vbCrLf &
                           " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = TB_TITULO_VENDA.NRO_VENDA AND " & vbCrLf &
                           " TB_ITENS_MOVIMENTACAO.COD_LOJA = TB_TITULO_VENDA.COD_LOJA AND " & vbCrLf &
                           " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbCrLf &
                           " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO = TB_TITULO_VENDA.DTA_HRA_VENDA " & vbCrLf &
                           " WHERE " & vbCrLf &
                           " TB_TITULO_VENDA.NRO_TITULO = @NROTITULO AND " & vbCrLf &
                           " TB_TITULO_VENDA.COD_CLIENTE = @CODCLIENTE " & vbCrLf &
                           " ORDER BY TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO "

        Catch ex As Exception
            Itens_Titulo = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' The principal consumer is found by mapping the sale's consumer through
    ''' TB_CONSUMIDOR_SEC.COD_CONSUMIDOR_RELAC. That scalar lookup must return at most one row, or
    ''' the server rejects the statement.
    ''' </summary>
    Public Shared Function layout() As String
        Try
            ' Returns all joined columns, one row per payment, for the client's sales with status
            ' @STSVENDA or @STSVENDA2. Only payments whose method has FLAG_FATURAVEL 'S' are kept,
            ' which also drops sales without payments, and VLR_PAGAMENTO appears inside * and
            ' again by name. FLAG_CRM takes NRO_CRM from a 'V' item of the sale, its bare COD_LOJA
            ' resolves to the item table, and with no principal consumer its conditions fail and
            ' it is NULL.
            layout = "SELECT *,  " & vbCrLf &
                     " TB_PAGAMENTOS.VLR_PAGAMENTO, " & vbCrLf &
                     "(SELECT TOP 1 NRO_CRM " & vbCrLf &
                     " FROM TB_ITENS_MOVIMENTACAO " & vbCrLf &
                     " WHERE " & vbCrLf &
                     " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbCrLf &
                     " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = TB_VENDAS.NRO_VENDA AND " & vbCrLf &
                     " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf &
                     " TB_CONSUMIDOR_PRINC.COD_CONSUMIDOR = TB_DADOS_VENDAS.COD_CONSUMIDOR AND " & vbCrLf &
                     " TB_CONSUMIDOR_PRINC.COD_CLIENTE = TB_DADOS_VENDAS.COD_CLIENTE  AND " & vbCrLf &
                     " TB_DADOS_VENDAS.DTA_HRA_VENDA =TB_VENDAS.DTA_HRA_VENDA  AND " & vbCrLf &
                     " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA  AND " & vbCrLf &
                     " COD_LOJA = TB_VENDAS.COD_LOJA) AS FLAG_CRM " & vbCrLf &
                     " FROM TB_VENDAS " & vbCrLf &
                     " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf &
                     " TB_DADOS_VENDAS.NRO_VENDA=TB_VENDAS.NRO_VENDA AND " & vbCrLf &
                     " TB_DADOS_VENDAS.COD_LOJA=TB_VENDAS.COD_LOJA AND " & vbCrLf &
                     " TB_DADOS_VENDAS.DTA_HRA_VENDA=TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf &
                     " TB_DADOS_VENDAS.STS_VENDA=TB_VENDAS.STS_VENDA AND " & vbCrLf &
                     " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf &
                     " LEFT OUTER JOIN TB_CONSUMIDOR_PRINC ON " & vbCrLf &
                     " (TB_CONSUMIDOR_PRINC.COD_CONSUMIDOR = " & vbCrLf &
                     " (SELECT COD_CONSUMIDOR_RELAC " & vbCrLf &
                     " FROM TB_CONSUMIDOR_SEC " & vbCrLf &
                     " WHERE " & vbCrLf &
                     " COD_CLIENTE = TB_DADOS_VENDAS.COD_CLIENTE AND " & vbCrLf &
                     " COD_CONSUMIDOR = TB_DADOS_VENDAS.COD_CONSUMIDOR ) AND " & vbCrLf &
                     " TB_DADOS_VENDAS.COD_CLIENTE=TB_CONSUMIDOR_PRINC.COD_CLIENTE) " & vbCrLf &
                     " LEFT OUTER JOIN TB_CONSUMIDOR_SEC ON " & vbCrLf &
                     " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR = TB_CONSUMIDOR_PRINC.COD_CONSUMIDOR AND " & vbCrLf &
                     " TB_DADOS_VENDAS.COD_CLIENTE=TB_CONSUMIDOR_SEC.COD_CLIENTE " & vbCrLf &
                     " LEFT OUTER JOIN TB_PAGAMENTOS ON " & vbCrLf &
                     " TB_DADOS_VENDAS.COD_CLIENTE = TB_PAGAMENTOS.COD_CLIENTE AND " & vbCrLf &
                     " TB_DADOS_VENDAS.COD_CONSUMIDOR = TB_PAGAMENTOS.COD_CONSUMIDOR AND  " & vbCrLf &
                     " TB_VENDAS.NRO_VENDA = TB_PAGAMENTOS.NRO_PAGAMENTO AND " & vbCrLf &
                     " TB_VENDAS.DTA_HRA_VENDA = TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO AND " & vbCrLf &
                     " TB_VENDAS.COD_LOJA = TB_PAGAMENTOS.COD_LOJA " & vbCrLf &
                     " LEFT OUTER JOIN TB_MEIOS_PAGTO ON " & vbCrLf &
                     " TB_MEIOS_PAGTO.COD_MEIO_PAGTO = TB_PAGAMENTOS.COD_MEIO_PAGAMENTO " & vbCrLf &
                     " WHERE " & vbCrLf &
                     " TB_DADOS_VENDAS.COD_CLIENTE=@CODCLIENTE AND " & vbCrLf &
                     " TB_VENDAS.STS_VENDA IN (@STSVENDA, @STSVENDA2) AND " & vbCrLf &
                     " TB_MEIOS_PAGTO.FLAG_FATURAVEL= 'S'"
        Catch ex As Exception
            layout = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Payments are the base rows, and the joins are outer, so a payment with no matching sale
    ''' still counts unless an appended filter needs sale columns. The text ends just after the
    ''' parenthesised client test, so any appended condition must start with its own AND.
    ''' </summary>
    Public Shared Function Loja() As String
        Try
            ' SUM goes with no GROUP BY here: the caller appends its date and status filters and
            ' then the GROUP BY of the store.
            Loja = " SELECT " & vbCrLf &
                   " TB_PAGAMENTOS.COD_LOJA, " & vbCrLf &
                   " SUM(VLR_PAGAMENTO) AS VALOR " & vbCrLf &
                   " FROM TB_PAGAMENTOS " & vbCrLf &
                   " LEFT OUTER JOIN TB_VENDAS ON " & vbCrLf &
                   " TB_VENDAS.NRO_VENDA = TB_PAGAMENTOS.NRO_PAGAMENTO AND " & vbCrLf &
                   " TB_VENDAS.COD_LOJA = TB_PAGAMENTOS.COD_LOJA AND " & vbCrLf &
                   " TB_VENDAS.DTA_HRA_VENDA = TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO " & vbCrLf &
                   " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf &
                   " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbCrLf &
                   " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbCrLf &
                   " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf &
                   " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA AND " & vbCrLf &
                   " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf &
                   " WHERE " & vbCrLf &
                   " (TB_PAGAMENTOS.COD_CLIENTE=@CODCLIENTE) "
        Catch ex As Exception
            Loja = String.Empty
        End Try
    End Function

End Class
