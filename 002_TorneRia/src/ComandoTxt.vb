' Builds SQL Server command text for customer-related lookups and for inserting customer rows, and
' returns it as strings for the caller to run. No function here executes SQL. Each public function
' assembles fixed text, sometimes picking a variant with a one-letter selector, and leaves @-named
' parameters for the caller to bind under exactly the names in that variant. Every public function
' catches any exception and returns String.Empty, so callers must treat an empty result as failure
' rather than run it. Three private helpers turn caller-supplied values into quoted SQL literals,
' doubling embedded single quotes. Two return an OR group through their ByRef argument, and
' ListaLiterais returns an IN-list body that PBM uses.
Imports TorneRia.Codigos
Imports System.Data.SqlClient
Imports TorneRia.TabelaNCM

Partial Public Class ComandoTxt

    Private Shared oData As New Auxiliares.Data

    ''' <summary>
    ''' Replaces the argument with a parenthesised OR group of TB_CLIENTE.STATUS_CLIENTE equality
    ''' tests, one per element. The parameter is Object, so Length and indexing are resolved at run
    ''' time: an array contributes its elements and a String contributes its characters. For
    ''' example, the array {"A","I"} becomes " (  TB_CLIENTE.STATUS_CLIENTE='A' OR
    ''' TB_CLIENTE.STATUS_CLIENTE='I' ) ". Unlike AdcionarClaususlasDep, no leading AND is added, so
    ''' the caller supplies the joining operator.
    ''' </summary>
    Private Shared Sub AdcionarClausulas(ByRef sClauString As Object)

        Dim sclau As New String(String.Empty)
        Dim i As Int32 = 0

        Try

            ' The separator is tested before the parenthesis is opened, so the first term gets " (
            ' " and no " OR ", and each later term gets " OR " and no parenthesis.
            For i = 0 To sClauString.Length - 1
                If sclau <> String.Empty Then
                    sclau &= " OR "
                End If
                If i = 0 Then
                    sclau &= " ( "
                End If
                ' Each value is converted with CStr and has its single quotes doubled before it is
                ' wrapped in quotes, so a value such as O'K becomes 'O''K' and stays a single
                ' literal.
                sclau &= " TB_CLIENTE.STATUS_CLIENTE='" & CStr(sClauString(i)).Replace("'", "''") & "'"
            Next

            ' With a zero-length input the loop never runs and no parentheses are added, so the
            ' argument ends up as an empty string.
            If sClauString.Length > 0 Then
                sclau += " ) "
            End If


            ' Writing back through ByRef is the only way the result reaches the caller. If an
            ' exception is raised first, the empty Catch leaves the argument exactly as it was
            ' passed.
            sClauString = sclau
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Treats each character of the string as one TB_CONSUMIDOR_SEC.FLAG_BLOQUEIO value and
    ''' replaces the argument with an AND-prefixed OR group. For example, "SN" becomes "AND (
    ''' TB_CONSUMIDOR_SEC.FLAG_BLOQUEIO='S' OR TB_CONSUMIDOR_SEC.FLAG_BLOQUEIO='N' ) ". Because of
    ''' the leading AND, the result can be appended directly after an existing WHERE condition.
    ''' </summary>
    Private Shared Sub AdcionarClaususlasDep(ByRef sClauString As String)

        Dim sclau As String
        Dim i As Int32 = 0

        Try

            sclau = ""

            ' Indexing a String yields a Char, so each character becomes its own term and
            ' multi-character flag values cannot be expressed.
            For i = 0 To sClauString.Length - 1
                If sclau <> "" Then
                    sclau &= " OR "
                End If
                sclau += "TB_CONSUMIDOR_SEC.FLAG_BLOQUEIO='" & sClauString(i).ToString().Replace("'", "''") & "'"
            Next

            ' The AND prefix and the parentheses are added only when at least one term was built,
            ' so an empty input yields an empty string and appending it has no effect.
            If sclau <> "" Then
                sclau = "AND ( " & sclau & " ) "
            End If

            sClauString = sclau

        Catch ex As Exception
            ' A Nothing argument makes Length throw, and this handler then turns the result into
            ' an empty string instead of leaving the argument unchanged.
            sClauString = String.Empty
        End Try

    End Sub

    ''' <summary>
    ''' Turns a comma-separated list into a comma-separated list of quoted SQL literals, ready to go
    ''' inside IN ( ). Each item is trimmed, and one surrounding pair of quotes is removed and its
    ''' doubled quotes unescaped, so both quoted and unquoted items can be given. Every item is then
    ''' escaped and re-quoted. For example, "A, 'B', O'K" becomes "'A','B','O''K'". There is no
    ''' handler here, so a Nothing argument throws to the caller.
    ''' </summary>
    Private Shared Function ListaLiterais(ByVal sLista As String) As String

        ' The split ignores quotes, so a comma inside a quoted item still divides it, and an empty
        ' input yields one empty item, which becomes ''.
        Dim aItens() As String = sLista.Split(","c)

        For i As Int32 = 0 To aItens.Length - 1
            Dim sValor As String = aItens(i).Trim()
            ' The length check keeps a lone ' from counting as both the opening and the closing
            ' quote; such an item is instead escaped to ''''.
            If sValor.Length >= 2 AndAlso sValor.StartsWith("'") AndAlso sValor.EndsWith("'") Then
                sValor = sValor.Substring(1, sValor.Length - 2).Replace("''", "'")
            End If
            ' Re-escaping after the unescape step means an already escaped item such as 'O''K' and
            ' the raw item O'K both produce 'O''K'.
            aItens(i) = "'" & sValor.Replace("'", "''") & "'"
        Next

        Return String.Join(",", aItens)

    End Function

    Public Shared Function Codigo_Dependente() As String

        Try

            Codigo_Dependente = " SELECT " & vbNewLine &
                                " COD_CONSUMIDOR, " & vbNewLine &
                                " COD_CONSUMIDOR_RELAC, " & vbNewLine &
                                " NOME_CONSUMIDOR " & vbNewLine &
                                " FROM TB_CONSUMIDOR_SEC " & vbNewLine &
                                " WHERE " & vbNewLine &
                                " COD_CLIENTE=@CODCLIENTE AND " & vbNewLine &
                                " COD_DEPENDENTE=@CODDEPENDENTE "
        Catch ex As Exception
            Codigo_Dependente = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Returns a client's contacts using comma joins. Because the join is expressed in the WHERE
    ''' clause, TB_TIPO_CONTATO acts as a filter: a contact whose COD_TIPO_CONTATO has no matching
    ''' type row is left out. All selected columns come from TB_CONTATO.
    ''' </summary>
    Public Shared Function Contato() As String

        Try

            Contato = " SELECT " & vbNewLine &
                    " TB_CONTATO.COD_CLIENTE, " & vbNewLine &
                    " TB_CONTATO.NS_CONTATO, " & vbNewLine &
                    " TB_CONTATO.NOME_CONTATO, " & vbNewLine &
                    " TB_CONTATO.DSC_CONTATO, " & vbNewLine &
                    " TB_CONTATO.COD_TIPO_CONTATO, " & vbNewLine &
                    " TB_CONTATO.DSC_TIPO_CONTATO " & vbNewLine &
                    " FROM TB_CONTATO, TB_TIPO_CONTATO, TB_CLIENTE " & vbNewLine &
                    " WHERE " & vbNewLine &
                    " TB_CLIENTE.COD_CLIENTE=@CODCLIENTE AND " & vbNewLine &
                    " TB_CONTATO.COD_CLIENTE=TB_CLIENTE.COD_CLIENTE AND " & vbNewLine &
                    " TB_CONTATO.COD_TIPO_CONTATO=TB_TIPO_CONTATO.COD_TIPO_CONTATO "

        Catch ex As Exception
            Contato = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Returns one of two debit queries, chosen case-insensitively by sTipo. "A" sums financial
    ''' titles and "B" sums payments on sales; any other value yields an empty string. A Nothing
    ''' sTipo makes ToUpper throw, and the handler then also returns an empty string.
    ''' </summary>
    Public Shared Function Debito(ByVal sTipo As String) As String

        Try

            Select Case sTipo.ToUpper

                Case "A"

                    ' Always returns exactly one row, because the aggregate has no GROUP BY.
                    ' ISNULL turns the SUM of no matching titles into 0 instead of NULL. The
                    ' caller must bind all three status parameters; to test fewer distinct
                    ' statuses, repeat a value.
                    Debito = " SELECT " & vbNewLine &
                        " ISNULL(SUM(VLR_TITULO),0) AS DEBITO " & vbNewLine &
                        " FROM TB_TITULO_FINANCEIRO " & vbNewLine &
                        " WHERE " & vbNewLine &
                        " COD_RELACIONADO=@CODRELACIONADO AND " & vbNewLine &
                        " STS_TITULO_FINANCEIRO IN (@STSTITULOFINANCEIRO, @STSTITULOFINANCEIRO2, @STSTITULOFINANCEIRO3) AND" & vbNewLine &
                        " FLG_TITULO_FINANCEIRO='C'"

                Case "B"

                    ' The GROUP BY returns one row per STS_VENDA and STS_DEVOLUCAO pair, so the
                    ' caller may get several rows, or none when nothing matches, unlike case A.
                    ' Although these are LEFT OUTER JOINs, the WHERE tests on TB_DADOS_VENDAS and
                    ' TB_MEIOS_PAGTO columns drop rows in which those joins found no match.
                    ' TB_PAGAMENTOS is matched to the sale through NRO_PAGAMENTO = NRO_VENDA, with
                    ' COD_LOJA and the sale timestamp on both sides.
                    Debito = "SELECT " & vbNewLine &
                             " ISNULL(SUM(VLR_PAGAMENTO),0) AS DEBITO, " & vbNewLine &
                             " TB_VENDAS.STS_VENDA, " & vbNewLine &
                             " TB_VENDAS.STS_DEVOLUCAO" & vbNewLine &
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
                             " TB_PAGAMENTOS.COD_LOJA=TB_VENDAS.COD_LOJA AND " & vbNewLine &
                             " TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO = TB_VENDAS.DTA_HRA_VENDA " & vbNewLine &
                             " LEFT OUTER JOIN TB_MEIOS_PAGTO ON " & vbNewLine &
                             " TB_MEIOS_PAGTO.COD_MEIO_PAGTO=TB_PAGAMENTOS.COD_MEIO_PAGAMENTO " & vbNewLine &
                             " WHERE " & vbNewLine &
                             " TB_DADOS_VENDAS.COD_CLIENTE=@CODCLIENTE AND " & vbNewLine &
                             " TB_DADOS_VENDAS.STS_VENDA IN (@STSVENDA, @STSVENDA2) AND " & vbNewLine &
                             " TB_MEIOS_PAGTO.FLAG_FATURAVEL=@FLAGFATURAVEL" & vbNewLine &
                             " GROUP BY TB_VENDAS.STS_VENDA, TB_VENDAS.STS_DEVOLUCAO "

                ' Returning an empty string for an unknown selector matches the failure value, so
                ' callers need only one check.
                Case Else

                    Debito = String.Empty

            End Select

        Catch ex As Exception
            Debito = String.Empty
        End Try

    End Function

    Public Shared Function Desconto() As String

        Try

            Desconto = "SELECT " & vbNewLine &
                     " TB_TIPO_DESCONTO.COD_TIPO_DESCONTO, " & vbNewLine &
                     " TB_TIPO_DESCONTO.DSC_TIPO_DESCONTO " & vbNewLine &
                     " FROM TB_TIPO_DESCONTO, TB_CLIENTE " & vbNewLine &
                     " WHERE " & vbNewLine &
                     " TB_CLIENTE.COD_CLIENTE=@CODCLIENTE AND " & vbNewLine &
                     " TB_TIPO_DESCONTO.COD_TIPO_DESCONTO=TB_CLIENTE.COD_TIPO_DESCONTO "

        Catch ex As Exception
            Desconto = String.Empty
        End Try

    End Function

    Public Shared Function Grupo(Optional ByVal sTipo As String = "") As String

        Try

            Grupo = " SELECT " & vbNewLine &
                " COD_GRUPO, " & vbNewLine &
                " DSC_GRUPO, " & vbNewLine &
                " DTA_ULT_ALTERACAO " & vbNewLine &
                " FROM TB_GRUPO "

            ' Only the WHERE part varies, so the ORDER BY below is appended in every branch. A
            ' Nothing argument passed explicitly throws here and produces String.Empty.
            Select Case sTipo.ToUpper

                Case "C"

                    Grupo &= " WHERE " & vbNewLine &
                             " COD_GRUPO=@PESQUISA"

                Case "D"

                    Grupo &= " WHERE " & vbNewLine &
                             " DSC_GRUPO=@PESQUISA"

            End Select

            ' The leading space keeps ORDER BY separate from the preceding parameter name or table
            ' name.
            Grupo &= " ORDER BY DSC_GRUPO "
        Catch ex As Exception
            Grupo = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Returns one of three INSERT INTO TB_CLIENTE variants, chosen case-insensitively by sTipo.
    ''' Each variant uses its own parameter naming, so the caller must bind names that match the
    ''' chosen variant exactly. bReserva is only read by variant "C". An unknown selector or any
    ''' exception returns an empty string.
    ''' </summary>
    Public Shared Function Inserir_Cliente(ByVal sTipo As String, bReserva As Boolean) As String

        Try

            Select Case sTipo.ToUpper

                Case "A"
                    ' Parameters mostly copy the column names with their underscores, such as
                    ' @COD_CLIENTE, but the last two, @FLGPBM and @CODFABRICANTE, have none. This
                    ' variant does not set COD_USER or DTA_ALTERACAO.
                    Inserir_Cliente = " INSERT INTO TB_CLIENTE ( " & vbNewLine &
                                  " COD_CLIENTE, " & vbNewLine &
                                  " RAZAO_SOCIAL, " & vbNewLine &
                                  " CNPJ_CPF, " & vbNewLine &
                                  " NOME_FANTASIA, " & vbNewLine &
                                  " NRO_CEP, " & vbNewLine &
                                  " NOME_LOGRADOURO, " & vbNewLine &
                                  " NRO_IMOVEL, " & vbNewLine &
                                  " COMPLEMENTO, " & vbNewLine &
                                  " BAIRRO, " & vbNewLine &
                                  " MUNICIPIO, " & vbNewLine &
                                  " UF, " & vbNewLine &
                                  " PAIS, " & vbNewLine &
                                  " DTA_INCLUSAO, " & vbNewLine &
                                  " INSC_ESTADUAL, " & vbNewLine &
                                  " COD_TIPO_DOCUMENTO, " & vbNewLine &
                                  " NRO_DOCUMENTO, " & vbNewLine &
                                  " COD_GRUPO, " & vbNewLine &
                                  " COD_SETOR, " & vbNewLine &
                                  " COD_TIPO_CLIENTE, " & vbNewLine &
                                  " STATUS_CLIENTE, " & vbNewLine &
                                  " DTA_VENCIMENTO, " & vbNewLine &
                                  " DIAS_CARENCIA, " & vbNewLine &
                                  " PERCT_FATURA, " & vbNewLine &
                                  " DESCONTO, " & vbNewLine &
                                  " COD_TIPO_DESCONTO, " & vbNewLine &
                                  " COD_LIMITADOR_DESCONTO, " & vbNewLine &
                                  " COD_PROMOCAO, " & vbNewLine &
                                  " COD_SOBREPOSICAO_DESCONTO, " & vbNewLine &
                                  " JUROS_DIA, " & vbNewLine &
                                  " ENCARGOS, " & vbNewLine &
                                  " FLAG_LIMITE_CREDITO, " & vbNewLine &
                                  " VLR_LIMITE_CREDITO, " & vbNewLine &
                                  " FLAG_VALOR_CORRIGIDO, " & vbNewLine &
                                  " FLAG_DEBITO_CUPOM, " & vbNewLine &
                                  " DIAS_BACKUP, " & vbNewLine &
                                  " COD_RESPONSAVEL, " & vbNewLine &
                                  " COMISSAO_VENDA, " & vbNewLine &
                                  " COMISSAO_ENTREGA, " & vbNewLine &
                                  " FLAG_TICKET_SIMPLIFICADO, " & vbNewLine &
                                  " SENHA, " & vbNewLine &
                                  " NRO_FONE, " & vbNewLine &
                                  " NRO_FAX, " & vbNewLine &
                                  " NRO_CELULAR, " & vbNewLine &
                                  " NRO_DDD, " & vbNewLine &
                                  " DTA_NASCIMENTO, " & vbNewLine &
                                  " FLAG_GERA_COD_DEPENDENTE, " & vbNewLine &
                                  " COD_EXTERNO, " & vbNewLine &
                                  " FLG_PBM, " & vbNewLine &
                                  " COD_FABRICANTE " & vbNewLine &
                                  " )VALUES( " & vbNewLine &
                                  " @COD_CLIENTE, " & vbNewLine &
                                  " @RAZAO_SOCIAL, " & vbNewLine &
                                  " @CNPJ_CPF, " & vbNewLine &
                                  " @NOME_FANTASIA, " & vbNewLine &
                                  " @NRO_CEP, " & vbNewLine &
                                  " @NOME_LOGRADOURO, " & vbNewLine &
                                  " @NRO_IMOVEL, " & vbNewLine &
                                  " @COMPLEMENTO, " & vbNewLine &
                                  " @BAIRRO, " & vbNewLine &
                                  " @MUNICIPIO, " & vbNewLine &
                                  " @UF, " & vbNewLine &
                                  " @PAIS, " & vbNewLine &
                                  " @DTA_INCLUSAO, " & vbNewLine &
                                  " @INSC_ESTADUAL, " & vbNewLine &
                                  " @COD_TIPO_DOCUMENTO, " & vbNewLine &
                                  " @NRO_DOCUMENTO, " & vbNewLine &
                                  " @COD_GRUPO, " & vbNewLine &
                                  " @COD_SETOR, " & vbNewLine &
                                  " @COD_TIPO_CLIENTE, " & vbNewLine &
                                  " @STATUS_CLIENTE, " & vbNewLine &
                                  " @DTA_VENCIMENTO, " & vbNewLine &
                                  " @DIAS_CARENCIA, " & vbNewLine &
                                  " @PERCT_FATURA, " & vbNewLine &
                                  " @DESCONTO, " & vbNewLine &
                                  " @COD_TIPO_DESCONTO, " & vbNewLine &
                                  " @COD_LIMITADOR_DESCONTO, " & vbNewLine &
                                  " @COD_PROMOCAO, " & vbNewLine &
                                  " @COD_SOBREPOSICAO_DESCONTO, " & vbNewLine &
                                  " @JUROS_DIA, " & vbNewLine &
                                  " @ENCARGOS, " & vbNewLine &
                                  " @FLAG_LIMITE_CREDITO, " & vbNewLine &
                                  " @VLR_LIMITE_CREDITO, " & vbNewLine &
                                  " @FLAG_VALOR_CORRIGIDO, " & vbNewLine &
                                  " @FLAG_DEBITO_CUPOM, " & vbNewLine &
                                  " @DIAS_BACKUP, " & vbNewLine &
                                  " @COD_RESPONSAVEL, " & vbNewLine &
                                  " @COMISSAO_VENDA, " & vbNewLine &
                                  " @COMISSAO_ENTREGA, " & vbNewLine &
                                  " @FLAG_TICKET_SIMPLIFICADO, " & vbNewLine &
                                  " @SENHA, " & vbNewLine &
                                  " @NRO_FONE, " & vbNewLine &
                                  " @NRO_FAX, " & vbNewLine &
                                  " @NRO_CELULAR, " & vbNewLine &
                                  " @NRO_DDD, " & vbNewLine &
                                  " @DTA_NASCIMENTO, " & vbNewLine &
                                  " @FLAG_GERA_COD_DEPENDENTE, " & vbNewLine &
                                  " @COD_EXTERNO, " & vbNewLine &
                                  " @FLGPBM, " & vbNewLine &
                                  " @CODFABRICANTE)" & vbNewLine

                Case "B"

                    ' Parameter names are the column names with their underscores removed. This
                    ' variant adds COD_USER from @CODUSER, and DTA_ALTERACAO is filled by the
                    ' server through GETDATE(), so no parameter is bound for it.
                    Inserir_Cliente = "INSERT INTO TB_CLIENTE ( " & vbNewLine &
                                  " COD_CLIENTE, " & vbNewLine &
                                  " RAZAO_SOCIAL, " & vbNewLine &
                                  " CNPJ_CPF, " & vbNewLine &
                                  " NOME_FANTASIA, " & vbNewLine &
                                  " NRO_CEP, " & vbNewLine &
                                  " NOME_LOGRADOURO, " & vbNewLine &
                                  " NRO_IMOVEL, " & vbNewLine &
                                  " COMPLEMENTO, " & vbNewLine &
                                  " BAIRRO, " & vbNewLine &
                                  " MUNICIPIO, " & vbNewLine &
                                  " UF, " & vbNewLine &
                                  " PAIS, " & vbNewLine &
                                  " DTA_INCLUSAO, " & vbNewLine &
                                  " INSC_ESTADUAL, " & vbNewLine &
                                  " COD_TIPO_DOCUMENTO, " & vbNewLine &
                                  " NRO_DOCUMENTO, " & vbNewLine &
                                  " COD_GRUPO, " & vbNewLine &
                                  " COD_SETOR, " & vbNewLine &
                                  " COD_TIPO_CLIENTE, " & vbNewLine &
                                  " STATUS_CLIENTE, " & vbNewLine &
                                  " DTA_VENCIMENTO, " & vbNewLine &
                                  " DIAS_CARENCIA, " & vbNewLine &
                                  " PERCT_FATURA, " & vbNewLine &
                                  " DESCONTO, " & vbNewLine &
                                  " COD_TIPO_DESCONTO, " & vbNewLine &
                                  " COD_LIMITADOR_DESCONTO, " & vbNewLine &
                                  " COD_PROMOCAO, " & vbNewLine &
                                  " COD_SOBREPOSICAO_DESCONTO, " & vbNewLine &
                                  " JUROS_DIA, " & vbNewLine &
                                  " ENCARGOS, " & vbNewLine &
                                  " FLAG_LIMITE_CREDITO, " & vbNewLine &
                                  " VLR_LIMITE_CREDITO, " & vbNewLine &
                                  " FLAG_VALOR_CORRIGIDO, " & vbNewLine &
                                  " FLAG_DEBITO_CUPOM, " & vbNewLine &
                                  " DIAS_BACKUP, " & vbNewLine &
                                  " COD_RESPONSAVEL, " & vbNewLine &
                                  " COMISSAO_VENDA, " & vbNewLine &
                                  " COMISSAO_ENTREGA, " & vbNewLine &
                                  " FLAG_TICKET_SIMPLIFICADO, " & vbNewLine &
                                  " SENHA, " & vbNewLine &
                                  " NRO_FONE, " & vbNewLine &
                                  " NRO_FAX, " & vbNewLine &
                                  " NRO_CELULAR, " & vbNewLine &
                                  " NRO_DDD, " & vbNewLine &
                                  " DTA_NASCIMENTO, " & vbNewLine &
                                  " FLAG_GERA_COD_DEPENDENTE, " & vbNewLine &
                                  " COD_EXTERNO, " & vbNewLine &
                                  " COD_USER, " & vbNewLine &
                                  " DTA_ALTERACAO, " & vbNewLine &
                                  " FLG_PBM, " & vbNewLine &
                                  " COD_FABRICANTE" & vbNewLine &
                                  ")VALUES(" & vbNewLine &
                                  " @CODCLIENTE, " & vbNewLine &
                                  " @RAZAOSOCIAL, " & vbNewLine &
                                  " @CNPJCPF, " & vbNewLine &
                                  " @NOMEFANTASIA, " & vbNewLine &
                                  " @NROCEP, " & vbNewLine &
                                  " @NOMELOGRADOURO, " & vbNewLine &
                                  " @NROIMOVEL, " & vbNewLine &
                                  " @COMPLEMENTO, " & vbNewLine &
                                  " @BAIRRO, " & vbNewLine &
                                  " @MUNICIPIO, " & vbNewLine &
                                  " @UF, " & vbNewLine &
                                  " @PAIS, " & vbNewLine &
                                  " @DTAINCLUSAO, " & vbNewLine &
                                  " @INSCESTADUAL, " & vbNewLine &
                                  " @CODTIPODOCUMENTO, " & vbNewLine &
                                  " @NRODOCUMENTO, " & vbNewLine &
                                  " @CODGRUPO, " & vbNewLine &
                                  " @CODSETOR, " & vbNewLine &
                                  " @CODTIPOCLIENTE, " & vbNewLine &
                                  " @STATUSCLIENTE, " & vbNewLine &
                                  " @DTAVENCIMENTO, " & vbNewLine &
                                  " @DIASCARENCIA, " & vbNewLine &
                                  " @PERCTFATURA, " & vbNewLine &
                                  " @DESCONTO, " & vbNewLine &
                                  " @CODTIPODESCONTO, " & vbNewLine &
                                  " @CODLIMITADORDESCONTO, " & vbNewLine &
                                  " @CODPROMOCAO, " & vbNewLine &
                                  " @CODSOBREPOSICAODESCONTO, " & vbNewLine &
                                  " @JUROSDIA, " & vbNewLine &
                                  " @ENCARGOS, " & vbNewLine &
                                  " @FLAGLIMITECREDITO, " & vbNewLine &
                                  " @VLRLIMITECREDITO, " & vbNewLine &
                                  " @FLAGVALORCORRIGIDO, " & vbNewLine &
                                  " @FLAGDEBITOCUPOM, " & vbNewLine &
                                  " @DIASBACKUP, " & vbNewLine &
                                  " @CODRESPONSAVEL, " & vbNewLine &
                                  " @COMISSAOVENDA, " & vbNewLine &
                                  " @COMISSAOENTREGA, " & vbNewLine &
                                  " @FLAGTICKETSIMPLIFICADO, " & vbNewLine &
                                  " @SENHA, " & vbNewLine &
                                  " @NROFONE, " & vbNewLine &
                                  " @NROFAX, " & vbNewLine &
                                  " @NROCELULAR, " & vbNewLine &
                                  " @NRODDD, " & vbNewLine &
                                  " @DTANASCIMENTO, " & vbNewLine &
                                  " @FLAGGERACODDEPENDENTE, " & vbNewLine &
                                  " @CODEXTERNO, " & vbNewLine &
                                  " @CODUSER, " & vbNewLine &
                                  " GETDATE(), " & vbNewLine &
                                  " @FLGPBM, " & vbNewLine &
                                  " @CODFABRICANTE )" & vbNewLine

                ' Writes 60 columns from 59 parameters plus GETDATE() for DTA_ALTERACAO. Values
                ' map to columns by position, and the names are abbreviated rather than derived
                ' from the columns; for example, @TESTE is the value for COD_LIMITADOR_DESCONTO
                ' and @PA is the value for PAIS.
                Case "C"

                    Inserir_Cliente = String.Empty
                    ' When bReserva is set, a DELETE keyed on the same @CODIGO runs first in the
                    ' same batch, so an existing row with that code is replaced instead of causing
                    ' a key conflict on insert.
                    If bReserva Then
                        Inserir_Cliente = "DELETE TB_CLIENTE WHERE COD_CLIENTE = @CODIGO " & vbNewLine
                    End If
                    ' The &= keeps any DELETE placed in front; without bReserva, the text starts
                    ' from String.Empty and holds only the INSERT.
                    Inserir_Cliente &= "INSERT INTO TB_CLIENTE (" & vbNewLine &
                                       " COD_CLIENTE," & vbNewLine &
                                       " RAZAO_SOCIAL," & vbNewLine &
                                       " CNPJ_CPF," & vbNewLine &
                                       " NOME_FANTASIA," & vbNewLine &
                                       " NRO_CEP," & vbNewLine &
                                       " NOME_LOGRADOURO," & vbNewLine &
                                       " NRO_IMOVEL," & vbNewLine &
                                       " COMPLEMENTO," & vbNewLine &
                                       " BAIRRO," & vbNewLine &
                                       " MUNICIPIO," & vbNewLine &
                                       " UF," & vbNewLine &
                                       " PAIS," & vbNewLine &
                                       " DTA_INCLUSAO," & vbNewLine &
                                       " INSC_ESTADUAL," & vbNewLine &
                                       " COD_TIPO_DOCUMENTO," & vbNewLine &
                                       " NRO_DOCUMENTO," & vbNewLine &
                                       " COD_GRUPO," & vbNewLine &
                                       " COD_SETOR," & vbNewLine &
                                       " COD_TIPO_CLIENTE," & vbNewLine &
                                       " STATUS_CLIENTE," & vbNewLine &
                                       " DTA_VENCIMENTO," & vbNewLine &
                                       " DIAS_CARENCIA," & vbNewLine &
                                       " PERCT_FATURA," & vbNewLine &
                                       " DESCONTO," & vbNewLine &
                                       " COD_TIPO_DESCONTO," & vbNewLine &
                                       " COD_LIMITADOR_DESCONTO," & vbNewLine &
                                       " COD_PROMOCAO," & vbNewLine &
                                       " COD_SOBREPOSICAO_DESCONTO," & vbNewLine &
                                       " JUROS_DIA," & vbNewLine &
                                       " ENCARGOS," & vbNewLine &
                                       " FLAG_LIMITE_CREDITO," & vbNewLine &
                                       " VLR_LIMITE_CREDITO," & vbNewLine &
                                       " FLAG_VALOR_CORRIGIDO," & vbNewLine &
                                       " FLAG_DEBITO_CUPOM," & vbNewLine &
                                       " DIAS_BACKUP," & vbNewLine &
                                       " COD_RESPONSAVEL," & vbNewLine &
                                       " COMISSAO_VENDA," & vbNewLine &
                                       " COMISSAO_ENTREGA," & vbNewLine &
                                       " FLAG_TICKET_SIMPLIFICADO," & vbNewLine &
                                       " SENHA," & vbNewLine &
                                       " NRO_FONE," & vbNewLine &
                                       " NRO_FAX," & vbNewLine &
                                       " NRO_CELULAR, " & vbNewLine &
                                       " NRO_DDD, " & vbNewLine &
                                       " DTA_NASCIMENTO, " & vbNewLine &
                                       " FLAG_GERA_COD_DEPENDENTE, " & vbNewLine &
                                       " FLAG_FIXA_PROMOCAO, " & vbNewLine &
                                       " FLAG_MILHAGEM, " & vbNewLine &
                                       " FLAG_SEXO, " & vbNewLine &
                                       " COD_EXTERNO, " & vbNewLine &
                                       " COD_LOJA, " & vbNewLine &
                                       " COD_USER, " & vbNewLine &
                                       " DTA_ALTERACAO, " & vbNewLine &
                                       " FLG_PBM, " & vbNewLine &
                                       " COD_FABRICANTE, " & vbNewLine &
                                       " COD_PBM," & vbNewLine &
                                       " COD_SUFRAMA, " & vbNewLine &
                                       " COD_CONDICAO_CLIENTE, " & vbNewLine &
                                       " COD_RISCO_CLIENTE, " & vbNewLine &
                                       " FLAG_INDIEDEST " & vbNewLine &
                                       " ) VALUES (" & vbNewLine &
                                       " @CODIGO," & vbNewLine &
                                       " @NOMERAZAO," & vbNewLine &
                                       " @CNPJCPF," & vbNewLine &
                                       " @NOMEFANTASIA," & vbNewLine &
                                       " @CEP," & vbNewLine &
                                       " @ENDERECO," & vbNewLine &
                                       " @NUMERO," & vbNewLine &
                                       " @COMPL," & vbNewLine &
                                       " @BAIR," & vbNewLine &
                                       " @MUN," & vbNewLine &
                                       " @ESTADO," & vbNewLine &
                                       " @PA," & vbNewLine &
                                       " @INCLUSAO," & vbNewLine &
                                       " @ESTADUAL," & vbNewLine &
                                       " @TIPODOCUMENTO," & vbNewLine &
                                       " @DOCUMENTO," & vbNewLine &
                                       " @GRUPO," & vbNewLine &
                                       " @SETOR," & vbNewLine &
                                       " @TIPOCLIENTE," & vbNewLine &
                                       " @STATUS," & vbNewLine &
                                       " @VENCIMENTO," & vbNewLine &
                                       " @CARENCIA," & vbNewLine &
                                       " @FATURA," & vbNewLine &
                                       " @DESC," & vbNewLine &
                                       " @TIPODESCONTO," & vbNewLine &
                                       " @TESTE," & vbNewLine &
                                       " @PROMO," & vbNewLine &
                                       " @SOBREPOSICAODESCONTO," & vbNewLine &
                                       " @JUROS," & vbNewLine &
                                       " @ENC," & vbNewLine &
                                       " @LIMITECREDITO," & vbNewLine &
                                       " @VLRLIMITE," & vbNewLine &
                                       " @VALORCORRIGIDO," & vbNewLine &
                                       " @DEBITOCUPOM," & vbNewLine &
                                       " @BACKUP," & vbNewLine &
                                       " @RESPONSAVEL," & vbNewLine &
                                       " @COMISSAOVENDA," & vbNewLine &
                                       " @COMISSAOENTREGA," & vbNewLine &
                                       " @TICKETSIMPLIFICADO," & vbNewLine &
                                       " @SEN," & vbNewLine &
                                       " @FONE," & vbNewLine &
                                       " @FAX," & vbNewLine &
                                       " @CELULAR, " & vbNewLine &
                                       " @DDD, " & vbNewLine &
                                       " @NASC, " & vbNewLine &
                                       " @GERADEP, " & vbNewLine &
                                       " @FIXA, " & vbNewLine &
                                       " @MILHAGEN, " & vbNewLine &
                                       " @SEXO, " & vbNewLine &
                                       " @EXTERNO, " & vbNewLine &
                                       " @CODLOJA, " & vbNewLine &
                                       " @CODUSER, " & vbNewLine &
                                       " GETDATE(), " & vbNewLine &
                                       " @FLGPBM, " & vbNewLine &
                                       " @CODFABRICANTE, " & vbNewLine &
                                       " @CODPBM, " & vbNewLine &
                                       " @CODSUFRAMA, " & vbNewLine &
                                       " @CODCONDICAOCLIENTE, " & vbNewLine &
                                       " @CODRISCOCLIENTE, " & vbNewLine &
                                       " @FLAGINDIEDEST " & vbNewLine &
                                       " ) " & vbNewLine & " " & vbNewLine

                ' A selector other than A, B or C gives no statement at all, not a default
                ' variant.
                Case Else
                    Inserir_Cliente = String.Empty

            End Select

        Catch ex As Exception
            Inserir_Cliente = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Returns the TB_PBM listing ordered by description, with literal values built into the text
    ''' rather than bound as parameters. sStatus is a comma list turned into an IN filter by
    ''' ListaLiterais. sTipo "C" or "D" adds an equality test on the code or the description when
    ''' sDscPBM is not empty. For example, sStatus "A,I", sTipo "D" and sDscPBM "X" give "... FROM
    ''' TB_PBM WHERE STATUS_PBM IN ('A','I') AND DSC_PBM ='X'  ORDER BY DSC_PBM ".
    ''' </summary>
    Public Shared Function PBM(ByVal sStatus As String, ByVal sDscPBM As String, ByVal sTipo As String) As String

        Try

            PBM = " SELECT " & vbNewLine &
                    " COD_PBM, " & vbNewLine &
                    " DSC_PBM, " & vbNewLine &
                    " STATUS_PBM, " & vbNewLine &
                    " DTA_ULT_ALTERACAO " & vbNewLine &
                    " FROM TB_PBM " & vbNewLine
            ' In VB a Nothing string compares equal to String.Empty, so both skip the status
            ' filter. Any exception that ListaLiterais raises is caught below and turns the whole
            ' result into an empty string.
            If sStatus <> String.Empty Then
                PBM &= " WHERE  STATUS_PBM IN (" & ListaLiterais(sStatus) & ") "
            End If


            ' Selectors other than C and D, including an empty one, add no description or code
            ' filter.
            Select Case sTipo.ToUpper

                Case "C"
                    If sDscPBM <> String.Empty Then
                        ' The base text contains no WHERE, so finding one means the status filter
                        ' was added and the new test must be joined with AND; otherwise it opens
                        ' the WHERE clause itself.
                        If PBM.IndexOf("WHERE") > 0 Then
                            ' Doubling single quotes keeps the search value inside one literal;
                            ' the keyword case makes no difference to SQL Server.
                            PBM &= "And COD_PBM ='" & sDscPBM.Replace("'", "''") & "' "
                        Else
                            PBM &= "WHERE COD_PBM ='" & sDscPBM.Replace("'", "''") & "' "
                        End If
                    End If

                Case "D"
                    If sDscPBM <> String.Empty Then
                        If PBM.IndexOf("WHERE") > 0 Then
                            PBM &= "AND DSC_PBM ='" & sDscPBM.Replace("'", "''") & "' "
                        Else
                            PBM &= "WHERE DSC_PBM ='" & sDscPBM.Replace("'", "''") & "' "
                        End If
                    End If
            End Select

            ' Appended after every branch, so the order is the same whatever filters were applied.
            PBM &= " ORDER BY DSC_PBM "

        Catch ex As Exception
            PBM = String.Empty
        End Try

    End Function

    Public Shared Function Promocao(ByVal sTipo As String) As String

        Try

            Promocao = "SELECT " & vbNewLine &
                        " TB_PROMOCAO.COD_PROMOCAO, " & vbNewLine &
                        " TB_PROMOCAO.DSC_PROMOCAO "

            ' The SELECT list is shared, so each branch must supply its own FROM clause; a branch
            ' without one would leave the query incomplete.
            Select Case sTipo.ToUpper

                Case "C"

                    Promocao &= " FROM TB_PROMOCAO " & vbNewLine &
                                " WHERE " & vbNewLine &
                                " COD_PROMOCAO=@PESQUISA "

                Case "D"

                    Promocao &= " FROM TB_PROMOCAO " & vbNewLine &
                                " WHERE " & vbNewLine &
                                " DSC_PROMOCAO=@PESQUISA "

                ' Same code filter as "C", but bound under @CODPRO, so the caller's parameter name
                ' decides which selector to use.
                Case "E"

                    Promocao &= " FROM TB_PROMOCAO " & vbNewLine &
                                " WHERE " & vbNewLine &
                                " COD_PROMOCAO = @CODPRO "

                ' The comma join with TB_CLIENTE returns nothing when the client does not exist or
                ' its cod_promocao matches no promotion.
                Case Else

                    Promocao &= " FROM TB_PROMOCAO, TB_CLIENTE " & vbNewLine &
                                " WHERE " & vbNewLine &
                                " TB_CLIENTE.COD_CLIENTE=@CODCLIENTE AND " & vbNewLine &
                                " TB_PROMOCAO.cod_promocao=tb_cliente.cod_promocao"

            End Select

        Catch ex As Exception
            Promocao = String.Empty
        End Try

    End Function
    
End Class
