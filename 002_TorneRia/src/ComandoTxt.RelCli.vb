' Builds SQL Server query text for client reports and returns it as a string for the caller to
' run. Every function gathers its clauses into one local string and returns an empty string if an
' exception is raised while building it. RelCli001 and the RelCli005 "A" branch read shared filter
' values from Formrelcli (sGrupo, sSetor, sTipo, sSexo), so those fields must be set before the
' call. Most quotes in those filters are escaped by doubling them. RelCli009 instead uses named
' parameters that the caller must bind.
Partial Public Class ComandoTxt
    ''' <summary>
    ''' Builds the client list query, filtered by status and by the Formrelcli filters. sDtInicio,
    ''' sDtFinal and sCodLoja take no part in the text, so the date overload below is the one that
    ''' filters by inclusion date. When bPontos is True, the points data is joined in and the query
    ''' keeps only clients flagged for it.
    ''' </summary>
    Public Shared Function RelCli001(ByVal sStatus As String, ByVal sDtInicio As String, ByVal sDtFinal As String, ByVal bPontos As Boolean, ByVal sCodLoja As String) As String
        Dim sReturn As String
        Try
            sReturn = " SELECT " & vbCrLf & _
                        " TB_CLIENTE.COD_CLIENTE, " & vbCrLf
            ' In points mode, the secondary consumer's name replaces the fantasy name when one
            ' exists, and the CPF comes from the primary consumer in that case. The CASE tests the
            ' same NULL as the ISNULL, so the name and the document always come from the same
            ' source.
            If bPontos Then
                sReturn += " ISNULL(TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR, TB_CLIENTE.NOME_FANTASIA) AS NOME_FANTASIA, " & vbCrLf & _
                           " (CASE " & vbCrLf & _
                           " WHEN TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR IS NULL THEN " & vbCrLf & _
                           " TB_CLIENTE.CNPJ_CPF " & Chr(13) & Chr(10) & _
                           " ELSE " & Chr(13) & Chr(10) & _
                           " TB_CONSUMIDOR_PRINC.CPF " & vbCrLf & _
                           " END) AS CPF, " & vbCrLf
            Else
                sReturn += " TB_CLIENTE.NOME_FANTASIA, " & vbCrLf & _
                           " TB_CLIENTE.CNPJ_CPF AS CPF, " & vbCrLf
            End If
            ' The fixed column block is shared by both modes. The EMAIL column takes the contact
            ' name of one row whose DSC_CONTATO is 'EMAIL', and TOP 1 keeps the subquery scalar
            ' when a client has several. VENCIMENTO is always an empty literal.
            sReturn += " TB_CLIENTE.DTA_INCLUSAO, " & vbCrLf & _
                        " TB_CLIENTE.COD_GRUPO, " & vbCrLf & _
                        " TB_CLIENTE.COD_SETOR, " & vbCrLf & _
                        " TB_CLIENTE.COD_TIPO_CLIENTE, " & vbCrLf & _
                        " TB_CLIENTE.STATUS_CLIENTE, " & vbCrLf & _
                        " TB_CLIENTE.DTA_VENCIMENTO, " & vbCrLf & _
                        " TB_CLIENTE.DIAS_CARENCIA AS DIAS_CARENCIA, " & vbCrLf & _
                        " TB_CLIENTE.JUROS_DIA AS JUROS_DIA , " & vbCrLf & _
                        " TB_CLIENTE.ENCARGOS, " & vbCrLf & _
                        " TB_CLIENTE.FLAG_LIMITE_CREDITO, " & vbCrLf & _
                        " TB_CLIENTE.FLAG_VALOR_CORRIGIDO, " & vbCrLf & _
                        " TB_CLIENTE.NRO_FONE, " & vbCrLf & _
                        " TB_CLIENTE.NRO_DDD, " & vbCrLf & _
                        " TB_CLIENTE.NRO_FAX, " & vbCrLf & _
                        " '' AS VENCIMENTO, " & vbCrLf & _
                        " TB_CLIENTE.COD_TIPO_CLIENTE, " & vbCrLf & _
                        " (SELECT TOP 1 TB_CONTATO.NOME_CONTATO " & vbCrLf & _
                        " FROM TB_CONTATO (NOLOCK) " & vbCrLf & _
                        " WHERE " & vbCrLf & _
                        " TB_CONTATO.COD_CLIENTE = TB_CLIENTE.COD_CLIENTE AND " & vbCrLf & _
                        " TB_CONTATO.DSC_CONTATO = 'EMAIL') AS EMAIL, " & vbCrLf & _
                        " TB_CLIENTE.NRO_CELULAR, " & vbCrLf
            ' MILHAGEM exists only in points mode, so readers of the result must not expect this
            ' column otherwise. A client with no TB_BRINDE row gets 0.000 instead of NULL.
            If bPontos Then
                sReturn += " ISNULL(TB_BRINDE.QTD_PONTO, 0.000) AS MILHAGEM," & vbCrLf
            End If
            ' Maps the upper-cased type description to a two-letter code. For example, 'Crediário'
            ' becomes 'CREDIÁRIO' and then 'RE', and any description not listed, or a NULL from
            ' the outer join, gives 'OU'.
            sReturn += " CASE UPPER(TB_TIPO_CLIENTE.DSC_TIPO_CLIENTE)" & vbCrLf & _
                        "     WHEN 'NORMAL' THEN 'NO'" & vbCrLf & _
                        "     WHEN 'CONTA CORRENTE' THEN 'CC'" & vbCrLf & _
                        "     WHEN 'CONVÊNIO' THEN 'CN'" & vbCrLf & _
                        "     WHEN 'CREDIÁRIO' THEN 'RE'" & vbCrLf & _
                        "     WHEN 'PBM' THEN 'PB'" & vbCrLf & _
                        "     ELSE 'OU'" & vbCrLf & _
                        " END  AS DSC_TIPO_CLIENTE" & vbCrLf
            ' VLR_VENDA and VLR_SALDO are constant 0.00 on every row; the query only supplies the
            ' columns.
            sReturn += ", (0.00) AS  VLR_VENDA " & vbCrLf
            sReturn += " , (0.00) AS VLR_SALDO " & vbCrLf & _
                       " FROM TB_CLIENTE  (NOLOCK)" & vbCrLf & _
                       " LEFT OUTER JOIN TB_TIPO_CLIENTE (NOLOCK) ON " & vbCrLf & _
                       " TB_CLIENTE.COD_TIPO_CLIENTE = TB_TIPO_CLIENTE.COD_TIPO_CLIENTE " & vbCrLf
            ' These joins must follow the FROM and the TB_TIPO_CLIENTE join, because the points
            ' columns selected above reference TB_BRINDE and both consumer tables. LEFT JOINs keep
            ' clients that have no points row.
            If bPontos Then
                sReturn += " LEFT JOIN TB_BRINDE (NOLOCK) ON " & vbCrLf & _
                           " TB_BRINDE.COD_CLIENTE = TB_CLIENTE.COD_CLIENTE " & vbCrLf & _
                           " LEFT JOIN TB_CONSUMIDOR_PRINC (NOLOCK) ON " & vbCrLf & _
                           " TB_CONSUMIDOR_PRINC.COD_CONSUMIDOR = TB_BRINDE.COD_CONSUMIDOR " & vbCrLf & _
                           " LEFT JOIN TB_CONSUMIDOR_SEC (NOLOCK) ON " & vbCrLf & _
                           " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR = TB_CONSUMIDOR_PRINC.COD_CONSUMIDOR " & vbCrLf
            End If
            ' The query always gets this WHERE, so each filter below can start with " AND".
            sReturn += " WHERE " & vbCrLf & _
                       " NOME_FANTASIA IS NOT NULL " & vbCrLf

            ' In VB, comparing a Nothing string with String.Empty counts as equal, so a filter
            ' that is unset or empty adds no clause. The text "NULL" in any letter case is a
            ' sentinel meaning that the column is NULL or blank.
            If Formrelcli.sGrupo <> String.Empty Then
                If Formrelcli.sGrupo.ToUpper = "NULL" Then
                    sReturn += " AND (TB_CLIENTE.COD_GRUPO IS NULL OR TB_CLIENTE.COD_GRUPO = '' )" & vbCrLf
                Else
                    ' Doubling single quotes keeps the value inside the SQL literal, so a value of
                    ' O'X becomes 'O''X'.
                    sReturn += " AND TB_CLIENTE.COD_GRUPO = '" & Replace(Formrelcli.sGrupo, "'", "''") & "'" & vbCrLf
                End If
            End If
            If Formrelcli.sSetor <> String.Empty Then
                If Formrelcli.sSetor.ToUpper = "NULL" Then
                    sReturn += " AND (TB_CLIENTE.COD_SETOR IS NULL OR TB_CLIENTE.COD_SETOR = '')" & vbCrLf
                Else
                    sReturn += " AND TB_CLIENTE.COD_SETOR = '" & Replace(Formrelcli.sSetor, "'", "''") & "'" & vbCrLf
                End If
            End If
            If Formrelcli.sTipo <> String.Empty Then
                If Formrelcli.sTipo.ToUpper = "NULL" Then
                    sReturn += " AND (TB_CLIENTE.COD_TIPO_CLIENTE IS NULL OR TB_CLIENTE.COD_TIPO_CLIENTE = '')" & vbCrLf
                Else
                    sReturn += " AND TB_CLIENTE.COD_TIPO_CLIENTE = '" & Replace(Formrelcli.sTipo, "'", "''") & "'" & vbCrLf
                End If
            End If
            ' Only NULL, MASCULINO and FEMININO (any case) add a clause here. Any other sex value
            ' leaves the list unfiltered by sex.
            If Formrelcli.sSexo <> String.Empty Then
                If Formrelcli.sSexo.ToUpper = "NULL" Then
                    sReturn += " AND (TB_CLIENTE.FLAG_SEXO IS NULL OR TB_CLIENTE.FLAG_SEXO = '')" & vbCrLf
                ElseIf Formrelcli.sSexo.ToUpper = "MASCULINO" Then
                    sReturn += " AND TB_CLIENTE.FLAG_SEXO = 'M'" & vbCrLf
                ElseIf Formrelcli.sSexo.ToUpper = "FEMININO" Then
                    sReturn += " AND TB_CLIENTE.FLAG_SEXO = 'F'" & vbCrLf
                End If
            End If
            ' The WHERE added above is already in the text, so this always appends " AND". The
            ' else branch is reached only if that base clause is removed.
            If sReturn.IndexOf("WHERE") >= 0 Then
                sReturn += " AND"
            Else
                sReturn += " WHERE"
            End If
            ' In points mode, the flag test is placed between the " AND" above and the status
            ' test, and it ends with its own AND, so the joins stay valid SQL either way.
            If bPontos Then
                sReturn += " TB_CLIENTE.FLAG_MILHAGEM = 'S'" & vbCrLf & _
                " AND"
            End If
            ' Keeps the requested status plus 'B'. For example, sStatus "a" gives IN ('A','B').
            ' Clients whose code starts with CA, IN, TK, CH or DN are always excluded, and rows
            ' are ordered by TB_CLIENTE.NOME_FANTASIA, not by the consumer-name alias.
            sReturn += " TB_CLIENTE.STATUS_CLIENTE IN ('" & Replace(sStatus.ToUpper(), "'", "''") & "','B')" & vbCrLf & _
            " AND TB_CLIENTE.COD_CLIENTE NOT LIKE ('CA%') " & vbCrLf & _
            " AND TB_CLIENTE.COD_CLIENTE NOT LIKE ('IN%') " & vbCrLf & _
            " AND TB_CLIENTE.COD_CLIENTE NOT LIKE ('TK%') " & vbCrLf & _
            " AND TB_CLIENTE.COD_CLIENTE NOT LIKE ('CH%') " & vbCrLf & _
            " AND TB_CLIENTE.COD_CLIENTE NOT LIKE ('DN%') " & vbCrLf & _
            " ORDER BY TB_CLIENTE.NOME_FANTASIA " & vbCrLf
        Catch ex As Exception
            ' An exception, such as sStatus being Nothing when ToUpper is called, yields an empty
            ' string, which callers must treat as no query.
            sReturn = String.Empty
        End Try
        Return sReturn
    End Function

    ''' <summary>
    ''' Same query as the overload above with the same Formrelcli filters, plus an optional
    ''' inclusion-date range. The parameter order differs (bPontos comes second), so calls resolve
    ''' by argument types.
    ''' </summary>
    Public Shared Function RelCli001(sStatus As String, bPontos As Boolean, sDtInicio As String, sDtFinal As String) As String
        Dim sReturn As String
        Try
            sReturn = " SELECT " & vbCrLf & _
                        " TB_CLIENTE.COD_CLIENTE, " & vbCrLf
            If bPontos Then
                sReturn += " ISNULL(TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR, TB_CLIENTE.NOME_FANTASIA) AS NOME_FANTASIA, " & vbCrLf & _
                           " (CASE " & vbCrLf & _
                           " WHEN TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR IS NULL THEN " & vbCrLf & _
                           " TB_CLIENTE.CNPJ_CPF " & Chr(13) & Chr(10) & _
                           " ELSE " & Chr(13) & Chr(10) & _
                           " TB_CONSUMIDOR_PRINC.CPF " & vbCrLf & _
                           " END) AS CPF, " & vbCrLf
            Else
                sReturn += " TB_CLIENTE.NOME_FANTASIA, " & vbCrLf & _
                           " TB_CLIENTE.CNPJ_CPF AS CPF, " & vbCrLf
            End If
            sReturn += " TB_CLIENTE.DTA_INCLUSAO, " & vbCrLf & _
                        " TB_CLIENTE.COD_GRUPO, " & vbCrLf & _
                        " TB_CLIENTE.COD_SETOR, " & vbCrLf & _
                        " TB_CLIENTE.COD_TIPO_CLIENTE, " & vbCrLf & _
                        " TB_CLIENTE.STATUS_CLIENTE, " & vbCrLf & _
                        " TB_CLIENTE.DTA_VENCIMENTO, " & vbCrLf & _
                        " TB_CLIENTE.DIAS_CARENCIA AS DIAS_CARENCIA, " & vbCrLf & _
                        " TB_CLIENTE.JUROS_DIA AS JUROS_DIA , " & vbCrLf & _
                        " TB_CLIENTE.ENCARGOS, " & vbCrLf & _
                        " TB_CLIENTE.FLAG_LIMITE_CREDITO, " & vbCrLf & _
                        " TB_CLIENTE.FLAG_VALOR_CORRIGIDO, " & vbCrLf & _
                        " TB_CLIENTE.NRO_FONE, " & vbCrLf & _
                        " TB_CLIENTE.NRO_DDD, " & vbCrLf & _
                        " TB_CLIENTE.NRO_FAX, " & vbCrLf & _
                        " '' AS VENCIMENTO, " & vbCrLf & _
                        " TB_CLIENTE.COD_TIPO_CLIENTE, " & vbCrLf & _
                        " (SELECT TOP 1 TB_CONTATO.NOME_CONTATO " & vbCrLf & _
                        " FROM TB_CONTATO (NOLOCK) " & vbCrLf & _
                        " WHERE " & vbCrLf & _
                        " TB_CONTATO.COD_CLIENTE = TB_CLIENTE.COD_CLIENTE AND " & vbCrLf & _
                        " TB_CONTATO.DSC_CONTATO = 'EMAIL') AS EMAIL, " & vbCrLf & _
                        " TB_CLIENTE.NRO_CELULAR, " & vbCrLf
            If bPontos Then
                sReturn += " ISNULL(TB_BRINDE.QTD_PONTO, 0.000) AS MILHAGEM," & vbCrLf
            End If
            sReturn += " CASE UPPER(TB_TIPO_CLIENTE.DSC_TIPO_CLIENTE)" & vbCrLf & _
                        "     WHEN 'NORMAL' THEN 'NO'" & vbCrLf & _
                        "     WHEN 'CONTA CORRENTE' THEN 'CC'" & vbCrLf & _
                        "     WHEN 'CONVÊNIO' THEN 'CN'" & vbCrLf & _
                        "     WHEN 'CREDIÁRIO' THEN 'RE'" & vbCrLf & _
                        "     WHEN 'PBM' THEN 'PB'" & vbCrLf & _
                        "     ELSE 'OU'" & vbCrLf & _
                        " END  AS DSC_TIPO_CLIENTE" & vbCrLf
            sReturn += ", (0.00) AS  VLR_VENDA " & vbCrLf
            sReturn += " , (0.00) AS VLR_SALDO " & vbCrLf & _
                       " FROM TB_CLIENTE  (NOLOCK)" & vbCrLf & _
                       " LEFT OUTER JOIN TB_TIPO_CLIENTE (NOLOCK) ON " & vbCrLf & _
                       " TB_CLIENTE.COD_TIPO_CLIENTE = TB_TIPO_CLIENTE.COD_TIPO_CLIENTE " & vbCrLf
            If bPontos Then
                sReturn += " LEFT JOIN TB_BRINDE (NOLOCK) ON " & vbCrLf & _
                           " TB_BRINDE.COD_CLIENTE = TB_CLIENTE.COD_CLIENTE " & vbCrLf & _
                           " LEFT JOIN TB_CONSUMIDOR_PRINC (NOLOCK) ON " & vbCrLf & _
                           " TB_CONSUMIDOR_PRINC.COD_CONSUMIDOR = TB_BRINDE.COD_CONSUMIDOR " & vbCrLf & _
                           " LEFT JOIN TB_CONSUMIDOR_SEC (NOLOCK) ON " & vbCrLf & _
                           " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR = TB_CONSUMIDOR_PRINC.COD_CONSUMIDOR " & vbCrLf
            End If
            sReturn += " WHERE " & vbCrLf & _
                       " NOME_FANTASIA IS NOT NULL " & vbCrLf
            ' The dates are inserted as text, so their format must be one SQL Server can convert.
            ' These fragments end without a line break, but the next clause starts with " AND", so
            ' the text stays valid.
            If sDtInicio <> String.Empty Then sReturn += " AND TB_CLIENTE.DTA_INCLUSAO >= '" & Replace(sDtInicio, "'", "''") & "' "
            ' Appending " 23:59:59" makes the upper bound cover the whole final day, since
            ' DTA_INCLUSAO can carry a time part.
            If sDtFinal <> String.Empty Then sReturn += " AND TB_CLIENTE.DTA_INCLUSAO <= '" & Replace(sDtFinal, "'", "''") & " 23:59:59' "

            If Formrelcli.sGrupo <> String.Empty Then
                If Formrelcli.sGrupo.ToUpper = "NULL" Then
                    sReturn += " AND (TB_CLIENTE.COD_GRUPO IS NULL OR TB_CLIENTE.COD_GRUPO = '' )" & vbCrLf
                Else
                    sReturn += " AND TB_CLIENTE.COD_GRUPO = '" & Replace(Formrelcli.sGrupo, "'", "''") & "'" & vbCrLf
                End If
            End If
            If Formrelcli.sSetor <> String.Empty Then
                If Formrelcli.sSetor.ToUpper = "NULL" Then
                    sReturn += " AND (TB_CLIENTE.COD_SETOR IS NULL OR TB_CLIENTE.COD_SETOR = '')" & vbCrLf
                Else
                    sReturn += " AND TB_CLIENTE.COD_SETOR = '" & Replace(Formrelcli.sSetor, "'", "''") & "'" & vbCrLf
                End If
            End If
            If Formrelcli.sTipo <> String.Empty Then
                If Formrelcli.sTipo.ToUpper = "NULL" Then
                    sReturn += " AND (TB_CLIENTE.COD_TIPO_CLIENTE IS NULL OR TB_CLIENTE.COD_TIPO_CLIENTE = '')" & vbCrLf
                Else
                    sReturn += " AND TB_CLIENTE.COD_TIPO_CLIENTE = '" & Replace(Formrelcli.sTipo, "'", "''") & "'" & vbCrLf
                End If
            End If
            If Formrelcli.sSexo <> String.Empty Then
                If Formrelcli.sSexo.ToUpper = "NULL" Then
                    sReturn += " AND (TB_CLIENTE.FLAG_SEXO IS NULL OR TB_CLIENTE.FLAG_SEXO = '')" & vbCrLf
                ElseIf Formrelcli.sSexo.ToUpper = "MASCULINO" Then
                    sReturn += " AND TB_CLIENTE.FLAG_SEXO = 'M'" & vbCrLf
                ElseIf Formrelcli.sSexo.ToUpper = "FEMININO" Then
                    sReturn += " AND TB_CLIENTE.FLAG_SEXO = 'F'" & vbCrLf
                End If
            End If
            ' The base WHERE makes this append " AND", and the status and prefix exclusions then
            ' close the WHERE clause before the ORDER BY.
            If sReturn.IndexOf("WHERE") >= 0 Then
                sReturn += " AND"
            Else
                sReturn += " WHERE"
            End If
            If bPontos Then
                sReturn += " TB_CLIENTE.FLAG_MILHAGEM = 'S'" & vbCrLf & _
                " AND"
            End If
            ' Status filtering always admits 'B' alongside the requested status. For example, "i"
            ' gives IN ('I','B').
            sReturn += " TB_CLIENTE.STATUS_CLIENTE IN ('" & Replace(sStatus.ToUpper(), "'", "''") & "','B')" & vbCrLf & _
            " AND TB_CLIENTE.COD_CLIENTE NOT LIKE ('CA%') " & vbCrLf & _
            " AND TB_CLIENTE.COD_CLIENTE NOT LIKE ('IN%') " & vbCrLf & _
            " AND TB_CLIENTE.COD_CLIENTE NOT LIKE ('TK%') " & vbCrLf & _
            " AND TB_CLIENTE.COD_CLIENTE NOT LIKE ('CH%') " & vbCrLf & _
            " AND TB_CLIENTE.COD_CLIENTE NOT LIKE ('DN%') " & vbCrLf & _
            " ORDER BY TB_CLIENTE.NOME_FANTASIA " & vbCrLf
        Catch ex As Exception
            ' Returns an empty string on failure, the same contract as the first overload.
            sReturn = String.Empty
        End Try
        Return sReturn
    End Function

    ''' <summary>
    ''' Builds a query with no parameters that lists sold items whose DIA_DURACAO is positive, with
    ''' the seller, store, sale time, client and consumer details of each sale.
    ''' </summary>
    Public Shared Function RelCli003() As String
        Dim sReturn As String
        Try
            ' Items are linked to sale data by number, date-time and store, and only sale-data
            ' rows with FLG_DADOS_VENDAS 'I' match. ISNULL makes items with a NULL duration count
            ' as 0, so they drop out, and the LEFT joins keep items that have no client or
            ' consumer. Rows are sorted by client name, then by DTA_DURACAO.
            sReturn = " SELECT " & vbCrLf & _
            " TB_ITENS_MOVIMENTACAO.COD_VENDEDOR, " & vbCrLf & _
            " TB_ITENS_MOVIMENTACAO.COD_LOJA, " & vbCrLf & _
            " TB_DADOS_VENDAS.COD_CLIENTE, " & vbCrLf & _
            " TB_ITENS_MOVIMENTACAO.COD_PRODUTO, " & vbCrLf & _
            " TB_ITENS_MOVIMENTACAO.DSC_PRODUTO, " & vbCrLf & _
            " TB_DADOS_VENDAS.DTA_HRA_VENDA, " & vbCrLf & _
            " TB_ITENS_MOVIMENTACAO.DIA_DURACAO, " & vbCrLf & _
            " TB_ITENS_MOVIMENTACAO.DTA_DURACAO, " & vbCrLf & _
            " TB_CLIENTE.COD_TIPO_CLIENTE, " & vbCrLf & _
            " TB_CLIENTE.NOME_FANTASIA, " & vbCrLf & _
            " TB_CLIENTE.NRO_DDD, " & vbCrLf & _
            " TB_CLIENTE.NRO_FONE, " & vbCrLf & _
            " TB_CONSUMIDOR_PRINC.NRO_FONE AS NRO_DEP, " & vbCrLf & _
            " TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR " & vbCrLf & _
            " FROM TB_ITENS_MOVIMENTACAO " & vbCrLf & _
            " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf & _
            " TB_DADOS_VENDAS.NRO_VENDA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbCrLf & _
            " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbCrLf & _
            " TB_DADOS_VENDAS.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & vbCrLf & _
            " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf & _
            " LEFT OUTER JOIN TB_CLIENTE ON " & vbCrLf & _
            " TB_DADOS_VENDAS.COD_CLIENTE = TB_CLIENTE.COD_CLIENTE " & vbCrLf & _
            " LEFT OUTER JOIN TB_CONSUMIDOR_PRINC ON " & vbCrLf & _
            " TB_DADOS_VENDAS.COD_CLIENTE = TB_CONSUMIDOR_PRINC.COD_CLIENTE AND " & vbCrLf & _
            " TB_DADOS_VENDAS.COD_CONSUMIDOR = TB_CONSUMIDOR_PRINC.COD_CONSUMIDOR " & vbCrLf & _
            " LEFT OUTER JOIN TB_CONSUMIDOR_SEC ON " & vbCrLf & _
            " TB_DADOS_VENDAS.COD_CLIENTE = TB_CONSUMIDOR_SEC.COD_CLIENTE AND " & vbCrLf & _
            " TB_DADOS_VENDAS.COD_CONSUMIDOR = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR " & vbCrLf & _
            " WHERE " & vbCrLf & _
            " ISNULL(TB_ITENS_MOVIMENTACAO.DIA_DURACAO,0) > 0 " & vbCrLf & _
            " ORDER BY NOME_FANTASIA,DTA_DURACAO"
        Catch ex As Exception
            ' On failure the caller receives an empty string instead of an exception.
            sReturn = String.Empty
        End Try
        Return sReturn
    End Function

    ''' <summary>
    ''' Picks one of three queries by sTipo, with letter case ignored. "A" is the filtered client
    ''' list, "B" lists one client's consumers, and "C" lists that client's latest sales.
    ''' sCodCliente is used only by "B" and "C".
    ''' </summary>
    Public Shared Function RelCli005(ByVal sTipo As String, ByVal sCodCliente As String) As String
        Dim sReturn As String
        Try
            ' Any other code, or a Nothing sTipo that makes ToUpper throw, returns an empty
            ' string.
            Select Case sTipo.ToUpper
                Case "A"
                    ' This base query has no WHERE, so the first active Formrelcli filter adds
                    ' WHERE and each later one adds AND. It has no ORDER BY, so row order is left
                    ' to the server.
                    sReturn = " SELECT " & vbCrLf & _
                        " TB_CLIENTE.COD_CLIENTE, " & vbCrLf & _
                        " TB_CLIENTE.NOME_FANTASIA, " & vbCrLf & _
                        " TB_CLIENTE.DTA_INCLUSAO, " & vbCrLf & _
                        " TB_CLIENTE.COD_GRUPO, " & vbCrLf & _
                        " TB_CLIENTE.COD_SETOR, " & vbCrLf & _
                        " TB_CLIENTE.COD_TIPO_CLIENTE, " & vbCrLf & _
                        " TB_CLIENTE.CNPJ_CPF, " & vbCrLf & _
                        " TB_CLIENTE.STATUS_CLIENTE, " & vbCrLf & _
                        " TB_CLIENTE.DTA_VENCIMENTO, " & vbCrLf & _
                        " ISNULL(TB_CLIENTE.DIAS_CARENCIA,0) AS DIAS_CARENCIA, " & vbCrLf & _
                        " ISNULL(TB_CLIENTE.JUROS_DIA,0) AS JUROS_DIA , " & vbCrLf & _
                        " TB_CLIENTE.ENCARGOS, " & vbCrLf & _
                        " TB_CLIENTE.FLAG_LIMITE_CREDITO, " & vbCrLf & _
                        " TB_CLIENTE.FLAG_VALOR_CORRIGIDO, " & vbCrLf & _
                        " TB_CLIENTE.NRO_FONE, " & vbCrLf & _
                        " TB_CLIENTE.NRO_DDD, " & vbCrLf & _
                        " TB_CLIENTE.NRO_CELULAR, " & vbCrLf & _
                        " TB_CLIENTE.MUNICIPIO, " & vbCrLf & _
                        " TB_CLIENTE.NOME_LOGRADOURO, " & vbCrLf & _
                        " TB_CLIENTE.NRO_CEP, " & vbCrLf & _
                        " TB_CLIENTE.BAIRRO, " & vbCrLf & _
                        " TB_TIPO_CLIENTE.DSC_TIPO_CLIENTE " & vbCrLf & _
                        " FROM TB_CLIENTE " & vbCrLf & _
                        " LEFT OUTER JOIN TB_TIPO_CLIENTE ON " & vbCrLf & _
                        " TB_TIPO_CLIENTE.COD_TIPO_CLIENTE = TB_CLIENTE.COD_TIPO_CLIENTE " & vbCrLf & _
                        " LEFT OUTER JOIN TB_GRUPO ON " & vbCrLf & _
                        " TB_GRUPO.COD_GRUPO = TB_CLIENTE.COD_GRUPO " & vbCrLf & _
                        " LEFT OUTER JOIN TB_SETOR ON " & vbCrLf & _
                        " TB_SETOR.COD_SETOR = TB_CLIENTE.COD_SETOR "
                    ' Each filter checks whether WHERE already appears in the upper-cased text to
                    ' choose its keyword. For example, with only sSetor and sSexo set, the setor
                    ' clause opens with WHERE and the sex clause uses AND.
                    If Formrelcli.sGrupo <> String.Empty Then
                        If Formrelcli.sGrupo.ToUpper <> "NULL" Then
                            ' The keyword appears only once a filter has added it, because none of
                            ' the selected column or table names contains WHERE.
                            If sReturn.ToUpper.IndexOf("WHERE") >= 0 Then
                                sReturn += "AND TB_CLIENTE.COD_GRUPO = '" & Replace(Formrelcli.sGrupo, "'", "''") & "' "
                            Else
                                sReturn += "WHERE TB_CLIENTE.COD_GRUPO = '" & Replace(Formrelcli.sGrupo, "'", "''") & "' "
                            End If
                        Else
                            If sReturn.ToUpper.IndexOf("WHERE") >= 0 Then
                                sReturn += "AND (TB_CLIENTE.COD_GRUPO IS NULL OR TB_CLIENTE.COD_GRUPO = '') "
                            Else
                                sReturn += "WHERE (TB_CLIENTE.COD_GRUPO IS NULL OR TB_CLIENTE.COD_GRUPO = '') "
                            End If
                        End If
                    End If
                    If Formrelcli.sSetor <> String.Empty Then
                        If Formrelcli.sSetor.ToUpper <> "NULL" Then
                            If sReturn.ToUpper.IndexOf("WHERE") >= 0 Then
                                sReturn += "AND TB_CLIENTE.COD_SETOR = '" & Replace(Formrelcli.sSetor, "'", "''") & "' "
                            Else
                                sReturn += "WHERE TB_CLIENTE.COD_SETOR = '" & Replace(Formrelcli.sSetor, "'", "''") & "' "
                            End If
                        Else
                            If sReturn.ToUpper.IndexOf("WHERE") >= 0 Then
                                sReturn += "AND (TB_CLIENTE.COD_SETOR IS NULL OR TB_CLIENTE.COD_SETOR = '') "
                            Else
                                sReturn += "WHERE (TB_CLIENTE.COD_SETOR IS NULL OR TB_CLIENTE.COD_SETOR = '') "
                            End If
                        End If
                    End If
                    If Formrelcli.sTipo <> String.Empty Then
                        If Formrelcli.sTipo.ToUpper <> "NULL" Then
                            If sReturn.ToUpper.IndexOf("WHERE") >= 0 Then
                                sReturn += "AND TB_CLIENTE.COD_TIPO_CLIENTE = '" & Replace(Formrelcli.sTipo, "'", "''") & "' "
                            Else
                                sReturn += "WHERE TB_CLIENTE.COD_TIPO_CLIENTE = '" & Replace(Formrelcli.sTipo, "'", "''") & "' "
                            End If
                        Else
                            If sReturn.ToUpper.IndexOf("WHERE") >= 0 Then
                                sReturn += "AND (TB_CLIENTE.COD_TIPO_CLIENTE IS NULL OR TB_CLIENTE.COD_TIPO_CLIENTE = '') "
                            Else
                                sReturn += "WHERE (TB_CLIENTE.COD_TIPO_CLIENTE IS NULL OR TB_CLIENTE.COD_TIPO_CLIENTE = '') "
                            End If
                        End If
                    End If
                    ' Unlike RelCli001, any value other than the NULL sentinel is reduced to its
                    ' first character. "FEMININO" gives 'F', and any other word gives its own
                    ' initial letter. The empty check above keeps Substring from failing on a
                    ' blank value.
                    If Formrelcli.sSexo <> String.Empty Then
                        If Formrelcli.sSexo.ToUpper <> "NULL" Then
                            If sReturn.ToUpper.IndexOf("WHERE") >= 0 Then
                                sReturn += " AND TB_CLIENTE.FLAG_SEXO = '" & Replace(Formrelcli.sSexo.Substring(0, 1), "'", "''") & "' "
                            Else
                                sReturn += " WHERE TB_CLIENTE.FLAG_SEXO = '" & Replace(Formrelcli.sSexo.Substring(0, 1), "'", "''") & "' "
                            End If
                        Else
                            If sReturn.ToUpper.IndexOf("WHERE") >= 0 Then
                                sReturn += " AND (TB_CLIENTE.FLAG_SEXO IS NULL OR TB_CLIENTE.FLAG_SEXO = '') "
                            Else
                                sReturn += " WHERE (TB_CLIENTE.FLAG_SEXO IS NULL OR TB_CLIENTE.FLAG_SEXO = '') "
                            End If
                        End If
                    End If
                Case "B"
                    ' Returns the consumers of the given client whose COD_CONSUMIDOR equals
                    ' COD_CONSUMIDOR_RELAC, sorted by client code.
                    sReturn = " SELECT " & vbCrLf & _
                    " COD_CLIENTE, " & vbCrLf & _
                    " COD_CONSUMIDOR, " & vbCrLf & _
                    " NOME_CONSUMIDOR " & vbCrLf & _
                    " FROM TB_CONSUMIDOR_SEC " & vbCrLf & _
                    " WHERE " & vbCrLf & _
                    " COD_CLIENTE = '" & Replace(sCodCliente, "'", "''") & "' AND " & vbCrLf & _
                    " COD_CONSUMIDOR = COD_CONSUMIDOR_RELAC " & vbCrLf & _
                    " ORDER BY COD_CLIENTE "
                Case "C"
                    ' Returns at most 10 sales of the client, most recent first. The WHERE test on
                    ' TB_DADOS_VENDAS.COD_CLIENTE drops sales with no matching 'I' sale-data row,
                    ' so the LEFT join acts as an inner join here.
                    sReturn = " SELECT TOP 10 " & vbCrLf & _
                    " TB_VENDAS.NRO_VENDA, " & vbCrLf & _
                    " TB_VENDAS.DTA_HRA_VENDA, " & vbCrLf & _
                    " TB_VENDAS.COD_LOJA, " & vbCrLf & _
                    " TB_VENDAS.VLR_VENDA, " & vbCrLf & _
                    " TB_VENDAS.STS_VENDA, " & vbCrLf & _
                    " TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR " & vbCrLf & _
                    " FROM TB_VENDAS " & vbCrLf & _
                    " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf & _
                    " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbCrLf & _
                    " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf & _
                    " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbCrLf & _
                    " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf & _
                    " LEFT OUTER JOIN  TB_CLIENTE ON  " & vbCrLf & _
                    " TB_CLIENTE.COD_CLIENTE = TB_DADOS_VENDAS.COD_CLIENTE " & vbCrLf & _
                    " LEFT OUTER JOIN TB_CONSUMIDOR_SEC ON  " & vbCrLf & _
                    " TB_CONSUMIDOR_SEC.COD_CLIENTE = TB_DADOS_VENDAS.COD_CLIENTE AND " & vbCrLf & _
                    " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR = TB_DADOS_VENDAS.COD_CONSUMIDOR " & vbCrLf & _
                    " WHERE " & vbCrLf & _
                    " TB_DADOS_VENDAS.COD_CLIENTE = '" & Replace(sCodCliente, "'", "''") & "' " & vbCrLf & _
                    " ORDER BY TB_VENDAS.DTA_HRA_VENDA DESC"
                Case Else
                    ' An empty string tells the caller that the type code was not recognised.
                    sReturn = String.Empty
            End Select


        Catch ex As Exception
            ' Exceptions while building any branch also end in an empty string.
            sReturn = String.Empty
        End Try
        Return sReturn
    End Function

    Public Shared Function RelCli009() As String
        Dim sReturn As String
        Try
            ' Sums the client's payments whose NRO_PAGAMENTO is the number of one of that client's
            ' sales with the given status. Payments are matched to sales by number alone, not by
            ' date or store. ISNULL makes the result 0 instead of NULL when no payment matches.
            sReturn = "SELECT ISNULL(SUM(VLR_PAGAMENTO), 0 ) AS VLR_VENDA " & vbCrLf & _
                    "FROM TB_PAGAMENTOS " & vbCrLf & _
                    "WHERE " & vbCrLf & _
                    " COD_CLIENTE = @CODCLIENTE AND " & vbCrLf & _
                    " NRO_PAGAMENTO IN (" & vbCrLf & _
                    " SELECT TB_VENDAS.NRO_VENDA " & vbCrLf & _
                    " FROM TB_VENDAS " & vbCrLf & _
                    " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf & _
                    " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbCrLf & _
                    " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf & _
                    " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbCrLf & _
                    " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf & _
                    " WHERE " & vbCrLf & _
                    " TB_DADOS_VENDAS.COD_CLIENTE =@CODCLIENTE " & vbCrLf & _
                    " AND TB_VENDAS.STS_VENDA = @STATUS) "

        Catch ex As Exception
            ' Building this constant text rarely fails, but the empty-string result is kept for
            ' the same contract as the other functions.
            sReturn = String.Empty
        End Try
        Return sReturn
    End Function

End Class
