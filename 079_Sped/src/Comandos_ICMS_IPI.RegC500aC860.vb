' Builds SQL SELECT text, one query per record layout, for two groups of documents: notes of
' models 06, 28, 29 and 66 (C500, C590) and model 59 coupons (C800, C850, C860). Every query
' starts from TB_ITENS_MOVIMENTACAO, joined to note, sale or coupon tables. Nothing runs here:
' each method returns a string for the caller to execute. Text inputs are embedded as literals
' with single quotes doubled, except RegC860's store and period, which the caller binds as
' @CODLOJA, @DTINICIAL and @DTFINAL. Child-query parameters match header-query columns: RegC590
' takes ID_NOTA2 and the note datetime, and RegC850 takes NRO_VENDA and DT_DOC from RegC800. On an
' error RegC500 rethrows, while the other builders return an empty string.
Partial Public Class Comandos_ICMS_IPI
    Public Shared Function RegC500(ByRef sDtaInicial As String, ByRef sDtaFinal As String, ByRef sCodLoja As String, sForne As String, Optional bHomol As Boolean = False) As String

        ' VL_DOC is the note total less other charges, FCP and freight, so 100 minus 5, 2 and 10
        ' gives 83. It falls back to summed item net plus IPI only when NTA.VLR_NOTA is NULL.
        ' VL_DESC likewise uses the note's two discounts and, if either is NULL, sums each item's
        ' percentage of quantity times price, truncated to cents, so 10% of 3 × 20.00 gives 6.00.
        ' VL_ICMS2 charges 12% on CST 051 lines and the item rate elsewhere, so 200.00 gives 24.00
        ' or, at 18%, 36.00. Non-'T' lines yield NULL, which SUM skips.
        Try
            ' When the note has no electronic key, CHV_NFE is assembled as 44 characters:
            ' two-digit UF code, year and month as yymm cut from the yyyymmdd date, CNPJ padded to
            ' 14, model padded to 2, series padded to 3 ('000' when blank), trimmed note number
            ' padded to 9, then '1', eight zeros and a final '0'. RIGHT keeps only the rightmost
            ' digits, so note '123' becomes '000000123' and a 10-digit number loses its first
            ' digit, the same cut used for ID_NOTA2 and NUM_DOC2.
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
                      "  ISNULL(PC.COD_CONTA_ANALITICA,'') AS COD_CTA, " & vbCrLf &
                      " CASE WHEN ISNULL(NTA.NRO_SERIE,'') = '' THEN '000' ELSE ISNULL(NTA.NRO_SERIE,'') END AS SER, " & vbCrLf &
                      " NTA.NRO_NOTA AS ID_NOTA, " & vbCrLf &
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
                      " CONVERT(VARCHAR(10),NTA.DTA_HRA_NOTA,112) AS DT_E_S, " & vbCrLf &
                      " ISNULL(NTA.VLR_NOTA - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)) - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FCP,0)) - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0)),SUM(ISNULL(IM.VLR_LIQUIDO,0))) AS VL_DOC1, " & vbCrLf &
                      " ISNULL(NTA.VLR_NOTA - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)) - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0)) - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FCP,0)),SUM(ISNULL(IM.VLR_LIQUIDO,0) + ISNULL(IM.VLR_IPI,0))) AS VL_DOC, " & vbCrLf &
                      " '0' AS  IND_PGTO,                      " & vbCrLf &
                      " ISNULL((NTA.VLR_DESCONTO + NTA.VLR_DESCONTO_GERAL),CONVERT(DECIMAL(10,2),ROUND(SUM((ISNULL(IM.VLR_DESC_TOTAL,0) * (IM.QTD_PEDIDO * IM.VLR_ITEM)) / 100),2,1))) AS VL_DESC, " & vbCrLf &
                      " '00' AS VL_ABAT_NT, " & vbCrLf &
                      " ISNULL(NTA.VLR_NOTA,SUM(ISNULL(IM.VLR_LIQUIDO,0))) AS VL_MERC1, " & vbCrLf &
                      " SUM(IM.QTD_PEDIDO * IM.VLR_ITEM) AS VL_MERC," & vbCrLf &
                      " '9' AS IND_FRT,                        " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0)) AS VL_FRT,  " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_SEGU,0)) AS VL_SEG,   " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)) AS VL_OUT_DA,        " & vbCrLf &
                      " SUM(CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' OR  ISNULL(IM.PER_TRIBUTACAO,0) = 0 THEN 0 ELSE ISNULL(IM.VLR_LIQUIDO,0) END) AS VL_BC_ICMS, " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_ICMS,SUM(CASE WHEN IM.COD_TRIBUTACAO = 'T' THEN IM.VLR_LIQUIDO ELSE 0 END))) AS VL_ICMS,            " & vbCrLf &
                      " SUM(CASE WHEN IM.COD_TRIBUTACAO = 'T' THEN CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '051' THEN (IM.VLR_LIQUIDO * 12 / 100) ELSE (IM.VLR_LIQUIDO * ISNULL(IM.PER_TRIBUTACAO,0)) / 100 END END) AS VL_ICMS2,            " & vbCrLf &
                      " CONVERT(DECIMAL(12,2),SUM(ISNULL(IM.VLR_SUBSTITUICAO,0))) AS VL_BC_ICMS_ST1, " & vbCrLf &
                      " 0 as VL_BC_ICMS_ST, " & vbCrLf &
                      " '0'  AS VL_ICMS_ST,                    " & vbCrLf &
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
                      " NTA.COD_LOJA ='" & Replace(sCodLoja, "'", "''") & "' AND " & vbCrLf &
                      " ISNULL(NTA.NRO_MODELO,'') IN ('06','28','29','66') AND " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO >='" & Replace(sDtaInicial, "'", "''") & " 00:00:00' AND " & vbCrLf &
                      " IM.DTA_MOVIMENTACAO <='" & Replace(sDtaFinal, "'", "''") & " 23:59:59' " & vbCrLf

            ' The WHERE above keeps items flagged 'R' or 'N' of the store whose note has model 06,
            ' 28, 29 or 66, from 00:00:00 of sDtaInicial to 23:59:59 of sDtaFinal, so both dates
            ' must be date-only text. Because NTA columns are tested in WHERE, items without a
            ' matching note drop out despite the outer join. A non-empty sForne is a comma list of
            ' partner codes to exclude.
            If sForne <> String.Empty Then
                RegC500 += " AND NTA.COD_RELACIONA NOT IN (" & FormatarListaSql(sForne) & ")" & vbCrLf
            End If

            ' Every non-aggregated SELECT expression must appear here, which is why the note's
            ' value fields and the account code are listed. IM.FLG_OPERACAO also splits groups, so
            ' a note whose items differ in that flag yields one row per flag; DISTINCT only merges
            ' identical rows. The fiscal operation joined above is matched on classification,
            ' movement type ('R' read as 'B'), operation flag, store, state ('F' when supplier and
            ' company states differ, else 'D', also when either is NULL) and 'S' for an
            ' 11-character document. A missing PIS or COFINS rate gives zero.
            RegC500 += " GROUP BY " & vbCrLf &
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
            ' A failure here propagates with the method name prepended to the message; the
            ' original exception is not attached as the inner exception.
            Throw New Exception("RegC500 -" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Turns a comma-separated list into the body of a SQL IN list. A quoted item has its doubled
    ''' quotes undone and is then re-escaped and requoted. An item that parses as Long is emitted as
    ''' a bare invariant number. Anything else is quoted with its quotes doubled. For example "12,
    ''' 'AB', x'y, 007" becomes 12,'AB','x''y',7, and an empty item between two commas becomes ''.
    ''' </summary>
    Private Shared Function FormatarListaSql(ByVal sLista As String) As String
        Dim itens As New System.Collections.Generic.List(Of String)
        Dim nNumero As Long
        ' Splitting is on every comma, so a comma inside a quoted item breaks it into two unquoted
        ' pieces.
        For Each sItem As String In sLista.Split(","c)
            Dim s As String = sItem.Trim()
            ' The length check keeps a lone quote from counting as both opening and closing quote.
            ' Unescaping before re-escaping stops an already doubled quote from being doubled
            ' again.
            If s.Length >= 2 AndAlso s.StartsWith("'") AndAlso s.EndsWith("'") Then
                s = s.Substring(1, s.Length - 2).Replace("''", "'")
                itens.Add("'" & s.Replace("'", "''") & "'")
            ElseIf Long.TryParse(s, nNumero) Then
                itens.Add(nNumero.ToString(System.Globalization.CultureInfo.InvariantCulture))
            Else
                itens.Add("'" & s.Replace("'", "''") & "'")
            End If
        Next
        ' An empty sLista still yields one empty item, so the result is '' rather than nothing.
        Return String.Join(",", itens.ToArray())
    End Function
    ''' <summary>
    ''' Builds the per-line breakdown of a note: uncancelled items of the store with model 06, 28,
    ''' 29 or 66, grouped by CST, CFOP and ICMS rate. sNumNota is matched against the last nine
    ''' characters of the movement number, the same shape as ID_NOTA2 from RegC500. sDtaNota is
    ''' compared for equality with the full movement datetime. With both empty, the query spans
    ''' every qualifying item of the store on all dates.
    ''' </summary>
    Public Shared Function RegC590(ByRef sNumNota As String, sDtaNota As String, ByRef sCodLoja As String) As String
        Try

            ' When an item has no CST, CST_ICMS1 is derived. Regime '1' or none gives '500' for
            ' code 'F' or missing, else '102'. Any other regime gives '060' for 'F', blank for 'I'
            ' and '000' otherwise, NULL included. CFOP keeps the item's value; otherwise 'F' items
            ' get 2403/1403 and others 2102/1102, the 2xxx form when company and note states
            ' differ. Item or note CFOP 5929 zeroes the base, ICMS and ST sums. A NULL status
            ' reads as 'Q', so only 'C' lines drop.
            RegC590 = " SELECT                                             " & vbCrLf &
                      " 'C590' AS REG_C590,                                " & vbCrLf &
                      " IM.NRO_MOVIMENTACAO, " & vbCrLf &
                      " CASE WHEN LEN(NTA.NRO_NOTA) > 9 THEN RIGHT(NTA.NRO_NOTA,9) ELSE NTA.NRO_NOTA END AS ID_NOTA2,               " & vbCrLf &
                      " CASE WHEN LEN(NTA.NRO_NOTA) > 9 THEN RIGHT(NTA.NRO_NOTA,9) ELSE NTA.NRO_NOTA END AS NUM_DOC2,               " & vbCrLf &
                      "  CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) + ' ' + CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,108) AS DTA_MOVIMENTACAO," & vbCrLf &
                      " '090' AS CST_ICMS, " & vbCrLf &
                      " CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,'1') = '1' THEN (CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN '500' ELSE '102' END) ELSE (CASE WHEN IM.COD_TRIBUTACAO = 'F' THEN '060' WHEN IM.COD_TRIBUTACAO = 'I' THEN '' ELSE '000' END )  END) ELSE ISNULL(IM.COD_SITUACAO,'') END AS CST_ICMS1,              " & vbCrLf &
                      " (CASE WHEN ISNULL(IM.NRO_CFOP,'') <> '' THEN " & vbTab & "ISNULL(IM.NRO_CFOP,'') ELSE CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN  (CASE WHEN ISNULL(E.UF,'') <> ISNULL(NTA.UF_NOTA,'') THEN '2403' ELSE '1403' END) ELSE (CASE WHEN ISNULL(E.UF,'') <> ISNULL(NTA.UF_NOTA,'') THEN '2102' ELSE '1102' END) END END) AS CFOP, " & vbCrLf &
                      " ISNULL(IM.PER_TRIBUTACAO,0) AS ALIQ_ICMS,          " & vbCrLf &
                      " SUM(ISNULL(IM.VLR_LIQUIDO,0)+ ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_OPR1," & vbCrLf &
                      " SUM(ISNULL(IM.VLR_LIQUIDO,0)+ ISNULL(IM.VLR_SUBSTITUICAO,0) + ISNULL(IM.VLR_IPI,0)) AS VL_OPR, " & vbCrLf &
                      " SUM(ISNULL(IM.VLR_LIQUIDO,0) + ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_OPR2," & vbCrLf &
                      " SUM(CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' OR ISNULL(IM.PER_TRIBUTACAO,0) = 0 THEN 0 ELSE CASE WHEN IM.NRO_CFOP = '5929' OR NTA.NRO_CFOP = '5929' THEN 0 ELSE ISNULL(IM.VLR_LIQUIDO,0) END END) AS VL_BC_ICMS,          " & vbCrLf &
                      " SUM(CASE WHEN IM.NRO_CFOP = '5929' OR NTA.NRO_CFOP = '5929' THEN 0 ELSE ISNULL(IM.VLR_ICMS,0) END) AS VL_ICMS,                " & vbCrLf &
                      " SUM(CASE WHEN IM.NRO_CFOP = '5929' OR NTA.NRO_CFOP = '5929' THEN 0 ELSE CASE WHEN IM.COD_TRIBUTACAO = 'T' THEN (CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '051' THEN CONVERT(DECIMAL(12,2),(IM.VLR_LIQUIDO * 12 / 100)) ELSE CONVERT(DECIMAL(12,2),(IM.VLR_LIQUIDO * ISNULL(IM.PER_TRIBUTACAO,0)) / 100) END) ELSE 0 END END) AS VL_ICMS2, " & vbCrLf &
                      " SUM(CASE WHEN IM.NRO_CFOP = '5929' OR NTA.NRO_CFOP = '5929' THEN 0 ELSE ((IM.VLR_LIQUIDO * IM.PER_TRIBUTACAO )/ 100) END)  AS VL_ICMS1," & vbCrLf &
                      " SUM(CASE WHEN IM.NRO_CFOP = '5929' OR NTA.NRO_CFOP = '5929' THEN 0 ELSE ISNULL(IM.VLR_SUBSTITUICAO,0) END ) AS VL_BC_ICMS_ST1," & vbCrLf &
                      " 0 AS VL_BC_ICMS_ST, " & vbCrLf &
                      " '0' AS VL_ICMS_ST,                                 " & vbCrLf &
                      " '0' AS VL_RED_BC,                                  " & vbCrLf &
                      " SUM(ISNULL(IM.VLR_IPI,0)) AS VL_IPI,               " & vbCrLf &
                      " '' AS COD_OBS                                      " & vbCrLf &
                      " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM             " & vbCrLf &
                      " LEFT OUTER JOIN TB_NOTA (NOLOCK) NTA ON " & vbCrLf &
                      " NTA.COD_LOJA = IM.COD_LOJA AND        " & vbCrLf &
                      " NTA.NRO_NOTA = IM.NRO_MOVIMENTACAO AND " & vbCrLf &
                      " NTA.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO " & vbCrLf &
                      " LEFT OUTER JOIN TB_EMPRESAS E (NOLOCK) ON " & vbCrLf &
                      " E.COD_LOJA = IM.COD_LOJA " & vbCrLf &
                      " WHERE                                              " & vbCrLf &
                      " IM.COD_LOJA ='" & Replace(sCodLoja, "'", "''") & "' AND                " & vbCrLf &
                      " ISNULL(NTA.NRO_MODELO,'') IN ('06','28','29','66') AND " & vbCrLf &
                      " ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'C'        " & vbCrLf

            ' Two movement numbers sharing their last nine characters both match this filter; they
            ' stay on separate rows because IM.NRO_MOVIMENTACAO is grouped.
            If sNumNota <> String.Empty Then
                RegC590 += " AND RIGHT(IM.NRO_MOVIMENTACAO,9) ='" & Replace(sNumNota, "'", "''") & "' " & vbCrLf
            End If

            ' This is exact datetime equality, so a date-only value matches only movements stamped
            ' at midnight.
            If sDtaNota <> String.Empty Then
                RegC590 += " AND IM.DTA_MOVIMENTACAO = '" & Replace(sDtaNota, "'", "''") & "' " & vbCrLf
            End If

            ' The derived CST and CFOP expressions are repeated verbatim because SQL Server cannot
            ' group by a select alias. E.COD_REGIME is grouped too, although it is not selected.
            RegC590 += " GROUP BY  " & vbCrLf &
                       " IM.NRO_MOVIMENTACAO, " & vbCrLf &
                       " CASE WHEN LEN(NTA.NRO_NOTA) > 9 THEN RIGHT(NTA.NRO_NOTA,9) ELSE NTA.NRO_NOTA END,               " & vbCrLf &
                       " CASE WHEN LEN(NTA.NRO_NOTA) > 9 THEN RIGHT(NTA.NRO_NOTA,9) ELSE NTA.NRO_NOTA END,               " & vbCrLf &
                       "  CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) + ' ' + CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,108)," & vbCrLf &
                       " E.COD_REGIME, " & vbCrLf &
                       " CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,'1') = '1' THEN (CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN '500' ELSE '102' END) ELSE (CASE WHEN IM.COD_TRIBUTACAO = 'F' THEN '060' WHEN IM.COD_TRIBUTACAO = 'I' THEN '' ELSE '000' END )  END) ELSE ISNULL(IM.COD_SITUACAO,'') END,                        " & vbCrLf &
                       " (CASE WHEN ISNULL(IM.NRO_CFOP,'') <> '' THEN " & vbTab & "ISNULL(IM.NRO_CFOP,'') ELSE CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN  (CASE WHEN ISNULL(E.UF,'') <> ISNULL(NTA.UF_NOTA,'') THEN '2403' ELSE '1403' END) ELSE (CASE WHEN ISNULL(E.UF,'') <> ISNULL(NTA.UF_NOTA,'') THEN '2102' ELSE '1102' END) END END),                            " & vbCrLf &
                       " ISNULL(IM.PER_TRIBUTACAO,0) " & vbCrLf

        Catch ex As Exception
            ' A failure yields an empty string instead of an exception, so callers must check for
            ' it before executing.
            RegC590 = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Builds one row per model 59 coupon of the store in the period. Items are joined to their
    ''' sale by store, datetime and number, then to that sale's coupon, and summed. PIS and COFINS
    ''' rates come from the item's own codes, not from a fiscal-operation lookup. The period bounds
    ''' get 00:00:00 and 23:59:59 appended. NRO_VENDA and DT_DOC carry the sale number and yyyymmdd
    ''' day in the form RegC850 expects.
    ''' </summary>
    Public Shared Function RegC800(ByRef sDtaInicial As String, ByRef sDtaFinal As String, ByRef sCodLoja As String, Optional bHomol As Boolean = False) As String
        Try
            ' NR_SAT and CHV_CFE both drop the first three characters of KEY_ACESSO. VL_DESC uses
            ' MAX because the coupon discount repeats on every joined item row. Requiring
            ' CF.NRO_MODELO = '59' in WHERE discards items whose sale or coupon is missing,
            ' despite the outer joins. The NOT IN status test also drops items whose status is
            ' NULL, unlike RegC590.
            RegC800 = " SELECT                                                                " & vbCrLf &
                      " 'C800' AS REG_C800,                                                   " & vbCrLf &
                      " CF.NRO_MODELO AS COD_MOD,                                             " & vbCrLf &
                      " '00' AS COD_SIT,                                                      " & vbCrLf &
                      " CF.NRO_CONTROLE AS NUM_CFE,                                           " & vbCrLf &
                      " IM.NRO_MOVIMENTACAO AS NRO_VENDA ,                                    " & vbCrLf &
                      " CONVERT(VARCHAR(10),CF.DTA_HRA_VENDA,112) AS DT_DOC,                  " & vbCrLf &
                      " SUM(IM.VLR_LIQUIDO) AS VL_CFE,                                        " & vbCrLf &
                      " SUM((IM.VLR_LIQUIDO * PS.PER_PIS)/100) AS VL_PIS,                     " & vbCrLf &
                      " SUM((IM.VLR_LIQUIDO * COF.PER_COFINS) / 100) AS VL_COFINS,            " & vbCrLf &
                      " ISNULL(CF.NRO_CNPJ,'') AS  CNPJ_CPF,                                  " & vbCrLf &
                      "  SUBSTRING(CF.KEY_ACESSO,4,LEN(CF.KEY_ACESSO)) AS NR_SAT,             " & vbCrLf &
                      "  SUBSTRING(CF.KEY_ACESSO,4,LEN(CF.KEY_ACESSO)) AS CHV_CFE,            " & vbCrLf &
                      " MAX(CF.VLR_DESC) AS VL_DESC,                                          " & vbCrLf &
                      " SUM(IM.VLR_ITEM * IM.QTD_PEDIDO) AS VL_MERC,                          " & vbCrLf &
                      " 0 AS VL_OUT_DA,                                                       " & vbCrLf &
                      " SUM(IM.VLR_ICMS) AS VL_ICMS,                                          " & vbCrLf &
                      " 0 AS VL_PIS_ST,                                                       " & vbCrLf &
                      " 0 AS VL_COFINS_ST                                                     " & vbCrLf &
                      " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM                                " & vbCrLf &
                      " LEFT OUTER JOIN TB_VENDAS (NOLOCK) VD ON                              " & vbCrLf &
                      "      VD.COD_LOJA = IM.COD_LOJA And                                    " & vbCrLf &
                      "      VD.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO And                       " & vbCrLf &
                      "      VD.NRO_VENDA = IM.NRO_MOVIMENTACAO                               " & vbCrLf &
                      " LEFT OUTER JOIN TB_TERMINAL T (NOLOCK) ON " & vbCrLf &
                      " T.COD_TERMINAL = VD.COD_TERMINAL AND " & vbCrLf &
                      " T.COD_LOJA = VD.COD_LOJA " & vbCrLf &
                      " LEFT OUTER JOIN TB_CFEC (NOLOCK) CF ON                                " & vbCrLf &
                      "      CF.COD_LOJA = VD.COD_LOJA And                                    " & vbCrLf &
                      "      CF.DTA_HRA_VENDA = VD.DTA_HRA_VENDA AnD                          " & vbCrLf &
                      "      CF.NRO_VENDA = VD.NRO_VENDA                                      " & vbCrLf &
                      " LEFT OUTER JOIN TB_PIS (NOLOCK)  PS ON                                " & vbCrLf &
                      "      PS.COD_PIS = IM.COD_PIS And                                      " & vbCrLf &
                      "      PS.FLAG_PIS = IM.FLG_PIS                                         " & vbCrLf &
                      " LEFT OUTER JOIN TB_COFINS (NOLOCK) COF ON                             " & vbCrLf &
                      "      COF.COD_COFINS = IM.COD_COFINS And                               " & vbCrLf &
                      "      COF.FLAG_COFINS = IM.FLG_COFINS                                  " & vbCrLf &
                      " WHERE                                                                 " & vbCrLf &
                      vbTab & "     IM.COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND                             " & vbCrLf &
                      vbTab & "     IM.DTA_MOVIMENTACAO >='" & Replace(sDtaInicial, "'", "''") & " 00:00:00' AND         " & vbCrLf &
                      "      IM.DTA_MOVIMENTACAO <= '" & Replace(sDtaFinal, "'", "''") & " 23:59:59' AND          " & vbCrLf &
                      vbTab & "     CF.NRO_MODELO ='59'  AND                                         " & vbCrLf &
                      "      IM.STS_ITEM_MOVIMENTACAO NOT IN ('C')                            " & vbCrLf

            ' With bHomol set, terminals flagged 'H' are excluded. Because the comparison is not
            ' NULL-aware, sales with no terminal row or a NULL flag are excluded as well.
            If bHomol Then
                RegC800 += " AND T.FLG_TIPO_TERMINAL <> 'H' " & vbCrLf
            End If

            ' Grouping by the coupon's identifying columns and KEY_ACESSO gives one row per
            ' coupon; the SUBSTRING columns are valid because KEY_ACESSO itself is grouped.
            RegC800 += " GROUP BY                                                              " & vbCrLf &
                       "      CF.NRO_MODELO,                                                   " & vbCrLf &
                       "      CF.NRO_CONTROLE,                                                 " & vbCrLf &
                       "      IM.NRO_MOVIMENTACAO,                                             " & vbCrLf &
                       "      CONVERT(VARCHAR(10),CF.DTA_HRA_VENDA,112),                       " & vbCrLf &
                       "      ISNULL(CF.NRO_CNPJ,''),                                          " & vbCrLf &
                       "      CF.KEY_ACESSO                                                    " & vbCrLf

        Catch ex As Exception
            ' As in RegC590, an empty string signals failure.
            RegC800 = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Builds the lines of one coupon: uncancelled items with the given sale number and store on
    ''' the day sDtaVenda, summed per CST, CFOP and ICMS rate. The movement datetime is converted to
    ''' yyyymmdd text for the comparison, so sDtaVenda must use that format, as DT_DOC from RegC800
    ''' does. VL_BC_ICMS and COD_OBS are fixed at zero.
    ''' </summary>
    Public Shared Function RegC850(ByRef sCodLoja As String, ByRef sNroVenda As String, sDtaVenda As String) As String

        Try
            ' Rows carry no sale number or day, so the caller must keep track of which coupon they
            ' belong to.
            RegC850 = "  SELECT                                         " & vbCrLf &
                      " 'C850' AS REG_C850,                             " & vbCrLf &
                      " IM.COD_SITUACAO AS CST_ICMS,                    " & vbCrLf &
                      " IM.NRO_CFOP AS CFOP,                            " & vbCrLf &
                      " IM.PER_TRIBUTACAO AS ALIQ_ICMS,                 " & vbCrLf &
                      " SUM(IM.VLR_LIQUIDO) AS VL_OPR,                  " & vbCrLf &
                      " 0 AS VL_BC_ICMS,                                " & vbCrLf &
                      " SUM(IM.VLR_ICMS) AS VL_ICMS,                    " & vbCrLf &
                      " 0 AS COD_OBS                                    " & vbCrLf &
                      " FROM  TB_ITENS_MOVIMENTACAO (NOLOCK) IM         " & vbCrLf &
                      " WHERE                                           " & vbCrLf &
                      " IM.NRO_MOVIMENTACAO ='" & Replace(sNroVenda, "'", "''") & "' AND    " & vbCrLf &
                      " IM.COD_LOJA ='" & Replace(sCodLoja, "'", "''") & "' AND             " & vbCrLf &
                      " CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) = '" & Replace(sDtaVenda, "'", "''") & "' AND " & vbCrLf &
                      " IM.STS_ITEM_MOVIMENTACAO NOT IN ('C')           " & vbCrLf &
                      " GROUP BY                                        " & vbCrLf &
                      vbTab & "IM.COD_SITUACAO,                                " & vbCrLf &
                      " IM.NRO_CFOP,                                    " & vbCrLf &
                      " IM.PER_TRIBUTACAO                               " & vbCrLf

        Catch ex As Exception
            RegC850 = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Batch form of the C850 query. With sDtInicial set, it covers every item of the store from
    ''' sDtInicial to 23:59:59 of sDtFinal. Otherwise it falls back to one sale, as in the other
    ''' overload, and with neither it spans all dates. DT_DOC and the movement number are selected
    ''' and grouped, so each row can be matched to its coupon from RegC800 and totals of different
    ''' coupons stay apart.
    ''' </summary>
    Public Shared Function RegC850(sCodLoja As String, ByRef sNroVenda As String, sDtaVenda As String, sDtInicial As String, sDtFinal As String) As String

        Try
            ' The clause ends with AND so each optional filter can follow; every appended fragment
            ' also ends in AND, and the status test closes the chain.
            RegC850 = "  SELECT                                         " & vbCrLf &
                      " 'C850' AS REG_C850,                             " & vbCrLf &
                      " CONVERT(VARCHAR(10),IM.DTA_MOVIMENTACAO,112) AS DT_DOC, " & vbCrLf &
                      " IM.NRO_MOVIMENTACAO, " & vbCrLf &
                      " IM.COD_SITUACAO AS CST_ICMS,                    " & vbCrLf &
                      " IM.NRO_CFOP AS CFOP,                            " & vbCrLf &
                      " IM.PER_TRIBUTACAO AS ALIQ_ICMS,                 " & vbCrLf &
                      " SUM(IM.VLR_LIQUIDO) AS VL_OPR,                  " & vbCrLf &
                      " 0 AS VL_BC_ICMS,                                " & vbCrLf &
                      " SUM(IM.VLR_ICMS) AS VL_ICMS,                    " & vbCrLf &
                      " 0 AS COD_OBS                                    " & vbCrLf &
                      " FROM  TB_ITENS_MOVIMENTACAO (NOLOCK) IM         " & vbCrLf &
                      " WHERE                                           " & vbCrLf &
                      " IM.COD_LOJA ='" & Replace(sCodLoja, "'", "''") & "' AND             " & vbCrLf

            ' Only the end bound gets a time appended, so sDtInicial is compared as given.
            ' sNroVenda and sDtaVenda are ignored whenever sDtInicial is set.
            If sDtInicial <> String.Empty Then
                RegC850 += " IM.DTA_MOVIMENTACAO >= '" & Replace(sDtInicial, "'", "''") & "' AND " & vbCrLf &
                           " IM.DTA_MOVIMENTACAO <= '" & Replace(sDtFinal, "'", "''") & " 23:59:59' AND " & vbCrLf
            ElseIf sNroVenda <> String.Empty Then
                ' sDtaVenda is compared with the yyyymmdd text of the movement datetime.
                RegC850 += " IM.NRO_MOVIMENTACAO ='" & Replace(sNroVenda, "'", "''") & "' AND    " & vbCrLf &
                           " CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) = '" & Replace(sDtaVenda, "'", "''") & "' AND " & vbCrLf
            End If

            RegC850 += " IM.STS_ITEM_MOVIMENTACAO NOT IN ('C')           " & vbCrLf &
                       " GROUP BY                                        " & vbCrLf &
                       " CONVERT(VARCHAR(10),IM.DTA_MOVIMENTACAO,112), " & vbCrLf &
                       " IM.NRO_MOVIMENTACAO, " & vbCrLf &
                       vbTab & "IM.COD_SITUACAO,                                " & vbCrLf &
                       " IM.NRO_CFOP,                                    " & vbCrLf &
                       " IM.PER_TRIBUTACAO                               " & vbCrLf

        Catch ex As Exception
            RegC850 = String.Empty
        End Try

    End Function

    Public Shared Function RegC860(Optional sNroSat As String = "") As String

        Try
            ' DOC_INI and DOC_FIM are the lowest and highest control numbers of the store's
            ' model 59 coupons of the same series on that calendar day. They ignore the period
            ' filters. For example, coupons 101 to 140 on one day give 101 and 140. DISTINCT
            ' collapses the result to one row per series and day.
            RegC860 = " SELECT DISTINCT                             " & vbCrLf &
                      " 'C860' AS REG_C860,                                   " & vbCrLf &
                      " CFE.NRO_MODELO AS COD_MOD,                            " & vbCrLf &
                      " CFE.NRO_SERIE AS NR_SAT,                              " & vbCrLf &
                      " CONVERT(VARCHAR(10),CFE.DTA_HRA_VENDA,112) AS DT_DOC, " & vbCrLf &
                      "     (SELECT MIN(CC.NRO_CONTROLE)                      " & vbCrLf &
                      "     FROM TB_CFEC CC                                   " & vbCrLf &
                      "     WHERE                                             " & vbCrLf &
                      "     CC.COD_LOJA =@CODLOJA AND                         " & vbCrLf &
                      "     CC.NRO_MODELO ='59' AND                           " & vbCrLf &
                      "     CC.NRO_SERIE = CFE.NRO_SERIE AND                  " & vbCrLf &
                      "     CONVERT(VARCHAR(10),CC.DTA_HRA_VENDA,112) = CONVERT(VARCHAR(10),CFE.DTA_HRA_VENDA,112)) AS DOC_INI," & vbCrLf &
                      "     (SELECT MAX(CC.NRO_CONTROLE)                      " & vbCrLf &
                      "     FROM TB_CFEC CC                                   " & vbCrLf &
                      "     WHERE                                             " & vbCrLf &
                      "     CC.COD_LOJA =@CODLOJA AND                         " & vbCrLf &
                      "     CC.NRO_MODELO ='59' AND                           " & vbCrLf &
                      "     CC.NRO_SERIE = CFE.NRO_SERIE AND                  " & vbCrLf &
                      "     CONVERT(VARCHAR(10),CC.DTA_HRA_VENDA,112) = CONVERT(VARCHAR(10),CFE.DTA_HRA_VENDA,112)) AS DOC_FIM" & vbCrLf &
                      "     FROM TB_CFEC CFE                                  " & vbCrLf &
                      " WHERE                                                 " & vbCrLf &
                      " CFE.COD_LOJA =@CODLOJA AND                            " & vbCrLf &
                      " CFE.NRO_MODELO ='59'                                  " & vbCrLf

            ' An empty or Nothing sNroSat keeps every series; otherwise only coupons of that
            ' series are reported.
            If Not String.IsNullOrEmpty(sNroSat) Then
                RegC860 += " AND CFE.NRO_SERIE ='" & Replace(sNroSat, "'", "''") & "'" & vbCrLf
            End If

            ' Newest day first; rows of different series on the same day have no set order among
            ' themselves.
            RegC860 += " AND CFE.DTA_HRA_VENDA >=@DTINICIAL " & vbCrLf &
                       " AND CFE.DTA_HRA_VENDA <= @DTFINAL  " & vbCrLf &
                       " ORDER BY                           " & vbCrLf &
                       " CONVERT(VARCHAR(10),CFE.DTA_HRA_VENDA,112) DESC " & vbCrLf

        Catch ex As Exception
            ' Failure gives an empty string, the same signal the other coupon builders use.
            RegC860 = String.Empty
        End Try

    End Function


End Class
