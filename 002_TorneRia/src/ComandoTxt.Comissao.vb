' Builds SQL Server command text for financial titles, sale tickets, commissions and the client
' record, and runs none of it: each method returns a string whose @-named values the caller must
' bind as parameters before executing. Methods taking sTipo pick one of several queries by a
' letter, ignoring case, and return an empty string both for an unknown letter and for any
' exception, so callers should treat empty as "no command". Sales are matched by sale number,
' store and sale date-time in every join. A title row's NRO_TITULO_GERADO points to another title
' number, and Titulo_Quitado and Titulo_Venda "C" follow that link. Atualiza_Comissao writes the
' FLAG_COMISSAO value that Comissao filters on.
Partial Public Class ComandoTxt
    ''' <summary>
    ''' Returns lookups that relate titles to each other and to sale items. "A" and "C" search by
    ''' NRO_TITULO_GERADO, so they find the titles whose link points at a given number, not the
    ''' title with that number.
    ''' </summary>
    Public Shared Function Retorna_Transacao(ByVal sTipo As String) As String
        Try
            ' A Nothing sTipo makes ToUpper throw, and the Catch turns that into an empty string,
            ' just like an unrecognised letter.
            Select Case sTipo.ToUpper
                ' Lists every title whose NRO_TITULO_GERADO equals @NROTITULOGERADO, for any
                ' related code, with its status and observation.
                Case "A"
                    Retorna_Transacao = " SELECT " & vbNewLine _
                                    & " NRO_TITULO_FINANCEIRO, " & vbNewLine _
                                    & " STS_TITULO_FINANCEIRO, " & vbNewLine _
                                    & " DSC_OBSERVACAO " & vbNewLine _
                                    & " FROM TB_TITULO_FINANCEIRO " & vbNewLine _
                                    & " WHERE " & vbNewLine _
                                    & " NRO_TITULO_GERADO = @NROTITULOGERADO "

                ' Starts from the sale rows recorded for title @NROTITULO and client @CODCLIENTE
                ' and pulls their movement items of type 'V', matched by sale number, store and
                ' exact sale date-time. Because of the LEFT OUTER JOIN, a title sale with no
                ' matching items still yields one row, with every item column NULL.
                Case "B"
                    Retorna_Transacao = " SELECT " & vbNewLine _
                                    & " TB_ITENS_MOVIMENTACAO.* " & vbNewLine _
                                    & " FROM TB_TITULO_VENDA " & vbNewLine _
                                    & " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO ON " & vbNewLine _
                                    & " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = TB_TITULO_VENDA.NRO_VENDA AND " & vbNewLine _
                                    & " TB_ITENS_MOVIMENTACAO.COD_LOJA = TB_TITULO_VENDA.COD_LOJA AND " & vbNewLine _
                                    & " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine _
                                    & " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO = TB_TITULO_VENDA.DTA_HRA_VENDA " & vbNewLine _
                                    & " WHERE " & vbNewLine _
                                    & " TB_TITULO_VENDA.NRO_TITULO = @NROTITULO AND " & vbNewLine _
                                    & " TB_TITULO_VENDA.COD_CLIENTE = @CODCLIENTE " & vbNewLine _
                                    & " ORDER BY TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO"

                ' Same link search as "A", but limited to one related code and returning only the
                ' numbers.
                Case "C"
                    Retorna_Transacao = " SELECT " & vbNewLine _
                                       & " NRO_TITULO_FINANCEIRO " & vbNewLine _
                                       & " FROM TB_TITULO_FINANCEIRO " & vbNewLine _
                                       & " WHERE " & vbNewLine _
                                       & " NRO_TITULO_GERADO = @NROTITULO AND " & vbNewLine _
                                       & " COD_RELACIONADO = @CODRELACIONADO "
                ' Returning an empty string rather than throwing means a mistyped letter only
                ' shows up when the caller tries to execute an empty command.
                Case Else
                    Retorna_Transacao = String.Empty
            End Select
        Catch ex As Exception
            Retorna_Transacao = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Queries for consumer tickets. "A" returns billable sales of a client with their payments and
    ''' consumer data, and "B" returns one secondary consumer joined to its primary record.
    ''' </summary>
    Public Shared Function Ticket(ByVal sTipo As String) As String
        Try
            Select Case sTipo.ToUpper
                ' TB_DADOS_VENDAS is joined only on its 'I' rows with the same status as the sale.
                ' Payments are matched on consumer, client, store, sale number against
                ' NRO_PAGAMENTO, and sale date-time against DTA_HRA_MOVIMENTACAO, so a sale paid
                ' with two payment means comes back as two rows. The WHERE tests FLAG_FATURAVEL
                ' from a left-joined table, which drops sales with no matching payment. @STSVENDA
                ' and @STSVENDA2 accept two sale statuses at once; passing the same value twice
                ' restricts to one.
                Case "A"
                    Ticket = " SELECT " & vbNewLine _
                           & " TB_VENDAS.* , " & vbNewLine _
                           & " TB_DADOS_VENDAS.*, " & vbNewLine _
                           & " TB_PAGAMENTOS.IDE_SEQFIS, " & vbNewLine _
                           & " TB_PAGAMENTOS.COD_MEIO_PAGAMENTO, " & vbNewLine _
                           & " TB_PAGAMENTOS.VLR_PAGAMENTO, " & vbNewLine _
                           & " TB_MEIOS_PAGTO.FLAG_FATURAVEL, " & vbNewLine _
                           & " TB_CONSUMIDOR_SEC.COD_DEPENDENTE, " & vbNewLine _
                           & " TB_CONSUMIDOR_SEC.COD_CLIENTE, " & vbNewLine _
                           & " TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR, " & vbNewLine _
                           & " TB_CONSUMIDOR_SEC.VLR_LIMITE, " & vbNewLine _
                           & " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR_RELAC, " & vbNewLine _
                           & " TB_CONSUMIDOR_PRINC.BAIRRO, " & vbNewLine _
                           & " TB_CONSUMIDOR_PRINC.NRO_FONE, " & vbNewLine _
                           & " TB_CONSUMIDOR_PRINC.CPF, " & vbNewLine _
                           & " TB_CONSUMIDOR_PRINC.DTA_GENERICA, " & vbNewLine _
                           & " TB_CONSUMIDOR_PRINC.NOME_LOGRADOURO, " & vbNewLine _
                           & " TB_CLIENTE.NOME_FANTASIA, " & vbNewLine _
                           & " TB_CLIENTE.PERCT_FATURA, " & vbNewLine _
                           & " TB_CLIENTE.JUROS_DIA, " & vbNewLine _
                           & " TB_CLIENTE.DTA_VENCIMENTO, " & vbNewLine _
                           & " TB_CLIENTE.DIAS_CARENCIA " & vbNewLine _
                           & " FROM TB_VENDAS " & vbNewLine _
                           & " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine _
                           & " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbNewLine _
                           & " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbNewLine _
                           & " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine _
                           & " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA AND " & vbNewLine _
                           & " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine _
                           & " LEFT OUTER JOIN TB_PAGAMENTOS ON " & vbNewLine _
                           & " TB_DADOS_VENDAS.COD_CONSUMIDOR = TB_PAGAMENTOS.COD_CONSUMIDOR AND " & vbNewLine _
                           & " TB_DADOS_VENDAS.COD_CLIENTE = TB_PAGAMENTOS.COD_CLIENTE AND " & vbNewLine _
                           & " TB_VENDAS.NRO_VENDA = TB_PAGAMENTOS.NRO_PAGAMENTO AND " & vbNewLine _
                           & " TB_VENDAS.DTA_HRA_VENDA = TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO AND " & vbNewLine _
                           & " TB_VENDAS.COD_LOJA = TB_PAGAMENTOS.COD_LOJA " & vbNewLine _
                           & " LEFT OUTER JOIN TB_MEIOS_PAGTO ON " & vbNewLine _
                           & " TB_MEIOS_PAGTO.COD_MEIO_PAGTO = TB_PAGAMENTOS.COD_MEIO_PAGAMENTO " & vbNewLine _
                           & " LEFT OUTER JOIN TB_CLIENTE ON " & vbNewLine _
                           & " TB_DADOS_VENDAS.COD_CLIENTE=TB_CLIENTE.COD_CLIENTE " & vbNewLine _
                           & " LEFT OUTER JOIN TB_CONSUMIDOR_SEC ON " & vbNewLine _
                           & " TB_DADOS_VENDAS.COD_CLIENTE=TB_CONSUMIDOR_SEC.COD_CLIENTE AND " & vbNewLine _
                           & " TB_DADOS_VENDAS.COD_CONSUMIDOR=TB_CONSUMIDOR_SEC.COD_CONSUMIDOR " & vbNewLine _
                           & " LEFT OUTER JOIN TB_CONSUMIDOR_PRINC ON " & vbNewLine _
                           & "TB_DADOS_VENDAS.COD_CLIENTE=TB_CONSUMIDOR_PRINC.COD_CLIENTE AND " & vbNewLine _
                           & "TB_DADOS_VENDAS.COD_CONSUMIDOR=TB_CONSUMIDOR_PRINC.COD_CONSUMIDOR " & vbNewLine _
                           & " WHERE  " & vbNewLine _
                           & "(TB_DADOS_VENDAS.COD_CLIENTE=@CODCLIENTE) AND " & vbNewLine _
                           & "(TB_VENDAS.STS_VENDA=@STSVENDA OR " & vbNewLine _
                           & " TB_VENDAS.STS_VENDA=@STSVENDA2) AND " & vbNewLine _
                           & "(TB_MEIOS_PAGTO.FLAG_FATURAVEL=@FLAGFATURAVEL)"

                ' @CODCONSUMIDOR is compared with both COD_CONSUMIDOR and COD_CONSUMIDOR_RELAC, so
                ' a row matches only when the consumer's related code equals its own code.
                Case "B"
                    Ticket = " SELECT " & vbNewLine _
                           & " TB_CONSUMIDOR_SEC.*, " & vbNewLine _
                           & " TB_CONSUMIDOR_PRINC.* " & vbNewLine _
                           & " FROM TB_CONSUMIDOR_SEC " & vbNewLine _
                           & " LEFT OUTER JOIN TB_CONSUMIDOR_PRINC ON " & vbNewLine _
                           & " TB_CONSUMIDOR_SEC.COD_CLIENTE = TB_CONSUMIDOR_PRINC.COD_CLIENTE AND " & vbNewLine _
                           & " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR = TB_CONSUMIDOR_PRINC.COD_CONSUMIDOR " & vbNewLine _
                           & " WHERE " & vbNewLine _
                           & " TB_CONSUMIDOR_SEC.COD_CLIENTE = @CODCLIENTE AND " & vbNewLine _
                           & " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR = @CODCONSUMIDOR AND " & vbNewLine _
                           & " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR_RELAC = @CODCONSUMIDOR"
                Case Else
                    Ticket = String.Empty
            End Select
        Catch ex As Exception
            Ticket = String.Empty
        End Try
    End Function
    Public Shared Function Titulo_Quitado() As String
        Try
            ' SELECT-assignment leaves @NRO unchanged when no row matches, so an unknown @TITULO
            ' keeps its own number. A matching row whose link is NULL sets @NRO to NULL, which the
            ' next block resets.
            Titulo_Quitado = "DECLARE @NRO VARCHAR(7) , @DTAGERA VARCHAR(20), @AUX AS VARCHAR(7) " & vbNewLine _
                 & " SELECT @NRO = @TITULO " & vbNewLine _
                 & " SELECT TOP 1 @NRO = NRO_TITULO_GERADO " & vbNewLine _
                 & " FROM TB_TITULO_FINANCEIRO " & vbNewLine _
                 & " WHERE " & vbNewLine _
                 & " NRO_TITULO_FINANCEIRO = @TITULO AND " & vbNewLine _
                 & " COD_RELACIONADO = @CODCLI " _
                 & vbNewLine

            ' Each pass stores the current number in @AUX, clears @NRO and looks up the link from
            ' @AUX. The loop stops only when that lookup finds no row or a NULL link. Example: 100
            ' links to 200, 200 to 300, and 300's link is NULL. The first step sets @NRO to 200,
            ' the passes set @AUX to 200 and then 300, the lookup for 300 gives NULL, and @AUX
            ' ends at 300.
            Titulo_Quitado += " IF @NRO IS NULL " & vbNewLine _
                & " BEGIN " & vbNewLine _
                & " SELECT @NRO = @TITULO " & vbNewLine _
                & " END " & vbNewLine _
                & " WHILE @NRO  IS NOT NULL " & vbNewLine _
                & " BEGIN " & vbNewLine _
                & " SELECT @AUX = @NRO " & vbNewLine _
                & " SELECT @NRO = NULL" & vbNewLine _
                & " SELECT TOP 1 @NRO = NRO_TITULO_GERADO " & vbNewLine _
                & " FROM TB_TITULO_FINANCEIRO " & vbNewLine _
                & " WHERE " & vbNewLine _
                & " NRO_TITULO_FINANCEIRO= @AUX AND " & vbNewLine _
                & " COD_RELACIONADO = @CODCLI " & vbNewLine _
                & " END  " & vbNewLine


            ' Reads the title left in @AUX. In the trace above that is 300. If @TITULO has no row
            ' for @CODCLI, @AUX stays @TITULO and this select returns nothing.
            Titulo_Quitado += " SELECT " & vbNewLine _
                 & " NRO_TITULO_FINANCEIRO, " & vbNewLine _
                 & " STS_TITULO_FINANCEIRO " & vbNewLine _
                 & " FROM TB_TITULO_FINANCEIRO " & vbNewLine _
                 & " WHERE " & vbNewLine _
                 & " NRO_TITULO_FINANCEIRO = @AUX AND " & vbNewLine _
                 & " COD_RELACIONADO = @CODCLI "
        Catch ex As Exception
            ' String concatenation here has no inputs, so this branch only keeps the method's
            ' contract of returning empty on failure.
            Titulo_Quitado = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Queries linking sale titles to sales and to financial titles. "A" and "B" filter on columns
    ''' of TB_TITULO_VENDA and TB_TITULO_FINANCEIRO, and "C" follows title links restricted to flag
    ''' 'C'.
    ''' </summary>
    Public Shared Function Titulo_Venda(ByVal sTipo As String) As String
        Try
            Select Case sTipo.ToUpper
                ' Finds the title number recorded for one sale of a given client and consumer. It
                ' filters by sale number only, without store or date.
                Case "A"
                    Titulo_Venda = "SELECT " & vbNewLine _
                             & " NRO_TITULO " & vbNewLine _
                             & " FROM TB_TITULO_VENDA " & vbNewLine _
                             & " WHERE " & vbNewLine _
                             & " COD_CLIENTE=@CODCLIENTE AND " & vbNewLine _
                             & " COD_CONSUMIDOR=@CODCONSUMIDOR AND " & vbNewLine _
                             & " NRO_VENDA=@NROVENDA "

                ' Joins each title sale to the financial title with the same number, related
                ' client and a title date equal to the sale's title-generation date. The WHERE
                ' tests the financial table, so only sales with such a title and the due date
                ' @DTAVENCIMENTO are returned.
                Case "B"
                    Titulo_Venda = " SELECT " & vbNewLine _
                          & " TB_TITULO_VENDA.NRO_VENDA, " & vbNewLine _
                          & " TB_TITULO_VENDA.DTA_HRA_VENDA, " & vbNewLine _
                          & " TB_TITULO_VENDA.COD_LOJA, " & vbNewLine _
                          & " TB_TITULO_VENDA.COD_CONSUMIDOR, " & vbNewLine _
                          & " TB_TITULO_VENDA.COD_CLIENTE, " & vbNewLine _
                          & " TB_TITULO_VENDA.DTA_GERACAO_TITULO " & vbNewLine _
                          & " FROM TB_TITULO_VENDA " & vbNewLine _
                          & " LEFT OUTER JOIN TB_TITULO_FINANCEIRO ON " & vbNewLine _
                          & " TB_TITULO_FINANCEIRO.DTA_TITULO_FINANCEIRO = TB_TITULO_VENDA.DTA_GERACAO_TITULO AND " & vbNewLine _
                          & " TB_TITULO_FINANCEIRO.COD_RELACIONADO = TB_TITULO_VENDA.COD_CLIENTE AND " & vbNewLine _
                          & " TB_TITULO_FINANCEIRO.NRO_TITULO_FINANCEIRO = TB_TITULO_VENDA.NRO_TITULO " & vbNewLine _
                          & " WHERE " & vbNewLine _
                          & " TB_TITULO_FINANCEIRO.COD_RELACIONADO= @codCliente AND " & vbNewLine _
                          & " TB_TITULO_FINANCEIRO.NRO_TITULO_FINANCEIRO= @nroTitulo AND " & vbNewLine _
                          & " TB_TITULO_FINANCEIRO.DTA_VENCIMENTO=@DTAVENCIMENTO "
                Case "C"
                    ' Uses the same first step as Titulo_Quitado, but only over rows flagged 'C',
                    ' and uses IF where that method loops, so it moves at most one link. Example:
                    ' 100 links to 200 and 200 to 300. The first SELECT sets @NRO to 200, the IF
                    ' block sets @AUX to 200, and the final select reads 200. The 300 found inside
                    ' the IF is not used by the final select.
                    Titulo_Venda = " DECLARE @NRO VARCHAR(7) , @DTAGERA VARCHAR(20), @AUX AS VARCHAR(7)  " & vbNewLine & _
                        "  SELECT @NRO = @TITULO  " & vbNewLine & _
                        "  SELECT TOP 1 @NRO = NRO_TITULO_GERADO " & vbNewLine & _
                        " FROM TB_TITULO_FINANCEIRO  " & vbNewLine & _
                        " WHERE " & vbNewLine & _
                        " NRO_TITULO_FINANCEIRO = @TITULO AND " & vbNewLine & _
                        " COD_RELACIONADO = @CODCLI   AND " & vbNewLine & _
                        " FLG_TITULO_FINANCEIRO = 'C' " & vbNewLine & _
                        "  IF @NRO IS NULL  " & vbNewLine & _
                        "  BEGIN  " & vbNewLine & _
                        "     SELECT @NRO = @TITULO  " & vbNewLine & _
                        "  END  " & vbNewLine & _
                        "  IF @NRO  IS NOT NULL  " & vbNewLine & _
                        "  BEGIN  " & vbNewLine & _
                        "     SELECT @AUX = @NRO  " & vbNewLine & _
                        "     SELECT @NRO = NULL " & vbNewLine & _
                        "     SELECT TOP 1 @NRO = NRO_TITULO_GERADO  " & vbNewLine & _
                        "        FROM TB_TITULO_FINANCEIRO " & vbNewLine & _
                        "        WHERE " & vbNewLine & _
                        "        NRO_TITULO_FINANCEIRO = @AUX AND " & vbNewLine & _
                        "        COD_RELACIONADO = @CODCLI AND " & vbNewLine & _
                        "        FLG_TITULO_FINANCEIRO = 'C' " & vbNewLine & _
                        "  END   " & vbNewLine & _
                        "  SELECT NRO_TITULO_FINANCEIRO, STS_TITULO_FINANCEIRO " & vbNewLine & _
                        "  FROM TB_TITULO_FINANCEIRO " & vbNewLine & _
                        "  WHERE " & vbNewLine & _
                        "  NRO_TITULO_FINANCEIRO = @AUX AND " & vbNewLine & _
                        "  COD_RELACIONADO = @CODCLI AND " & vbNewLine & _
                        "  FLG_TITULO_FINANCEIRO = 'C' " & vbNewLine
                Case Else
                    Titulo_Venda = String.Empty
            End Select
        Catch ex As Exception
            Titulo_Venda = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Deletes a financial title only when related code, number and title date all match, so a
    ''' same-numbered title with another date is kept.
    ''' </summary>
    Public Shared Function Apagar_Titulo() As String
        Try
            Apagar_Titulo = " DELETE " & vbNewLine _
                          & " FROM TB_TITULO_FINANCEIRO " & vbNewLine _
                          & " WHERE " & vbNewLine _
                          & " COD_RELACIONADO = @CODRELACIONADO AND " & vbNewLine _
                          & " NRO_TITULO_FINANCEIRO = @TITULO AND " & vbNewLine _
                          & " DTA_TITULO_FINANCEIRO = @DTA "
        Catch ex As Exception
            Apagar_Titulo = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Sets FLAG_COMISSAO on the one sale identified by number, date-time and store. Comissao
    ''' selects by this flag, so changing it moves the sale's items in or out of that query's
    ''' results.
    ''' </summary>
    Public Shared Function Atualiza_Comissao() As String
        Try
            Atualiza_Comissao = " UPDATE TB_VENDAS SET " & vbNewLine _
                              & " FLAG_COMISSAO = @FLAG " & vbNewLine _
                              & " WHERE " & vbNewLine _
                              & " NRO_VENDA = @NROVENDA  AND " & vbNewLine _
                              & " DTA_HRA_VENDA = @DTA AND " & vbNewLine _
                              & " COD_LOJA = @CODLOJA "
        Catch ex As Exception
            Atualiza_Comissao = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Lists the sale items of one sale and client, with the seller, product line, seller
    ''' percentage and store sale price needed to compute commission.
    ''' </summary>
    Public Shared Function Comissao() As String
        Try
            ' Discount and item columns are multiplied by QTD_PEDIDO, so they come back as line
            ' totals. For example, VLR_ITEM 2.50 with QTD_PEDIDO 4 gives 10.00. PC_CMS and
            ' VALOR_VENDA fall back to 0 when the seller has no user row or the product has no
            ' stock row in that store. Sale data is joined only on its 'I' rows whose status
            ' equals the item's status, and the WHERE on TB_DADOS_VENDAS and TB_VENDAS drops items
            ' without those rows. A sale appears only while its FLAG_COMISSAO equals @COMISSAO.
            Comissao = " SELECT " & vbNewLine _
                     & " TB_ITENS_MOVIMENTACAO.COD_PRODUTO, " & vbNewLine _
                     & " TB_ITENS_MOVIMENTACAO.QTD_PEDIDO, " & vbNewLine _
                     & " TB_VENDAS.NRO_VENDA, " & vbNewLine _
                     & " TB_VENDAS.DTA_HRA_VENDA, " & vbNewLine _
                     & " TB_VENDAS.COD_LOJA, " & vbNewLine _
                     & " (TB_ITENS_MOVIMENTACAO.VLR_DESC_1 * TB_ITENS_MOVIMENTACAO.QTD_PEDIDO) AS VLR_DESC_1," & vbNewLine _
                     & " (TB_ITENS_MOVIMENTACAO.VLR_DESC_2 * TB_ITENS_MOVIMENTACAO.QTD_PEDIDO) AS VLR_DESC_2 ," & vbNewLine _
                     & " (TB_ITENS_MOVIMENTACAO.VLR_DESC_3 * TB_ITENS_MOVIMENTACAO.QTD_PEDIDO) AS VLR_DESC_3 ," & vbNewLine _
                     & " (TB_ITENS_MOVIMENTACAO.VLR_DESC_CAIXA * TB_ITENS_MOVIMENTACAO.QTD_PEDIDO) AS VLR_DESC_CAIXA," & vbNewLine _
                     & " (TB_ITENS_MOVIMENTACAO.VLR_ITEM * TB_ITENS_MOVIMENTACAO.QTD_PEDIDO) AS VLR_ITEM, " & vbNewLine _
                     & " COD_VENDEDOR, " & vbNewLine _
                     & " TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO, " & vbNewLine _
                     & " FLG_VALOR_CORRIGIDO, " & vbNewLine _
                     & " TB_PRODUTO_BASICO.COD_LINHA_PRODUTO, " & vbNewLine _
                     & " ISNULL(TB_USUARIO_SISTEMA.PC_CMS,0) AS PC_CMS, " & vbNewLine _
                     & " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA " & vbNewLine _
                     & " FROM TB_ITENS_MOVIMENTACAO " & vbNewLine _
                     & " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine _
                     & " TB_DADOS_VENDAS.NRO_VENDA=TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbNewLine _
                     & " TB_DADOS_VENDAS.COD_LOJA=TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & vbNewLine _
                     & " TB_DADOS_VENDAS.DTA_HRA_VENDA=TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbNewLine _
                     & " TB_DADOS_VENDAS.STS_VENDA=TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO AND " & vbNewLine _
                     & " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine _
                     & " LEFT OUTER JOIN TB_VENDAS ON " & vbNewLine _
                     & " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbNewLine _
                     & " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine _
                     & " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbNewLine _
                     & " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA " & vbNewLine _
                     & " LEFT OUTER JOIN TB_CLIENTE ON " & vbNewLine _
                     & " TB_DADOS_VENDAS.COD_CLIENTE = TB_CLIENTE.COD_CLIENTE " & vbNewLine _
                     & " LEFT OUTER JOIN TB_PRODUTO_BASICO ON " & vbNewLine _
                     & " TB_PRODUTO_BASICO.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO " & vbNewLine _
                     & " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbNewLine _
                     & " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO AND " & vbNewLine _
                     & " TB_PRODUTO_ESTOQUE.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA " & vbNewLine _
                     & " LEFT OUTER JOIN TB_USUARIO_SISTEMA ON " & vbNewLine _
                     & " TB_USUARIO_SISTEMA.COD_USUARIO_SISTEMA = TB_ITENS_MOVIMENTACAO.COD_VENDEDOR " & vbNewLine _
                     & " WHERE " & vbNewLine _
                     & " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine _
                     & " TB_DADOS_VENDAS.NRO_VENDA = @NROVENDA AND " & vbNewLine _
                     & " TB_DADOS_VENDAS.COD_CLIENTE = @CODCLI AND " & vbNewLine _
                     & " TB_VENDAS.FLAG_COMISSAO = @COMISSAO "
        Catch ex As Exception
            Comissao = String.Empty
        End Try
    End Function
    Public Shared Function Comissao_Vendedor() As String
        Try
            Comissao_Vendedor = " SELECT " & vbNewLine _
                              & " ISNULL(GCL.VL_PERC_COMISSAO,0) AS PER_COMISSAO, " & vbNewLine _
                              & " ISNULL(PE.VALOR_VENDA,0) AS VALOR_VENDA, " & vbNewLine _
                              & " PB.COD_PRODUTO " & vbNewLine _
                              & " FROM TB_USUARIO_SISTEMA US " & vbNewLine _
                              & " LEFT OUTER JOIN TB_GRUPO_COMISSAO GC ON " & vbNewLine _
                              & " GC.COD_GRUPO_COMISSAO = US.COD_GRUPO_COMISSAO " & vbNewLine _
                              & " LEFT OUTER JOIN TB_GRUPO_COMISSAO_LINHA GCL ON " & vbNewLine _
                              & " GCL.COD_GRUPO_COMISSAO = GC.COD_GRUPO_COMISSAO " & vbNewLine _
                              & " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON " & vbNewLine _
                              & " PB.COD_LINHA_PRODUTO = GCL.COD_LINHA_PRODUTO " & vbNewLine _
                              & " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbNewLine _
                              & " PE.COD_PRODUTO = PB.COD_PRODUTO  " & vbNewLine _
                              & " WHERE  " & vbNewLine _
                              & " US.COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA AND " & vbNewLine _
                              & " PB.COD_PRODUTO = @CODPRODUTO AND " & vbNewLine _
                              & " PE.COD_LOJA = @CODLOJA "
        Catch ex As Exception
            Comissao_Vendedor = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds the full client record with the descriptions of its coded fields. The text is
    ''' assembled in two appends, columns first and then the FROM clause.
    ''' </summary>
    Public Shared Function Conferencia() As String
        Try
            ' The ISNULL defaults give callers 0 for PERCT_FATURA and an empty string for the
            ' condition, risk and FLAG_INDIEDEST columns instead of NULL.
            Conferencia = " SELECT " & vbNewLine _
                           & " TB_CLIENTE.FLG_PBM, " & vbNewLine _
                           & " TB_CLIENTE.COD_CLIENTE, " & vbNewLine _
                           & " TB_CLIENTE.COD_TIPO_CLIENTE, " & vbNewLine _
                           & " TB_CLIENTE.RAZAO_SOCIAL, " & vbNewLine _
                           & " TB_CLIENTE.CNPJ_CPF, " & vbNewLine _
                           & " TB_CLIENTE.NOME_FANTASIA, " & vbNewLine _
                           & " TB_CLIENTE.NRO_CEP, " & vbNewLine _
                           & " TB_CLIENTE.NOME_LOGRADOURO, " & vbNewLine _
                           & " TB_CLIENTE.NRO_IMOVEL, " & vbNewLine _
                           & " TB_CLIENTE.COMPLEMENTO, " & vbNewLine _
                           & " TB_CLIENTE.BAIRRO, " & vbNewLine _
                           & " TB_CLIENTE.MUNICIPIO, " & vbNewLine _
                           & " TB_CLIENTE.UF, " & vbNewLine _
                           & " TB_CLIENTE.PAIS, " & vbNewLine _
                           & " TB_CLIENTE.DTA_INCLUSAO, " & vbNewLine _
                           & " TB_CLIENTE.INSC_ESTADUAL, " & vbNewLine _
                           & " TB_CLIENTE.COD_TIPO_DOCUMENTO, " & vbNewLine _
                           & " TB_CLIENTE.NRO_DOCUMENTO, " & vbNewLine _
                           & " TB_CLIENTE.COD_GRUPO, " & vbNewLine _
                           & " TB_CLIENTE.COD_SETOR, " & vbNewLine _
                           & " TB_CLIENTE.COD_TIPO_CLIENTE, " & vbNewLine _
                           & " TB_CLIENTE.STATUS_CLIENTE, " & vbNewLine _
                           & " TB_CLIENTE.DTA_VENCIMENTO, " & vbNewLine _
                           & " TB_CLIENTE.DIAS_CARENCIA, " & vbNewLine _
                           & " ISNULL(TB_CLIENTE.PERCT_FATURA, 0) AS PERCT_FATURA, " & vbNewLine _
                           & " TB_CLIENTE.DESCONTO, " & vbNewLine _
                           & " TB_CLIENTE.COD_TIPO_DESCONTO, " & vbNewLine _
                           & " TB_CLIENTE.COD_LIMITADOR_DESCONTO, " & vbNewLine _
                           & " TB_CLIENTE.COD_PROMOCAO, " & vbNewLine _
                           & " TB_CLIENTE.COD_SOBREPOSICAO_DESCONTO, " & vbNewLine _
                           & " TB_CLIENTE.JUROS_DIA, " & vbNewLine _
                           & " TB_CLIENTE.ENCARGOS, " & vbNewLine _
                           & " TB_CLIENTE.FLAG_LIMITE_CREDITO, " & vbNewLine _
                           & " TB_CLIENTE.VLR_LIMITE_CREDITO, " & vbNewLine _
                           & " TB_CLIENTE.FLAG_VALOR_CORRIGIDO, " & vbNewLine _
                           & " TB_CLIENTE.FLAG_DEBITO_CUPOM, " & vbNewLine _
                           & " TB_CLIENTE.DIAS_BACKUP, " & vbNewLine _
                           & " TB_CLIENTE.COD_RESPONSAVEL, " & vbNewLine _
                           & " TB_CLIENTE.COMISSAO_VENDA, " & vbNewLine _
                           & " TB_CLIENTE.COMISSAO_ENTREGA, " & vbNewLine _
                           & " TB_CLIENTE.FLAG_TICKET_SIMPLIFICADO, " & vbNewLine _
                           & " TB_CLIENTE.SENHA, " & vbNewLine _
                           & " TB_CLIENTE.NRO_FONE, " & vbNewLine _
                           & " TB_CLIENTE.NRO_FAX, " & vbNewLine _
                           & " TB_CLIENTE.NRO_CELULAR, " & vbNewLine _
                           & " TB_CLIENTE.COD_LOJA, " & vbNewLine _
                           & " TB_CLIENTE.DTA_ALTERACAO, " & vbNewLine _
                           & " TB_CLIENTE.COD_USER, " & vbNewLine _
                           & " TB_CLIENTE.NRO_DDD, " & vbNewLine _
                           & " TB_CLIENTE.DTA_NASCIMENTO, " & vbNewLine _
                           & " TB_CLIENTE.COD_EXTERNO, " & vbNewLine _
                           & " TB_CLIENTE.FLAG_FIXA_PROMOCAO, " & vbNewLine _
                           & " TB_CLIENTE.FLAG_MILHAGEM, " & vbNewLine _
                           & " TB_CLIENTE.FLAG_SEXO, " & vbNewLine _
                           & " TB_CLIENTE.DSC_EXTERNO, " & vbNewLine _
                           & " TB_CLIENTE.DSC_PARAMETRO, " & vbNewLine _
                           & " TB_CLIENTE.COD_FABRICANTE, " & vbNewLine _
                           & " TB_CLIENTE.COD_SUFRAMA, " & vbNewLine _
                           & " TB_CONTATO.NOME_CONTATO, " & vbNewLine _
                           & " TB_CONTATO.DSC_CONTATO, " & vbNewLine _
                           & " TB_CONTATO.NS_CONTATO, " & vbNewLine _
                           & " TB_CONTATO.COD_TIPO_CONTATO, " & vbNewLine _
                           & " TB_TIPO_CONTATO.DSC_TIPO_CONTATO, " & vbNewLine _
                           & " TB_PROMOCAO.DSC_PROMOCAO, " & vbNewLine _
                           & " TB_TIPO_DESCONTO.DSC_TIPO_DESCONTO, " & vbNewLine _
                           & " TB_TIPO_DESCONTO.COD_TIPO_DESCONTO, " & vbNewLine _
                           & " TB_TIPO_CLIENTE.DSC_TIPO_CLIENTE, " & vbNewLine _
                           & " TB_UF.DSC_UF, " & vbNewLine _
                           & " TB_GRUPO.DSC_GRUPO, " & vbNewLine _
                           & " TB_SETOR.DSC_SETOR, " & vbNewLine _
                           & " TB_TIPO_DOCUMENTO.DSC_TIPO_DOCUMENTO, " & vbNewLine _
                           & " TB_PBM.DSC_PBM, " & vbNewLine _
                           & " ISNULL(COD_CONDICAO_CLIENTE, '') AS COD_CONDICAO_CLIENTE, " & vbNewLine _
                           & " ISNULL(COD_RISCO_CLIENTE, '') AS COD_RISCO_CLIENTE, " & vbNewLine _
                           & " ISNULL(FLAG_INDIEDEST, '') AS FLAG_INDIEDEST " & vbNewLine

            ' The contact join keeps only the NS_CONTATO picked by the TOP 1 subquery, so each
            ' client yields a single row even with several contacts. With no WHERE clause, every
            ' client is returned, including those lacking any of the joined records.
            Conferencia += " FROM TB_CLIENTE " & vbNewLine _
                           & " LEFT OUTER JOIN TB_CONTATO ON " & vbNewLine _
                           & " TB_CLIENTE.COD_CLIENTE = TB_CONTATO.COD_CLIENTE AND " & vbNewLine _
                           & " TB_CONTATO.NS_CONTATO = (SELECT TOP 1 " & vbNewLine _
                           & " NS_CONTATO " & vbNewLine _
                           & " FROM TB_CONTATO " & vbNewLine _
                           & " WHERE " & vbNewLine _
                           & " COD_CLIENTE = TB_CLIENTE.COD_CLIENTE) " & vbNewLine _
                           & " LEFT OUTER JOIN TB_TIPO_CONTATO ON " & vbNewLine _
                           & " TB_CONTATO.COD_TIPO_CONTATO = TB_TIPO_CONTATO.COD_TIPO_CONTATO " & vbNewLine _
                           & " LEFT OUTER JOIN TB_PROMOCAO ON " & vbNewLine _
                           & " TB_CLIENTE.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO " & vbNewLine _
                           & " LEFT OUTER JOIN TB_TIPO_DESCONTO ON " & vbNewLine _
                           & " TB_CLIENTE.COD_TIPO_DESCONTO = TB_TIPO_DESCONTO.COD_TIPO_DESCONTO " & vbNewLine _
                           & " LEFT OUTER JOIN TB_TIPO_CLIENTE ON " & vbNewLine _
                           & " TB_CLIENTE.COD_TIPO_CLIENTE = TB_TIPO_CLIENTE.COD_TIPO_CLIENTE " & vbNewLine _
                           & " LEFT OUTER JOIN TB_UF ON " & vbNewLine _
                           & " TB_CLIENTE.UF = TB_UF.UF " & vbNewLine _
                           & " LEFT OUTER JOIN TB_GRUPO ON " & vbNewLine _
                           & " TB_CLIENTE.COD_GRUPO = TB_GRUPO.COD_GRUPO " & vbNewLine _
                           & " LEFT OUTER JOIN TB_SETOR ON " & vbNewLine _
                           & " TB_CLIENTE.COD_SETOR = TB_SETOR.COD_SETOR " & vbNewLine _
                           & " LEFT OUTER JOIN TB_TIPO_DOCUMENTO ON " & vbNewLine _
                           & " TB_CLIENTE.COD_TIPO_DOCUMENTO = TB_TIPO_DOCUMENTO.COD_TIPO_DOCUMENTO " & vbNewLine _
                           & " LEFT OUTER JOIN TB_PBM ON " & vbNewLine _
                           & " TB_PBM.COD_PBM = TB_CLIENTE.COD_PBM " & vbNewLine
        Catch ex As Exception
            Conferencia = String.Empty
        End Try
    End Function
End Class
