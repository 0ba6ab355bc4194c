' Builds SQL Server command text for customer-related reads and writes: financial-title totals,
' sales, sold items, payments, observations, addresses and customer updates. Every method is
' shared and stateless and only returns a string, so opening the connection, running the command
' and binding the @-named parameters are left to the caller, and the names must match exactly
' (@CODCLI, @STATUSVENDA and the underscore names in Atualiza_Cliente differ from the rest).
' Methods taking a letter pick one of several statements, and all but NroTitCliente turn an
' exception into an empty string. A few methods splice caller text into the statement or end
' unfinished, so the caller must supply the rest.
Partial Public Class ComandoTxt
    ''' <summary>
    ''' Picks the statement by the letter in sTipo, made case-insensitive by ToUpper, so "a" and "A"
    ''' behave the same; a letter other than A, B or C matches no Case and the function returns the
    ''' empty string it started with.
    ''' </summary>
    Public Shared Function Titulo_Total(ByVal sTipo As String) As String
        Titulo_Total = String.Empty
        Try
            Select Case sTipo.ToUpper
                Case "A" 'Total Titulo
                    ' One row with two sums over the same status and related code, split by
                    ' @CODESTADOTITULO: TOTAL adds titles whose state differs from it, SALDO (the
                    ' subquery) adds those whose state equals it. With a title of 100 in that
                    ' state and one of 50 in another, TOTAL is 50 and SALDO is 100. ISNULL turns
                    ' either sum into 0 when no title matches, since SUM over no rows is NULL.
                    Titulo_Total = " SELECT " & vbNewLine &
                                   " ISNULL(SUM(VLR_TITULO),0) AS TOTAL, " & vbNewLine &
                                   " ISNULL((SELECT SUM(VLR_TITULO) " & vbNewLine &
                                   " FROM TB_TITULO_FINANCEIRO " & vbNewLine &
                                   " WHERE " & vbNewLine &
                                   " STS_TITULO_FINANCEIRO = @STSTITULOFINANCEIRO AND " & vbNewLine &
                                   " COD_RELACIONADO = @CODRELACIONADO AND " & vbNewLine &
                                   " COD_ESTADO_TITULO = @CODESTADOTITULO),0) AS SALDO " & vbNewLine &
                                   " FROM TB_TITULO_FINANCEIRO " & vbNewLine &
                                   " WHERE " & vbNewLine &
                                   " STS_TITULO_FINANCEIRO = @STSTITULOFINANCEIRO AND " & vbNewLine &
                                   " COD_RELACIONADO = @CODRELACIONADO AND " & vbNewLine &
                                   " COD_ESTADO_TITULO <> @CODESTADOTITULO"

                Case "B" 'Total Titulo Lansystem
                    ' Not aggregated: yields one row per matching title with its value and date,
                    ' so the caller gets zero or more rows. The customer parameter is named
                    ' @CODCLI here, not @CODRELACIONADO, and must be bound under that name.
                    Titulo_Total = " SELECT " & vbNewLine &
                                   " ISNULL(VLR_TITULO,0) AS VALOR_TOTAL, " & vbNewLine &
                                   " DTA_TITULO_FINANCEIRO " & vbNewLine &
                                   " FROM TB_TITULO_FINANCEIRO " & vbNewLine &
                                   " WHERE " & vbNewLine &
                                   " COD_RELACIONADO = @CODCLI AND " & vbNewLine &
                                   " STS_TITULO_FINANCEIRO = @STSTITULOFINANCEIRO AND " & vbNewLine &
                                   " COD_ESTADO_TITULO = @CODESTADOTITULO "

                Case "C" 'Total Titulo diferente da Loja passada
                    ' Same shape as case A, but only the outer TOTAL is limited to @CODLOJA; the
                    ' SALDO subquery carries no store condition, so it still sums matching titles
                    ' from every store.
                    Titulo_Total = " SELECT " & vbNewLine &
                                   " ISNULL(SUM(VLR_TITULO),0) AS TOTAL, " & vbNewLine &
                                   " ISNULL((SELECT SUM(VLR_TITULO) " & vbNewLine &
                                   " FROM TB_TITULO_FINANCEIRO " & vbNewLine &
                                   " WHERE " & vbNewLine &
                                   " STS_TITULO_FINANCEIRO = @STSTITULOFINANCEIRO AND " & vbNewLine &
                                   " COD_RELACIONADO = @CODRELACIONADO AND " & vbNewLine &
                                   " COD_ESTADO_TITULO = @CODESTADOTITULO),0) AS SALDO " & vbNewLine &
                                   " FROM TB_TITULO_FINANCEIRO " & vbNewLine &
                                   " WHERE " & vbNewLine &
                                   " STS_TITULO_FINANCEIRO = @STSTITULOFINANCEIRO AND " & vbNewLine &
                                   " COD_RELACIONADO = @CODRELACIONADO AND " & vbNewLine &
                                   " COD_ESTADO_TITULO <> @CODESTADOTITULO AND " & vbNewLine &
                                   " COD_LOJA = @CODLOJA " & vbNewLine

            End Select
        Catch ex As Exception
            ' Any exception while building, such as ToUpper on a Nothing sTipo, is swallowed and
            ' yields empty text, so callers must treat an empty result as no statement.
            Titulo_Total = String.Empty
        End Try
    End Function

    Public Shared Function Total_Cliente() As String
        Total_Cliente = String.Empty
        Try
            Total_Cliente = " SELECT " & vbNewLine &
                            " V.DTA_HRA_VENDA, " & vbNewLine &
                            " V.STS_VENDA, " & vbNewLine &
                            " TB_DADOS_VENDAS.COD_CONSUMIDOR, " & vbNewLine &
                            " P.VLR_PAGAMENTO " & vbNewLine &
                            " FROM TB_VENDAS V " & vbNewLine &
                            " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                            " TB_DADOS_VENDAS.NRO_VENDA=V.NRO_VENDA AND " & vbNewLine &
                            " TB_DADOS_VENDAS.COD_LOJA=V.COD_LOJA AND " & vbNewLine &
                            " TB_DADOS_VENDAS.DTA_HRA_VENDA=V.DTA_HRA_VENDA AND " & vbNewLine &
                            " TB_DADOS_VENDAS.STS_VENDA=V.STS_VENDA AND " & vbNewLine &
                            " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                            " LEFT OUTER JOIN TB_PAGAMENTOS P ON " & vbNewLine &
                            " V.NRO_VENDA = P.NRO_PAGAMENTO AND " & vbNewLine &
                            " TB_DADOS_VENDAS.COD_CLIENTE = P.COD_CLIENTE AND " & vbNewLine &
                            " V.DTA_HRA_VENDA = P.DTA_HRA_MOVIMENTACAO AND " & vbNewLine &
                            " TB_DADOS_VENDAS.COD_CONSUMIDOR = P.COD_CONSUMIDOR " & vbNewLine &
                            " LEFT OUTER JOIN TB_MEIOS_PAGTO ON " & vbNewLine &
                            " P.COD_MEIO_PAGAMENTO = TB_MEIOS_PAGTO.COD_MEIO_PAGTO " & vbNewLine &
                            " WHERE " & vbNewLine &
                            " TB_DADOS_VENDAS.COD_CLIENTE = @CODCLIENTE AND " & vbNewLine &
                            " V.STS_VENDA IN(@STSVENDA,@STSVENDA2) AND " & vbNewLine &
                            " TB_MEIOS_PAGTO.FLAG_FATURAVEL = 'S' "
        Catch ex As Exception
            Total_Cliente = String.Empty
        End Try
    End Function

    Public Shared Function Verifica_Vencimento(sDtInicio As String, sDtFinal As String) As String
        Verifica_Vencimento = String.Empty
        Try
            Verifica_Vencimento = " SELECT " & vbNewLine &
                                  " MIN(DTA_HRA_VENDA) AS DATAMIN, " & vbNewLine &
                                  " MAX(DTA_HRA_VENDA) AS DATAMAX " & vbNewLine &
                                  " FROM TB_VENDAS " & vbNewLine &
                                  " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                                  " TB_DADOS_VENDAS.NRO_VENDA=TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                                  " TB_DADOS_VENDAS.COD_LOJA=TB_VENDAS.COD_LOJA AND " & vbNewLine &
                                  " TB_DADOS_VENDAS.DTA_HRA_VENDA=TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                                  " TB_DADOS_VENDAS.STS_VENDA=TB_VENDAS.STS_VENDA AND " & vbNewLine &
                                  " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                                  " WHERE " & vbNewLine &
                                  " TB_VENDAS.STS_VENDA = @STSVENDA AND " & vbNewLine &
                                  " TB_DADOS_VENDAS.COD_CLIENTE = @CODCLIENTE "
            ' An empty date skips its bound, and in VB a Nothing string compares equal to "" so
            ' Nothing skips it too. The date text becomes a literal with each single quote doubled
            ' so it cannot close the literal early, and it must be in a form SQL Server parses
            ' together with the appended time.
            If sDtInicio <> "" Then
                Verifica_Vencimento = Verifica_Vencimento & " AND TB_VENDAS.DTA_HRA_VENDA >= '" & Replace(sDtInicio, "'", "''") & " 00:00:00' "
            End If
            ' A date D becomes the inclusive range from 'D 00:00:00' at the start to 'D 23:59:59'
            ' at the end, so the whole final day is covered.
            If sDtFinal <> "" Then
                Verifica_Vencimento = Verifica_Vencimento & " AND TB_VENDAS.DTA_HRA_VENDA <= '" & Replace(sDtFinal, "'", "''") & " 23:59:59' "
            End If
        Catch ex As Exception
            Verifica_Vencimento = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists the customer's sold items ('V' movements) joined to their 'I' sale data by number,
    ''' store, timestamp and status, ordered by movement date and then number. sVendas is inserted
    ''' verbatim as an extra condition, so it must be a complete boolean expression, such as several
    ''' OR-ed comparisons; the surrounding parentheses keep an OR inside it from escaping the AND
    ''' chain. An empty sVendas leaves empty parentheses, which SQL Server rejects.
    ''' </summary>
    Public Shared Function Produto_Venda(sVendas As String) As String
        Produto_Venda = String.Empty
        Try
            Produto_Venda = " SELECT " & vbNewLine &
                            " NRO_MOVIMENTACAO, " & vbNewLine &
                            " COD_PRODUTO, " & vbNewLine &
                            " DSC_PRODUTO, " & vbNewLine &
                            " VLR_DESC_CAIXA, " & vbNewLine &
                            " VLR_DESC_1, " & vbNewLine &
                            " VLR_DESC_2, " & vbNewLine &
                            " VLR_DESC_3, " & vbNewLine &
                            " QTD_PEDIDO, " & vbNewLine &
                            " VLR_ITEM, " & vbNewLine &
                            " DTA_MOVIMENTACAO " & vbNewLine &
                            " FROM TB_ITENS_MOVIMENTACAO " & vbNewLine &
                            " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                            " TB_DADOS_VENDAS.NRO_VENDA=TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbNewLine &
                            " TB_DADOS_VENDAS.COD_LOJA=TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & vbNewLine &
                            " TB_DADOS_VENDAS.DTA_HRA_VENDA=TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbNewLine &
                            " TB_DADOS_VENDAS.STS_VENDA=TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO AND " & vbNewLine &
                            " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                            " WHERE " & vbNewLine &
                            " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine &
                            " TB_DADOS_VENDAS.COD_CLIENTE = @CODCLIENTE AND " & vbNewLine &
                            " (" & sVendas & ") " & vbNewLine &
                            " ORDER BY " & vbNewLine &
                            " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO, NRO_MOVIMENTACAO"

        Catch ex As Exception
            Produto_Venda = String.Empty
        End Try
    End Function

    Public Shared Function Ultima_Compra() As String
        Ultima_Compra = String.Empty
        Try
            Ultima_Compra = " SELECT " & vbNewLine &
                            " MIN(TB_VENDAS.DTA_HRA_VENDA) As DATA_VENDA " & vbNewLine &
                            " FROM TB_VENDAS " & vbNewLine &
                            " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                            " TB_DADOS_VENDAS.NRO_VENDA=TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                            " TB_DADOS_VENDAS.COD_LOJA=TB_VENDAS.COD_LOJA AND " & vbNewLine &
                            " TB_DADOS_VENDAS.DTA_HRA_VENDA=TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                            " TB_DADOS_VENDAS.STS_VENDA=TB_VENDAS.STS_VENDA AND " & vbNewLine &
                            " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                            " LEFT OUTER JOIN TB_PAGAMENTOS ON " & vbNewLine &
                            " TB_PAGAMENTOS.COD_CONSUMIDOR=TB_DADOS_VENDAS.COD_CONSUMIDOR AND " & vbNewLine &
                            " TB_PAGAMENTOS.COD_CLIENTE=TB_DADOS_VENDAS.COD_CLIENTE AND " & vbNewLine &
                            " TB_PAGAMENTOS.NRO_PAGAMENTO=TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                            " TB_PAGAMENTOS.COD_LOJA=TB_VENDAS.COD_LOJA " & vbNewLine &
                            " LEFT OUTER JOIN TB_MEIOS_PAGTO ON " & vbNewLine &
                            " TB_MEIOS_PAGTO.COD_MEIO_PAGTO=TB_PAGAMENTOS.COD_MEIO_PAGAMENTO " & vbNewLine &
                            " WHERE " & vbNewLine &
                            " TB_DADOS_VENDAS.COD_CLIENTE=@CODCLIENTE AND " & vbNewLine &
                            " TB_VENDAS.STS_VENDA = @STSVENDA AND " & vbNewLine &
                            " TB_MEIOS_PAGTO.FLAG_FATURAVEL = @FLAGFATURAVEL "
        Catch ex As Exception
            Ultima_Compra = String.Empty
        End Try
    End Function

    Public Shared Function Venda_Aberta() As String
        Venda_Aberta = String.Empty
        Try
            Venda_Aberta = " SELECT " & vbNewLine &
                           " TB_DADOS_VENDAS.COD_CLIENTE, " & vbNewLine &
                           " TB_VENDAS.NRO_VENDA " & vbNewLine &
                           " FROM TB_VENDAS " & vbNewLine &
                           " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                           " TB_DADOS_VENDAS.NRO_VENDA=TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                           " TB_DADOS_VENDAS.COD_LOJA=TB_VENDAS.COD_LOJA AND " & vbNewLine &
                           " TB_DADOS_VENDAS.DTA_HRA_VENDA=TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                           " TB_DADOS_VENDAS.STS_VENDA=TB_VENDAS.STS_VENDA AND " & vbNewLine &
                           " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                           " WHERE " & vbNewLine &
                           " TB_DADOS_VENDAS.COD_CLIENTE=@CODCLIENTE AND " & vbNewLine &
                           " TB_VENDAS.STS_VENDA=@STSVENDA"
        Catch ex As Exception
            Venda_Aberta = String.Empty
        End Try
    End Function

    Public Shared Function Atualiza_Cliente() As String
        Atualiza_Cliente = String.Empty
        Try
            Atualiza_Cliente = " UPDATE TB_CLIENTE SET " & vbNewLine &
                               " NOME_FANTASIA=@NOME_FANTASIA, " & vbNewLine &
                               " NOME_LOGRADOURO=@NOME_LOGRADOURO, " & vbNewLine &
                               " MUNICIPIO=@MUNICIPIO, " & vbNewLine &
                               " NRO_CEP=@NRO_CEP, " & vbNewLine &
                               " NRO_FONE=@NRO_FONE, " & vbNewLine &
                               " NRO_DOCUMENTO=@NRO_DOCUMENTO, " & vbNewLine &
                               " COD_TIPO_DOCUMENTO=@COD_TIPO_DOCUMENTO, " & vbNewLine &
                               " UF=@UF, " & vbNewLine &
                               " CNPJ_CPF=@CNPJ_CPF, " & vbNewLine &
                               " NRO_DDD=@NRO_DDD, " & vbNewLine &
                               " NRO_IMOVEL=@NRO_IMOVEL " & vbNewLine &
                               " WHERE " & vbNewLine &
                               " COD_CLIENTE=@COD_CLIENTE"
        Catch ex As Exception
            Atualiza_Cliente = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Only changes an existing row: when no observation has that customer and type, the UPDATE
    ''' affects zero rows and creates nothing, so a caller that needs the row must check the
    ''' affected count.
    ''' </summary>
    Public Shared Function Atualiza_Obs() As String
        Atualiza_Obs = String.Empty
        Try
            Atualiza_Obs = " UPDATE TB_CLI_OBS SET " & vbNewLine &
                           " TEXTO=@TEXTO " & vbNewLine &
                           " WHERE " & vbNewLine &
                           " COD_CLIENTE=@CODCLIENTE AND " & vbNewLine &
                           " COD_TIPO_OBS=@CODTIPOOBS"
        Catch ex As Exception
            Atualiza_Obs = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Reads rather than writes: sums the title values for one related code, state and status as
    ''' VLR_TITULO, giving 0 when nothing matches.
    ''' </summary>
    Public Shared Function Atualiza_Saldo() As String
        Atualiza_Saldo = String.Empty
        Try
            Atualiza_Saldo = " SELECT " & vbNewLine &
                             " ISNULL(SUM(VLR_TITULO),0) AS VLR_TITULO " & vbNewLine &
                             " FROM TB_TITULO_FINANCEIRO " & vbNewLine &
                             " WHERE " & vbNewLine &
                             " COD_RELACIONADO=@CODRELACIONADO AND " & vbNewLine &
                             " COD_ESTADO_TITULO=@CODESTADOTITULO AND " & vbNewLine &
                             " STS_TITULO_FINANCEIRO=@STSTITULOFINANCEIRO"
        Catch ex As Exception
            Atualiza_Saldo = String.Empty
        End Try
    End Function

    Public Shared Function NroTitCliente() As String
        ' The loop counts @NROTIT up from 1 and probes for a title with that number; a hit resets
        ' @NRO to '' and loops again, a miss keeps the candidate and ends the loop. With titles 1,
        ' 2 and 4 it finds 1 and 2, then finds 3 free and returns '3'. A candidate longer than
        ' seven characters, that is 10000000 or more, is replaced by '0000000', which also ends
        ' the loop. Each probe is one query, so the work grows with the run of consecutive used
        ' numbers.
        Dim sSQL As String = " DECLARE @NRO AS VARCHAR(10), @NROTIT VARCHAR(10)
 SELECT @NROTIT = '0', @NRO = ''
 
 WHILE @NRO = ''
 BEGIN
 	SELECT @NROTIT = CONVERT(VARCHAR,(CONVERT(INT, @NROTIT) + 1))
 
 	SELECT @NRO = ISNULL((SELECT TOP 1 
 				             NRO_TITULO_FINANCEIRO
 					          FROM TB_TITULO_FINANCEIRO 
 				             WHERE 
 				             COD_RELACIONADO = @CODRELACIONADO AND 
 				             ISNUMERIC(NRO_TITULO_FINANCEIRO) = 1 AND 
 					          FLG_TITULO_FINANCEIRO ='C' AND 
 					          NRO_TITULO_FINANCEIRO = @NROTIT),'')
    IF @NRO = '' 
    BEGIN 
         SELECT @NRO = @NROTIT 
         IF LEN(@NRO) > 7  
         BEGIN  
              SELECT @NRO = '0000000'  
        END  
    END 
    ELSE 
    BEGIN 
          SELECT @NRO = '' 
    END 
 END
 
 SELECT @NRO AS NRO_TITULO 
"
        Return sSQL
    End Function

    ''' <summary>
    ''' Returns only the start of a statement ending in 'CNPJ_CPF IN ', so the caller must append a
    ''' parenthesized list of values before running it; on its own it is a syntax error. Each
    ''' matching customer yields its identifying, address and registration columns.
    ''' </summary>
    Public Shared Function Cliente_Dbf() As String
        Cliente_Dbf = String.Empty
        Try
            Cliente_Dbf = " SELECT " & vbNewLine &
                          " COD_CLIENTE, " & vbNewLine &
                          " NRO_DOCUMENTO, " & vbNewLine &
                          " RAZAO_SOCIAL, " & vbNewLine &
                          " NOME_LOGRADOURO, " & vbNewLine &
                          " NRO_IMOVEL, " & vbNewLine &
                          " COMPLEMENTO, " & vbNewLine &
                          " NRO_CEP, " & vbNewLine &
                          " BAIRRO, " & vbNewLine &
                          " INSC_ESTADUAL, " & vbNewLine &
                          " CNPJ_CPF " & vbNewLine &
                          " FROM TB_CLIENTE " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " CNPJ_CPF IN "
        Catch ex As Exception
            Cliente_Dbf = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Same letter dispatch as Titulo_Total: case-insensitive through ToUpper, an unknown letter
    ''' gives empty text, and an exception such as a Nothing letter is caught into empty text.
    ''' </summary>
    Public Shared Function Cliente_Venda(ByVal sTipo As String) As String
        Cliente_Venda = String.Empty
        Try
            Select Case sTipo.ToUpper
                Case "A" 'Retorna o Consumidor e Cliente 
                    ' The WHERE tests only TB_VENDAS, so a sale without an 'I' data row still
                    ' returns a row with NULL consumer and customer codes; no row at all means no
                    ' sale with that number in that store.
                    Cliente_Venda = " SELECT " & vbNewLine &
                                    " TB_DADOS_VENDAS.COD_CONSUMIDOR, " & vbNewLine &
                                    " TB_DADOS_VENDAS.COD_CLIENTE " & vbNewLine &
                                    " FROM TB_VENDAS " & vbNewLine &
                                    " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                                    " TB_DADOS_VENDAS.NRO_VENDA=TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                                    " TB_DADOS_VENDAS.COD_LOJA=TB_VENDAS.COD_LOJA AND " & vbNewLine &
                                    " TB_DADOS_VENDAS.DTA_HRA_VENDA=TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                                    " TB_DADOS_VENDAS.STS_VENDA=TB_VENDAS.STS_VENDA AND " & vbNewLine &
                                    " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                                    " WHERE " & vbNewLine &
                                    " TB_VENDAS.NRO_VENDA=@NROVENDA AND " & vbNewLine &
                                    " TB_VENDAS.COD_LOJA=@CODLOJA"
                Case "B" 'Retorna as vendas abertas
                    ' SELECT * over the join returns every column of both tables, so the join key
                    ' names NRO_VENDA, COD_LOJA, DTA_HRA_VENDA and STS_VENDA appear twice. The
                    ' status parameter is named @STATUSVENDA here, not @STSVENDA.
                    Cliente_Venda = " SELECT " & vbNewLine &
                                    " * " & vbNewLine &
                                    " FROM TB_VENDAS " & vbNewLine &
                                    " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                                    " TB_DADOS_VENDAS.NRO_VENDA=TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                                    " TB_DADOS_VENDAS.COD_LOJA=TB_VENDAS.COD_LOJA AND " & vbNewLine &
                                    " TB_DADOS_VENDAS.DTA_HRA_VENDA=TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                                    " TB_DADOS_VENDAS.STS_VENDA=TB_VENDAS.STS_VENDA AND " & vbNewLine &
                                    " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                                    " WHERE " & vbNewLine &
                                    " TB_DADOS_VENDAS.COD_CLIENTE=@CODCLIENTE AND " & vbNewLine &
                                    " TB_VENDAS.STS_VENDA=@STATUSVENDA"
                Case "C" 'Retorna o valor venda
                    ' Returns VLR_VENDA only when the sale's 'I' data row belongs to that
                    ' customer; the store is not constrained, so the same sale number in several
                    ' stores can give several rows.
                    Cliente_Venda = " SELECT " & vbNewLine &
                                    " TB_VENDAS.VLR_VENDA " & vbNewLine &
                                    " FROM TB_VENDAS " & vbNewLine &
                                    " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                                    " TB_DADOS_VENDAS.NRO_VENDA=TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                                    " TB_DADOS_VENDAS.COD_LOJA=TB_VENDAS.COD_LOJA AND " & vbNewLine &
                                    " TB_DADOS_VENDAS.DTA_HRA_VENDA=TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                                    " TB_DADOS_VENDAS.STS_VENDA=TB_VENDAS.STS_VENDA AND " & vbNewLine &
                                    " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                                    " WHERE " & vbNewLine &
                                    " TB_DADOS_VENDAS.COD_CLIENTE=@CODCLIENTE AND " & vbNewLine &
                                    " TB_VENDAS.NRO_VENDA=@NROVENDA"
            End Select
        Catch ex As Exception
            Cliente_Venda = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the text of one observation type for the customer, skipping a NULL TEXTO, so an
    ''' empty result covers both a missing row and a NULL text; it applies the same filter as
    ''' Cliente_Obs case B with only the text column.
    ''' </summary>
    Public Shared Function Check_Obs() As String
        Check_Obs = String.Empty
        Try
            Check_Obs = " SELECT " & vbNewLine &
                        " TEXTO " & vbNewLine &
                        " FROM TB_CLI_OBS " & vbNewLine &
                        " WHERE " & vbNewLine &
                        " COD_CLIENTE=@CODCLIENTE AND " & vbNewLine &
                        " COD_TIPO_OBS=@CODTIPOOBS AND " & vbNewLine &
                        " TEXTO IS NOT NULL "
        Catch ex As Exception
            Check_Obs = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' The comma-separated FROM with the type match in the WHERE acts as an inner join: addresses
    ''' whose type code has no row in TB_TIPO_ENDERECO are left out, and SELECT * repeats
    ''' COD_TIPO_ENDERECO from both tables.
    ''' </summary>
    Public Shared Function Cliente_Endereco() As String
        Cliente_Endereco = String.Empty
        Try
            Cliente_Endereco = "SELECT " & vbNewLine &
                               " * " & vbNewLine &
                               " FROM TB_ENDERECOS, TB_TIPO_ENDERECO " & vbNewLine &
                               " WHERE " & vbNewLine &
                               " TB_ENDERECOS.COD_CLIENTE=@CODCLIENTE AND " & vbNewLine &
                               " TB_ENDERECOS.COD_TIPO_ENDERECO=TB_TIPO_ENDERECO.COD_TIPO_ENDERECO"
        Catch ex As Exception
            Cliente_Endereco = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Letter dispatch as in the other methods: case-insensitive, with empty text for an unknown
    ''' letter or a caught exception.
    ''' </summary>
    Public Shared Function Cliente_Obs(ByVal stipo As String) As String
        Cliente_Obs = String.Empty
        Try
            Select Case stipo.ToUpper
                Case "A" 'Retorna todos os literais 
                    ' Every observation row of the customer, including rows whose TEXTO is NULL.
                    Cliente_Obs = "SELECT " & vbNewLine &
                                  " * " & vbNewLine &
                                  " FROM TB_CLI_OBS " & vbNewLine &
                                  " WHERE " & vbNewLine &
                                  " COD_CLIENTE=@CODCLIENTE"
                Case "B" 'Retorna um literal do cliente
                    ' At most the rows of one observation type, and only those with a non-NULL
                    ' TEXTO.
                    Cliente_Obs = " SELECT " & vbNewLine &
                                  " COD_CLIENTE , " & vbNewLine &
                                  " COD_TIPO_OBS, " & vbNewLine &
                                  " TEXTO " & vbNewLine &
                                  " FROM TB_CLI_OBS " & vbNewLine &
                                  " WHERE " & vbNewLine &
                                  " COD_CLIENTE=@CODCLIENTE AND " & vbNewLine &
                                  " COD_TIPO_OBS=@CODTIPOOBS AND " & vbNewLine &
                                  " TEXTO IS NOT NULL "
                Case "C" 'Retorna um literal do cliente
                    ' Every observation of the customer paired with its type row; as an implicit
                    ' inner join it drops observations whose type code has no match, and
                    ' COD_TIPO_OBS appears twice.
                    Cliente_Obs = "SELECT " & vbNewLine &
                                  " * " & vbNewLine &
                                  " FROM TB_CLI_OBS, TB_TIPO_OBS " & vbNewLine &
                                  " WHERE " & vbNewLine &
                                  " TB_CLI_OBS.COD_CLIENTE=@CODCLIENTE AND " & vbNewLine &
                                  " TB_CLI_OBS.COD_TIPO_OBS=TB_TIPO_OBS.COD_TIPO_OBS"
            End Select
        Catch ex As Exception
            Cliente_Obs = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists the customer's sold items with NULL quantities and amounts replaced by 0, so callers
    ''' can do arithmetic without null checks. Unlike Produto_Venda, the join does not match on
    ''' status, so an item pairs with the sale's 'I' data rows in any status, and with no ORDER BY
    ''' the row order is left to the server.
    ''' </summary>
    Public Shared Function Cliente_Produto() As String
        Cliente_Produto = String.Empty
        Try
            Cliente_Produto = " SELECT " & vbNewLine &
                              " DTA_MOVIMENTACAO, " & vbNewLine &
                              " DSC_PRODUTO, " & vbNewLine &
                              " ISNULL(QTD_PEDIDO,0) AS QTD_PEDIDO, " & vbNewLine &
                              " ISNULL(VLR_ITEM,0) AS VLR_ITEM, " & vbNewLine &
                              " ISNULL(VLR_DESC_CAIXA,0) AS VLR_DESC_CAIXA, " & vbNewLine &
                              " ISNULL(VLR_DESC_1,0) AS VLR_DESC_1, " & vbNewLine &
                              " ISNULL(VLR_DESC_2,0) AS VLR_DESC_2, " & vbNewLine &
                              " ISNULL(VLR_DESC_3,0) AS VLR_DESC_3, " & vbNewLine &
                              " ISNULL(VLR_IPI,0) AS VLR_IPI, " & vbNewLine &
                              " NRO_MOVIMENTACAO, " & vbNewLine &
                              " COD_VENDEDOR, " & vbNewLine &
                              " STS_ITEM_MOVIMENTACAO, " & vbNewLine &
                              " ISNULL(VLR_DESC_TOTAL,0) AS VLR_DESC_TOTAL, " & vbNewLine &
                              " ISNULL(VLR_LIQUIDO,0) AS VLR_LIQUIDO " & vbNewLine &
                              " FROM TB_ITENS_MOVIMENTACAO " & vbNewLine &
                              " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                              " TB_DADOS_VENDAS.NRO_VENDA=TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbNewLine &
                              " TB_DADOS_VENDAS.COD_LOJA=TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & vbNewLine &
                              " TB_DADOS_VENDAS.DTA_HRA_VENDA=TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbNewLine &
                              " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                              " WHERE " & vbNewLine &
                              " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine &
                              " TB_DADOS_VENDAS.COD_CLIENTE=@CODCLIENTE "

        Catch ex As Exception
            Cliente_Produto = String.Empty
        End Try
    End Function

End Class
