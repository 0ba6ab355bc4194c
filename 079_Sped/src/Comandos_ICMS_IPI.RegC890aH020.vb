' Builds the SQL text for several fiscal-report record queries and returns it as a string for the
' caller to execute. RegC890 leaves @CODLOJA, @DTINICIAL and @DTFINAL as named placeholders that
' the caller must bind. RegD500, RegD590, RegH010 and RegH020 embed their arguments as literals
' after doubling any single quotes. RegD500 passes its comma-separated exclusion list through
' ListaTextoSql. The methods share no state, and no call order is required. On failure, RegC890
' and RegD590 return an empty string, RegD500 rethrows with a prefixed message, and RegH010 and
' RegH020 have no handler.
Partial Public Class Comandos_ICMS_IPI

    ''' <summary>
    ''' Totals item values per pair of COD_SITUACAO and PER_TRIBUTACAO for one store and period. It
    ''' counts only items whose terminal has COD_IMPRESSORA_FISCAL '0' and NRO_MODELO '59'.
    ''' </summary>
    Public Shared Function RegC890(Optional bHomol As Boolean = False) As String
        Try
            Dim sSQL As New System.Text.StringBuilder

            sSQL.Append("  SELECT                                                " & vbNewLine)
            sSQL.Append(" 'C890' AS REG_C890,                                    " & vbNewLine)
            sSQL.Append(" IM.COD_SITUACAO  AS CST_ICMS,                          " & vbNewLine)
            ' PER_TRIBUTACAO is a GROUP BY key, so converting it here is allowed outside an
            ' aggregate.
            sSQL.Append(" CONVERT(DECIMAL(12,2),IM.PER_TRIBUTACAO ) AS ALIQ_ICMS," & vbNewLine)
            ' Rounding is applied once, after summing. For example, two items of 1.005 give 2.01,
            ' whereas rounding each item first would give 2.02.
            sSQL.Append(" CONVERT(DECIMAL(12,2),SUM(IM.VLR_LIQUIDO))  AS VL_OPR, " & vbNewLine)
            sSQL.Append(" CONVERT(DECIMAL(12,2),SUM(IM.VLR_BASE)) AS VL_BC_ICMS, " & vbNewLine)
            sSQL.Append(" CONVERT(DECIMAL(12,2),SUM(IM.VLR_ICMS)) AS VL_ICMS     " & vbNewLine)
            sSQL.Append(" FROM TB_ITENS_MOVIMENTACAO IM                          " & vbNewLine)
            ' The WHERE clause tests T columns, so items with no matching terminal are filtered
            ' out and this join behaves like an inner join.
            sSQL.Append(" LEFT OUTER JOIN TB_TERMINAL T ON                       " & vbNewLine)
            sSQL.Append("        T.COD_LOJA = IM.COD_LOJA And                    " & vbNewLine)
            sSQL.Append("        T.COD_TERMINAL = IM.IDE_MAQUINA                 " & vbNewLine)
            sSQL.Append(" WHERE                                                  " & vbNewLine)
            ' Both date bounds are inclusive. This method only writes the placeholders and never
            ' binds values to them.
            sSQL.Append(" IM.COD_LOJA = @CODLOJA  AND                            " & vbNewLine)
            sSQL.Append(" IM.DTA_MOVIMENTACAO >= @DTINICIAL AND                  " & vbNewLine)
            sSQL.Append(" IM.DTA_MOVIMENTACAO <= @DTFINAL  AND                   " & vbNewLine)
            sSQL.Append(" T.COD_IMPRESSORA_FISCAL ='0' AND                       " & vbNewLine)
            sSQL.Append(" T.NRO_MODELO ='59'                                     " & vbNewLine)

            ' The optional filter must be appended before GROUP BY, because a WHERE condition
            ' after the grouping clause is not valid SQL.
            If bHomol Then
                sSQL.Append(" AND T.FLG_TIPO_TERMINAL <> 'H' " & vbNewLine)
            End If

            sSQL.Append(" GROUP BY                                               " & vbNewLine)
            sSQL.Append(" IM.COD_SITUACAO,                                       " & vbNewLine)
            sSQL.Append(" IM.PER_TRIBUTACAO                                      " & vbNewLine)

            Return sSQL.ToString
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns one row per note of model '21' or '22' in the store and period, built from items
    ''' whose FLG_MOVIMENTACAO is 'R' or 'N'. The ByRef arguments are only read. Each date gets a
    ''' time suffix, so pass date-only text the server can parse. A non-empty sForne excludes those
    ''' COD_RELACIONA values.
    ''' </summary>
    Public Shared Function RegD500(ByRef sDtaInicial As String, ByRef sDtaFinal As String, ByRef sCodLoja As String, sForne As String, Optional bHomol As Boolean = False) As String
        Try
            Dim sSQL As New System.Text.StringBuilder

            sSQL.Append(" Select DISTINCT                        " & vbNewLine)
            sSQL.Append(" 'D500' AS REG_D500,                    " & vbNewLine)
            ' These columns are constants and are the same on every row.
            sSQL.Append(" '0' AS IND_OPER, " & vbNewLine)
            sSQL.Append(" '1' AS IND_EMIT, " & vbNewLine)
            sSQL.Append(" NTA.DTA_HRA_NOTA,                      " & vbNewLine)
            sSQL.Append(" NTA.COD_RELACIONA AS COD_PART,         " & vbNewLine)
            sSQL.Append(" NTA.NRO_MODELO AS COD_MOD, " & vbNewLine)
            sSQL.Append(" '00'  AS COD_SIT,                      " & vbNewLine)
            ' For model '66', COD_SUB and COD_CONS are blank; every other model gets '003' and
            ' '02'.
            sSQL.Append(" CASE WHEN NTA.NRO_MODELO = '66' THEN '' ELSE '003' END AS COD_SUB, " & vbNewLine)
            sSQL.Append(" CASE WHEN NTA.NRO_MODELO = '66' THEN '' ELSE '02' END AS COD_CONS, " & vbNewLine)
            ' TIP_LIGACAO and COD_GRUPO_TENSAO are filled only when the model is '66' or '06'.
            sSQL.Append(" CASE WHEN NTA.NRO_MODELO NOT IN ('66','06') THEN '' ELSE '3' END AS TIP_LIGACAO, " & vbNewLine)
            sSQL.Append(" CASE WHEN NTA.NRO_MODELO NOT IN ('66','06') THEN '' ELSE '12' END AS COD_GRUPO_TENSAO, " & vbNewLine)
            sSQL.Append(" ISNULL(PC.COD_CONTA_ANALITICA,'') AS COD_CTA, " & vbNewLine)
            ' A null or empty series becomes '000'. The same rule is repeated inside the generated
            ' key below.
            sSQL.Append(" CASE WHEN ISNULL(NTA.NRO_SERIE,'') = '' THEN '000' ELSE ISNULL(NTA.NRO_SERIE,'') END AS SER, " & vbNewLine)
            ' Keeps the last nine characters of long numbers. For example, '0001234567890' (13
            ' characters) becomes '234567890'.
            sSQL.Append(" CASE WHEN LEN(NTA.NRO_NOTA) > 9 THEN RIGHT(NTA.NRO_NOTA,9) ELSE NTA.NRO_NOTA END AS ID_NOTA,               " & vbNewLine)
            sSQL.Append(" CASE WHEN LEN(NTA.NRO_NOTA) > 9 THEN RIGHT(NTA.NRO_NOTA,9) ELSE NTA.NRO_NOTA END AS NUM_DOC,               " & vbNewLine)
            sSQL.Append(" IM.FLG_MOVIMENTACAO, " & vbNewLine)
            sSQL.Append(" NTA.KEY_ELETRONICA  AS CHV_NFE1,       " & vbNewLine)
            ' When the stored key is null or empty, a 44-character substitute is built from
            ' several parts. These are a two-digit UF code, characters 3 to 6 of the yyyymmdd
            ' date, a 14-digit CNPJ, the model, the series and the note number, followed by '1',
            ' eight zeros and '0'. Each RIGHT both pads and truncates, so a UF code of '5' becomes
            ' '05'.
            sSQL.Append(" CASE WHEN ISNULL(NTA.KEY_ELETRONICA,'') = '' THEN " & vbNewLine)
            sSQL.Append("       RIGHT('00' + ISNULL(U.COD_UF,''), 2) + " & vbNewLine)
            sSQL.Append("       SUBSTRING(REPLACE(CONVERT(VARCHAR,NTA.DTA_HRA_NOTA,112), '-', ''),3, 4) + " & vbNewLine)
            sSQL.Append("       RIGHT('00000000000000' + ISNULL(NTA.NRO_CNPJ,''), 14) + " & vbNewLine)
            sSQL.Append("       RIGHT('00' + ISNULL(NTA.NRO_MODELO,''), 2) + " & vbNewLine)
            sSQL.Append("       RIGHT('000' + CASE WHEN ISNULL(NTA.NRO_SERIE,'') = '' THEN '000' ELSE ISNULL(NTA.NRO_SERIE,'') END, 3) + " & vbNewLine)
            sSQL.Append("       RIGHT('000000000' + RTRIM(LTRIM(NTA.NRO_NOTA)), 9) + " & vbNewLine)
            sSQL.Append("       '1' + " & vbNewLine)
            sSQL.Append("       '00000000' + " & vbNewLine)
            sSQL.Append("       '0' ELSE ISNULL(NTA.KEY_ELETRONICA,'') END CHV_NFE, " & vbNewLine)
            ' Style 112 renders dates as yyyymmdd text.
            sSQL.Append(" CONVERT(VARCHAR(10),NTA.DTA_EMISSAO,112) AS DT_DOC, " & vbNewLine)
            sSQL.Append(" CONVERT(VARCHAR(10),NTA.DTA_HRA_NOTA,112) AS DT_E_S, " & vbNewLine)
            ' Only VLR_NOTA can make the subtraction null, because the other operands are wrapped
            ' in ISNULL. For example, a note of 100 with outros 5, FCP 2 and frete 3 gives 90.
            ' With no note value, the result falls back to the sum of item net values.
            sSQL.Append(" ISNULL(NTA.VLR_NOTA - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)) - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FCP,0)) - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0)),SUM(ISNULL(IM.VLR_LIQUIDO,0))) AS VL_DOC1, " & vbNewLine)
            ' Uses the same note-based value as VL_DOC1, but its fallback also adds each item's
            ' IPI.
            sSQL.Append(" ISNULL(NTA.VLR_NOTA - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)) - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0)) - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FCP,0)),SUM(ISNULL(IM.VLR_LIQUIDO,0) + ISNULL(IM.VLR_IPI,0))) AS VL_DOC, " & vbNewLine)
            sSQL.Append(" '0' AS  IND_PGTO,                      " & vbNewLine)
            ' If either note discount is null, the value is derived from items as percent times
            ' quantity times price, divided by 100. ROUND with a third argument of 1 truncates
            ' instead of rounding. For example, 10% of 3 x 4.999 gives 1.4997, which becomes 1.49.
            sSQL.Append(" ISNULL((NTA.VLR_DESCONTO + NTA.VLR_DESCONTO_GERAL),CONVERT(DECIMAL(10,2),ROUND(SUM((ISNULL(IM.VLR_DESC_TOTAL,0) * (IM.QTD_PEDIDO * IM.VLR_ITEM)) / 100),2,1))) AS VL_DESC, " & vbNewLine)
            sSQL.Append(" '00' AS VL_ABAT_NT, " & vbNewLine)
            ' VL_MERC1 prefers the note total, while VL_MERC always multiplies quantity by unit
            ' price per item.
            sSQL.Append(" ISNULL(NTA.VLR_NOTA,SUM(ISNULL(IM.VLR_LIQUIDO,0))) AS VL_MERC1, " & vbNewLine)
            sSQL.Append(" SUM(IM.QTD_PEDIDO * IM.VLR_ITEM) AS VL_MERC," & vbNewLine)
            sSQL.Append(" '9' AS IND_FRT,                        " & vbNewLine)
            sSQL.Append(" CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0)) AS VL_FRT,  " & vbNewLine)
            sSQL.Append(" CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_SEGU,0)) AS VL_SEG,   " & vbNewLine)
            sSQL.Append(" CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)) AS VL_OUT_DA,        " & vbNewLine)
            ' An item adds to the base only when its tribute code is present and not 'F' and its
            ' rate is nonzero. A null code counts as 'F'.
            sSQL.Append(" SUM(CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' OR  ISNULL(IM.PER_TRIBUTACAO,0) = 0 THEN 0 ELSE ISNULL(IM.VLR_LIQUIDO,0) END) AS VL_BC_ICMS, " & vbNewLine)
            ' The note's ICMS is preferred. Otherwise only items coded 'T' are taxed: situation
            ' '051' uses a fixed 12%, and other situations use PER_TRIBUTACAO. For example, a net
            ' value of 200 gives 24 with '051', or 36 at a rate of 18.
            sSQL.Append(" CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_ICMS,SUM(CASE WHEN IM.COD_TRIBUTACAO = 'T' THEN CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '051' THEN (IM.VLR_LIQUIDO * 12 / 100) ELSE (IM.VLR_LIQUIDO * ISNULL(IM.PER_TRIBUTACAO,0)) / 100 END ELSE 0 END))) AS VL_ICMS,            " & vbNewLine)
            ' Without ELSE 0, items not coded 'T' yield NULL, which SUM skips. A note with no 'T'
            ' item therefore gets NULL here instead of 0.
            sSQL.Append(" SUM(CASE WHEN IM.COD_TRIBUTACAO = 'T' THEN CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '051' THEN (IM.VLR_LIQUIDO * 12 / 100) ELSE (IM.VLR_LIQUIDO * ISNULL(IM.PER_TRIBUTACAO,0)) / 100 END END) AS VL_ICMS2,            " & vbNewLine)
            ' VL_BC_ICMS_ST1 carries the summed item ST values, while VL_BC_ICMS_ST and VL_ICMS_ST
            ' are constants.
            sSQL.Append(" CONVERT(DECIMAL(12,2),SUM(ISNULL(IM.VLR_SUBSTITUICAO,0))) AS VL_BC_ICMS_ST1, " & vbNewLine)
            sSQL.Append(" 0 as VL_BC_ICMS_ST, " & vbNewLine)
            sSQL.Append(" '0'  AS VL_ICMS_ST,                    " & vbNewLine)
            sSQL.Append(" CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_IPI,0))   AS VL_IPI,  " & vbNewLine)
            ' Each item's PIS and COFINS are rounded before summing. When the fiscal-operation or
            ' rate join finds nothing, the rate is NULL and the item contributes 0.
            sSQL.Append(" SUM(CONVERT(DECIMAL(12,2),ISNULL((IM.VLR_LIQUIDO * P.PER_PIS) /100,0))) AS VL_PIS, " & vbNewLine)
            sSQL.Append(" SUM(CONVERT(DECIMAL(12,2),ISNULL((IM.VLR_LIQUIDO * CF.PER_COFINS /100),0))) AS VL_COFINS, " & vbNewLine)
            sSQL.Append(" '0' AS VL_PIS_ST,                      " & vbNewLine)
            sSQL.Append(" '0' AS VL_COFINS_ST                    " & vbNewLine)
            ' NOLOCK hints make these reads take no shared locks, so rows from uncommitted
            ' transactions can be returned.
            sSQL.Append(" FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM  " & vbNewLine)
            sSQL.Append(" LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON " & vbNewLine)
            sSQL.Append(" PB.COD_PRODUTO = IM.COD_PRODUTO       " & vbNewLine)
            sSQL.Append(" LEFT OUTER JOIN TB_CLASSIFICACAO CL ON" & vbNewLine)
            sSQL.Append(" CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO               " & vbNewLine)
            ' The note must match store, number and the exact item datetime. Items without a note
            ' fail the NTA conditions in WHERE and are dropped.
            sSQL.Append(" LEFT OUTER JOIN TB_NOTA(NOLOCK) NTA ON " & vbNewLine)
            sSQL.Append(" NTA.COD_LOJA = IM.COD_LOJA And        " & vbNewLine)
            sSQL.Append(" NTA.NRO_NOTA = IM.NRO_MOVIMENTACAO And" & vbNewLine)
            sSQL.Append(" NTA.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO" & vbNewLine)
            sSQL.Append(" LEFT OUTER JOIN TB_EMPRESAS E ON" & vbNewLine)
            sSQL.Append(" E.COD_LOJA = IM.COD_LOJA" & vbNewLine)
            sSQL.Append(" LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) FA ON               " & vbNewLine)
            sSQL.Append(" FA.COD_FABRICANTE = NTA.COD_RELACIONA                " & vbNewLine)
            sSQL.Append(" LEFT OUTER JOIN TB_UF U ON             " & vbNewLine)
            sSQL.Append(" U.UF = NTA.UF_NOTA " & vbNewLine)
            ' Finds the item's fiscal operation by classification, operation type, flags, store,
            ' state and document length. Each extra matching row multiplies the item rows before
            ' aggregation.
            sSQL.Append(" LEFT OUTER JOIN TB_OPERACAO_FISCAL OPF ON                  " & vbNewLine)
            sSQL.Append(" OPF.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO And          " & vbNewLine)
            ' Movement 'R' is looked up as operation type 'B'; other movement flags are used
            ' unchanged.
            sSQL.Append(" OPF.FLG_TIPO_OPERACAO = (CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN 'B' ELSE IM.FLG_MOVIMENTACAO END)  AND" & vbNewLine)
            sSQL.Append(" OPF.FLG_OPERACAO = IM.FLG_OPERACAO And" & vbNewLine)
            sSQL.Append(" OPF.COD_LOJA = IM.COD_LOJA  AND" & vbNewLine)
            ' 'F' is chosen when the supplier's UF differs from the company's. A null on either
            ' side makes the comparison not true, which gives 'D'.
            sSQL.Append(" OPF.FLG_ESTADO = (CASE WHEN FA.UF <> E.UF THEN 'F' ELSE 'D' END) AND" & vbNewLine)
            ' An 11-character supplier document gives 'S'. For example, a 14-character document,
            ' or none at all, gives 'N'.
            sSQL.Append(" OPF.FLG_CGCPF = (CASE WHEN LEN(ISNULL(FA.CNPJCPF,'')) = 11 THEN 'S' ELSE 'N' END)    " & vbNewLine)
            sSQL.Append(" LEFT OUTER JOIN TB_PIS (NOLOCK) P ON   " & vbNewLine)
            sSQL.Append(" P.COD_PIS = OPF.COD_PIS And           " & vbNewLine)
            sSQL.Append(" P.FLAG_PIS = OPF.FLG_PIS              " & vbNewLine)
            sSQL.Append(" LEFT OUTER JOIN TB_COFINS (NOLOCK) CF ON                   " & vbNewLine)
            sSQL.Append(" CF.COD_COFINS = OPF.COD_COFINS And    " & vbNewLine)
            sSQL.Append(" CF.FLAG_COFINS = OPF.FLG_COFINS                                 " & vbNewLine)
            sSQL.Append(" LEFT OUTER JOIN TB_PLANO_CONTABEIS (NOLOCK) PC ON " & vbNewLine)
            ' Uses the first IDE_CFOP the subquery returns for the note's CFOP. If nothing
            ' matches, PC stays null and COD_CTA falls back to ''.
            sSQL.Append(" PC.IDE_CFOP = (SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = NTA.NRO_CFOP) AND " & vbNewLine)
            sSQL.Append(" PC.COD_LOJA = IM.COD_LOJA " & vbNewLine)
            sSQL.Append(" WHERE " & vbNewLine)
            sSQL.Append(" IM.FLG_MOVIMENTACAO IN ('R','N') AND " & vbNewLine)
            ' The store filter applies to the note table, not the item table. Quotes are doubled,
            ' so O'X is written as 'O''X'.
            sSQL.Append(" NTA.COD_LOJA ='" & Replace(sCodLoja, "'", "''") & "' AND " & vbNewLine)
            sSQL.Append(" ISNULL(NTA.NRO_MODELO,'') IN ('21','22') AND " & vbNewLine)
            ' The fixed times 00:00:00 and 23:59:59 make the whole first and last days part of the
            ' range.
            sSQL.Append(" IM.DTA_MOVIMENTACAO >='" & Replace(sDtaInicial, "'", "''") & " 00:00:00' AND " & vbNewLine)
            sSQL.Append(" IM.DTA_MOVIMENTACAO <='" & Replace(sDtaFinal, "'", "''") & " 23:59:59' " & vbNewLine)

            ' VB string comparison treats Nothing as equal to String.Empty, so both a null and an
            ' empty sForne skip the exclusion.
            If sForne <> String.Empty Then
                sSQL.Append(" AND NTA.COD_RELACIONA NOT IN (" & ListaTextoSql(sForne) & ")" & vbNewLine)
            End If

            ' Every non-aggregated column selected above must appear here, so any new plain column
            ' needs a matching entry. IM.FLG_OPERACAO and IM.FLG_MOVIMENTACAO are grouping keys,
            ' so a note whose items differ in these flags produces more than one row.
            sSQL.Append(" GROUP BY " & vbNewLine)
            sSQL.Append(" U.COD_UF,  " & vbNewLine)
            sSQL.Append(" NTA.NRO_CNPJ, " & vbNewLine)
            sSQL.Append(" IM.FLG_OPERACAO, " & vbNewLine)
            sSQL.Append(" NTA.NRO_NOTA, " & vbNewLine)
            sSQL.Append(" NTA.COD_RELACIONA, " & vbNewLine)
            sSQL.Append(" NTA.NRO_MODELO, " & vbNewLine)
            sSQL.Append(" NTA.NRO_SERIE, " & vbNewLine)
            sSQL.Append(" NTA.NRO_NOTA, " & vbNewLine)
            sSQL.Append(" IM.FLG_MOVIMENTACAO, " & vbNewLine)
            sSQL.Append(" NTA.KEY_ELETRONICA, " & vbNewLine)
            sSQL.Append(" NTA.DTA_HRA_NOTA, " & vbNewLine)
            sSQL.Append(" Convert(VARCHAR(10), NTA.DTA_HRA_NOTA, 112), " & vbNewLine)
            sSQL.Append(" CONVERT(VARCHAR(10),NTA.DTA_EMISSAO,112)," & vbNewLine)
            sSQL.Append(" NTA.VLR_BRUTO," & vbNewLine)
            sSQL.Append(" NTA.VLR_NOTA," & vbNewLine)
            sSQL.Append(" NTA.VLR_IPI," & vbNewLine)
            sSQL.Append(" CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0))," & vbNewLine)
            sSQL.Append(" CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_SEGU,0)),   " & vbNewLine)
            sSQL.Append(" CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)),        " & vbNewLine)
            sSQL.Append(" CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_BASE,0)),         " & vbNewLine)
            sSQL.Append(" CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_IPI,0)), " & vbNewLine)
            sSQL.Append(" CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FCP,0)), " & vbNewLine)
            sSQL.Append(" NTA.VLR_ICMS,            " & vbNewLine)
            sSQL.Append(" NTA.VLR_DESCONTO, " & vbNewLine)
            sSQL.Append(" NTA.VLR_DESCONTO_GERAL, " & vbNewLine)
            sSQL.Append(" NTA.VLR_SUBSTITUICAO, " & vbNewLine)
            ' This last entry has no trailing newline or comma, so anything appended after it must
            ' supply its own separator.
            sSQL.Append(" ISNULL(PC.COD_CONTA_ANALITICA,'')")

            Return sSQL.ToString()
        Catch ex As Exception
            ' Only the message text is carried into the new exception; the caught exception is not
            ' attached as its inner exception.
            Throw New Exception("RegD500 -" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Turns a comma-separated list into SQL string literals. For example, "12, '34' ,O'B" becomes
    ''' '12','34','O''B'.
    ''' </summary>
    Private Shared Function ListaTextoSql(sLista As String) As String
        Dim aItens As New System.Collections.Generic.List(Of String)
        ' Commas are always separators, even inside quotes. An empty segment, as in "a,,b",
        ' becomes the literal ''.
        For Each sItem As String In sLista.Split(","c)
            Dim sValor As String = sItem.Trim()
            ' The length check stops a lone quote from being unwrapped. Unwrapping it would ask
            ' Substring for a length of -1.
            If sValor.Length >= 2 AndAlso sValor.StartsWith("'") AndAlso sValor.EndsWith("'") Then
                sValor = sValor.Substring(1, sValor.Length - 2).Replace("''", "'")
            End If
            ' Quotes are re-doubled after unwrapping, so an input of 'A''B' returns to 'A''B'
            ' instead of gaining extra quotes.
            aItens.Add("'" & Replace(sValor, "'", "''") & "'")
        Next
        Return String.Join(",", aItens)
    End Function

    ''' <summary>
    ''' Returns item totals per note, datetime, derived CST, derived CFOP and rate for models '21'
    ''' and '22' in one store, excluding items with status 'C'. There is no period filter. The
    ''' optional number filter compares the last nine characters, the same trimming RegD500 applies
    ''' to NUM_DOC. Any exception returns an empty string.
    ''' </summary>
    Public Shared Function RegD590(ByRef sNumNota As String, sDtaNota As String, ByRef sCodLoja As String) As String
        Try
            Dim sSQL As New System.Text.StringBuilder
            sSQL.Append(" SELECT                                             " & vbNewLine)
            sSQL.Append(" 'D590' AS REG_D590,                                " & vbNewLine)
            sSQL.Append(" IM.NRO_MOVIMENTACAO, " & vbNewLine)
            ' Styles 112 and 108 combine into 'yyyymmdd hh:mi:ss' text, which is also used as a
            ' grouping key.
            sSQL.Append("  CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) + ' ' + CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,108) AS DTA_MOVIMENTACAO," & vbNewLine)
            ' CST_ICMS is the constant '090'; the derived code is returned as CST_ICMS1.
            sSQL.Append(" '090' AS CST_ICMS, " & vbNewLine)
            ' The item's situation is used when present. Otherwise, regime '1' or a null regime
            ' gives '500' for 'F' or null codes and '102' for others. Any other regime gives '060'
            ' for 'F', '' for 'I' and '000' otherwise, including a null code.
            sSQL.Append(" CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,'1') = '1' THEN (CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN '500' ELSE '102' END) ELSE (CASE WHEN IM.COD_TRIBUTACAO = 'F' THEN '060' WHEN IM.COD_TRIBUTACAO = 'I' THEN '' ELSE '000' END )  END) ELSE ISNULL(IM.COD_SITUACAO,'') END AS CST_ICMS1,              " & vbNewLine)
            ' The item CFOP is used when present. Otherwise the code depends on the tribute code
            ' (null counts as 'F') and on whether the company UF differs from the note UF, with a
            ' null UF compared as ''. For example, 'T' with different UFs gives '2102'.
            sSQL.Append(" (CASE WHEN ISNULL(IM.NRO_CFOP,'') <> '' THEN 	ISNULL(IM.NRO_CFOP,'') ELSE CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN  (CASE WHEN ISNULL(E.UF,'') <> ISNULL(NTA.UF_NOTA,'') THEN '2403' ELSE '1403' END) ELSE (CASE WHEN ISNULL(E.UF,'') <> ISNULL(NTA.UF_NOTA,'') THEN '2102' ELSE '1102' END) END END) AS CFOP, " & vbNewLine)
            sSQL.Append(" ISNULL(IM.PER_TRIBUTACAO,0) AS ALIQ_ICMS,          " & vbNewLine)
            ' For example, a net value of 100 with ST 10 and IPI 5 gives 110 for VL_OPR1 and
            ' VL_OPR2, and 115 for VL_OPR.
            sSQL.Append(" SUM(ISNULL(IM.VLR_LIQUIDO,0)+ ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_OPR1," & vbNewLine)
            sSQL.Append(" SUM(ISNULL(IM.VLR_LIQUIDO,0)+ ISNULL(IM.VLR_SUBSTITUICAO,0) + ISNULL(IM.VLR_IPI,0)) AS VL_OPR, " & vbNewLine)
            sSQL.Append(" SUM(ISNULL(IM.VLR_LIQUIDO,0) + ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_OPR2," & vbNewLine)
            ' A CFOP of '5929' on either the item or the note zeroes that item's base, every ICMS
            ' variant and the ST base.
            sSQL.Append(" SUM(CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' OR ISNULL(IM.PER_TRIBUTACAO,0) = 0 THEN 0 ELSE CASE WHEN IM.NRO_CFOP = '5929' OR NTA.NRO_CFOP = '5929' THEN 0 ELSE ISNULL(IM.VLR_LIQUIDO,0) END END) AS VL_BC_ICMS,          " & vbNewLine)
            sSQL.Append(" SUM(CASE WHEN IM.NRO_CFOP = '5929' OR NTA.NRO_CFOP = '5929' THEN 0 ELSE ISNULL(IM.VLR_ICMS,0) END) AS VL_ICMS,                " & vbNewLine)
            ' Each item is rounded to two places before summing. Situation '051' uses a fixed 12%.
            sSQL.Append(" SUM(CASE WHEN IM.NRO_CFOP = '5929' OR NTA.NRO_CFOP = '5929' THEN 0 ELSE CASE WHEN IM.COD_TRIBUTACAO = 'T' THEN (CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '051' THEN CONVERT(DECIMAL(12,2),(IM.VLR_LIQUIDO * 12 / 100)) ELSE CONVERT(DECIMAL(12,2),(IM.VLR_LIQUIDO * ISNULL(IM.PER_TRIBUTACAO,0)) / 100) END) ELSE 0 END END) AS VL_ICMS2, " & vbNewLine)
            ' There is no ISNULL here, so an item with a null rate or value yields NULL and is
            ' skipped by SUM.
            sSQL.Append(" SUM(CASE WHEN IM.NRO_CFOP = '5929' OR NTA.NRO_CFOP = '5929' THEN 0 ELSE ((IM.VLR_LIQUIDO * IM.PER_TRIBUTACAO )/ 100) END)  AS VL_ICMS1," & vbNewLine)
            sSQL.Append(" SUM(CASE WHEN IM.NRO_CFOP = '5929' OR NTA.NRO_CFOP = '5929' THEN 0 ELSE ISNULL(IM.VLR_SUBSTITUICAO,0) END ) AS VL_BC_ICMS_ST1," & vbNewLine)
            sSQL.Append(" 0 AS VL_BC_ICMS_ST, " & vbNewLine)
            sSQL.Append(" '0' AS VL_ICMS_ST,                                 " & vbNewLine)
            sSQL.Append(" '0' AS VL_RED_BC,                                  " & vbNewLine)
            sSQL.Append(" SUM(ISNULL(IM.VLR_IPI,0)) AS VL_IPI,               " & vbNewLine)
            sSQL.Append(" '' AS COD_OBS                                      " & vbNewLine)
            sSQL.Append(" FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM             " & vbNewLine)
            ' The WHERE test on ISNULL(NTA.NRO_MODELO,'') removes items that have no matching
            ' note.
            sSQL.Append(" LEFT OUTER JOIN TB_NOTA (NOLOCK) NTA ON " & vbNewLine)
            sSQL.Append(" NTA.COD_LOJA = IM.COD_LOJA AND        " & vbNewLine)
            sSQL.Append(" NTA.NRO_NOTA = IM.NRO_MOVIMENTACAO AND " & vbNewLine)
            sSQL.Append(" NTA.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO " & vbNewLine)
            sSQL.Append(" LEFT OUTER JOIN TB_EMPRESAS E (NOLOCK) ON " & vbNewLine)
            sSQL.Append(" E.COD_LOJA = IM.COD_LOJA " & vbNewLine)
            sSQL.Append(" WHERE                                              " & vbNewLine)
            sSQL.Append(" IM.COD_LOJA ='" & Replace(sCodLoja, "'", "''") & "' AND                " & vbNewLine)
            sSQL.Append(" ISNULL(NTA.NRO_MODELO,'') IN ('21','22') AND " & vbNewLine)
            ' A null status is read as 'Q', so only items explicitly marked 'C' are excluded.
            sSQL.Append(" ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'C'        " & vbNewLine)

            ' Quote doubling keeps a quote in sNumNota from ending the literal.
            If sNumNota <> String.Empty Then
                sSQL.Append(" AND RIGHT(IM.NRO_MOVIMENTACAO,9) ='" & Replace(sNumNota, "'", "''") & "' " & vbNewLine)
            End If

            ' This is equality against a datetime, so the text must carry the full time. A date
            ' alone matches only movements at midnight.
            If sDtaNota <> String.Empty Then
                sSQL.Append(" AND IM.DTA_MOVIMENTACAO = '" & Replace(sDtaNota, "'", "''") & "' " & vbNewLine)
            End If

            ' The CST and CFOP expressions are repeated word for word from the SELECT. Any edit to
            ' either must be made in both places, or the server rejects the query.
            sSQL.Append(" GROUP BY  " & vbNewLine)
            sSQL.Append(" IM.NRO_MOVIMENTACAO, " & vbNewLine)
            sSQL.Append("  CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) + ' ' + CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,108)," & vbNewLine)
            sSQL.Append(" E.COD_REGIME, " & vbNewLine)
            sSQL.Append(" CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,'1') = '1' THEN (CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN '500' ELSE '102' END) ELSE (CASE WHEN IM.COD_TRIBUTACAO = 'F' THEN '060' WHEN IM.COD_TRIBUTACAO = 'I' THEN '' ELSE '000' END )  END) ELSE ISNULL(IM.COD_SITUACAO,'') END,                        " & vbNewLine)
            sSQL.Append(" (CASE WHEN ISNULL(IM.NRO_CFOP,'') <> '' THEN 	ISNULL(IM.NRO_CFOP,'') ELSE CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN  (CASE WHEN ISNULL(E.UF,'') <> ISNULL(NTA.UF_NOTA,'') THEN '2403' ELSE '1403' END) ELSE (CASE WHEN ISNULL(E.UF,'') <> ISNULL(NTA.UF_NOTA,'') THEN '2102' ELSE '1102' END) END END),                            " & vbNewLine)
            sSQL.Append(" ISNULL(IM.PER_TRIBUTACAO,0) " & vbNewLine)
            Return sSQL.ToString
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists every active product in the store with stock, price and tax data as of sDtaEst.
    ''' Quantity, purchase price, package quantity and PMU come from the latest movement on or
    ''' before that date. Each falls back to the stock table when there is no such movement or its
    ''' value is null. Tax fields come from the product's principal 'V'/'S' fiscal operation.
    ''' </summary>
    Public Shared Function RegH010(sCodLoja As String, sDtaEst As String) As String
        Dim sSQL As String
        ' The escaped date is built once and reused in all four subqueries.
        Dim sDtaEstSeguro As String = Replace(sDtaEst, "'", "''")
        sSQL = " SELECT" & vbNewLine
        sSQL = sSQL & " PB.COD_PRODUTO," & vbNewLine
        sSQL = sSQL & " PB.DSC_PRODUTO," & vbNewLine
        sSQL = sSQL & " ISNULL(PB.COD_UNIDADE,'UN') AS COD_UNIDADE," & vbNewLine
        sSQL = sSQL & " ISNULL(PE.QTA_ESTOQUE,0) AS QTA_ESTOQUE," & vbNewLine
        ' Null or 0 becomes 1, so this value can serve as a divisor.
        sSQL = sSQL & " CASE WHEN ISNULL(PE.QTA_EMBALAGEM,0) = 0 THEN 1 ELSE ISNULL(PE.QTA_EMBALAGEM,0) END AS QTA_EMBALAGEM," & vbNewLine
        ' ISNULL wraps the whole subquery, so the fallback applies both when no movement exists
        ' and when the latest movement's value is null.
        sSQL = sSQL & " ISNULL((SELECT TOP 1 QTD_ESTOQUE FROM TB_ITENS_MOVIMENTACAO " & vbNewLine
        sSQL = sSQL & "						  WHERE " & vbNewLine
        sSQL = sSQL & "						  COD_PRODUTO = PE.COD_PRODUTO AND " & vbNewLine
        sSQL = sSQL & "						  COD_LOJA = PE.COD_LOJA AND " & vbNewLine
        ' A date without a time compares as midnight, so movements later that same day are not
        ' considered.
        sSQL = sSQL & "						  DTA_MOVIMENTACAO <= '" & sDtaEstSeguro & "' " & vbNewLine
        sSQL = sSQL & "						  ORDER BY DTA_MOVIMENTACAO DESC),ISNULL(PE.QTA_ESTOQUE,0)) AS QTD_ESTOQUE," & vbNewLine
        sSQL = sSQL & " ISNULL((SELECT TOP 1 VLR_COMPRA FROM TB_ITENS_MOVIMENTACAO " & vbNewLine
        sSQL = sSQL & "						  WHERE " & vbNewLine
        sSQL = sSQL & "						  COD_PRODUTO = PE.COD_PRODUTO AND " & vbNewLine
        sSQL = sSQL & "						  COD_LOJA = PE.COD_LOJA AND " & vbNewLine
        sSQL = sSQL & "						  DTA_MOVIMENTACAO <= '" & sDtaEstSeguro & "' " & vbNewLine
        sSQL = sSQL & "						  ORDER BY DTA_MOVIMENTACAO DESC),ISNULL(PE.VALOR_COMPRA,0)) AS VLR_COMPRA," & vbNewLine
        sSQL = sSQL & " ISNULL(PE.VALOR_COMPRA,0) AS VALOR_COMPRA," & vbNewLine
        sSQL = sSQL & " ISNULL((SELECT TOP 1 QTD_EMBALAGEM FROM TB_ITENS_MOVIMENTACAO " & vbNewLine
        sSQL = sSQL & "						  WHERE " & vbNewLine
        sSQL = sSQL & "						  COD_PRODUTO = PE.COD_PRODUTO AND " & vbNewLine
        sSQL = sSQL & "						  COD_LOJA = PE.COD_LOJA AND " & vbNewLine
        sSQL = sSQL & "						  DTA_MOVIMENTACAO <= '" & sDtaEstSeguro & "' " & vbNewLine
        sSQL = sSQL & "						  ORDER BY DTA_MOVIMENTACAO DESC),ISNULL(PE.QTA_EMBALAGEM,0)) AS QTD_EMBALAGEME," & vbNewLine
        sSQL = sSQL & " CASE WHEN ISNULL(PE.QTA_EMBALAGEM,1) = 0 THEN 1 ELSE ISNULL(PE.QTA_EMBALAGEM,1) END AS QTA_EMBALAGEM1," & vbNewLine
        sSQL = sSQL & " ISNULL(PE.VALOR_VENDA,0) AS VALOR_VENDA," & vbNewLine
        sSQL = sSQL & " ISNULL((SELECT TOP 1 VLR_PMU FROM TB_ITENS_MOVIMENTACAO " & vbNewLine
        sSQL = sSQL & "						  WHERE " & vbNewLine
        sSQL = sSQL & "						  COD_PRODUTO = PE.COD_PRODUTO AND " & vbNewLine
        sSQL = sSQL & "						  COD_LOJA = PE.COD_LOJA AND " & vbNewLine
        sSQL = sSQL & "						  DTA_MOVIMENTACAO <= '" & sDtaEstSeguro & "' " & vbNewLine
        ' Only the fallback is divided by package quantity. For example, a stock PMU of 24 with a
        ' package of 12 gives 2, while a movement's VLR_PMU is returned undivided.
        sSQL = sSQL & "						  ORDER BY DTA_MOVIMENTACAO DESC),ISNULL(PE.VALOR_PMU,0) / (CASE WHEN ISNULL(PE.QTA_EMBALAGEM,0) = 0 THEN 1 ELSE ISNULL(PE.QTA_EMBALAGEM,0) END)) AS VALOR_PMU," & vbNewLine
        sSQL = sSQL & " ISNULL(PE.VALOR_PMU,0) AS VALOR_PMU1," & vbNewLine
        ' With no situation on the operation, regime 1 or a missing regime gives '500', and any
        ' other regime gives '060'.
        sSQL = sSQL & " CASE WHEN ISNULL(OP.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,1) = 1 THEN '500' ELSE '060' END) ELSE ISNULL(OP.COD_SITUACAO,'') END AS COD_SITUACAO," & vbNewLine
        sSQL = sSQL & " ISNULL(OP.COD_TRIBUTACAO,'F') AS COD_TRIBUTACAO," & vbNewLine
        sSQL = sSQL & " ISNULL(OP.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO" & vbNewLine
        sSQL = sSQL & " FROM TB_PRODUTO_ESTOQUE PE" & vbNewLine
        sSQL = sSQL & " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON" & vbNewLine
        sSQL = sSQL & " PB.COD_PRODUTO = PE.COD_PRODUTO" & vbNewLine
        ' All the listed conditions must match. Each matching operation row yields its own output
        ' row for the product.
        sSQL = sSQL & " LEFT OUTER JOIN TB_OPERACAO_FISCAL OP ON" & vbNewLine
        sSQL = sSQL & " OP.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO AND" & vbNewLine
        sSQL = sSQL & " OP.FLG_TIPO_OPERACAO = 'V'  AND" & vbNewLine
        sSQL = sSQL & " OP.FLG_OPERACAO = 'S' AND" & vbNewLine
        sSQL = sSQL & " OP.FLG_PRINCIPAL = 'S' AND" & vbNewLine
        sSQL = sSQL & " OP.COD_LOJA = PE.COD_LOJA" & vbNewLine
        sSQL = sSQL & " LEFT OUTER JOIN TB_EMPRESAS E ON" & vbNewLine
        sSQL = sSQL & " E.COD_LOJA = PE.COD_LOJA" & vbNewLine
        sSQL = sSQL & " WHERE" & vbNewLine
        ' Only products with status 'A' are listed, ordered by description. Products with zero
        ' stock are included.
        sSQL = sSQL & " PE.COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND" & vbNewLine
        sSQL = sSQL & " PE.STATUS_PRODUTO = 'A' " & vbNewLine
        sSQL = sSQL & " ORDER BY PB.DSC_PRODUTO" & vbNewLine
        ' Assigning to the function name sets the return value.
        RegH010 = sSQL
    End Function


    ''' <summary>
    ''' Lists the distinct combinations of situation, tribute code and rate among active products in
    ''' the store with positive stock, ordered by code then rate. It uses the same operation join
    ''' and situation rule as RegH010.
    ''' </summary>
    Public Shared Function RegH020(sCodLoja As String) As String
        Dim sSQL As String
        sSQL = " SELECT" & vbNewLine
        sSQL = sSQL & " CASE WHEN ISNULL(OP.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,1) = 1 THEN '500' ELSE '060' END) ELSE ISNULL(OP.COD_SITUACAO,'') END AS COD_SITUACAO," & vbNewLine
        sSQL = sSQL & " ISNULL(OP.COD_TRIBUTACAO,'F') AS COD_TRIBUTACAO," & vbNewLine
        sSQL = sSQL & " ISNULL(OP.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO" & vbNewLine
        sSQL = sSQL & " FROM TB_PRODUTO_ESTOQUE PE" & vbNewLine
        sSQL = sSQL & " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON" & vbNewLine
        sSQL = sSQL & " PB.COD_PRODUTO = PE.COD_PRODUTO" & vbNewLine
        sSQL = sSQL & " LEFT OUTER JOIN TB_OPERACAO_FISCAL OP ON" & vbNewLine
        sSQL = sSQL & " OP.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO AND" & vbNewLine
        sSQL = sSQL & " OP.FLG_TIPO_OPERACAO = 'V'  AND" & vbNewLine
        sSQL = sSQL & " OP.FLG_OPERACAO = 'S' AND" & vbNewLine
        sSQL = sSQL & " OP.FLG_PRINCIPAL = 'S' AND" & vbNewLine
        sSQL = sSQL & " OP.COD_LOJA = PE.COD_LOJA" & vbNewLine
        sSQL = sSQL & " LEFT OUTER JOIN TB_EMPRESAS E ON" & vbNewLine
        sSQL = sSQL & " E.COD_LOJA = PE.COD_LOJA" & vbNewLine
        sSQL = sSQL & " WHERE" & vbNewLine
        sSQL = sSQL & " PE.COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND" & vbNewLine
        sSQL = sSQL & " PE.STATUS_PRODUTO = 'A' AND " & vbNewLine
        ' A null stock counts as 0 and is excluded, unlike in RegH010.
        sSQL = sSQL & " ISNULL(PE.QTA_ESTOQUE,0) > 0 " & vbNewLine
        ' The CASE is repeated exactly from the SELECT so that the selected expression counts as
        ' grouped. The regime is also a key, even though it is not selected.
        sSQL = sSQL & " GROUP BY CASE WHEN ISNULL(OP.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,1) = 1 THEN '500' ELSE '060' END) ELSE ISNULL(OP.COD_SITUACAO,'') END," & vbNewLine
        sSQL = sSQL & " 		 ISNULL(OP.COD_TRIBUTACAO,'F')," & vbNewLine
        sSQL = sSQL & " 		 ISNULL(OP.PER_TRIBUTACAO,0)," & vbNewLine
        sSQL = sSQL & " 		 ISNULL(E.COD_REGIME,1)" & vbNewLine
        sSQL = sSQL & " ORDER BY ISNULL(OP.COD_TRIBUTACAO,'F'),ISNULL(OP.PER_TRIBUTACAO,0)" & vbNewLine
        RegH020 = sSQL
    End Function

End Class
