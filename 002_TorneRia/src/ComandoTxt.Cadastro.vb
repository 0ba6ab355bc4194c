' Builds the SQL text that the rest of the program runs for customers, consumers, contacts,
' blocked product lines, promotions, financial titles and sale settlement. Every function is
' Shared and keeps no state; it only returns a string, and most of them return String.Empty when
' the type letter is not recognised or an exception is raised. Some statements use @ placeholders
' that the caller must bind before running them. Others write the argument values straight into
' the text as quoted literals, with each single quote doubled so the value stays inside its
' literal. A few functions return an open fragment that the caller must finish, such as an open IN
' list or a SELECT with no WHERE.
Imports Auxiliares.Util
Imports Conexao.SQL

Partial Public Class ComandoTxt
    ''' <summary>
    ''' Picks one of three title/sale queries by the letter in stipo, compared in upper case so "a"
    ''' and "A" give the same text. If stipo is Nothing, ToUpper throws, and the Catch turns that
    ''' into String.Empty.
    ''' </summary>
    Public Shared Function Pega_Venda_Titulo(ByVal stipo As String) As String

        Dim Str As String

        Try

            Select Case stipo.ToUpper
                ' Finds the financial title number that was generated from the title in @TITULO
                ' for the customer in @CODCLI; both parameters must be bound by the caller.
                Case "A"
                    Str = " SELECT " & vbNewLine &
                          " NRO_TITULO_FINANCEIRO " & vbNewLine &
                          " FROM TB_TITULO_FINANCEIRO " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " NRO_TITULO_GERADO = @TITULO AND " & vbNewLine &
                          " COD_RELACIONADO = @CODCLI "
                ' Sums the payments matched to each sale of the listed titles. The LEFT JOIN keeps
                ' sales that have no payment, and ISNULL counts them as 0. The text ends with "IN
                ' ( ", so it is only valid SQL once the caller appends the title values and a
                ' closing parenthesis.
                Case "B"
                    Str = " SELECT " & vbNewLine &
                          " TB_TITULO_VENDA.COD_LOJA , " & vbNewLine &
                          " SUM(ISNULL(TB_PAGAMENTOS.VLR_PAGAMENTO,0)) AS VLR_PAGAMENTO, " & vbNewLine &
                          " ISNULL(COUNT (*),0) AS QTD " & vbNewLine &
                          " FROM TB_TITULO_VENDA " & vbNewLine &
                          " LEFT OUTER JOIN TB_PAGAMENTOS ON " & vbNewLine &
                          "TB_TITULO_VENDA.COD_LOJA = TB_PAGAMENTOS.COD_LOJA AND " & vbNewLine &
                          "TB_TITULO_VENDA.NRO_VENDA = TB_PAGAMENTOS.NRO_PAGAMENTO AND " & vbNewLine &
                          "TB_TITULO_VENDA.DTA_HRA_VENDA = TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO AND " & vbNewLine &
                          "TB_TITULO_VENDA.COD_CLIENTE = TB_PAGAMENTOS.COD_CLIENTE AND " & vbNewLine &
                          "TB_TITULO_VENDA.COD_CONSUMIDOR = TB_PAGAMENTOS.COD_CONSUMIDOR " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " TB_TITULO_VENDA.NRO_TITULO IN ( "
                ' Returns the key columns (sale number, date/time, store, customer, consumer) of
                ' the sales tied to a list of titles. Like case B, it ends with an open IN list
                ' for the caller to complete.
                Case "C"
                    Str = " SELECT " & vbNewLine &
                          " NRO_VENDA, " & vbNewLine &
                          " DTA_HRA_VENDA, " & vbNewLine &
                          " COD_LOJA , " & vbNewLine &
                          " COD_CLIENTE, " & vbNewLine &
                          " COD_CONSUMIDOR " & vbNewLine &
                          " FROM TB_TITULO_VENDA " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " NRO_TITULO IN ( "
                Case Else
                    Str = String.Empty
            End Select

        Catch ex As Exception
            Str = String.Empty
        End Try

        Return Str

    End Function

    ''' <summary>
    ''' Returns a credit-limit query chosen by sTipo, compared in upper case. Both variants return
    ''' the holder's own limit next to TOTAL, which is the sum of limits in TB_CONSUMIDOR_SEC. SUM
    ''' yields NULL when no rows match, so TOTAL can come back NULL and callers must allow for that.
    ''' </summary>
    Public Shared Function Retorna_Saldo(ByVal sTipo As String) As String

        Dim Str As String

        Try

            Select Case sTipo.ToUpper
                Case "A"

                    ' Customer level: returns the customer's VLR_LIMITE_CREDITO and the sum of the
                    ' limits of all its TB_CONSUMIDOR_SEC rows. For example, a limit of 1000 with
                    ' consumers at 200 and 300 gives TOTAL 500.
                    Str = " SELECT " & vbNewLine &
                          " TC.VLR_LIMITE_CREDITO , " & vbNewLine &
                          "(SELECT " & vbNewLine &
                          " SUM(VLR_LIMITE) " & vbNewLine &
                          " FROM TB_CONSUMIDOR_SEC " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " COD_CLIENTE = TC.COD_CLIENTE) AS TOTAL " & vbNewLine &
                          " FROM TB_CLIENTE TC " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " TC.COD_CLIENTE = @CODCLI"
                ' Dependent level: returns the limit of the row matched by @CODCLI and @CODDEP.
                ' TOTAL adds the limits of the other consumers whose COD_CONSUMIDOR_RELAC points
                ' at this row's consumer. Rows where COD_CONSUMIDOR equals COD_CONSUMIDOR_RELAC
                ' are left out, so the consumer is not counted against itself.
                Case "B"
                    Str = " SELECT " & vbNewLine &
                          " TC.VLR_LIMITE , " & vbNewLine &
                          " (SELECT " & vbNewLine &
                          " SUM(VLR_LIMITE) " & vbNewLine &
                          " FROM TB_CONSUMIDOR_SEC " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " COD_CLIENTE = TC.COD_CLIENTE AND " & vbNewLine &
                          " COD_CONSUMIDOR_RELAC = TC.COD_CONSUMIDOR AND " & vbNewLine &
                          " COD_CONSUMIDOR <> COD_CONSUMIDOR_RELAC ) AS TOTAL " & vbNewLine &
                          " FROM TB_CONSUMIDOR_SEC TC " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " TC.COD_CLIENTE = @CODCLI AND " & vbNewLine &
                          " TC.COD_DEPENDENTE = @CODDEP "
                Case Else
                    Str = String.Empty

            End Select

        Catch ex As Exception
            Str = String.Empty
        End Try

        Return Str

    End Function

    ''' <summary>
    ''' Builds settlement statements with the values written in as literals, not as parameters. Each
    ''' value passes through Replace so that, for example, O'Neil becomes O''Neil inside the quotes.
    ''' Only the arguments a branch uses matter; the others may be anything.
    ''' </summary>
    Public Shared Function Atualiza_Venda_Itens(ByVal sTipo As String, ByVal sCodCliente As String, ByVal sConsumidor As String, _
                                                ByVal sNroTitulo As String, ByVal sDtGeracao As String, ByVal sDtPagamento As String, _
                                                ByVal sNroVenda As String, ByVal sDtHraVenda As String, ByVal sUser As String, _
                                                ByVal sCodLoja As String) As String
        Dim str As String

        Try

            Select Case sTipo.ToUpper
                ' Marks one financial title as 'Q' and stamps the payment date and the user in the
                ' note. The title is identified by customer, title number and generation date, and
                ' all three must match the stored values exactly as text.
                Case "A"
                    str = " UPDATE TB_TITULO_FINANCEIRO SET " & vbNewLine &
                          " STS_TITULO_FINANCEIRO ='Q', " & vbNewLine &
                          " DTA_PAGAMENTO='" & Replace(sDtPagamento, "'", "''") & "', " & vbNewLine &
                          " DSC_OBSERVACAO= 'Função f11 usuário " & Replace(sUser, "'", "''") & "' " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " COD_RELACIONADO='" & Replace(sCodCliente, "'", "''") & "' AND " & vbNewLine &
                          " NRO_TITULO_FINANCEIRO='" & Replace(sNroTitulo, "'", "''") & "' AND " & vbNewLine &
                          " DTA_TITULO_FINANCEIRO='" & Replace(sDtGeracao, "'", "''") & "'" & vbNewLine

                ' Chains three UPDATEs into one batch that mark the sale 'Q' in TB_VENDAS, in its
                ' items and in TB_DADOS_VENDAS. All three use the same sale number, store and
                ' date/time. In TB_ITENS_MOVIMENTACAO only rows with FLG_MOVIMENTACAO 'V' are
                ' touched, and the sale number and date are matched against the movement columns
                ' there.
                Case "B"
                    str = " UPDATE TB_VENDAS SET " & vbNewLine &
                          " STS_VENDA= 'Q' " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " NRO_VENDA= '" & Replace(sNroVenda, "'", "''") & "' AND " & vbNewLine &
                          " COD_LOJA= '" & Replace(sCodLoja, "'", "''") & "' AND " & vbNewLine &
                          " DTA_HRA_VENDA = '" & Replace(sDtHraVenda, "'", "''") & "' " & vbNewLine

                    str += " UPDATE TB_ITENS_MOVIMENTACAO SET " & vbNewLine &
                           " STS_ITEM_MOVIMENTACAO= 'Q' " & vbNewLine &
                           " WHERE " & vbNewLine &
                           " FLG_MOVIMENTACAO = 'V' AND " & vbNewLine &
                           " NRO_MOVIMENTACAO= '" & Replace(sNroVenda, "'", "''") & "' AND " & vbNewLine &
                           " COD_LOJA= '" & Replace(sCodLoja, "'", "''") & "' AND " & vbNewLine &
                           " DTA_MOVIMENTACAO = '" & Replace(sDtHraVenda, "'", "''") & "' " & vbNewLine

                    str += " UPDATE TB_DADOS_VENDAS SET " & vbNewLine &
                           " STS_VENDA= 'Q' " & vbNewLine &
                           " WHERE " & vbNewLine &
                           " NRO_VENDA= '" & Replace(sNroVenda, "'", "''") & "' AND " & vbNewLine &
                           " COD_LOJA= '" & Replace(sCodLoja, "'", "''") & "' AND " & vbNewLine &
                           " DTA_HRA_VENDA = '" & Replace(sDtHraVenda, "'", "''") & "' " & vbNewLine


                    ' Jumps to the Return at Final1, which is the same place the Select would
                    ' reach anyway, so the result is the three-statement batch built above.
                    GoTo Final1
                Case Else
                    str = String.Empty
            End Select

        Catch ex As Exception
            str = String.Empty
        End Try

Final1:
        Return str

    End Function

    ''' <summary>
    ''' Returns the title query joined to the customer address data and customer type. The text has
    ''' no WHERE and no ORDER BY, so the caller appends any filter. The LEFT JOINs keep titles whose
    ''' customer or type row is missing, with those columns NULL. Money columns default to 0 through
    ''' ISNULL.
    ''' </summary>
    Public Shared Function Boleto_Titulo() As String

        Dim Str As String

        Try

            Str = "SELECT " & vbNewLine &
                  " TB_TITULO_FINANCEIRO.COD_RELACIONADO, " & vbNewLine &
                  " TB_TITULO_FINANCEIRO.NRO_TITULO_FINANCEIRO, " & vbNewLine &
                  " TB_TITULO_FINANCEIRO.DTA_VENCIMENTO, " & vbNewLine &
                  " TB_TITULO_FINANCEIRO.DTA_TITULO_FINANCEIRO, " & vbNewLine &
                  " TB_TITULO_FINANCEIRO.STS_TITULO_FINANCEIRO, " & vbNewLine &
                  " ISNULL(TB_TITULO_FINANCEIRO.VLR_TITULO,0) AS VALOR_TOTAL, " & vbNewLine &
                  " ISNULL(TB_TITULO_FINANCEIRO.VLR_DESCONTO,0) AS VALOR_DESCONTO, " & vbNewLine &
                  " ISNULL(TB_TITULO_FINANCEIRO.VLR_PAGAMENTO,0) AS VALOR_PAGAMENTO, " & vbNewLine &
                  " TB_CLIENTE.NOME_FANTASIA, " & vbNewLine &
                  " TB_TIPO_CLIENTE.DSC_TIPO_CLIENTE, " & vbNewLine &
                  " ISNULL(TB_CLIENTE.NRO_IMOVEL,0) AS NRO_IMOVEL, " & vbNewLine &
                  " TB_CLIENTE.NOME_LOGRADOURO, " & vbNewLine &
                  " TB_CLIENTE.BAIRRO, " & vbNewLine &
                  " TB_CLIENTE.MUNICIPIO, " & vbNewLine &
                  " ISNULL(TB_CLIENTE.NRO_CEP,00000000) AS NRO_CEP, " & vbNewLine &
                  " TB_CLIENTE.COMPLEMENTO, " & vbNewLine &
                  " TB_CLIENTE.RAZAO_SOCIAL, " & vbNewLine &
                  " TB_CLIENTE.CNPJ_CPF, " & vbNewLine &
                  " TB_CLIENTE.COD_TIPO_CLIENTE " & vbNewLine &
                  " FROM TB_TITULO_FINANCEIRO " & vbNewLine &
                  " LEFT OUTER JOIN TB_CLIENTE ON " & vbNewLine &
                  " TB_CLIENTE.COD_CLIENTE = TB_TITULO_FINANCEIRO.COD_RELACIONADO " & vbNewLine &
                  " LEFT OUTER JOIN TB_TIPO_CLIENTE ON " & vbNewLine &
                  " TB_CLIENTE.COD_TIPO_CLIENTE = TB_TIPO_CLIENTE.COD_TIPO_CLIENTE "

        Catch ex As Exception
            Str = String.Empty
        End Try

        Return Str

    End Function

    ''' <summary>
    ''' Builds an upsert for one blocked product line, keyed by store, customer and line. If no row
    ''' exists it inserts one; otherwise it updates the status and the user. Both paths stamp
    ''' DTA_ULT_ALTERACAO with the server's GETDATE(), not a client-side date. All values are quoted
    ''' literals with doubled single quotes.
    ''' </summary>
    Public Shared Function Inserir_Linha_Bloueada(ByVal sCodloja As String, ByVal sCodCliente As String, ByVal sCodLinha As String, ByVal sdtalteraca As String, ByVal sStatus As String, ByVal sCodUsuario As String) As String

        Dim Str As String

        Try


            Str = " IF NOT EXISTS(SELECT STS_LINHA_BLOQUEADA FROM TB_LINHA_BLOQUEADA  " & vbNewLine &
                  " 									   WHERE  " & vbNewLine &
                  " 									   COD_LOJA = '" + Replace(sCodloja, "'", "''") + "' AND  " & vbNewLine &
                  " 									   COD_CLIENTE = '" + Replace(sCodCliente, "'", "''") + "' AND  " & vbNewLine &
                  " 									   COD_LINHA_PRODUTO = '" + Replace(sCodLinha, "'", "''") + "') " & vbNewLine &
                  " BEGIN " & vbNewLine &
                  " 		INSERT INTO TB_LINHA_BLOQUEADA( " & vbNewLine &
                  " 					COD_CLIENTE, " & vbNewLine &
                  " 					COD_LINHA_PRODUTO, " & vbNewLine &
                  " 					COD_LOJA, " & vbNewLine &
                  " 					STS_LINHA_BLOQUEADA, " & vbNewLine &
                  " 					DTA_ULT_ALTERACAO, " & vbNewLine &
                  " 					COD_USUARIO_SISTEMA) " & vbNewLine &
                  " 					VALUES( " & vbNewLine &
                  " 					'" + Replace(sCodCliente, "'", "''") + "', " & vbNewLine &
                  " 					'" + Replace(sCodLinha, "'", "''") + "', " & vbNewLine &
                  " 					'" + Replace(sCodloja, "'", "''") + "', " & vbNewLine &
                  " 					'" + Replace(sStatus, "'", "''") + "', " & vbNewLine &
                  " 					GETDATE(), " & vbNewLine &
                  " 					'" + Replace(sCodUsuario, "'", "''") + "') " & vbNewLine &
                  " 					 " & vbNewLine &
                  " END " & vbNewLine &
                  " ELSE " & vbNewLine &
                  " BEGIN " & vbNewLine &
                  " 		UPDATE TB_LINHA_BLOQUEADA SET " & vbNewLine &
                  " 			   STS_LINHA_BLOQUEADA = '" + Replace(sStatus, "'", "''") + "', " & vbNewLine &
                  " 			   DTA_ULT_ALTERACAO = GETDATE(), " & vbNewLine &
                  " 			   COD_USUARIO_SISTEMA = '" + Replace(sCodUsuario, "'", "''") + "' " & vbNewLine &
                  " 					WHERE " & vbNewLine &
                  " 			   COD_CLIENTE = '" + Replace(sCodCliente, "'", "''") + "' AND " & vbNewLine &
                  " 			   COD_LINHA_PRODUTO = '" + Replace(sCodLinha, "'", "''") + "' AND " & vbNewLine &
                  " 			   COD_LOJA = '" + Replace(sCodloja, "'", "''") + "' " & vbNewLine &
                  " END " & vbNewLine

        Catch ex As Exception
            Str = String.Empty
        End Try

        Return Str

    End Function

    Public Shared Function Linha_Bloqueada() As String

        Dim Str As String
        Try

            Str = " SELECT  " & vbNewLine &
                  " COD_LINHA_PRODUTO, " & vbNewLine &
                  " DSC_LINHA_PRODUTO, " & vbNewLine &
                  " ISNULL((SELECT STS_LINHA_BLOQUEADA FROM TB_LINHA_BLOQUEADA  " & vbNewLine &
                  " 				   WHERE  " & vbNewLine &
                  " 				   COD_LINHA_PRODUTO = TB_LINHA_PRODUTO.COD_LINHA_PRODUTO AND  " & vbNewLine &
                  " 				   COD_CLIENTE = @CODCLIENTE AND  " & vbNewLine &
                  " 				   COD_LOJA = @CODLOJA),'E') AS BLOQUEIO  " & vbNewLine &
                  " FROM TB_LINHA_PRODUTO " & vbNewLine &
                  " ORDER BY DSC_LINHA_PRODUTO " & vbNewLine

        Catch ex As Exception
            Str = String.Empty
        End Try

        Return Str
    End Function

    Public Shared Function Ativa_Inativa() As String

        Dim Str As String

        Try

            Str = " UPDATE TB_CLIENTE SET " & vbNewLine &
                  " STATUS_CLIENTE = @STATUS" & vbNewLine &
                  " WHERE " & vbNewLine &
                  " COD_CLIENTE = @CODCLIENTE "

        Catch ex As Exception
            Str = String.Empty
        End Try

        Return Str

    End Function

    ''' <summary>
    ''' Chooses a customer-maintenance statement by sTipo, compared in upper case; an unknown letter
    ''' gives String.Empty. All variants use @ parameters, so the caller must supply every
    ''' placeholder named in the chosen text.
    ''' </summary>
    Public Shared Function Atualizar_Cliente(ByVal sTipo As String) As String
        Dim str As String

        Try

            Select Case sTipo.ToUpper
                ' Sets the block flag on every secondary consumer of the customer at once and
                ' stamps the change date.
                Case "A"
                    str = " UPDATE TB_CONSUMIDOR_SEC SET " & vbNewLine &
                          " FLAG_BLOQUEIO = @BLOQ, DTA_ULT_ALTERACAO=GETDATE() " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " COD_CLIENTE = @CODCLI "
                ' Same as A but for a single consumer, identified by customer, dependent and
                ' consumer codes together.
                Case "B"
                    str = " UPDATE TB_CONSUMIDOR_SEC SET " & vbNewLine &
                          " FLAG_BLOQUEIO = @BLOQ, DTA_ULT_ALTERACAO=GETDATE()" & vbNewLine &
                          " WHERE " & vbNewLine &
                          " COD_CLIENTE = @CODCLI AND " & vbNewLine &
                          " COD_DEPENDENTE = @CODDEP AND " & vbNewLine &
                          " COD_CONSUMIDOR = @CODCON "
                ' Sets FLAG_LIMITE for all of the customer's secondary consumers.
                Case "C"
                    str = " UPDATE TB_CONSUMIDOR_SEC SET " & vbNewLine &
                          " FLAG_LIMITE = @FLIMITE, DTA_ULT_ALTERACAO=GETDATE()" & vbNewLine &
                          " WHERE " & vbNewLine &
                          " COD_CLIENTE = @CODCLI "

                ' Full rewrite of the customer record: every listed column is overwritten, so the
                ' caller must bind all placeholders with current values, including unchanged ones.
                ' DTA_ALTERACAO is set by the server.
                Case "D"
                    str = " UPDATE TB_CLIENTE SET " & vbNewLine &
                            " RAZAO_SOCIAL = @NOMERAZAO, " & vbNewLine &
                            " CNPJ_CPF = @CNPJCPF, " & vbNewLine &
                            " NOME_FANTASIA =@NOMEFANTASIA, " & vbNewLine &
                            " NRO_CEP = @CEP, " & vbNewLine &
                            " NOME_LOGRADOURO = @ENDERECO, " & vbNewLine &
                            " NRO_IMOVEL = @NUMERO, " & vbNewLine &
                            " COMPLEMENTO = @COMPL, " & vbNewLine &
                            " BAIRRO = @BAIR, " & vbNewLine &
                            " MUNICIPIO = @MUN, " & vbNewLine &
                            " UF = @ESTADO, " & vbNewLine &
                            " PAIS = @PA, " & vbNewLine &
                            " INSC_ESTADUAL = @ESTADUAL, " & vbNewLine &
                            " COD_TIPO_DOCUMENTO = @TIPODOCUMENTO, " & vbNewLine &
                            " NRO_DOCUMENTO = @DOCUMENTO, " & vbNewLine &
                            " COD_GRUPO = @GRUPO, " & vbNewLine &
                            " COD_SETOR = @SETOR, " & vbNewLine &
                            " COD_TIPO_CLIENTE = @TIPOCLIENTE, " & vbNewLine &
                            " STATUS_CLIENTE = @STATUS, " & vbNewLine &
                            " DTA_VENCIMENTO = @VENCIMENTO, " & vbNewLine &
                            " DIAS_CARENCIA = @CARENCIA, " & vbNewLine &
                            " PERCT_FATURA = @FATURA, " & vbNewLine &
                            " DESCONTO = @DESC, " & vbNewLine &
                            " COD_TIPO_DESCONTO = @TIPODESCONTO, " & vbNewLine &
                            " COD_LIMITADOR_DESCONTO = @TESTE, " & vbNewLine &
                            " COD_PROMOCAO = @PROMO, " & vbNewLine &
                            " COD_SOBREPOSICAO_DESCONTO = @SOBREPOSICAODESCONTO, " & vbNewLine &
                            " JUROS_DIA = @JUROS, " & vbNewLine &
                            " ENCARGOS = @ENC, " & vbNewLine &
                            " FLAG_LIMITE_CREDITO = @LIMITECREDITO, " & vbNewLine &
                            " VLR_LIMITE_CREDITO = @VLRLIMITE, " & vbNewLine &
                            " FLAG_VALOR_CORRIGIDO = @VALORCORRIGIDO, " & vbNewLine &
                            " FLAG_DEBITO_CUPOM = @DEBITOCUPOM, " & vbNewLine &
                            " DIAS_BACKUP = @BACKUP, " & vbNewLine &
                            " COD_RESPONSAVEL = @RESPONSAVEL, " & vbNewLine &
                            " COMISSAO_VENDA = @COMISSAOVENDA, " & vbNewLine &
                            " COMISSAO_ENTREGA = @COMISSAOENTREGA, " & vbNewLine &
                            " FLAG_TICKET_SIMPLIFICADO = @TICKETSIMPLIFICADO, " & vbNewLine &
                            " SENHA = @SEN, " & vbNewLine &
                            " NRO_FONE = @FONE, " & vbNewLine &
                            " NRO_FAX = @FAX, " & vbNewLine &
                            " NRO_CELULAR = @CELULAR, " & vbNewLine &
                            " NRO_DDD = @DDD, " & vbNewLine &
                            " DTA_NASCIMENTO = @NASC, " & vbNewLine &
                            " FLAG_FIXA_PROMOCAO = @FIXA, " & vbNewLine &
                            " FLAG_MILHAGEM = @MILHAGEN, " & vbNewLine &
                            " FLAG_SEXO = @SEXO, " & vbNewLine &
                            " COD_EXTERNO = @EXTERNO, " & vbNewLine &
                            " COD_LOJA = @CODLOJA, " & vbNewLine &
                            " COD_USER = @CODUSER, " & vbNewLine &
                            " DTA_ALTERACAO = GETDATE(), " & vbNewLine &
                            " FLG_PBM = @FLGPBM, " & vbNewLine &
                            " COD_FABRICANTE = @CODFABRICANTE, " & vbNewLine &
                            " COD_PBM = @CODPBM, " & vbNewLine &
                            " COD_SUFRAMA = @CODSUFRAMA, " & vbNewLine &
                            " COD_CONDICAO_CLIENTE = @CODCONDICAOCLIENTE, " & vbNewLine &
                            " COD_RISCO_CLIENTE = @CODRISCOCLIENTE, " & vbNewLine &
                            " FLAG_INDIEDEST = @FLAGINDIEDEST " & vbNewLine &
                            " WHERE " & vbNewLine &
                            " COD_CLIENTE = @CODCLIENTE "

                ' Updates every contact of the customer with the same name, description and type,
                ' because only COD_CLIENTE filters the rows.
                Case "E"
                    str = " UPDATE TB_CONTATO SET " & vbNewLine &
                          " NOME_CONTATO = @NOMECONT, " & vbNewLine &
                          " DSC_CONTATO = @DESCRICAO, " & vbNewLine &
                          " COD_TIPO_CONTATO = @TPCONTATO, DTA_ULT_ALTERACAO=GETDATE()  " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " COD_CLIENTE = @CODCLIENTE "

                ' Deletes all contacts of the customer; case G removes only those of one contact
                ' type.
                Case "F"
                    str = " DELETE FROM TB_CONTATO " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " COD_CLIENTE = @CODCLI "

                Case "G"
                    str = " DELETE FROM TB_CONTATO " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " COD_CLIENTE = @CODCLI AND " & vbNewLine &
                          " COD_TIPO_CONTATO = @TPCONT"
                Case Else
                    str = String.Empty
            End Select

        Catch ex As Exception
            str = String.Empty
        End Try

Final1:
        Return str
    End Function

    ''' <summary>
    ''' Only "D" is handled; any other letter returns String.Empty. The two UPDATEs run as one
    ''' batch: the first sets the mileage flag on the main consumer, the second only refreshes
    ''' DTA_ULT_ALTERACAO on the customer's secondary consumers.
    ''' </summary>
    Public Shared Function Atualiza_Milhagem(ByVal sTipo As String) As String
        Dim str As String

        Try

            Select Case sTipo.ToUpper
                Case "D"
                    str = " UPDATE TB_CONSUMIDOR_PRINC SET " & vbNewLine &
                          " FLAG_MILHAGEM = @STATUS " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " COD_CLIENTE = @CODCLI "

                    str += " UPDATE TB_CONSUMIDOR_SEC SET " & vbNewLine &
                           "DTA_ULT_ALTERACAO=GETDATE()  " & vbNewLine &
                           " WHERE " & vbNewLine &
                           " COD_CLIENTE = @CODCLI "
                Case Else
                    str = String.Empty
            End Select

        Catch ex As Exception
            str = String.Empty
        End Try

        Return str
    End Function

    Public Shared Function Atualiza_Promocao() As String

        Dim Str As String

        Try

            Str = " UPDATE TB_PROMOCAO SET " & vbNewLine &
                  " DSC_PROMOCAO = @DSCPROMOCAO " & vbNewLine &
                  " WHERE " & vbNewLine &
                  " COD_PROMOCAO = @CODPROMOCAO"

        Catch ex As Exception
            Str = String.Empty
        End Try

        Return Str

    End Function

    ''' <summary>
    ''' Links a supplier to a customer. There is no Try here, so any exception reaches the caller.
    ''' </summary>
    Public Shared Function CadastraFornecedor(ByVal sCodCli As String, ByVal sCodFor As String) As String

        Dim Str As String

        ' An empty supplier code, or Nothing, which VB compares equal to "", is written as
        ' unquoted NULL so the column is cleared. Any other code becomes a quoted literal.
        If sCodFor = "" Then
            sCodFor = "NULL"
        Else
            sCodFor = "'" & Replace(sCodFor, "'", "''") & "'"
        End If

        ' The IF EXISTS guard means the batch changes nothing when the customer code is not in
        ' TB_CLIENTE; no row is inserted in that case.
        Str = " IF EXISTS(SELECT COD_CLIENTE FROM TB_CLIENTE WHERE COD_CLIENTE = '" & Replace(sCodCli, "'", "''") & "') " & vbNewLine &
              " BEGIN " & vbNewLine &
              "           UPDATE TB_CLIENTE SET " & vbNewLine &
              " COD_FORNECEDOR =" & sCodFor & " " & vbNewLine &
              " WHERE " & vbNewLine &
              " COD_CLIENTE = '" & Replace(sCodCli, "'", "''") & "' " & vbNewLine &
              "" & " END " & vbNewLine

        Return Str

    End Function

    ''' <summary>
    ''' Builds a T-SQL batch that finds the first free numeric customer code from iInicio upward,
    ''' optionally reserves it, and selects it as CODIGO. iInicio is written into the text as a
    ''' plain integer.
    ''' </summary>
    Public Shared Function Codigo_Cliente(ByVal bReserva As Boolean, Optional ByVal iInicio As Integer = 1) As String

        Dim Str As String

        Try

            ' The loop tests @ICOD, @ICOD+1 and so on against TB_CLIENTE until one is free. For
            ' example, with iInicio 1 and codes '1' and '2' taken, @SAUX ends as '3'. If every
            ' code is taken and @ICOD passes 9999999, @SAUX is forced to '9999999' so the loop
            ' stops.
            Str = " DECLARE @ICOD INT, @SAUX VARCHAR(7)  " & vbNewLine &
                  "    " & vbNewLine &
                  "   SELECT @ICOD = " & iInicio & ", @SAUX = ''   " & vbNewLine &
                  "    " & vbNewLine &
                  "   WHILE @SAUX = ''  " & vbNewLine &
                  "   BEGIN  " & vbNewLine &
                  "  		IF NOT EXISTS (SELECT COD_CLIENTE FROM TB_CLIENTE WHERE COD_CLIENTE = CONVERT(VARCHAR,@ICOD))  " & vbNewLine &
                  "  		BEGIN   " & vbNewLine &
                  "  			SELECT @SAUX = CONVERT(VARCHAR,@ICOD)  " & vbNewLine &
                  "  		END  " & vbNewLine &
                  "  		ELSE  " & vbNewLine &
                  "  		BEGIN  " & vbNewLine &
                  "  				IF @ICOD > 9999999   " & vbNewLine &
                  "  				BEGIN  " & vbNewLine &
                  "  					SELECT @SAUX = '9999999'  " & vbNewLine &
                  "  				END  " & vbNewLine &
                  "  				SELECT @ICOD = @ICOD + 1  " & vbNewLine &
                  "  		END  " & vbNewLine &
                  "   END  " & vbNewLine

            ' With bReserva, a placeholder customer named 'RESERVA' is inserted under the found
            ' code in the same batch. That way the code is held at once and a second search will
            ' skip it.
            If bReserva Then
                Str += " INSERT INTO TB_CLIENTE( " & vbNewLine &
                       " 			COD_CLIENTE, " & vbNewLine &
                       " 			RAZAO_SOCIAL, " & vbNewLine &
                       " 			NOME_FANTASIA, " & vbNewLine &
                       " 			DTA_INCLUSAO, " & vbNewLine &
                       " 			COD_TIPO_CLIENTE, " & vbNewLine &
                       " 			STATUS_CLIENTE, " & vbNewLine &
                       " 			SENHA, " & vbNewLine &
                       " 			FLAG_GERA_COD_DEPENDENTE) " & vbNewLine &
                       " 			VALUES( " & vbNewLine &
                       " 			@SAUX, " & vbNewLine &
                       " 			'RESERVA', " & vbNewLine &
                       " 			'RESERVA', " & vbNewLine &
                       " 			GETDATE(), " & vbNewLine &
                       " 			'1', " & vbNewLine &
                       " 			'E', " & vbNewLine &
                       " 			'', " & vbNewLine &
                       " 			'N') " & vbNewLine

            End If
            ' The final SELECT returns the code whether or not a reservation was inserted, so
            ' callers read CODIGO in both cases.
            Str += "   SELECT @SAUX AS CODIGO " & vbNewLine

        Catch ex As Exception
            Str = String.Empty
        End Try

        Return Str

    End Function

    ''' <summary>
    ''' Returns the largest purely numeric consumer code plus one. The NOT LIKE '%[^0-9]%' filter
    ''' keeps only trimmed values made of digits, so with codes '5', '12' and 'A3' the result is 13.
    ''' An empty table gives ISNULL(NULL,0)+1 = 1.
    ''' </summary>
    Public Shared Function Codigo_Consumidor() As String

        Dim Str As String

        Try

            Str = " SELECT " & vbNewLine &
                  " ISNULL(MAX(CAST(COD_CONSUMIDOR AS INT)),0) +1 AS CODIGO " & vbNewLine &
                  " FROM TB_CONSUMIDOR_SEC " & vbNewLine &
                  " WHERE " & vbNewLine &
                  " LTRIM(RTRIM(COD_CONSUMIDOR)) NOT LIKE '%[^0-9]%' "


        Catch ex As Exception
            Str = String.Empty
        End Try

        Return Str

    End Function

    ''' <summary>
    ''' Returns the next contact sequence number, taking the maximum over rows where ISNUMERIC is 1,
    ''' plus one, or 1 when none match. A value ISNUMERIC accepts but INT cannot hold would make the
    ''' CAST fail.
    ''' </summary>
    Public Shared Function Codigo_Contato(ByVal sCodCliente As String) As String

        Dim Str As String

        Try

            Str = " SELECT " & vbNewLine &
                  " ISNULL(MAX(CAST(NS_CONTATO AS INT)),0) + 1 as NS_CONTATO " & vbNewLine &
                  " FROM TB_CONTATO " & vbNewLine &
                  " WHERE " & vbNewLine &
                  " ISNUMERIC(NS_CONTATO) = 1 "
            ' The customer filter is only added for a non-empty code. For an empty or Nothing code
            ' (Nothing <> "" is False in VB), the maximum is taken over all customers' contacts.
            If sCodCliente <> String.Empty Then
                Str += " AND COD_CLIENTE = '" + Replace(sCodCliente, "'", "''") + "'"
            End If


        Catch ex As Exception
            Str = String.Empty
        End Try

        Return Str

    End Function

    Public Shared Function Codigo_Promocao() As String
        Dim Str As String

        Try

            Str = " SELECT " & vbNewLine &
                  " TB_PROMOCAO.COD_PROMOCAO, " & vbNewLine &
                  " TB_PROMOCAO.DSC_PROMOCAO " & vbNewLine &
                  " FROM TB_PROMOCAO " & vbNewLine &
                  " LEFT OUTER JOIN TB_PROMO_LOJA ON " & vbNewLine &
                  " TB_PROMO_LOJA.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO " & vbNewLine &
                  " WHERE " & vbNewLine &
                  " ISNULL(STATUS_PROMOCAO,'') = 'A' AND " & vbNewLine &
                  " TB_PROMOCAO.COD_PROMOCAO = @CODPROMOCAO AND " & vbNewLine &
                  " (TB_PROMOCAO.FLAG_SHARE = 'M' OR TB_PROMO_LOJA.COD_LOJA = @CODLOJA) "


        Catch ex As Exception
            Str = String.Empty
        End Try

        Return Str
    End Function

    Public Shared Function Codigo_Usuario() As String

        Dim Str As String

        Try

            Str = " SELECT " & vbNewLine &
                  " COD_USUARIO_SISTEMA " & vbNewLine &
                  " FROM TB_USUARIO_SISTEMA " & vbNewLine &
                  " WHERE " & vbNewLine &
                  " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA "

        Catch ex As Exception
            Str = String.Empty
        End Try

        Return Str

    End Function

    ''' <summary>
    ''' Always yields one row, because it aggregates without GROUP BY. VALOR is the customer's sales
    ''' total with status A, Q or T, and TITULO is the total of its 'C' titles in the same statuses,
    ''' both 0 when nothing matches. The WHERE on TB_DADOS_VENDAS columns drops sales without a
    ''' matching 'I' row, so the LEFT JOIN acts as an inner join here. For example, sales of 150 and
    ''' 50 and one title of 80 give VALOR 200 and TITULO 80.
    ''' </summary>
    Public Shared Function Excluir_Cliente() As String
        Dim Str As String
        Try

            Str = " SELECT " & vbNewLine &
                  " ISNULL(SUM(VLR_VENDA),0 ) AS VALOR ," & vbNewLine &
                  " ISNULL((SELECT " & vbNewLine &
                  " SUM(VLR_TITULO) " & vbNewLine &
                  " FROM TB_TITULO_FINANCEIRO " & vbNewLine &
                  " WHERE " & vbNewLine &
                  " COD_RELACIONADO = @CODCLIENTE AND " & vbNewLine &
                  " FLG_TITULO_FINANCEIRO = 'C' AND " & vbNewLine &
                  " STS_TITULO_FINANCEIRO IN ('A','Q','T')),0) AS TITULO " & vbNewLine &
                  " FROM TB_VENDAS " & vbNewLine &
                  " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                  " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                  " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                  " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbNewLine &
                  " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                  " WHERE " & vbNewLine &
                  " TB_DADOS_VENDAS.COD_CLIENTE = @CODCLIENTE  AND " & vbNewLine &
                  " TB_DADOS_VENDAS.STS_VENDA IN ('A','Q','T') "

        Catch ex As Exception
            Str = String.Empty
        End Try

        Return Str

    End Function

    Public Shared Function Inserir_Contato() As String
        Dim Str As String
        Try

            Str = " INSERT INTO tb_contato (" & vbNewLine &
                  " COD_CLIENTE, " & vbNewLine &
                  " NS_CONTATO, " & vbNewLine &
                  " NOME_CONTATO, " & vbNewLine &
                  " DSC_CONTATO , " & vbNewLine &
                  " COD_TIPO_CONTATO" & vbNewLine &
                  " ) VALUES (" & vbNewLine &
                  " @CODCLI, " & vbNewLine &
                  " @NSCONT, " & vbNewLine &
                  " @NOMECONT, " & vbNewLine &
                  " @DESCRICAO, " & vbNewLine &
                  " @TPCONT )"

        Catch ex As Exception
            Str = String.Empty
        End Try

        Return Str

    End Function

End Class
