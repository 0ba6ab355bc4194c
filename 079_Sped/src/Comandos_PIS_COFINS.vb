''' <summary>
''' Builds the SQL Server command text for each record of a PIS/COFINS tax file, one shared function
''' per record, named after the record code that its first output column holds. No function opens a
''' connection: each returns a string for the caller to execute, and the column aliases mirror the
''' record's field names. Reg0150 and RegC100 return batches of several SELECT statements, one
''' result set each. Reg0190 and Reg0200 create a temporary table, fill it, select from it and drop
''' it, so their text must run as one batch. Detail queries take a movement number, note number,
''' printer series or reduction number, values the broader queries also output as columns.
''' </summary>
Public Class Comandos_PIS_COFINS
    ''' <summary>
    ''' Returns a one-row query for the opening record of the store given by sCodLoja, read from
    ''' TB_EMPRESAS. The version code, name, CNPJ, state and activity come from the company row.
    ''' Writing type, situation, previous receipt, both dates, SUFRAMA and legal nature are constant
    ''' strings, most of them empty. No parameter in this class is ever assigned, so ByRef never
    ''' changes the caller's variable. A store code with no company row gives an empty result, not
    ''' an error.
    ''' </summary>
    Public Shared Function Reg0000(ByRef sCodLoja As String) As String
        Try
            ' The function name doubles as its result variable: assigning to Reg0000 sets the
            ' return value, and later functions append to theirs with Name = Name & text. The
            ' outer join to TB_CEP keeps the company row when its CEP and state find no match. In
            ' that case COD_MUN comes back NULL, not empty, because no ISNULL wraps it here.
            Reg0000 = " SELECT                  " & vbCrLf &
                      " '0000' AS REG_0000,     " & vbCrLf &
                      " EM.COD_VERSAO_COFINS AS COD_VER,       " & vbCrLf &
                      " '0' AS TIPO_ESCRIT,     " & vbCrLf &
                      " '' AS IND_SIT_ESP,      " & vbCrLf &
                      " '' AS NUM_REC_ANTERIOR, " & vbCrLf &
                      " '' AS DT_INI,           " & vbCrLf &
                      " '' AS DT_FIN,           " & vbCrLf &
                      " EM.DSC_RAZAO_SOCIAL AS NOME," & vbCrLf &
                      " EM.NRO_CNPJ AS CNPJ,    " & vbCrLf &
                      " EM.UF AS UF,            " & vbCrLf &
                      " CP.COD_MUNICIPIO AS COD_MUN," & vbCrLf &
                      " '' AS SUFRAMA,          " & vbCrLf &
                      " '' AS IND_NAT_PJ,       " & vbCrLf &
                      " ISNULL(EM.COD_ATIVIDADE,'') AS IND_ATIV " & vbCrLf &
                      " FROM TB_EMPRESAS EM     " & vbCrLf &
                      " LEFT OUTER JOIN TB_CEP CP ON" & vbCrLf &
                      " CP.NRO_CEP = EM.NRO_CEP And" & vbCrLf &
                      " CP.UF = EM.UF           " & vbCrLf &
                      " WHERE                   " & vbCrLf &
                      " EM.COD_LOJA ='" & sCodLoja & "'" & vbCrLf
        Catch ex As Exception
            ' Any exception is swallowed and an empty string returned, whereas Reg0100 and the
            ' other rethrowing registers raise a prefixed exception. A caller must therefore check
            ' for an empty command before executing it.
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Takes no parameters: the record comes from TB_FABRICANTE rather than from the store, using
    ''' an active row ('A') whose type code is 'C'. TOP(1) has no ORDER BY, so when several rows
    ''' qualify, SQL Server decides which one is returned. Every column is wrapped in ISNULL or a
    ''' CASE, so none comes back NULL.
    ''' </summary>
    Public Shared Function Reg0100() As String
        Try
            ' CPF receives the whole CNPJCPF value whatever its length, while CNPJ is filled only
            ' when that value is exactly 14 characters long; a 14-character document therefore
            ' appears in both columns. FONE and FAX share the DDD_TELEFONE prefix, and a NULL part
            ' becomes an empty string, so a missing fax number leaves just the area code. The CEP
            ' join here also requires the municipality name to match, which is stricter than in
            ' Reg0000.
            Reg0100 = " SELECT TOP(1)                             " & vbCrLf &
                      " '0100' AS REG_0100,                      " & vbCrLf &
                      " ISNULL(FAB.DSC_RAZAO, '') AS NOME,      " & vbCrLf &
                      " ISNULL(FAB.CNPJCPF,'') AS CPF,          " & vbCrLf &
                      " ISNULL(FAB.INSCRICAO_ESTADUAL,'') AS CRC,  " & vbCrLf &
                      " " & " CASE WHEN LEN(FAB.CNPJCPF) = 14 THEN FAB.CNPJCPF ELSE '' END AS CNPJ, " & vbCrLf &
                      " ISNULL(FAB.NRO_CEP,'') AS CEP,          " & vbCrLf &
                      " ISNULL(FAB.DSC_ENDERECO,'') AS ENDE,    " & vbCrLf &
                      " '' AS NUM,                              " & vbCrLf &
                      " '' AS COMPL,                            " & vbCrLf &
                      " ISNULL(FAB.DSC_BAIRRO,'') AS BAIRRO,    " & vbCrLf &
                      " (ISNULL(FAB.DDD_TELEFONE,'') + ISNULL(FAB.NRO_TELEFONE,'')) AS FONE," & vbCrLf &
                      " (ISNULL(FAB.DDD_TELEFONE,'') + ISNULL(FAB.NRO_FAX,'')) AS FAX," & vbCrLf &
                      " ISNULL(FAB.DSC_EMAIL,'') AS EMAIL,      " & vbCrLf &
                      " ISNULL(CP.COD_MUNICIPIO,'') AS COD_MUNI, " & vbCrLf &
                      " ISNULL(FAB.DSC_SITE,'') AS DSC_CONTAB_COMPL " & vbCrLf &
                      " FROM TB_FABRICANTE (NOLOCK) FAB         " & vbCrLf &
                      " LEFT OUTER JOIN TB_CEP(NOLOCK)  CP ON   " & vbCrLf &
                      " CP.NRO_CEP = FAB.NRO_CEP And            " & vbCrLf &
                      " CP.UF = FAB.UF And                      " & vbCrLf &
                      " CP.DSC_MUNICIPIO = FAB.DSC_MUNICIPIO    " & vbCrLf &
                      " WHERE                                   " & vbCrLf &
                      " FAB.COD_TIPO_FABRICANTE ='C' AND        " & vbCrLf &
                      " FAB.STATUS_FABRICANTE ='A'              " & vbCrLf
        Catch ex As Exception
            ' Wraps any failure in a new Exception whose message is the register name, ' -', a
            ' line break and the original message. Only that text is carried over; the original
            ' exception is not attached as InnerException.
            Throw New Exception("Reg0100 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Performs the same company lookup as Reg0000 but shaped as the establishment record: COD_EST
    ''' is the store code itself, and the state registration is added. The parameter and the result
    ''' are declared without a type, so both are Object. A caller that needs a String must convert
    ''' the result, and the argument is concatenated through its string form.
    ''' </summary>
    Public Shared Function Reg0140(ByRef sCodLoja) As Object
        Try
            ' COD_MUN stays NULL when the CEP and state pair finds no TB_CEP row, while IM and
            ' SUFRAMA are constant empty strings.
            Reg0140 = " SELECT                       " & vbCrLf &
                      " '0140' AS REG_0140,          " & vbCrLf &
                      " EM.COD_LOJA  AS COD_EST,     " & vbCrLf &
                      " EM.DSC_RAZAO_SOCIAL AS NOME, " & vbCrLf &
                      " EM.NRO_CNPJ AS CNPJ,         " & vbCrLf &
                      " EM.UF AS UF,                 " & vbCrLf &
                      " EM.DSC_INSCRICAO_ESTADUAL AS IE," & vbCrLf &
                      " CP.COD_MUNICIPIO AS COD_MUN, " & vbCrLf &
                      " '' AS IM,                    " & vbCrLf &
                      " '' AS SUFRAMA                " & vbCrLf &
                      " FROM TB_EMPRESAS EM          " & vbCrLf &
                      " LEFT OUTER JOIN TB_CEP CP ON " & vbCrLf &
                      " CP.NRO_CEP = EM.NRO_CEP And  " & vbCrLf &
                      " CP.UF = EM.UF                " & vbCrLf &
                      " WHERE                        " & vbCrLf &
                      " EM.COD_LOJA ='" & sCodLoja & "'" & vbCrLf
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Builds the participant records as four SELECT statements in one batch, returned as four
    ''' result sets in this order: suppliers on receipts, clients on outbound notes, suppliers or
    ''' stores on other outbound notes, and identified customers on sales tied to a note. Client
    ''' codes get a 'C' prefix, matching the 'C'+COD_RELACIONA that RegC100 writes, so a client and
    ''' a supplier sharing a code stay distinct. The dates are date-only strings, and the code
    ''' appends 00:00:00 and 23:59:59 to cover whole days.
    ''' </summary>
    Public Shared Function Reg0150(ByRef sDtaInicial As String, ByRef sDtaFinal As String, ByRef sCodLoja As String, ByVal sForne As String) As String
        Try
            ' First block: receipt movements ('R') joined to their note by store, timestamp and
            ' number. DISTINCT collapses the item rows of one note into one row per supplier. A
            ' document longer than 11 characters goes to CNPJ and anything shorter or empty goes
            ' to CPF, so a 14-digit value fills CNPJ and leaves CPF ''. COD_MUN uses the CEP match
            ' first, then the first TB_CEP row with the same municipality name and state, and
            ' finally ''.
            Reg0150 = " /*************FORNECEDORES   ************************/" & vbCrLf &
                      " Select DISTINCT                                       " & vbCrLf &
                      " '0150' AS REG_0150,                                   " & vbCrLf &
                      " NTA.COD_RELACIONA AS COD_PART,                        " & vbCrLf &
                      " ISNULL(FA.DSC_FANTASIA,'') AS NOME,                   " & vbCrLf &
                      " '1058' AS COD_PAIS,                                   " & vbCrLf &
                      "	" &
                      " CASE WHEN LEN(ISNULL(FA.CNPJCPF,'')) > 11 THEN ISNULL(FA.CNPJCPF,'') ELSE '' END AS CNPJ, " & vbCrLf &
                      "	" &
                      " CASE WHEN LEN(ISNULL(FA.CNPJCPF,'')) <= 11 THEN ISNULL(FA.CNPJCPF,'') ELSE '' END AS CPF, " & vbCrLf &
                      " ISNULL(FA.INSCRICAO_ESTADUAL,'') AS IE,               " & vbCrLf &
                      " CASE WHEN ISNULL(CP.COD_MUNICIPIO,'') <> '' THEN ISNULL(CP.COD_MUNICIPIO,'') ELSE " & vbCrLf &
                      "      ISNULL((SELECT TOP (1) CP.COD_MUNICIPIO               " & vbCrLf &
                      "                                         FROM TB_CEP CP                      " & vbCrLf &
                      "                                         WHERE CP.DSC_MUNICIPIO = FA.DSC_MUNICIPIO  AND  " & vbCrLf &
                      "                                         CP.UF = FA.UF),'') END AS COD_MUN , " & vbCrLf &
                      " '' AS SUFRAMA,                                        " & vbCrLf &
                      " ISNULL(FA.DSC_ENDERECO,'') AS ENDE,                   " & vbCrLf &
                      " '' AS NUM,                                            " & vbCrLf &
                      " '' AS COMPL,                                          " & vbCrLf &
                      " ISNULL(FA.DSC_BAIRRO,'') AS BAIRRO                    " & vbCrLf &
                      " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM                " & vbCrLf &
                      " INNER JOIN TB_NOTA (NOLOCK) NTA ON                    " & vbCrLf &
                      "    NTA.COD_LOJA = IM.COD_LOJA And                     " & vbCrLf &
                      "    NTA.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO And         " & vbCrLf &
                      "    NTA.NRO_NOTA = IM.NRO_MOVIMENTACAO                 " & vbCrLf &
                      " LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) FA ON          " & vbCrLf &
                      "    FA.COD_FABRICANTE = NTA.COD_RELACIONA              " & vbCrLf &
                      "  LEFT OUTER JOIN TB_CEP CP (NOLOCK) ON " & vbCrLf &
                      "                      CP.UF = FA.UF AND " & vbCrLf &
                      "                      CP.NRO_CEP = FA.NRO_CEP " & vbCrLf &
                      " WHERE                                                 " & vbCrLf &
                      " IM.COD_LOJA ='" & sCodLoja & "' AND                   " & vbCrLf &
                      " IM.FLG_MOVIMENTACAO ='R' AND                         " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO >= '" & sDtaInicial & " 00:00:00' AND " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO <='" & sDtaFinal & " 23:59:59'     " & vbCrLf
            ' sForne is pasted verbatim between the parentheses, so the caller supplies a ready
            ' SQL value list, such as comma-separated codes quoted as the column type needs. An
            ' empty string skips the filter. The filter lands only in the first block because it
            ' is appended before the second SELECT starts. While it is active, receipts without a
            ' note drop out, since a NULL COD_RELACIONA never satisfies NOT IN.
            If sForne <> String.Empty Then
                Reg0150 = Reg0150 & " AND NTA.COD_RELACIONA NOT IN (" & sForne & ")" & vbCrLf
            End If

            ' Second result set: outbound notes ('N') issued to clients (FLAG_RELACIONA 'C') with
            ' a non-empty party code. The note is the driving table, but the WHERE clause tests IM
            ' columns, so a note without a matching item row drops out. Items with status 'C' are
            ' excluded, and a NULL status is read as 'Q' and kept.
            Reg0150 = Reg0150 & " /*************SAIDA TIPO 5929************************/" & vbCrLf &
                      " SELECT " & vbCrLf &
                      "       '0150' AS REG_0150, " & vbCrLf &
                      "       'C'+NTA.COD_RELACIONA AS COD_PART, " & vbCrLf &
                      "       ISNULL(CL.NOME_FANTASIA, '') AS NOME, " & vbCrLf &
                      "       '1058' AS COD_PAIS, " & vbCrLf &
                      "       CASE WHEN LEN(ISNULL(CL.CNPJ_CPF, '')) > 11 THEN ISNULL(CL.CNPJ_CPF, '') ELSE '' END AS CNPJ, " & vbCrLf &
                      "       CASE WHEN LEN(ISNULL(CL.CNPJ_CPF, '')) <= 11 THEN ISNULL(CL.CNPJ_CPF, '') ELSE '' END AS CPF, " & vbCrLf &
                      "       '' AS IE, " & vbCrLf &
                      "        CASE WHEN ISNULL(CP.COD_MUNICIPIO,'') <> '' THEN ISNULL(CP.COD_MUNICIPIO,'') ELSE " & vbCrLf &
                      "             ISNULL((SELECT TOP (1) CP.COD_MUNICIPIO               " & vbCrLf &
                      "                                         FROM TB_CEP CP                      " & vbCrLf &
                      "                                         WHERE CP.DSC_MUNICIPIO = CL.MUNICIPIO  AND  " & vbCrLf &
                      "                                         CP.UF = CL.UF),'') END AS COD_MUN , " & vbCrLf &
                      "       '' AS SUFRAMA, " & vbCrLf &
                      "       ISNULL(CL.NOME_LOGRADOURO, '') AS ENDE, " & vbCrLf &
                      "       ISNULL(CL.NRO_IMOVEL, '') AS NUM, " & vbCrLf &
                      "       '' AS COMPL, " & vbCrLf &
                      "       ISNULL(CL.BAIRRO, '') AS BAIRRO " & vbCrLf &
                      "    FROM " & vbCrLf &
                      "       TB_NOTA NTA (NOLOCK) " & vbCrLf &
                      "    LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO IM (NOLOCK) ON" & vbCrLf &
                      "       IM.COD_LOJA = NTA.COD_LOJA AND " & vbCrLf &
                      "       IM.DTA_MOVIMENTACAO = NTA.DTA_HRA_NOTA AND " & vbCrLf &
                      "       IM.NRO_MOVIMENTACAO = NTA.NRO_NOTA " & vbCrLf &
                      "    LEFT OUTER JOIN TB_CLIENTE CL (NOLOCK) ON " & vbCrLf &
                      "       CL.COD_CLIENTE = NTA.COD_RELACIONA " & vbCrLf &
                      "    LEFT OUTER JOIN TB_CEP CP (NOLOCK) ON " & vbCrLf &
                      "       CP.UF = CL.UF AND " & vbCrLf &
                      "       CP.NRO_CEP = CL.NRO_CEP " & vbCrLf &
                      "    WHERE " & vbCrLf &
                      "       IM.COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf &
                      "       IM.FLG_MOVIMENTACAO in ('N') AND " & vbCrLf &
                      "       IM.DTA_MOVIMENTACAO >= '" & sDtaInicial & " 00:00:00' AND " & vbCrLf &
                      "       IM.DTA_MOVIMENTACAO <= '" & sDtaFinal & " 23:59:59' AND " & vbCrLf &
                      "       ISNULL(NTA.COD_RELACIONA, '') <> ''  AND " & vbCrLf &
                      "       ISNULL(NTA.FLAG_RELACIONA,'') = 'C' AND " & vbCrLf &
                      "       ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C') " & vbCrLf
            ' GROUP BY replaces DISTINCT in this block. It has to list every non-aggregated column
            ' the SELECT reads, including CL.MUNICIPIO and CL.UF used by the COD_MUN subquery, or
            ' SQL Server rejects the batch.
            Reg0150 = Reg0150 & "    GROUP BY	" & vbCrLf &
                      "       NTA.COD_RELACIONA, " & vbCrLf &
                      "       CL.NOME_FANTASIA, " & vbCrLf &
                      "       CL.CNPJ_CPF, " & vbCrLf &
                      "       CP.COD_MUNICIPIO, " & vbCrLf &
                      "       CL.NOME_LOGRADOURO, " & vbCrLf &
                      "       CL.NRO_IMOVEL, " & vbCrLf &
                      "       CL.BAIRRO, CL.MUNICIPIO, CL.UF " & vbCrLf &
                      " " & vbCrLf
            ' Third result set: outbound notes whose party is flagged 'F' or 'L'. For 'L', the
            ' name, CNPJ, address and neighbourhood come from TB_EMPRESAS (E1, matched by store
            ' code) and CPF is forced to ''; otherwise they come from TB_FABRICANTE. The TB_CEP
            ' join switches its state and CEP source the same way. The fallback municipality
            ' subquery reads the TB_FABRICANTE municipality and state in both cases.
            Reg0150 = Reg0150 & " /*************NOTAs OUTROS ************************/" & vbCrLf &
                      " SELECT " & vbCrLf &
                      "       '0150' AS REG_0150, " & vbCrLf &
                      "       NTA.COD_RELACIONA AS COD_PART, " & vbCrLf &
                      "       CASE WHEN NTA.FLAG_RELACIONA = 'L' THEN E1.DSC_FANTASIA ELSE ISNULL(FA.DSC_FANTASIA, '') END AS NOME, " & vbCrLf &
                      "       '1058' AS COD_PAIS, " & vbCrLf &
                      "       CASE WHEN NTA.FLAG_RELACIONA = 'L' THEN E1.NRO_CNPJ  ELSE CASE WHEN LEN(ISNULL(FA.CNPJCPF, '')) > 11 THEN ISNULL(FA.CNPJCPF, '') ELSE '' END END AS CNPJ, " & vbCrLf &
                      "       CASE WHEN NTA.FLAG_RELACIONA = 'L' THEN '' ELSE CASE WHEN LEN(ISNULL(FA.CNPJCPF, '')) <= 11 THEN ISNULL(FA.CNPJCPF, '') ELSE '' END END AS CPF, " & vbCrLf &
                      "       '' AS IE, " & vbCrLf &
                      " CASE WHEN ISNULL(CP.COD_MUNICIPIO,'') <> '' THEN ISNULL(CP.COD_MUNICIPIO,'') ELSE " & vbCrLf &
                      "      ISNULL((SELECT TOP (1) CP.COD_MUNICIPIO               " & vbCrLf &
                      "                                         FROM TB_CEP CP                      " & vbCrLf &
                      "                                         WHERE CP.DSC_MUNICIPIO = FA.DSC_MUNICIPIO  AND  " & vbCrLf &
                      "                                         CP.UF = FA.UF),'') END AS COD_MUN , " & vbCrLf &
                      "       '' AS SUFRAMA, " & vbCrLf &
                      "       CASE WHEN NTA.FLAG_RELACIONA = 'L' THEN ISNULL(E1.DSC_ENDERECO,'')  ELSE ISNULL(FA.DSC_ENDERECO, '') END AS ENDE, " & vbCrLf &
                      "       '' AS NUM, " & vbCrLf &
                      "       '' AS COMPL, " & vbCrLf &
                      "       CASE WHEN NTA.FLAG_RELACIONA = 'L' THEN ISNULL(E1.DSC_BAIRRO,'') ELSE ISNULL(FA.DSC_BAIRRO, '') END AS BAIRRO " & vbCrLf &
                      "    FROM " & vbCrLf &
                      "       TB_NOTA NTA (NOLOCK) " & vbCrLf &
                      "    LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO IM (NOLOCK) ON" & vbCrLf &
                      "       IM.COD_LOJA = NTA.COD_LOJA AND " & vbCrLf &
                      "       IM.DTA_MOVIMENTACAO = NTA.DTA_HRA_NOTA AND " & vbCrLf &
                      "       IM.NRO_MOVIMENTACAO = NTA.NRO_NOTA " & vbCrLf &
                      "    LEFT OUTER JOIN TB_FABRICANTE FA (NOLOCK) ON " & vbCrLf &
                      "       FA.COD_FABRICANTE = NTA.COD_RELACIONA " & vbCrLf &
                      "    LEFT OUTER JOIN TB_EMPRESAS E1  (NOLOCK) ON " & vbCrLf &
                      "       E1.COD_LOJA = NTA.COD_RELACIONA " & vbCrLf &
                      "    LEFT OUTER JOIN TB_CEP CP (NOLOCK) ON " & vbCrLf &
                      "       CP.UF = CASE WHEN NTA.FLAG_RELACIONA = 'L' THEN E1.UF ELSE FA.UF END AND " & vbCrLf &
                      "       CP.NRO_CEP = CASE WHEN NTA.FLAG_RELACIONA = 'L' THEN E1.NRO_CEP ELSE FA.NRO_CEP END  " & vbCrLf &
                      "    WHERE " & vbCrLf &
                      "       IM.COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf &
                      "       IM.FLG_MOVIMENTACAO in ('N') AND " & vbCrLf &
                      "       IM.DTA_MOVIMENTACAO >= '" & sDtaInicial & " 00:00:00' AND " & vbCrLf &
                      "       IM.DTA_MOVIMENTACAO <= '" & sDtaFinal & " 23:59:59' AND " & vbCrLf &
                      "       ISNULL(NTA.COD_RELACIONA, '') <> ''  AND " & vbCrLf &
                      "       ISNULL(NTA.FLAG_RELACIONA,'') IN ('F','L') AND " & vbCrLf &
                      "       ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C') " & vbCrLf
            ' The GROUP BY repeats each CASE from the SELECT so those expressions stay valid under
            ' grouping; keep both copies in step when editing either one. The same string then
            ' starts the fourth SELECT with no separator, which T-SQL accepts because statements
            ' need no semicolon.
            Reg0150 = Reg0150 & "    GROUP BY	" & vbCrLf &
                      "       NTA.COD_RELACIONA, " & vbCrLf &
                      "       Case When NTA.FLAG_RELACIONA = 'L' THEN E1.DSC_FANTASIA ELSE ISNULL(FA.DSC_FANTASIA, '') END, " & vbCrLf &
                      "       CASE WHEN NTA.FLAG_RELACIONA = 'L' THEN E1.NRO_CNPJ  ELSE CASE WHEN LEN(ISNULL(FA.CNPJCPF, '')) > 11 THEN ISNULL(FA.CNPJCPF, '') ELSE '' END END, " & vbCrLf &
                      "	                          CASE WHEN NTA.FLAG_RELACIONA = 'L' THEN '' ELSE CASE WHEN LEN(ISNULL(FA.CNPJCPF, '')) <= 11 THEN ISNULL(FA.CNPJCPF, '') ELSE '' END END, " & vbCrLf &
                      "       CP.COD_MUNICIPIO, FA.UF, FA.DSC_MUNICIPIO, " & vbCrLf &
                      "       CASE WHEN NTA.FLAG_RELACIONA = 'L' THEN ISNULL(E1.DSC_ENDERECO,'')  ELSE ISNULL(FA.DSC_ENDERECO, '') END, " & vbCrLf &
                      "       CASE WHEN NTA.FLAG_RELACIONA = 'L' THEN ISNULL(E1.DSC_BAIRRO,'') ELSE ISNULL(FA.DSC_BAIRRO, '') END " & vbCrLf &
                      " " & vbCrLf &
                      " /************** CLIENTE IDENTIFICADOS *************/        " & vbCrLf &
                      "	SELECT 	                                                    " & vbCrLf &
                      "	'0150' AS REG_0150,                                   	    " & vbCrLf &
                      "	'C'+DV.COD_CLIENTE  AS COD_PART,                          	    " & vbCrLf &
                      "	ISNULL(CL.NOME_FANTASIA,'') AS NOME,                  	    " & vbCrLf &
                      "	'1058' AS COD_PAIS,                                   	    " & vbCrLf &
                      "	CASE WHEN LEN(ISNULL(CL.CNPJ_CPF,'')) > 11 THEN ISNULL(CL.CNPJ_CPF,'') ELSE '' END AS CNPJ,                                           	    " & vbCrLf &
                      "	CASE WHEN LEN(ISNULL(CL.CNPJ_CPF,'')) <= 11 THEN ISNULL(CL.CNPJ_CPF,'') ELSE '' END AS CPF, " & vbCrLf &
                      "	'' AS IE,                                             	    " & vbCrLf &
                      "   CASE WHEN ISNULL(CP.COD_MUNICIPIO,'') <> '' THEN ISNULL(CP.COD_MUNICIPIO,'') ELSE " & vbCrLf &
                      "             ISNULL((SELECT TOP (1) CP.COD_MUNICIPIO               " & vbCrLf &
                      "                                         FROM TB_CEP CP                      " & vbCrLf &
                      "                                         WHERE CP.DSC_MUNICIPIO = CL.MUNICIPIO  AND  " & vbCrLf &
                      "                                         CP.UF = CL.UF),'') END AS COD_MUN , " & vbCrLf &
                      "	'' AS SUFRAMA,                                        	    " & vbCrLf &
                      "	ISNULL(CL.NOME_LOGRADOURO ,'') AS ENDE,               	    " & vbCrLf &
                      "	ISNULL(CL.NRO_IMOVEL,'')  AS NUM,                     	    " & vbCrLf &
                      "	'' AS COMPL,                                          	    " & vbCrLf &
                      "	ISNULL(CL.BAIRRO ,'') AS BAIRRO  	                         " & vbCrLf &
                      "	FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM                	    " & vbCrLf &
                      "	LEFT OUTER JOIN TB_VENDAS  (NOLOCK)  VD ON            	    " & vbCrLf &
                      "	    VD.COD_LOJA = IM.COD_LOJA And                  	       " & vbCrLf &
                      "	    VD.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO And     	       " & vbCrLf &
                      "	    VD.NRO_VENDA = IM.NRO_MOVIMENTACAO	                      " & vbCrLf &
                      "	LEFT OUTER JOIN TB_DADOS_VENDAS (NOLOCK)  DV ON       	    " & vbCrLf &
                      "	    DV.COD_LOJA = IM.COD_LOJA AND                  	       " & vbCrLf &
                      "	    DV.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO AND     	       " & vbCrLf &
                      "	    DV.NRO_VENDA = IM.NRO_MOVIMENTACAO AND         	       " & vbCrLf &
                      "	    DV.FLG_DADOS_VENDAS IN ('I')  	                         " & vbCrLf &
                      "	LEFT OUTER JOIN  TB_NOTA (NOLOCK) NTA ON              	    " & vbCrLf &
                      "	    NTA.COD_LOJA = VD.COD_LOJA And                 	       " & vbCrLf &
                      "	    NTA.IDE_NOTA = VD.IDE_NOTA                     	       " & vbCrLf &
                      "	LEFT OUTER JOIN TB_CLIENTE  (NOLOCK) CL ON            	    " & vbCrLf &
                      "	    CL.COD_CLIENTE = DV.COD_CLIENTE 	                      " & vbCrLf &
                      "	LEFT OUTER JOIN TB_CEP CP ON 	                               " & vbCrLf &
                      "	   CP.NRO_CEP = CL.NRO_CEP AND	                            " & vbCrLf &
                      "	   CP.UF = CL.UF 	                                           " & vbCrLf &
                      "  LEFT OUTER JOIN TB_CFEC (NOLOCK) CF ON                       " & vbCrLf &
                      "     CF.COD_LOJA = VD.COD_LOJA And                             " & vbCrLf &
                      "     CF.DTA_HRA_VENDA = VD.DTA_HRA_VENDA AnD                   " & vbCrLf &
                      "     CF.NRO_VENDA = VD.NRO_VENDA                               " & vbCrLf &
                      "	WHERE                                                 	    " & vbCrLf &
                      "	 IM.COD_LOJA ='" & sCodLoja & "' AND                   	    " & vbCrLf &
                      "	 IM.FLG_MOVIMENTACAO ='V' AND                              	 " & vbCrLf &
                      "	 IM.DTA_MOVIMENTACAO >= '" & sDtaInicial & " 00:00:00' AND 	 " & vbCrLf &
                      "	 IM.DTA_MOVIMENTACAO <= '" & sDtaFinal & " 23:59:59' 	AND    " & vbCrLf &
                      "   VD.IDE_NOTA Is Not NULL And                                 " & vbCrLf &
                      "   DV.COD_CLIENTE Is Not NULL AND " & vbCrLf &
                      "  ISNULL(NTA.COD_RELACIONA, '') <> ''  AND " & vbCrLf &
                      "  ISNULL(NTA.FLAG_RELACIONA,'') = 'C' AND " & vbCrLf &
                      "  ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C') " & vbCrLf
            ' Closes the fourth result set: sales movements ('V') whose sale row has a note
            ' (VD.IDE_NOTA) and an identified customer in TB_DADOS_VENDAS rows flagged 'I'. The
            ' note must also point to a client ('C'). The participant is that customer, with the
            ' 'C' prefix, and grouping by DV.COD_CLIENTE yields one row per customer.
            Reg0150 = Reg0150 & "	GROUP BY                                	                   " & vbCrLf &
                      "	 DV.COD_CLIENTE,                          	                " & vbCrLf &
                      "	 CL.NOME_FANTASIA,                                           " & vbCrLf &
                      "   CNPJ_CPF,                                                   " & vbCrLf &
                      "	 CP.COD_MUNICIPIO,                                           " & vbCrLf &
                      "	 CL.NOME_LOGRADOURO,                         	             " & vbCrLf &
                      "	 CL.NRO_IMOVEL,                                              " & vbCrLf &
                      "	 CL.BAIRRO, CL.MUNICIPIO, CL.UF	                                                 " & vbCrLf
        Catch ex As Exception
            ' Every rethrowing function in the class builds its message as the function name, '
            ' -', a line break and the inner message, so the message names the register whose
            ' command failed.
            Throw New Exception("Reg0150 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Collects units of measure into #UNIDADE from three sources, then returns the distinct pairs
    ''' and drops the table. The CREATE, the INSERTs, the SELECT and the DROP must run in one
    ''' session call, because a temporary table is visible only to the session that created it. A
    ''' unit missing from TB_UNIDADE is described as 'UNIDADE'.
    ''' </summary>
    Public Shared Function Reg0190(ByRef sDtaInicial As String, ByRef sDtaFinal As String, ByRef sCodLoja As String, ByVal sForne As String) As String
        Try
            ' The columns are fixed at 5 characters for the code and 20 for the description, and
            ' longer values make the INSERT fail under SQL Server's default truncation checks. The
            ' first source covers receipts and outbound notes ('R','N'). It takes the product's
            ' unit, or the movement's own unit when the product has none.
            Reg0190 = " CREATE TABLE #UNIDADE                       " & vbCrLf &
                      " (COD_UNIDADE VARCHAR(5),                    " & vbCrLf &
                      "  DSC_UNIDADE VARCHAR(20))                   " & vbCrLf &
                      "  /***************RECEPÇÃO DE MERCADORIA****************/" & vbCrLf &
                      " INSERT #UNIDADE(                            " & vbCrLf &
                      " COD_UNIDADE,                                " & vbCrLf &
                      " DSC_UNIDADE)                                " & vbCrLf &
                      " (SELECT                                     " & vbCrLf &
                      " ISNULL(PB.COD_UNIDADE,IM.COD_UNIDADE),                " & vbCrLf &
                      " ISNULL(U.DSC_UNIDADE,'UNIDADE')             " & vbCrLf &
                      " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM      " & vbCrLf &
                      " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON    " & vbCrLf &
                      " PB.COD_PRODUTO = IM.COD_PRODUTO            " & vbCrLf &
                      "	LEFT OUTER JOIN TB_NOTA NTA ON		          " & vbCrLf &
                      "	NTA.COD_LOJA = IM.COD_LOJA  AND " & vbCrLf &
                      "	NTA.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO AND " & vbCrLf &
                      "	NTA.NRO_NOTA = IM.NRO_MOVIMENTACAO " & vbCrLf &
                      " LEFT OUTER JOIN TB_UNIDADE (NOLOCK)U ON     " & vbCrLf &
                      "  U.COD_UNIDADE =  ISNULL(PB.COD_UNIDADE,IM.COD_UNIDADE)             " & vbCrLf &
                      "  WHERE                                      " & vbCrLf &
                      "  IM.COD_LOJA ='" & sCodLoja & "' AND         " & vbCrLf &
                      "  IM.DTA_MOVIMENTACAO >= '" & sDtaInicial & " 00:00:00' AND  " & vbCrLf &
                      "  IM.DTA_MOVIMENTACAO <='" & sDtaFinal & " 23:59:59' AND  " & vbCrLf &
                      "  IM.FLG_MOVIMENTACAO IN ('R','N')               " & vbCrLf
            ' The supplier exclusion is appended before the GROUP BY fragment, which also closes
            ' the parenthesis opened before SELECT. Moving the exclusion after that fragment would
            ' put the AND outside the subquery and break the statement. While it is active,
            ' movements without a note drop out, because a NULL party code never satisfies NOT IN.
            If sForne <> String.Empty Then
                Reg0190 = Reg0190 & " AND NTA.COD_RELACIONA NOT IN (" & sForne & ")" & vbCrLf
            End If
            Reg0190 = Reg0190 & " GROUP BY                                    " & vbCrLf &
                      " ISNULL(PB.COD_UNIDADE,IM.COD_UNIDADE),                " & vbCrLf &
                      " ISNULL(U.DSC_UNIDADE,'UNIDADE'))            " & vbCrLf
            ' Second source: ECF sales ('V'). Items reach TB_DADOS_ECF by store, terminal,
            ' taxation code, rate and the sale day as a yyyymmdd string, and then reach TB_ECF.
            ' Only sales with positive COO and CCF on a day with a recorded reduction are kept.
            ' The unit defaults to 'UN' here instead of the movement's unit, so the <> '' test
            ' only drops products whose unit is stored as an empty string.
            Reg0190 = Reg0190 & " /***************VENDAS COM ECF***************/" & vbCrLf &
                      " INSERT #UNIDADE(                            " & vbCrLf &
                      " COD_UNIDADE,                                " & vbCrLf &
                      " DSC_UNIDADE)                                " & vbCrLf &
                      " (SELECT                                     " & vbCrLf &
                      " ISNULL(PB.COD_UNIDADE,'UN'),                " & vbCrLf &
                      " ISNULL(U.DSC_UNIDADE,'UNIDADE')             " & vbCrLf &
                      " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM      " & vbCrLf &
                      " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON     " & vbCrLf &
                      "      PB.COD_PRODUTO = IM.COD_PRODUTO        " & vbCrLf &
                      "	LEFT OUTER JOIN TB_UNIDADE (NOLOCK) U ON    " & vbCrLf &
                      "      U.COD_UNIDADE = ISNULL(PB.COD_UNIDADE,'UN') " & vbCrLf &
                      "	LEFT OUTER JOIN TB_VENDAS (NOLOCK) VD ON    " & vbCrLf &
                      "      VD.COD_LOJA = IM.COD_LOJA And          " & vbCrLf &
                      "      VD.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO And " & vbCrLf &
                      "      VD.NRO_VENDA = IM.NRO_MOVIMENTACAO     " & vbCrLf &
                      "	LEFT OUTER JOIN TB_DADOS_ECF (NOLOCK) DAE ON" & vbCrLf &
                      "      DAE.COD_LOJA = IM.COD_LOJA And         " & vbCrLf &
                      "      DAE.NRO_TERMINAL = VD.COD_TERMINAL And " & vbCrLf &
                      "      DAE.COD_TRIBUTADO = IM.COD_TRIBUTACAO And" & vbCrLf &
                      "      DAE.PER_TRIBUTACAO = IM.PER_TRIBUTACAO  AND " & vbCrLf &
                      "      DAE.DTA_ECF = CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) " & vbCrLf &
                      " LEFT OUTER JOIN TB_ECF (NOLOCK) EF ON       " & vbCrLf &
                      "      EF.COD_LOJA = DAE.COD_LOJA And         " & vbCrLf &
                      "      EF.DTA_ECF = DAE.DTA_ECF And           " & vbCrLf &
                      "      EF.NRO_TERMINAL = DAE.NRO_TERMINAL     " & vbCrLf &
                      " WHERE                                       " & vbCrLf &
                      " IM.COD_LOJA ='" & sCodLoja & "' AND         " & vbCrLf &
                      " EF.DTA_ECF  >= '" & sDtaInicial & " 00:00:00' AND " & vbCrLf &
                      " EF.DTA_ECF  <='" & sDtaFinal & " 23:59:59' AND  " & vbCrLf &
                      " IM.FLG_MOVIMENTACAO IN ('V') AND            " & vbCrLf &
                      " ISNULL(PB.COD_UNIDADE,'UN') <> '' AND       " & vbCrLf &
                      " VD.COO > 0 AND VD.CCF > 0 AND               " & vbCrLf &
                      " EF.DTA_REDUCAO IS NOT NULL                  " & vbCrLf &
                      " GROUP BY                                    " & vbCrLf &
                      " ISNULL(PB.COD_UNIDADE,'UN'),                " & vbCrLf &
                      " ISNULL(U.DSC_UNIDADE,'UNIDADE'))            " & vbCrLf
            ' Third source: sales whose sale row has FLG_NOTA 'S', without the ECF joins and again
            ' defaulting to 'UN'. This block has no GROUP BY, so repeated units pass through to
            ' the final DISTINCT.
            Reg0190 = Reg0190 & "/******** venda com nota  ***************/  " & vbCrLf &
                      " INSERT #UNIDADE(                            " & vbCrLf &
                      " COD_UNIDADE,                                " & vbCrLf &
                      " DSC_UNIDADE)                                " & vbCrLf &
                      " (                                           " & vbCrLf &
                      " SELECT                                      " & vbCrLf &
                      " ISNULL(PB.COD_UNIDADE,'UN'),                " & vbCrLf &
                      " ISNULL(U.DSC_UNIDADE,'UNIDADE')             " & vbCrLf &
                      " FROM TB_ITENS_MOVIMENTACAO IM               " & vbCrLf &
                      " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON     " & vbCrLf &
                      "  PB.COD_PRODUTO = IM.COD_PRODUTO            " & vbCrLf &
                      " LEFT OUTER JOIN TB_UNIDADE U ON             " & vbCrLf &
                      " U.COD_UNIDADE = ISNULL(PB.COD_UNIDADE,'UN') " & vbCrLf &
                      " LEFT OUTER JOIN TB_VENDAS VD ON             " & vbCrLf &
                      " VD.COD_LOJA = IM.COD_LOJA And               " & vbCrLf &
                      " VD.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO And  " & vbCrLf &
                      " VD.NRO_VENDA = IM.NRO_MOVIMENTACAO          " & vbCrLf &
                      " WHERE                                       " & vbCrLf &
                      " IM.COD_LOJA ='" & sCodLoja & "' AND         " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO   >= '" & sDtaInicial & " 00:00:00' AND " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO <='" & sDtaFinal & " 23:59:59' AND " & vbCrLf &
                      " IM.FLG_MOVIMENTACAO IN ('V') AND            " & vbCrLf &
                      " ISNULL(PB.COD_UNIDADE,'UN') <> '' AND       " & vbCrLf &
                      " VD.FLG_NOTA ='S')                           " & vbCrLf
            ' The final DISTINCT returns one row per code and description pair, however many
            ' sources supplied it. The DROP follows in the same batch, so a later call on the same
            ' connection can create #UNIDADE again.
            Reg0190 = Reg0190 & " SELECT DISTINCT                           " & vbCrLf &
                      " '0190' AS REG_0190,                   " & vbCrLf &
                      " COD_UNIDADE AS UNID,                      " & vbCrLf &
                      " DSC_UNIDADE AS DESCR                      " & vbCrLf &
                      " FROM #UNIDADE                             " & vbCrLf &
                      " DROP TABLE #UNIDADE                       " & vbCrLf
        Catch ex As Exception
            Throw New Exception("Reg0190 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Builds the item records through #PRODMOVIMENTADO. Five INSERT…SELECT blocks always run:
    ''' receipts, sales with TB_CFEC model '65', ECF sales, model 55 notes reached through a sale,
    ''' and model 55 notes not referenced by any sale. A sixth block runs only when bInventario is
    ''' True and adds the store's active products with stock left at the period end. The final
    ''' SELECT groups by product code so each product appears once, and the table is dropped in the
    ''' same batch.
    ''' </summary>
    Public Shared Function Reg0200(ByRef sDtaInicial As String, ByRef sDtaFinal As String, ByRef sCodLoja As String, ByVal sForne As String, ByVal bInventario As Boolean) As String
        Try
            ' The widths bound what can be inserted: code 14, description 50, unit 3,
            ' classification 30, CEST 30, and a rate of DECIMAL(5,2), so at most 999.99. Longer
            ' values make an INSERT fail under SQL Server's default truncation checks.
            Reg0200 = " CREATE TABLE #PRODMOVIMENTADO                              " & vbCrLf &
                      " (                                                          " & vbCrLf &
                      " COD_PRODUTO VARCHAR(14),                                   " & vbCrLf &
                      " DSC_PRODUTO VARCHAR(50),                                   " & vbCrLf &
                      " UNIDADE VARCHAR(3) ,                                       " & vbCrLf &
                      " CLASSIFICACAO VARCHAR(30),                                 " & vbCrLf &
                      " CEST VARCHAR(30),                                          " & vbCrLf &
                      " ALIQ DECIMAL(5,2))                                         " & vbCrLf
            ' Receipt block ('R'). The description comes from the movement row, not the product
            ' master, and CEST is seven blanks when the product has none. The note is joined by
            ' store, timestamp and number so that its model and supplier can be filtered on.
            Reg0200 = Reg0200 & "/*************IDENTIFICAÇÃO PRODUTOS ENTRADA *************/" & vbCrLf &
                      "INSERT #PRODMOVIMENTADO                                    " & vbCrLf &
                      " ( COD_PRODUTO,                                            " & vbCrLf &
                      "   DSC_PRODUTO,                                            " & vbCrLf &
                      "   UNIDADE,                                                " & vbCrLf &
                      "   CLASSIFICACAO,                                          " & vbCrLf &
                      "   CEST,                                                   " & vbCrLf &
                      "   ALIQ)                                                   " & vbCrLf &
                      "(SELECT                                                    " & vbCrLf &
                      "   IM.COD_PRODUTO,                                         " & vbCrLf &
                      "   IM.DSC_PRODUTO,                                         " & vbCrLf &
                      "   ISNULL(PB.COD_UNIDADE,'UN'),                                         " & vbCrLf &
                      "   CL.DSC_CLASSIFICACAO,                                   " & vbCrLf &
                      "   ISNULL(PB.DSC_CEST, '       '),                          " & vbCrLf &
                      "   IM.PER_TRIBUTACAO                                       " & vbCrLf &
                      "FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM                    " & vbCrLf &
                      " LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) PB ON          " & vbCrLf &
                      "   PB.COD_PRODUTO = IM.COD_PRODUTO                         " & vbCrLf &
                      " LEFT OUTER JOIN TB_CLASSIFICACAO (NOLOCK) CL ON           " & vbCrLf &
                      "   CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO             " & vbCrLf &
                      " LEFT OUTER JOIN TB_NOTA NTA ON		          " & vbCrLf &
                      " NTA.COD_LOJA = IM.COD_LOJA  AND " & vbCrLf &
                      " NTA.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO AND " & vbCrLf &
                      " NTA.NRO_NOTA = IM.NRO_MOVIMENTACAO " & vbCrLf
            ' Notes of models '06','21','22','28','29','66' are left out here. RegC500 and RegD500
            ' report them instead. A receipt with no note reads as model '' and stays in.
            Reg0200 = Reg0200 & " WHERE                                                     " & vbCrLf &
                      "   IM.COD_LOJA ='" & sCodLoja & "' AND                     " & vbCrLf &
                      "   IM.DTA_MOVIMENTACAO >='" & sDtaInicial & " 00:00:00' AND" & vbCrLf &
                      "   IM.DTA_MOVIMENTACAO <='" & sDtaFinal & " 23:59:59' AND  " & vbCrLf &
                      "   IM.FLG_MOVIMENTACAO IN ('R') AND                        " & vbCrLf &
                      "   ISNULL(NTA.NRO_MODELO,'') NOT IN ('06','21','22','28','29','66')  " & vbCrLf
            ' The same verbatim supplier list as in Reg0150. It is appended before the closing
            ' parenthesis added next, so it stays inside this INSERT's subquery.
            If sForne <> String.Empty Then
                Reg0200 = Reg0200 & " AND NTA.COD_RELACIONA NOT IN (" & sForne & ")" & vbCrLf
            End If
            ' Closes the parenthesis opened before the receipt SELECT. Every INSERT block in this
            ' batch wraps its SELECT in parentheses the same way.
            Reg0200 = Reg0200 & ")" & vbCrLf
            ' Sales block for items whose TB_CFEC row has model '65'. Cancelled items (status 'C')
            ' are skipped, and a NULL status passes because it is read as 'Q'.
            Reg0200 = Reg0200 & "/*******IDENTIFICAÇÃO PRODUTOS VENDIDOS COM SAT***********/" & vbCrLf &
                      "INSERT #PRODMOVIMENTADO                                    " & vbCrLf &
                      " ( COD_PRODUTO,                                            " & vbCrLf &
                      "   DSC_PRODUTO,                                            " & vbCrLf &
                      "   UNIDADE,                                                " & vbCrLf &
                      "   CLASSIFICACAO,                                          " & vbCrLf &
                      "  CEST,                                                    " & vbCrLf &
                      "   ALIQ)                                                   " & vbCrLf &
                      "(SELECT                                                    " & vbCrLf &
                      "  IM.COD_PRODUTO,                                          " & vbCrLf &
                      "  IM.DSC_PRODUTO,                                          " & vbCrLf &
                      "  ISNULL(PB.COD_UNIDADE,'UN'),                                          " & vbCrLf &
                      "  CL.DSC_CLASSIFICACAO,                                    " & vbCrLf &
                      "  ISNULL(PB.DSC_CEST, '       '),                           " & vbCrLf &
                      "  IM.PER_TRIBUTACAO                                        " & vbCrLf &
                      "  FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM                   " & vbCrLf &
                      " LEFT OUTER JOIN TB_PRODUTO_BASICO(NOLOCK) PB ON           " & vbCrLf &
                      "  PB.COD_PRODUTO = IM.COD_PRODUTO                          " & vbCrLf &
                      " LEFT OUTER JOIN TB_CLASSIFICACAO CL ON                    " & vbCrLf &
                      "  CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO              " & vbCrLf
            ' A row qualifies when its sale has FLG_NOTA 'S' or when a TB_ECF row exists for the
            ' sale's store, terminal and day, with the reduction date compared as yyyymmdd.
            ' FLG_NOTA carries no table prefix, so it resolves only while no other joined table
            ' has a column of that name.
            Reg0200 = Reg0200 & " LEFT OUTER JOIN TB_VENDAS (NOLOCK) VD ON                  " & vbCrLf &
                      "  VD.COD_LOJA = IM.COD_LOJA And                            " & vbCrLf &
                      "  VD.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO And               " & vbCrLf &
                      "  VD.NRO_VENDA = IM.NRO_MOVIMENTACAO                       " & vbCrLf &
                      " LEFT OUTER JOIN TB_CFEC (NOLOCK) CF ON                    " & vbCrLf &
                      "  CF.COD_LOJA = VD.COD_LOJA And                            " & vbCrLf &
                      "  CF.DTA_HRA_VENDA = VD.DTA_HRA_VENDA And                  " & vbCrLf &
                      "  CF.NRO_VENDA = VD.NRO_VENDA                              " & vbCrLf &
                      " LEFT OUTER JOIN TB_ECF (NOLOCK) EF ON                     " & vbCrLf &
                      "  EF.COD_LOJA = VD.COD_LOJA And                            " & vbCrLf &
                      "  EF.NRO_TERMINAL = VD.COD_TERMINAL And                    " & vbCrLf &
                      "  Convert(VARCHAR(10), EF.DTA_REDUCAO, 112) =              " & vbCrLf &
                      "  Convert(VARCHAR(10), VD.DTA_HRA_VENDA, 112)              " & vbCrLf &
                      "  WHERE                                                    " & vbCrLf &
                      " IM.COD_LOJA = '" & sCodLoja & "'  AND                     " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO >= '" & sDtaInicial & " 00:00:00' AND " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO <= '" & sDtaFinal & " 23:59:59' AND   " & vbCrLf &
                      " IM.FLG_MOVIMENTACAO IN ('V') AND                          " & vbCrLf &
                      " ISNULL(CF.NRO_MODELO,'') = '65' AND                       " & vbCrLf &
                      " ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C') AND " & vbCrLf &
                      " (FLG_NOTA ='S' OR EF.NRO_TERMINAL IS NOT NULL) )          " & vbCrLf
            ' ECF block: sales items are joined to TB_DADOS_ECF on store, terminal and day, then
            ' to TB_ECF on day, store, terminal and series. An item is kept only when that chain
            ' reaches a reduction number. Returned sales (STS_DEVOLUCAO 'D') and cancelled items
            ' are left out. An item can match several TB_DADOS_ECF rows for the day and be
            ' inserted more than once, and the final grouping reduces it to one row.
            Reg0200 = Reg0200 & "/*********PRODUTOS VENDIDOS UTILIZANDO ECF ***************/" & vbCrLf &
                      "INSERT #PRODMOVIMENTADO                                    " & vbCrLf &
                      " (COD_PRODUTO,                                             " & vbCrLf &
                      "  DSC_PRODUTO,                                             " & vbCrLf &
                      "  UNIDADE,                                                 " & vbCrLf &
                      "  CLASSIFICACAO,                                           " & vbCrLf &
                      "  CEST,                                                    " & vbCrLf &
                      "  ALIQ)                                                    " & vbCrLf &
                      " (SELECT                                                   " & vbCrLf &
                      "  IM.COD_PRODUTO,                                          " & vbCrLf &
                      "  IM.DSC_PRODUTO,                                          " & vbCrLf &
                      "  ISNULL(PB.COD_UNIDADE,'UN'),                                          " & vbCrLf &
                      "  CL.DSC_CLASSIFICACAO,                                    " & vbCrLf &
                      "  ISNULL(PB.DSC_CEST, '       '),                          " & vbCrLf &
                      "  IM.PER_TRIBUTACAO                                        " & vbCrLf &
                      " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM                    " & vbCrLf &
                      " LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) PB ON          " & vbCrLf &
                      "  PB.COD_PRODUTO = IM.COD_PRODUTO                          " & vbCrLf &
                      " LEFT OUTER JOIN TB_CLASSIFICACAO (NOLOCK)  CL ON          " & vbCrLf &
                      "  CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO              " & vbCrLf
            Reg0200 = Reg0200 & " LEFT OUTER JOIN TB_VENDAS (NOLOCK) VD ON                  " & vbCrLf &
                      "  VD.COD_LOJA = IM.COD_LOJA And                            " & vbCrLf &
                      "  VD.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO And               " & vbCrLf &
                      "  VD.NRO_VENDA = IM.NRO_MOVIMENTACAO                       " & vbCrLf &
                      " LEFT OUTER JOIN  TB_DADOS_ECF (NOLOCK) DAF ON             " & vbCrLf &
                      "  DAF.COD_LOJA = VD.COD_LOJA And                           " & vbCrLf &
                      "  DAF.NRO_TERMINAL = VD.COD_TERMINAL And                   " & vbCrLf &
                      "  CONVERT(varchar(10),DAF.DTA_ECF,112) = CONVERT(VARCHAR(10),IM.DTA_MOVIMENTACAO,112)  " & vbCrLf &
                      " LEFT OUTER JOIN TB_ECF (NOLOCK) EF ON                     " & vbCrLf &
                      "  EF.DTA_ECF = DAF.DTA_ECF And                             " & vbCrLf &
                      "  EF.COD_LOJA = DAF.COD_LOJA And                           " & vbCrLf &
                      "  EF.NRO_TERMINAL = DAF.NRO_TERMINAL And                   " & vbCrLf &
                      "  EF.NRO_SERIE = DAF.NRO_SERIE                             " & vbCrLf &
                      " WHERE                                                     " & vbCrLf &
                      "   IM.COD_LOJA = '" & sCodLoja & "'  AND                   " & vbCrLf &
                      "  IM.DTA_MOVIMENTACAO  >= '" & sDtaInicial & " 00:00:00' AND   " & vbCrLf &
                      "   IM.DTA_MOVIMENTACAO  <= '" & sDtaFinal & " 23:59:59' AND     " & vbCrLf &
                      "   IM.FLG_MOVIMENTACAO IN ('V') AND                        " & vbCrLf &
                      " ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C') AND " & vbCrLf &
                      " ISNULL(VD.STS_DEVOLUCAO,'') <> 'D' AND " & vbCrLf &
                      "  	EF.NRO_REDUCAOZ IS NOT NULL)                            " & vbCrLf

            ' Model 55 block reached through the sale: item, then TB_VENDAS, then TB_NOTA by
            ' IDE_NOTA, accepting movement types 'V' and 'N'. The model must equal '55' exactly,
            ' so a note with a NULL model, or a sale without a note, drops out.
            Reg0200 = Reg0200 & "/*******PRODUTOS VENDIDOS UTILIZANDO NOTA 55 *************/" & vbCrLf &
                      " INSERT #PRODMOVIMENTADO                                   " & vbCrLf &
                      " (COD_PRODUTO,                                             " & vbCrLf &
                      "  DSC_PRODUTO,                                             " & vbCrLf &
                      "  UNIDADE,                                                 " & vbCrLf &
                      "  CLASSIFICACAO,                                           " & vbCrLf &
                      "  CEST,                                                    " & vbCrLf &
                      "  ALIQ)                                                    " & vbCrLf &
                      " (SELECT                                                   " & vbCrLf &
                      "  IM.COD_PRODUTO,                                          " & vbCrLf &
                      "  IM.DSC_PRODUTO,                                          " & vbCrLf &
                      "  ISNULL(PB.COD_UNIDADE,'UN') ,                                          " & vbCrLf &
                      "  CL.DSC_CLASSIFICACAO,                                    " & vbCrLf &
                      "  ISNULL(PB.DSC_CEST, '       '),                           " & vbCrLf &
                      "  IM.PER_TRIBUTACAO                                        " & vbCrLf &
                      " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM                    " & vbCrLf &
                      " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON                   " & vbCrLf &
                      "  PB.COD_PRODUTO = IM.COD_PRODUTO                          " & vbCrLf &
                      " LEFT OUTER JOIN TB_CLASSIFICACAO CL ON                    " & vbCrLf &
                      "  CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO              " & vbCrLf
            Reg0200 = Reg0200 & " LEFT OUTER JOIN TB_VENDAS(NOLOCK) VD ON                   " & vbCrLf &
                      "  VD.COD_LOJA = IM.COD_LOJA And                            " & vbCrLf &
                      "  VD.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO And               " & vbCrLf &
                      "  VD.NRO_VENDA = IM.NRO_MOVIMENTACAO                       " & vbCrLf &
                      " LEFT OUTER JOIN TB_NOTA (NOLOCK) NTA ON                   " & vbCrLf &
                      "  NTA.COD_LOJA = VD.COD_LOJA And                           " & vbCrLf &
                      "  NTA.IDE_NOTA = VD.IDE_NOTA                               " & vbCrLf &
                      " WHERE                                                     " & vbCrLf &
                      "  IM.COD_LOJA ='" & sCodLoja & "' AND                      " & vbCrLf &
                      "  IM.FLG_MOVIMENTACAO IN ('V','N') AND                             " & vbCrLf &
                      " ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C') AND " & vbCrLf &
                      "  NTA.NRO_MODELO  = '55'  AND                              " & vbCrLf &
                      "  IM.DTA_MOVIMENTACAO >='" & sDtaInicial & " 00:00:00' AND " & vbCrLf &
                      "  IM.DTA_MOVIMENTACAO <='" & sDtaFinal & " 23:59:59')      " & vbCrLf

            ' Model 55 notes reached directly by store, number and timestamp, for 'N' movements
            ' only. The correlated subquery keeps only notes that no sale references through
            ' IDE_NOTA, which keeps this path apart from the previous block. If two sales share
            ' one IDE_NOTA, the scalar subquery raises an error and the statement fails.
            Reg0200 = Reg0200 & "/*******NOTA 55 *************/" & vbCrLf &
                      " INSERT #PRODMOVIMENTADO                                   " & vbCrLf &
                      " (COD_PRODUTO,                                             " & vbCrLf &
                      "  DSC_PRODUTO,                                             " & vbCrLf &
                      "  UNIDADE,                                                 " & vbCrLf &
                      "  CLASSIFICACAO,                                           " & vbCrLf &
                      "  CEST,                                                    " & vbCrLf &
                      "  ALIQ)                                                    " & vbCrLf &
                      " (SELECT                                                   " & vbCrLf &
                      "  IM.COD_PRODUTO,                                          " & vbCrLf &
                      "  IM.DSC_PRODUTO,                                          " & vbCrLf &
                      "  ISNULL(PB.COD_UNIDADE,'UN') ,                                          " & vbCrLf &
                      "  CL.DSC_CLASSIFICACAO,                                    " & vbCrLf &
                      "  ISNULL(PB.DSC_CEST, '       '),                           " & vbCrLf &
                      "  IM.PER_TRIBUTACAO                                        " & vbCrLf &
                      " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM                    " & vbCrLf &
                      " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON                   " & vbCrLf &
                      "  PB.COD_PRODUTO = IM.COD_PRODUTO                          " & vbCrLf &
                      " LEFT OUTER JOIN TB_CLASSIFICACAO CL ON                    " & vbCrLf &
                      "  CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO              " & vbCrLf
            Reg0200 = Reg0200 & " LEFT OUTER JOIN TB_NOTA (NOLOCK) NTA ON                   " & vbCrLf &
                      "  NTA.COD_LOJA = IM.COD_LOJA And                           " & vbCrLf &
                      "  NTA.NRO_NOTA = IM.NRO_MOVIMENTACAO AND " & vbCrLf &
                      "  NTA.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO " & vbCrLf &
                      " WHERE                                                     " & vbCrLf &
                      "  IM.COD_LOJA ='" & sCodLoja & "' AND                      " & vbCrLf &
                      "  IM.FLG_MOVIMENTACAO IN ('N') AND                             " & vbCrLf &
                      " ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C') AND " & vbCrLf &
                      "  NTA.NRO_MODELO  = '55'  AND                              " & vbCrLf &
                      " (SELECT IDE_NOTA FROM TB_VENDAS WHERE IDE_NOTA = NTA.IDE_NOTA) IS NULL AND " & vbCrLf &
                      "  IM.DTA_MOVIMENTACAO >='" & sDtaInicial & " 00:00:00' AND " & vbCrLf &
                      "  IM.DTA_MOVIMENTACAO <='" & sDtaFinal & " 23:59:59')      " & vbCrLf

            ' Runs only when bInventario is True. It adds every product with status 'A' in the
            ' store's stock table whose quantity at the period end is positive. That quantity is
            ' QTD_ESTOQUE of the latest movement up to sDtaFinal 23:59:59, or QTA_ESTOQUE when the
            ' product never moved. A product with 5 units in stock and no movements is listed,
            ' while one whose last movement left 0 is not, even if the stock table shows units.
            If bInventario = True Then
                Reg0200 = Reg0200 & "/*******PRODUTOS CADASTRO *************/" & vbCrLf &
                          " INSERT #PRODMOVIMENTADO                                   " & vbCrLf &
                          " (COD_PRODUTO,                                             " & vbCrLf &
                          "  DSC_PRODUTO,                                             " & vbCrLf &
                          "  UNIDADE,                                                 " & vbCrLf &
                          "  CLASSIFICACAO,                                           " & vbCrLf &
                          "  CEST,                                                    " & vbCrLf &
                          "  ALIQ)                                                    " & vbCrLf &
                          " (SELECT                                                   " & vbCrLf &
                          "  PB.COD_PRODUTO,                                          " & vbCrLf &
                          "  PB.DSC_PRODUTO,                                          " & vbCrLf &
                          "  ISNULL(PB.COD_UNIDADE,'UN') AS COD_UNIDADE,                                          " & vbCrLf &
                          "  CL.DSC_CLASSIFICACAO,                                    " & vbCrLf &
                          "  ISNULL(PB.DSC_CEST, '       '),                           " & vbCrLf &
                          "  ISNULL(OP.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO            " & vbCrLf &
                          " FROM TB_PRODUTO_BASICO PB                      " & vbCrLf &
                          " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbCrLf &
                          " PE.COD_PRODUTO = PB.COD_PRODUTO " & vbCrLf &
                          " LEFT OUTER JOIN TB_CLASSIFICACAO CL ON                    " & vbCrLf &
                          "  CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO              " & vbCrLf
                ' The rate comes from the store's principal sale operation for the product's
                ' classification (type 'V', operation 'S', principal 'S') and defaults to 0 when
                ' there is none. If several operation rows match, the product is inserted several
                ' times, and the final grouping still returns it once.
                Reg0200 = Reg0200 & " LEFT OUTER JOIN TB_OPERACAO_FISCAL OP ON" & vbCrLf &
                          " OP.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO AND" & vbCrLf &
                          " OP.FLG_TIPO_OPERACAO = 'V'  AND" & vbCrLf &
                          " OP.FLG_OPERACAO = 'S' AND" & vbCrLf &
                          " OP.FLG_PRINCIPAL = 'S' AND" & vbCrLf &
                          " OP.COD_LOJA = PE.COD_LOJA" & vbCrLf &
                          " LEFT OUTER JOIN TB_EMPRESAS E ON" & vbCrLf &
                          " E.COD_LOJA = PE.COD_LOJA" & vbCrLf &
                          " WHERE" & vbCrLf &
                          " PE.COD_LOJA = '" & sCodLoja & "' AND" & vbCrLf &
                          " PE.STATUS_PRODUTO = 'A' AND " & vbCrLf &
                          " ISNULL((SELECT TOP 1 QTD_ESTOQUE FROM TB_ITENS_MOVIMENTACAO " & vbCrLf &
                          "						  WHERE " & vbCrLf &
                          "						  COD_PRODUTO = PE.COD_PRODUTO AND " & vbCrLf &
                          "						  COD_LOJA = PE.COD_LOJA AND " & vbCrLf &
                          "						  DTA_MOVIMENTACAO <= '" & sDtaFinal & " 23:59:59' " & vbCrLf &
                          "						  ORDER BY DTA_MOVIMENTACAO DESC),ISNULL(PE.QTA_ESTOQUE,0)) > 0 ) " & vbCrLf
            End If

            ' Final read: one row per COD_PRODUTO. Each descriptive column comes from a TOP 1
            ' subquery over the same temporary table, because different blocks may insert one code
            ' with different descriptions, units, classifications or rates. With no ORDER BY, SQL
            ' Server decides which of those rows supplies the value. For example, a product
            ' received at rate 12 and sold at 18 appears once, with either 12 or 18 as ALIQ_ICMS.
            Reg0200 = Reg0200 & " Select DISTINCT                                           " & vbCrLf &
                      "  '0200' AS REG_0200,                                      " & vbCrLf &
                      "   COD_PRODUTO AS COD_ITEM,                                " & vbCrLf &
                      "   (SELECT TOP 1 P.DSC_PRODUTO FROM #PRODMOVIMENTADO P WHERE P.COD_PRODUTO = #PRODMOVIMENTADO.COD_PRODUTO) AS DESCR_ITEM, " & vbCrLf &
                      "  '' AS COD_BARRA,                                         " & vbCrLf &
                      "  '' AS COD_ANT_ITEM,                                      " & vbCrLf &
                      "  (SELECT TOP 1 P.UNIDADE FROM #PRODMOVIMENTADO P WHERE P.COD_PRODUTO = #PRODMOVIMENTADO.COD_PRODUTO) AS UNID_INV,                                     " & vbCrLf &
                      " '00' AS TIPO_ITEM,                                        " & vbCrLf &
                      "  (SELECT TOP 1 P.CLASSIFICACAO FROM #PRODMOVIMENTADO P WHERE P.COD_PRODUTO = #PRODMOVIMENTADO.COD_PRODUTO) AS COD_NCM, " & vbCrLf &
                      "  (SELECT TOP 1 P.CEST FROM #PRODMOVIMENTADO P WHERE P.COD_PRODUTO = #PRODMOVIMENTADO.COD_PRODUTO) AS CEST, " & vbCrLf &
                      "  '' AS EX_IPI,                                            " & vbCrLf &
                      "  '' AS COD_GEN,                                           " & vbCrLf &
                      "  '' AS COD_LST,                                           " & vbCrLf &
                      "  (SELECT TOP 1 P.ALIQ FROM #PRODMOVIMENTADO P WHERE P.COD_PRODUTO = #PRODMOVIMENTADO.COD_PRODUTO)  AS ALIQ_ICMS " & vbCrLf &
                      " FROM #PRODMOVIMENTADO                                     " & vbCrLf &
                      "GROUP BY COD_PRODUTO                                       " & vbCrLf
            ' The DROP comes after the SELECT in the same batch, so the rows are already returned
            ' when the table goes away, and the next call can create it again.
            Reg0200 = Reg0200 & "DROP TABLE #PRODMOVIMENTADO                                " & vbCrLf
        Catch ex As Exception
            Throw New Exception("Reg0200 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Lists the CFOP codes used on receipts and outbound notes in the period, each with its
    ''' description. The INNER JOIN to TB_CFOP drops any movement whose CFOP has no row there,
    ''' including items with no CFOP. Grouping gives one row per code and description, sorted by
    ''' description. Note models '06','21','22','28','29','66' are excluded as in Reg0200.
    ''' </summary>
    Public Shared Function Reg0400(ByRef sDtaInicial As String, ByRef sDtaFinal As String, ByRef sCodLoja As String, ByVal sForne As String) As String
        Try
            Reg0400 = "  SELECT                                " & vbCrLf &
                      " '0400' AS REG_0400,                   " & vbCrLf &
                      " ISNULL(IM.NRO_CFOP,'') AS COD_NAT,    " & vbCrLf &
                      " ISNULL(CFO.DSC_CFOP,'') AS DESCR_NAT  " & vbCrLf &
                      " FROM TB_ITENS_MOVIMENTACAO IM         " & vbCrLf &
                      " INNER JOIN TB_CFOP CFO ON             " & vbCrLf &
                      " CFO.COD_CFOP = IM.NRO_CFOP            " & vbCrLf &
                      " LEFT OUTER JOIN TB_NOTA NTA ON		          " & vbCrLf &
                      " NTA.COD_LOJA = IM.COD_LOJA  AND " & vbCrLf &
                      " NTA.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO AND " & vbCrLf &
                      " NTA.NRO_NOTA = IM.NRO_MOVIMENTACAO " & vbCrLf &
                      " WHERE                                 " & vbCrLf &
                      " IM.COD_LOJA ='" & sCodLoja & "' AND   " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO >='" & sDtaInicial & " 00:00:00' AND " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO <='" & sDtaFinal & " 23:59:59' AND " & vbCrLf &
                      " IM.FLG_MOVIMENTACAO IN ('R','N') AND      " & vbCrLf &
                      " ISNULL(NTA.NRO_MODELO,'') NOT IN ('06','21','22','28','29','66')  " & vbCrLf
            ' The optional supplier exclusion goes before GROUP BY, so it joins the WHERE
            ' conditions with AND. It also drops movements that have no note.
            If sForne <> String.Empty Then
                Reg0400 = Reg0400 & " AND NTA.COD_RELACIONA NOT IN (" & sForne & ")" & vbCrLf
            End If
            Reg0400 = Reg0400 & " GROUP BY                              " & vbCrLf &
                      " ISNULL(IM.NRO_CFOP,''),                          " & vbCrLf &
                      " CFO.DSC_CFOP                          " & vbCrLf &
                      " ORDER BY CFO.DSC_CFOP ASC             " & vbCrLf
        Catch ex As Exception
            Throw New Exception("Reg0400 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Lists the analytic accounts reached from the period's CFOPs through TB_PLANO_CONTABEIS for
    ''' the same store. For receipts and outbound notes ('R','N') the note's CFOP is used, and for
    ''' any other movement type the item's own. Rows that reach no account are removed by the
    ''' COD_CONTA_ANALITICA IS NOT NULL test, which makes the account join behave like an inner
    ''' join.
    ''' </summary>
    Public Shared Function Reg0500(ByRef sDtaInicial As String, ByRef sDtaFinal As String, ByRef sCodLoja As String, ByVal sForne As String, Optional bHomol As Boolean = False) As String
        Try
            ' DT_ALT is the account's last change date as yyyymmdd (style 112). The unprefixed
            ' columns resolve only while no other joined table has a column of the same name;
            ' adding one would make the query ambiguous.
            Reg0500 = " Select DISTINCT                        " & vbCrLf &
                      " '0500' AS REG_0500,                    " & vbCrLf &
                      " CONVERT(VARCHAR,PC.DTA_ULT_ALTERACAO,112) AS DT_ALT, " & vbCrLf &
                      " COD_CONTA AS COD_NAT_CC, " & vbCrLf &
                      " COD_TIPO_CONTA AS IND_CTA, " & vbCrLf &
                      " NRO_CONTA_ANALITICA AS NIVEL, " & vbCrLf &
                      " ISNULL(COD_CONTA_ANALITICA,'') AS COD_CTA, " & vbCrLf &
                      " DSC_CONTA_ANALITICA AS NOME_CTA, " & vbCrLf &
                      " COD_CONTA_CORRELACIONADA COD_CTA_REF, " & vbCrLf &
                      " '' AS CNPJ_EST " & vbCrLf &
                      " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM  " & vbCrLf &
                      " LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) PB ON " & vbCrLf &
                      " PB.COD_PRODUTO = IM.COD_PRODUTO       " & vbCrLf
            ' The note is matched by store, number and exact timestamp. It is joined for every
            ' movement type, but the account lookup below reads its CFOP only for 'R' and 'N'.
            Reg0500 = Reg0500 & " LEFT OUTER JOIN TB_NOTA (NOLOCK) NTA ON " & vbCrLf &
                      " NTA.COD_LOJA = IM.COD_LOJA And        " & vbCrLf &
                      " NTA.NRO_NOTA = IM.NRO_MOVIMENTACAO AND " & vbCrLf &
                      " NTA.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO " & vbCrLf
            ' PC.IDE_CFOP is compared with a scalar subquery. TOP 1 keeps it to one value even if
            ' TB_CFOP holds a code twice, and an unknown or empty CFOP gives NULL, which matches
            ' no account.
            Reg0500 = Reg0500 & " LEFT OUTER JOIN TB_PLANO_CONTABEIS (NOLOCK) PC ON " & vbCrLf &
                      " PC.IDE_CFOP =  (SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = CASE WHEN IM.FLG_MOVIMENTACAO IN ('R','N') THEN ISNULL(NTA.NRO_CFOP,'') ELSE ISNULL(IM.NRO_CFOP,'') END) AND " & vbCrLf &
                      " PC.COD_LOJA = IM.COD_LOJA " & vbCrLf &
                      " WHERE " & vbCrLf
            ' Cancelled items are excluded. Here a NULL status becomes '' rather than 'Q', which
            ' still keeps the row.
            Reg0500 = Reg0500 & " IM.COD_LOJA ='" & sCodLoja & "' AND " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO >='" & sDtaInicial & " 00:00:00' AND " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO <='" & sDtaFinal & " 23:59:59' AND " & vbCrLf &
                      " ISNULL(IM.STS_ITEM_MOVIMENTACAO,'') NOT IN ('C') AND " & vbCrLf &
                      " COD_CONTA_ANALITICA IS NOT NULL " & vbCrLf
            Reg0500 = Reg0500 & " GROUP BY " & vbCrLf &
                      " CONVERT(VARCHAR,PC.DTA_ULT_ALTERACAO,112), " & vbCrLf &
                      " COD_CONTA, " & vbCrLf &
                      " COD_TIPO_CONTA, " & vbCrLf &
                      " NRO_CONTA_ANALITICA, " & vbCrLf &
                      " COD_CONTA_ANALITICA, " & vbCrLf &
                      " DSC_CONTA_ANALITICA, " & vbCrLf &
                      " COD_CONTA_CORRELACIONADA" & vbCrLf
        Catch ex As Exception
            Throw New Exception("Reg0500 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Builds the document records as five SELECT statements, returned as five result sets in this
    ''' order: model 55 receipts, outbound client notes with CFOP 5929, other outbound model 55
    ''' client notes, model 65 consumer documents from TB_CFEC, and the remaining model 55 note
    ''' movements. The blocks do not share one column list (VL_DOC2, VL_ICMS2 and VL_DESC1 appear
    ''' only in some), so each result set has to be read by its own column names. Each row
    ''' aggregates the items of one document.
    ''' </summary>
    Public Shared Function RegC100(ByRef sDtaInicial As String, ByRef sDtaFinal As String, ByRef sCodLoja As String, ByVal sForne As String) As String
        Try
            ' Receipt block, with IND_OPER '0' and IND_EMIT '1' fixed. When the note has no stored
            ' key, CHV_NFE is assembled as: state code in two digits, yymm (characters 3–6 of the
            ' yyyymmdd date), CNPJ zero-padded to 14, model forced to two characters ('55' for a
            ' missing one), series padded to 3 ('000' if empty), number padded to 9, then '1',
            ' eight zeros and '0', for 44 characters. A stored key passes through unchanged, and
            ' CHV_NFE1 shows it raw.
            RegC100 = " ------------------- ENTRADA NF-E 55  ---------------------  " & vbCrLf &
                      " Select DISTINCT                        " & vbCrLf &
                      " 'C100' AS REG_C100,                    " & vbCrLf &
                      " '0' AS IND_OPER, " & vbCrLf &
                      " '1' AS IND_EMIT, " & vbCrLf &
                      " NTA.DTA_HRA_NOTA,                      " & vbCrLf &
                      " NTA.COD_RELACIONA AS COD_PART,         " & vbCrLf &
                      " '55' AS COD_MOD,                       " & vbCrLf &
                      " '00'  AS COD_SIT,                      " & vbCrLf &
                      " CASE WHEN ISNULL(NTA.NRO_SERIE,'') = '' THEN '000' ELSE ISNULL(NTA.NRO_SERIE,'') END AS SER, " & vbCrLf &
                      " CASE WHEN LEN(NTA.NRO_NOTA) > 9 THEN RIGHT(NTA.NRO_NOTA,9) ELSE NTA.NRO_NOTA END AS ID_NOTA,               " & vbCrLf &
                      " CASE WHEN LEN(NTA.NRO_NOTA) > 9 THEN RIGHT(NTA.NRO_NOTA,9) ELSE NTA.NRO_NOTA END AS NUM_DOC,               " & vbCrLf &
                      " IM.FLG_MOVIMENTACAO, " & vbCrLf &
                      " NTA.KEY_ELETRONICA  AS CHV_NFE1,       " & vbCrLf &
                      " CASE WHEN ISNULL(NTA.KEY_ELETRONICA,'') = '' THEN " & vbCrLf &
                      "       RIGHT('00' + ISNULL(U.COD_UF,''), 2) + " & vbCrLf &
                      "       SUBSTRING(REPLACE(CONVERT(VARCHAR,NTA.DTA_HRA_NOTA,112), '-', ''),3, 4) + " & vbCrLf &
                      "       RIGHT('00000000000000' + ISNULL(NTA.NRO_CNPJ,''), 14) + " & vbCrLf &
                      "       RIGHT('55' + ISNULL(NTA.NRO_MODELO,''), 2) + " & vbCrLf &
                      "       RIGHT('000' + CASE WHEN ISNULL(NTA.NRO_SERIE,'') = '' THEN '000' ELSE ISNULL(NTA.NRO_SERIE,'') END, 3) + " & vbCrLf &
                      "       RIGHT('000000000' + RTRIM(LTRIM(NTA.NRO_NOTA)), 9) + " & vbCrLf &
                      "       '1' + " & vbCrLf &
                      "       '00000000' + " & vbCrLf &
                      "       '0' ELSE ISNULL(NTA.KEY_ELETRONICA,'') END CHV_NFE, " & vbCrLf &
                      " CONVERT(VARCHAR(10),NTA.DTA_EMISSAO,112) AS DT_DOC, " & vbCrLf &
                      " CONVERT(VARCHAR(10),NTA.DTA_HRA_NOTA,112) AS DT_E_S, " & vbCrLf
            ' VL_DOC1 and VL_DOC take the note total minus other charges, FCP and freight, so 1000
            ' − 20 − 5 − 30 = 945. Only a NULL VLR_NOTA makes the whole difference NULL, and then
            ' ISNULL falls back to the items' summed net value, plus IPI for VL_DOC. A NULL
            ' component charge is read as 0 and does not trigger the fallback.
            RegC100 = RegC100 & " ISNULL(NTA.VLR_NOTA - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)) - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FCP,0)) - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0)),SUM(ISNULL(IM.VLR_LIQUIDO,0))) AS VL_DOC1, " & vbCrLf &
                      " ISNULL(NTA.VLR_NOTA - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)) - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0)) - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FCP,0)),SUM(ISNULL(IM.VLR_LIQUIDO,0) + ISNULL(IM.VLR_IPI,0))) AS VL_DOC, " & vbCrLf
            ' VL_DESC prefers the note's two discount fields added together. If either is NULL,
            ' the sum is NULL and the items are used instead: VLR_DESC_TOTAL is treated as a
            ' percentage of quantity × unit price and truncated to cents (ROUND with a third
            ' argument of 1), so 10 on 3 × 5.00 gives 1.50 and a raw 1.239 gives 1.23. VL_BC_ICMS
            ' sums the net value of items whose taxation code is not 'F', a missing code counting
            ' as 'F'.
            RegC100 = RegC100 & " '0' AS  IND_PGTO,                      " & vbCrLf &
                      " ISNULL((NTA.VLR_DESCONTO + NTA.VLR_DESCONTO_GERAL),CONVERT(DECIMAL(10,2),ROUND(SUM((ISNULL(IM.VLR_DESC_TOTAL,0) * (IM.QTD_PEDIDO * IM.VLR_ITEM)) / 100),2,1))) AS VL_DESC, " & vbCrLf &
                      " '00' AS VL_ABAT_NT, " & vbCrLf &
                      " ISNULL(NTA.VLR_NOTA,SUM(ISNULL(IM.VLR_LIQUIDO,0))) AS VL_MERC1, " & vbCrLf &
                      " SUM((IM.QTD_PEDIDO * IM.VLR_ITEM)  + ISNULL(IM.VLR_OUTROS,0) + ISNULL(IM.VLR_FRETE,0) + ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_MERC,                     " & vbCrLf &
                      " '9' AS IND_FRT,                        " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0)) AS VL_FRT,  " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_SEGU,0)) AS VL_SEG,   " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)) AS VL_OUT_DA,        " & vbCrLf &
                      " SUM(CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN 0 ELSE ISNULL(IM.VLR_LIQUIDO,0) END) AS VL_BC_ICMS, " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_ICMS,SUM(CASE WHEN IM.COD_TRIBUTACAO = 'T' THEN CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '051' THEN (IM.VLR_LIQUIDO * 12 / 100) ELSE (IM.VLR_LIQUIDO * ISNULL(IM.PER_TRIBUTACAO,0)) / 100 END ELSE 0 END))) AS VL_ICMS,            " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),SUM(ISNULL(IM.VLR_SUBSTITUICAO,0))) AS VL_BC_ICMS_ST, " & vbCrLf
            ' VL_PIS and VL_COFINS convert each item's tax to two decimals before summing, so
            ' three items of 0.004 each give 0.00, not 0.01. The rate rows come from the CST
            ' chosen in the joins below, and ISNULL turns a missing rate into a tax of 0.
            RegC100 = RegC100 & " '0'  AS VL_ICMS_ST,                    " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_IPI,0))   AS VL_IPI,  " & vbCrLf &
                      " SUM(CONVERT(DECIMAL(12,2),ISNULL((IM.VLR_LIQUIDO * ISNULL(P.PER_PIS,0)) /100,0))) AS VL_PIS, " & vbCrLf &
                      " SUM(CONVERT(DECIMAL(12,2),ISNULL((IM.VLR_LIQUIDO * ISNULL(CF.PER_COFINS,0) /100),0))) AS VL_COFINS, " & vbCrLf &
                      " '0' AS VL_PIS_ST,                      " & vbCrLf &
                      " '0' AS VL_COFINS_ST                    " & vbCrLf &
                      " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM  " & vbCrLf &
                      " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON " & vbCrLf &
                      " PB.COD_PRODUTO = IM.COD_PRODUTO       " & vbCrLf &
                      " LEFT OUTER JOIN TB_CLASSIFICACAO CL ON" & vbCrLf &
                      " CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO               " & vbCrLf &
                      " LEFT OUTER JOIN TB_NOTA(NOLOCK) NTA ON " & vbCrLf &
                      " NTA.COD_LOJA = IM.COD_LOJA And        " & vbCrLf &
                      " NTA.NRO_NOTA = IM.NRO_MOVIMENTACAO And" & vbCrLf &
                      " NTA.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO" & vbCrLf &
                      " LEFT OUTER JOIN TB_EMPRESAS E ON" & vbCrLf &
                      " E.COD_LOJA = IM.COD_LOJA" & vbCrLf &
                      " LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) FA ON               " & vbCrLf &
                      " FA.COD_FABRICANTE = NTA.COD_RELACIONA                " & vbCrLf &
                      " LEFT OUTER JOIN TB_UF U ON             " & vbCrLf &
                      " U.UF = NTA.UF_NOTA " & vbCrLf
            ' The fiscal operation row is chosen by classification, type 'B', operation 'E' and
            ' the note's store. Its document flag is 'N' for a note CNPJ of 11 characters or fewer
            ' and 'S' otherwise. Its state flag is '70' when the item CFOP is 1910 or 1949, 'D'
            ' when note and company share a state, and 'F' otherwise. Its COD_PIS and COD_COFINS
            ' serve only as fallbacks in the next joins.
            RegC100 = RegC100 & " LEFT OUTER JOIN TB_OPERACAO_FISCAL OP ON " & vbCrLf &
                      " OP.COD_CLASSIFICACAO = CL.COD_CLASSIFICACAO And " & vbCrLf &
                      " OP.FLG_TIPO_OPERACAO = 'B' AND " & vbCrLf &
                      " OP.FLG_CGCPF = (CASE WHEN LEN(ISNULL(NTA.NRO_CNPJ,'')) <= 11 THEN 'N' ELSE 'S' END) AND " & vbCrLf &
                      " OP.FLG_ESTADO = (CASE WHEN ISNULL(IM.NRO_CFOP,'') IN ('1910','1949') THEN '70' WHEN ISNULL(NTA.UF_NOTA,'') = ISNULL(E.UF,'') THEN 'D' ELSE 'F' END) AND " & vbCrLf &
                      " OP.FLG_OPERACAO = 'E' AND " & vbCrLf &
                      " OP.COD_LOJA = NTA.COD_LOJA " & vbCrLf
            ' The CST for PIS and COFINS is chosen in this order: '70' for item CFOP 1910 or 1949;
            ' for receipts, the item's code, then the operation's code, then '70'; for other
            ' movement types, the item's code or '04'. The rate row must also carry the item's
            ' FLG_OPERACAO as its flag. Testing NTA.COD_LOJA in the WHERE clause removes receipts
            ' that have no note.
            RegC100 = RegC100 & " LEFT OUTER JOIN TB_PIS (NOLOCK) P ON   " & vbCrLf &
                      " P.COD_PIS = (CASE WHEN ISNULL(IM.NRO_CFOP,'') IN ('1910','1949') THEN '70' WHEN IM.FLG_MOVIMENTACAO = 'R' THEN ISNULL(IM.COD_PIS,ISNULL(OP.COD_PIS,'70')) ELSE ISNULL(IM.COD_PIS,'04') END) And           " & vbCrLf &
                      " P.FLAG_PIS = IM.FLG_OPERACAO              " & vbCrLf &
                      " LEFT OUTER JOIN TB_COFINS (NOLOCK) CF ON                   " & vbCrLf &
                      " CF.COD_COFINS = (CASE WHEN ISNULL(IM.NRO_CFOP,'') IN ('1910','1949') THEN '70' WHEN IM.FLG_MOVIMENTACAO = 'R' THEN ISNULL(IM.COD_COFINS,ISNULL(OP.COD_COFINS,'70')) ELSE ISNULL(IM.COD_COFINS,'04') END) And    " & vbCrLf &
                      " CF.FLAG_COFINS = IM.FLG_OPERACAO                                 " & vbCrLf &
                      " WHERE                                                      " & vbCrLf &
                      " IM.FLG_MOVIMENTACAO = 'R'   AND                            " & vbCrLf &
                      " NTA.COD_LOJA ='" & sCodLoja & "'    AND                    " & vbCrLf &
                      " ISNULL(NTA.NRO_MODELO,'') NOT IN ('06','21','22','28','29','66') AND " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO >='" & sDtaInicial & " 00:00:00' AND   " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO <='" & sDtaFinal & " 23:59:59' " & vbCrLf
            ' The supplier exclusion lands after the date range and before GROUP BY, so it belongs
            ' only to this first block.
            If sForne <> String.Empty Then
                RegC100 = RegC100 & " AND NTA.COD_RELACIONA NOT IN (" & sForne & ")" & vbCrLf
            End If
            ' Rows are grouped by the note's columns and by IM.FLG_OPERACAO and
            ' IM.FLG_MOVIMENTACAO, so a note whose items carry two different FLG_OPERACAO values
            ' yields two rows. The CONVERT and ISNULL expressions are repeated here so the
            ' SELECT's identical expressions stay valid under grouping.
            RegC100 = RegC100 & " GROUP BY " & vbCrLf &
                      " U.COD_UF,  " & vbCrLf &
                      " NTA.NRO_CNPJ, " & vbCrLf &
                      " IM.FLG_OPERACAO, " & vbCrLf &
                      " NTA.NRO_NOTA, " & vbCrLf &
                      " NTA.COD_RELACIONA, " & vbCrLf &
                      " NTA.NRO_MODELO, " & vbCrLf &
                      " NTA.NRO_SERIE, " & vbCrLf &
                      " NTA.NRO_NOTA, " & vbCrLf &
                      " IM.FLG_MOVIMENTACAO, " & vbCrLf &
                      " NTA.KEY_ELETRONICA, " & vbCrLf &
                      " NTA.DTA_HRA_NOTA, " & vbCrLf &
                      " Convert(VARCHAR(10), NTA.DTA_HRA_NOTA, 112), " & vbCrLf &
                      " CONVERT(VARCHAR(10),NTA.DTA_EMISSAO,112)," & vbCrLf &
                      " NTA.VLR_BRUTO," & vbCrLf &
                      " NTA.VLR_NOTA," & vbCrLf &
                      " NTA.VLR_IPI," & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0))," & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_SEGU,0)),   " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)),        " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_BASE,0)),         " & vbCrLf &
                      " NTA.VLR_ICMS,            " & vbCrLf &
                      " NTA.VLR_DESCONTO, " & vbCrLf &
                      " NTA.VLR_DESCONTO_GERAL, " & vbCrLf &
                      " NTA.VLR_SUBSTITUICAO, " & vbCrLf &
                      " NTA.VLR_FCP, " & vbCrLf &
                      " NTA.UF_NOTA, " & vbCrLf &
                      " NTA.UF_NOTA, " & vbCrLf &
                      " E.UF " & vbCrLf
            ' Second result set: outbound notes ('N', operation 'S') to clients, with note CFOP
            ' 5929 and no sale referencing the note. COD_SIT is '08' when the item CFOP is also
            ' 5929 and '00' otherwise. The same CASE appears in the GROUP BY, so a note that mixes
            ' item CFOPs splits into two rows. IND_OPER is '1' and IND_EMIT '0'.
            RegC100 = RegC100 & " ------------------- SAIDA NF-E 55 TIPO 5929 ---------------------  " & vbCrLf &
                      " SELECT DISTINCT " & vbCrLf &
                      "       'C100' AS REG_C100, " & vbCrLf &
                      "       '1' AS IND_OPER, " & vbCrLf &
                      "       '0' AS IND_EMIT, " & vbCrLf &
                      "       NTA.DTA_HRA_NOTA, " & vbCrLf &
                      "       'C'+NTA.COD_RELACIONA AS COD_PART, " & vbCrLf &
                      "       '55' AS COD_MOD, " & vbCrLf &
                      "       CASE WHEN ISNULL(IM.NRO_CFOP,'') = '5929' THEN '08' ELSE  '00' END  AS COD_SIT, " & vbCrLf &
                      "       CASE WHEN ISNULL(NTA.NRO_SERIE,'') = '' THEN '000' ELSE ISNULL(NTA.NRO_SERIE,'') END AS SER, " & vbCrLf
            RegC100 = RegC100 & " CASE WHEN LEN(NTA.NRO_NOTA) > 9 THEN RIGHT(NTA.NRO_NOTA,9) ELSE NTA.NRO_NOTA END AS ID_NOTA, " & vbCrLf &
                      "      CASE WHEN LEN(NTA.NRO_NOTA) > 9 THEN RIGHT(NTA.NRO_NOTA,9) ELSE NTA.NRO_NOTA END AS NUM_DOC, " & vbCrLf &
                      "       IM.FLG_MOVIMENTACAO, " & vbCrLf &
                      "       NTA.KEY_ELETRONICA As CHV_NFE1, " & vbCrLf &
                      "       Case When ISNULL(NTA.KEY_ELETRONICA,'') = '' THEN " & vbCrLf &
                      "          RIGHT('00' + ISNULL(U.COD_UF,''), 2) + " & vbCrLf &
                      "          SUBSTRING(REPLACE(CONVERT(VARCHAR,NTA.DTA_HRA_NOTA,112), '-', ''),3, 4) + " & vbCrLf &
                      "          RIGHT('00000000000000' + ISNULL(NTA.NRO_CNPJ,''), 14) + " & vbCrLf &
                      "          RIGHT('55' + ISNULL(NTA.NRO_MODELO,''), 2) + " & vbCrLf &
                      "          RIGHT('000' + CASE WHEN ISNULL(NTA.NRO_SERIE,'') = '' THEN '000' ELSE ISNULL(NTA.NRO_SERIE,'') END, 3) + " & vbCrLf &
                      "          RIGHT('000000000' + RTRIM(LTRIM(NTA.NRO_NOTA)), 9) + " & vbCrLf &
                      "          '1' + " & vbCrLf &
                      "          '00000000' + " & vbCrLf &
                      "          '0' ELSE ISNULL(NTA.KEY_ELETRONICA,'') " & vbCrLf &
                      "       END CHV_NFE, " & vbCrLf &
                      "       CONVERT(VARCHAR(10),NTA.DTA_EMISSAO,112) AS DT_DOC, " & vbCrLf &
                      "       CONVERT(VARCHAR(10),NTA.DTA_HRA_NOTA,112) AS DT_E_S, " & vbCrLf
            ' The document value is the note's VLR_LIQUIDO plus substitution, plus IPI for VL_DOC,
            ' with a NULL substitution or IPI counted as 0. Only a NULL VLR_LIQUIDO falls back to
            ' the item sums.
            RegC100 = RegC100 & " ISNULL(NTA.VLR_LIQUIDO  + ISNULL(NTA.VLR_SUBSTITUICAO,0),SUM(ISNULL(IM.VLR_LIQUIDO,0) + ISNULL(IM.VLR_SUBSTITUICAO,0))) AS VL_DOC1, " & vbCrLf &
                      "       ISNULL(NTA.VLR_LIQUIDO + ISNULL(NTA.VLR_IPI,0) + ISNULL(NTA.VLR_SUBSTITUICAO,0) ,SUM(ISNULL(IM.VLR_LIQUIDO,0) + ISNULL(IM.VLR_SUBSTITUICAO,0) + ISNULL(IM.VLR_IPI,0))) AS VL_DOC, " & vbCrLf
            ' VL_DESC sums VLR_DESC_TOTAL as a money amount here, and the note's discounts win
            ' whenever both are present. The ICMS base, ICMS and ST base are output as 0, with the
            ' computed figures in VL_BC_ICMS1, VL_ICMS1 and VL_BC_ICMS_ST1. The PIS and COFINS
            ' rates come from the operation row keyed on classification, movement type, operation
            ' flag, store, client-versus-company state, and a document flag that is 'S' for an
            ' 11-character client document.
            RegC100 = RegC100 & "       '0' AS  IND_PGTO, " & vbCrLf &
                      "       ISNULL((ISNULL(NTA.VLR_DESCONTO,0) + ISNULL(NTA.VLR_DESCONTO_GERAL,0)),CONVERT(DECIMAL(10,2),ROUND(SUM(ISNULL(IM.VLR_DESC_TOTAL,0)),2,1))) AS VL_DESC, " & vbCrLf &
                      "       SUM(IM.VLR_DESC_TOTAL) AS VL_DESC1, " & vbCrLf &
                      "       '00' AS VL_ABAT_NT, " & vbCrLf &
                      "       SUM(ISNULL(IM.VLR_LIQUIDO,0)) AS VL_MERC1, " & vbCrLf &
                      "       SUM((IM.QTD_PEDIDO * IM.VLR_ITEM)  + ISNULL(IM.VLR_OUTROS,0) + ISNULL(IM.VLR_FRETE,0) + ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_MERC," & vbCrLf &
                      "       '9' AS IND_FRT, " & vbCrLf &
                      "       CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0)) AS VL_FRT, " & vbCrLf &
                      "       CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_SEGU,0)) AS VL_SEG, " & vbCrLf &
                      "       CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)) AS VL_OUT_DA, " & vbCrLf &
                      "       0 AS VL_BC_ICMS, " & vbCrLf &
                      "       SUM(CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN 0 ELSE ISNULL(IM.VLR_LIQUIDO,0) END) AS VL_BC_ICMS1, " & vbCrLf &
                      "       0 AS VL_ICMS, " & vbCrLf &
                      "       0 as VL_ICMS2, " & vbCrLf &
                      "       CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_ICMS,SUM(CASE WHEN IM.COD_TRIBUTACAO = 'T' THEN IM.VLR_LIQUIDO ELSE 0 END))) AS VL_ICMS1, " & vbCrLf &
                      "       0 AS VL_BC_ICMS_ST, " & vbCrLf &
                      "       CONVERT(DECIMAL(12,2),SUM(ISNULL(IM.VLR_SUBSTITUICAO,0))) AS VL_BC_ICMS_ST1, " & vbCrLf &
                      "       '0' AS VL_ICMS_ST, " & vbCrLf &
                      "       CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_IPI,0)) AS VL_IPI, " & vbCrLf &
                      "       SUM(CONVERT(DECIMAL(12,2),ISNULL((IM.VLR_LIQUIDO * P.PER_PIS) /100,0))) AS VL_PIS, " & vbCrLf &
                      "       SUM(CONVERT(DECIMAL(12,2),ISNULL((IM.VLR_LIQUIDO * CF.PER_COFINS /100),0))) AS VL_COFINS, " & vbCrLf &
                      "       '0' AS VL_PIS_ST, " & vbCrLf &
                      "       '0' AS VL_COFINS_ST " & vbCrLf &
                      "    FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM " & vbCrLf &
                      "    LEFT OUTER JOIN TB_PRODUTO_BASICO PB (NOLOCK) ON " & vbCrLf &
                      "       PB.COD_PRODUTO = IM.COD_PRODUTO " & vbCrLf &
                      "    LEFT OUTER JOIN TB_CLASSIFICACAO CL (NOLOCK) ON " & vbCrLf &
                      "       CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO " & vbCrLf &
                      "    LEFT OUTER JOIN TB_NOTA (NOLOCK) NTA ON " & vbCrLf &
                      "       NTA.COD_LOJA = IM.COD_LOJA AND " & vbCrLf &
                      "       NTA.NRO_NOTA = IM.NRO_MOVIMENTACAO AND " & vbCrLf &
                      "       NTA.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO " & vbCrLf &
                      "    LEFT OUTER JOIN TB_EMPRESAS (NOLOCK) E ON " & vbCrLf &
                      "       E.COD_LOJA = IM.COD_LOJA " & vbCrLf &
                      "    LEFT OUTER JOIN TB_CLIENTE (NOLOCK) CDT ON " & vbCrLf &
                      "       CDT.COD_CLIENTE = NTA.COD_RELACIONA " & vbCrLf &
                      "    LEFT OUTER JOIN TB_UF U (NOLOCK) ON " & vbCrLf &
                      "       U.UF = NTA.UF_NOTA " & vbCrLf &
                      "    LEFT OUTER JOIN TB_OPERACAO_FISCAL OPF (NOLOCK) ON " & vbCrLf &
                      "       OPF.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO AND " & vbCrLf &
                      "       OPF.FLG_TIPO_OPERACAO = (CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN 'B' ELSE IM.FLG_MOVIMENTACAO END) AND " & vbCrLf &
                      "       OPF.FLG_OPERACAO = IM.FLG_OPERACAO AND " & vbCrLf &
                      "       OPF.COD_LOJA = IM.COD_LOJA AND " & vbCrLf &
                      "       OPF.FLG_ESTADO = (CASE WHEN CDT.UF <> E.UF THEN 'F' ELSE 'D' END) AND " & vbCrLf &
                      "       OPF.FLG_CGCPF = (CASE WHEN LEN(ISNULL(CDT.CNPJ_CPF,'')) = 11 THEN 'S' ELSE 'N' END) " & vbCrLf &
                      "    LEFT OUTER JOIN TB_PIS P (NOLOCK) ON " & vbCrLf &
                      "       P.COD_PIS = OPF.COD_PIS AND " & vbCrLf &
                      "       P.FLAG_PIS = OPF.FLG_PIS " & vbCrLf &
                      "    LEFT OUTER JOIN TB_COFINS CF (NOLOCK) ON " & vbCrLf &
                      "       CF.COD_COFINS = OPF.COD_COFINS AND " & vbCrLf &
                      "       CF.FLAG_COFINS = OPF.FLG_COFINS " & vbCrLf &
                      "    WHERE " & vbCrLf &
                      "       IM.FLG_MOVIMENTACAO IN ('N') AND " & vbCrLf &
                      "       ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C') AND   " & vbCrLf &
                      "       IM.FLG_OPERACAO = 'S' AND " & vbCrLf &
                      "       NTA.COD_LOJA ='" & sCodLoja & "' AND " & vbCrLf &
                      "       ISNULL(NTA.NRO_MODELO,'') NOT IN ('06','21','22','28','29','66') AND " & vbCrLf &
                      "       IM.DTA_MOVIMENTACAO >= '" & sDtaInicial & " 00:00:00' AND " & vbCrLf &
                      "       IM.DTA_MOVIMENTACAO <= '" & sDtaFinal & " 23:59:59' AND " & vbCrLf &
                      "       ISNULL(NTA.COD_RELACIONA, '') <> '' AND " & vbCrLf &
                      "       ISNULL(NTA.FLAG_RELACIONA,'') = 'C' AND " & vbCrLf &
                      "       ISNULL(NTA.NRO_CFOP,'') = '5929' AND " & vbCrLf &
                      "       (SELECT IDE_NOTA FROM TB_VENDAS WHERE IDE_NOTA = NTA.IDE_NOTA) IS NULL " & vbCrLf
            ' The grouping mirrors the SELECT's note columns plus the COD_SIT CASE.
            ' NTA.VLR_LIQUIDO is grouped because VL_DOC reads it outside an aggregate.
            RegC100 = RegC100 & "    GROUP BY " & vbCrLf &
                      "       CASE WHEN ISNULL(IM.NRO_CFOP,'') = '5929' THEN '08' ELSE  '00' END, " & vbCrLf &
                      "       U.COD_UF, " & vbCrLf &
                      "       NTA.NRO_CNPJ, " & vbCrLf &
                      "       IM.FLG_OPERACAO, " & vbCrLf &
                      "       NTA.NRO_NOTA, " & vbCrLf &
                      "       NTA.COD_RELACIONA, " & vbCrLf &
                      "       NTA.NRO_MODELO, " & vbCrLf &
                      "       NTA.NRO_SERIE, " & vbCrLf &
                      "       NTA.NRO_NOTA, " & vbCrLf &
                      "       IM.FLG_MOVIMENTACAO, " & vbCrLf &
                      "       NTA.KEY_ELETRONICA, " & vbCrLf &
                      "       NTA.DTA_HRA_NOTA, " & vbCrLf &
                      "       CONVERT(VARCHAR(10), NTA.DTA_HRA_NOTA, 112), " & vbCrLf &
                      "       CONVERT(VARCHAR(10),NTA.DTA_EMISSAO,112), " & vbCrLf &
                      "       NTA.VLR_BRUTO, " & vbCrLf &
                      "       NTA.VLR_NOTA, " & vbCrLf &
                      "       NTA.VLR_IPI, " & vbCrLf &
                      "       CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0)), " & vbCrLf &
                      "       CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_SEGU,0)), " & vbCrLf &
                      "       CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)), " & vbCrLf &
                      "       CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_BASE,0)), " & vbCrLf &
                      "       NTA.VLR_ICMS, " & vbCrLf &
                      "       NTA.VLR_DESCONTO, " & vbCrLf &
                      "       NTA.VLR_DESCONTO_GERAL, " & vbCrLf &
                      "       NTA.VLR_SUBSTITUICAO, " & vbCrLf &
                      "       NTA.VLR_LIQUIDO " & vbCrLf &
                      " " & vbCrLf
            ' Third result set: other outbound model 55 client notes for sale ('V') or note ('N')
            ' movements with operation 'S', excluding note CFOP 5929. The note is matched on
            ' store, number and the same calendar day (style 112), not the exact timestamp, so a
            ' movement and its note still join when their times differ. NUM_DOC is the movement
            ' number as stored, while ID_NOTA keeps the last nine characters of the note number.
            RegC100 = RegC100 & " -----------------SAIDA NF-e------Mod 55------------------     " & vbCrLf &
                      " SELECT                                                        " & vbCrLf &
                      " 'C100' AS REG_C100,                                           " & vbCrLf &
                      " '1'  AS IND_OPER,                                             " & vbCrLf &
                      " '0' IND_EMIT,                                                 " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO AS DTA_HRA_NOTA,                             " & vbCrLf &
                      " 'C'+NTA.COD_RELACIONA AS COD_PART,                                " & vbCrLf &
                      " NTA.NRO_MODELO AS COD_MOD,                                    " & vbCrLf &
                      " '00' AS COD_SIT,                                              " & vbCrLf &
                      " NTA.NRO_SERIE  AS SER,                                        " & vbCrLf &
                      " CASE WHEN LEN(NTA.NRO_NOTA) > 9 THEN RIGHT(NTA.NRO_NOTA,9) ELSE NTA.NRO_NOTA END AS ID_NOTA, " & vbCrLf &
                      " IM.NRO_MOVIMENTACAO AS NUM_DOC,                                      " & vbCrLf &
                      " IM.FLG_MOVIMENTACAO, " & vbCrLf &
                      " NTA.KEY_ELETRONICA  AS CHV_NFE,                               " & vbCrLf &
                      " CONVERT(VARCHAR(10),IM.DTA_MOVIMENTACAO,112) AS DT_DOC,         " & vbCrLf &
                      " CONVERT(VARCHAR(10),IM.DTA_MOVIMENTACAO,112) AS DT_E_S,       " & vbCrLf
            ' VL_DOC2 sums quantity × unit price plus substitution and IPI, while VL_DOC1 sums net
            ' value plus substitution. For example, 2 × 50.00 with 5.00 of IPI and no substitution
            ' gives a VL_DOC2 of 105.00.
            RegC100 = RegC100 & " SUM((ISNULL(IM.VLR_ITEM,0) * ISNULL(IM.QTD_PEDIDO,0)) + ISNULL(IM.VLR_SUBSTITUICAO,0) + ISNULL(IM.VLR_IPI,0)) AS VL_DOC2, " & vbCrLf &
                      " SUM(ISNULL(IM.VLR_LIQUIDO,0) + ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_DOC1, " & vbCrLf
            ' Freight, insurance and other charges are fixed '0' text, and the ICMS ST value is ''
            ' in this block. VL_ICMS is net value × PER_TRIBUTACAO / 100 summed without rounding,
            ' so 200.00 at 18 gives 36.00. PIS and COFINS read a missing rate as 0.
            RegC100 = RegC100 & " '0' AS IND_PGTO,                                              " & vbCrLf &
                      " SUM(IM.VLR_DESC_TOTAL) AS VL_DESC,                            " & vbCrLf &
                      " '0' AS VL_ABAT_NT,                                            " & vbCrLf &
                      " SUM(IM.VLR_LIQUIDO) AS VL_MERC1,                               " & vbCrLf &
                      " SUM((IM.QTD_PEDIDO * IM.VLR_ITEM)  + ISNULL(IM.VLR_OUTROS,0) + ISNULL(IM.VLR_FRETE,0) + ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_MERC,                     " & vbCrLf &
                      " '9' AS IND_FRT,                                               " & vbCrLf &
                      " '0' AS VL_FRT,                                                " & vbCrLf &
                      " '0' AS VL_SEG,                                                " & vbCrLf &
                      " '0' AS VL_OUT_DA,                                             " & vbCrLf &
                      " SUM(CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN 0 ELSE ISNULL(IM.VLR_LIQUIDO,0) END) AS VL_BC_ICMS, " & vbCrLf &
                      " SUM((IM.VLR_LIQUIDO * IM.PER_TRIBUTACAO)/100) AS VL_ICMS,     " & vbCrLf &
                      " SUM(ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_BC_ICMS_ST,                                          " & vbCrLf &
                      " '' AS VL_ICMS_ST,                                             " & vbCrLf &
                      " SUM(ISNULL(IM.VLR_IPI,0)) AS VL_IPI,                                                 " & vbCrLf &
                      " SUM((IM.VLR_LIQUIDO * ISNULL(PS.PER_PIS,0))/100) AS VL_PIS,             " & vbCrLf &
                      " SUM((IM.VLR_LIQUIDO * ISNULL(CF.PER_COFINS,0))/100) AS VL_COFINS,       " & vbCrLf &
                      " '' AS VL_PIS_ST,                                              " & vbCrLf &
                      " '' AS VL_COFINS_ST                                            " & vbCrLf &
                      " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM                        " & vbCrLf &
                      "LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON                       " & vbCrLf &
                      "  PB.COD_PRODUTO = IM.COD_PRODUTO                             " & vbCrLf &
                      "  LEFT OUTER JOIN TB_CLASSIFICACAO (NOLOCK) CL ON             " & vbCrLf &
                      "  CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO                 " & vbCrLf &
                      " LEFT OUTER JOIN TB_VENDAS(NOLOCK) VD ON                      " & vbCrLf &
                      "  VD.COD_LOJA = IM.COD_LOJA And                               " & vbCrLf &
                      "  VD.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO And                  " & vbCrLf &
                      "  VD.NRO_VENDA = IM.NRO_MOVIMENTACAO                          " & vbCrLf &
                      " LEFT OUTER JOIN TB_NOTA (NOLOCK) NTA ON                      " & vbCrLf &
                      "  NTA.COD_LOJA = IM.COD_LOJA AND                              " & vbCrLf &
                      "  NTA.NRO_NOTA = IM.NRO_MOVIMENTACAO AND                      " & vbCrLf &
                      " CONVERT(VARCHAR,NTA.DTA_HRA_NOTA,112) = CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112)  " & vbCrLf &
                      " LEFT OUTER JOIN TB_CLIENTE (NOLOCK) CLI ON                   " & vbCrLf &
                      "  CLI.COD_CLIENTE = NTA.COD_RELACIONA                         " & vbCrLf
            ' The rate rows come from the item's own CST and flag fields. VD.IDE_NOTA IS NULL
            ' keeps movements with no sale row as well as sales not tied to a note, since a failed
            ' outer join also yields NULL. Grouping by movement number and timestamp gives one row
            ' per movement.
            RegC100 = RegC100 & " LEFT OUTER JOIN TB_PIS PS (NOLOCK) ON " & vbCrLf &
                      " PS.COD_PIS = IM.COD_PIS AND " & vbCrLf &
                      " PS.FLAG_PIS = IM.FLG_PIS " & vbCrLf &
                      " LEFT OUTER JOIN TB_COFINS CF (NOLOCK) ON " & vbCrLf &
                      " CF.COD_COFINS = IM.COD_COFINS AND " & vbCrLf &
                      " CF.FLAG_COFINS = IM.FLG_COFINS " & vbCrLf &
                      " LEFT OUTER JOIN TB_TERMINAL T (NOLOCK) ON " & vbCrLf &
                      " T.COD_TERMINAL = VD.COD_TERMINAL AND " & vbCrLf &
                      " T.COD_LOJA = VD.COD_LOJA " & vbCrLf &
                      " WHERE                                                        " & vbCrLf &
                      "  IM.COD_LOJA ='" & sCodLoja & "' AND                         " & vbCrLf &
                      "  IM.FLG_MOVIMENTACAO IN ('V','N') AND                             " & vbCrLf &
                      "  ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C') AND                    " & vbCrLf &
                      "  IM.FLG_OPERACAO = 'S' AND " & vbCrLf &
                      "  NTA.NRO_MODELO  = '55'  AND                                 " & vbCrLf &
                      "  IM.DTA_MOVIMENTACAO >='" & sDtaInicial & " 00:00:00' AND    " & vbCrLf &
                      "  IM.DTA_MOVIMENTACAO <='" & sDtaFinal & " 23:59:59'  AND     " & vbCrLf &
                      "  ISNULL(NTA.COD_RELACIONA, '') <> '' AND " & vbCrLf &
                      "  ISNULL(NTA.FLAG_RELACIONA,'') = 'C' AND " & vbCrLf &
                      "  ISNULL(NTA.NRO_CFOP,'') <> '5929' AND " & vbCrLf &
                      "  VD.IDE_NOTA IS NULL " & vbCrLf &
                      " GROUP BY                                                     " & vbCrLf &
                      "  IM.FLG_OPERACAO,                                            " & vbCrLf &
                      "  NTA.NRO_NOTA,                                               " & vbCrLf &
                      "  NTA.COD_RELACIONA,                                          " & vbCrLf &
                      "  NTA.NRO_MODELO,                                             " & vbCrLf &
                      "  NTA.NRO_SERIE,                                              " & vbCrLf &
                      "  IM.NRO_MOVIMENTACAO,                                               " & vbCrLf &
                      "  IM.FLG_MOVIMENTACAO, " & vbCrLf &
                      "  NTA.KEY_ELETRONICA,                                         " & vbCrLf &
                      "  IM.DTA_MOVIMENTACAO,                                            " & vbCrLf &
                      "  Convert(VARCHAR(10), IM.DTA_MOVIMENTACAO, 112)              " & vbCrLf
            ' Fourth result set: consumer documents from TB_CFEC with model '65', one per sale.
            ' COD_PART is empty. Model, series, control number and access key come from TB_CFEC,
            ' and NUM_DOC is the sale number. Cancelled TB_CFEC rows and cancelled items are
            ' excluded. STS_CFEC is tested with NOT IN and no ISNULL, so a NULL status, or a sale
            ' with no TB_CFEC row at all, also drops out.
            RegC100 = RegC100 & " --------------------NFC-E MOD 65------------------           " & vbCrLf &
                      " SELECT                                                        " & vbCrLf &
                      " 'C100' AS REG_C100,                                           " & vbCrLf &
                      " '1'  AS IND_OPER,                                             " & vbCrLf &
                      " '0' IND_EMIT,                                                 " & vbCrLf &
                      " VD.DTA_HRA_VENDA AS DTA_HRA_NOTA,                             " & vbCrLf &
                      " '' AS COD_PART,                                               " & vbCrLf &
                      " CC.NRO_MODELO AS COD_MOD,                                     " & vbCrLf &
                      " '00' AS COD_SIT,                                              " & vbCrLf &
                      " CC.NRO_SERIE AS SER,                                          " & vbCrLf &
                      " CC.NRO_CONTROLE AS ID_NOTA,                                   " & vbCrLf &
                      " VD.NRO_VENDA AS NUM_DOC,                                      " & vbCrLf &
                      " IM.FLG_MOVIMENTACAO, " & vbCrLf &
                      " CC.KEY_ACESSO AS CHV_NFE,                                     " & vbCrLf &
                      " CONVERT(VARCHAR(10),CC.DTA_HRA_VENDA,112) AS DT_DOC,          " & vbCrLf &
                      " CONVERT(VARCHAR(10),IM.DTA_MOVIMENTACAO,112) AS DT_E_S,       " & vbCrLf &
                      " SUM(ISNULL(IM.VLR_LIQUIDO,0)) AS VL_DOC," & vbCrLf &
                      " '0' AS IND_PGTO,                                              " & vbCrLf &
                      " SUM(CC.VLR_DESC) AS VL_DESC1 ,                                 " & vbCrLf &
                      " SUM(IM.VLR_DESC_TOTAL) AS VL_DESC ,                          " & vbCrLf &
                      " '0' AS VL_ABAT_NT,                                            " & vbCrLf &
                      " SUM(IM.VLR_LIQUIDO) AS VL_MERC1,                              " & vbCrLf &
                      " SUM((IM.QTD_PEDIDO * IM.VLR_ITEM)  + ISNULL(IM.VLR_OUTROS,0) + ISNULL(IM.VLR_FRETE,0) + ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_MERC,                     " & vbCrLf &
                      " '9' AS IND_FRT,                                               " & vbCrLf &
                      " '0' AS VL_FRT,                                                " & vbCrLf &
                      " '0' AS VL_SEG,                                                " & vbCrLf &
                      " '0' AS VL_OUT_DA,                                             " & vbCrLf &
                      " SUM(CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN 0 ELSE ISNULL(IM.VLR_LIQUIDO,0) END) AS VL_BC_ICMS, " & vbCrLf &
                      " SUM((IM.VLR_LIQUIDO * IM.PER_TRIBUTACAO)/100) AS VL_ICMS,     " & vbCrLf &
                      " SUM(ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_BC_ICMS_ST,          " & vbCrLf &
                      " '' AS VL_ICMS_ST,                                             " & vbCrLf &
                      " SUM(ISNULL(IM.VLR_IPI,0)) AS VL_IPI,                             " & vbCrLf &
                      " SUM((IM.VLR_LIQUIDO * ISNULL(PS.PER_PIS,0))/100)  AS VL_PIS,            " & vbCrLf &
                      " SUM((IM.VLR_LIQUIDO * ISNULL(CF.PER_COFINS,0))/100) AS VL_COFINS,       " & vbCrLf &
                      " '' AS VL_PIS_ST,                                              " & vbCrLf &
                      " '' AS VL_COFINS_ST                                            " & vbCrLf &
                      " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM                        " & vbCrLf &
                      "LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON                        " & vbCrLf &
                      "  PB.COD_PRODUTO = IM.COD_PRODUTO                              " & vbCrLf &
                      "LEFT OUTER JOIN TB_CLASSIFICACAO (NOLOCK) CL ON                " & vbCrLf &
                      "  CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO                  " & vbCrLf &
                      "LEFT OUTER JOIN TB_VENDAS(NOLOCK) VD ON                        " & vbCrLf &
                      "  VD.COD_LOJA = IM.COD_LOJA And                                " & vbCrLf &
                      "  VD.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO And                   " & vbCrLf &
                      "  VD.NRO_VENDA = IM.NRO_MOVIMENTACAO                           " & vbCrLf &
                      "LEFT OUTER JOIN TB_CFEC (NOLOCK)CC ON                          " & vbCrLf &
                      "  CC.COD_LOJA = VD.COD_LOJA And                                " & vbCrLf &
                      "  CONVERT(VARCHAR,CC.DTA_HRA_VENDA,112) + ' ' + CONVERT(VARCHAR,CC.DTA_HRA_VENDA,108) = CONVERT(VARCHAR,VD.DTA_HRA_VENDA,112) + ' ' + CONVERT(VARCHAR,VD.DTA_HRA_VENDA,108) And                      " & vbCrLf &
                      "  CC.NRO_VENDA = VD.NRO_VENDA                                  " & vbCrLf
            ' TB_CFEC was matched above by comparing the yyyymmdd hh:mi:ss strings of both
            ' timestamps, so fractions of a second are ignored. VL_DOC here is only the summed net
            ' value, and PIS and COFINS use the item's own CST and flag fields with a missing rate
            ' counting as 0.
            RegC100 = RegC100 & " LEFT OUTER JOIN TB_PIS PS (NOLOCK) ON " & vbCrLf &
                      " PS.COD_PIS = IM.COD_PIS AND " & vbCrLf &
                      " PS.FLAG_PIS = IM.FLG_PIS " & vbCrLf &
                      " LEFT OUTER JOIN TB_COFINS CF (NOLOCK) ON " & vbCrLf &
                      " CF.COD_COFINS = IM.COD_COFINS AND " & vbCrLf &
                      " CF.FLAG_COFINS = IM.FLG_COFINS " & vbCrLf &
                      " LEFT OUTER JOIN TB_TERMINAL T (NOLOCK) ON " & vbCrLf &
                      " T.COD_TERMINAL = VD.COD_TERMINAL AND " & vbCrLf &
                      " T.COD_LOJA = VD.COD_LOJA " & vbCrLf &
                      " WHERE                                                        " & vbCrLf &
                      " IM.COD_LOJA ='" & sCodLoja & "' AND                          " & vbCrLf &
                      " IM.FLG_MOVIMENTACAO ='V' AND                                 " & vbCrLf &
                      "  ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C') AND " & vbCrLf &
                      " CC.STS_CFEC Not In ('C') AND " & vbCrLf &
                      " CC.NRO_MODELO = '65'  AND                                    " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO >='" & sDtaInicial & " 00:00:00' AND     " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO <='" & sDtaFinal & " 23:59:59'           " & vbCrLf
            ' Rows are grouped by sale number and timestamp plus TB_CFEC's identifying fields.
            ' IM.FLG_OPERACAO is also grouped, so a sale whose items differ in that flag yields
            ' two rows.
            RegC100 = RegC100 & " GROUP BY                                                      " & vbCrLf &
                      "  IM.FLG_OPERACAO,                                             " & vbCrLf &
                      "  CC.NRO_MODELO,                                               " & vbCrLf &
                      "  CC.NRO_SERIE,                                                " & vbCrLf &
                      "  VD.NRO_VENDA,                                                " & vbCrLf &
                      "  CC.NRO_CONTROLE,                                             " & vbCrLf &
                      "  IM.FLG_MOVIMENTACAO, " & vbCrLf &
                      "  CC.KEY_ACESSO,                                               " & vbCrLf &
                      "  VD.DTA_HRA_VENDA,                                             " & vbCrLf &
                      "  Convert(VARCHAR(10), CC.DTA_HRA_VENDA, 112),                 " & vbCrLf &
                      "  Convert(VARCHAR(10), IM.DTA_MOVIMENTACAO, 112)               " & vbCrLf
            ' Fifth result set: model 55 note movements ('N') that no sale references. The party
            ' must be flagged 'F', 'L' or 'T', or be a client when the movement is an entry ('E').
            ' IND_OPER is '1' and IND_EMIT '0' for outgoing ('S') movements and the reverse
            ' otherwise, and grouping by FLG_OPERACAO can give one note a row per direction.
            ' COD_PART is not prefixed here, even for clients.
            RegC100 = RegC100 & " -----------------MOVIMENTACAO NF-e------Mod 55------------------     " & vbCrLf &
                      " SELECT                                                        " & vbCrLf &
                      " 'C100' AS REG_C100,                                           " & vbCrLf &
                      " CASE WHEN IM.FLG_OPERACAO = 'S' THEN '1' ELSE '0' END  AS IND_OPER, " & vbCrLf &
                      " CASE WHEN IM.FLG_OPERACAO = 'S' THEN '0' ELSE '1' END IND_EMIT, " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO AS DTA_HRA_NOTA,                             " & vbCrLf &
                      " NTA.COD_RELACIONA AS COD_PART,                                " & vbCrLf &
                      " NTA.NRO_MODELO AS COD_MOD,                                    " & vbCrLf &
                      " '00' AS COD_SIT,                                              " & vbCrLf &
                      " NTA.NRO_SERIE  AS SER,                                        " & vbCrLf
            ' ID_NOTA trims the note number to nine characters while NUM_DOC is the movement
            ' number as stored. Both dates come from the movement, not from the note's emission
            ' date.
            RegC100 = RegC100 & " CASE WHEN LEN(NTA.NRO_NOTA) > 9 THEN RIGHT(NTA.NRO_NOTA,9) ELSE NTA.NRO_NOTA END AS ID_NOTA, " & vbCrLf &
                      " IM.NRO_MOVIMENTACAO AS NUM_DOC,                                      " & vbCrLf &
                      " IM.FLG_MOVIMENTACAO, " & vbCrLf &
                      " NTA.KEY_ELETRONICA  AS CHV_NFE,                               " & vbCrLf &
                      " CONVERT(VARCHAR(10),IM.DTA_MOVIMENTACAO ,112) AS DT_DOC,         " & vbCrLf &
                      " CONVERT(VARCHAR(10),IM.DTA_MOVIMENTACAO,112) AS DT_E_S,       " & vbCrLf &
                      " SUM((ISNULL(IM.VLR_ITEM,0) * ISNULL(IM.QTD_PEDIDO,0)) + ISNULL(IM.VLR_IPI,0)) AS VL_DOC2, " & vbCrLf
            ' VL_DOC1 and VL_DOC take the note's VLR_NOTA whenever it is not NULL. The item sums
            ' (net plus substitution, and for VL_DOC also IPI and expenses) are only the fallback.
            RegC100 = RegC100 & " ISNULL(NTA.VLR_NOTA,SUM(ISNULL(IM.VLR_LIQUIDO,0)  + ISNULL(IM.VLR_SUBSTITUICAO,0))) AS VL_DOC1, " & vbCrLf &
                      " ISNULL(NTA.VLR_NOTA,SUM(ISNULL(IM.VLR_LIQUIDO,0) + ISNULL(IM.VLR_IPI,0) + ISNULL(IM.VLR_SUBSTITUICAO,0)  + ISNULL(IM.VLR_DESPESAS,0))) AS VL_DOC, " & vbCrLf
            ' VL_MERC, as in the other blocks of this register, is quantity × unit price plus
            ' other charges, freight and substitution per item, while VL_MERC1 is the plain summed
            ' net value.
            RegC100 = RegC100 & " '0' AS IND_PGTO,                                              " & vbCrLf &
                      " SUM(IM.VLR_DESC_TOTAL) AS VL_DESC,                            " & vbCrLf &
                      " '0' AS VL_ABAT_NT,                                            " & vbCrLf &
                      " SUM(IM.VLR_LIQUIDO) AS VL_MERC1,                               " & vbCrLf &
                      " SUM((IM.QTD_PEDIDO * IM.VLR_ITEM)  + ISNULL(IM.VLR_OUTROS,0) + ISNULL(IM.VLR_FRETE,0) + ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_MERC," & vbCrLf &
                      " '9' AS IND_FRT,                                               " & vbCrLf &
                      " '0' AS VL_FRT,                                                " & vbCrLf &
                      " '0' AS VL_SEG,                                                " & vbCrLf &
                      " '0' AS VL_OUT_DA,                                             " & vbCrLf &
                      " SUM(CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN 0 ELSE ISNULL(IM.VLR_LIQUIDO,0) END) AS VL_BC_ICMS, " & vbCrLf
            ' VL_ICMS and VL_ICMS2 carry the same unrounded per-item tax sum. The ST columns are
            ' 0, with the computed ST base in VL_BC_ICMS_ST1. PIS and COFINS are not wrapped in
            ' ISNULL, so an item without a rate row contributes NULL, which SUM skips. A document
            ' with no rate row at all gets NULL.
            RegC100 = RegC100 & " SUM((IM.VLR_LIQUIDO * IM.PER_TRIBUTACAO)/100) AS VL_ICMS,     " & vbCrLf &
                      " SUM((IM.VLR_LIQUIDO * IM.PER_TRIBUTACAO)/100) AS VL_ICMS2,     " & vbCrLf &
                      " SUM(ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_BC_ICMS_ST1," & vbCrLf &
                      " 0 AS VL_BC_ICMS_ST, " & vbCrLf &
                      " 0 AS VL_ICMS_ST,                                             " & vbCrLf &
                      " SUM(ISNULL(IM.VLR_IPI,0)) AS VL_IPI,                                                 " & vbCrLf &
                      " SUM((IM.VLR_LIQUIDO * PS.PER_PIS)/100) AS VL_PIS,             " & vbCrLf &
                      " SUM((IM.VLR_LIQUIDO * CF.PER_COFINS)/100) AS VL_COFINS,       " & vbCrLf &
                      " '' AS VL_PIS_ST,                                              " & vbCrLf &
                      " '' AS VL_COFINS_ST                                            " & vbCrLf &
                      " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM                        " & vbCrLf &
                      "LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON                       " & vbCrLf &
                      "  PB.COD_PRODUTO = IM.COD_PRODUTO                              " & vbCrLf &
                      "  LEFT OUTER JOIN TB_CLASSIFICACAO (NOLOCK) CL ON              " & vbCrLf &
                      "  CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO                  " & vbCrLf &
                      " LEFT OUTER JOIN TB_NOTA (NOLOCK) NTA ON                       " & vbCrLf &
                      "  NTA.COD_LOJA = IM.COD_LOJA And                               " & vbCrLf &
                      "  NTA.NRO_NOTA = IM.NRO_MOVIMENTACAO AND " & vbCrLf &
                      "  NTA.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO " & vbCrLf &
                      " LEFT OUTER JOIN TB_CLIENTE (NOLOCK) CLI ON                    " & vbCrLf &
                      "  CLI.COD_CLIENTE = NTA.COD_RELACIONA                          " & vbCrLf &
                      " LEFT OUTER JOIN TB_OPERACAO_FISCAL (NOLOCK) OPF ON            " & vbCrLf &
                      "  OPF.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO And             " & vbCrLf &
                      "  OPF.FLG_TIPO_OPERACAO = (CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN 'B' ELSE IM.FLG_MOVIMENTACAO END)  AND" & vbCrLf &
                      "  OPF.FLG_OPERACAO = IM.FLG_OPERACAO And                       " & vbCrLf &
                      "  OPF.COD_LOJA = IM.COD_LOJA                                   " & vbCrLf &
                      " LEFT OUTER JOIN TB_PIS (NOLOCK) PS ON                         " & vbCrLf &
                      "  PS.COD_PIS = (CASE WHEN ISNULL(IM.NRO_CFOP,'') IN ('1910','1949') THEN '70' WHEN IM.FLG_OPERACAO = 'E' THEN ISNULL(IM.COD_PIS,ISNULL(OPF.COD_PIS,'70')) ELSE ISNULL(IM.COD_PIS,'04') END) And                                 " & vbCrLf &
                      "  PS.FLAG_PIS = OPF.FLG_PIS                                    " & vbCrLf &
                      " LEFT OUTER JOIN TB_COFINS (NOLOCK) CF ON                      " & vbCrLf &
                      "  CF.COD_COFINS = (CASE WHEN ISNULL(IM.NRO_CFOP,'') IN ('1910','1949') THEN '70' WHEN IM.FLG_OPERACAO = 'E' THEN ISNULL(IM.COD_COFINS,ISNULL(OPF.COD_COFINS,'70')) ELSE ISNULL(IM.COD_COFINS,'04') END) And                           " & vbCrLf &
                      "  CF.FLAG_COFINS = OPF.FLG_COFINS                              " & vbCrLf &
                      " WHERE                                                         " & vbCrLf &
                      "  IM.COD_LOJA ='" & sCodLoja & "' AND                          " & vbCrLf &
                      "  IM.FLG_MOVIMENTACAO IN ('N') AND                             " & vbCrLf &
                      "  ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C') AND                    " & vbCrLf &
                      "  NTA.NRO_MODELO  = '55'  AND                                  " & vbCrLf &
                      "  IM.DTA_MOVIMENTACAO >='" & sDtaInicial & " 00:00:00' AND     " & vbCrLf &
                      "  IM.DTA_MOVIMENTACAO <='" & sDtaFinal & " 23:59:59'  AND      " & vbCrLf &
                      "  ISNULL(NTA.COD_RELACIONA, '') <> '' AND " & vbCrLf &
                      "  (ISNULL(NTA.FLAG_RELACIONA,'') IN ('F','L','T') OR (ISNULL(NTA.FLAG_RELACIONA,'') = 'C' AND IM.FLG_OPERACAO = 'E')) AND " & vbCrLf &
                      " (SELECT IDE_NOTA FROM TB_VENDAS WHERE IDE_NOTA = NTA.IDE_NOTA) IS NULL " & vbCrLf
            ' NTA.VLR_NOTA is grouped because VL_DOC reads it outside an aggregate. The rate joins
            ' above take their flag from the operation row, and their CST follows RegC170's order,
            ' keyed on FLG_OPERACAO 'E' rather than on the movement type.
            RegC100 = RegC100 & " GROUP BY                                                      " & vbCrLf &
                      "  IM.FLG_OPERACAO,                                             " & vbCrLf &
                      "  NTA.NRO_NOTA,                                                " & vbCrLf &
                      "  NTA.COD_RELACIONA,                                           " & vbCrLf &
                      "  NTA.NRO_MODELO,                                              " & vbCrLf &
                      "  NTA.NRO_SERIE,                                               " & vbCrLf &
                      "  IM.NRO_MOVIMENTACAO,                                               " & vbCrLf &
                      "  IM.FLG_MOVIMENTACAO, " & vbCrLf &
                      "  NTA.KEY_ELETRONICA,                                          " & vbCrLf &
                      "  IM.DTA_MOVIMENTACAO,                                         " & vbCrLf &
                      "  NTA.VLR_NOTA, " & vbCrLf &
                      "  Convert(VARCHAR(10), IM.DTA_MOVIMENTACAO, 112)               " & vbCrLf
        Catch ex As Exception
            Throw New Exception("RegC100 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Returns item detail for every movement of the store in the period, optionally narrowed by
    ''' sNumMov. Rows are grouped by movement, product, unit, CST, CFOP, rates and account. No
    ''' movement-type or status filter applies, so cancelled items and all movement types are
    ''' included. Each row carries the movement number and a yyyymmdd hh:mi:ss timestamp, which
    ''' identify the document it belongs to.
    ''' </summary>
    Public Shared Function RegC170(ByRef sDtaInicial As String, ByRef sDtaFinal As String, ByRef sCodLoja As String, ByRef sNumMov As String) As String
        Try
            ' CST_ICMS always has three characters: the chosen code is prefixed with '000' and its
            ' last three characters are kept. The code is COD_SITUACAO when present. Otherwise,
            ' for regime '1' or a NULL regime, it is '500' for taxation 'F' or missing and '102'
            ' for anything else. For other regimes it is '060' for 'F', '' for 'I' and '000' for
            ' the rest. For example, '60' becomes '00060', then '060', and '' becomes '000'.
            RegC170 = " SELECT                                    " & vbCrLf &
                      " IM.NRO_MOVIMENTACAO, " & vbCrLf &
                      "  CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) + ' ' + CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,108) AS DTA_MOVIMENTACAO," & vbCrLf &
                      " 'C170' AS REGC170,                        " & vbCrLf &
                  " '' AS NUM_ITEM,                           " & vbCrLf &
                  " IM.COD_PRODUTO AS COD_ITEM,               " & vbCrLf &
                  " IM.DSC_PRODUTO AS DESCR_COMPL,            " & vbCrLf &
                  " SUM(IM.QTD_PEDIDO) AS QTD,                " & vbCrLf &
                  " ISNULL(ISNULL(PB.COD_UNIDADE,IM.COD_UNIDADE),'UN') AS UNID ,                  " & vbCrLf &
                  " SUM(IM.VLR_LIQUIDO) AS VL_ITEM1,           " & vbCrLf &
                  " SUM((IM.QTD_PEDIDO * IM.VLR_ITEM)  + ISNULL(IM.VLR_OUTROS,0) + ISNULL(IM.VLR_FRETE,0) + ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_ITEM, " & vbCrLf &
                  " SUM(IM.VLR_DESC_TOTAL) AS VL_DESC1,        " & vbCrLf &
                  " CONVERT(DECIMAL(10,2),ROUND(SUM((ISNULL(IM.VLR_DESC_TOTAL,0) * (IM.QTD_PEDIDO * IM.VLR_ITEM)) / 100),2,0)) AS VL_DESC, " & vbCrLf &
                  " '0' AS IND_MOV,                           " & vbCrLf &
             " substring(REPLICATE('0',3) + RTrim(CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,'1') = '1' THEN (CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN '500' ELSE '102' END) ELSE (CASE WHEN IM.COD_TRIBUTACAO = 'F' THEN '060' WHEN IM.COD_TRIBUTACAO = 'I' THEN '' ELSE '000' END )  END) ELSE ISNULL(IM.COD_SITUACAO,'') END),len(REPLICATE('0',3) + RTrim(CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,'1') = '1' THEN (CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN '500' ELSE '102' END) ELSE (CASE WHEN IM.COD_TRIBUTACAO = 'F' THEN '060' WHEN IM.COD_TRIBUTACAO = 'I' THEN '' ELSE '000' END )  END) ELSE ISNULL(IM.COD_SITUACAO,'') END)) - 2,3) AS CST_ICMS,              " & vbCrLf &
                  " ISNULL(IM.NRO_CFOP,'') AS CFOP1,                      " & vbCrLf &
                  " (CASE WHEN ISNULL(IM.NRO_CFOP,'') <> '' THEN 	ISNULL(IM.NRO_CFOP,'') ELSE CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN  (CASE WHEN ISNULL(E.UF,'') <> ISNULL(N.UF_NOTA,'') THEN '2403' ELSE '1403' END) ELSE (CASE WHEN ISNULL(E.UF,'') <> ISNULL(N.UF_NOTA,'') THEN '2102' ELSE '1102' END) END END) AS CFOP, " & vbCrLf &
                  " '' AS COD_NAT,                            " & vbCrLf &
                  " '' AS VL_BC_ICMS,                         " & vbCrLf &
                  " IM.PER_TRIBUTACAO  AS ALIQ_ICMS,          " & vbCrLf &
                  " SUM((IM.VLR_LIQUIDO * IM.PER_TRIBUTACAO) / 100) AS VL_ICMS," & vbCrLf &
                  " '' AS VL_BC_ICMS_ST,                      " & vbCrLf &
                  " '' AS ALIQ_ST,                            " & vbCrLf &
                  " '' AS VL_ICMS_ST,                         " & vbCrLf &
                  " '' AS IND_APUR,                           " & vbCrLf &
                  " '' AS CST_IPI,                            " & vbCrLf &
                  " '' AS COD_ENQ,                            " & vbCrLf &
                  " '' AS VL_BC_IPI,                          " & vbCrLf &
                  " '' AS ALIQ_IPI,                           " & vbCrLf &
                  " '' AS VL_IPI,                             " & vbCrLf &
                  " " & " ISNULL(PS.COD_PIS,'04') AS CST_PIS,       " & vbCrLf &
                  " SUM(IM.VLR_LIQUIDO  + ISNULL(IM.VLR_OUTROS,0) + ISNULL(IM.VLR_FRETE,0) + ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_BC_PIS,         " & vbCrLf &
                  " ISNULL(PS.PER_PIS,0) AS ALIQ_PIS,         " & vbCrLf &
                  " '' AS QUANT_BC_PIS,                       " & vbCrLf &
                  " '' AS ALIQ_PIS_QUANT,                     " & vbCrLf &
                  " SUM((IM.VLR_LIQUIDO * ISNULL(PS.PER_PIS,0)) / 100) AS VL_PIS," & vbCrLf &
                  " " & " ISNULL(CF.COD_COFINS,'04') AS CST_COFINS, " & vbCrLf &
                  " SUM(IM.VLR_LIQUIDO  + ISNULL(IM.VLR_OUTROS,0) + ISNULL(IM.VLR_FRETE,0) + ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_BC_COFINS,      " & vbCrLf &
                  " ISNULL(CF.PER_COFINS,0) AS ALIQ_COFINS,   " & vbCrLf &
                  " '' AS QUANT_BC_COFINS,                    " & vbCrLf &
                  " '' AS ALIQ_COFINS_QUANT,                  " & vbCrLf &
                  " SUM((IM.VLR_LIQUIDO * ISNULL(CF.PER_COFINS,0))/ 100) AS VL_COFINS," & vbCrLf &
                  " ISNULL(IM.NRO_CFOP,'') AS COD_CTA1, " & vbCrLf &
                  " ISNULL(PC.COD_CONTA_ANALITICA,'') AS COD_CTA," & vbCrLf &
                  "	PB.COD_CLASSIFICACAO,                     " & vbCrLf &
                  " CL.DSC_CLASSIFICACAO                       " & vbCrLf &
                  " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM    " & vbCrLf &
                  " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON   " & vbCrLf &
                  "   PB.COD_PRODUTO = IM.COD_PRODUTO         " & vbCrLf &
                  " LEFT OUTER JOIN TB_CLASSIFICACAO CL ON    " & vbCrLf &
                  "  CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO " & vbCrLf
            ' The note is matched on number, timestamp and store, and its UF_NOTA drives the CFOP
            ' fallback above. Without an item CFOP, taxation 'F' or missing gives 2403 when
            ' company and note states differ and 1403 when they match; other taxation gives 2102
            ' or 1102. A movement with no note reads its state as '', so it counts as another
            ' state unless the company's state is also empty.
            RegC170 = RegC170 & " LEFT OUTER JOIN TB_NOTA N ON  " & vbCrLf &
                      " N.NRO_NOTA = IM.NRO_MOVIMENTACAO And " & vbCrLf &
                      " N.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO AND " & vbCrLf &
                      " N.COD_LOJA = IM.COD_LOJA " & vbCrLf &
                      " LEFT OUTER JOIN TB_EMPRESAS E ON " & vbCrLf &
                      " E.COD_LOJA = IM.COD_LOJA " & vbCrLf &
                      " LEFT OUTER JOIN TB_OPERACAO_FISCAL OP ON " & vbCrLf &
                      " OP.COD_CLASSIFICACAO = CL.COD_CLASSIFICACAO And " & vbCrLf &
                      " OP.FLG_TIPO_OPERACAO = 'B' AND " & vbCrLf &
                      " OP.FLG_CGCPF = (CASE WHEN LEN(ISNULL(N.NRO_CNPJ,'')) <= 11 THEN 'N' ELSE 'S' END) AND " & vbCrLf &
                      " OP.FLG_ESTADO = (CASE WHEN ISNULL(N.UF_NOTA,'') = ISNULL(E.UF,'') THEN 'D' ELSE 'F' END) AND " & vbCrLf &
                      " OP.FLG_OPERACAO = 'E' AND " & vbCrLf &
                      " OP.COD_LOJA = N.COD_LOJA " & vbCrLf
            ' The CST is '70' for CFOP 1910 or 1949; for entries ('E') it is the item's code, then
            ' the purchase operation's code, then '70'; otherwise it is the item's code or '04'.
            ' The rate row must carry the item's FLG_OPERACAO flag. VL_BC_PIS adds other charges,
            ' freight and substitution to the net value, but VL_PIS applies the rate to net value
            ' only, so 100.00 net plus 10.00 freight at rate 2 gives a base of 110.00 and a tax of
            ' 2.00.
            RegC170 = RegC170 & " LEFT OUTER JOIN TB_PIS PS (NOLOCK) ON " & vbCrLf &
                      " PS.COD_PIS = (CASE WHEN ISNULL(IM.NRO_CFOP,'') IN ('1910','1949') THEN '70' WHEN IM.FLG_OPERACAO = 'E' THEN ISNULL(IM.COD_PIS,ISNULL(OP.COD_PIS,'70')) ELSE ISNULL(IM.COD_PIS,'04') END) AND " & vbCrLf &
                      " PS.FLAG_PIS = IM.FLG_OPERACAO " & vbCrLf &
                      " LEFT OUTER JOIN TB_COFINS CF (NOLOCK) ON " & vbCrLf &
                      " CF.COD_COFINS = (CASE WHEN ISNULL(IM.NRO_CFOP,'') IN ('1910','1949') THEN '70' WHEN IM.FLG_OPERACAO = 'E' THEN ISNULL(IM.COD_COFINS,ISNULL(OP.COD_COFINS,'70')) ELSE ISNULL(IM.COD_COFINS,'04') END) AND " & vbCrLf &
                      " CF.FLAG_COFINS = IM.FLG_OPERACAO " & vbCrLf &
                      " LEFT OUTER JOIN TB_PLANO_CONTABEIS (NOLOCK) PC ON " & vbCrLf &
                      " PC.IDE_CFOP = (SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = N.NRO_CFOP) AND " & vbCrLf &
                      " PC.COD_LOJA = IM.COD_LOJA " & vbCrLf &
                      " WHERE                                     " & vbCrLf &
                      "  IM.COD_LOJA ='" & sCodLoja & "' AND       " & vbCrLf
            ' The movement filter sits in the middle of the WHERE clause and ends in AND because
            ' the date conditions follow it. An empty sNumMov keeps every movement in the range.
            ' The value is compared as text, so it must match NRO_MOVIMENTACAO exactly, leading
            ' zeros included.
            If sNumMov <> String.Empty Then
                RegC170 = RegC170 & " IM.NRO_MOVIMENTACAO ='" & sNumMov & "' AND  " & vbCrLf
            End If
            ' The GROUP BY repeats the long CST and CFOP expressions character for character, so
            ' edit both copies together. Grouping by PER_TRIBUTACAO and by the PIS and COFINS
            ' rates splits a product in one movement into several rows when its items differ in
            ' those values.
            RegC170 = RegC170 & "  IM.DTA_MOVIMENTACAO >='" & sDtaInicial & " 00:00:00' AND" & vbCrLf &
                      "  IM.DTA_MOVIMENTACAO <='" & sDtaFinal & " 23:59:59'" & vbCrLf &
                      " GROUP BY                                  " & vbCrLf &
                      "  IM.NRO_MOVIMENTACAO, " & vbCrLf &
                      "  CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) + ' ' + CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,108) ," & vbCrLf &
                      "  IM.COD_PRODUTO,                           " & vbCrLf &
                      "  IM.DSC_PRODUTO,                           " & vbCrLf &
                      "  ISNULL(ISNULL(PB.COD_UNIDADE,IM.COD_UNIDADE),'UN'),                           " & vbCrLf &
                      "  substring(REPLICATE('0',3) + RTrim(CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,'1') = '1' THEN (CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN '500' ELSE '102' END) ELSE (CASE WHEN IM.COD_TRIBUTACAO = 'F' THEN '060' WHEN IM.COD_TRIBUTACAO = 'I' THEN '' ELSE '000' END )  END) ELSE ISNULL(IM.COD_SITUACAO,'') END),len(REPLICATE('0',3) + RTrim(CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,'1') = '1' THEN (CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN '500' ELSE '102' END) ELSE (CASE WHEN IM.COD_TRIBUTACAO = 'F' THEN '060' WHEN IM.COD_TRIBUTACAO = 'I' THEN '' ELSE '000' END )  END) ELSE ISNULL(IM.COD_SITUACAO,'') END)) - 2,3), " & vbCrLf &
                      "  ISNULL(IM.NRO_CFOP,''),                              " & vbCrLf &
                      " (CASE WHEN ISNULL(IM.NRO_CFOP,'') <> '' THEN 	ISNULL(IM.NRO_CFOP,'') ELSE CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN  (CASE WHEN ISNULL(E.UF,'') <> ISNULL(N.UF_NOTA,'') THEN '2403' ELSE '1403' END) ELSE (CASE WHEN ISNULL(E.UF,'') <> ISNULL(N.UF_NOTA,'') THEN '2102' ELSE '1102' END) END END), " & vbCrLf &
                      "  IM.PER_TRIBUTACAO,                        " & vbCrLf &
                      "  PS.PER_PIS,                               " & vbCrLf &
                      "  CF.PER_COFINS,                            " & vbCrLf &
                      "  PB.COD_CLASSIFICACAO,                    " & vbCrLf &
                      "  CL.DSC_CLASSIFICACAO,                      " & vbCrLf &
                      "  ISNULL(CF.COD_COFINS,'04'), " & vbCrLf &
                      " ISNULL(PS.COD_PIS,'04'), " & vbCrLf &
                      " ISNULL(PC.COD_CONTA_ANALITICA,'') " & vbCrLf
        Catch ex As Exception
            ' On failure this returns an empty string rather than raising, as do RegC175, RegC501,
            ' RegD501 and the M registers.
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Consolidates items of TB_CFEC model '65' documents per movement and CFOP for PIS and COFINS,
    ''' optionally narrowed by movement number (sNumMov) and exact timestamp (sDtMov). sDtMov is
    ''' compared with '=' against the stored datetime, so it must include the time. The yyyymmdd
    ''' hh:mi:ss DTA_MOVIMENTACAO column that this function and RegC170 output has that form but no
    ''' fraction of a second, so it cannot match a stored value that has one.
    ''' </summary>
    Public Shared Function RegC175(ByVal sDtaInicial As String, ByVal sDtaFinal As String, ByVal sCodLoja As String, ByVal sNumMov As String, ByVal sDtMov As String) As String
        Try
            ' CST_PIS and CST_COFINS default to '70' for receipts and '04' otherwise. Since the
            ' WHERE clause keeps only 'V' rows, the '04' default is the one that applies.
            ' VL_BC_PIS is the plain net value here. COD_CTA1 carries the raw CFOP, and the last
            ' CFOP column falls back to 1403 for 'F' or missing taxation and 1102 otherwise.
            RegC175 = " SELECT                                    " & vbCrLf &
                      "  'C175' AS REG_C175,                      " & vbCrLf &
                      "  IM.NRO_MOVIMENTACAO, " & vbCrLf &
                      "  CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) + ' ' + CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,108) AS DTA_MOVIMENTACAO," & vbCrLf &
                      "  iSNULL(IM.NRO_CFOP,'') AS CFOP,                     " & vbCrLf &
                      "  SUM(ISNULL(IM.VLR_LIQUIDO,0) + ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_OPR,           " & vbCrLf &
                      "  SUM(IM.VLR_DESC_TOTAL) AS VL_DESC,       " & vbCrLf &
                      " " & " CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN ISNULL(IM.COD_PIS,'70') ELSE ISNULL(IM.COD_PIS,'04') END AS CST_PIS,    " & vbCrLf &
                      "  SUM(IM.VLR_LIQUIDO) AS VL_BC_PIS,        " & vbCrLf &
                      "  PS.PER_PIS AS ALIQ_PIS,                  " & vbCrLf &
                      "  '' AS QUANT_BC_PI,                       " & vbCrLf &
                      "  '' AS ALIQ_PIS_QUANT,                    " & vbCrLf &
                      "  SUM((IM.VLR_LIQUIDO * ISNULL(PS.PER_PIS,0)) /100) AS VL_PIS," & vbCrLf &
                      " " & " CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN ISNULL(IM.COD_COFINS,'70') ELSE ISNULL(IM.COD_COFINS,'04') END  AS CST_COFINS," & vbCrLf &
                      "  SUM(IM.VLR_LIQUIDO) AS VL_BC_COFINS,     " & vbCrLf &
                      "  CF.PER_COFINS AS ALIQ_COFINS,            " & vbCrLf &
                      "  '' AS QUANT_BC_COFINS,                   " & vbCrLf &
                      "  '' AS ALIQ_COFINS_QUANT,                 " & vbCrLf &
                      "  SUM((IM.VLR_LIQUIDO * ISNULL(CF.PER_COFINS,0)) /100) AS VL_COFINS," & vbCrLf &
                      " ISNULL(PC.COD_CONTA_ANALITICA,'') AS COD_CTA, " & vbCrLf &
                      "  iSNULL(IM.NRO_CFOP,'') AS COD_CTA1," & vbCrLf &
                      " (CASE WHEN ISNULL(IM.NRO_CFOP,'') <> '' THEN 	ISNULL(IM.NRO_CFOP,'') ELSE CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN  '1403' ELSE '1102' END END) AS COD_CTA, " & vbCrLf &
                      "  '' AS INFO_COMPL                         " & vbCrLf &
                      "  FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM   " & vbCrLf &
                      "  LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) PB ON  " & vbCrLf &
                      "  PB.COD_PRODUTO = IM.COD_PRODUTO          " & vbCrLf &
                      "  LEFT OUTER JOIN TB_CLASSIFICACAO (NOLOCK) CL ON" & vbCrLf &
                      "  CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO " & vbCrLf &
                      " LEFT OUTER JOIN TB_VENDAS (NOLOCK)VD ON   " & vbCrLf &
                      "  VD.COD_LOJA = IM.COD_LOJA And            " & vbCrLf &
                      "  VD.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO And" & vbCrLf &
                      "  VD.NRO_VENDA = IM.NRO_MOVIMENTACAO       " & vbCrLf &
                      " LEFT OUTER JOIN TB_CFEC (NOLOCK)CC ON     " & vbCrLf &
                      "  CC.COD_LOJA = VD.COD_LOJA And            " & vbCrLf &
                      "  CC.NRO_VENDA = VD.NRO_VENDA And          " & vbCrLf &
                      "  CC.DTA_HRA_VENDA = VD.DTA_HRA_VENDA      " & vbCrLf
            ' The rate join repeats the CST choice, except that only CFOP 1910 forces '70' here
            ' and the flag comes from the item's FLG_PIS or FLG_COFINS. ALIQ_PIS and ALIQ_COFINS
            ' are NULL when no rate row matches, while the tax sums read a missing rate as 0.
            RegC175 = RegC175 & " LEFT OUTER JOIN TB_PIS PS (NOLOCK) ON " & vbCrLf &
                      " PS.COD_PIS = (CASE WHEN ISNULL(IM.NRO_CFOP,'') = '1910' THEN '70' WHEN IM.FLG_MOVIMENTACAO = 'R' THEN ISNULL(IM.COD_PIS,'70') ELSE ISNULL(IM.COD_PIS,'04') END) AND " & vbCrLf &
                      " PS.FLAG_PIS = IM.FLG_PIS " & vbCrLf &
                      " LEFT OUTER JOIN TB_COFINS CF (NOLOCK) ON " & vbCrLf &
                      " CF.COD_COFINS = (CASE WHEN ISNULL(IM.NRO_CFOP,'') = '1910' THEN '70' WHEN IM.FLG_MOVIMENTACAO = 'R' THEN ISNULL(IM.COD_COFINS,'70') ELSE ISNULL(IM.COD_COFINS,'04') END) AND " & vbCrLf &
                      " CF.FLAG_COFINS = IM.FLG_COFINS " & vbCrLf &
                      " LEFT OUTER JOIN TB_PLANO_CONTABEIS (NOLOCK) PC ON " & vbCrLf &
                      " PC.IDE_CFOP = (SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = IM.NRO_CFOP) AND " & vbCrLf &
                      " PC.COD_LOJA = IM.COD_LOJA " & vbCrLf &
                      " WHERE                                     " & vbCrLf &
                      "  IM.COD_LOJA ='" & sCodLoja & "' AND      " & vbCrLf &
                      "  IM.DTA_MOVIMENTACAO >='" & sDtaInicial & " 00:00:00' AND" & vbCrLf &
                      "  IM.DTA_MOVIMENTACAO <='" & sDtaFinal & " 23:59:59' AND " & vbCrLf &
                      "  IM.FLG_MOVIMENTACAO ='V' AND             " & vbCrLf &
                      "  CC.NRO_MODELO ='65'                  " & vbCrLf
            ' Both optional filters begin with AND because they follow the last fixed condition,
            ' and an empty string skips each one.
            If sNumMov <> String.Empty Then
                RegC175 = RegC175 & " AND IM.NRO_MOVIMENTACAO ='" & sNumMov & "'  " & vbCrLf
            End If
            If sDtMov <> String.Empty Then
                RegC175 = RegC175 & " AND IM.DTA_MOVIMENTACAO = '" & sDtMov & "' " & vbCrLf
            End If
            ' The CST CASE expressions are grouped exactly as written in the SELECT. Grouping by
            ' the two rate values splits a CFOP into separate rows when items carry different
            ' rates.
            RegC175 = RegC175 & " GROUP BY                                  " & vbCrLf &
                      "  IM.NRO_MOVIMENTACAO, " & vbCrLf &
                      "  CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) + ' ' + CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,108) ," & vbCrLf &
                      "  ISNULL(IM.NRO_CFOP,''),                             " & vbCrLf &
                      " (CASE WHEN ISNULL(IM.NRO_CFOP,'') <> '' THEN 	ISNULL(IM.NRO_CFOP,'') ELSE CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN  '1403' ELSE '1102' END END), " & vbCrLf &
                      " " & " CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN ISNULL(IM.COD_PIS,'70') ELSE ISNULL(IM.COD_PIS,'04') END,                " & vbCrLf &
                      " " & " CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN ISNULL(IM.COD_COFINS,'70') ELSE ISNULL(IM.COD_COFINS,'04') END,             " & vbCrLf &
                      "  PS.PER_PIS,                              " & vbCrLf &
                      "  CF.PER_COFINS,                            " & vbCrLf &
                      " ISNULL(PC.COD_CONTA_ANALITICA,'') " & vbCrLf
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Lists the store's fiscal printers that have a reduction dated in the period. It returns the
    ''' upper-cased model description from TB_IMPRESSORAS_FISCAL, reached through TB_TERMINAL, plus
    ''' the serial number and terminal. COD_MOD is the constant '2D'. DISTINCT leaves one row per
    ''' description, series and terminal, however many reductions there are. A printer with no
    ''' terminal or description row still appears, with ECF_MOD ''.
    ''' </summary>
    Public Shared Function RegC400(ByRef sDtaInicial As String, ByRef sDtaFinal As String, ByRef sCodLoja As String) As String
        Try
            RegC400 = "  SELECT DISTINCT                                           " & vbCrLf &
                      " 'C400' AS REG_C400,                                        " & vbCrLf &
                      " '2D' AS COD_MOD,                                           " & vbCrLf &
                      " ISNULL(UPPER(IMF.DSC_IMPRESSORAS_FISCAL),'') AS ECF_MOD,   " & vbCrLf &
                      " ISNULL(EF.NRO_SERIE,'') AS NRO_SERIE,                      " & vbCrLf &
                      " ISNULL(EF.NRO_TERMINAL,'') AS ECF_CX                       " & vbCrLf &
                      " FROM TB_ECF (NOLOCK) EF                                    " & vbCrLf &
                      " LEFT OUTER JOIN TB_TERMINAL(NOLOCK) TM ON                  " & vbCrLf &
                      " TM.COD_LOJA = EF.COD_LOJA And                              " & vbCrLf &
                      " TM.COD_TERMINAL = EF.NRO_TERMINAL                          " & vbCrLf &
                      " LEFT OUTER JOIN TB_IMPRESSORAS_FISCAL (NOLOCK) IMF ON      " & vbCrLf &
                      " IMF.COD_LOJA = TM.COD_LOJA And                             " & vbCrLf &
                      " IMF.COD_IMPRESSORAS_FISCAL = TM.COD_IMPRESSORA_FISCAL      " & vbCrLf &
                      " WHERE                                                      " & vbCrLf &
                      " EF.COD_LOJA = '" & sCodLoja & "' AND                       " & vbCrLf &
                      " EF.DTA_REDUCAO >= '" & sDtaInicial & " 00:00:00' AND       " & vbCrLf &
                      " EF.DTA_REDUCAO <= '" & sDtaFinal & " 23:59:59'             " & vbCrLf
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Returns the reductions of one printer in the period. sNumSerie is compared exactly with
    ''' TB_ECF.NRO_SERIE, the value RegC400 outputs as NRO_SERIE, and only rows with NRO_REINICIO
    ''' above zero count. CRO takes four characters of NRO_REINICIO starting at the second, so
    ''' '00012' gives '0012'. GT_FIN is the largest grand total in each group. VL_BRT sums
    ''' TB_DADOS_ECF sales joined on ECF date and store only.
    ''' </summary>
    Public Shared Function Regc405(ByRef sDtaInicial As String, ByRef sDtaFinal As String, ByRef sCodLoja As String, ByVal sNumSerie As String) As String
        Try
            Regc405 = " SELECT                                                " & vbCrLf &
                      " 'C405' AS REG_C405,                                   " & vbCrLf &
                      " CONVERT(VARCHAR(10),EF.DTA_REDUCAO,112) AS DT_DOC,    " & vbCrLf &
                      " SUBSTRING(EF.NRO_REINICIO, 2,4) AS CRO,               " & vbCrLf &
                      " EF.NRO_REDUCAOZ AS CRZ,                               " & vbCrLf &
                      " EF.COO_FINAL   AS NUM_COO_FIN,                        " & vbCrLf &
                      " MAX(EF.NRO_GTFINAL) AS GT_FIN,                        " & vbCrLf &
                      " SUM(DAE.VLR_VENDA) AS VL_BRT                          " & vbCrLf &
                      " FROM TB_ECF (NOLOCK)  EF                              " & vbCrLf &
                      "  LEFT OUTER JOIN TB_DADOS_ECF DAE ON                  " & vbCrLf &
                      "  DAE.DTA_ECF = EF.DTA_ECF And                         " & vbCrLf &
                      "  DAE.COD_LOJA = EF.COD_LOJA                           " & vbCrLf &
                      " WHERE                                                 " & vbCrLf &
                      "    EF.COD_LOJA = '" & sCodLoja & "' AND               " & vbCrLf &
                      "    EF.DTA_REDUCAO >= '" & sDtaInicial & " 00:00:00' AND  " & vbCrLf &
                      "    EF.DTA_REDUCAO <= '" & sDtaFinal & " 23:59:59' AND " & vbCrLf &
                      "    EF.NRO_REINICIO > 0 AND                            " & vbCrLf &
                      "    EF.NRO_SERIE = '" & sNumSerie & "'                 " & vbCrLf &
                      " GROUP BY                                              " & vbCrLf &
                      " CONVERT(VARCHAR(10),EF.DTA_REDUCAO,112),              " & vbCrLf &
                      " EF.NRO_REINICIO,                                      " & vbCrLf &
                      " EF.COO_FINAL,                                         " & vbCrLf &
                      " EF.NRO_REDUCAOZ                                       " & vbCrLf
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Summarises PIS by product for one reduction. Items reach TB_ECF through their sale and the
    ''' TB_DADOS_ECF row with the same terminal, rate, taxation code and day. Only rows whose
    ''' reduction number equals sNumRedz remain, compared as text against the value Regc405 outputs
    ''' as CRZ. There is no date filter, so the reduction number alone selects the movements.
    ''' </summary>
    Public Shared Function Regc481(ByRef sCodLoja As String, ByRef sNumRedz As String) As String
        Try
            Regc481 = " SELECT                                          " & vbCrLf &
                      "  'C481' AS REGC481,                             " & vbCrLf &
                      "  ISNULL(PS.COD_PIS,'04') AS CST_PIS,            " & vbCrLf &
                      "  SUM(IM.VLR_LIQUIDO) AS VL_ITEM,                " & vbCrLf &
                      "  SUM(IM.VLR_LIQUIDO) AS VL_BC_PIS,              " & vbCrLf &
                      "  isnull(PS.PER_PIS,0) AS ALIQ_PIS,              " & vbCrLf &
                      "  '' AS QUANT_BC_PIS,                            " & vbCrLf &
                      "  '' AS ALIQ_PIS_QUANT,                          " & vbCrLf &
                      "  SUM((IM.VLR_LIQUIDO * ISNULL(PS.PER_PIS,0)) / 100) AS VL_PIS," & vbCrLf &
                      "  IM.COD_PRODUTO AS COD_ITEM,                    " & vbCrLf &
                      " ISNULL(PC.COD_CONTA_ANALITICA,'') AS COD_CTA, " & vbCrLf &
                      "  ISNULL(IM.NRO_CFOP,'') AS COD_CTA1                                  " & vbCrLf &
                      "FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM           " & vbCrLf &
                      "LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON          " & vbCrLf &
                      "  PB.COD_PRODUTO = IM.COD_PRODUTO                " & vbCrLf &
                      "LEFT OUTER JOIN TB_CLASSIFICACAO CL ON           " & vbCrLf &
                      "  CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO    " & vbCrLf &
                      "LEFT OUTER JOIN TB_VENDAS(NOLOCK) VD ON          " & vbCrLf &
                      "  VD.COD_LOJA = IM.COD_LOJA And                  " & vbCrLf &
                      "  VD.NRO_VENDA = IM.NRO_MOVIMENTACAO And         " & vbCrLf &
                      "  VD.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO         " & vbCrLf &
                      "LEFT OUTER  JOIN TB_DADOS_ECF(NOLOCK) DAE ON     " & vbCrLf &
                      "  DAE.COD_LOJA = VD.COD_LOJA And                 " & vbCrLf &
                      "  DAE.NRO_TERMINAL = VD.COD_TERMINAL And         " & vbCrLf &
                      "  DAE.PER_TRIBUTACAO = IM.PER_TRIBUTACAO And     " & vbCrLf &
                      "  DAE.COD_TRIBUTADO = IM.COD_TRIBUTACAO And      " & vbCrLf &
                      "  Convert(VARCHAR(10), DAE.DTA_ECF, 112) =       " & vbCrLf &
                      "  Convert(VARCHAR(10), VD.DTA_HRA_VENDA, 112)    " & vbCrLf &
                      "LEFT OUTER JOIN TB_ECF(NOLOCK) EF ON             " & vbCrLf &
                      "  EF.DTA_ECF = DAE.DTA_ECF And                   " & vbCrLf &
                      "  EF.NRO_TERMINAL = DAE.NRO_TERMINAL And         " & vbCrLf &
                      "  EF.COD_LOJA = DAE.COD_LOJA                     " & vbCrLf
            ' STS_ITEM_MOVIMENTACAO is tested with NOT IN and no ISNULL, so items with a NULL
            ' status are dropped along with cancelled ones. Items with a net value of 0 or less
            ' are also left out. The CST defaults to '04' when no rate row matches, the tax reads
            ' a missing rate as 0, and rows come out ordered by product code.
            Regc481 = Regc481 & "LEFT OUTER JOIN TB_PIS (NOLOCK) PS ON            " & vbCrLf &
                      "  PS.COD_PIS = IM.COD_PIS And                   " & vbCrLf &
                      "  PS.FLAG_PIS = IM.FLG_PIS                      " & vbCrLf &
                      " LEFT OUTER JOIN TB_PLANO_CONTABEIS (NOLOCK) PC ON " & vbCrLf &
                      " PC.IDE_CFOP = (SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = IM.NRO_CFOP) AND " & vbCrLf &
                      " PC.COD_LOJA = IM.COD_LOJA " & vbCrLf &
                      "WHERE                                            " & vbCrLf &
                      "   IM.COD_LOJA = '" & sCodLoja & "' AND          " & vbCrLf &
                      "   IM.STS_ITEM_MOVIMENTACAO NOT IN ('C')  AND    " & vbCrLf &
                      "   IM.VLR_LIQUIDO > 0  AND                       " & vbCrLf &
                      "   EF.NRO_REDUCAOZ ='" & sNumRedz & "'           " & vbCrLf &
                      "GROUP BY                                         " & vbCrLf &
                      "   ISNULL(PS.COD_PIS,'04'),                      " & vbCrLf &
                      "   PS.PER_PIS,                                   " & vbCrLf &
                      "   IM.COD_PRODUTO, ISNULL(IM.NRO_CFOP,'') ,       " & vbCrLf &
                      " ISNULL(PC.COD_CONTA_ANALITICA,'') " & vbCrLf &
                      "order by IM.COD_PRODUTO ASC                         " & vbCrLf
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function
    ''' <summary>
    ''' COFINS counterpart of Regc481, with the same join path through the sale, TB_DADOS_ECF and
    ''' TB_ECF, the same status and value filters, and the same reduction-number match.
    ''' </summary>
    Public Shared Function Regc485(ByRef sCodLoja As String, ByRef sNumRedz As String) As String
        Try
            Regc485 = " SELECT                                           " & vbCrLf &
                      " 'C485' AS REGC485,                               " & vbCrLf &
                      " ISNULL(COF.COD_COFINS ,'04') AS CST_COFINS,      " & vbCrLf &
                      " SUM(IM.VLR_LIQUIDO) AS VL_ITEM,                  " & vbCrLf &
                      " SUM(IM.VLR_LIQUIDO) AS VL_BC_COFINS,             " & vbCrLf &
                      " ISNULL(COF.PER_COFINS,0)  AS ALIQ_COFINS,        " & vbCrLf &
                      " '' AS QUANT_BC_COFINS,                           " & vbCrLf &
                      " '' AS ALIQ_COFINS_QUANT,                         " & vbCrLf &
                      " SUM((IM.VLR_LIQUIDO * ISNULL(COF.PER_COFINS,0)) / 100) AS VL_COFINS," & vbCrLf &
                      " IM.COD_PRODUTO AS COD_ITEM,                      " & vbCrLf &
                      " ISNULL(PC.COD_CONTA_ANALITICA,'') AS COD_CTA, " & vbCrLf &
                      " ISNULL(IM.NRO_CFOP,'') AS COD_CTA1                                    " & vbCrLf &
                      "FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM            " & vbCrLf &
                      "LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON           " & vbCrLf &
                      " PB.COD_PRODUTO = IM.COD_PRODUTO                  " & vbCrLf &
                      "LEFT OUTER JOIN TB_CLASSIFICACAO CL ON            " & vbCrLf &
                      " CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO      " & vbCrLf &
                      "LEFT OUTER JOIN TB_VENDAS(NOLOCK) VD ON           " & vbCrLf &
                      " VD.COD_LOJA = IM.COD_LOJA And                    " & vbCrLf &
                      " VD.NRO_VENDA = IM.NRO_MOVIMENTACAO And           " & vbCrLf &
                      " VD.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO           " & vbCrLf &
                      "LEFT OUTER  JOIN TB_DADOS_ECF(NOLOCK) DAE ON      " & vbCrLf &
                      " DAE.COD_LOJA = VD.COD_LOJA And                   " & vbCrLf &
                      " DAE.NRO_TERMINAL = VD.COD_TERMINAL And           " & vbCrLf &
                      " DAE.PER_TRIBUTACAO = IM.PER_TRIBUTACAO And       " & vbCrLf &
                      " DAE.COD_TRIBUTADO = IM.COD_TRIBUTACAO And        " & vbCrLf &
                      " Convert(VARCHAR(10), DAE.DTA_ECF, 112) =         " & vbCrLf &
                      " Convert(VARCHAR(10), VD.DTA_HRA_VENDA, 112)      " & vbCrLf &
                      "LEFT OUTER JOIN TB_ECF(NOLOCK) EF ON              " & vbCrLf &
                      " EF.DTA_ECF = DAE.DTA_ECF And                     " & vbCrLf &
                      " EF.NRO_TERMINAL = DAE.NRO_TERMINAL And           " & vbCrLf &
                      " EF.COD_LOJA = DAE.COD_LOJA                       " & vbCrLf
            ' An item whose COD_COFINS and flag find no TB_COFINS row is grouped under CST '04'
            ' with rate 0 and tax 0. The account comes from the item's CFOP through
            ' TB_PLANO_CONTABEIS, with ISNULL turning a missing one into ''.
            Regc485 = Regc485 & "LEFT OUTER JOIN TB_COFINS (NOLOCK) COF ON         " & vbCrLf &
                      " COF.COD_COFINS = IM.COD_COFINS And              " & vbCrLf &
                      " COF.FLAG_COFINS = IM.FLG_COFINS                 " & vbCrLf &
                      " LEFT OUTER JOIN TB_PLANO_CONTABEIS (NOLOCK) PC ON " & vbCrLf &
                      " PC.IDE_CFOP = (SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = IM.NRO_CFOP) AND " & vbCrLf &
                      " PC.COD_LOJA = IM.COD_LOJA " & vbCrLf &
                      " WHERE                                            " & vbCrLf &
                      " IM.COD_LOJA = '" & sCodLoja & "' AND             " & vbCrLf &
                      " IM.STS_ITEM_MOVIMENTACAO NOT IN ('C')  AND       " & vbCrLf &
                      " IM.VLR_LIQUIDO > 0  AND                          " & vbCrLf &
                      " EF.NRO_REDUCAOZ ='" & sNumRedz & "'              " & vbCrLf &
                      " GROUP BY                                         " & vbCrLf &
                      " ISNULL(COF.COD_COFINS ,'04'),                    " & vbCrLf &
                      " COF.PER_COFINS,                                  " & vbCrLf &
                      " IM.COD_PRODUTO,ISNULL(IM.NRO_CFOP,''),            " & vbCrLf &
                      " ISNULL(PC.COD_CONTA_ANALITICA,'') " & vbCrLf &
                      " order by IM.COD_PRODUTO ASC                      " & vbCrLf
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function
    ''' <summary>
    ''' Builds document rows for notes of models '06','28','29','66' on receipt ('R') and
    ''' outbound-note ('N') movements, shaped like RegC100's receipt block plus an account code.
    ''' RegC100 and Reg0200's receipts exclude '06','21','22','28','29','66', and RegD500 takes '21'
    ''' and '22', so at model level each excluded note falls to one of these two functions.
    ''' </summary>
    Public Shared Function RegC500(ByRef sDtaInicial As String, ByRef sDtaFinal As String, ByRef sCodLoja As String, ByVal sForne As String, Optional bHomol As Boolean = False) As String
        Try
            ' COD_SUB and COD_CONS are emptied for model '66' and fixed otherwise. TIP_LIGACAO and
            ' COD_GRUPO_TENSAO are filled only for models '66' and '06'. COD_CTA comes from the
            ' account of the note's CFOP, so it also appears in the GROUP BY.
            RegC500 = " Select DISTINCT                        " & vbCrLf &
                      " 'C500' AS REG_C500,                    " & vbCrLf &
                      " '0' AS IND_OPER, " & vbCrLf &
                      " '1' AS IND_EMIT, " & vbCrLf &
                      " NTA.DTA_HRA_NOTA,                      " & vbCrLf &
                      " NTA.COD_RELACIONA AS COD_PART,         " & vbCrLf &
                      " NTA.NRO_MODELO AS COD_MOD, " & vbCrLf &
                      " '00'  AS COD_SIT,                      " & vbCrLf &
                      " CASE WHEN NTA.NRO_MODELO = '66' THEN '' ELSE '003' END AS COD_SUB, " & vbCrLf &
                      " CASE WHEN NTA.NRO_MODELO = '66' THEN '' ELSE '02' END AS COD_CONS, " & vbCrLf &
                      " CASE WHEN NTA.NRO_MODELO NOT IN ('66','06') THEN '' ELSE '3' END AS TIP_LIGACAO, " & vbCrLf &
                      " CASE WHEN NTA.NRO_MODELO NOT IN ('66','06') THEN '' ELSE '12' END AS COD_GRUPO_TENSAO, " & vbCrLf &
                      "  '' AS COD_CTA1, " & vbCrLf &
                      " ISNULL(PC.COD_CONTA_ANALITICA,'') AS COD_CTA, " & vbCrLf &
                      " CASE WHEN ISNULL(NTA.NRO_SERIE,'') = '' THEN '000' ELSE ISNULL(NTA.NRO_SERIE,'') END AS SER, " & vbCrLf &
                      " '' AS COD_INF, " & vbCrLf
            ' ID_NOTA and NUM_DOC carry the full note number, while the columns ending in 2 keep
            ' its last nine characters, the form RegC501 matches with RIGHT(...,9). The assembled
            ' key differs from RegC100's only in the model part: a missing model pads with '00'
            ' instead of '55', so model '6' becomes '06'.
            RegC500 = RegC500 & " NTA.NRO_NOTA AS ID_NOTA, " & vbCrLf &
                      " CASE WHEN LEN(NTA.NRO_NOTA) > 9 THEN RIGHT(NTA.NRO_NOTA,9) ELSE NTA.NRO_NOTA END AS ID_NOTA2,               " & vbCrLf &
                      " NTA.NRO_NOTA AS NUM_DOC, " & vbCrLf &
                      " CASE WHEN LEN(NTA.NRO_NOTA) > 9 THEN RIGHT(NTA.NRO_NOTA,9) ELSE NTA.NRO_NOTA END AS NUM_DOC2,               " & vbCrLf &
                      " IM.FLG_MOVIMENTACAO, " & vbCrLf &
                      " NTA.KEY_ELETRONICA  AS CHV_NFE1,       " & vbCrLf &
                      " CASE WHEN ISNULL(NTA.KEY_ELETRONICA,'') = '' THEN " & vbCrLf &
                      "       RIGHT('00' + ISNULL(U.COD_UF,''), 2) + " & vbCrLf &
                      "       SUBSTRING(REPLACE(CONVERT(VARCHAR,NTA.DTA_HRA_NOTA,112), '-', ''),3, 4) + " & vbCrLf &
                      "       RIGHT('00000000000000' + ISNULL(NTA.NRO_CNPJ,''), 14) + " & vbCrLf &
                      "       RIGHT('00' + ISNULL(NTA.NRO_MODELO,''), 2) + " & vbCrLf &
                      "       RIGHT('000' + CASE WHEN ISNULL(NTA.NRO_SERIE,'') = '' THEN '000' ELSE ISNULL(NTA.NRO_SERIE,'') END, 3) + " & vbCrLf &
                      "       RIGHT('000000000' + RTRIM(LTRIM(NTA.NRO_NOTA)), 9) + " & vbCrLf &
                      "       '1' + " & vbCrLf &
                      "       '00000000' + " & vbCrLf &
                      "       '0' ELSE ISNULL(NTA.KEY_ELETRONICA,'') END CHV_NFE, " & vbCrLf &
                      " CONVERT(VARCHAR(10),NTA.DTA_EMISSAO,112) AS DT_DOC, " & vbCrLf &
                      " CONVERT(VARCHAR(10),NTA.DTA_HRA_NOTA,112) AS DT_E_S, " & vbCrLf
            ' The document values follow RegC100's receipt rules: the note total less other
            ' charges, FCP and freight, with the item sums used only when VLR_NOTA is NULL.
            RegC500 = RegC500 & " ISNULL(NTA.VLR_NOTA - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)) - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FCP,0)) - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0)),SUM(ISNULL(IM.VLR_LIQUIDO,0))) AS VL_DOC1, " & vbCrLf &
                      " ISNULL(NTA.VLR_NOTA - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)) - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0)) - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FCP,0)),SUM(ISNULL(IM.VLR_LIQUIDO,0) + ISNULL(IM.VLR_IPI,0))) AS VL_DOC, " & vbCrLf
            ' VL_MERC here is plain quantity × unit price, without the charges RegC100 adds.
            ' VL_BC_ICMS also skips items whose rate is 0 or NULL, so a 'T' item at rate 0 adds
            ' nothing to the base.
            RegC500 = RegC500 & " '0' AS  IND_PGTO,                      " & vbCrLf &
                      " ISNULL((NTA.VLR_DESCONTO + NTA.VLR_DESCONTO_GERAL),CONVERT(DECIMAL(10,2),ROUND(SUM((ISNULL(IM.VLR_DESC_TOTAL,0) * (IM.QTD_PEDIDO * IM.VLR_ITEM)) / 100),2,1))) AS VL_DESC, " & vbCrLf &
                      " '00' AS VL_ABAT_NT, " & vbCrLf &
                      " ISNULL(NTA.VLR_NOTA,SUM(ISNULL(IM.VLR_LIQUIDO,0))) AS VL_MERC1, " & vbCrLf &
                      " SUM(IM.QTD_PEDIDO * IM.VLR_ITEM) AS VL_MERC," & vbCrLf &
                      " '9' AS IND_FRT,                        " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0)) AS VL_FRT,  " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_SEGU,0)) AS VL_SEG,   " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)) AS VL_OUT_DA,        " & vbCrLf &
                      " SUM(CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' OR  ISNULL(IM.PER_TRIBUTACAO,0) = 0 THEN 0 ELSE ISNULL(IM.VLR_LIQUIDO,0) END) AS VL_BC_ICMS, " & vbCrLf
            ' VL_ICMS falls back to the items only when the note's VLR_ICMS is NULL. A 'T' item
            ' with code '051' is then taxed at a fixed 12 % of its net value and other 'T' items
            ' at PER_TRIBUTACAO, so 200.00 net gives 24.00 under '051' and 36.00 at 18. VL_ICMS2
            ' is always that item sum, unconverted. It is NULL when no item is 'T', because the
            ' outer CASE has no ELSE.
            RegC500 = RegC500 & " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_ICMS,SUM(CASE WHEN IM.COD_TRIBUTACAO = 'T' THEN CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '051' THEN (IM.VLR_LIQUIDO * 12 / 100) ELSE (IM.VLR_LIQUIDO * ISNULL(IM.PER_TRIBUTACAO,0)) / 100 END ELSE 0 END))) AS VL_ICMS,            " & vbCrLf &
                      " SUM(CASE WHEN IM.COD_TRIBUTACAO = 'T' THEN CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '051' THEN (IM.VLR_LIQUIDO * 12 / 100) ELSE (IM.VLR_LIQUIDO * ISNULL(IM.PER_TRIBUTACAO,0)) / 100 END END) AS VL_ICMS2,            " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),SUM(ISNULL(IM.VLR_SUBSTITUICAO,0))) AS VL_BC_ICMS_ST1, " & vbCrLf &
                      " 0 as VL_BC_ICMS_ST, " & vbCrLf
            ' PIS and COFINS use the operation row keyed on classification, movement type ('R'
            ' mapped to 'B'), operation flag and store. Its state flag is 'F' when supplier and
            ' company states differ and 'D' otherwise, including when the supplier state is NULL.
            ' Its document flag is 'S' for an 11-character supplier document. Each item's tax is
            ' converted to cents before summing.
            RegC500 = RegC500 & " '0'  AS VL_ICMS_ST,                    " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_IPI,0))   AS VL_IPI,  " & vbCrLf &
                      " SUM(CONVERT(DECIMAL(12,2),ISNULL((IM.VLR_LIQUIDO * P.PER_PIS) /100,0))) AS VL_PIS, " & vbCrLf &
                      " SUM(CONVERT(DECIMAL(12,2),ISNULL((IM.VLR_LIQUIDO * CF.PER_COFINS /100),0))) AS VL_COFINS, " & vbCrLf &
                      " '0' AS VL_PIS_ST,                      " & vbCrLf &
                      " '0' AS VL_COFINS_ST                    " & vbCrLf &
                      " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM  " & vbCrLf &
                      " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON " & vbCrLf &
                      " PB.COD_PRODUTO = IM.COD_PRODUTO       " & vbCrLf &
                      " LEFT OUTER JOIN TB_CLASSIFICACAO CL ON" & vbCrLf &
                      " CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO               " & vbCrLf &
                      " LEFT OUTER JOIN TB_NOTA(NOLOCK) NTA ON " & vbCrLf &
                      " NTA.COD_LOJA = IM.COD_LOJA And        " & vbCrLf &
                      " NTA.NRO_NOTA = IM.NRO_MOVIMENTACAO And" & vbCrLf &
                      " NTA.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO" & vbCrLf &
                      " LEFT OUTER JOIN TB_EMPRESAS E ON" & vbCrLf &
                      " E.COD_LOJA = IM.COD_LOJA" & vbCrLf &
                      " LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) FA ON               " & vbCrLf &
                      " FA.COD_FABRICANTE = NTA.COD_RELACIONA                " & vbCrLf &
                      " LEFT OUTER JOIN TB_UF U ON             " & vbCrLf &
                      " U.UF = NTA.UF_NOTA " & vbCrLf &
                      " LEFT OUTER JOIN TB_OPERACAO_FISCAL OPF ON                  " & vbCrLf &
                      " OPF.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO And          " & vbCrLf &
                      " OPF.FLG_TIPO_OPERACAO = (CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN 'B' ELSE IM.FLG_MOVIMENTACAO END)  AND" & vbCrLf &
                      " OPF.FLG_OPERACAO = IM.FLG_OPERACAO And" & vbCrLf &
                      " OPF.COD_LOJA = IM.COD_LOJA  AND" & vbCrLf &
                      " OPF.FLG_ESTADO = (CASE WHEN FA.UF <> E.UF THEN 'F' ELSE 'D' END) AND" & vbCrLf &
                      " OPF.FLG_CGCPF = (CASE WHEN LEN(ISNULL(FA.CNPJCPF,'')) = 11 THEN 'S' ELSE 'N' END)    " & vbCrLf &
                      " LEFT OUTER JOIN TB_PIS (NOLOCK) P ON   " & vbCrLf &
                      " P.COD_PIS = OPF.COD_PIS And           " & vbCrLf &
                      " P.FLAG_PIS = OPF.FLG_PIS              " & vbCrLf &
                      " LEFT OUTER JOIN TB_COFINS (NOLOCK) CF ON                   " & vbCrLf &
                      " CF.COD_COFINS = OPF.COD_COFINS And    " & vbCrLf &
                      " CF.FLAG_COFINS = OPF.FLG_COFINS                                 " & vbCrLf &
                      " LEFT OUTER JOIN TB_PLANO_CONTABEIS (NOLOCK) PC ON " & vbCrLf &
                      " PC.IDE_CFOP = (SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = NTA.NRO_CFOP) AND " & vbCrLf &
                      " PC.COD_LOJA = IM.COD_LOJA " & vbCrLf &
                      " WHERE " & vbCrLf &
                      " IM.FLG_MOVIMENTACAO IN ('R','N') AND " & vbCrLf &
                      " NTA.COD_LOJA ='" & sCodLoja & "' AND " & vbCrLf &
                      " ISNULL(NTA.NRO_MODELO,'') IN ('06','28','29','66') AND " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO >='" & sDtaInicial & " 00:00:00' AND " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO <='" & sDtaFinal & " 23:59:59' " & vbCrLf
            If sForne <> String.Empty Then
                RegC500 = RegC500 & " AND NTA.COD_RELACIONA NOT IN (" & sForne & ")" & vbCrLf
            End If
            ' The GROUP BY adds the account code to RegC100's list and repeats the CONVERT and
            ' ISNULL expressions that the SELECT uses outside aggregates.
            RegC500 = RegC500 & " GROUP BY " & vbCrLf &
                      " U.COD_UF,  " & vbCrLf &
                      " NTA.NRO_CNPJ, " & vbCrLf &
                      " IM.FLG_OPERACAO, " & vbCrLf &
                      " NTA.NRO_NOTA, " & vbCrLf &
                      " NTA.COD_RELACIONA, " & vbCrLf &
                      " NTA.NRO_MODELO, " & vbCrLf &
                      " NTA.NRO_SERIE, " & vbCrLf &
                      " NTA.NRO_NOTA, " & vbCrLf &
                      " IM.FLG_MOVIMENTACAO, " & vbCrLf &
                      " NTA.KEY_ELETRONICA, " & vbCrLf &
                      " NTA.DTA_HRA_NOTA, " & vbCrLf &
                      " Convert(VARCHAR(10), NTA.DTA_HRA_NOTA, 112), " & vbCrLf &
                      " CONVERT(VARCHAR(10),NTA.DTA_EMISSAO,112)," & vbCrLf &
                      " NTA.VLR_BRUTO," & vbCrLf &
                      " NTA.VLR_NOTA," & vbCrLf &
                      " NTA.VLR_IPI," & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0))," & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_SEGU,0)),   " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)),        " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_BASE,0)),         " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_IPI,0)), " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FCP,0)), " & vbCrLf &
                      " NTA.VLR_ICMS,            " & vbCrLf &
                      " NTA.VLR_DESCONTO, " & vbCrLf &
                      " NTA.VLR_DESCONTO_GERAL, " & vbCrLf &
                      " NTA.VLR_SUBSTITUICAO, " & vbCrLf &
                      " ISNULL(PC.COD_CONTA_ANALITICA,'')" & vbCrLf
        Catch ex As Exception
            Throw New Exception("RegC500 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Item detail for the notes RegC500 covers. sNumNota, when given, is matched against the last
    ''' nine characters of the movement number, and sDtaNota against the exact movement timestamp.
    ''' Each row carries both labels, C501 and C505, with the PIS and COFINS columns side by side.
    ''' sDtInicio gets no time appended, so a date-only value is read as midnight, while sDtFinal
    ''' gets 23:59:59.
    ''' </summary>
    Public Shared Function RegC501(ByVal sNumNota As String, ByVal sDtaNota As String, ByVal sCodLoja As String, ByVal sDtInicio As String, ByVal sDtFinal As String) As String
        Try
            ' CST_ICMS and CFOP are derived exactly as in RegC170, and VL_BC_PIS is the plain net
            ' value. VL_DESC truncates the percentage discount to cents (ROUND with a third
            ' argument of 1), whereas RegC170 rounds it.
            RegC501 = " SELECT                                    " & vbCrLf &
                      " IM.NRO_MOVIMENTACAO, " & vbCrLf &
                      " CASE WHEN LEN(N.NRO_NOTA) > 9 THEN RIGHT(N.NRO_NOTA,9) ELSE N.NRO_NOTA END AS ID_NOTA2,               " & vbCrLf &
                      " CASE WHEN LEN(N.NRO_NOTA) > 9 THEN RIGHT(N.NRO_NOTA,9) ELSE N.NRO_NOTA END AS NUM_DOC2,               " & vbCrLf &
                      "  CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) + ' ' + CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,108) AS DTA_MOVIMENTACAO," & vbCrLf &
                      " 'C501' AS REG_C501,                        " & vbCrLf &
                      " 'C505' AS REG_C505,                        " & vbCrLf &
                      " '' AS NUM_ITEM,                           " & vbCrLf &
                      " '' AS NAT_BC_CRED,                         " & vbCrLf &
                      " IM.COD_PRODUTO AS COD_ITEM,               " & vbCrLf &
                      " IM.DSC_PRODUTO AS DESCR_COMPL,            " & vbCrLf &
                      " SUM(IM.QTD_PEDIDO) AS QTD,                " & vbCrLf &
                      " ISNULL(ISNULL(PB.COD_UNIDADE,IM.COD_UNIDADE),'UN') AS UNID ,                  " & vbCrLf &
                      " SUM(IM.VLR_LIQUIDO) AS VL_ITEM1,           " & vbCrLf &
                      " SUM(IM.QTD_PEDIDO * IM.VLR_ITEM) AS VL_ITEM, " & vbCrLf &
                      " SUM(IM.VLR_DESC_TOTAL) AS VL_DESC1,        " & vbCrLf &
                      " CONVERT(DECIMAL(10,2),ROUND(SUM((ISNULL(IM.VLR_DESC_TOTAL,0) * (IM.QTD_PEDIDO * IM.VLR_ITEM)) / 100),2,1)) AS VL_DESC, " & vbCrLf &
                      " '0' AS IND_MOV,                           " & vbCrLf &
                      " substring(REPLICATE('0',3) + RTrim(CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,'1') = '1' THEN (CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN '500' ELSE '102' END) ELSE (CASE WHEN IM.COD_TRIBUTACAO = 'F' THEN '060' WHEN IM.COD_TRIBUTACAO = 'I' THEN '' ELSE '000' END )  END) ELSE ISNULL(IM.COD_SITUACAO,'') END),len(REPLICATE('0',3) + RTrim(CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,'1') = '1' THEN (CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN '500' ELSE '102' END) ELSE (CASE WHEN IM.COD_TRIBUTACAO = 'F' THEN '060' WHEN IM.COD_TRIBUTACAO = 'I' THEN '' ELSE '000' END )  END) ELSE ISNULL(IM.COD_SITUACAO,'') END)) - 2,3) AS CST_ICMS,              " & vbCrLf &
                      " ISNULL(IM.NRO_CFOP,'') AS CFOP1,                      " & vbCrLf &
                      " (CASE WHEN ISNULL(IM.NRO_CFOP,'') <> '' THEN 	ISNULL(IM.NRO_CFOP,'') ELSE CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN  (CASE WHEN ISNULL(E.UF,'') <> ISNULL(N.UF_NOTA,'') THEN '2403' ELSE '1403' END) ELSE (CASE WHEN ISNULL(E.UF,'') <> ISNULL(N.UF_NOTA,'') THEN '2102' ELSE '1102' END) END END) AS CFOP, " & vbCrLf &
                      " '' AS COD_NAT,                            " & vbCrLf &
                      " '' AS VL_BC_ICMS,                         " & vbCrLf &
                      " IM.PER_TRIBUTACAO  AS ALIQ_ICMS,          " & vbCrLf &
                      " SUM((IM.VLR_LIQUIDO * IM.PER_TRIBUTACAO) / 100) AS VL_ICMS," & vbCrLf &
                      " '' AS VL_BC_ICMS_ST,                      " & vbCrLf &
                      " '' AS ALIQ_ST,                            " & vbCrLf &
                      " '' AS VL_ICMS_ST,                         " & vbCrLf &
                      " '' AS IND_APUR,                           " & vbCrLf &
                      " '' AS CST_IPI,                            " & vbCrLf &
                      " '' AS COD_ENQ,                            " & vbCrLf &
                      " '' AS VL_BC_IPI,                          " & vbCrLf &
                      " '' AS ALIQ_IPI,                           " & vbCrLf &
                      " '' AS VL_IPI,                             " & vbCrLf &
                      " " & " ISNULL(PS.COD_PIS,'04') AS CST_PIS,       " & vbCrLf &
                      " SUM(IM.VLR_LIQUIDO) AS VL_BC_PIS,         " & vbCrLf &
                      " ISNULL(PS.PER_PIS,0) AS ALIQ_PIS,         " & vbCrLf &
                      " '' AS QUANT_BC_PIS,                       " & vbCrLf &
                      " '' AS ALIQ_PIS_QUANT,                     " & vbCrLf &
                      " SUM((IM.VLR_LIQUIDO * ISNULL(PS.PER_PIS,0)) / 100) AS VL_PIS," & vbCrLf &
                      " " & " ISNULL(CF.COD_COFINS,'04') AS CST_COFINS, " & vbCrLf &
                      " SUM(IM.VLR_LIQUIDO) AS VL_BC_COFINS,      " & vbCrLf &
                      " ISNULL(CF.PER_COFINS,0) AS ALIQ_COFINS,   " & vbCrLf &
                      " '' AS QUANT_BC_COFINS,                    " & vbCrLf &
                      " '' AS ALIQ_COFINS_QUANT,                  " & vbCrLf &
                      " SUM((IM.VLR_LIQUIDO * ISNULL(CF.PER_COFINS,0))/ 100) AS VL_COFINS," & vbCrLf &
                      " ISNULL(IM.NRO_CFOP,'') AS COD_CTA1, " & vbCrLf &
                      " ISNULL(PC.COD_CONTA_ANALITICA,'') AS COD_CTA, " & vbCrLf &
                      "	PB.COD_CLASSIFICACAO,                     " & vbCrLf &
                      " CL.DSC_CLASSIFICACAO                       " & vbCrLf &
                      " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM    " & vbCrLf &
                      " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON   " & vbCrLf &
                      "   PB.COD_PRODUTO = IM.COD_PRODUTO         " & vbCrLf &
                      " LEFT OUTER JOIN TB_CLASSIFICACAO CL ON    " & vbCrLf &
                      "  CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO " & vbCrLf
            ' The purchase operation row (type 'B', operation 'E', document length, same or other
            ' state) supplies the fallback CSTs for entry items, as in RegC170.
            RegC501 = RegC501 & " LEFT OUTER JOIN TB_NOTA N ON  " & vbCrLf &
                      " N.NRO_NOTA = IM.NRO_MOVIMENTACAO And " & vbCrLf &
                      " N.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO AND " & vbCrLf &
                      " N.COD_LOJA = IM.COD_LOJA " & vbCrLf &
                      " LEFT OUTER JOIN TB_EMPRESAS E ON " & vbCrLf &
                      " E.COD_LOJA = IM.COD_LOJA " & vbCrLf &
                      " LEFT OUTER JOIN TB_OPERACAO_FISCAL OP ON " & vbCrLf &
                      " OP.COD_CLASSIFICACAO = CL.COD_CLASSIFICACAO And " & vbCrLf &
                      " OP.FLG_TIPO_OPERACAO = 'B' AND " & vbCrLf &
                      " OP.FLG_CGCPF = (CASE WHEN LEN(ISNULL(N.NRO_CNPJ,'')) <= 11 THEN 'N' ELSE 'S' END) AND " & vbCrLf &
                      " OP.FLG_ESTADO = (CASE WHEN ISNULL(N.UF_NOTA,'') = ISNULL(E.UF,'') THEN 'D' ELSE 'F' END) AND " & vbCrLf &
                      " OP.FLG_OPERACAO = 'E' AND " & vbCrLf &
                      " OP.COD_LOJA = N.COD_LOJA " & vbCrLf
            ' The filters repeat RegC500's: receipt or note movements of models
            ' '06','28','29','66' on the store's notes, with cancelled items excluded and a NULL
            ' status kept. Because the WHERE clause tests N columns, items without a matching note
            ' drop out even though the join is outer.
            RegC501 = RegC501 & " LEFT OUTER JOIN TB_PIS PS (NOLOCK) ON " & vbCrLf &
                      " PS.COD_PIS = (CASE WHEN ISNULL(IM.NRO_CFOP,'') IN ('1910','1949') THEN '70' WHEN IM.FLG_OPERACAO = 'E' THEN ISNULL(IM.COD_PIS,ISNULL(OP.COD_PIS,'70')) ELSE ISNULL(IM.COD_PIS,'04') END) AND " & vbCrLf &
                      " PS.FLAG_PIS = IM.FLG_OPERACAO " & vbCrLf &
                      " LEFT OUTER JOIN TB_COFINS CF (NOLOCK) ON " & vbCrLf &
                      " CF.COD_COFINS = (CASE WHEN ISNULL(IM.NRO_CFOP,'') IN ('1910','1949') THEN '70' WHEN IM.FLG_OPERACAO = 'E' THEN ISNULL(IM.COD_COFINS,ISNULL(OP.COD_COFINS,'70')) ELSE ISNULL(IM.COD_COFINS,'04') END) AND " & vbCrLf &
                      " CF.FLAG_COFINS = IM.FLG_OPERACAO " & vbCrLf &
                      " LEFT OUTER JOIN TB_PLANO_CONTABEIS (NOLOCK) PC ON " & vbCrLf &
                      " PC.IDE_CFOP = (SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = N.NRO_CFOP) AND " & vbCrLf &
                      " PC.COD_LOJA = IM.COD_LOJA " & vbCrLf &
                      " WHERE                                              " & vbCrLf &
                      " IM.FLG_MOVIMENTACAO IN ('R','N') AND " & vbCrLf &
                      " N.COD_LOJA ='" & sCodLoja & "' AND                " & vbCrLf &
                      " ISNULL(N.NRO_MODELO,'') IN ('06','28','29','66') AND " & vbCrLf &
                      " ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'C' AND    " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO >='" & sDtInicio & "' AND" & vbCrLf &
                      " IM.DTA_MOVIMENTACAO <='" & sDtFinal & " 23:59:59'" & vbCrLf
            ' Taking RIGHT(...,9) of the movement number lets the nine-character NUM_DOC2 from
            ' RegC500 find a longer number. A number of nine characters or fewer is compared
            ' whole. For example, movement '0000001234567' matches sNumNota '001234567'.
            If sNumNota <> String.Empty Then
                RegC501 = RegC501 & " AND RIGHT(IM.NRO_MOVIMENTACAO,9) ='" & sNumNota & "' " & vbCrLf
            End If
            ' sDtaNota must equal the stored datetime exactly, so it needs the full time. A value
            ' that carries no fraction of a second misses any stored timestamp that has one.
            If sDtaNota <> String.Empty Then
                RegC501 = RegC501 & " AND IM.DTA_MOVIMENTACAO = '" & sDtaNota & "' " & vbCrLf
            End If
            RegC501 = RegC501 & " GROUP BY                                  " & vbCrLf &
                      "  IM.NRO_MOVIMENTACAO, " & vbCrLf &
                      " CASE WHEN LEN(N.NRO_NOTA) > 9 THEN RIGHT(N.NRO_NOTA,9) ELSE N.NRO_NOTA END,               " & vbCrLf &
                      " CASE WHEN LEN(N.NRO_NOTA) > 9 THEN RIGHT(N.NRO_NOTA,9) ELSE N.NRO_NOTA END,               " & vbCrLf &
                      "  CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) + ' ' + CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,108) ," & vbCrLf &
                      "  IM.COD_PRODUTO,                           " & vbCrLf &
                      "  IM.DSC_PRODUTO,                           " & vbCrLf &
                      "  ISNULL(ISNULL(PB.COD_UNIDADE,IM.COD_UNIDADE),'UN'),                           " & vbCrLf &
                      "  substring(REPLICATE('0',3) + RTrim(CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,'1') = '1' THEN (CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN '500' ELSE '102' END) ELSE (CASE WHEN IM.COD_TRIBUTACAO = 'F' THEN '060' WHEN IM.COD_TRIBUTACAO = 'I' THEN '' ELSE '000' END )  END) ELSE ISNULL(IM.COD_SITUACAO,'') END),len(REPLICATE('0',3) + RTrim(CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,'1') = '1' THEN (CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN '500' ELSE '102' END) ELSE (CASE WHEN IM.COD_TRIBUTACAO = 'F' THEN '060' WHEN IM.COD_TRIBUTACAO = 'I' THEN '' ELSE '000' END )  END) ELSE ISNULL(IM.COD_SITUACAO,'') END)) - 2,3), " & vbCrLf &
                      "  ISNULL(IM.NRO_CFOP,''),                              " & vbCrLf &
                      " (CASE WHEN ISNULL(IM.NRO_CFOP,'') <> '' THEN 	ISNULL(IM.NRO_CFOP,'') ELSE CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN  (CASE WHEN ISNULL(E.UF,'') <> ISNULL(N.UF_NOTA,'') THEN '2403' ELSE '1403' END) ELSE (CASE WHEN ISNULL(E.UF,'') <> ISNULL(N.UF_NOTA,'') THEN '2102' ELSE '1102' END) END END), " & vbCrLf &
                      "  IM.PER_TRIBUTACAO,                        " & vbCrLf &
                      "  PS.PER_PIS,                               " & vbCrLf &
                      "  CF.PER_COFINS,                            " & vbCrLf &
                      "  PB.COD_CLASSIFICACAO,                    " & vbCrLf &
                      "  CL.DSC_CLASSIFICACAO,                      " & vbCrLf &
                      "  ISNULL(CF.COD_COFINS,'04'), " & vbCrLf &
                      " ISNULL(PS.COD_PIS,'04'), " & vbCrLf &
                      " ISNULL(PC.COD_CONTA_ANALITICA,'') " & vbCrLf
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Document query for notes of models '21' and '22', built like RegC500 with the same joins,
    ''' charges, discount and PIS/COFINS rules. It reports these models on both receipt and
    ''' outbound-note movements, with the supplier exclusion list applied in the same way.
    ''' </summary>
    Public Shared Function RegD500(ByRef sDtaInicial As String, ByRef sDtaFinal As String, ByRef sCodLoja As String, ByVal sForne As String, Optional bHomol As Boolean = False) As String
        Try
            ' The model-dependent constants test '66' and '06', which never pass this function's
            ' model filter. COD_SUB is therefore always '003' and COD_CONS always '02', while
            ' TIP_LIGACAO and COD_GRUPO_TENSAO are always ''.
            RegD500 = " Select DISTINCT                        " & vbCrLf &
                      " 'D500' AS REG_D500,                    " & vbCrLf &
                      " '0' AS IND_OPER, " & vbCrLf &
                      " '1' AS IND_EMIT, " & vbCrLf &
                      " NTA.DTA_HRA_NOTA,                      " & vbCrLf &
                      " NTA.COD_RELACIONA AS COD_PART,         " & vbCrLf &
                      " NTA.NRO_MODELO AS COD_MOD, " & vbCrLf &
                      " '00'  AS COD_SIT,                      " & vbCrLf &
                      " CASE WHEN NTA.NRO_MODELO = '66' THEN '' ELSE '003' END AS COD_SUB, " & vbCrLf &
                      " CASE WHEN NTA.NRO_MODELO = '66' THEN '' ELSE '02' END AS COD_CONS, " & vbCrLf &
                      " CASE WHEN NTA.NRO_MODELO NOT IN ('66','06') THEN '' ELSE '3' END AS TIP_LIGACAO, " & vbCrLf &
                      " CASE WHEN NTA.NRO_MODELO NOT IN ('66','06') THEN '' ELSE '12' END AS COD_GRUPO_TENSAO, " & vbCrLf &
                      "  '' AS COD_CTA1, " & vbCrLf &
                      "ISNULL(PC.COD_CONTA_ANALITICA,'') AS COD_CTA, " & vbCrLf &
                      "  '' AS COD_INF, " & vbCrLf &
                      " CASE WHEN ISNULL(NTA.NRO_SERIE,'') = '' THEN '000' ELSE ISNULL(NTA.NRO_SERIE,'') END AS SER, " & vbCrLf
            ' ID_NOTA and NUM_DOC both hold the number trimmed to nine characters, whereas RegC500
            ' keeps the full number in these two columns. RegD501 accepts this trimmed value as
            ' sNumNota.
            RegD500 = RegD500 & " CASE WHEN LEN(NTA.NRO_NOTA) > 9 THEN RIGHT(NTA.NRO_NOTA,9) ELSE NTA.NRO_NOTA END AS ID_NOTA,               " & vbCrLf &
                      " CASE WHEN LEN(NTA.NRO_NOTA) > 9 THEN RIGHT(NTA.NRO_NOTA,9) ELSE NTA.NRO_NOTA END AS NUM_DOC,               " & vbCrLf &
                      " IM.FLG_MOVIMENTACAO, " & vbCrLf &
                      " NTA.KEY_ELETRONICA  AS CHV_NFE1,       " & vbCrLf &
                      " CASE WHEN ISNULL(NTA.KEY_ELETRONICA,'') = '' THEN " & vbCrLf &
                      "       RIGHT('00' + ISNULL(U.COD_UF,''), 2) + " & vbCrLf &
                      "       SUBSTRING(REPLACE(CONVERT(VARCHAR,NTA.DTA_HRA_NOTA,112), '-', ''),3, 4) + " & vbCrLf &
                      "       RIGHT('00000000000000' + ISNULL(NTA.NRO_CNPJ,''), 14) + " & vbCrLf &
                      "       RIGHT('00' + ISNULL(NTA.NRO_MODELO,''), 2) + " & vbCrLf &
                      "       RIGHT('000' + CASE WHEN ISNULL(NTA.NRO_SERIE,'') = '' THEN '000' ELSE ISNULL(NTA.NRO_SERIE,'') END, 3) + " & vbCrLf &
                      "       RIGHT('000000000' + RTRIM(LTRIM(NTA.NRO_NOTA)), 9) + " & vbCrLf &
                      "       '1' + " & vbCrLf &
                      "       '00000000' + " & vbCrLf &
                      "       '0' ELSE ISNULL(NTA.KEY_ELETRONICA,'') END CHV_NFE, " & vbCrLf &
                      " CONVERT(VARCHAR(10),NTA.DTA_EMISSAO,112) AS DT_DOC, " & vbCrLf &
                      " CONVERT(VARCHAR(10),NTA.DTA_HRA_NOTA,112) AS DT_E_S, " & vbCrLf
            RegD500 = RegD500 & " ISNULL(NTA.VLR_NOTA - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)) - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FCP,0)) - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0)),SUM(ISNULL(IM.VLR_LIQUIDO,0))) AS VL_DOC1, " & vbCrLf &
                      " ISNULL(NTA.VLR_NOTA - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)) - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0)) - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FCP,0)),SUM(ISNULL(IM.VLR_LIQUIDO,0) + ISNULL(IM.VLR_IPI,0))) AS VL_DOC, " & vbCrLf
            RegD500 = RegD500 & " '0' AS  IND_PGTO,                      " & vbCrLf &
                      " ISNULL((NTA.VLR_DESCONTO + NTA.VLR_DESCONTO_GERAL),CONVERT(DECIMAL(10,2),ROUND(SUM((ISNULL(IM.VLR_DESC_TOTAL,0) * (IM.QTD_PEDIDO * IM.VLR_ITEM)) / 100),2,1))) AS VL_DESC, " & vbCrLf &
                      " '00' AS VL_ABAT_NT, " & vbCrLf &
                      " ISNULL(NTA.VLR_NOTA,SUM(ISNULL(IM.VLR_LIQUIDO,0))) AS VL_MERC1, " & vbCrLf &
                      " SUM(IM.QTD_PEDIDO * IM.VLR_ITEM) AS VL_MERC," & vbCrLf &
                      " '9' AS IND_FRT,                        " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0)) AS VL_FRT,  " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_SEGU,0)) AS VL_SEG,   " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)) AS VL_OUT_DA,        " & vbCrLf &
                      " SUM(CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' OR  ISNULL(IM.PER_TRIBUTACAO,0) = 0 THEN 0 ELSE ISNULL(IM.VLR_LIQUIDO,0) END) AS VL_BC_ICMS, " & vbCrLf
            ' When the note's VLR_ICMS is NULL, VL_ICMS falls back to the summed net value of 'T'
            ' items without applying any rate, so a 200.00 item contributes 200.00. VL_ICMS2 shows
            ' the rated figure: 24.00 under '051' or 36.00 at rate 18.
            RegD500 = RegD500 & " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_ICMS,SUM(CASE WHEN IM.COD_TRIBUTACAO = 'T' THEN IM.VLR_LIQUIDO ELSE 0 END))) AS VL_ICMS,            " & vbCrLf &
                      " SUM(CASE WHEN IM.COD_TRIBUTACAO = 'T' THEN CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '051' THEN (IM.VLR_LIQUIDO * 12 / 100) ELSE (IM.VLR_LIQUIDO * ISNULL(IM.PER_TRIBUTACAO,0)) / 100 END END) AS VL_ICMS2,            " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),SUM(ISNULL(IM.VLR_SUBSTITUICAO,0))) AS VL_BC_ICMS_ST1, " & vbCrLf &
                      " 0 as VL_BC_ICMS_ST, " & vbCrLf
            RegD500 = RegD500 & " '0'  AS VL_ICMS_ST,                    " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_IPI,0))   AS VL_IPI,  " & vbCrLf &
                      " SUM(CONVERT(DECIMAL(12,2),ISNULL((IM.VLR_LIQUIDO * P.PER_PIS) /100,0))) AS VL_PIS, " & vbCrLf &
                      " SUM(CONVERT(DECIMAL(12,2),ISNULL((IM.VLR_LIQUIDO * CF.PER_COFINS /100),0))) AS VL_COFINS, " & vbCrLf &
                      " '0' AS VL_PIS_ST,                      " & vbCrLf &
                      " '0' AS VL_COFINS_ST                    " & vbCrLf &
                      " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM  " & vbCrLf &
                      " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON " & vbCrLf &
                      " PB.COD_PRODUTO = IM.COD_PRODUTO       " & vbCrLf &
                      " LEFT OUTER JOIN TB_CLASSIFICACAO CL ON" & vbCrLf &
                      " CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO               " & vbCrLf &
                      " LEFT OUTER JOIN TB_NOTA(NOLOCK) NTA ON " & vbCrLf &
                      " NTA.COD_LOJA = IM.COD_LOJA And        " & vbCrLf &
                      " NTA.NRO_NOTA = IM.NRO_MOVIMENTACAO And" & vbCrLf &
                      " NTA.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO" & vbCrLf &
                      " LEFT OUTER JOIN TB_EMPRESAS E ON" & vbCrLf &
                      " E.COD_LOJA = IM.COD_LOJA" & vbCrLf &
                      " LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) FA ON               " & vbCrLf &
                      " FA.COD_FABRICANTE = NTA.COD_RELACIONA                " & vbCrLf &
                      " LEFT OUTER JOIN TB_UF U ON             " & vbCrLf &
                      " U.UF = NTA.UF_NOTA " & vbCrLf &
                      " LEFT OUTER JOIN TB_OPERACAO_FISCAL OPF ON                  " & vbCrLf &
                      " OPF.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO And          " & vbCrLf &
                      " OPF.FLG_TIPO_OPERACAO = (CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN 'B' ELSE IM.FLG_MOVIMENTACAO END)  AND" & vbCrLf &
                      " OPF.FLG_OPERACAO = IM.FLG_OPERACAO And" & vbCrLf &
                      " OPF.COD_LOJA = IM.COD_LOJA  AND" & vbCrLf &
                      " OPF.FLG_ESTADO = (CASE WHEN FA.UF <> E.UF THEN 'F' ELSE 'D' END) AND" & vbCrLf &
                      " OPF.FLG_CGCPF = (CASE WHEN LEN(ISNULL(FA.CNPJCPF,'')) = 11 THEN 'S' ELSE 'N' END)    " & vbCrLf &
                      " LEFT OUTER JOIN TB_PIS (NOLOCK) P ON   " & vbCrLf &
                      " P.COD_PIS = OPF.COD_PIS And           " & vbCrLf &
                      " P.FLAG_PIS = OPF.FLG_PIS              " & vbCrLf &
                      " LEFT OUTER JOIN TB_COFINS (NOLOCK) CF ON                   " & vbCrLf &
                      " CF.COD_COFINS = OPF.COD_COFINS And    " & vbCrLf &
                      " CF.FLAG_COFINS = OPF.FLG_COFINS                                 " & vbCrLf &
                      " LEFT OUTER JOIN TB_PLANO_CONTABEIS (NOLOCK) PC ON " & vbCrLf &
                      " PC.IDE_CFOP = (SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = NTA.NRO_CFOP) AND " & vbCrLf &
                      " PC.COD_LOJA = IM.COD_LOJA " & vbCrLf &
                      " WHERE " & vbCrLf &
                      " IM.FLG_MOVIMENTACAO IN ('R','N') AND " & vbCrLf &
                      " NTA.COD_LOJA ='" & sCodLoja & "' AND " & vbCrLf &
                      " ISNULL(NTA.NRO_MODELO,'') IN ('21','22') AND " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO >='" & sDtaInicial & " 00:00:00' AND " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO <='" & sDtaFinal & " 23:59:59' " & vbCrLf
            If sForne <> String.Empty Then
                RegD500 = RegD500 & " AND NTA.COD_RELACIONA NOT IN (" & sForne & ")" & vbCrLf
            End If
            RegD500 = RegD500 & " GROUP BY " & vbCrLf &
                      " U.COD_UF,  " & vbCrLf &
                      " NTA.NRO_CNPJ, " & vbCrLf &
                      " IM.FLG_OPERACAO, " & vbCrLf &
                      " NTA.NRO_NOTA, " & vbCrLf &
                      " NTA.COD_RELACIONA, " & vbCrLf &
                      " NTA.NRO_MODELO, " & vbCrLf &
                      " NTA.NRO_SERIE, " & vbCrLf &
                      " NTA.NRO_NOTA, " & vbCrLf &
                      " IM.FLG_MOVIMENTACAO, " & vbCrLf &
                      " NTA.KEY_ELETRONICA, " & vbCrLf &
                      " NTA.DTA_HRA_NOTA, " & vbCrLf &
                      " Convert(VARCHAR(10), NTA.DTA_HRA_NOTA, 112), " & vbCrLf &
                      " CONVERT(VARCHAR(10),NTA.DTA_EMISSAO,112)," & vbCrLf &
                      " NTA.VLR_BRUTO," & vbCrLf &
                      " NTA.VLR_NOTA," & vbCrLf &
                      " NTA.VLR_IPI," & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0))," & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_SEGU,0)),   " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)),        " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_BASE,0)),         " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_IPI,0)), " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FCP,0)), " & vbCrLf &
                      " NTA.VLR_ICMS,            " & vbCrLf &
                      " NTA.VLR_DESCONTO, " & vbCrLf &
                      " NTA.VLR_DESCONTO_GERAL, " & vbCrLf &
                      " NTA.VLR_SUBSTITUICAO, " & vbCrLf &
                      " ISNULL(PC.COD_CONTA_ANALITICA,'') " & vbCrLf
        Catch ex As Exception
            Throw New Exception("RegD500 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Item detail for RegD500's models '21' and '22', with the same optional note-number and
    ''' timestamp filters as RegC501. Here the store is tested on the item rather than the note, and
    ''' no movement-type filter applies. ISNULL(N.NRO_MODELO,'') IN ('21','22') still removes items
    ''' that have no note.
    ''' </summary>
    Public Shared Function RegD501(ByVal sNumNota As String, ByVal sDtaNota As String, ByVal sCodLoja As String, ByVal sDtInicio As String, ByVal sDtFinal As String) As String
        Try
            ' The row layout matches RegC501, with the labels D501 and D505, the three-character
            ' CST_ICMS and the CFOP fallback based on note and company states.
            RegD501 = " SELECT                                    " & vbCrLf &
                      " IM.NRO_MOVIMENTACAO, " & vbCrLf &
                      " " & " CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) + ' ' + CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,108) AS DTA_MOVIMENTACAO," & vbCrLf &
                      " 'D501' AS REG_D501,                        " & vbCrLf &
                      " 'D505' AS REG_D505,                        " & vbCrLf &
                      " '' AS NUM_ITEM,                           " & vbCrLf &
                      " '' AS NAT_BC_CRED,                         " & vbCrLf &
                      " IM.COD_PRODUTO AS COD_ITEM,               " & vbCrLf &
                      " IM.DSC_PRODUTO AS DESCR_COMPL,            " & vbCrLf &
                      " SUM(IM.QTD_PEDIDO) AS QTD,                " & vbCrLf &
                      " ISNULL(ISNULL(PB.COD_UNIDADE,IM.COD_UNIDADE),'UN') AS UNID ,                  " & vbCrLf &
                      " SUM(IM.VLR_LIQUIDO) AS VL_ITEM1,           " & vbCrLf &
                      " SUM(IM.QTD_PEDIDO * IM.VLR_ITEM) AS VL_ITEM, " & vbCrLf &
                      " SUM(IM.VLR_DESC_TOTAL) AS VL_DESC1,        " & vbCrLf &
                      " CONVERT(DECIMAL(10,2),ROUND(SUM((ISNULL(IM.VLR_DESC_TOTAL,0) * (IM.QTD_PEDIDO * IM.VLR_ITEM)) / 100),2,1)) AS VL_DESC, " & vbCrLf &
                      " '0' AS IND_MOV,                           " & vbCrLf &
                      " substring(REPLICATE('0',3) + RTrim(CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,'1') = '1' THEN (CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN '500' ELSE '102' END) ELSE (CASE WHEN IM.COD_TRIBUTACAO = 'F' THEN '060' WHEN IM.COD_TRIBUTACAO = 'I' THEN '' ELSE '000' END )  END) ELSE ISNULL(IM.COD_SITUACAO,'') END),len(REPLICATE('0',3) + RTrim(CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,'1') = '1' THEN (CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN '500' ELSE '102' END) ELSE (CASE WHEN IM.COD_TRIBUTACAO = 'F' THEN '060' WHEN IM.COD_TRIBUTACAO = 'I' THEN '' ELSE '000' END )  END) ELSE ISNULL(IM.COD_SITUACAO,'') END)) - 2,3) AS CST_ICMS,              " & vbCrLf &
                      " ISNULL(IM.NRO_CFOP,'') AS CFOP1,                      " & vbCrLf &
                      " (CASE WHEN ISNULL(IM.NRO_CFOP,'') <> '' THEN 	ISNULL(IM.NRO_CFOP,'') ELSE CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN  (CASE WHEN ISNULL(E.UF,'') <> ISNULL(N.UF_NOTA,'') THEN '2403' ELSE '1403' END) ELSE (CASE WHEN ISNULL(E.UF,'') <> ISNULL(N.UF_NOTA,'') THEN '2102' ELSE '1102' END) END END) AS CFOP, " & vbCrLf &
                      " '' AS COD_NAT,                            " & vbCrLf &
                      " '' AS VL_BC_ICMS,                         " & vbCrLf &
                      " IM.PER_TRIBUTACAO  AS ALIQ_ICMS,          " & vbCrLf &
                      " SUM((IM.VLR_LIQUIDO * IM.PER_TRIBUTACAO) / 100) AS VL_ICMS," & vbCrLf &
                      " '' AS VL_BC_ICMS_ST,                      " & vbCrLf &
                      " '' AS ALIQ_ST,                            " & vbCrLf &
                      " '' AS VL_ICMS_ST,                         " & vbCrLf &
                      " '' AS IND_APUR,                           " & vbCrLf &
                      " '' AS CST_IPI,                            " & vbCrLf &
                      " '' AS COD_ENQ,                            " & vbCrLf &
                      " '' AS VL_BC_IPI,                          " & vbCrLf &
                      " '' AS ALIQ_IPI,                           " & vbCrLf &
                      " '' AS VL_IPI,                             " & vbCrLf &
                      " " & " ISNULL(PS.COD_PIS,'04') AS CST_PIS,       " & vbCrLf &
                      " SUM(IM.VLR_LIQUIDO) AS VL_BC_PIS,         " & vbCrLf &
                      " ISNULL(PS.PER_PIS,0) AS ALIQ_PIS,         " & vbCrLf &
                      " '' AS QUANT_BC_PIS,                       " & vbCrLf &
                      " '' AS ALIQ_PIS_QUANT,                     " & vbCrLf &
                      " SUM((IM.VLR_LIQUIDO * ISNULL(PS.PER_PIS,0)) / 100) AS VL_PIS," & vbCrLf &
                      " " & " ISNULL(CF.COD_COFINS,'04') AS CST_COFINS, " & vbCrLf &
                      " SUM(IM.VLR_LIQUIDO) AS VL_BC_COFINS,      " & vbCrLf &
                      " ISNULL(CF.PER_COFINS,0) AS ALIQ_COFINS,   " & vbCrLf &
                      " '' AS QUANT_BC_COFINS,                    " & vbCrLf &
                      " '' AS ALIQ_COFINS_QUANT,                  " & vbCrLf &
                      " SUM((IM.VLR_LIQUIDO * ISNULL(CF.PER_COFINS,0))/ 100) AS VL_COFINS," & vbCrLf &
                      " ISNULL(IM.NRO_CFOP,'') AS COD_CTA1, " & vbCrLf &
                      " ISNULL(PC.COD_CONTA_ANALITICA,'') AS COD_CTA," & vbCrLf &
                      "	PB.COD_CLASSIFICACAO,                     " & vbCrLf &
                      " CL.DSC_CLASSIFICACAO                       " & vbCrLf &
                      " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM    " & vbCrLf &
                      " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON   " & vbCrLf &
                      "   PB.COD_PRODUTO = IM.COD_PRODUTO         " & vbCrLf &
                      " LEFT OUTER JOIN TB_CLASSIFICACAO CL ON    " & vbCrLf &
                      "  CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO " & vbCrLf
            ' The note join is the same exact store, number and timestamp match as in the other
            ' detail queries. N.UF_NOTA feeds the CFOP fallback and N.NRO_CFOP the account lookup.
            RegD501 = RegD501 & " LEFT OUTER JOIN TB_NOTA N ON  " & vbCrLf &
                      " N.NRO_NOTA = IM.NRO_MOVIMENTACAO And " & vbCrLf &
                      " N.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO AND " & vbCrLf &
                      " N.COD_LOJA = IM.COD_LOJA " & vbCrLf &
                      " LEFT OUTER JOIN TB_EMPRESAS E ON " & vbCrLf &
                      " E.COD_LOJA = IM.COD_LOJA " & vbCrLf &
                      " LEFT OUTER JOIN TB_OPERACAO_FISCAL OP ON " & vbCrLf &
                      " OP.COD_CLASSIFICACAO = CL.COD_CLASSIFICACAO And " & vbCrLf &
                      " OP.FLG_TIPO_OPERACAO = 'B' AND " & vbCrLf &
                      " OP.FLG_CGCPF = (CASE WHEN LEN(ISNULL(N.NRO_CNPJ,'')) <= 11 THEN 'N' ELSE 'S' END) AND " & vbCrLf &
                      " OP.FLG_ESTADO = (CASE WHEN ISNULL(N.UF_NOTA,'') = ISNULL(E.UF,'') THEN 'D' ELSE 'F' END) AND " & vbCrLf &
                      " OP.FLG_OPERACAO = 'E' AND " & vbCrLf &
                      " OP.COD_LOJA = N.COD_LOJA " & vbCrLf
            RegD501 = RegD501 & " LEFT OUTER JOIN TB_PIS PS (NOLOCK) ON " & vbCrLf &
                      " PS.COD_PIS = (CASE WHEN ISNULL(IM.NRO_CFOP,'') IN ('1910','1949') THEN '70' WHEN IM.FLG_OPERACAO = 'E' THEN ISNULL(IM.COD_PIS,ISNULL(OP.COD_PIS,'70')) ELSE ISNULL(IM.COD_PIS,'04') END) AND " & vbCrLf &
                      " PS.FLAG_PIS = IM.FLG_OPERACAO " & vbCrLf &
                      " LEFT OUTER JOIN TB_COFINS CF (NOLOCK) ON " & vbCrLf &
                      " CF.COD_COFINS = (CASE WHEN ISNULL(IM.NRO_CFOP,'') IN ('1910','1949') THEN '70' WHEN IM.FLG_OPERACAO = 'E' THEN ISNULL(IM.COD_COFINS,ISNULL(OP.COD_COFINS,'70')) ELSE ISNULL(IM.COD_COFINS,'04') END) AND " & vbCrLf &
                      " CF.FLAG_COFINS = IM.FLG_OPERACAO " & vbCrLf &
                      " LEFT OUTER JOIN TB_PLANO_CONTABEIS (NOLOCK) PC ON " & vbCrLf &
                      " PC.IDE_CFOP = (SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = N.NRO_CFOP) AND " & vbCrLf &
                      " PC.COD_LOJA = IM.COD_LOJA " & vbCrLf &
                      " WHERE                                              " & vbCrLf &
                      " IM.COD_LOJA ='" & sCodLoja & "' AND                " & vbCrLf &
                      " ISNULL(N.NRO_MODELO,'') IN ('21','22') AND " & vbCrLf &
                      " ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'C' AND    " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO >='" & sDtInicio & "' AND" & vbCrLf &
                      " IM.DTA_MOVIMENTACAO <='" & sDtFinal & " 23:59:59'" & vbCrLf
            ' This is the same nine-character note-number match as in RegC501, so a NUM_DOC value
            ' from RegD500 can be passed as sNumNota.
            If sNumNota <> String.Empty Then
                RegD501 = RegD501 & " AND RIGHT(IM.NRO_MOVIMENTACAO,9) ='" & sNumNota & "' " & vbCrLf
            End If
            If sDtaNota <> String.Empty Then
                RegD501 = RegD501 & " AND IM.DTA_MOVIMENTACAO = '" & sDtaNota & "' " & vbCrLf
            End If
            RegD501 = RegD501 & " GROUP BY                                  " & vbCrLf &
                      "  IM.NRO_MOVIMENTACAO, " & vbCrLf &
                      "  CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) + ' ' + CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,108) ," & vbCrLf &
                      "  IM.COD_PRODUTO,                           " & vbCrLf &
                      "  IM.DSC_PRODUTO,                           " & vbCrLf &
                      "  ISNULL(ISNULL(PB.COD_UNIDADE,IM.COD_UNIDADE),'UN'),                           " & vbCrLf &
                      "  substring(REPLICATE('0',3) + RTrim(CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,'1') = '1' THEN (CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN '500' ELSE '102' END) ELSE (CASE WHEN IM.COD_TRIBUTACAO = 'F' THEN '060' WHEN IM.COD_TRIBUTACAO = 'I' THEN '' ELSE '000' END )  END) ELSE ISNULL(IM.COD_SITUACAO,'') END),len(REPLICATE('0',3) + RTrim(CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,'1') = '1' THEN (CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN '500' ELSE '102' END) ELSE (CASE WHEN IM.COD_TRIBUTACAO = 'F' THEN '060' WHEN IM.COD_TRIBUTACAO = 'I' THEN '' ELSE '000' END )  END) ELSE ISNULL(IM.COD_SITUACAO,'') END)) - 2,3), " & vbCrLf &
                      "  ISNULL(IM.NRO_CFOP,''),                              " & vbCrLf &
                      " (CASE WHEN ISNULL(IM.NRO_CFOP,'') <> '' THEN 	ISNULL(IM.NRO_CFOP,'') ELSE CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN  (CASE WHEN ISNULL(E.UF,'') <> ISNULL(N.UF_NOTA,'') THEN '2403' ELSE '1403' END) ELSE (CASE WHEN ISNULL(E.UF,'') <> ISNULL(N.UF_NOTA,'') THEN '2102' ELSE '1102' END) END END), " & vbCrLf &
                      "  IM.PER_TRIBUTACAO,                        " & vbCrLf &
                      "  PS.PER_PIS,                               " & vbCrLf &
                      "  CF.PER_COFINS,                            " & vbCrLf &
                      "  PB.COD_CLASSIFICACAO,                    " & vbCrLf &
                      "  CL.DSC_CLASSIFICACAO,                      " & vbCrLf &
                      "  ISNULL(CF.COD_COFINS,'04'), " & vbCrLf &
                      " ISNULL(PS.COD_PIS,'04'), " & vbCrLf &
                      " ISNULL(PC.COD_CONTA_ANALITICA,'') " & vbCrLf
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Totals sales revenue ('V') in the period by PIS CST, CFOP and account, for items whose CST
    ''' is '04','06','07' or '09', a NULL CST counting as '04'. Items with status 'C' or 'D' are
    ''' excluded, and because NOT IN has no ISNULL, items with a NULL status drop out too. Only 'V'
    ''' rows reach the CST CASE, so its output is the item's code or '04'.
    ''' </summary>
    Public Shared Function RegM400(ByRef sDtaInicial As String, ByRef sDtaFinal As String, ByRef sCodLoja As String) As String
        Try
            RegM400 = " SELECT                                             " & vbCrLf &
                      " 'M400' AS REG_M400,                                " & vbCrLf &
                      " (CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN ISNULL(IM.COD_PIS,'70') ELSE ISNULL(IM.COD_PIS,'04') END) AS COD_PIS,                " & vbCrLf &
                      " SUM(IM.VLR_LIQUIDO)AS VL_TOT_REC,                  " & vbCrLf &
                      " ISNULL(PC.COD_CONTA_ANALITICA,'') AS COD_CTA, " & vbCrLf &
                      " ISNULL(IM.NRO_CFOP,'') AS COD_CTA1,                 " & vbCrLf &
                      " '' AS DESC_COMPL                                   " & vbCrLf &
                      " FROM TB_ITENS_MOVIMENTACAO IM                      " & vbCrLf &
                      " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON            " & vbCrLf &
                      "  PB.COD_PRODUTO = IM.COD_PRODUTO                   " & vbCrLf &
                      " LEFT OUTER JOIN TB_CLASSIFICACAO CL ON             " & vbCrLf &
                      "  CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO       " & vbCrLf
            ' Grouping by CFOP and account can split one CST into several rows. VL_TOT_REC is the
            ' plain sum of net values.
            RegM400 = RegM400 & "LEFT OUTER JOIN TB_PIS (NOLOCK) PS ON               " & vbCrLf &
                      "  PS.COD_PIS = (CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN ISNULL(IM.COD_PIS,'70') ELSE ISNULL(IM.COD_PIS,'04') END) And                      " & vbCrLf &
                      "  PS.FLAG_PIS = IM.FLG_COFINS                      " & vbCrLf &
                      " LEFT OUTER JOIN TB_PLANO_CONTABEIS (NOLOCK) PC ON " & vbCrLf &
                      " PC.IDE_CFOP = (SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = IM.NRO_CFOP) AND " & vbCrLf &
                      " PC.COD_LOJA = IM.COD_LOJA " & vbCrLf &
                      " WHERE                                              " & vbCrLf &
                      " IM.COD_LOJA ='" & sCodLoja & "' AND                " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO >='" & sDtaInicial & " 00:00:00' AND" & vbCrLf &
                      " IM.DTA_MOVIMENTACAO <='" & sDtaFinal & " 23:59:59' AND " & vbCrLf &
                      " IM.FLG_MOVIMENTACAO IN ('V') AND                   " & vbCrLf &
                      " IM.STS_ITEM_MOVIMENTACAO NOT IN ('C','D') AND      " & vbCrLf &
                      " ISNULL(IM.COD_PIS,'04') IN ('04','06','07','09') 	" & vbCrLf &
                      " GROUP BY                                           " & vbCrLf &
                      " (CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN ISNULL(IM.COD_PIS,'70') ELSE ISNULL(IM.COD_PIS,'04') END), " & vbCrLf &
                      " ISNULL(IM.NRO_CFOP,''),    " & vbCrLf &
                      " ISNULL(PC.COD_CONTA_ANALITICA,'') " & vbCrLf
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Details the revenue of one PIS CST by CFOP and account, with NAT_REC fixed at '002'. sCodPis
    ''' is compared with IM.COD_PIS directly, without the '04' default that RegM400 applies. Passing
    ''' '04' therefore does not pick up items whose code is NULL, although RegM400 counted them
    ''' under '04'.
    ''' </summary>
    Public Shared Function RegM410(ByRef sDtaInicial As String, ByRef sDtaFinal As String, ByRef sCodLoja As String, ByRef sCodPis As String) As String
        Try
            ' VL_REC sums net values only; substitution, freight and other charges are not added.
            RegM410 = " SELECT                                       " & vbCrLf &
                      " 'M410' AS REG_M410,                          " & vbCrLf &
                      " '002' AS NAT_REC,                            " & vbCrLf &
                      " SUM(IM.VLR_LIQUIDO) AS VL_REC,               " & vbCrLf &
                      " ISNULL(PC.COD_CONTA_ANALITICA,'') AS COD_CTA, " & vbCrLf &
                      " ISNULL(IM.NRO_CFOP,'') AS COD_CTA1,                               " & vbCrLf &
                      " '' AS DESC_COMPL                             " & vbCrLf &
                      "FROM TB_ITENS_MOVIMENTACAO IM                 " & vbCrLf &
                      "LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON       " & vbCrLf &
                      " PB.COD_PRODUTO = IM.COD_PRODUTO              " & vbCrLf &
                      "LEFT OUTER JOIN TB_CLASSIFICACAO CL ON        " & vbCrLf &
                      " CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO  " & vbCrLf
            ' The status filter drops NULL-status items as in RegM400. The grouping omits the CST
            ' because the WHERE clause fixes it to sCodPis.
            RegM410 = RegM410 & "LEFT OUTER JOIN TB_PIS (NOLOCK) PS ON         " & vbCrLf &
                      " PS.COD_PIS = IM.COD_PIS And                 " & vbCrLf &
                      " PS.FLAG_PIS = IM.FLG_COFINS                 " & vbCrLf &
                      " LEFT OUTER JOIN TB_PLANO_CONTABEIS (NOLOCK) PC ON " & vbCrLf &
                      " PC.IDE_CFOP = (SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = IM.NRO_CFOP) AND " & vbCrLf &
                      " PC.COD_LOJA = IM.COD_LOJA " & vbCrLf &
                      " WHERE                                        " & vbCrLf &
                      " IM.COD_LOJA ='" & sCodLoja & "' AND          " & vbCrLf &
                      " IM.FLG_MOVIMENTACAO IN ('V') AND             " & vbCrLf &
                      " IM.STS_ITEM_MOVIMENTACAO NOT IN ('C','D') AND " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO >='" & sDtaInicial & " 00:00:00' AND" & vbCrLf &
                      " IM.DTA_MOVIMENTACAO <='" & sDtaFinal & " 23:59:59' and" & vbCrLf &
                      " IM.COD_PIS ='" & sCodPis & "'   " & vbCrLf &
                      " GROUP BY                                     " & vbCrLf &
                      " ISNULL(IM.NRO_CFOP,''), " & vbCrLf &
                      " ISNULL(PC.COD_CONTA_ANALITICA,'') " & vbCrLf
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' COFINS counterpart of RegM400: sales items with COFINS CST '04','06','07' or '09' (NULL read
    ''' as '04') and a status that is neither 'C', 'D' nor NULL, summed by CST, CFOP and account.
    ''' </summary>
    Public Shared Function RegM800(ByRef sDtaInicial As String, ByRef sDtaFinal As String, ByRef sCodLoja As String) As String
        Try
            RegM800 = " SELECT                                          " & vbCrLf &
                      " 'M800' AS REG_M800,                                " & vbCrLf &
                      " (CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN ISNULL(IM.COD_COFINS,'70') ELSE ISNULL(IM.COD_COFINS,'04') END) AS COD_COFINS,          " & vbCrLf &
                      " SUM(IM.VLR_LIQUIDO)AS VL_TOT_REC,                  " & vbCrLf &
                      " ISNULL(PC.COD_CONTA_ANALITICA,'') AS COD_CTA, " & vbCrLf &
                      " ISNULL(IM.NRO_CFOP,'') AS COD_CTA1,                                     " & vbCrLf &
                      " '' AS DESC_COMPL                                   " & vbCrLf &
                      " FROM TB_ITENS_MOVIMENTACAO IM                      " & vbCrLf &
                      " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON            " & vbCrLf &
                      "  PB.COD_PRODUTO = IM.COD_PRODUTO                   " & vbCrLf &
                      " LEFT OUTER JOIN TB_CLASSIFICACAO CL ON             " & vbCrLf &
                      "  CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO       " & vbCrLf
            ' As in RegM400, only 'V' rows reach the CASE, so its '70' branch for receipts never
            ' applies and the output CST is the item's code or '04'.
            RegM800 = RegM800 & " LEFT OUTER JOIN TB_COFINS CF ON                    " & vbCrLf &
                      " CF.COD_COFINS = (CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN ISNULL(IM.COD_COFINS,'70') ELSE ISNULL(IM.COD_COFINS,'04') END) And                 " & vbCrLf &
                      " CF.FLAG_COFINS = IM.FLG_COFINS                    " & vbCrLf &
                      " LEFT OUTER JOIN TB_PLANO_CONTABEIS (NOLOCK) PC ON " & vbCrLf &
                      " PC.IDE_CFOP = (SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = IM.NRO_CFOP) AND " & vbCrLf &
                      " PC.COD_LOJA = IM.COD_LOJA " & vbCrLf &
                      " WHERE                                              " & vbCrLf &
                      " IM.COD_LOJA ='" & sCodLoja & "' AND                " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO >='" & sDtaInicial & " 00:00:00' AND" & vbCrLf &
                      " IM.DTA_MOVIMENTACAO <='" & sDtaFinal & " 23:59:59' AND " & vbCrLf &
                      " IM.FLG_MOVIMENTACAO IN ('V') AND                   " & vbCrLf &
                      " IM.STS_ITEM_MOVIMENTACAO NOT IN ('C','D') AND      " & vbCrLf &
                      " ISNULL(IM.COD_COFINS,'04') IN ('04','06','07','09') 	" & vbCrLf &
                      " GROUP BY                                           " & vbCrLf &
                      " (CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN ISNULL(IM.COD_COFINS,'70') ELSE ISNULL(IM.COD_COFINS,'04') END), " & vbCrLf &
                      " ISNULL(IM.NRO_CFOP,''), " & vbCrLf &
                      " ISNULL(PC.COD_CONTA_ANALITICA,'') " & vbCrLf
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Details one COFINS CST by CFOP and account, with NAT_REC '002'. It selects items by the
    ''' fiscal operation's COD_COFINS rather than by the item's own code. The operation is matched
    ''' on classification, movement type ('R' mapped to 'B'), operation flag and store, so an item
    ''' with no matching operation row is excluded whatever its own COFINS code.
    ''' </summary>
    Public Shared Function RegM810(ByRef sDtaInicial As String, ByRef sDtaFinal As String, ByRef sCodLoja As String, ByRef sCodCofins As String) As String
        Try
            RegM810 = " SELECT                                          " & vbCrLf &
                      " 'M810' AS REG_M810,                                " & vbCrLf &
                      " '002' AS NAT_REC,                                  " & vbCrLf &
                      " SUM(IM.VLR_LIQUIDO)AS VL_REC,                      " & vbCrLf &
                      " ISNULL(PC.COD_CONTA_ANALITICA,'') AS COD_CTA, " & vbCrLf &
                      " ISNULL(IM.NRO_CFOP,'') AS COD_CTA1,                                     " & vbCrLf &
                      " '' AS DESC_COMPL                                   " & vbCrLf &
                      " FROM TB_ITENS_MOVIMENTACAO IM                      " & vbCrLf &
                      " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON            " & vbCrLf &
                      "  PB.COD_PRODUTO = IM.COD_PRODUTO                   " & vbCrLf &
                      " LEFT OUTER JOIN TB_CLASSIFICACAO CL ON             " & vbCrLf &
                      "  CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO       " & vbCrLf &
                      "LEFT OUTER JOIN TB_OPERACAO_FISCAL OPF ON           " & vbCrLf &
                      "	 OPF.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO AND  " & vbCrLf &
                      "	 OPF.FLG_TIPO_OPERACAO = (CASE WHEN IM.FLG_MOVIMENTACAO='R' THEN 'B' ELSE IM.FLG_MOVIMENTACAO END) AND" & vbCrLf &
                      "  OPF.FLG_OPERACAO = IM.FLG_OPERACAO And            " & vbCrLf &
                      "  OPF.COD_LOJA = IM.COD_LOJA                        " & vbCrLf &
                      " LEFT OUTER JOIN TB_COFINS CF ON                    " & vbCrLf &
                      "  CF.COD_COFINS = IM.COD_COFINS And                 " & vbCrLf &
                      "  CF.FLAG_COFINS = IM.FLG_COFINS                    " & vbCrLf &
                      " LEFT OUTER JOIN TB_PLANO_CONTABEIS (NOLOCK) PC ON " & vbCrLf &
                      " PC.IDE_CFOP = (SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = IM.NRO_CFOP) AND " & vbCrLf &
                      " PC.COD_LOJA = IM.COD_LOJA " & vbCrLf &
                      " WHERE                                              " & vbCrLf &
                      " IM.COD_LOJA ='" & sCodLoja & "' AND                " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO >='" & sDtaInicial & " 00:00:00' AND" & vbCrLf &
                      " IM.DTA_MOVIMENTACAO <='" & sDtaFinal & " 23:59:59' AND " & vbCrLf &
                      " IM.FLG_MOVIMENTACAO IN ('V') AND                   " & vbCrLf &
                      " IM.STS_ITEM_MOVIMENTACAO NOT IN ('C','D') AND      " & vbCrLf &
                      " OPF.COD_COFINS ='" & sCodCofins & "'              " & vbCrLf &
                      " GROUP BY                                           " & vbCrLf &
                      " ISNULL(IM.NRO_CFOP,''), " & vbCrLf &
                      " ISNULL(PC.COD_CONTA_ANALITICA,'') " & vbCrLf
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function


End Class
