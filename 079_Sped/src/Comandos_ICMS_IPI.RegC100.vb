' Builds the SQL Server text that selects document-level rows tagged 'C100' for one store and date
' range. The text is five SELECT statements appended one after another: incoming notes, outgoing
' notes whose NRO_CFOP is '5929', other outgoing model-55 notes to clients, model-65 documents
' from TB_CFEC, and remaining model-55 movements. RegC100 escapes the store and date arguments and
' splices them into every WHERE clause. It calls ListaValoresSql to turn the comma-separated
' sForne text into a NOT IN list, used by the first statement only. The optional bHomol flag adds
' a terminal test to the third and fourth statements, and the finished text is returned rather
' than run.
Imports System.Collections.Generic
Imports Conexao.SQL
Imports Conexao.FuncoesGerais

Partial Public Class Comandos_ICMS_IPI

    ''' <summary>
    ''' Turns comma-separated text into the body of a SQL IN list. Items made only of ASCII digits
    ''' go in bare, and every other item becomes a quoted literal with its single quotes doubled.
    ''' Items already wrapped in quotes are unwrapped first, so both AB and 'AB' yield 'AB'. For
    ''' example, 12, 'AB', O'Neil gives 12,'AB','O''Neil'. Empty input gives '' (one empty literal),
    ''' never an empty list, because splitting empty text still yields one empty item.
    ''' </summary>
    Private Shared Function ListaValoresSql(ByVal sLista As String) As String
        ' Collects the rendered items in input order. Duplicates are kept as they come, and an IN
        ' list accepts them.
        Dim itens As New List(Of String)
        ' The split ignores quotes, so a comma inside a quoted value cuts it. For example, 'a,b'
        ' gives the pieces 'a and b'. Neither piece both starts and ends with a quote, so they
        ' render as '''a' and 'b'''.
        For Each sItem As String In sLista.Split(","c)
            ' Spaces around each item are removed, so the input 1, 2 gives 1,2. Spaces inside a
            ' quoted value survive, so ' a ' keeps its inner spaces.
            Dim s As String = sItem.Trim()
            ' Two characters is the shortest text that both opens and closes with a quote. Without
            ' the length check, a lone ' would count as quoted and Substring(1, -1) would throw.
            If s.Length >= 2 AndAlso s.StartsWith("'") AndAlso s.EndsWith("'") Then
                ' Strips the outer quotes and turns doubled quotes back into single ones. For
                ' example, 'x''y' becomes x'y, and '' becomes the empty string.
                s = s.Substring(1, s.Length - 2).Replace("''", "'")
                ' Re-escapes every quote, so x'y becomes 'x''y'. A quote left unpaired inside, as
                ' in 'a'b', is doubled too and gives 'a''b'. The literal therefore ends only at
                ' the closing quote added here.
                itens.Add("'" & s.Replace("'", "''") & "'")
            Else
                ' Starts as True only for non-empty text. An empty item, such as the one after the
                ' trailing comma in 1, therefore takes the quoted path and renders as '', giving
                ' 1,''.
                Dim bNumero As Boolean = s.Length > 0
                ' Scans every character of the item; a single non-digit anywhere makes the whole
                ' item text.
                For Each c As Char In s
                    ' Only the ASCII characters 0 to 9 count. Signs, decimal points and digits
                    ' from other scripts make the item quoted: -5 gives '-5' and 1.5 gives '1.5',
                    ' while 007 stays bare as 007.
                    If c < "0"c OrElse c > "9"c Then bNumero = False
                Next
                ' Bare digits are emitted unchanged, leading zeros included. Anything else is
                ' wrapped and escaped exactly as in the quoted branch, so O'Neil gives 'O''Neil'.
                itens.Add(If(bNumero, s, "'" & s.Replace("'", "''") & "'"))
            End If
        Next
        ' Joins with commas and no spaces, keeping input order. RegC100 supplies the surrounding
        ' parentheses after NOT IN.
        Return String.Join(",", itens)
    End Function

    ''' <summary>
    ''' Builds the batch from five SELECT statements. sCodLoja, sDtaInicial and sDtaFinal are read
    ''' but never assigned, so ByRef leaves the caller's variables unchanged. The store code filters
    ''' TB_NOTA.COD_LOJA in the first two statements and TB_ITENS_MOVIMENTACAO.COD_LOJA in the other
    ''' three. sForne excludes COD_RELACIONA values from the first statement only. bHomol, False
    ''' when omitted, adds the terminal test to the third and fourth statements only. Each date is
    ''' expected as date-only text, since a time of day is appended to it.
    ''' </summary>
    Public Shared Function RegC100(ByRef sDtaInicial As String, ByRef sDtaFinal As String,
                                   ByRef sCodLoja As String, sForne As String, Optional bHomol As Boolean = False) As String

        ' Holds the batch as it grows. Each CMD &= below appends in order, so the statements, and
        ' the result sets they produce when the batch runs, come out as incoming, 5929, other
        ' sales, model 65, movements. Each block opens with a '--' T-SQL line comment, and the
        ' vbNewLine after it keeps the following SELECT from being swallowed by that comment.
        Dim CMD As String

        ' All text building sits inside this Try, so a failure at any step surfaces through the
        ' single wrapper in the Catch below.
        Try

            ' Single quotes are doubled before the store code is placed between quotes in the
            ' WHERE clauses. A value such as AB'C becomes 'AB''C' in the SQL and still compares as
            ' AB'C. All five statements reuse this one escaped copy.
            Dim sLoja As String = Replace(sCodLoja, "'", "''")
            ' The escaped start date gets ' 00:00:00' appended, so the lower bound is the first
            ' second of that day. The text must be a form SQL Server can convert to a datetime
            ' when followed by that time, otherwise the conversion raises an error when the batch
            ' runs.
            Dim sInicio As String = Replace(sDtaInicial, "'", "''")
            ' The end date gets ' 23:59:59' appended, so the range includes the final day up to
            ' its last whole second. If the column stores fractions of a second, a value after
            ' 23:59:59 on that day lies past the bound. The same pair of bounds is applied to
            ' IM.DTA_MOVIMENTACAO in every statement.
            Dim sFim As String = Replace(sDtaFinal, "'", "''")

            ' First statement: incoming notes built from item rows with FLG_MOVIMENTACAO 'R',
            ' joined to TB_NOTA on store, number and exact timestamp. The WHERE test on
            ' NTA.COD_LOJA discards items with no note. Models 06, 21, 22, 28, 29 and 66 are left
            ' out, while a NULL model passes. When KEY_ELETRONICA is empty, CHV_NFE is assembled
            ' in 2+4+14+2+3+9+1+8+1 = 44 characters: the padded UF code, characters 3 to 6 of the
            ' yyyymmdd date, the CNPJ padded to 14, the model, the series, the note number padded
            ' to 9, then a fixed '1', eight zeros and '0'.
            CMD = " ------------------- ENTRADA NF-E 55  ---------------------  " & vbNewLine &
                  " Select DISTINCT                        " & vbNewLine &
                  " 'C100' AS REG_C100,                    " & vbNewLine &
                  " '0' AS IND_OPER, " & vbNewLine &
                  " '1' AS IND_EMIT, " & vbNewLine &
                  " NTA.DTA_HRA_NOTA,                      " & vbNewLine &
                  " NTA.COD_RELACIONA AS COD_PART,         " & vbNewLine &
                  " '55' AS COD_MOD,                       " & vbNewLine &
                  " '00'  AS COD_SIT,                      " & vbNewLine &
                  " CASE WHEN ISNULL(NTA.NRO_SERIE,'') = '' THEN '000' ELSE ISNULL(NTA.NRO_SERIE,'') END AS SER, " & vbNewLine &
                  " CASE WHEN LEN(NTA.NRO_NOTA) > 9 THEN RIGHT(NTA.NRO_NOTA,9) ELSE NTA.NRO_NOTA END AS ID_NOTA,               " & vbNewLine &
                  " CASE WHEN LEN(NTA.NRO_NOTA) > 9 THEN RIGHT(NTA.NRO_NOTA,9) ELSE NTA.NRO_NOTA END AS NUM_DOC,               " & vbNewLine &
                  " IM.FLG_MOVIMENTACAO, " & vbNewLine &
                  " NTA.KEY_ELETRONICA  AS CHV_NFE1,       " & vbNewLine &
                  " CASE WHEN ISNULL(NTA.KEY_ELETRONICA,'') = '' THEN " & vbNewLine &
                  "       RIGHT('00' + ISNULL(U.COD_UF,''), 2) + " & vbNewLine &
                  "       SUBSTRING(REPLACE(CONVERT(VARCHAR,NTA.DTA_HRA_NOTA,112), '-', ''),3, 4) + " & vbNewLine &
                  "       RIGHT('00000000000000' + ISNULL(NTA.NRO_CNPJ,''), 14) + " & vbNewLine &
                  "       RIGHT('55' + ISNULL(NTA.NRO_MODELO,''), 2) + " & vbNewLine &
                  "       RIGHT('000' + CASE WHEN ISNULL(NTA.NRO_SERIE,'') = '' THEN '000' ELSE ISNULL(NTA.NRO_SERIE,'') END, 3) + " & vbNewLine &
                  "       RIGHT('000000000' + RTRIM(LTRIM(NTA.NRO_NOTA)), 9) + " & vbNewLine &
                  "       '1' + " & vbNewLine &
                  "       '00000000' + " & vbNewLine &
                  "       '0' ELSE ISNULL(NTA.KEY_ELETRONICA,'') END CHV_NFE, " & vbNewLine &
                  " CONVERT(VARCHAR(10),NTA.DTA_EMISSAO,112) AS DT_DOC, " & vbNewLine &
                  " CONVERT(VARCHAR(10),NTA.DTA_HRA_NOTA,112) AS DT_E_S, " & vbNewLine &
                  " ISNULL(NTA.VLR_NOTA - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)) - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FCP,0)) - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0)),SUM(ISNULL(IM.VLR_LIQUIDO,0))) AS VL_DOC1, " & vbNewLine &
                  " ISNULL(NTA.VLR_NOTA - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)) - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0)) - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FCP,0)),SUM(ISNULL(IM.VLR_LIQUIDO,0) + ISNULL(IM.VLR_IPI,0))) AS VL_DOC, " & vbNewLine &
                  " '0' AS  IND_PGTO,                      " & vbNewLine &
                  " ISNULL((NTA.VLR_DESCONTO + NTA.VLR_DESCONTO_GERAL),CONVERT(DECIMAL(10,2),ROUND(SUM((ISNULL(IM.VLR_DESC_TOTAL,0) * (IM.QTD_PEDIDO * IM.VLR_ITEM)) / 100),2,1))) AS VL_DESC, " & vbNewLine &
                  " '00' AS VL_ABAT_NT, " & vbNewLine &
                  " ISNULL(NTA.VLR_NOTA,SUM(ISNULL(IM.VLR_LIQUIDO,0))) AS VL_MERC1, " & vbNewLine &
                  " SUM(IM.QTD_PEDIDO * IM.VLR_ITEM) AS VL_MERC2," & vbNewLine &
                  " SUM((IM.QTD_PEDIDO * IM.VLR_ITEM) + ISNULL(IM.VLR_OUTROS,0) + ISNULL(IM.VLR_FRETE,0) + ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_MERC," & vbNewLine &
                  " '9' AS IND_FRT,                        " & vbNewLine &
                  " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0)) AS VL_FRT,  " & vbNewLine &
                  " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_SEGU,0)) AS VL_SEG,   " & vbNewLine &
                  " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)) AS VL_OUT_DA,        " & vbNewLine &
                  " SUM(CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' OR  ISNULL(IM.PER_TRIBUTACAO,0) = 0 THEN 0 ELSE ISNULL(IM.VLR_LIQUIDO,0) END) AS VL_BC_ICMS, " & vbNewLine &
                  " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_ICMS,SUM(CASE WHEN IM.COD_TRIBUTACAO = 'T' THEN IM.VLR_LIQUIDO ELSE 0 END))) AS VL_ICMS,            " & vbNewLine &
                  " SUM(CASE WHEN IM.COD_TRIBUTACAO = 'T' THEN CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '051' THEN (IM.VLR_LIQUIDO * 12 / 100) ELSE (IM.VLR_LIQUIDO * ISNULL(IM.PER_TRIBUTACAO,0)) / 100 END END) AS VL_ICMS2,            " & vbNewLine &
                  " CONVERT(DECIMAL(12,2),SUM(ISNULL(IM.VLR_SUBSTITUICAO,0))) AS VL_BC_ICMS_ST1, " & vbNewLine &
                  " 0 as VL_BC_ICMS_ST, " & vbNewLine &
                  " '0'  AS VL_ICMS_ST,                    " & vbNewLine &
                  " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_IPI,0))   AS VL_IPI,  " & vbNewLine &
                  " SUM(CONVERT(DECIMAL(12,2),ISNULL((IM.VLR_LIQUIDO * P.PER_PIS) /100,0))) AS VL_PIS, " & vbNewLine &
                  " SUM(CONVERT(DECIMAL(12,2),ISNULL((IM.VLR_LIQUIDO * CF.PER_COFINS /100),0))) AS VL_COFINS, " & vbNewLine &
                  " '0' AS VL_PIS_ST,                      " & vbNewLine &
                  " '0' AS VL_COFINS_ST                    " & vbNewLine &
                  " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM  " & vbNewLine &
                  " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON " & vbNewLine &
                  " PB.COD_PRODUTO = IM.COD_PRODUTO       " & vbNewLine &
                  " LEFT OUTER JOIN TB_CLASSIFICACAO CL ON" & vbNewLine &
                  " CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO               " & vbNewLine &
                  " LEFT OUTER JOIN TB_NOTA(NOLOCK) NTA ON " & vbNewLine &
                  " NTA.COD_LOJA = IM.COD_LOJA And        " & vbNewLine &
                  " NTA.NRO_NOTA = IM.NRO_MOVIMENTACAO And" & vbNewLine &
                  " NTA.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO" & vbNewLine &
                  " LEFT OUTER JOIN TB_EMPRESAS E ON" & vbNewLine &
                  " E.COD_LOJA = IM.COD_LOJA" & vbNewLine &
                  " LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) FA ON               " & vbNewLine &
                  " FA.COD_FABRICANTE = NTA.COD_RELACIONA                " & vbNewLine &
                  " LEFT OUTER JOIN TB_UF U ON             " & vbNewLine &
                  " U.UF = NTA.UF_NOTA " & vbNewLine &
                  " LEFT OUTER JOIN TB_OPERACAO_FISCAL OPF ON                  " & vbNewLine &
                  " OPF.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO And          " & vbNewLine &
                  " OPF.FLG_TIPO_OPERACAO = (CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN 'B' ELSE IM.FLG_MOVIMENTACAO END)  AND" & vbNewLine &
                  " OPF.FLG_OPERACAO = IM.FLG_OPERACAO And" & vbNewLine &
                  " OPF.COD_LOJA = IM.COD_LOJA  AND" & vbNewLine &
                  " OPF.FLG_ESTADO = (CASE WHEN FA.UF <> E.UF THEN 'F' ELSE 'D' END) AND" & vbNewLine &
                  " OPF.FLG_CGCPF = (CASE WHEN LEN(ISNULL(FA.CNPJCPF,'')) = 11 THEN 'S' ELSE 'N' END)    " & vbNewLine &
                  " LEFT OUTER JOIN TB_PIS (NOLOCK) P ON   " & vbNewLine &
                  " P.COD_PIS = OPF.COD_PIS And           " & vbNewLine &
                  " P.FLAG_PIS = OPF.FLG_PIS              " & vbNewLine &
                  " LEFT OUTER JOIN TB_COFINS (NOLOCK) CF ON                   " & vbNewLine &
                  " CF.COD_COFINS = OPF.COD_COFINS And    " & vbNewLine &
                  " CF.FLAG_COFINS = OPF.FLG_COFINS                                 " & vbNewLine &
                  " WHERE                                                      " & vbNewLine &
                  " IM.FLG_MOVIMENTACAO = 'R'   AND                            " & vbNewLine &
                  " NTA.COD_LOJA ='" & sLoja & "'    AND                    " & vbNewLine &
                  " ISNULL(NTA.NRO_MODELO,'') NOT IN ('06','21','22','28','29','66') AND " & vbNewLine &
                  " IM.DTA_MOVIMENTACAO >='" & sInicio & " 00:00:00' AND   " & vbNewLine &
                  " IM.DTA_MOVIMENTACAO <='" & sFim & " 23:59:59' " & vbNewLine

            ' Applies only to the first statement. It must be appended here, before that
            ' statement's GROUP BY, so that it extends the WHERE clause. In Visual Basic a Nothing
            ' string equals String.Empty, so both Nothing and "" skip the filter. Whitespace alone
            ' does not skip it: ListaValoresSql then yields '' and the test becomes NOT IN ('').
            ' While the filter is present, a note whose COD_RELACIONA is NULL is dropped as well,
            ' because NOT IN against NULL is not true. For example, 12, 'AB' gives NOT IN
            ' (12,'AB').
            If sForne <> String.Empty Then CMD &= " AND NTA.COD_RELACIONA NOT IN (" & ListaValoresSql(sForne) & ")" & vbNewLine

            ' Closes the first statement. Every plain expression in its SELECT list must also
            ' appear here, or SQL Server rejects the batch. IM.FLG_OPERACAO is a key, so a note
            ' whose items differ in that flag gives more than one row. VL_DOC1 is VLR_NOTA less
            ' outros, FCP and frete, for example 1000 - 20 - 5 - 30 = 945; the item VLR_LIQUIDO
            ' sum is used only when that result is NULL. When either note discount is NULL,
            ' VL_DESC takes VLR_DESC_TOTAL as a percentage of QTD_PEDIDO * VLR_ITEM, truncated to
            ' cents: 10 of 3 * 4.999 gives 1.49.
            CMD &= " GROUP BY " & vbNewLine &
                   " U.COD_UF,  " & vbNewLine &
                   " NTA.NRO_CNPJ, " & vbNewLine &
                   " IM.FLG_OPERACAO, " & vbNewLine &
                   " NTA.NRO_NOTA, " & vbNewLine &
                   " NTA.COD_RELACIONA, " & vbNewLine &
                   " NTA.NRO_MODELO, " & vbNewLine &
                   " NTA.NRO_SERIE, " & vbNewLine &
                   " NTA.NRO_NOTA, " & vbNewLine &
                   " IM.FLG_MOVIMENTACAO, " & vbNewLine &
                   " NTA.KEY_ELETRONICA, " & vbNewLine &
                   " NTA.DTA_HRA_NOTA, " & vbNewLine &
                   " Convert(VARCHAR(10), NTA.DTA_HRA_NOTA, 112), " & vbNewLine &
                   " CONVERT(VARCHAR(10),NTA.DTA_EMISSAO,112)," & vbNewLine &
                   " NTA.VLR_BRUTO," & vbNewLine &
                   " NTA.VLR_NOTA," & vbNewLine &
                   " NTA.VLR_IPI," & vbNewLine &
                   " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0))," & vbNewLine &
                   " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_SEGU,0)),   " & vbNewLine &
                   " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)),        " & vbNewLine &
                   " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_BASE,0)),         " & vbNewLine &
                   " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_IPI,0)), " & vbNewLine &
                   " CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FCP,0)), " & vbNewLine &
                   " NTA.VLR_ICMS,            " & vbNewLine &
                   " NTA.VLR_DESCONTO, " & vbNewLine &
                   " NTA.VLR_DESCONTO_GERAL, " & vbNewLine &
                   " NTA.VLR_SUBSTITUICAO " & vbNewLine


            ' Second statement: outgoing notes with NRO_CFOP '5929'. It keeps only items with
            ' FLG_MOVIMENTACAO 'N' and FLG_OPERACAO 'S' whose status is not 'C'; a NULL status
            ' counts as 'Q' and passes. The note must have FLAG_RELACIONA 'C' and a non-empty
            ' COD_RELACIONA, which gets a 'C' prefix in COD_PART. The scalar subquery drops notes
            ' whose IDE_NOTA appears in TB_VENDAS. If two TB_VENDAS rows share that IDE_NOTA, SQL
            ' Server raises an error and the batch fails. COD_SIT follows each item's CFOP and is
            ' a GROUP BY key, so a note that mixes item CFOPs splits into an '08' row and a '00'
            ' row.
            CMD &= " ------------------- SAIDA NF-E 55 TIPO 5929 ---------------------  " & vbNewLine &
                   " SELECT DISTINCT " & vbNewLine &
                   "       'C100' AS REG_C100, " & vbNewLine &
                   "       '1' AS IND_OPER, " & vbNewLine &
                   "       '0' AS IND_EMIT, " & vbNewLine &
                   "       NTA.DTA_HRA_NOTA, " & vbNewLine &
                   "       'C'+NTA.COD_RELACIONA AS COD_PART, " & vbNewLine &
                   "       '55' AS COD_MOD, " & vbNewLine &
                   "       CASE WHEN ISNULL(IM.NRO_CFOP,'') = '5929' THEN '08' ELSE  '00' END  AS COD_SIT, " & vbNewLine &
                   "       CASE WHEN ISNULL(NTA.NRO_SERIE,'') = '' THEN '000' ELSE ISNULL(NTA.NRO_SERIE,'') END AS SER, " &
                   vbNewLine &
                   " CASE WHEN LEN(NTA.NRO_NOTA) > 9 THEN RIGHT(NTA.NRO_NOTA,9) ELSE NTA.NRO_NOTA END AS ID_NOTA, " +
                   vbNewLine &
                   "      CASE WHEN LEN(NTA.NRO_NOTA) > 9 THEN RIGHT(NTA.NRO_NOTA,9) ELSE NTA.NRO_NOTA END AS NUM_DOC, " &
                   vbNewLine &
                   "       IM.FLG_MOVIMENTACAO, " & vbNewLine &
                   "       NTA.KEY_ELETRONICA As CHV_NFE1, " & vbNewLine &
                   "       Case When ISNULL(NTA.KEY_ELETRONICA,'') = '' THEN " & vbNewLine &
                   "          RIGHT('00' + ISNULL(U.COD_UF,''), 2) + " & vbNewLine &
                   "          SUBSTRING(REPLACE(CONVERT(VARCHAR,NTA.DTA_HRA_NOTA,112), '-', ''),3, 4) + " & vbNewLine &
                   "          RIGHT('00000000000000' + ISNULL(NTA.NRO_CNPJ,''), 14) + " & vbNewLine &
                   "          RIGHT('55' + ISNULL(NTA.NRO_MODELO,''), 2) + " & vbNewLine &
                   "          RIGHT('000' + CASE WHEN ISNULL(NTA.NRO_SERIE,'') = '' THEN '000' ELSE ISNULL(NTA.NRO_SERIE,'') END, 3) + " & vbNewLine &
                   "          RIGHT('000000000' + RTRIM(LTRIM(NTA.NRO_NOTA)), 9) + " & vbNewLine &
                   "          '1' + " & vbNewLine &
                   "          '00000000' + " & vbNewLine &
                   "          '0' ELSE ISNULL(NTA.KEY_ELETRONICA,'') " & vbNewLine &
                   "       END CHV_NFE, " & vbNewLine &
                   "       CONVERT(VARCHAR(10),NTA.DTA_EMISSAO,112) AS DT_DOC, " & vbNewLine &
                   "       CONVERT(VARCHAR(10),NTA.DTA_HRA_NOTA,112) AS DT_E_S, " & vbNewLine &
                   " ISNULL(NTA.VLR_LIQUIDO + ISNULL(NTA.VLR_SUBSTITUICAO,0),SUM(ISNULL(IM.VLR_LIQUIDO,0) + ISNULL(IM.VLR_SUBSTITUICAO,0))) AS VL_DOC1, " &
                   vbNewLine &
                   "       ISNULL(NTA.VLR_LIQUIDO + ISNULL(NTA.VLR_IPI,0) + ISNULL(NTA.VLR_SUBSTITUICAO,0) ,SUM(ISNULL(IM.VLR_LIQUIDO,0) + ISNULL(IM.VLR_SUBSTITUICAO,0) + ISNULL(IM.VLR_IPI,0))) AS VL_DOC, " &
                   vbNewLine &
                   "       '0' AS  IND_PGTO, " & vbNewLine &
                   "       ISNULL((ISNULL(NTA.VLR_DESCONTO,0) + ISNULL(NTA.VLR_DESCONTO_GERAL,0)),CONVERT(DECIMAL(10,2),ROUND(SUM(ISNULL(IM.VLR_DESC_TOTAL,0)),2,1))) AS VL_DESC, " &
                   vbNewLine &
                   "       SUM(IM.VLR_DESC_TOTAL) AS VL_DESC1, " & vbNewLine &
                   "       '00' AS VL_ABAT_NT, " & vbNewLine &
                   "       SUM(ISNULL(IM.VLR_LIQUIDO,0)) AS VL_MERC1, " & vbNewLine &
                   "       SUM((IM.QTD_PEDIDO * IM.VLR_ITEM)  + ISNULL(IM.VLR_OUTROS,0) + ISNULL(IM.VLR_FRETE,0) + ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_MERC," & vbNewLine &
                   "       '9' AS IND_FRT, " & vbNewLine &
                   "       CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0)) AS VL_FRT, " & vbNewLine &
                   "       CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_SEGU,0)) AS VL_SEG, " & vbNewLine &
                   "       CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)) AS VL_OUT_DA, " & vbNewLine &
                   "       0 AS VL_BC_ICMS, " & vbNewLine &
                   "       SUM(CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN 0 ELSE ISNULL(IM.VLR_LIQUIDO,0) END) AS VL_BC_ICMS1, " &
                   vbNewLine &
                   "       0 AS VL_ICMS, " & vbNewLine &
                   "       0 as VL_ICMS2, " & vbNewLine &
                   "       CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_ICMS,SUM(CASE WHEN IM.COD_TRIBUTACAO = 'T' THEN IM.VLR_LIQUIDO ELSE 0 END))) AS VL_ICMS1, " &
                   vbNewLine &
                   "       0 AS VL_BC_ICMS_ST, " & vbNewLine &
                   "       CONVERT(DECIMAL(12,2),SUM(ISNULL(IM.VLR_SUBSTITUICAO,0))) AS VL_BC_ICMS_ST1, " & vbNewLine &
                   "       '0' AS VL_ICMS_ST, " & vbNewLine &
                   "       CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_IPI,0)) AS VL_IPI, " & vbNewLine &
                   "       SUM(CONVERT(DECIMAL(12,2),ISNULL((IM.VLR_LIQUIDO * P.PER_PIS) /100,0))) AS VL_PIS, " & vbNewLine &
                   "       SUM(CONVERT(DECIMAL(12,2),ISNULL((IM.VLR_LIQUIDO * CF.PER_COFINS /100),0))) AS VL_COFINS, " &
                   vbNewLine &
                   "       '0' AS VL_PIS_ST, " & vbNewLine &
                   "       '0' AS VL_COFINS_ST " & vbNewLine &
                   "    FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM " & vbNewLine &
                   "    LEFT OUTER JOIN TB_PRODUTO_BASICO PB (NOLOCK) ON " & vbNewLine &
                   "       PB.COD_PRODUTO = IM.COD_PRODUTO " & vbNewLine &
                   "    LEFT OUTER JOIN TB_CLASSIFICACAO CL (NOLOCK) ON " & vbNewLine &
                   "       CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO " & vbNewLine &
                   "    LEFT OUTER JOIN TB_NOTA (NOLOCK) NTA ON " & vbNewLine &
                   "       NTA.COD_LOJA = IM.COD_LOJA AND " & vbNewLine &
                   "       NTA.NRO_NOTA = IM.NRO_MOVIMENTACAO AND " & vbNewLine &
                   "       NTA.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO " & vbNewLine &
                   "    LEFT OUTER JOIN TB_EMPRESAS (NOLOCK) E ON " & vbNewLine &
                   "       E.COD_LOJA = IM.COD_LOJA " & vbNewLine &
                   "    LEFT OUTER JOIN TB_CLIENTE (NOLOCK) CDT ON " & vbNewLine &
                   "       CDT.COD_CLIENTE = NTA.COD_RELACIONA " & vbNewLine &
                   "    LEFT OUTER JOIN TB_UF U (NOLOCK) ON " & vbNewLine &
                   "       U.UF = NTA.UF_NOTA " & vbNewLine &
                   "    LEFT OUTER JOIN TB_OPERACAO_FISCAL OPF (NOLOCK) ON " & vbNewLine &
                   "       OPF.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO AND " & vbNewLine &
                   "       OPF.FLG_TIPO_OPERACAO = (CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN 'B' ELSE IM.FLG_MOVIMENTACAO END) AND " &
                   vbNewLine &
                   "       OPF.FLG_OPERACAO = IM.FLG_OPERACAO AND " & vbNewLine &
                   "       OPF.COD_LOJA = IM.COD_LOJA AND " & vbNewLine &
                   "       OPF.FLG_ESTADO = (CASE WHEN CDT.UF <> E.UF THEN 'F' ELSE 'D' END) AND " & vbNewLine &
                   "       OPF.FLG_CGCPF = (CASE WHEN LEN(ISNULL(CDT.CNPJ_CPF,'')) = 11 THEN 'S' ELSE 'N' END) " & vbNewLine &
                   "    LEFT OUTER JOIN TB_PIS P (NOLOCK) ON " & vbNewLine &
                   "       P.COD_PIS = OPF.COD_PIS AND " & vbNewLine &
                   "       P.FLAG_PIS = OPF.FLG_PIS " & vbNewLine &
                   "    LEFT OUTER JOIN TB_COFINS CF (NOLOCK) ON " & vbNewLine &
                   "       CF.COD_COFINS = OPF.COD_COFINS AND " & vbNewLine &
                   "       CF.FLAG_COFINS = OPF.FLG_COFINS " & vbNewLine &
                   "    WHERE " & vbNewLine &
                   "       IM.FLG_MOVIMENTACAO IN ('N') AND " & vbNewLine &
                   "       IM.FLG_OPERACAO = 'S' AND " & vbNewLine &
                   "       ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C') AND   " & vbNewLine &
                   "       NTA.COD_LOJA ='" & sLoja & "' AND " & vbNewLine &
                   "       ISNULL(NTA.NRO_MODELO,'') NOT IN ('06','21','22','28','29','66') AND " & vbNewLine &
                   "       IM.DTA_MOVIMENTACAO >= '" & sInicio & " 00:00:00' AND " & vbNewLine &
                   "       IM.DTA_MOVIMENTACAO <= '" & sFim & " 23:59:59' AND " & vbNewLine &
                   "       ISNULL(NTA.COD_RELACIONA, '') <> '' AND " & vbNewLine &
                   "       ISNULL(NTA.FLAG_RELACIONA,'') = 'C' AND " & vbNewLine &
                   "       ISNULL(NTA.NRO_CFOP,'') = '5929' AND " & vbNewLine &
                   "       (SELECT IDE_NOTA FROM TB_VENDAS WHERE IDE_NOTA = NTA.IDE_NOTA) IS NULL " & vbNewLine &
                   "    GROUP BY " & vbNewLine &
                   "       CASE WHEN ISNULL(IM.NRO_CFOP,'') = '5929' THEN '08' ELSE  '00' END, " & vbNewLine &
                   "       U.COD_UF, " & vbNewLine &
                   "       NTA.NRO_CNPJ, " & vbNewLine &
                   "       IM.FLG_OPERACAO, " & vbNewLine &
                   "       NTA.NRO_NOTA, " & vbNewLine &
                   "       NTA.COD_RELACIONA, " & vbNewLine &
                   "       NTA.NRO_MODELO, " & vbNewLine &
                   "       NTA.NRO_SERIE, " & vbNewLine &
                   "       NTA.NRO_NOTA, " & vbNewLine &
                   "       IM.FLG_MOVIMENTACAO, " & vbNewLine &
                   "       NTA.KEY_ELETRONICA, " & vbNewLine &
                   "       NTA.DTA_HRA_NOTA, " & vbNewLine &
                   "       CONVERT(VARCHAR(10), NTA.DTA_HRA_NOTA, 112), " & vbNewLine &
                   "       CONVERT(VARCHAR(10),NTA.DTA_EMISSAO,112), " & vbNewLine &
                   "       NTA.VLR_BRUTO, " & vbNewLine &
                   "       NTA.VLR_NOTA, " & vbNewLine &
                   "       NTA.VLR_IPI, " & vbNewLine &
                   "       CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0)), " & vbNewLine &
                   "       CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_SEGU,0)), " & vbNewLine &
                   "       CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)), " & vbNewLine &
                   "       CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_BASE,0)), " & vbNewLine &
                   "       NTA.VLR_ICMS, " & vbNewLine &
                   "       NTA.VLR_DESCONTO, " & vbNewLine &
                   "       NTA.VLR_DESCONTO_GERAL, " & vbNewLine &
                   "       NTA.VLR_SUBSTITUICAO, " & vbNewLine &
                   "       NTA.VLR_LIQUIDO " & vbNewLine & " " & vbNewLine


            ' Third statement: other outgoing model-55 notes to clients. It keeps items with
            ' FLG_MOVIMENTACAO 'V' or 'N', FLG_OPERACAO 'S' and a status other than 'C', on notes
            ' with FLAG_RELACIONA 'C'. NRO_CFOP must not be '5929' (a NULL CFOP counts as '' and
            ' passes), which keeps these notes apart from the second statement. Unlike the other
            ' TB_NOTA joins, this one matches the note date by day (style 112) rather than by
            ' exact timestamp. An item with no TB_VENDAS row at all passes the VD.IDE_NOTA test,
            ' because that column is then NULL. ID_NOTA keeps the last nine characters of a longer
            ' number, so 0001234567890 becomes 234567890.
            CMD &= " -----------------SAIDA NF-e------Mod 55------------------     " & vbNewLine &
                   " SELECT                                                        " & vbNewLine &
                   " 'C100' AS REG_C100,                                           " & vbNewLine &
                   " '1'  AS IND_OPER,                                             " & vbNewLine &
                   " '0' IND_EMIT,                                                 " & vbNewLine &
                   " IM.DTA_MOVIMENTACAO AS DTA_HRA_NOTA,                             " & vbNewLine &
                   " 'C'+NTA.COD_RELACIONA AS COD_PART,                                " & vbNewLine &
                   " NTA.NRO_MODELO AS COD_MOD,                                    " & vbNewLine &
                   " '00' AS COD_SIT,                                              " & vbNewLine &
                   " NTA.NRO_SERIE  AS SER,                                        " & vbNewLine &
                   " CASE WHEN LEN(NTA.NRO_NOTA) > 9 THEN RIGHT(NTA.NRO_NOTA,9) ELSE NTA.NRO_NOTA END AS ID_NOTA, " &
                   vbNewLine &
                   " IM.NRO_MOVIMENTACAO AS NUM_DOC,                                      " & vbNewLine &
                   " IM.FLG_MOVIMENTACAO, " & vbNewLine &
                   " NTA.KEY_ELETRONICA  AS CHV_NFE,                               " & vbNewLine &
                   " CONVERT(VARCHAR(10),IM.DTA_MOVIMENTACAO,112) AS DT_DOC,         " & vbNewLine &
                   " CONVERT(VARCHAR(10),IM.DTA_MOVIMENTACAO,112) AS DT_E_S,       " & vbNewLine &
                   " SUM((ISNULL(IM.VLR_ITEM,0) * ISNULL(IM.QTD_PEDIDO,0)) + ISNULL(IM.VLR_SUBSTITUICAO,0) + ISNULL(IM.VLR_IPI,0)) AS VL_DOC2, " &
                   vbNewLine &
                   " SUM(ISNULL(IM.VLR_LIQUIDO,0) + ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_DOC1, " & vbNewLine &
                   " SUM(ISNULL(IM.VLR_LIQUIDO,0) + ISNULL(IM.VLR_IPI,0)) AS VL_DOC3, " & vbNewLine &
                   " ISNULL(NTA.VLR_NOTA,SUM(ISNULL(IM.VLR_LIQUIDO,0) + ISNULL(IM.VLR_IPI,0))) AS VL_DOC, " & vbNewLine &
                   " '0' AS IND_PGTO,                                              " & vbNewLine &
                   " SUM(IM.VLR_DESC_TOTAL) AS VL_DESC,                            " & vbNewLine &
                   " '0' AS VL_ABAT_NT,                                            " & vbNewLine &
                   " SUM(IM.VLR_LIQUIDO) AS VL_MERC1,                               " & vbNewLine &
                   " SUM((IM.QTD_PEDIDO * IM.VLR_ITEM) +  + ISNULL(IM.VLR_OUTROS,0) + ISNULL(IM.VLR_FRETE,0) + ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_MERC," &
                   vbNewLine &
                   " '9' AS IND_FRT,                                               " & vbNewLine &
                   " '0' AS VL_FRT,                                                " & vbNewLine &
                   " '0' AS VL_SEG,                                                " & vbNewLine &
                   " '0' AS VL_OUT_DA,                                             " & vbNewLine &
                   " SUM(CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' OR  ISNULL(IM.PER_TRIBUTACAO,0) = 0 THEN 0 ELSE ISNULL(IM.VLR_LIQUIDO,0) END) AS VL_BC_ICMS, " &
                   vbNewLine &
                   " SUM((IM.VLR_LIQUIDO * IM.PER_TRIBUTACAO)/100) AS VL_ICMS,     " & vbNewLine &
                   " SUM((IM.VLR_LIQUIDO * IM.PER_TRIBUTACAO)/100) AS VL_ICMS2,     " & vbNewLine &
                   " SUM(ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_BC_ICMS_ST1," & vbNewLine &
                   " 0 AS VL_BC_ICMS_ST, " & vbNewLine &
                   " 0 AS VL_ICMS_ST,                                             " & vbNewLine &
                   " SUM(ISNULL(IM.VLR_IPI,0)) AS VL_IPI,                                                 " & vbNewLine &
                   " SUM((IM.VLR_LIQUIDO * PS.PER_PIS)/100) AS VL_PIS,             " & vbNewLine &
                   " SUM((IM.VLR_LIQUIDO * CF.PER_COFINS)/100) AS VL_COFINS,       " & vbNewLine &
                   " '' AS VL_PIS_ST,                                              " & vbNewLine &
                   " '' AS VL_COFINS_ST                                            " & vbNewLine &
                   " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM                        " & vbNewLine &
                   "LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON                       " & vbNewLine &
                   "  PB.COD_PRODUTO = IM.COD_PRODUTO                              " & vbNewLine &
                   "  LEFT OUTER JOIN TB_CLASSIFICACAO (NOLOCK) CL ON              " & vbNewLine &
                   "  CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO                  " & vbNewLine &
                   " LEFT OUTER JOIN TB_VENDAS(NOLOCK) VD ON                       " & vbNewLine &
                   "  VD.COD_LOJA = IM.COD_LOJA And                                " & vbNewLine &
                   "  VD.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO And                   " & vbNewLine &
                   "  VD.NRO_VENDA = IM.NRO_MOVIMENTACAO                           " & vbNewLine &
                   " LEFT OUTER JOIN TB_NOTA (NOLOCK) NTA ON                       " & vbNewLine &
                   "  NTA.COD_LOJA = IM.COD_LOJA AND                               " & vbNewLine &
                   "  NTA.NRO_NOTA = IM.NRO_MOVIMENTACAO AND                     " & vbNewLine &
                   "  CONVERT(VARCHAR,NTA.DTA_HRA_NOTA,112) = CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) " & vbNewLine &
                   " LEFT OUTER JOIN TB_CLIENTE (NOLOCK) CLI ON                    " & vbNewLine &
                   "  CLI.COD_CLIENTE = NTA.COD_RELACIONA                          " & vbNewLine &
                   " LEFT OUTER JOIN TB_OPERACAO_FISCAL (NOLOCK) OPF ON            " & vbNewLine &
                   "  OPF.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO And             " & vbNewLine &
                   "  OPF.FLG_TIPO_OPERACAO = (CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN 'B' ELSE IM.FLG_MOVIMENTACAO END)  AND" &
                   vbNewLine &
                   "  OPF.FLG_OPERACAO = IM.FLG_OPERACAO And                       " & vbNewLine &
                   "  OPF.COD_LOJA = IM.COD_LOJA AND                                  " & vbNewLine &
                   "  OPF.FLG_CGCPF = (CASE WHEN LEN(ISNULL(NTA.NRO_CNPJ,'')) <= 11 THEN 'S' ELSE 'N' END) " & vbNewLine &
                   " LEFT OUTER JOIN TB_PIS (NOLOCK) PS ON                         " & vbNewLine &
                   "  PS.COD_PIS = OPF.COD_PIS And                                 " & vbNewLine &
                   "  PS.FLAG_PIS = OPF.FLG_PIS                                    " & vbNewLine &
                   " LEFT OUTER JOIN TB_COFINS (NOLOCK) CF ON                      " & vbNewLine &
                   "  CF.COD_COFINS = OPF.COD_COFINS And                           " & vbNewLine &
                   "  CF.FLAG_COFINS = OPF.FLG_COFINS                              " & vbNewLine &
                   " LEFT OUTER JOIN TB_TERMINAL T (NOLOCK) ON " & vbNewLine &
                   " T.COD_TERMINAL = VD.COD_TERMINAL AND " & vbNewLine &
                   " T.COD_LOJA = VD.COD_LOJA " & vbNewLine &
                   " WHERE                                                         " & vbNewLine &
                   "  IM.COD_LOJA ='" & sLoja & "' AND                          " & vbNewLine &
                   "  IM.FLG_OPERACAO = 'S' AND " & vbNewLine &
                   "  IM.FLG_MOVIMENTACAO IN ('V','N') AND                             " & vbNewLine &
                   "  ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C') AND                    " & vbNewLine &
                   "  ISNULL(NTA.NRO_MODELO,'')  = '55'  AND                                  " & vbNewLine &
                   "  IM.DTA_MOVIMENTACAO >='" & sInicio & " 00:00:00' AND     " & vbNewLine &
                   "  IM.DTA_MOVIMENTACAO <='" & sFim & " 23:59:59'  AND      " & vbNewLine &
                   "  ISNULL(NTA.COD_RELACIONA, '') <> '' AND " & vbNewLine &
                   "  ISNULL(NTA.FLAG_RELACIONA,'') = 'C' AND " & vbNewLine &
                   "  ISNULL(NTA.NRO_CFOP,'') <> '5929' AND " & vbNewLine &
                   "  VD.IDE_NOTA IS NULL " & vbNewLine

            ' Applied only when bHomol is True, and only to the third and fourth statements. It
            ' must be appended before the GROUP BY added next, so that it stays inside the WHERE
            ' clause. T is reached through VD by LEFT JOINs. When an item has no TB_VENDAS or
            ' TB_TERMINAL match, T.FLG_TIPO_TERMINAL is NULL and the comparison is not true. Such
            ' rows are therefore dropped along with rows from terminals flagged 'H'.
            If bHomol Then CMD &= " AND T.FLG_TIPO_TERMINAL <> 'H' " & vbNewLine

            ' Closes the third statement. Grouping uses IM.DTA_MOVIMENTACAO at full precision, so
            ' items of one note stored with different timestamps form separate rows. NTA.VLR_NOTA
            ' is a key because VL_DOC uses it outside an aggregate. The note total wins, and the
            ' summed item VLR_LIQUIDO plus VLR_IPI is used only when VLR_NOTA is NULL: items of 80
            ' with 4 IPI and 16 with none give 100. Item ICMS is VLR_LIQUIDO * PER_TRIBUTACAO /
            ' 100 with no ISNULL, so an item with a NULL rate adds nothing to the SUM.
            CMD &= " GROUP BY                                                      " & vbNewLine &
                   "  IM.FLG_OPERACAO,                                             " & vbNewLine &
                   "  NTA.NRO_NOTA,                                                " & vbNewLine &
                   "  NTA.COD_RELACIONA,                                           " & vbNewLine &
                   "  NTA.NRO_MODELO,                                              " & vbNewLine &
                   "  NTA.NRO_SERIE,                                               " & vbNewLine &
                   " NTA.VLR_NOTA, " & vbNewLine &
                   "  IM.NRO_MOVIMENTACAO,                                                " & vbNewLine &
                   "  IM.FLG_MOVIMENTACAO, " & vbNewLine &
                   "  NTA.KEY_ELETRONICA,                                          " & vbNewLine &
                   "  IM.DTA_MOVIMENTACAO,                                             " & vbNewLine &
                   "  Convert(VARCHAR(10), IM.DTA_MOVIMENTACAO, 112)               " & vbNewLine


            ' Fourth statement: model-65 documents from TB_CFEC for 'V' movements. TB_CFEC is
            ' matched to the sale by store, sale number and the timestamp rendered as yyyymmdd
            ' hh:mi:ss (styles 112 and 108), so the two timestamps need to agree only to the
            ' second. The WHERE tests on CC.STS_CFEC and CC.NRO_MODELO drop items with no TB_CFEC
            ' row, and a NULL STS_CFEC also fails NOT IN. VL_DESC1 adds CC.VLR_DESC once per item
            ' row, so a discount of 5 on a three-item sale sums to 15. FLG_CGCPF maps a CNPJ of up
            ' to 11 characters to 'N', the reverse of the third and fifth statements.
            CMD &= " --------------------NFC-E MOD 65------------------           " & vbNewLine &
                   " SELECT                                                        " & vbNewLine &
                   " 'C100' AS REG_C100,                                           " & vbNewLine &
                   " '1'  AS IND_OPER,                                             " & vbNewLine &
                   " '0' IND_EMIT,                                                 " & vbNewLine &
                   " VD.DTA_HRA_VENDA AS DTA_HRA_NOTA,                             " & vbNewLine &
                   " '' AS COD_PART,                                               " & vbNewLine &
                   " CC.NRO_MODELO AS COD_MOD,                                     " & vbNewLine &
                   " '00' AS COD_SIT,                                              " & vbNewLine &
                   " CC.NRO_SERIE AS SER,                                          " & vbNewLine &
                   " CC.NRO_CONTROLE AS ID_NOTA,                                   " & vbNewLine &
                   " VD.NRO_VENDA AS NUM_DOC,                                      " & vbNewLine &
                   " IM.FLG_MOVIMENTACAO, " & vbNewLine &
                   " CC.KEY_ACESSO AS CHV_NFE,                                     " & vbNewLine &
                   " CONVERT(VARCHAR(10),CC.DTA_HRA_VENDA,112) AS DT_DOC,          " & vbNewLine &
                   " CONVERT(VARCHAR(10),IM.DTA_MOVIMENTACAO,112) AS DT_E_S,       " & vbNewLine &
                   " SUM(ISNULL(IM.VLR_LIQUIDO,0)) AS VL_DOC1," & vbNewLine &
                   " SUM(ISNULL(IM.VLR_LIQUIDO,0)  + ISNULL(IM.VLR_IPI,0)) AS VL_DOC," & vbNewLine &
                   " '0' AS IND_PGTO,                                              " & vbNewLine &
                   " SUM(CC.VLR_DESC) AS VL_DESC1 ,                                 " & vbNewLine &
                   " SUM(IM.VLR_DESC_TOTAL) AS VL_DESC ,                                 " & vbNewLine &
                   " '0' AS VL_ABAT_NT,                                            " & vbNewLine &
                   " SUM(IM.VLR_LIQUIDO) AS VL_MERC1,                               " & vbNewLine &
                   " SUM((IM.QTD_PEDIDO * IM.VLR_ITEM) + ISNULL(IM.VLR_OUTROS,0) + ISNULL(IM.VLR_FRETE,0) + ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_MERC," &
                   vbNewLine &
                   " '9' AS IND_FRT,                                               " & vbNewLine &
                   " '0' AS VL_FRT,                                                " & vbNewLine &
                   " '0' AS VL_SEG,                                                " & vbNewLine &
                   " '0' AS VL_OUT_DA,                                             " & vbNewLine &
                   " SUM(CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' OR  ISNULL(IM.PER_TRIBUTACAO,0) = 0 THEN 0 ELSE ISNULL(IM.VLR_LIQUIDO,0) END) AS VL_BC_ICMS, " &
                   vbNewLine &
                   " SUM((IM.VLR_LIQUIDO * IM.PER_TRIBUTACAO)/100) AS VL_ICMS,     " & vbNewLine &
                   " SUM((IM.VLR_LIQUIDO * IM.PER_TRIBUTACAO)/100) AS VL_ICMS2,     " & vbNewLine &
                   " SUM(ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_BC_ICMS_ST1,          " & vbNewLine &
                   " 0 AS VL_BC_ICMS_ST, " & vbNewLine &
                   " 0 AS VL_ICMS_ST,                                             " & vbNewLine &
                   " SUM(ISNULL(IM.VLR_IPI,0)) AS VL_IPI,                             " & vbNewLine &
                   " SUM((IM.VLR_LIQUIDO * PS.PER_PIS)/100)  AS VL_PIS,            " & vbNewLine &
                   " SUM((IM.VLR_LIQUIDO * CF.PER_COFINS)/100) AS VL_COFINS,       " & vbNewLine &
                   " '' AS VL_PIS_ST,                                              " & vbNewLine &
                   " '' AS VL_COFINS_ST                                            " & vbNewLine &
                   " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM                        " & vbNewLine &
                   "LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON                        " & vbNewLine &
                   "  PB.COD_PRODUTO = IM.COD_PRODUTO                              " & vbNewLine &
                   "LEFT OUTER JOIN TB_CLASSIFICACAO (NOLOCK) CL ON                " & vbNewLine &
                   "  CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO                  " & vbNewLine &
                   "LEFT OUTER JOIN TB_VENDAS(NOLOCK) VD ON                        " & vbNewLine &
                   "  VD.COD_LOJA = IM.COD_LOJA And                                " & vbNewLine &
                   "  VD.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO And                   " & vbNewLine &
                   "  VD.NRO_VENDA = IM.NRO_MOVIMENTACAO                           " & vbNewLine &
                   "LEFT OUTER JOIN TB_CFEC (NOLOCK)CC ON                          " & vbNewLine &
                   "  CC.COD_LOJA = VD.COD_LOJA And                                " & vbNewLine &
                   "  CONVERT(VARCHAR,CC.DTA_HRA_VENDA,112) + ' ' + CONVERT(VARCHAR,CC.DTA_HRA_VENDA,108) = CONVERT(VARCHAR,VD.DTA_HRA_VENDA,112) + ' ' + CONVERT(VARCHAR,VD.DTA_HRA_VENDA,108) And                     " &
                   vbNewLine &
                   "  CC.NRO_VENDA = VD.NRO_VENDA                                  " & vbNewLine &
                   " LEFT OUTER JOIN TB_OPERACAO_FISCAL (NOLOCK) OPF ON            " & vbNewLine &
                   "  OPF.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO And             " & vbNewLine &
                   "  OPF.FLG_TIPO_OPERACAO = (CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN 'B' ELSE IM.FLG_MOVIMENTACAO END)  AND" &
                   vbNewLine &
                   "  OPF.FLG_OPERACAO = IM.FLG_OPERACAO And                       " & vbNewLine &
                   "  OPF.COD_LOJA = IM.COD_LOJA  AND                              " & vbNewLine &
                   "  OPF.FLG_CGCPF = (CASE WHEN LEN(ISNULL(CC.NRO_CNPJ,'')) <= 11 THEN 'N' ELSE 'S' END)  " & vbNewLine &
                   " LEFT OUTER JOIN TB_PIS (NOLOCK) PS ON                         " & vbNewLine &
                   "  PS.COD_PIS = OPF.COD_PIS And                                 " & vbNewLine &
                   "  PS.FLAG_PIS = OPF.FLG_PIS                                    " & vbNewLine &
                   " LEFT OUTER JOIN TB_COFINS (NOLOCK) CF ON                      " & vbNewLine &
                   "  CF.COD_COFINS = OPF.COD_COFINS And                           " & vbNewLine &
                   "  CF.FLAG_COFINS = OPF.FLG_COFINS                              " & vbNewLine &
                   " LEFT OUTER JOIN TB_TERMINAL T (NOLOCK) ON " & vbNewLine &
                   " T.COD_TERMINAL = VD.COD_TERMINAL AND " & vbNewLine &
                   " T.COD_LOJA = VD.COD_LOJA " & vbNewLine &
                   " WHERE                                                         " & vbNewLine &
                   "  IM.COD_LOJA ='" & sLoja & "' AND                          " & vbNewLine &
                   "  IM.FLG_MOVIMENTACAO ='V' AND                                 " & vbNewLine &
                   "  ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C') AND " & vbNewLine &
                   "  CC.STS_CFEC Not In ('C') AND " & vbNewLine &
                   "  CC.NRO_MODELO = '65'  AND                                    " & vbNewLine &
                   "  IM.DTA_MOVIMENTACAO >='" & sInicio & " 00:00:00' AND     " & vbNewLine &
                   "  IM.DTA_MOVIMENTACAO <='" & sFim & " 23:59:59'           " & vbNewLine

            ' Applies the same terminal test as for the third statement, here to model-65 sales.
            ' It is appended before the GROUP BY below so that it stays in the WHERE clause. Every
            ' row reaching this point already has a TB_CFEC row joined through VD. A NULL here
            ' therefore arises only when TB_TERMINAL has no row for the sale's COD_TERMINAL and
            ' store, and such rows are dropped when bHomol is True.
            If bHomol Then CMD &= " AND T.FLG_TIPO_TERMINAL <> 'H' " & vbNewLine

            ' Closes the fourth statement with one group per model, series, sale number, control
            ' number, access key and sale timestamp, plus the movement flag and the two date
            ' forms. The WHERE test fixes CC.NRO_MODELO at '65', so that key never splits a group.
            ' Items join VD only when their timestamp equals VD.DTA_HRA_VENDA exactly, so every
            ' item in a group shares one movement timestamp.
            CMD &= " GROUP BY                                                      " & vbNewLine &
                   "  IM.FLG_OPERACAO,                                             " & vbNewLine &
                   "  CC.NRO_MODELO,                                               " & vbNewLine &
                   "  CC.NRO_SERIE,                                                " & vbNewLine &
                   "  VD.NRO_VENDA,                                                " & vbNewLine &
                   "  CC.NRO_CONTROLE,                                             " & vbNewLine &
                   "  IM.FLG_MOVIMENTACAO, " & vbNewLine &
                   "  CC.KEY_ACESSO,                                               " & vbNewLine &
                   "  VD.DTA_HRA_VENDA,                                             " & vbNewLine &
                   "  Convert(VARCHAR(10), CC.DTA_HRA_VENDA, 112),                 " & vbNewLine &
                   "  Convert(VARCHAR(10), IM.DTA_MOVIMENTACAO, 112)               " & vbNewLine

            '-----------------------------------------------  MOVIMENTAçãO -----------------------------------------------------------------
            CMD &= " -----------------MOVIMENTACAO NF-e------Mod 55------------------     " & vbNewLine &
                   " SELECT                                                        " & vbNewLine &
                   " 'C100' AS REG_C100,                                           " & vbNewLine &
                   " CASE WHEN IM.FLG_OPERACAO = 'S' THEN '1' ELSE '0' END  AS IND_OPER, " & vbNewLine &
                   " CASE WHEN IM.FLG_OPERACAO = 'S' THEN '0' ELSE '1' END IND_EMIT, " & vbNewLine &
                   " IM.DTA_MOVIMENTACAO AS DTA_HRA_NOTA,                             " & vbNewLine &
                   " CASE WHEN ISNULL(NTA.FLAG_RELACIONA,'') = 'C' THEN 'C' ELSE '' END + NTA.COD_RELACIONA AS COD_PART, " &
                   vbNewLine &
                   " NTA.NRO_MODELO AS COD_MOD,                                    " & vbNewLine &
                   " '00' AS COD_SIT,                                              " & vbNewLine &
                   " NTA.NRO_SERIE  AS SER,                                        " & vbNewLine &
                   " CASE WHEN LEN(NTA.NRO_NOTA) > 9 THEN RIGHT(NTA.NRO_NOTA,9) ELSE NTA.NRO_NOTA END AS ID_NOTA, " &
                   vbNewLine &
                   " IM.NRO_MOVIMENTACAO AS NUM_DOC,                                      " & vbNewLine &
                   " IM.FLG_MOVIMENTACAO, " & vbNewLine &
                   " NTA.KEY_ELETRONICA  AS CHV_NFE,                               " & vbNewLine &
                   " CONVERT(VARCHAR(10),IM.DTA_MOVIMENTACAO ,112) AS DT_DOC,         " & vbNewLine &
                   " CONVERT(VARCHAR(10),IM.DTA_MOVIMENTACAO,112) AS DT_E_S,       " & vbNewLine &
                   " SUM((ISNULL(IM.VLR_ITEM,0) * ISNULL(IM.QTD_PEDIDO,0)) + ISNULL(IM.VLR_IPI,0)) AS VL_DOC2, " & vbNewLine &
                   "  ISNULL(NTA.VLR_NOTA,SUM(ISNULL(IM.VLR_LIQUIDO,0)  + ISNULL(IM.VLR_SUBSTITUICAO,0) + ISNULL(IM.VLR_DESPESAS,0))) AS VL_DOC1, " &
                   vbNewLine &
                   " SUM(ISNULL(IM.VLR_LIQUIDO,0) + ISNULL(IM.VLR_IPI,0) + ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_DOC3, " &
                   vbNewLine &
                   " SUM(ISNULL(IM.VLR_LIQUIDO,0) + ISNULL(IM.VLR_IPI,0) + ISNULL(IM.VLR_SUBSTITUICAO,0) + ISNULL(IM.VLR_DESPESAS,0)) AS VL_DOC4, " &
                   vbNewLine &
                   " ISNULL(NTA.VLR_NOTA,SUM(ISNULL(IM.VLR_LIQUIDO,0) + ISNULL(IM.VLR_IPI,0))) AS VL_DOC, " & vbNewLine &
                   " ISNULL(NTA.VLR_NOTA - ISNULL(NTA.VLR_SUBSTITUICAO,0) - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_OUTROS,0)) - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FRETE,0)) - CONVERT(DECIMAL(12,2),ISNULL(NTA.VLR_FCP,0)),SUM(ISNULL(IM.VLR_LIQUIDO,0) + ISNULL(IM.VLR_IPI,0))) AS VL_DOC3, " &
                   vbNewLine &
                   " '0' AS IND_PGTO,                                              " & vbNewLine &
                   " SUM(IM.VLR_DESC_TOTAL) AS VL_DESC,                            " & vbNewLine &
                   " '0' AS VL_ABAT_NT,                                            " & vbNewLine &
                   " SUM(IM.VLR_LIQUIDO) AS VL_MERC1,                               " & vbNewLine &
                   " SUM((IM.QTD_PEDIDO * IM.VLR_ITEM) + ISNULL(IM.VLR_OUTROS,0) + ISNULL(IM.VLR_FRETE,0) + ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_MERC," &
                   vbNewLine &
                   " '9' AS IND_FRT,                                               " & vbNewLine &
                   " '0' AS VL_FRT,                                                " & vbNewLine &
                   " '0' AS VL_SEG,                                                " & vbNewLine &
                   " '0' AS VL_OUT_DA,                                             " & vbNewLine &
                   " SUM(CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' OR ISNULL(IM.PER_TRIBUTACAO,0) = 0 THEN 0 ELSE ISNULL(IM.VLR_LIQUIDO,0) END) AS VL_BC_ICMS, " &
                   vbNewLine &
                   " SUM((IM.VLR_LIQUIDO * IM.PER_TRIBUTACAO)/100) AS VL_ICMS,     " & vbNewLine &
                   " SUM((IM.VLR_LIQUIDO * IM.PER_TRIBUTACAO)/100) AS VL_ICMS2,     " & vbNewLine &
                   " SUM(ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_BC_ICMS_ST1," & vbNewLine &
                   " 0 AS VL_BC_ICMS_ST, " & vbNewLine &
                   " 0 AS VL_ICMS_ST,                                             " & vbNewLine &
                   " SUM(ISNULL(IM.VLR_IPI,0)) AS VL_IPI,                                                 " & vbNewLine &
                   " SUM((IM.VLR_LIQUIDO * PS.PER_PIS)/100) AS VL_PIS,             " & vbNewLine &
                   " SUM((IM.VLR_LIQUIDO * CF.PER_COFINS)/100) AS VL_COFINS,       " & vbNewLine &
                   " '' AS VL_PIS_ST,                                              " & vbNewLine &
                   " '' AS VL_COFINS_ST                                            " & vbNewLine &
                   " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM                        " & vbNewLine &
                   "LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON                       " & vbNewLine &
                   "  PB.COD_PRODUTO = IM.COD_PRODUTO                              " & vbNewLine &
                   "  LEFT OUTER JOIN TB_CLASSIFICACAO (NOLOCK) CL ON              " & vbNewLine &
                   "  CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO                  " & vbNewLine &
                   " LEFT OUTER JOIN TB_NOTA (NOLOCK) NTA ON                       " & vbNewLine &
                   "  NTA.COD_LOJA = IM.COD_LOJA And                               " & vbNewLine &
                   "  NTA.NRO_NOTA = IM.NRO_MOVIMENTACAO AND " & vbNewLine &
                   "  NTA.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO " & vbNewLine &
                   " LEFT OUTER JOIN TB_CLIENTE (NOLOCK) CLI ON                    " & vbNewLine &
                   "  CLI.COD_CLIENTE = NTA.COD_RELACIONA                          " & vbNewLine &
                   " LEFT OUTER JOIN TB_OPERACAO_FISCAL (NOLOCK) OPF ON            " & vbNewLine &
                   "  OPF.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO And             " & vbNewLine &
                   "  OPF.FLG_TIPO_OPERACAO = (CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN 'B' ELSE IM.FLG_MOVIMENTACAO END)  AND" &
                   vbNewLine &
                   "  OPF.FLG_OPERACAO = IM.FLG_OPERACAO And                       " & vbNewLine &
                   "  OPF.COD_LOJA = IM.COD_LOJA AND                                  " & vbNewLine &
                   "  OPF.FLG_CGCPF = (CASE WHEN LEN(ISNULL(NTA.NRO_CNPJ,'')) <= 11 THEN 'S' ELSE 'N' END) " & vbNewLine &
                   " LEFT OUTER JOIN TB_PIS (NOLOCK) PS ON                         " & vbNewLine &
                   "  PS.COD_PIS = OPF.COD_PIS And                                 " & vbNewLine &
                   "  PS.FLAG_PIS = OPF.FLG_PIS                                    " & vbNewLine &
                   " LEFT OUTER JOIN TB_COFINS (NOLOCK) CF ON                      " & vbNewLine &
                   "  CF.COD_COFINS = OPF.COD_COFINS And                           " & vbNewLine &
                   "  CF.FLAG_COFINS = OPF.FLG_COFINS                              " & vbNewLine &
                   " WHERE                                                         " & vbNewLine &
                   "  IM.COD_LOJA ='" & sLoja & "' AND                          " & vbNewLine &
                   "  IM.FLG_MOVIMENTACAO IN ('N') AND                             " & vbNewLine &
                   "  ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C') AND                    " & vbNewLine &
                   "  ISNULL(NTA.NRO_MODELO,'')  = '55'  AND                                  " & vbNewLine &
                   "  IM.DTA_MOVIMENTACAO >='" & sInicio & " 00:00:00' AND     " & vbNewLine &
                   "  IM.DTA_MOVIMENTACAO <='" & sFim & " 23:59:59'  AND      " & vbNewLine &
                   "  ISNULL(NTA.COD_RELACIONA, '') <> '' AND " & vbNewLine &
                   "  (ISNULL(NTA.FLAG_RELACIONA,'') IN ('F','L','T') OR (ISNULL(NTA.FLAG_RELACIONA,'') = 'C' AND IM.FLG_OPERACAO = 'E')) AND " &
                   vbNewLine &
                   " (SELECT IDE_NOTA FROM TB_VENDAS WHERE IDE_NOTA = NTA.IDE_NOTA) IS NULL " & vbNewLine

            ' Closes the fifth statement. It takes 'N' movements on model-55 notes that are not
            ' referenced by TB_VENDAS. Notes with FLAG_RELACIONA 'F', 'L' or 'T' qualify in either
            ' direction, but 'C' notes qualify only with FLG_OPERACAO 'E'; outgoing 'C' notes are
            ' handled by the second and third statements instead. IND_OPER and IND_EMIT follow
            ' FLG_OPERACAO: 'S' gives 1 and 0, anything else gives 0 and 1. COD_PART gets a 'C'
            ' prefix only for FLAG_RELACIONA 'C', so code 123 gives C123 for 'C' and 123 for 'F'.
            ' The CASE expression and the note value columns used outside aggregates are repeated
            ' here as keys.
            CMD &= " GROUP BY                                                      " & vbNewLine &
                   "  IM.FLG_OPERACAO,                                             " & vbNewLine &
                   "  NTA.NRO_NOTA,                                                " & vbNewLine &
                   " CASE WHEN ISNULL(NTA.FLAG_RELACIONA,'') = 'C' THEN 'C' ELSE '' END + NTA.COD_RELACIONA, " &
                   vbNewLine &
                   "  NTA.NRO_MODELO,                                              " & vbNewLine &
                   "  NTA.NRO_SERIE,                                               " & vbNewLine &
                   "  IM.NRO_MOVIMENTACAO,                                                " & vbNewLine &
                   "  IM.FLG_MOVIMENTACAO, " & vbNewLine &
                   "  NTA.KEY_ELETRONICA,                                          " & vbNewLine &
                   "  IM.DTA_MOVIMENTACAO,                                         " & vbNewLine &
                   " NTA.VLR_NOTA, " & vbNewLine &
                   " NTA.VLR_SUBSTITUICAO, " & vbNewLine &
                   " NTA.VLR_FRETE, " & vbNewLine &
                   " NTA.VLR_OUTROS, " & vbNewLine &
                   " NTA.VLR_FCP, " & vbNewLine &
                   " NTA.VLR_NOTA, " & vbNewLine &
                   "  Convert(VARCHAR(10), IM.DTA_MOVIMENTACAO, 112)               " & vbNewLine


            ' Only the text is returned; nothing in this method opens a connection or runs it. The
            ' five statements have different column lists: VL_MERC2 appears only in the first, and
            ' VL_DESC1 only in the second and fourth. When the batch runs, each SELECT yields its
            ' own result set, in the order appended above.
            Return CMD

        Catch ex As Exception
            ' Any exception raised while building the text is rethrown as a plain Exception. Its
            ' message is 'RegC100 -', then a newline, then the original message. The original
            ' exception is not passed as InnerException, so its type and stack trace do not reach
            ' the caller.
            Throw New Exception("RegC100 -" & vbNewLine & ex.Message)
        End Try

    End Function

End Class
