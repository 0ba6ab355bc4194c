' Builds T-SQL query text for the C170, C190, C400, C405 and C410 records; nothing here opens a
' connection or runs a query. Each builder starts from a fixed SELECT, filters by store, and
' passes every caller string through SqlTexto before placing it inside a quoted literal. Optional
' filters are then appended, followed by any GROUP BY or ORDER BY. C170 and C190 read the same
' movement-item and note tables and share the CST and CFOP expressions. The terminal column that
' C400 reads from TB_ECF is the column C405 filters on, and C410 filters sales by a terminal code.
Option Strict Off
Option Explicit On

Imports System
Imports Auxiliares
Imports System.Data.SqlClient

Partial Public Class Comandos_ICMS_IPI

    ''' <summary>
    ''' Shared by every builder below. Each argument is placed between single quotes in the SQL, so
    ''' each quote inside the value is doubled to stay inside the literal. For example, O'NEIL
    ''' becomes O''NEIL.
    ''' </summary>
    Private Shared Function SqlTexto(ByVal sValor As String) As String
        ' A Nothing argument becomes an empty string, so the builders never fail on a missing
        ' value. Because of this, Nothing and "" produce the same SQL text.
        If sValor Is Nothing Then Return String.Empty
        Return sValor.Replace("'", "''")
    End Function

#Region "Registro C170"
    ''' <summary>
    ''' Builds the C170 item query for one store. Each optional filter is appended only when its
    ''' argument is not empty, so passing empty note, date and range strings selects every 'R' and
    ''' 'N' movement of the store, apart from cancelled items. The ByRef arguments are only read here.
    ''' </summary>
    Public Shared Function RegC170(ByVal sNumNota As String, ByRef sDtaNota As String, ByRef sCodLoja As String,
                                   Optional ByVal sDtInicio As String = "", Optional ByVal sDtFinal As String = "") As String
        ' Any exception while building the text leaves the function returning String.Empty, so a
        ' caller has to test for an empty result before running it.
        Try
            ' The expressions in this SELECT are tightly tied to the GROUP BY added at the end.
            ' Every column that is not wrapped in SUM must appear there with identical text, or
            ' SQL Server rejects the query. Adding a plain column or editing a CASE here therefore
            ' means editing the GROUP BY as well. ROW_NUMBER is ordered by product code over the
            ' whole result, so item numbers do not restart for each movement. They only form one
            ' note's sequence when the note filter narrows the query to that note.
            RegC170 = " SELECT                                      " & vbNewLine &
          "  'C170' AS REG_C170,                       " & vbNewLine &
          " IM.NRO_MOVIMENTACAO, " & vbNewLine &
          "  CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) + ' ' + CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,108) AS DTA_MOVIMENTACAO," & vbNewLine &
          "  ROW_NUMBER() OVER (ORDER BY IM.COD_PRODUTO) AS NUM_ITEM, " & vbNewLine &
          "  IM.COD_PRODUTO AS COD_ITEM,               " & vbNewLine &
          "  IM.DSC_PRODUTO AS DESCR_COMPL,            " & vbNewLine &
          "  SUM(IM.QTD_PEDIDO) AS QTD,                " & vbNewLine &
          "  ISNULL(ISNULL(PB.COD_UNIDADE,IM.COD_UNIDADE),'UN') AS UNID, " & vbNewLine &
          "  SUM(IM.VLR_LIQUIDO) AS VL_ITEM1,           " & vbNewLine &
          "  SUM(ISNULL(IM.VLR_LIQUIDO,0) + ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_ITEM2," & vbNewLine &
          "  SUM(ISNULL(QTD_PEDIDO,0) * ISNULL(VLR_ITEM,0)) AS VL_ITEM, " & vbNewLine &
          "  SUM(ISNULL(IM.VLR_DESC_TOTAL,0)) AS VL_DESC1,        " & vbNewLine &
          "  CONVERT(DECIMAL(10,2),ROUND(SUM((ISNULL(IM.VLR_DESC_TOTAL,0) * (IM.QTD_PEDIDO * IM.VLR_ITEM)) / 100),2,1)) AS VL_DESC,        " & vbNewLine &
          "  (CASE WHEN IM.FLG_MOVIMENTACAO = 'N' THEN '1' ELSE '0' END) AS IND_MOV, " & vbNewLine &
          "  CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,'1') = '1' THEN (CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN '500' ELSE '102' END) ELSE (CASE WHEN IM.COD_TRIBUTACAO = 'F' THEN '060' WHEN IM.COD_TRIBUTACAO = 'I' THEN '' ELSE '000' END )  END) ELSE ISNULL(IM.COD_SITUACAO,'') END AS CST_ICMS,              " & vbNewLine &
          " (CASE WHEN ISNULL(IM.NRO_CFOP,'') <> '' THEN 	ISNULL(IM.NRO_CFOP,'') ELSE CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN  (CASE WHEN ISNULL(E.UF,'') <> ISNULL(NTA.UF_NOTA,'') THEN '2403' ELSE '1403' END) ELSE (CASE WHEN ISNULL(E.UF,'') <> ISNULL(NTA.UF_NOTA,'') THEN '2102' ELSE '1102' END) END END) AS CFOP,                      " & vbNewLine &
          "  (CASE WHEN ISNULL(IM.NRO_CFOP,'') <> '' THEN 	ISNULL(IM.NRO_CFOP,'') ELSE CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN  (CASE WHEN ISNULL(E.UF,'') <> ISNULL(NTA.UF_NOTA,'') THEN '2403' ELSE '1403' END) ELSE (CASE WHEN ISNULL(E.UF,'') <> ISNULL(NTA.UF_NOTA,'') THEN '2102' ELSE '1102' END) END END) AS COD_NAT,                            " & vbNewLine &
          " SUM(CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' OR ISNULL(IM.PER_TRIBUTACAO,0) = 0 THEN 0 ELSE ISNULL(IM.VLR_LIQUIDO,0) END) AS VL_BC_ICMS, " & vbNewLine &
          "  ISNULL(IM.PER_TRIBUTACAO,0)  AS ALIQ_ICMS,          " & vbNewLine &
          " (CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '051' THEN 12 ELSE ISNULL(IM.PER_TRIBUTACAO,0) END ) AS ALIQ_ICMS1, " & vbNewLine &
          "  SUM((IM.VLR_LIQUIDO * ISNULL(IM.PER_TRIBUTACAO,0)) / 100) AS VL_ICMS1," & vbNewLine &
          "  SUM(CASE WHEN IM.COD_TRIBUTACAO = 'T' THEN (CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '051' THEN CONVERT(DECIMAL(12,2),(IM.VLR_LIQUIDO * 12 / 100)) ELSE CONVERT(DECIMAL(12,2),(IM.VLR_LIQUIDO * ISNULL(IM.PER_TRIBUTACAO,0)) / 100) END) ELSE 0 END )  AS VL_ICMS4," & vbNewLine &
          " SUM(CASE WHEN IM.NRO_CFOP = '5929' OR NTA.NRO_CFOP = '5929' THEN 0 ELSE CASE WHEN IM.COD_TRIBUTACAO = 'T' THEN (CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '051' THEN CONVERT(DECIMAL(12,2),(IM.VLR_LIQUIDO * 12 / 100)) ELSE CONVERT(DECIMAL(12,2),(IM.VLR_LIQUIDO * ISNULL(IM.PER_TRIBUTACAO,0)) / 100) END) ELSE 0 END END) AS VL_ICMS2, " & vbNewLine &
          "  SUM(ISNULL(IM.VLR_ICMS,0)) AS VL_ICMS3," & vbNewLine &
          " SUM(CASE WHEN IM.NRO_CFOP = '5929' OR NTA.NRO_CFOP = '5929' THEN 0 ELSE ISNULL(IM.VLR_ICMS,0) END) AS VL_ICMS, " & vbNewLine &
          "  SUM(ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_BC_ICMS_ST1," & vbNewLine &
          " 0 AS VL_BC_ICMS_ST, " & vbNewLine &
          "  0 AS ALIQ_ST,                            " & vbNewLine &
          "  0 AS VL_ICMS_ST,                         " & vbNewLine &
          "  '' AS IND_APUR,                           " & vbNewLine &
          "  '' AS CST_IPI,                            " & vbNewLine &
          "  '' AS COD_ENQ,                            " & vbNewLine &
          "  '' AS VL_BC_IPI,                          " & vbNewLine &
          "  '' AS ALIQ_IPI,                           " & vbNewLine &
          "  '' AS VL_IPI,                             " & vbNewLine &
          "  ISNULL(PS.COD_PIS,'04') AS CST_PIS,       " & vbNewLine &
          "  SUM(IM.VLR_LIQUIDO) AS VL_BC_PIS,         " & vbNewLine &
          "  ISNULL(PS.PER_PIS,0) AS ALIQ_PIS,         " & vbNewLine &
          "  '' AS QUANT_BC_PIS,                       " & vbNewLine &
          "  '' AS ALIQ_PIS_QUANT,                     " & vbNewLine &
          "  SUM((IM.VLR_LIQUIDO * ISNULL(PS.PER_PIS,0)) / 100) AS VL_PIS," & vbNewLine &
          "  ISNULL(CF.COD_COFINS,'04') AS CST_COFINS, " & vbNewLine &
          "  SUM(IM.VLR_LIQUIDO) AS VL_BC_COFINS,      " & vbNewLine &
          "  ISNULL(CF.PER_COFINS,0) AS ALIQ_COFINS,   " & vbNewLine &
          "  '' AS QUANT_BC_COFINS,                    " & vbNewLine &
          "  '' AS ALIQ_COFINS_QUANT,                  " & vbNewLine &
          "  SUM((IM.VLR_LIQUIDO * ISNULL(CF.PER_COFINS,0))/ 100) AS VL_COFINS," & vbNewLine &
          "  ISNULL(PC.COD_CONTA_ANALITICA,'') AS COD_CTA, " & vbNewLine &
          " 	PB.COD_CLASSIFICACAO,                    " & vbNewLine &
          " CL.DSC_CLASSIFICACAO                       " & vbNewLine &
          " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM     " & vbNewLine &
          " LEFT OUTER JOIN TB_NOTA (NOLOCK) NTA ON " & vbNewLine &
          " NTA.COD_LOJA = IM.COD_LOJA AND        " & vbNewLine &
          " NTA.NRO_NOTA = IM.NRO_MOVIMENTACAO AND " & vbNewLine &
          " NTA.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO " & vbNewLine &
          " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON    " & vbNewLine &
          "   PB.COD_PRODUTO = IM.COD_PRODUTO          " & vbNewLine &
          " LEFT OUTER JOIN TB_CLASSIFICACAO CL ON     " & vbNewLine &
          "   CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO " & vbNewLine &
          " LEFT OUTER JOIN TB_EMPRESAS E (NOLOCK) On " & vbNewLine &
          " E.COD_LOJA = IM.COD_LOJA " & vbNewLine &
          " LEFT OUTER JOIN TB_OPERACAO_FISCAL OPF ON  " & vbNewLine &
          "   OPF.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO And " & vbNewLine &
          "   OPF.FLG_TIPO_OPERACAO = (CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN 'B'  " & vbNewLine &
                                    "                            ELSE IM.FLG_MOVIMENTACAO END)  AND            " & vbNewLine &
          "   OPF.FLG_OPERACAO = IM.FLG_OPERACAO And   " & vbNewLine &
          "   OPF.COD_LOJA = IM.COD_LOJA  AND             " & vbNewLine &
          " OPF.FLG_CGCPF = (CASE WHEN LEN(ISNULL(NTA.NRO_CNPJ,'')) <= 11 THEN 'N' ELSE 'S' END) AND  " & vbNewLine &
          " OPF.FLG_ESTADO = (Case When ISNULL(NTA.UF_NOTA,'') = ISNULL(E.UF,'') THEN 'D' ELSE 'F' END) " & vbNewLine &
          " LEFT OUTER JOIN TB_PIS PS On               " & vbNewLine &
          "   PS.COD_PIS = OPF.COD_PIS And             " & vbNewLine &
          "   PS.FLAG_PIS = OPF.FLG_PIS                " & vbNewLine &
          " LEFT OUTER JOIN TB_COFINS CF On            " & vbNewLine &
          "   CF.COD_COFINS = OPF.COD_COFINS And       " & vbNewLine &
          "   CF.FLAG_COFINS = OPF.FLG_COFINS          " & vbNewLine &
          " LEFT OUTER JOIN TB_PLANO_CONTABEIS (NOLOCK) PC ON " & vbNewLine &
          " PC.IDE_CFOP = (SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = NTA.NRO_CFOP) AND " & vbNewLine &
          " PC.COD_LOJA = IM.COD_LOJA " & vbNewLine &
          " WHERE                                      " & vbNewLine &
          "   IM.COD_LOJA ='" & SqlTexto(sCodLoja) & "' AND      " & vbNewLine &
          "   IM.FLG_MOVIMENTACAO in ('R', 'N') AND ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'C' " & vbNewLine
            ' The movement number is matched on its last nine characters only. A stored value of
            ' '0000123456789' is therefore found by passing '123456789'. A shorter stored value is
            ' compared whole, because RIGHT returns the entire string when it has fewer than nine
            ' characters.
            If sNumNota <> String.Empty Then
                RegC170 = RegC170 & " AND RIGHT(IM.NRO_MOVIMENTACAO,9) ='" & SqlTexto(sNumNota) & "' " & vbNewLine
            End If
            ' This is an exact match against the full datetime of the movement. The string has to
            ' carry the same time part as the stored value, or no rows match.
            If sDtaNota <> String.Empty Then
                RegC170 = RegC170 & " AND IM.DTA_MOVIMENTACAO ='" & SqlTexto(sDtaNota) & "' " & vbNewLine
            End If
            If sDtInicio <> String.Empty Then
                RegC170 = RegC170 & " AND IM.DTA_MOVIMENTACAO >='" & SqlTexto(sDtInicio) & "' " & vbNewLine
            End If
            ' The time 23:59:59 is appended to the end date so that movements during the last day
            ' are included. This only works when the caller passes a bare date. A value that
            ' already carries a time would produce an invalid literal.
            If sDtFinal <> String.Empty Then
                RegC170 = RegC170 & " AND IM.DTA_MOVIMENTACAO <='" & SqlTexto(sDtFinal) & " 23:59:59' " & vbNewLine
            End If
            ' One output row is produced per movement, date, product, CST, CFOP, ICMS rate,
            ' PIS/COFINS code and rate, and classification. If the same product appears in one
            ' note with two different rates, it yields two C170 rows, each with its own quantity
            ' and value sums.
            RegC170 = RegC170 & " GROUP BY                                   " & vbNewLine &
                                " IM.NRO_MOVIMENTACAO, " & vbNewLine &
                                "  CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) + ' ' + CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,108)," & vbNewLine &
                                " E.COD_REGIME, " & vbNewLine &
                                " IM.COD_TRIBUTACAO, " & vbNewLine &
                                "   IM.COD_PRODUTO,                           " & vbNewLine &
                                "   IM.DSC_PRODUTO,                           " & vbNewLine &
                                "   ISNULL(IM.COD_SITUACAO,''), " & vbNewLine &
                                "   ISNULL(ISNULL(PB.COD_UNIDADE,IM.COD_UNIDADE),'UN'), " & vbNewLine &
                                "   CASE WHEN IM.FLG_MOVIMENTACAO = 'N' THEN '1' ELSE '0' END,  " & vbNewLine &
                                "   CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,'1') = '1' THEN (CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN '500' ELSE '102' END) ELSE (CASE WHEN IM.COD_TRIBUTACAO = 'F' THEN '060' WHEN IM.COD_TRIBUTACAO = 'I' THEN '' ELSE '000' END )  END) ELSE ISNULL(IM.COD_SITUACAO,'') END," & vbNewLine &
                                "   (CASE WHEN ISNULL(IM.NRO_CFOP,'') <> '' THEN 	ISNULL(IM.NRO_CFOP,'') ELSE CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN  (CASE WHEN ISNULL(E.UF,'') <> ISNULL(NTA.UF_NOTA,'') THEN '2403' ELSE '1403' END) ELSE (CASE WHEN ISNULL(E.UF,'') <> ISNULL(NTA.UF_NOTA,'') THEN '2102' ELSE '1102' END) END END), " & vbNewLine &
                                "   ISNULL(IM.PER_TRIBUTACAO,0),                        " & vbNewLine &
                                "   PS.PER_PIS,                               " & vbNewLine &
                                "   CF.PER_COFINS,                            " & vbNewLine &
                                "   CF.COD_COFINS,                            " & vbNewLine &
                                "   PS.COD_PIS,                               " & vbNewLine &
                                "   PB.COD_CLASSIFICACAO,                     " & vbNewLine &
                                "   CL.DSC_CLASSIFICACAO,                      " & vbNewLine &
                                " ISNULL(PC.COD_CONTA_ANALITICA,'') " & vbNewLine
        Catch ex As Exception
            ' The Catch returns empty text rather than rethrowing, so the error itself is not
            ' passed on to the caller.
            Return String.Empty
        End Try
    End Function
#End Region

#Region "Registro C190"
    ''' <summary>
    ''' Summarises items per movement into C190 totals grouped by CST, CFOP and ICMS rate. Unlike
    ''' C170, it does not limit FLG_MOVIMENTACAO, so every item type of the store that is not
    ''' cancelled is counted. The ByRef parameters are only read.
    ''' </summary>
    Public Shared Function RegC190(ByRef sNumNota As String, ByVal sDtaNota As String, ByRef sCodLoja As String,
                                   Optional ByVal sDtInicio As String = "", Optional ByVal sDtFInal As String = "") As String
        Try
            ' CST_ICMS: a stored COD_SITUACAO wins. Otherwise the regime decides. For example,
            ' with no situation code, a null COD_REGIME treated as '1' and COD_TRIBUTACAO 'T', the
            ' result is '102'; with regime '2' and tributação 'F', it is '060'. CFOP: a stored
            ' NRO_CFOP wins. Otherwise tributação 'F' (or null) gives '2403' when the store UF and
            ' the note UF differ and '1403' when they match; any other tributação gives '2102' or
            ' '1102' in the same way.
            RegC190 = " SELECT                                             " & vbNewLine &
               " 'C190' AS REG_C190,                                " & vbNewLine &
               " IM.NRO_MOVIMENTACAO, " & vbNewLine &
               "  CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) + ' ' + CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,108) AS DTA_MOVIMENTACAO," & vbNewLine &
               " CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,'1') = '1' THEN (CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN '500' ELSE '102' END) ELSE (CASE WHEN IM.COD_TRIBUTACAO = 'F' THEN '060' WHEN IM.COD_TRIBUTACAO = 'I' THEN '' ELSE '000' END )  END) ELSE ISNULL(IM.COD_SITUACAO,'') END AS CST_ICMS,              " & vbNewLine &
               " (CASE WHEN ISNULL(IM.NRO_CFOP,'') <> '' THEN 	ISNULL(IM.NRO_CFOP,'') ELSE CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN  (CASE WHEN ISNULL(E.UF,'') <> ISNULL(NTA.UF_NOTA,'') THEN '2403' ELSE '1403' END) ELSE (CASE WHEN ISNULL(E.UF,'') <> ISNULL(NTA.UF_NOTA,'') THEN '2102' ELSE '1102' END) END END) AS CFOP, " & vbNewLine &
               " ISNULL(IM.PER_TRIBUTACAO,0) AS ALIQ_ICMS,          " & vbNewLine &
               " SUM(ISNULL(IM.VLR_LIQUIDO,0)+ ISNULL(IM.VLR_SUBSTITUICAO,0)+ ISNULL(IM.VLR_OUTROS,0) + ISNULL(IM.VLR_FRETE,0)) AS VL_OPR1," & vbNewLine &
               " SUM(ISNULL(IM.VLR_LIQUIDO,0)+ ISNULL(IM.VLR_SUBSTITUICAO,0) + ISNULL(IM.VLR_IPI,0)+ ISNULL(IM.VLR_OUTROS,0) + ISNULL(IM.VLR_FRETE,0)) AS VL_OPR, " & vbNewLine &
               " SUM(ISNULL(IM.VLR_LIQUIDO,0) + ISNULL(IM.VLR_SUBSTITUICAO,0)) AS VL_OPR2," & vbNewLine &
               " SUM(ISNULL(IM.VLR_LIQUIDO,0)+ ISNULL(IM.VLR_SUBSTITUICAO,0) + ISNULL(IM.VLR_IPI,0) + ISNULL(IM.VLR_OUTROS,0)) AS VL_OPR3, " & vbNewLine &
               " SUM(CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' OR ISNULL(IM.PER_TRIBUTACAO,0) = 0 THEN 0 ELSE CASE WHEN IM.NRO_CFOP = '5929' OR NTA.NRO_CFOP = '5929' THEN 0 ELSE ISNULL(IM.VLR_LIQUIDO,0) END END) AS VL_BC_ICMS,          " & vbNewLine &
               " SUM(CASE WHEN IM.NRO_CFOP = '5929' OR NTA.NRO_CFOP = '5929' THEN 0 ELSE ISNULL(IM.VLR_ICMS,0) END) AS VL_ICMS,                " & vbNewLine &
               " SUM(CASE WHEN IM.NRO_CFOP = '5929' OR NTA.NRO_CFOP = '5929' THEN 0 ELSE CASE WHEN IM.COD_TRIBUTACAO = 'T' THEN (CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '051' THEN CONVERT(DECIMAL(12,2),(IM.VLR_LIQUIDO * 12 / 100)) ELSE CONVERT(DECIMAL(12,2),(IM.VLR_LIQUIDO * ISNULL(IM.PER_TRIBUTACAO,0)) / 100) END) ELSE 0 END END) AS VL_ICMS2, " & vbNewLine &
               " SUM(CASE WHEN IM.NRO_CFOP = '5929' OR NTA.NRO_CFOP = '5929' THEN 0 ELSE ((IM.VLR_LIQUIDO * IM.PER_TRIBUTACAO )/ 100) END)  AS VL_ICMS1," & vbNewLine &
               " SUM(CASE WHEN IM.NRO_CFOP = '5929' OR NTA.NRO_CFOP = '5929' THEN 0 ELSE ISNULL(IM.VLR_SUBSTITUICAO,0) END ) AS VL_BC_ICMS_ST1," & vbNewLine &
               " 0 AS VL_BC_ICMS_ST, " & vbNewLine &
               " '0' AS VL_ICMS_ST,                                 " & vbNewLine &
               " '0' AS VL_RED_BC,                                  " & vbNewLine &
               " SUM(ISNULL(IM.VLR_IPI,0)) AS VL_IPI,               " & vbNewLine &
               " '' AS COD_OBS                                      " & vbNewLine &
               " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM             " & vbNewLine &
               " LEFT OUTER JOIN TB_NOTA (NOLOCK) NTA ON " & vbNewLine &
               " NTA.COD_LOJA = IM.COD_LOJA AND        " & vbNewLine &
               " NTA.NRO_NOTA = IM.NRO_MOVIMENTACAO AND " & vbNewLine &
               " NTA.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO " & vbNewLine &
               " LEFT OUTER JOIN TB_EMPRESAS E (NOLOCK) ON " & vbNewLine &
               " E.COD_LOJA = IM.COD_LOJA " & vbNewLine &
               " WHERE                                              " & vbNewLine &
               " IM.COD_LOJA ='" & SqlTexto(sCodLoja) & "' AND                " & vbNewLine &
               " ISNULL(IM.STS_ITEM_MOVIMENTACAO,'Q') <> 'C'        " & vbNewLine
            ' This uses the same nine-character suffix match on the movement number as C170.
            If sNumNota <> String.Empty Then
                RegC190 = RegC190 & " AND RIGHT(IM.NRO_MOVIMENTACAO,9) ='" & SqlTexto(sNumNota) & "' " & vbNewLine
            End If
            If sDtaNota <> String.Empty Then
                RegC190 = RegC190 & " AND IM.DTA_MOVIMENTACAO = '" & SqlTexto(sDtaNota) & "' " & vbNewLine
            End If
            If sDtInicio <> String.Empty Then
                RegC190 = RegC190 & " AND IM.DTA_MOVIMENTACAO >= '" & SqlTexto(sDtInicio) & "' " & vbNewLine
            End If
            ' As in C170, the end bound becomes the last second of the given day. Because of this,
            ' sDtFInal must be a date without a time part.
            If sDtFInal <> String.Empty Then
                RegC190 = RegC190 & " AND IM.DTA_MOVIMENTACAO <= '" & SqlTexto(sDtFInal) & " 23:59:59' " & vbNewLine
            End If
            ' The groups are movement, date, regime, CST, CFOP and ICMS rate. The regime appears
            ' here even though it is not selected; it is listed because the CST expression reads
            ' it. Two item rows fall into the same C190 line only when all of these values agree.
            RegC190 = RegC190 & " GROUP BY  " & vbNewLine &
                  " IM.NRO_MOVIMENTACAO, " & vbNewLine &
                  "  CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) + ' ' + CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,108)," & vbNewLine &
                  " E.COD_REGIME, " & vbNewLine &
                  " CASE WHEN ISNULL(IM.COD_SITUACAO,'') = '' THEN (CASE WHEN ISNULL(E.COD_REGIME,'1') = '1' THEN (CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN '500' ELSE '102' END) ELSE (CASE WHEN IM.COD_TRIBUTACAO = 'F' THEN '060' WHEN IM.COD_TRIBUTACAO = 'I' THEN '' ELSE '000' END )  END) ELSE ISNULL(IM.COD_SITUACAO,'') END,                        " & vbNewLine &
                  " (CASE WHEN ISNULL(IM.NRO_CFOP,'') <> '' THEN 	ISNULL(IM.NRO_CFOP,'') ELSE CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN  (CASE WHEN ISNULL(E.UF,'') <> ISNULL(NTA.UF_NOTA,'') THEN '2403' ELSE '1403' END) ELSE (CASE WHEN ISNULL(E.UF,'') <> ISNULL(NTA.UF_NOTA,'') THEN '2102' ELSE '1102' END) END END),                            " & vbNewLine &
                  " ISNULL(IM.PER_TRIBUTACAO,0) " & vbNewLine
        Catch ex As Exception
            ' As in the other builders, a failure produces empty text instead of a partial query.
            Return String.Empty
        End Try
    End Function
#End Region

#Region "Registro C400"
    ''' <summary>
    ''' Lists the fiscal printers of one store that have reduction records between the two dates.
    ''' Each date gets a start-of-day or end-of-day time appended, so both arguments must be bare
    ''' dates. The ByRef arguments are only read.
    ''' </summary>
    Public Shared Function RegC400(ByRef sDtaInicial As String, ByRef sDtaFinal As String, ByRef sCodLoja As String, Optional ByVal bHomol As Boolean = False) As String
        Try
            ' DISTINCT collapses the many reduction rows an ECF has in the period into one line
            ' per model, serial, terminal and terminal code combination. For example, ten days of
            ' reductions on a single printer give one C400 row.
            RegC400 = "  SELECT DISTINCT                                           " & vbNewLine &
                      " 'C400' AS REG_C400,                                        " & vbNewLine &
                      " '2D' AS COD_MOD,                                           " & vbNewLine &
                      " ISNULL(UPPER(IMF.DSC_IMPRESSORAS_FISCAL),'') AS ECF_MOD,   " & vbNewLine &
                      " ISNULL(EF.NRO_SERIE,'') AS NRO_SERIE,                      " & vbNewLine &
                      " ISNULL(EF.NRO_TERMINAL,'') AS ECF_CX,                      " & vbNewLine &
                      " ISNULL(TM.COD_TERMINAL,'') AS COD_TERMINAL                 " & vbNewLine &
                      " FROM TB_ECF (NOLOCK) EF                                    " & vbNewLine &
                      " LEFT OUTER JOIN TB_TERMINAL(NOLOCK) TM ON                  " & vbNewLine &
                      " TM.COD_LOJA = EF.COD_LOJA And                              " & vbNewLine &
                      " TM.COD_TERMINAL = EF.NRO_TERMINAL                          " & vbNewLine &
                      " LEFT OUTER JOIN TB_IMPRESSORAS_FISCAL (NOLOCK) IMF ON      " & vbNewLine &
                      " IMF.COD_LOJA = TM.COD_LOJA And                             " & vbNewLine &
                      " IMF.COD_IMPRESSORAS_FISCAL = TM.COD_IMPRESSORA_FISCAL      " & vbNewLine &
                      " WHERE                                                      " & vbNewLine &
                      " EF.COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND                       " & vbNewLine &
                      " EF.DTA_REDUCAO >= '" & SqlTexto(sDtaInicial) & " 00:00:00' AND       " & vbNewLine &
                      " EF.DTA_REDUCAO <= '" & SqlTexto(sDtaFinal) & " 23:59:59'             " & vbNewLine
            ' The terminal-type test sits in WHERE, not in the LEFT JOIN. A NULL FLG_TIPO_TERMINAL
            ' therefore fails the <> test, so when bHomol is True, ECF rows with no matching
            ' terminal are dropped as well as 'H' terminals.
            If bHomol = True Then
                RegC400 = RegC400 & " AND TM.FLG_TIPO_TERMINAL <> 'H' " & vbNewLine
            End If
        Catch ex As Exception
            ' Callers receive an empty string here if building the text threw an exception.
            Return String.Empty
        End Try
    End Function
#End Region

#Region "Registro C405"
    ''' <summary>
    ''' Returns the ECF reduction rows of one terminal in the period, ordered by ECF date. The date
    ''' strings are used exactly as passed, with no time appended, unlike C400 which filters on
    ''' DTA_REDUCAO instead of DTA_ECF.
    ''' </summary>
    Public Shared Function Regc405(ByVal sCodLoja As String,
                                       ByVal sDtInicio As String, ByVal sDtFinal As String, ByVal sTerminal As String,
                                       Optional ByVal bHomol As Boolean = False) As String
        Try
            ' The leading "--C405" line is a SQL comment, so it labels the batch without affecting
            ' the results. The selected columns carry no table prefix and are resolved by SQL
            ' Server against TB_ECF and TB_TERMINAL.
            Regc405 = "--C405" & vbNewLine &
                  " SELECT" & vbNewLine &
                  " 'C405' AS DSC_REGISTRO," & vbNewLine &
                  " NRO_TERMINAL," & vbNewLine &
                  " DTA_ECF," & vbNewLine &
                  " ISNULL(NRO_REINICIO,0) AS NRO_REINICIO," & vbNewLine &
                  " ISNULL(NRO_REDUCAOZ,0) AS NRO_REDUCAOZ," & vbNewLine &
                  " ISNULL(COO_FINAL,0) AS COO_FINAL," & vbNewLine &
                  " ISNULL(NRO_GTFINAL,0) AS NRO_GTFINAL," & vbNewLine &
                  " ISNULL(VLR_BRUTO,0) AS VLR_BRUTO," & vbNewLine &
                  " ISNULL(VLR_CANCELAMENTO,0) AS VLR_CANCELAMENTO, " & vbNewLine &
                  " ISNULL(VLR_DESCONTO,0) AS VLR_DESCONTO " & vbNewLine &
                  " FROM TB_ECF ECF (NOLOCK) " & vbNewLine &
                  " LEFT OUTER JOIN TB_TERMINAL T (NOLOCK) ON " & vbNewLine &
                  " T.COD_TERMINAL = ECF.NRO_TERMINAL AND " & vbNewLine &
                  " T.COD_LOJA = ECF.COD_LOJA " & vbNewLine &
                  " WHERE" & vbNewLine &
                  " ECF.COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND" & vbNewLine &
                  " ECF.DTA_ECF >= '" & SqlTexto(sDtInicio) & "' AND" & vbNewLine &
                  " ECF.DTA_ECF <= '" & SqlTexto(sDtFinal) & "' AND " & vbNewLine &
                  " ECF.NRO_TERMINAL = '" & SqlTexto(sTerminal) & "' " & vbNewLine

            ' This filter is added before GROUP BY, so it joins the WHERE conjunction. As in C400,
            ' terminals with no match in TB_TERMINAL are excluded by it when bHomol is True.
            If bHomol = True Then
                Regc405 = Regc405 & " AND T.FLG_TIPO_TERMINAL <> 'H' " & vbNewLine
            End If

            ' Grouping on every selected expression works like DISTINCT: identical reduction rows
            ' stored more than once for the same terminal and day come out as a single row. The
            ' ISNULL forms must match the SELECT text exactly.
            Regc405 = Regc405 & " GROUP BY NRO_TERMINAL, " & vbNewLine &
                  "		 DTA_ECF," & vbNewLine &
                  "		 ISNULL(NRO_REINICIO,0)," & vbNewLine &
                  "     ISNULL(NRO_REDUCAOZ,0)," & vbNewLine &
                  "		 ISNULL(COO_FINAL,0)," & vbNewLine &
                  "		 ISNULL(NRO_GTFINAL,0)," & vbNewLine &
                  "		 ISNULL(VLR_BRUTO,0)," & vbNewLine &
                  "     ISNULL(VLR_CANCELAMENTO,0), " & vbNewLine &
                  "     ISNULL(VLR_DESCONTO,0) " & vbNewLine &
                  " ORDER BY DTA_ECF" & vbNewLine

        Catch ex As Exception
            ' If building the text throws, an empty string is returned, so the caller must check
            ' before executing.
            Return String.Empty
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Totals the sales items ('V' movements) of one terminal in the period into a single row.
    ''' Unlike the other builders it has no Try block, so an exception reaches the caller instead of
    ''' becoming an empty string.
    ''' </summary>
    Public Shared Function REGC410(ByVal sCodloja As String, ByVal sDtInicio As String, ByVal sDtFinaL As String, ByVal sTerminal As String, Optional ByVal bHomol As Boolean = False) As String
        ' VLR_BRUTO is item price times quantity, while PIS and COFINS are percentages of the net
        ' value. For example, PER_PIS 1.65 on a net value of 100 adds 1.65 to VLR_PIS. Null rates
        ' or null values count as zero through ISNULL. The WHERE tests on T.FLG_TIPO_TERMINAL and
        ' V.COD_TERMINAL reject rows where those left joins found nothing, so only items linked to
        ' a sale on a terminal of type 'F' are summed.
        REGC410 = "--C410" & vbNewLine &
                  " SELECT" & vbNewLine &
                  " 'C410' AS DSC_REGISTRO," & vbNewLine &
                  " V.COD_TERMINAL," & vbNewLine &
                  " SUM(ISNULL(VLR_LIQUIDO,0)) AS VLR_LIQUIDO," & vbNewLine &
                  " SUM(ISNULL(I.VLR_ITEM,0) * ISNULL(I.QTD_PEDIDO,0)) AS VLR_BRUTO, " & vbNewLine &
                  " SUM(((ISNULL(P.PER_PIS,0) * ISNULL(VLR_LIQUIDO,0)) / 100)) AS VLR_PIS," & vbNewLine &
                  " SUM(((ISNULL(C.PER_COFINS,0) * ISNULL(VLR_LIQUIDO,0)) / 100)) AS VLR_COFINS" & vbNewLine &
                  " FROM TB_ITENS_MOVIMENTACAO I " & vbNewLine &
                  " LEFT OUTER JOIN TB_VENDAS V ON" & vbNewLine &
                  " V.NRO_VENDA = I.NRO_MOVIMENTACAO AND" & vbNewLine &
                  " V.COD_LOJA = I.COD_LOJA AND" & vbNewLine &
                  " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO" & vbNewLine &
                  " LEFT OUTER JOIN TB_TERMINAL T ON" & vbNewLine &
                  " T.COD_TERMINAL = V.COD_TERMINAL AND T.COD_LOJA = V.COD_LOJA " & vbNewLine &
                  " LEFT OUTER JOIN TB_PIS P ON" & vbNewLine &
                  " P.COD_PIS = I.COD_PIS AND" & vbNewLine &
                  " P.FLAG_PIS = I.FLG_OPERACAO" & vbNewLine &
                  " LEFT OUTER JOIN TB_COFINS C ON" & vbNewLine &
                  " C.COD_COFINS = I.COD_COFINS AND" & vbNewLine &
                  " C.FLAG_COFINS = I.FLG_OPERACAO " & vbNewLine &
                  " WHERE" & vbNewLine &
                  " I.COD_LOJA = '" & SqlTexto(sCodloja) & "' AND" & vbNewLine &
                  " I.DTA_MOVIMENTACAO >= '" & SqlTexto(sDtInicio) & "' AND" & vbNewLine &
                  " I.DTA_MOVIMENTACAO <= '" & SqlTexto(sDtFinaL) & "' AND" & vbNewLine &
                  " I.FLG_MOVIMENTACAO = 'V' AND" & vbNewLine &
                  " T.FLG_TIPO_TERMINAL = 'F' AND" & vbNewLine &
                  " V.COD_TERMINAL = '" & SqlTexto(sTerminal) & "'" & vbNewLine

        If bHomol = True Then
            REGC410 = REGC410 & " AND T.FLG_TIPO_TERMINAL <> 'H' " & vbNewLine
        End If
        ' All remaining rows share the single requested terminal, so the grouping yields at most
        ' one row. When no sale matches, the query returns no rows at all rather than a row of
        ' zeros.
        REGC410 = REGC410 & " GROUP BY V.COD_TERMINAL" & vbNewLine &
                  " ORDER BY V.COD_TERMINAL" & vbNewLine
    End Function

End Class
