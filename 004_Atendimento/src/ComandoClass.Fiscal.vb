' Builds Transact-SQL command text as strings for SQL Server, and no method here opens a
' connection or executes anything, so a caller runs the returned text elsewhere. Two builders emit
' a single IF NOT EXISTS ... ELSE batch, so one execution either inserts a row or updates the
' existing one: a tax-rate row taken from a DataRow, or a financial title built from loose
' parameters. The other builders emit SELECTs over register movements, fiscal printer records and
' TB_DADOS_SANGRIA settings, and one of them merges sales payments with register movements through
' UNION ALL. Every method is Shared and keeps no state between calls, so they can be called in any
' order. Most wrap the building in Try and return an empty string on any exception, so callers
' need to test for empty text before executing it.
Imports System.Globalization

Partial Public Class ComandoClass

    ''' <summary>
    ''' Reads each of its fourteen columns from oRow by name, so the row must carry all of them. A
    ''' missing column makes the DataRow indexer throw ArgumentException, which the Catch turns into
    ''' an empty string.
    ''' </summary>
    Public Shared Function InsertFiscal(oRow As DataRow) As String
        Dim sSql As String = ""
        Try
            ' DSC_CLASSIFICACAO plus UF is the row key. The existence test here and the UPDATE's
            ' WHERE use the same two values, so they must change together, or the batch could
            ' insert a duplicate or update a different row than the one it tested for.
            sSql += " IF NOT EXISTS(SELECT DSC_CLASSIFICACAO FROM TB_IMPOSTO (NOLOCK) WHERE DSC_CLASSIFICACAO = '" & TextoSql(oRow("DSC_CLASSIFICACAO").ToString) & "' and UF = '" & TextoSql(oRow("UF").ToString) & "') " & vbNewLine
            sSql += " BEGIN " & vbNewLine
            sSql += "    INSERT INTO TB_IMPOSTO( " & vbNewLine
            sSql += "       IDE_EXCECAO, " & vbNewLine
            sSql += "       IDE_TABELA, " & vbNewLine
            sSql += "       PER_NACIONAL, " & vbNewLine
            sSql += "       PER_IMPORTADO, " & vbNewLine
            sSql += "       PER_ESTADUAL, " & vbNewLine
            sSql += "       PER_MUNICIPAL, " & vbNewLine
            sSql += "       DTA_INICIO, " & vbNewLine
            sSql += "       DTA_FINAL, " & vbNewLine
            sSql += "       IDE_VERSAO, " & vbNewLine
            sSql += "       DSC_FONTE, " & vbNewLine
            sSql += "       DSC_IMPOSTO, " & vbNewLine
            sSql += "       UF, " & vbNewLine
            sSql += "       DSC_CHAVE, " & vbNewLine
            sSql += "       DSC_CLASSIFICACAO, " & vbNewLine
            sSql += "       DTA_ULT_ALTERACAO) " & vbNewLine
            sSql += "       VALUES( " & vbNewLine
            ' Numeric fields go in without quotes, so each passes through NumeroSql first. An
            ' empty or non-numeric IDE_EXCECAO makes NumeroSql throw, and the whole method returns
            ' an empty string instead of a half-built statement.
            sSql += "       " & NumeroSql(oRow("IDE_EXCECAO").ToString) & ", " & vbNewLine
            sSql += "       '" & TextoSql(oRow("IDE_TABELA").ToString) & "', " & vbNewLine
            ' A percentage read as "12,5" under a comma-decimal culture becomes "12.5", which both
            ' the invariant-culture check in NumeroSql and the SQL parser read as twelve and a
            ' half. A value with a digit-group separator, such as "1.234,5", becomes "1.234.5",
            ' fails the check and empties the result.
            sSql += "       " & NumeroSql(oRow("PER_NACIONAL").ToString.Replace(",", ".")) & ", " & vbNewLine
            sSql += "       " & NumeroSql(oRow("PER_IMPORTADO").ToString.Replace(",", ".")) & ", " & vbNewLine
            sSql += "       " & NumeroSql(oRow("PER_ESTADUAL").ToString.Replace(",", ".")) & ", " & vbNewLine
            sSql += "       " & NumeroSql(oRow("PER_MUNICIPAL").ToString.Replace(",", ".")) & ", " & vbNewLine
            ' CDate throws on DBNull or on text it cannot read as a date, which also ends in an
            ' empty string. DToST gets False as its second argument in all four date positions, so
            ' the insert and update branches format dates identically.
            sSql += "       '" & Auxiliares.Publicas.objDATA.DToST(CDate(oRow("DTA_INICIO")), False) & "', " & vbNewLine
            sSql += "       '" & Auxiliares.Publicas.objDATA.DToST(CDate(oRow("DTA_FINAL")), False) & "', " & vbNewLine
            sSql += "       '" & TextoSql(oRow("IDE_VERSAO").ToString) & "', " & vbNewLine
            sSql += "       '" & TextoSql(oRow("DSC_FONTE").ToString) & "', " & vbNewLine
            sSql += "       '" & TextoSql(oRow("DSC_IMPOSTO").ToString) & "', " & vbNewLine
            sSql += "       '" & TextoSql(oRow("UF").ToString) & "', " & vbNewLine
            sSql += "       '" & TextoSql(oRow("DSC_CHAVE").ToString) & "', " & vbNewLine
            sSql += "       '" & TextoSql(oRow("DSC_CLASSIFICACAO").ToString) & "', " & vbNewLine
            ' The last-change stamp comes from the database server clock at execution time, not
            ' from the client or from the row.
            sSql += "       GETDATE()) " & vbNewLine
            sSql += " END " & vbNewLine
            sSql += " ELSE " & vbNewLine
            sSql += " BEGIN " & vbNewLine
            ' UF and DSC_CLASSIFICACAO stay out of the SET list because they are the match key.
            ' Every other column is overwritten with the row's values, including all four
            ' percentages, so an update replaces the earlier rates rather than merging with them.
            sSql += "    UPDATE TB_IMPOSTO SET " & vbNewLine
            sSql += "       IDE_EXCECAO = " & NumeroSql(oRow("IDE_EXCECAO").ToString) & ", " & vbNewLine
            sSql += "       IDE_TABELA = '" & TextoSql(oRow("IDE_TABELA").ToString) & "', " & vbNewLine
            sSql += "       PER_NACIONAL = " & NumeroSql(oRow("PER_NACIONAL").ToString.Replace(",", ".")) & ", " & vbNewLine
            sSql += "       PER_IMPORTADO = " & NumeroSql(oRow("PER_IMPORTADO").ToString.Replace(",", ".")) & ", " & vbNewLine
            sSql += "       PER_ESTADUAL = " & NumeroSql(oRow("PER_ESTADUAL").ToString.Replace(",", ".")) & ", " & vbNewLine
            sSql += "       PER_MUNICIPAL = " & NumeroSql(oRow("PER_MUNICIPAL").ToString.Replace(",", ".")) & ", " & vbNewLine
            sSql += "       DTA_INICIO = '" & Auxiliares.Publicas.objDATA.DToST(CDate(oRow("DTA_INICIO")), False) & "', " & vbNewLine
            sSql += "       DTA_FINAL = '" & Auxiliares.Publicas.objDATA.DToST(CDate(oRow("DTA_FINAL")), False) & "', " & vbNewLine
            sSql += "       IDE_VERSAO = '" & TextoSql(oRow("IDE_VERSAO").ToString) & "', " & vbNewLine
            sSql += "       DSC_FONTE = '" & TextoSql(oRow("DSC_FONTE").ToString) & "', " & vbNewLine
            sSql += "       DSC_IMPOSTO = '" & TextoSql(oRow("DSC_IMPOSTO").ToString) & "', " & vbNewLine
            sSql += "       DSC_CHAVE = '" & TextoSql(oRow("DSC_CHAVE").ToString) & "', " & vbNewLine
            sSql += "       DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine
            sSql += "       WHERE " & vbNewLine
            sSql += "          DSC_CLASSIFICACAO = '" & TextoSql(oRow("DSC_CLASSIFICACAO").ToString) & "' AND " & vbNewLine
            sSql += "          UF = '" & TextoSql(oRow("UF").ToString) & "' " & vbNewLine
            sSql += " END " & vbNewLine
            sSql += " " & vbNewLine

        Catch ex As Exception
            ' Any failure while reading or formatting the row discards the partial text, so
            ' callers receive either a complete batch or an empty string.
            sSql = ""
        End Try
        Return sSql
    End Function

    ''' <summary>
    ''' Validates only: the input string is returned unchanged, not re-rendered, so the SQL receives
    ''' exactly the caller's text. NumberStyles.Float accepts a sign, a decimal point, an exponent
    ''' and surrounding spaces but no group separator. So "-3.5" and "1e3" pass, while "" and "3,5"
    ''' throw a FormatException whose message is the rejected text.
    ''' </summary>
    Private Shared Function NumeroSql(sValor As String) As String
        Dim dValor As Double
        If Not Double.TryParse(sValor, NumberStyles.Float, CultureInfo.InvariantCulture, dValor) Then
            Throw New FormatException(sValor)
        End If
        Return sValor
    End Function

    ''' <summary>
    ''' Builds an insert-or-update batch for TB_TITULO_FINANCEIRO. Unlike the other builders it has
    ''' no Try, so an exception from TextoSql reaches the caller instead of yielding an empty
    ''' string. The date parameters are embedded between quotes exactly as given, so their text must
    ''' be in a form the server converts for the target columns.
    ''' </summary>
    Public Shared Function InsertTitulo(sCODRELACIONADO As String, _
      sCODLOJA As String, _
      sDTATITULOFINANCEIRO As String, _
      sDTAPAGAMENTO As String, _
      sNROPARCELA As String, _
      sNROPARCELAATUAL As String, _
      sNROTITULOBANCARIO As String, _
      sFLGTITULOFINANCEIRO As String, _
      sSTSTITULOFINANCEIRO As String, _
      sDTAVENCIMENTO As String, _
      dVLRTITULO As Decimal, _
      dVLRJUROS As Decimal, _
      dVLRDESCONTO As Decimal, _
      sDTAEMISSAO As String, _
      sNRODOCUMENTO As String, _
      sCODPLANOCONTAS As String, _
      sNROCGCPF As String, _
      sFLGCTA As String, _
      sFLGSERVICO As String, _
         sCaixa As String) As String

        ' Every string argument goes through TextoSql before any is embedded. The three Decimal
        ' amounts skip this step and are formatted inside the statement, where the comma
        ' replacement turns a Decimal shown as 10,50 under a comma-decimal culture into 10.50.
        sCODRELACIONADO = TextoSql(sCODRELACIONADO)
        sCODLOJA = TextoSql(sCODLOJA)
        sDTATITULOFINANCEIRO = TextoSql(sDTATITULOFINANCEIRO)
        sDTAPAGAMENTO = TextoSql(sDTAPAGAMENTO)
        sNROPARCELA = TextoSql(sNROPARCELA)
        sNROPARCELAATUAL = TextoSql(sNROPARCELAATUAL)
        sNROTITULOBANCARIO = TextoSql(sNROTITULOBANCARIO)
        sFLGTITULOFINANCEIRO = TextoSql(sFLGTITULOFINANCEIRO)
        sSTSTITULOFINANCEIRO = TextoSql(sSTSTITULOFINANCEIRO)
        sDTAVENCIMENTO = TextoSql(sDTAVENCIMENTO)
        sDTAEMISSAO = TextoSql(sDTAEMISSAO)
        sNRODOCUMENTO = TextoSql(sNRODOCUMENTO)
        sCODPLANOCONTAS = TextoSql(sCODPLANOCONTAS)
        sNROCGCPF = TextoSql(sNROCGCPF)
        sFLGCTA = TextoSql(sFLGCTA)
        sFLGSERVICO = TextoSql(sFLGSERVICO)
        sCaixa = TextoSql(sCaixa)

        ' The same five values (COD_RELACIONADO, DTA_VENCIMENTO, NRO_TITULO_BANCARIO,
        ' FLG_TITULO_FINANCEIRO, FLG_SERVICO) form both the existence test and the UPDATE's WHERE.
        ' On insert, NRO_TITULO_FINANCEIRO is one more than the highest numeric value among that
        ' COD_RELACIONADO's rows flagged 'F' and 'PD', whatever flags the new title carries.
        ' Existing numbers 1, 2 and 7 give 8, and no such rows give ISNULL(NULL,0)+1 = 1.
        ' dVLRTITULO fills both VLR_PAGAMENTO and VLR_TITULO.
        Dim sSql As String = " IF NOT EXISTS (SELECT NRO_TITULO_FINANCEIRO FROM TB_TITULO_FINANCEIRO " & vbNewLine & _
                                             "										    WHERE " & vbNewLine & _
                                             "											 COD_RELACIONADO = '" & sCODRELACIONADO & "' AND " & vbNewLine & _
                                             "											 DTA_VENCIMENTO = '" & sDTAVENCIMENTO & "' AND " & vbNewLine & _
                                             "											 NRO_TITULO_BANCARIO = '" & sNROTITULOBANCARIO & "' AND " & vbNewLine & _
                                             "											 FLG_TITULO_FINANCEIRO = '" & sFLGTITULOFINANCEIRO & "' AND " & vbNewLine & _
                                             "											 FLG_SERVICO = '" & sFLGSERVICO & "')" & vbNewLine & _
                                             " BEGIN" & vbNewLine & _
                                             "		INSERT INTO TB_TITULO_FINANCEIRO(" & vbNewLine & _
                                             "		NRO_TITULO_FINANCEIRO," & vbNewLine & _
                                             "		COD_RELACIONADO," & vbNewLine & _
                                             "		COD_LOJA," & vbNewLine & _
                                             "		DTA_TITULO_FINANCEIRO," & vbNewLine & _
                                                 "     DTA_PAGAMENTO, " & vbNewLine & _
                                             "		NRO_PARCELA," & vbNewLine & _
                                             "		NRO_PARCELA_ATUAL," & vbNewLine & _
                                             "		NRO_TITULO_BANCARIO," & vbNewLine & _
                                             "		FLG_TITULO_FINANCEIRO," & vbNewLine & _
                                             "		STS_TITULO_FINANCEIRO," & vbNewLine & _
                                             "		DTA_VENCIMENTO," & vbNewLine & _
                                                 "     VLR_PAGAMENTO, " & vbNewLine & _
                                             "		VLR_TITULO," & vbNewLine & _
                                             "		VLR_JUROS," & vbNewLine & _
                                             "		VLR_DESCONTO," & vbNewLine & _
                                             "		DTA_EMISSAO," & vbNewLine & _
                                             "		NRO_DOCUMENTO," & vbNewLine & _
                                             "		COD_PLANO_CONTAS," & vbNewLine & _
                                             "		NRO_CGCPF," & vbNewLine & _
                                             "		FLG_CTA," & vbNewLine & _
                                             "		FLG_SERVICO, " & vbNewLine & _
                                                 "     COD_CAIXA)" & vbNewLine & _
                                             "		VALUES(" & vbNewLine & _
                                             "		(SELECT ISNULL(MAX(NRO_TITULO_FINANCEIRO),0) + 1 FROM TB_TITULO_FINANCEIRO " & vbNewLine & _
                                             "														 WHERE " & vbNewLine & _
                                             "														 COD_RELACIONADO= '" & sCODRELACIONADO & "' AND " & vbNewLine & _
                                             "														 FLG_TITULO_FINANCEIRO = 'F' AND " & vbNewLine & _
                                             "														 FLG_SERVICO = 'PD' AND " & vbNewLine & _
                                             "														 ISNUMERIC(NRO_TITULO_FINANCEIRO) = 1)," & vbNewLine & _
                                             "		'" & sCODRELACIONADO & "'," & vbNewLine & _
                                             "		'" & sCODLOJA & "'," & vbNewLine & _
                                             "		'" & sDTATITULOFINANCEIRO & "'," & vbNewLine & _
                                                 "     '" & sDTAPAGAMENTO & "', " & vbNewLine & _
                                             "		'" & sNROPARCELA & "'," & vbNewLine & _
                                             "		'" & sNROPARCELAATUAL & "'," & vbNewLine & _
                                             "		'" & sNROTITULOBANCARIO & "'," & vbNewLine & _
                                             "		'" & sFLGTITULOFINANCEIRO & "'," & vbNewLine & _
                                             "		'" & sSTSTITULOFINANCEIRO & "'," & vbNewLine & _
                                             "		'" & sDTAVENCIMENTO & "'," & vbNewLine & _
                                             "		'" & dVLRTITULO.ToString.Replace(",", ".") & "'," & vbNewLine & _
                                             "		'" & dVLRTITULO.ToString.Replace(",", ".") & "'," & vbNewLine & _
                                             "		'" & dVLRJUROS.ToString.Replace(",", ".") & "'," & vbNewLine & _
                                             "		'" & dVLRDESCONTO.ToString.Replace(",", ".") & "'," & vbNewLine & _
                                             "		'" & sDTAEMISSAO & "'," & vbNewLine & _
                                             "		'" & sNRODOCUMENTO & "'," & vbNewLine & _
                                             "		'" & sCODPLANOCONTAS & "'," & vbNewLine & _
                                             "		'" & sNROCGCPF & "'," & vbNewLine & _
                                             "		'" & sFLGCTA & "'," & vbNewLine & _
                                             "		'" & sFLGSERVICO & "', " & vbNewLine & _
                                                 "     '" & sCaixa & "')" & vbNewLine & _
                                             " END" & vbNewLine & _
                                             " ELSE" & vbNewLine & _
                                             " BEGIN" & vbNewLine & _
                                             "		UPDATE TB_TITULO_FINANCEIRO SET" & vbNewLine & _
                                             "		STS_TITULO_FINANCEIRO = 'Q'," & vbNewLine & _
                                             "		DSC_OBSERVACAO = DSC_OBSERVACAO + ' Quitado No CX " & sCaixa & " Na Loja " & sCODLOJA & "'," & vbNewLine & _
                                             "		DTA_PAGAMENTO = '" & sDTAPAGAMENTO & "', " & vbNewLine & _
                                                 "     VLR_PAGAMENTO = " & dVLRTITULO.ToString.Replace(",", ".") & vbNewLine & _
                                             "		WHERE " & vbNewLine & _
                                             "		COD_RELACIONADO = '" & sCODRELACIONADO & "' AND " & vbNewLine & _
                                             "		DTA_VENCIMENTO = '" & sDTAVENCIMENTO & "' AND " & vbNewLine & _
                                             "		NRO_TITULO_BANCARIO = '" & sNROTITULOBANCARIO & "' AND " & vbNewLine & _
                                             "		FLG_TITULO_FINANCEIRO = '" & sFLGTITULOFINANCEIRO & "' AND " & vbNewLine & _
                                             "		FLG_SERVICO = '" & sFLGSERVICO & "'" & vbNewLine & _
                                             " END" & vbNewLine

        ' When the five-value key already exists, the batch marks the title 'Q', appends the
        ' register and store to DSC_OBSERVACAO, and sets DTA_PAGAMENTO and VLR_PAGAMENTO. Every
        ' other stored column, including VLR_TITULO and NRO_TITULO_FINANCEIRO, stays as it was.
        Return sSql
    End Function

    ''' <summary>
    ''' Lists the opening and closing events of one register in one store in chronological order,
    ''' with the day as dd/mm/yyyy (style 103) and the time as hh:mi:ss (style 108). Only zero-value
    ''' rows described as FECHAMENTO or ABERTURA qualify, which is why SelectExtratoVenda's register
    ''' half, limited to values above zero, never shows these events.
    ''' </summary>
    Public Shared Function SelectAberturaFechamentoCx(
        ByVal sLoja As String,
        ByVal sCaixa As String,
        ByVal sDataIni As String,
        ByVal sDataFim As String) As String
        Dim sSql As String
        Try
            sLoja = TextoSql(sLoja)
            sCaixa = TextoSql(sCaixa)
            sDataIni = TextoSql(sDataIni)
            sDataFim = TextoSql(sDataFim)
            ' The bounds are built by appending " 00:00:00" to sDataIni and " 23:59:59" to
            ' sDataFim and comparing strictly. A movement stamped exactly at midnight of the first
            ' day, or within the final second of the last day, therefore falls outside the range.
            ' Both date strings must be in a form the server converts to datetime with those
            ' suffixes, and SelectExtratoVenda applies the same bounds.
            sSql = "SELECT CONVERT(VARCHAR,DTA_HRA_MOVCAIXA,103) AS DATA, " & vbNewLine & _
             "  CONVERT(VARCHAR,DTA_HRA_MOVCAIXA,108) AS HORAS," & vbNewLine & _
             "  DSC_MOVCAIXA FROM TB_CAIXA CX (NOLOCK)" & vbNewLine & _
             "   WHERE CX.COD_LOJA='" & sLoja & "'" & vbNewLine & _
             "      AND CX.COD_CAIXA='" & sCaixa & "'" & vbNewLine & _
             "      AND CX.VLR_MOVCAIXA =0" & vbNewLine & _
             "      AND CX.DSC_MOVCAIXA IN('FECHAMENTO','ABERTURA')" & vbNewLine & _
             "      AND CX.DTA_HRA_MOVCAIXA >'" & sDataIni & " 00:00:00'" & vbNewLine & _
             "      AND CX.DTA_HRA_MOVCAIXA <'" & sDataFim & " 23:59:59'" & vbNewLine & _
             " ORDER BY  CX.DTA_HRA_MOVCAIXA" & vbNewLine
        Catch ex As Exception
            ' As in the other Try-wrapped builders, an exception leaves the caller an empty string
            ' rather than partial text.
            sSql = String.Empty
        End Try
        Return sSql
    End Function

    ''' <summary>
    ''' Finds the most recent non-null COO_FINAL recorded for a store's terminal by taking the first
    ''' row ordered by DTA_ECF descending. With no matching TB_ECF row the query returns no rows
    ''' rather than a null value.
    ''' </summary>
    Public Shared Function SelectCooFinal(
        ByVal sLoja As String,
        ByVal sTerminal As String) As String

        Dim oDATA As New Auxiliares.Data
        Dim sSql As String
        Try
            sLoja = TextoSql(sLoja)
            sTerminal = TextoSql(sTerminal)
            ' The two middle fragments end in a space instead of vbNewLine, which keeps the WHERE
            ' conditions apart on a single line. Dropping those spaces would fuse each quote with
            ' the following AND.
            sSql = " SELECT TOP 1 COO_FINAL FROM TB_ECF" & vbNewLine & _
                   "  WHERE COD_LOJA='" & sLoja & "' " & _
                   "    AND NRO_TERMINAL='" & sTerminal & "' " & _
                   "    AND COO_FINAL IS NOT NULL" & vbNewLine & _
                   "  ORDER BY DTA_ECF DESC " & vbNewLine
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function

    ''' <summary>
    ''' Joins TB_DADOS_SANGRIA rows for a store to TB_PLANO_CONTAS, matching the plan's
    ''' COD_TIPO_PLANO_CONTAS to the setting's COD_PLANO_CONTAS and exposing the plan's own
    ''' COD_PLANO_CONTAS as COD_RELACIONADO. Because the WHERE tests PC.FLG_OPERACAO, settings with
    ''' no matching plan row are excluded even though the join is an outer join.
    ''' </summary>
    Public Shared Function SelectDadosSangria(
        ByVal sLoja As String,
        ByVal sOperacao As String,
        ByVal sPlanoConta As String,
        ByVal sFlgRel As String,
        Optional ByVal bOnlyPrincipal As Boolean = True) As String

        Dim sSql As String
        Try
            sLoja = TextoSql(sLoja)
            sOperacao = TextoSql(sOperacao)
            sPlanoConta = TextoSql(sPlanoConta)
            sFlgRel = TextoSql(sFlgRel)
            sSql = "SELECT  DS.COD_PLANO_CONTAS, " & vbNewLine & _
                   "  PC.DSC_PLANO_CONTAS," & vbNewLine & _
                   "  PC.COD_PLANO_CONTAS AS COD_RELACIONADO," & vbNewLine & _
                   "  DS.FLG_RELACIONADO," & vbNewLine & _
                   "  DS.COD_LOJA," & vbNewLine & _
                   "  PC.COD_BANCO," & vbNewLine & _
                   "  PC.NRO_AGENCIA," & vbNewLine & _
                   "  PC.NRO_CONTA," & vbNewLine & _
                   "  PC.FLG_OPERACAO" & vbNewLine & _
                   "FROM TB_DADOS_SANGRIA DS" & vbNewLine & _
                   "  LEFT OUTER JOIN TB_PLANO_CONTAS PC" & vbNewLine & _
                   "     ON PC.COD_TIPO_PLANO_CONTAS = DS.COD_PLANO_CONTAS " & vbNewLine & _
                   "WHERE DS.COD_LOJA='" & sLoja & "' " & vbNewLine & _
                   "  AND PC.FLG_OPERACAO='" & sOperacao & "'" & vbNewLine & _
                   "  AND DS.FLG_RELACIONADO='" & sFlgRel & "'" & vbNewLine
            ' With the default True, only rows flagged FLG_PRINCIPAL = 'S' are kept and
            ' sPlanoConta has no effect. With False, only the plan whose code equals sPlanoConta
            ' is kept, whether or not that row is principal.
            If Not bOnlyPrincipal Then
                sSql += "  AND PC.COD_PLANO_CONTAS='" & sPlanoConta & "'" & vbNewLine
            Else
                sSql += "  AND DS.FLG_PRINCIPAL='S'" & vbNewLine
            End If
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function

    ''' <summary>
    ''' Builds a per-day statement for one register: the first SELECT totals sale payments, the
    ''' second totals register movements, and UNION ALL stacks them. Both halves must keep the same
    ''' seven columns in the same order with compatible types. The final ORDER BY sorts the combined
    ''' set by the first half's aliases DATA, COD_MEIO_PAGAMENTO and DSC_MOVCAIXA.
    ''' </summary>
    Public Shared Function SelectExtratoVenda(
        ByVal sLoja As String,
        ByVal sCaixa As String,
        ByVal sDataIni As String,
        ByVal sDataFim As String) As String

        Dim sSql As String
        Try
            sLoja = TextoSql(sLoja)
            sCaixa = TextoSql(sCaixa)
            sDataIni = TextoSql(sDataIni)
            sDataFim = TextoSql(sDataFim)
            ' Payments join to sales on store, timestamp and number. Only payment methods '3' and
            ' '6' can pick up a card title (FLG_CTA 'R', FLG_SERVICO 'CA', equal value) and
            ' through it a bank, so other methods report empty bank columns. Because the WHERE
            ' tests V.COD_CAIXA, payments without a matching sale drop out. The GROUP BY repeats
            ' the CASE and ISNULL expressions verbatim because SQL Server cannot group by a
            ' select-list alias.
            sSql = " SELECT    " & vbNewLine & _
                   "  CONVERT(VARCHAR, P.DTA_HRA_MOVIMENTACAO,103) AS DATA," & vbNewLine & _
                   "  P.COD_MEIO_PAGAMENTO,   " & vbNewLine & _
                   "  ISNULL(T.COD_BANCO,'') AS COD_BANCO,  " & vbNewLine & _
                   "  ISNULL(B.DSC_BANCO,'') AS DSC_BANCO, " & vbNewLine & _
                   "  CASE" & vbNewLine & _
                   "     WHEN V.STS_VENDA ='D' THEN 'DEVOLUCAO' " & vbNewLine & _
                   "     WHEN V.STS_VENDA ='C' THEN 'CANCELAMENTO'" & vbNewLine & _
                   "     ELSE 'VENDA' END AS DSC_MOVCAIXA,  " & vbNewLine & _
            "  COUNT(P.NRO_PAGAMENTO) AS NRO_MOVCAIXA," & vbNewLine & _
            "  SUM(ISNULL(P.VLR_PAGAMENTO,0)) AS VLR_MOVCAIXA, " & vbNewLine & _
            "  GETDATE() AS DTA_ATUAL " & vbNewLine & _
            "  FROM TB_PAGAMENTOS P(NOLOCK)" & vbNewLine & _
            "  LEFT OUTER JOIN TB_VENDAS V" & vbNewLine & _
            "     ON V.COD_LOJA = P.COD_LOJA" & vbNewLine & _
            "     AND V.DTA_HRA_VENDA  = P.DTA_HRA_MOVIMENTACAO  " & vbNewLine & _
            "     AND V.NRO_VENDA  = P.NRO_PAGAMENTO " & vbNewLine & _
            "  LEFT OUTER JOIN TB_TITULO_FINANCEIRO T" & vbNewLine & _
            "     ON T.COD_LOJA = P.COD_LOJA " & vbNewLine & _
            "     AND T.NRO_PAGAMENTO = P.NRO_PAGAMENTO " & vbNewLine & _
            "     AND T.DTA_HRA_MOVIMENTACAO = P.DTA_HRA_MOVIMENTACAO " & vbNewLine & _
            "     AND T.FLG_CTA='R'" & vbNewLine & _
            "     AND T.VLR_TITULO = P.VLR_PAGAMENTO" & vbNewLine & _
            "     AND T.FLG_SERVICO ='CA'" & vbNewLine & _
            "     AND P.COD_MEIO_PAGAMENTO IN('3','6')" & vbNewLine & _
            "  LEFT OUTER JOIN TB_BANCO B" & vbNewLine & _
            "     ON B.COD_BANCO = T.COD_BANCO " & vbNewLine & _
            "     AND B.FLG_TIPO = 'A' " & vbNewLine & _
            "   WHERE  P.COD_LOJA='" & sLoja & "'" & vbNewLine & _
            "      AND V.COD_CAIXA ='" & sCaixa & "'" & vbNewLine & _
            "      AND P.DTA_HRA_MOVIMENTACAO>'" & sDataIni & " 00:00:00'" & vbNewLine & _
            "      AND P.DTA_HRA_MOVIMENTACAO<'" & sDataFim & " 23:59:59'" & vbNewLine & _
            "  GROUP BY  CONVERT(VARCHAR, p.DTA_HRA_MOVIMENTACAO,103)," & vbNewLine & _
            "           P.COD_MEIO_PAGAMENTO," & vbNewLine & _
    "           ISNULL(T.COD_BANCO,'')," & vbNewLine & _
    "          ISNULL(B.DSC_BANCO,'')," & vbNewLine & _
    "           CASE WHEN V.STS_VENDA ='D' THEN 'DEVOLUCAO' " & vbNewLine & _
    "              WHEN V.STS_VENDA ='C' THEN 'CANCELAMENTO'" & vbNewLine & _
    "              ELSE 'VENDA'END " & vbNewLine
            ' UNION ALL keeps the two halves' rows apart, so one day can show both a VENDA row and
            ' an ENTRADA row for the same payment method. The second half groups TB_CAIXA rows
            ' valued above zero by day, payment method and movement type. It maps E, S and Q to
            ' ENTRADA, SAIDA and QUITACAO and anything else to INDETERMINADO, and it fills the
            ' bank columns with blanks so its shape matches the first half.
            sSql += "UNION ALL" & vbNewLine
            'Movimentações de não vendas, entrada, saída,sangria ex em  TB_CAIXA cx
            sSql += " SELECT    " & vbNewLine & _
    "  CONVERT(VARCHAR, CX.DTA_HRA_MOVCAIXA,103) AS DATA," & vbNewLine & _
    "     CX.COD_MEIO_PAGAMENTO, " & vbNewLine & _
    "    '' AS COD_BANCO, " & vbNewLine & _
    "    '' AS DSC_BANCO, " & vbNewLine & _
    "     CASE " & vbNewLine & _
    "        WHEN CX.TIPO_MOVCAIXA='E' THEN 'ENTRADA' " & vbNewLine & _
    "        WHEN CX.TIPO_MOVCAIXA='S' THEN 'SAIDA' " & vbNewLine & _
    "        WHEN CX.TIPO_MOVCAIXA='Q' THEN 'QUITACAO' " & vbNewLine & _
    "        ELSE 'INDETERMINADO' END AS DSC_MOVCAIXA," & vbNewLine & _
            "     COUNT(CX.TIPO_MOVCAIXA ) AS NRO_MOVCAIXA," & vbNewLine & _
            "     SUM(ISNULL(CX.VLR_MOVCAIXA,0)) AS VLR_MOVCAIXA, " & vbNewLine & _
            "  GETDATE() AS DTA_ATUAL " & vbNewLine & _
            "  FROM TB_CAIXA CX(NOLOCK)" & vbNewLine & _
            "  LEFT OUTER JOIN TB_DADOS_SANGRIA DS" & vbNewLine & _
            "     ON DS.COD_RELACIONADO = CX.COD_RELACIONADO " & vbNewLine & _
            "     AND DS.FLG_RELACIONADO = CX.FLG_RELACIONADO " & vbNewLine & _
            "     AND DS.COD_LOJA = CX.COD_LOJA " & vbNewLine & _
            "   WHERE CX.COD_LOJA='" & sLoja & "'" & vbNewLine & _
            "      AND CX.COD_CAIXA='" & sCaixa & "'" & vbNewLine & _
            "      AND CX.VLR_MOVCAIXA >0" & vbNewLine & _
            "      AND CX.DTA_HRA_MOVCAIXA >'" & sDataIni & " 00:00:00'" & vbNewLine & _
            "      AND CX.DTA_HRA_MOVCAIXA <'" & sDataFim & " 23:59:59'" & vbNewLine & _
            "  GROUP BY  CONVERT(VARCHAR, CX.DTA_HRA_MOVCAIXA,103), CX.TIPO_MOVCAIXA, " & _
            "    CX.COD_MEIO_PAGAMENTO,CX.TIPO_MOVCAIXA" & vbNewLine & _
            " ORDER BY DATA,COD_MEIO_PAGAMENTO, DSC_MOVCAIXA"
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function

End Class
