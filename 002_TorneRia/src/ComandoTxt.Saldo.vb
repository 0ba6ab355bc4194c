' Builds SQL command text for a balance summary, client searches, dependent searches, caller
' identification by document or phone, and lookup-table lists. None of these members opens a
' connection or runs a query; each returns text that the caller executes. Saldo and the lookup
' functions leave @-parameters in the text for the caller to bind. The select...Property members
' instead splice their search values into quoted literals after doubling single quotes. Several
' members return String.Empty on an unrecognised selector or a caught exception, so callers should
' check for an empty result before running it.
Imports System.Data.SqlClient
Imports Auxiliares.Util

Partial Public Class ComandoTxt
    Public Shared Function Saldo(ByVal bSaldo As Boolean) As String
        ' Only string concatenation happens inside the Try, so an empty return is the signal that
        ' building the text failed.
        Try
            Dim SelectTxt As String
            ' This is the DEVOLUCAO subquery. It repeats the outer joins, but its payment join has
            ' no DTA_HRA_MOVIMENTACAO match, so a payment is tied to a sale by number, store,
            ' client and consumer only. Its WHERE conditions on TB_DADOS_VENDAS and TB_MEIOS_PAGTO
            ' drop rows where those LEFT JOINs found nothing, so they behave as inner joins. With
            ' no matching rows, SUM yields NULL rather than 0.
            SelectTxt = " SELECT " & vbNewLine &
" SUM(VLR_PAGAMENTO) AS DEBITO, " & vbNewLine &
" (SELECT SUM(VLR_PAGAMENTO) " & vbNewLine &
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
"WHERE " & vbNewLine &
" TB_DADOS_VENDAS.COD_CLIENTE=@CODCLIENTE AND " & vbNewLine &
" TB_DADOS_VENDAS.COD_CONSUMIDOR IN " & vbNewLine &
" (SELECT COD_CONSUMIDOR FROM TB_CONSUMIDOR_SEC " & vbNewLine &
" WHERE " & vbNewLine &
" COD_CLIENTE = @CODCLIENTE AND " & vbNewLine &
" COD_CONSUMIDOR_RELAC =@CODCONSUMIDOR) AND " & vbNewLine &
" TB_VENDAS.STS_VENDA = @STSVENDA2 AND " & vbNewLine &
" TB_MEIOS_PAGTO.FLAG_FATURAVEL=@FLAGFATURAVEL ) AS DEVOLUCAO " & vbNewLine


            ' When bSaldo is True, SALDO adds up VLR_TITULO from TB_TITULO_FINANCEIRO rows with
            ' flag 'C', state 'S' and status 'A' whose COD_RELACIONADO is the client. ISNULL turns
            ' "no such titles" into 0.
            If bSaldo = True Then
                SelectTxt = SelectTxt & " ,ISNULL((SELECT SUM(VLR_TITULO) FROM TB_TITULO_FINANCEIRO " & vbNewLine &
" WHERE " & vbNewLine &
" FLG_TITULO_FINANCEIRO = 'C' AND " & vbNewLine &
" COD_RELACIONADO = @CODCLIENTE AND " & vbNewLine &
" COD_ESTADO_TITULO = 'S' AND " & vbNewLine &
" STS_TITULO_FINANCEIRO = 'A'),0) AS SALDO " & vbNewLine
            Else
                ' Keeps the column list identical in both cases, so a reader of the result can
                ' always ask for SALDO.
                SelectTxt = SelectTxt & " , 0 SALDO " & vbNewLine
            End If

            ' This is the outer query that produces DEBITO. Sales are limited to the client and to
            ' consumers listed in TB_CONSUMIDOR_SEC as related to @CODCONSUMIDOR. For example, if
            ' consumers 10 and 11 have COD_CONSUMIDOR_RELAC = 10, then @CODCONSUMIDOR = 10 totals
            ' the sales of both.
            SelectTxt = SelectTxt & " FROM TB_VENDAS " & vbNewLine &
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
" TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO=TB_VENDAS.DTA_HRA_VENDA " & vbNewLine &
" LEFT OUTER JOIN TB_MEIOS_PAGTO ON " & vbNewLine &
" TB_MEIOS_PAGTO.COD_MEIO_PAGTO=TB_PAGAMENTOS.COD_MEIO_PAGAMENTO " & vbNewLine &
" WHERE " & vbNewLine &
" TB_DADOS_VENDAS.COD_CLIENTE=@CODCLIENTE AND " & vbNewLine &
" TB_DADOS_VENDAS.COD_CONSUMIDOR IN " & vbNewLine &
" (SELECT COD_CONSUMIDOR " & vbNewLine &
" FROM TB_CONSUMIDOR_SEC " & vbNewLine &
" WHERE " & vbNewLine &
" COD_CLIENTE = @CODCLIENTE AND " & vbNewLine &
" COD_CONSUMIDOR_RELAC =@CODCONSUMIDOR) AND " & vbNewLine &
" TB_VENDAS.STS_VENDA = @STSVENDA AND " & vbNewLine &
" TB_MEIOS_PAGTO.FLAG_FATURAVEL=@FLAGFATURAVEL"
            Return SelectTxt
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' The select text is chosen by tpChar. 'A' matches the external code, 'C' the client code, 'P'
    ''' CNPJ_CPF, and 'F' the fax, all exactly. 'O' is a substring match on phone or mobile, 'E' a
    ''' substring match on mobile only, and 'N' a prefix match on NOME_FANTASIA. 'T' applies no
    ''' search term. Every letter case also adds a status filter. The property is untyped, so the
    ''' value comes back as Object holding a String.
    ''' </summary>
    Public Shared ReadOnly Property selectClienteProperty(Optional ByVal pesquisaString As String = "", Optional ByVal statusString As String = "", Optional ByVal tpChar As Char = Nothing, Optional ByVal sSetor As String = "")
        Get
            ' Doubles each single quote, so that O'Neil becomes O''Neil and the value stays inside
            ' the quoted literal it is spliced into.
            pesquisaString = Replace(pesquisaString, "'", "''")
            Dim selectString As String = New [String]("".ToCharArray)
            ' Base SELECT, shared by every search mode. The TB_FABRICANTE columns get a
            ' _TRANSPORTADORA suffix so they don't collide with names already supplied by
            ' TB_CLIENTE.*.
            selectString = " SELECT  " & vbNewLine &
    " TB_CLIENTE.*, " & vbNewLine &
    " TB_CONTATO.NOME_CONTATO,  " & vbNewLine &
    " TB_CONTATO.DSC_CONTATO, " & vbNewLine &
    " TB_CONTATO.NS_CONTATO, " & vbNewLine &
    " TB_CONTATO.COD_TIPO_CONTATO, " & vbNewLine &
    " TB_TIPO_CONTATO.DSC_TIPO_CONTATO, " & vbNewLine &
    " TB_PROMOCAO.DSC_PROMOCAO, " & vbNewLine &
    " TB_TIPO_DESCONTO.DSC_TIPO_DESCONTO, " & vbNewLine &
    " TB_TIPO_DESCONTO.COD_TIPO_DESCONTO, " & vbNewLine &
    " TB_TIPO_CLIENTE.DSC_TIPO_CLIENTE, " & vbNewLine &
    " TB_UF.DSC_UF, " & vbNewLine &
    " TB_GRUPO.DSC_GRUPO, " & vbNewLine &
    " TB_SETOR.DSC_SETOR, " & vbNewLine &
    " TB_TIPO_DOCUMENTO.DSC_TIPO_DOCUMENTO, " & vbNewLine &
    " TB_CEP.COD_MUNICIPIO, " & vbNewLine &
    " TB_FABRICANTE.COD_FABRICANTE AS COD_TRANSPORTADORA, " & vbNewLine &
    " TB_FABRICANTE.COD_INTERNO AS COD_INTERNO_TRANSPORTADORA, " & vbNewLine &
    " TB_FABRICANTE.DSC_BAIRRO AS DSC_BAIRRO_TRANSPORTADORA, " & vbNewLine &
    " TB_FABRICANTE.DSC_ENDERECO AS DSC_ENDERECO_TRANSPORTADORA, " & vbNewLine &
    " TB_FABRICANTE.DSC_FANTASIA AS DSC_FANTASIA_TRANSPORTADORA, " & vbNewLine &
    " TB_FABRICANTE.DSC_MUNICIPIO AS DSC_MUNICIPIO_TRANSPORTADORA, " & vbNewLine &
    " TB_FABRICANTE.DSC_RAZAO AS DSC_RAZAO_TRANSPORTADORA, " & vbNewLine &
    " TB_FABRICANTE.COD_ORGAO AS COD_ORGAO_TRANSPORTADORA, " & vbNewLine &
    " TB_FABRICANTE.COD_ORGAOUF AS COD_ORGAO_UF_TRANSPORTADORA, " & vbNewLine &
    " TB_FABRICANTE.NRO_CEP AS NRO_CEP_TRANSPORTADORA, " & vbNewLine &
    " TB_FABRICANTE.CNPJCPF AS CNPJCPF_TRANSPORTADORA, " & vbNewLine &
    " TB_FABRICANTE.INSCRICAO_ESTADUAL AS INSCRICAO_ESTADUAL_TRANSPORTADORA, " & vbNewLine &
    " TB_FABRICANTE.DDD_FAX AS DDD_FAX_TRANSPORTADORA, " & vbNewLine &
    " TB_FABRICANTE.NRO_FAX AS NRO_FAX_TRANSPORTADORA, " & vbNewLine &
    " TB_FABRICANTE.DDD_TELEFONE AS DDD_TELEFONE_TRANSPORTADORA, " & vbNewLine &
    " TB_FABRICANTE.NRO_TELEFONE AS NRO_TELEFONE_TRANSPORTADORA, " & vbNewLine &
    " TB_FABRICANTE.STATUS_FABRICANTE AS STATUS_TRANSPORTADORA, " & vbNewLine &
    " TB_FABRICANTE.COD_TIPO_FABRICANTE, " & vbNewLine &
    " TB_FABRICANTE.DDD_CELULAR AS DDD_CELULAR_TRANSPORTADORA, " & vbNewLine &
    " TB_FABRICANTE.NRO_CELULAR AS NRO_CELULAR_TRANSPORTADORA," & vbNewLine &
    " TB_FABRICANTE.NRO_AGENCIA AS NRO_AGENCIA_TRANSPORTADORA, " & vbNewLine &
    " TB_FABRICANTE.NRO_CONTA AS NRO_CONTA_TRANSPORTADORA, " & vbNewLine &
    " TB_FABRICANTE.DSC_EMAIL AS DSC_EMAIL_TRANSPORTADORA, " & vbNewLine &
    " TB_FABRICANTE.DSC_SITE AS DSC_SITE_TRANSPORTADORA, " & vbNewLine &
    " TB_FABRICANTE.UF AS UF_TRANSPORTADORA, " & vbNewLine &
    " TB_FABRICANTE.NRO_BANCO AS NRO_BANCO_TRANSPORTADORA" & vbNewLine &
    " FROM TB_CLIENTE " & vbNewLine &
    " LEFT OUTER JOIN TB_CONTATO ON " & vbNewLine &
    " TB_CLIENTE.COD_CLIENTE = TB_CONTATO.COD_CLIENTE AND " & vbNewLine &
    " TB_CONTATO.NS_CONTATO = (SELECT TOP 1 NS_CONTATO FROM TB_CONTATO WHERE COD_CLIENTE = TB_CLIENTE.COD_CLIENTE) " & vbNewLine &
    " LEFT OUTER JOIN TB_TIPO_CONTATO ON " & vbNewLine &
    " TB_CONTATO.COD_TIPO_CONTATO = TB_TIPO_CONTATO.COD_TIPO_CONTATO " & vbNewLine &
    " LEFT OUTER JOIN TB_PROMOCAO ON " & vbNewLine &
    " TB_CLIENTE.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO " & vbNewLine &
    " LEFT OUTER JOIN TB_TIPO_DESCONTO ON " & vbNewLine &
    " TB_CLIENTE.COD_TIPO_DESCONTO = TB_TIPO_DESCONTO.COD_TIPO_DESCONTO " & vbNewLine &
    " LEFT OUTER JOIN TB_TIPO_CLIENTE ON " & vbNewLine &
    " TB_CLIENTE.COD_TIPO_CLIENTE=TB_TIPO_CLIENTE.COD_TIPO_CLIENTE " & vbNewLine &
    " LEFT OUTER JOIN TB_UF ON " & vbNewLine &
    " TB_CLIENTE.UF=TB_UF.UF " & vbNewLine &
    " LEFT OUTER JOIN TB_GRUPO ON " & vbNewLine &
    " TB_CLIENTE.COD_GRUPO=TB_GRUPO.COD_GRUPO " & vbNewLine &
    " LEFT OUTER JOIN TB_SETOR ON " & vbNewLine &
    " TB_CLIENTE.COD_SETOR=TB_SETOR.COD_SETOR " & vbNewLine &
    " LEFT OUTER JOIN TB_TIPO_DOCUMENTO ON " & vbNewLine &
    " TB_CLIENTE.COD_TIPO_DOCUMENTO=TB_TIPO_DOCUMENTO.COD_TIPO_DOCUMENTO " & vbNewLine &
    " LEFT OUTER JOIN TB_CEP ON " & vbNewLine &
    " TB_CLIENTE.NRO_CEP = TB_CEP.NRO_CEP " & vbNewLine &
    " LEFT OUTER JOIN TB_FABRICANTE ON " & vbNewLine &
    " TB_FABRICANTE.COD_FABRICANTE = TB_CLIENTE.COD_FABRICANTE "

            ' Chr(0), the value of tpChar when it is omitted, returns the bare join before the
            ' WHERE, sector and ORDER BY steps. A letter not listed here adds no WHERE clause and
            ' continues to the sector and ordering steps.
            Dim letter As Char = tpChar
            Select Case letter
                ' Every letter case below follows the same status rule. A statusString of two or
                ' more characters goes through AdcionarClausulas, and the resulting text is used
                ' as the condition. A single character is compared directly, so "A" gives
                ' TB_CLIENTE.STATUS_CLIENTE='A'. An empty statusString makes statusString(0)
                ' throw, because there is no first character.
                Case "A"c
                    Dim clausula As Object
                    'pesquisa Codigo Externo
                    selectString = selectString & "WHERE TB_CLIENTE.COD_EXTERNO ='" & pesquisaString & "'" & vbNewLine &
                                " AND "

                    'adiciono status
                    If statusString.Length >= 2 Then
                        ' statusString is passed through the Object variable clausula and read
                        ' back after the call. Whatever AdcionarClausulas leaves in clausula
                        ' becomes the status condition.
                        clausula = statusString
                        AdcionarClausulas(clausula)
                        statusString = CStr(clausula)
                        selectString = selectString & "(" & statusString & ") "
                    Else
                        selectString = selectString & "TB_CLIENTE.STATUS_CLIENTE='" & statusString(0) & "' "
                    End If

                ' Same exact-match pattern as 'A', applied to COD_CLIENTE.
                Case "C"c
                    Dim clausula As Object
                    'pesquisa Codigo
                    selectString = selectString & "WHERE TB_CLIENTE.COD_CLIENTE='" & pesquisaString & "'" & vbNewLine &
                                " AND "
                    'adiciono status
                    If statusString.Length >= 2 Then
                        clausula = statusString
                        AdcionarClausulas(clausula)
                        statusString = CStr(clausula)
                        selectString = selectString & "(" & statusString & ") "
                    Else
                        selectString = selectString & "TB_CLIENTE.STATUS_CLIENTE='" & statusString(0) & "' "
                    End If

                ' The leading and trailing % signs make this a substring search. For example,
                ' "9988" finds both 5599887766 in NRO_FONE and 1199881234 in NRO_CELULAR.
                Case "O"c
                    Dim clausula As Object
                    'pesquisa Telefone Celular
                    selectString = selectString & "WHERE (TB_CLIENTE.NRO_FONE like '%" & pesquisaString & "%' OR TB_CLIENTE.NRO_CELULAR like '%" & pesquisaString & "%')" & vbNewLine & _
                        " AND "
                    'adiciono status
                    If statusString.Length >= 2 Then
                        clausula = statusString
                        AdcionarClausulas(clausula)
                        statusString = CStr(clausula)
                        ' In this branch the expanded status text is appended as it is, without
                        ' the parentheses the other branches put around it.
                        selectString = selectString & statusString
                    Else
                        selectString = selectString & "TB_CLIENTE.STATUS_CLIENTE='" & statusString(0) & "' "
                    End If

                ' Exact match on NRO_FAX.
                Case "F"c
                    Dim clausula As Object
                    'pesquisa Fax
                    selectString = selectString & "WHERE TB_CLIENTE.NRO_FAX='" & pesquisaString & "'" & vbNewLine & _
                        " AND "
                    'adiciono status
                    If statusString.Length >= 2 Then
                        clausula = statusString
                        AdcionarClausulas(clausula)
                        statusString = CStr(clausula)
                        selectString = selectString & "(" & statusString & ") "
                    Else
                        selectString = selectString & "TB_CLIENTE.STATUS_CLIENTE='" & statusString(0) & "' "
                    End If
                ' Substring match on NRO_CELULAR alone, unlike 'O', which also checks NRO_FONE.
                Case "E"c
                    Dim clausula As Object
                    'pesquisa Celular
                    selectString = selectString & "WHERE TB_CLIENTE.NRO_CELULAR LIKE '%" & pesquisaString & "%'" & vbNewLine &
                                " AND "
                    'adiciono status
                    If statusString.Length >= 2 Then
                        clausula = statusString
                        AdcionarClausulas(clausula)
                        statusString = CStr(clausula)
                        selectString = selectString & "(" & statusString & ") "
                    Else
                        selectString = selectString & "TB_CLIENTE.STATUS_CLIENTE='" & statusString(0) & "' "
                    End If

                ' Exact match on CNPJ_CPF, so the search text must be formatted the same way the
                ' column stores it.
                Case "P"c
                    Dim clausula As Object
                    'pesquisa Cnpj/Cpf
                    selectString = selectString & "WHERE TB_CLIENTE.CNPJ_CPF= '" & pesquisaString & "' AND "
                    'adiciono status
                    If statusString.Length >= 2 Then
                        clausula = statusString
                        AdcionarClausulas(clausula)
                        statusString = CStr(clausula)
                        selectString = selectString & "(" & statusString & ") "
                    Else
                        selectString = selectString & "TB_CLIENTE.STATUS_CLIENTE='" & statusString(0) & "' "
                    End If

                ' Prefix match only: "JO" becomes LIKE 'JO%', which finds JOAO but not MAJOR.
                Case "N"c
                    Dim clausula As Object
                    'pesquisa nome fantasia
                    selectString = selectString & "WHERE TB_CLIENTE.NOME_FANTASIA LIKE '" & pesquisaString & "%' AND "
                    'adiciono status
                    If statusString.Length >= 2 Then
                        clausula = statusString
                        AdcionarClausulas(clausula)
                        statusString = CStr(clausula)
                        selectString = selectString & "(" & statusString & ") "
                    Else
                        selectString = selectString & " TB_CLIENTE.STATUS_CLIENTE='" & statusString(0) & "' "
                    End If

                ' 'T' has no search term, so the status condition alone opens the WHERE clause,
                ' and pesquisaString is ignored.
                Case "T"c
                    Dim clausula As Object
                    'pesquisa Tudo + Status
                    'adiciono status
                    If statusString.Length >= 2 Then
                        clausula = statusString
                        AdcionarClausulas(clausula)
                        statusString = CStr(clausula)
                        selectString = selectString & "WHERE " & statusString & " "
                    Else
                        selectString = selectString & "WHERE TB_CLIENTE.STATUS_CLIENTE='" & statusString(0) & "' "
                    End If

                Case Chr(0)
                    Return selectString
            End Select

            ' sSetor is placed verbatim inside IN (...), so it must already be a comma-separated
            ' list of SQL literals such as '01','02'. ISNULL maps clients with no sector to '', so
            ' including '' in the list selects them.
            If sSetor <> String.Empty Then
                ' After a letter case has run, a WHERE already exists, so the sector filter is
                ' joined with AND.
                If tpChar = String.Empty Then
                    selectString &= " WHERE " & vbNewLine &
                        " ISNULL(TB_CLIENTE.COD_SETOR,'') IN (" & sSetor & ") "
                Else
                    selectString &= " AND " & vbNewLine &
                        " ISNULL(TB_CLIENTE.COD_SETOR,'') IN (" & sSetor & ") "
                End If
            End If

            ' Reached for every tpChar except Chr(0), which returned earlier without this
            ' ordering.
            selectString &= " ORDER BY NOME_FANTASIA"
            Return selectString
        End Get
    End Property

    ''' <summary>
    ''' Lists the secondary consumers related to codConsumidorString under a client. COD_CONSUMIDOR
    ''' &lt;&gt; COD_CONSUMIDOR_RELAC removes the row where a consumer points to itself. tpChar adds
    ''' a filter: 'C' an exact dependent code, 'N' a name prefix, 'T' nothing extra, and 'A'
    ''' FLAG_BLOQUEIO = 'A'. Any other letter returns String.Empty.
    ''' </summary>
    Public Shared ReadOnly Property selectDepDepProperty(ByVal codClienteString As String, _
                                                         ByVal codConsumidorString As String, ByVal pesquisaString As String, ByVal tpChar As [Char]) As Object
        Get
            ' All three inputs are spliced into quoted literals, so each has its single quotes
            ' doubled first.
            codClienteString = Replace(codClienteString, "'", "''")
            codConsumidorString = Replace(codConsumidorString, "'", "''")
            pesquisaString = Replace(pesquisaString, "'", "''")
            Dim selectString As String = New [String]("".ToCharArray)
            selectString = "Select " & vbNewLine &
                            "* " & vbNewLine &
                            "From " & vbNewLine &
                            "TB_CONSUMIDOR_SEC " & vbNewLine &
                            "Where " & vbNewLine &
                            "COD_CLIENTE='" & codClienteString & "' And " & vbNewLine &
                            "COD_CONSUMIDOR_RELAC='" & codConsumidorString & "' And " & vbNewLine &
                            "COD_CONSUMIDOR <> COD_CONSUMIDOR_RELAC "


            Dim letter As Char = tpChar
            Select Case letter
                ' Exact match on COD_DEPENDENTE. Every branch orders the list by consumer name.
                Case "C"c
                    'pesquisa Codigo
                    Return selectString & " AND COD_DEPENDENTE='" & pesquisaString & "' ORDER BY NOME_CONSUMIDOR"

                Case "N"c
                    'pesquisa Nome
                    Return selectString & " AND NOME_CONSUMIDOR LIKE '" & pesquisaString & "%' ORDER BY NOME_CONSUMIDOR"

                Case "T"c
                    'pesquisa Tudo + Status
                    Return selectString & " ORDER BY NOME_CONSUMIDOR"

                Case "A"c
                    Return selectString & " AND FLAG_BLOQUEIO = 'A' ORDER BY NOME_CONSUMIDOR"

                ' An unrecognised letter, including Chr(0), yields an empty string rather than the
                ' unfiltered list.
                Case Else
                    Return String.Empty
            End Select
        End Get
    End Property


    ''' <summary>
    ''' Lists principal consumers of a client together with their matching TB_CONSUMIDOR_SEC row,
    ''' plus UF, group and sector descriptions. tpChar picks the filter and ordering. Any letter
    ''' other than 'A', 'C', 'N', 'T' or Chr(0) returns String.Empty.
    ''' </summary>
    Public Shared ReadOnly Property selectDependProperty(ByVal codClienteString As String, _
                                                ByVal pesquisaString As String, _
                                                ByVal tpChar As [Char], _
                                                ByVal Status As String) As Object
        Get
            codClienteString = Replace(codClienteString, "'", "''")
            pesquisaString = Replace(pesquisaString, "'", "''")
            ' The join on both COD_CLIENTE and COD_CONSUMIDOR pairs each principal with the
            ' secondary rows that carry its own consumer code.
            Dim selectString As String = " SELECT " & vbNewLine &
                                         " TB_CONSUMIDOR_PRINC.*,  " & vbNewLine &
                                         " TB_UF.DSC_UF, " & vbNewLine &
                                         " TB_GRUPO.DSC_GRUPO, " & vbNewLine &
                                         " TB_SETOR.DSC_SETOR, " & vbNewLine &
                                         " TB_CONSUMIDOR_SEC.* " & vbNewLine &
                                         " FROM TB_CONSUMIDOR_PRINC " & vbNewLine &
                                         " LEFT OUTER JOIN TB_CONSUMIDOR_SEC ON " & vbNewLine &
                                         " TB_CONSUMIDOR_PRINC.COD_CLIENTE = TB_CONSUMIDOR_SEC.COD_CLIENTE AND " & vbNewLine &
                                         " TB_CONSUMIDOR_PRINC.COD_CONSUMIDOR = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR " & vbNewLine &
                                         " LEFT OUTER JOIN TB_UF ON " & vbNewLine &
                                         " TB_CONSUMIDOR_PRINC.UF = TB_UF.UF " & vbNewLine &
                                         " LEFT OUTER JOIN TB_GRUPO ON " & vbNewLine &
                                         " TB_CONSUMIDOR_PRINC.COD_GRUPO = TB_GRUPO.COD_GRUPO " & vbNewLine &
                                         " LEFT OUTER JOIN TB_SETOR ON " & vbNewLine &
                                         " TB_CONSUMIDOR_PRINC.COD_SETOR = TB_SETOR.COD_SETOR " & vbNewLine &
                                         " WHERE " & vbNewLine &
                                         " TB_CONSUMIDOR_PRINC.COD_CLIENTE='" & codClienteString & "' "
            ' Status is concatenated directly between the client filter and an AND in every
            ' branch. Whatever it holds after this call must therefore fit there as a fragment; an
            ' empty string yields "...COD_CLIENTE='x' AND ...".
            AdcionarClaususlasDep(Status)
            Dim letter As Char = tpChar
            Select Case letter
                ' Keeps only each consumer's own secondary row, where COD_CONSUMIDOR equals
                ' COD_CONSUMIDOR_RELAC, and whose dependent code ISNUMERIC accepts. Ordering is
                ' numeric after dots are stripped, so "1.234" sorts as 1234 and "10" comes after
                ' "9" instead of before it.
                Case "A"c 'código DEP

                    Return selectString & Status & "AND TB_CONSUMIDOR_SEC.COD_CONSUMIDOR = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR_RELAC AND " & vbNewLine &
                                                  " ISNUMERIC(COD_DEPENDENTE) = 1 " & vbNewLine &
                                                  " ORDER BY CONVERT(BIGINT,REPLACE(TB_CONSUMIDOR_SEC.COD_DEPENDENTE,'.','')) "

                ' Since the join already equates PRINC.COD_CONSUMIDOR with SEC.COD_CONSUMIDOR,
                ' this condition also selects only self-related secondary rows, then filters on an
                ' exact COD_DEPENDENTE.
                Case "C"c
                    'pesquisa Codigo
                    Return selectString & Status & " AND TB_CONSUMIDOR_PRINC.COD_CONSUMIDOR=TB_CONSUMIDOR_SEC.COD_CONSUMIDOR_RELAC " & vbNewLine &
                            " AND TB_CONSUMIDOR_SEC.COD_DEPENDENTE='" & pesquisaString & "' " & vbNewLine &
                            " ORDER BY TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR"

                ' Name prefix search on the secondary row. It has no self-relation condition, so
                ' dependents pointing to another consumer are included.
                Case "N"c
                    Return selectString & Status & "AND TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR LIKE '" & pesquisaString & "%' ORDER BY TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR"

                ' Ordering by FLAG_BLOQUEIO first groups consumers by that flag, then sorts
                ' alphabetically within each group.
                Case "T"c
                    'pesquisa Tudo + Status
                    Return selectString & Status & "AND TB_CONSUMIDOR_SEC.COD_CONSUMIDOR = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR_RELAC " & vbNewLine &
                            " ORDER BY TB_CONSUMIDOR_SEC.FLAG_BLOQUEIO, TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR"
                ' Same rows as 'T', but ordered by name only. pesquisaString is not used here or
                ' in 'A' and 'T'.
                Case Chr(0)
                    Return selectString & Status & "AND TB_CONSUMIDOR_SEC.COD_CONSUMIDOR = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR_RELAC " & vbNewLine &
                                                   " ORDER BY TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR"
                Case Else
                    Return String.Empty
            End Select

        End Get
    End Property

    ''' <summary>
    ''' Looks up a caller by one value across clients and principal consumers. A client matches by
    ''' exact CNPJ_CPF or a substring of NRO_FONE or NRO_CELULAR; a consumer matches by exact CPF or
    ''' a substring of NRO_FONE. An empty sDados turns each LIKE into '%%', which matches every
    ''' non-null phone.
    ''' </summary>
    Public Shared ReadOnly Property selectIdentificaChamada(ByVal sDados As String) As Object
        Get
            sDados = Replace(sDados, "'", "''")
            Dim selectString As String = New [String]("".ToCharArray)
            Dim selectStringReturn As String

            ' Both halves of the UNION return the same columns in the same order, with '' filling
            ' columns one side lacks. ONDE is '0' for clients and '9' for consumers, so ORDER BY
            ' ONDE, NOME lists clients first. UNION also drops rows that come out identical. The
            ' contact name is returned under the alias E_MAIL.
            selectStringReturn = "SELECT " & vbNewLine &
" TB_CLIENTE.COD_CLIENTE, " & vbNewLine &
" '' AS COD_CONSUMIDOR, " & vbNewLine &
" '' AS COD_CONSUMIDOR_RELAC, " & vbNewLine &
" TB_CLIENTE.CNPJ_CPF, " & vbNewLine &
" TB_CLIENTE.RAZAO_SOCIAL AS NOME, " & vbNewLine &
" TB_CLIENTE.NOME_FANTASIA AS NOME_FANTASIA, " & vbNewLine &
" TB_CLIENTE.NOME_LOGRADOURO, " & vbNewLine &
" TB_CLIENTE.NRO_IMOVEL, " & vbNewLine &
" TB_CLIENTE.BAIRRO, " & vbNewLine &
" TB_CLIENTE.MUNICIPIO, " & vbNewLine &
" TB_CLIENTE.UF, " & vbNewLine &
" TB_CLIENTE.NRO_DDD, " & vbNewLine &
" TB_CLIENTE.NRO_FONE, " & vbNewLine &
" TB_CLIENTE.NRO_CELULAR, " & vbNewLine &
" TB_CLIENTE.NRO_CEP, " & vbNewLine &
" TB_CONTATO.NOME_CONTATO AS E_MAIL, " & vbNewLine &
" TB_CLIENTE.STATUS_CLIENTE, " & vbNewLine &
" TB_TIPO_CLIENTE.DSC_TIPO_CLIENTE, " & vbNewLine &
" '0' AS ONDE " & vbNewLine &
" FROM  TB_CLIENTE " & vbNewLine &
" LEFT OUTER JOIN TB_TIPO_CLIENTE ON " & vbNewLine &
" TB_CLIENTE.COD_TIPO_CLIENTE=TB_TIPO_CLIENTE.COD_TIPO_CLIENTE " & vbNewLine &
" LEFT OUTER JOIN TB_CONTATO ON " & vbNewLine &
" TB_CLIENTE.COD_CLIENTE = TB_CONTATO.COD_CLIENTE AND " & vbNewLine &
" TB_CONTATO.NS_CONTATO = (SELECT TOP 1 NS_CONTATO FROM TB_CONTATO WHERE COD_CLIENTE = TB_CLIENTE.COD_CLIENTE) " & vbNewLine &
" WHERE " & vbNewLine &
" TB_CLIENTE.CNPJ_CPF = '" & sDados & "' OR " & vbNewLine &
" TB_CLIENTE.NRO_FONE LIKE '%" & sDados & "%' OR " & vbNewLine &
" TB_CLIENTE.NRO_CELULAR LIKE '%" & sDados & "%' " & vbNewLine &
" UNION " & vbNewLine &
" SELECT " & vbNewLine &
" CP.COD_CLIENTE, " & vbNewLine &
" CP.COD_CONSUMIDOR, " & vbNewLine &
" CS.COD_CONSUMIDOR_RELAC, " & vbNewLine &
" CPF AS CNPJ_CPF, " & vbNewLine &
" NOME_CONSUMIDOR AS NOME, " & vbNewLine &
" NOME_CONSUMIDOR AS NOME_FANTASIA, " & vbNewLine &
" NOME_LOGRADOURO, " & vbNewLine &
" NRO_IMOVEL, " & vbNewLine &
" BAIRRO, " & vbNewLine &
" MUNICIPIO, " & vbNewLine &
" UF, " & vbNewLine &
" '' AS NRO_DDD, " & vbNewLine &
" NRO_FONE, " & vbNewLine &
" '' AS NRO_CELULAR, " & vbNewLine &
" NRO_CEP, " & vbNewLine &
" '' AS E_MAIL, " & vbNewLine &
" '' AS STATUS_CLIENTE, " & vbNewLine &
" '' AS DSC_TIPO_CLIENTE, " & vbNewLine &
" '9' AS ONDE " & vbNewLine &
" FROM  TB_CONSUMIDOR_PRINC CP " & vbNewLine &
" LEFT OUTER JOIN TB_CONSUMIDOR_SEC CS ON " & vbNewLine &
" CS.COD_CLIENTE = CP.COD_CLIENTE AND  CS.COD_CONSUMIDOR = CP.COD_CONSUMIDOR " & vbNewLine &
" WHERE " & vbNewLine &
" CPF = '" & sDados & "' OR " & vbNewLine &
" NRO_FONE LIKE '%" & sDados & "%' " & vbNewLine &
" ORDER BY  ONDE, NOME " & vbNewLine
            Return selectStringReturn
        End Get
    End Property
    Public Shared Function Setor(Optional ByVal sTipo As String = "") As String
        Try
            Dim SelectTxt As String
            SelectTxt = "SELECT " & vbNewLine & _
" COD_SETOR, " & vbNewLine & _
" DSC_SETOR, " & vbNewLine & _
" DTA_ULT_ALTERACAO " & vbNewLine & _
" FROM TB_SETOR "
            ' ToUpper makes "c" and "d" behave like "C" and "D". A Nothing sTipo throws here, and
            ' the Catch turns that into String.Empty.
            Select Case sTipo.ToUpper
                Case "C"
                    SelectTxt = SelectTxt & " WHERE " & vbNewLine & _
" COD_SETOR=@PESQUISA"
                Case "D"
                    SelectTxt = SelectTxt & " WHERE " & vbNewLine & _
" DSC_SETOR=@PESQUISA"
            End Select
            ' The ORDER BY is appended after the optional WHERE, so it stays last whichever case
            ' ran.
            SelectTxt = SelectTxt & " ORDER BY DSC_SETOR "

            Return SelectTxt
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    Public Shared Function Tipo_Cliente(ByVal sTipo As String) As String
        Try
            Dim SelectTxt As String
            SelectTxt = " SELECT " & vbNewLine & _
" COD_TIPO_CLIENTE, " & vbNewLine & _
" DSC_TIPO_CLIENTE, " & vbNewLine & _
" DTA_ULT_ALTERACAO " & vbNewLine & _
" FROM TB_TIPO_CLIENTE "
            ' Any value other than "C" or "D", including "", leaves the query unfiltered.
            Select Case sTipo.ToUpper
                Case "C"
                    SelectTxt = SelectTxt & " WHERE " & vbNewLine & _
" COD_TIPO_CLIENTE=@PESQUISA"
                Case "D"
                    SelectTxt = SelectTxt & " WHERE " & vbNewLine & _
" DSC_TIPO_CLIENTE=@PESQUISA"
            End Select
            SelectTxt = SelectTxt & " ORDER BY DSC_TIPO_CLIENTE "

            Return SelectTxt
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Contact-type lookup. It returns only code and description, with no DTA_ULT_ALTERACAO column,
    ''' and sTipo defaults to "", which gives every row.
    ''' </summary>
    Public Shared Function Tipo_Contato(Optional ByVal sTipo As String = "") As String
        Try
            Dim SelectTxt As String
            SelectTxt = "SELECT " & vbNewLine & _
" COD_TIPO_CONTATO, " & vbNewLine & _
" DSC_TIPO_CONTATO " & vbNewLine & _
" FROM TB_TIPO_CONTATO "
            ' "C" binds @PESQUISA against the code and "D" against the description, after
            ' upper-casing the selector.
            Select Case sTipo.ToUpper
                Case "C"
                    SelectTxt = SelectTxt & " WHERE " & vbNewLine & _
" COD_TIPO_CONTATO=@PESQUISA"
                Case "D"
                    SelectTxt = SelectTxt & " WHERE " & vbNewLine & _
" DSC_TIPO_CONTATO=@PESQUISA"
            End Select
            SelectTxt = SelectTxt & " ORDER BY DSC_TIPO_CONTATO "

            Return SelectTxt
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Discount-type lookup, also without DTA_ULT_ALTERACAO. sTipo is required, and a Nothing value
    ''' returns String.Empty through the Catch.
    ''' </summary>
    Public Shared Function Tipo_Desconto(ByVal sTipo As String) As String
        Try
            Dim SelectTxt As String
            SelectTxt = " SELECT " & vbNewLine & _
" COD_TIPO_DESCONTO, " & vbNewLine & _
" DSC_TIPO_DESCONTO " & vbNewLine & _
" FROM TB_TIPO_DESCONTO "
            ' Selects the code or description filter. Anything else leaves the full table ordered
            ' by description.
            Select Case sTipo.ToUpper
                Case "C"
                    SelectTxt = SelectTxt & " WHERE " & vbNewLine & _
" COD_TIPO_DESCONTO=@PESQUISA "
                Case "D"
                    SelectTxt = SelectTxt & " WHERE " & vbNewLine & _
" DSC_TIPO_DESCONTO=@PESQUISA "
            End Select
            SelectTxt = SelectTxt & " ORDER BY DSC_TIPO_DESCONTO "

            Return SelectTxt
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Document-type lookup with the same selector rules. It includes DTA_ULT_ALTERACAO, and stipo
    ''' defaults to "", which lists all rows.
    ''' </summary>
    Public Shared Function Tipo_Documento(Optional ByVal stipo As String = "") As String
        Try
            Dim SelectTxt As String
            SelectTxt = " SELECT " & vbNewLine & _
" COD_TIPO_DOCUMENTO, " & vbNewLine & _
" DSC_TIPO_DOCUMENTO, " & vbNewLine & _
" DTA_ULT_ALTERACAO " & vbNewLine & _
" FROM TB_TIPO_DOCUMENTO "
            ' "C" filters by COD_TIPO_DOCUMENTO and "D" by DSC_TIPO_DOCUMENTO, both bound through
            ' @PESQUISA.
            Select Case stipo.ToUpper
                Case "C"
                    SelectTxt = SelectTxt & " WHERE " & vbNewLine & _
" COD_TIPO_DOCUMENTO=@PESQUISA"
                Case "D"
                    SelectTxt = SelectTxt & " WHERE " & vbNewLine & _
" DSC_TIPO_DOCUMENTO=@PESQUISA"
            End Select
            SelectTxt = SelectTxt & " ORDER BY DSC_TIPO_DOCUMENTO"

            Return SelectTxt
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

End Class
