' Builds SQL Server command text for configuration, PIS/COFINS and NF-e upserts, NF-e numbering
' and lookups, stock-movement checks, transaction-log sizing and shrinking, purging of old store
' data and occurrence logging. No method opens a connection or runs anything; each only returns a
' string, so the caller executes it and binds every @ parameter where one is used. Text arguments
' that end up in the SQL are first passed through TextoSql and then spliced between single quotes.
' Several builders wrap the concatenation in Try/Catch and return String.Empty if it throws, so an
' empty result means no statement was built. VerUltNfe and UpdateNfe work as a pair: a number
' counts toward the next NF-e number only after its status has been filled.
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports Microsoft.Win32

Partial Public Class StringConexao

    ''' <summary>
    ''' Returns an IF EXISTS / UPDATE / ELSE INSERT batch keyed on store, section, key, type flag
    ''' and terminal, so calling it twice with the same five values leaves one row with the newer
    ''' value and user. For example, store '01', section 'PDV', key 'PORTA', type 1 and terminal '3'
    ''' with an existing row updates DSC_VALOR there; with no such row it inserts one. Only
    ''' DSC_VALOR, COD_USUARIO_SISTEMA and the timestamp change on update. iFLGTIPO is an Integer
    ''' and is not passed through TextoSql, but it is still written between quotes as in '1'.
    ''' </summary>
    Public Shared Function UpdateConfiguracao(ByVal sCODLOJA As String, _
                                               ByVal sDSCSECAO As String, _
                                               ByVal sDSCCHAVE As String, _
                                               ByVal iFLGTIPO As Integer, _
                                               ByVal sDSCVALOR As String, _
                                               ByVal sCODUSUARIOSISTEMA As String, _
                                               ByVal sCODTERMINAL As String) As String

        Dim stringSQL As String
        Try
            ' Every text value goes through TextoSql here, before the string is built, because
            ' each one is spliced into the SQL more than once (in the EXISTS test, the UPDATE
            ' filter and the INSERT values).
            sCODLOJA = TextoSql(sCODLOJA)
            sDSCSECAO = TextoSql(sDSCSECAO)
            sDSCCHAVE = TextoSql(sDSCCHAVE)
            sDSCVALOR = TextoSql(sDSCVALOR)
            sCODUSUARIOSISTEMA = TextoSql(sCODUSUARIOSISTEMA)
            sCODTERMINAL = TextoSql(sCODTERMINAL)

            ' The WHERE clauses of the EXISTS test and of the UPDATE must stay identical. If they
            ' differ, the test can find a row that the UPDATE then misses, and no insert happens
            ' either.
            stringSQL = " IF EXISTS(SELECT DSC_CHAVE FROM TB_CONFIGURACAO " & vbNewLine & _
                        " WHERE " & vbNewLine & _
                        " COD_LOJA = '" & sCODLOJA & "' AND " & vbNewLine & _
                        " DSC_SECAO= '" & sDSCSECAO & "' AND " & vbNewLine & _
                        " DSC_CHAVE= '" & sDSCCHAVE & "' AND " & vbNewLine & _
                        " FLG_TIPO= '" & iFLGTIPO & "' AND " & vbNewLine & _
                        " COD_TERMINAL= '" & sCODTERMINAL & "') " & vbNewLine & _
                        " BEGIN " & vbNewLine & _
                        " UPDATE TB_CONFIGURACAO SET " & vbNewLine & _
                        " DSC_VALOR = '" & sDSCVALOR & "' , " & vbNewLine & _
                        " COD_USUARIO_SISTEMA = '" & sCODUSUARIOSISTEMA & "' , " & vbNewLine & _
                        " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine & _
                       " WHERE " & vbNewLine & _
                        " COD_LOJA = '" & sCODLOJA & "' AND " & vbNewLine & _
                        " DSC_SECAO= '" & sDSCSECAO & "' AND " & vbNewLine & _
                        " DSC_CHAVE= '" & sDSCCHAVE & "' AND " & vbNewLine & _
                        " FLG_TIPO= '" & iFLGTIPO & "' AND " & vbNewLine & _
                        " COD_TERMINAL= '" & sCODTERMINAL & "' " & vbNewLine & _
                        " END " & vbNewLine & _
                        " ELSE " & vbNewLine & _
                        " BEGIN" & vbNewLine & _
                        "     INSERT INTO TB_CONFIGURACAO" & vbNewLine & _
                        "        (COD_LOJA," & vbNewLine & _
                        "         DSC_SECAO," & vbNewLine & _
                        "         DSC_CHAVE," & vbNewLine & _
                        "         FLG_TIPO," & vbNewLine & _
                        "         DSC_VALOR," & vbNewLine & _
                        "         DTA_ULT_ALTERACAO," & vbNewLine & _
                        "         COD_USUARIO_SISTEMA," & vbNewLine & _
                        "         COD_TERMINAL)" & vbNewLine & _
                        "     VALUES" & vbNewLine & _
                        "        ('" & sCODLOJA & "'," & vbNewLine & _
                        "         '" & sDSCSECAO & "'," & vbNewLine & _
                        "         '" & sDSCCHAVE & "'," & vbNewLine & _
                        "         '" & iFLGTIPO & "'," & vbNewLine & _
                        "         '" & sDSCVALOR & "'," & vbNewLine & _
                        "         GETDATE()," & vbNewLine & _
                        "         '" & sCODUSUARIOSISTEMA & "'," & vbNewLine & _
                        "         '" & sCODTERMINAL & "')" & vbNewLine & _
                        " END" & vbNewLine

        Catch ex As Exception
            ' The caller receives an empty string instead of an exception and must check for it
            ' before executing.
            stringSQL = String.Empty
        End Try

        Return stringSQL

    End Function
    Public Shared Function UpdateCofins() As String
        Dim stringSQL As String
        Try
            ' DTA_ULT_ALTERACAO comes from the server clock through GETDATE() in both branches, so
            ' no date parameter is needed.
            stringSQL = " IF EXISTS(SELECT COD_COFINS FROM TB_COFINS WHERE COD_COFINS = @CODCOFINS AND FLAG_COFINS=@FLAGCOFINS) " & vbNewLine & _
                                    " BEGIN " & vbNewLine & _
                                    "      UPDATE TB_COFINS SET " & vbNewLine & _
                                    "      PER_COFINS = @PERCOFINS, " & vbNewLine & _
                                    "      DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine & _
                                    "      WHERE " & vbNewLine & _
                                    "      COD_COFINS = @CODCOFINS AND" & vbNewLine & _
                                    "      FLAG_COFINS = @FLAGCOFINS " & vbNewLine & _
                                    " END " & vbNewLine & _
                                    " ELSE " & vbNewLine & _
                                    " BEGIN " & vbNewLine & _
                                    "      INSERT INTO TB_COFINS  ( " & vbNewLine & _
                                    "             COD_COFINS, " & vbNewLine & _
                                    "             PER_COFINS, " & vbNewLine & _
                                    "             FLAG_COFINS, " & vbNewLine & _
                                    "             DTA_ULT_ALTERACAO) " & vbNewLine & _
                                    "               VALUES( " & vbNewLine & _
                                    "             @CODCOFINS, " & vbNewLine & _
                                    "             @PERCOFINS, " & vbNewLine & _
                                    "             @FLAGCOFINS, " & vbNewLine & _
                                    "             GETDATE()) " & vbNewLine & _
                                    " END " & vbNewLine


        Catch ex As Exception
            stringSQL = String.Empty
        End Try

        Return stringSQL
    End Function
    ''' <summary>
    ''' Sets the status of one NF-e, identified by store, series, model and number. The
    ''' ISNULL(STS_NFE,'') = '' filter means only a note whose status is still NULL or empty is
    ''' touched. Once a status is set, running this again affects zero rows, and the caller can use
    ''' the affected-row count to tell.
    ''' </summary>
    Public Shared Function UpdateNfe() As String

        Dim stringSQL As String
        stringSQL = " UPDATE TB_NFE SET " & vbNewLine & _
                    " STS_NFE = @STSNFE " & vbNewLine & _
                    " WHERE" & vbNewLine & _
                    " COD_LOJA = @CODLOJA AND " & vbNewLine & _
                    " NRO_SERIE = @NROSERIE AND " & vbNewLine & _
                    " NRO_MODELO = @NROMODELO AND " & vbNewLine & _
                    " ISNULL(STS_NFE,'') = '' AND " & vbNewLine & _
                    " NRO_NFE = @NRONFE " & vbNewLine

        Return stringSQL
    End Function
    Public Shared Function UpdatePIS() As String
        Dim stringSQL As String
        Try
            stringSQL = " IF EXISTS(SELECT COD_PIS FROM TB_PIS WHERE COD_PIS = @CODPIS AND FLAG_PIS=@FLAGPIS) " & vbNewLine & _
                                    " BEGIN " & vbNewLine & _
                                    "      UPDATE TB_PIS SET " & vbNewLine & _
                                    "      PER_PIS = @PERPIS, " & vbNewLine & _
                                    "      DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine & _
                                    "      WHERE " & vbNewLine & _
                                    "      COD_PIS = @CODPIS AND" & vbNewLine & _
                                    "      FLAG_PIS = @FLAGPIS " & vbNewLine & _
                                    " END " & vbNewLine & _
                                    " ELSE " & vbNewLine & _
                                    " BEGIN " & vbNewLine & _
                                    "      INSERT INTO TB_PIS  ( " & vbNewLine & _
                                    "             COD_PIS, " & vbNewLine & _
                                    "             PER_PIS, " & vbNewLine & _
                                    "             FLAG_PIS, " & vbNewLine & _
                                    "             DTA_ULT_ALTERACAO) " & vbNewLine & _
                                    "               VALUES( " & vbNewLine & _
                                    "             @CODPIS, " & vbNewLine & _
                                    "             @PERPIS, " & vbNewLine & _
                                    "             @FLAGPIS, " & vbNewLine & _
                                    "             GETDATE()) " & vbNewLine & _
                                    " END " & vbNewLine


        Catch ex As Exception
            stringSQL = String.Empty
        End Try

        Return stringSQL

    End Function
    ''' <summary>
    ''' Maps a month number to its Portuguese name in upper case, for example 3 gives "MARÇO". Any
    ''' value outside 1 to 12, including 0 and negatives, gives an empty string instead of an error.
    ''' </summary>
    Public Shared Function VerificaMes(ByVal iMes As Integer) As String

        Dim sMes As String
        Select Case iMes
            Case 1
                sMes = "JANEIRO"
            Case 2
                sMes = "FEVEREIRO"
            Case 3
                sMes = "MARÇO"
            Case 4
                sMes = "ABRIL"
            Case 5
                sMes = "MAIO"
            Case 6
                sMes = "JUNHO"
            Case 7
                sMes = "JULHO"
            Case 8
                sMes = "AGOSTO"
            Case 9
                sMes = "SETEMBRO"
            Case 10
                sMes = "OUTUBRO"
            Case 11
                sMes = "NOVEMBRO"
            Case 12
                sMes = "DEZEMBRO"
            Case Else
                sMes = ""
        End Select

        Return sMes
    End Function
    ''' <summary>
    ''' Returns the highest NF-e number for a store as an INT column named NRO_NFE. ISNULL turns the
    ''' NULL MAX of an empty match into 0, so the caller always gets one row. CONVERT(INT, ...)
    ''' makes the comparison numeric, so '10' ranks above '9'. A non-numeric NRO_NFE in the matched
    ''' rows makes the query fail at run time.
    ''' </summary>
    Public Shared Function VerificaNfeMax(ByVal sCodLoja As String, _
                                          ByVal sSerie As String, _
                                          ByVal sNroModelo As String) As String

        sCodLoja = TextoSql(sCodLoja)
        sSerie = TextoSql(sSerie)
        sNroModelo = TextoSql(sNroModelo)

        Dim stringSQL As String = " SELECT " & vbNewLine & _
                                 " ISNULL(MAX(CONVERT(INT,NFE.NRO_NFE)),0) AS NRO_NFE" & vbNewLine & _
                                 " FROM TB_NFE NFE  " & vbNewLine & _
                                 " WHERE " & vbNewLine & _
                                 " NFE.COD_LOJA = '" & sCodLoja & "'" & vbNewLine

        ' Model and series are optional filters. A blank or whitespace-only value drops that
        ' condition, so the max is taken across all models or series of the store.
        If sNroModelo.Trim <> String.Empty Then
            stringSQL = stringSQL & " AND NFE.NRO_MODELO = '" & sNroModelo & "' " & vbNewLine
        End If

        If sSerie.Trim <> String.Empty Then
            stringSQL = stringSQL & " AND NFE.NRO_SERIE = '" & sSerie & "' " & vbNewLine
        End If
        Return stringSQL
    End Function
    ''' <summary>
    ''' Lists the store's NF-e rows with the matching TB_NOTA data, if any. All joins are LEFT
    ''' OUTER, so an NF-e without a note still appears, with NRO_NOTA, FLAG_RELACIONA, DSC_FANTASIA
    ''' and COD_RELACIONA as empty strings.
    ''' </summary>
    Public Shared Function VerificaNfe(ByVal sCodLoja As String, _
                                       ByVal sNroNfe As String, _
                                       ByVal sSerie As String, _
                                       ByVal sNroModelo As String) As String

        sCodLoja = TextoSql(sCodLoja)
        sNroNfe = TextoSql(sNroNfe)
        sSerie = TextoSql(sSerie)
        sNroModelo = TextoSql(sNroModelo)

        ' DSC_FANTASIA picks its source from FLAG_RELACIONA: 'F' reads the manufacturer's trade
        ' name, 'C' reads the customer's, and any other value reads the store name from
        ' TB_EMPRESAS. All three tables are joined on the same COD_RELACIONA, and only the CASE
        ' decides which one is shown.
        Dim stringSQL As String = " SELECT " & vbNewLine & _
                                 " NFE.COD_LOJA, " & vbNewLine & _
                                 " ISNULL(N.NRO_NOTA,'') AS NRO_NOTA, " & vbNewLine & _
                                 " NFE.NRO_SERIE, " & vbNewLine & _
                                 " NFE.NRO_MODELO, " & vbNewLine & _
                                 " ISNULL(N.FLAG_RELACIONA,'') AS FLAG_RELACIONA, " & vbNewLine & _
                                 " ISNULL(CASE WHEN N.FLAG_RELACIONA = 'F' THEN F.DSC_FANTASIA  " & vbNewLine & _
                                 " " & vbTab & vbTab & vbTab & "WHEN N.FLAG_RELACIONA = 'C' THEN C.NOME_FANTASIA  " & vbNewLine & _
                                 " " & vbTab & vbTab & vbTab & "ELSE E.DSC_LOJA END,'') AS DSC_FANTASIA, " & vbNewLine & _
                                 " ISNULL(N.COD_RELACIONA,'') AS COD_RELACIONA, " & vbNewLine & _
                                 " NFE.NRO_NFE, " & vbNewLine & _
                                 " ISNULL(NFE.STS_NFE, '') AS STS_NFE " & vbNewLine & _
                                 " FROM TB_NFE NFE  " & vbNewLine & _
                                 " LEFT OUTER JOIN TB_NOTA N ON " & vbNewLine & _
                                 " NFE.NRO_NFE = N.NRO_NOTA AND " & vbNewLine & _
                                 " NFE.COD_LOJA = N.COD_LOJA AND " & vbNewLine & _
                                 " NFE.NRO_SERIE = N.NRO_SERIE AND " & vbNewLine & _
                                 " NFE.NRO_MODELO = N.NRO_MODELO " & vbNewLine & _
                                 " LEFT OUTER JOIN TB_FABRICANTE F ON " & vbNewLine & _
                                 " F.COD_FABRICANTE = N.COD_RELACIONA " & vbNewLine & _
                                 " LEFT OUTER JOIN TB_EMPRESAS E ON " & vbNewLine & _
                                 " E.COD_LOJA = N.COD_RELACIONA " & vbNewLine & _
                                 " LEFT OUTER JOIN TB_CLIENTE C ON " & vbNewLine & _
                                 " C.COD_CLIENTE = N.COD_RELACIONA " & vbNewLine & _
                                 " WHERE " & vbNewLine & _
                                 " NFE.COD_LOJA = '" & sCodLoja & "'" & vbNewLine

        ' NF-e number, model and series are each optional. A blank value leaves that filter out,
        ' so passing only the store lists every NF-e of that store.
        If sNroNfe.Trim <> String.Empty Then
            stringSQL = stringSQL & " AND  NFE.NRO_NFE = '" & sNroNfe & "' " & vbNewLine
        End If

        If sNroModelo.Trim <> String.Empty Then
            stringSQL = stringSQL & " AND NFE.NRO_MODELO = '" & sNroModelo & "' " & vbNewLine
        End If

        If sSerie.Trim <> String.Empty Then
            stringSQL = stringSQL & " AND NFE.NRO_SERIE = '" & sSerie & "' " & vbNewLine
        End If

        ' ORDER BY is appended only after all optional AND clauses, because it must come last in
        ' the statement.
        stringSQL = stringSQL & " ORDER BY NFE.NRO_NFE " & vbNewLine

        Return stringSQL
    End Function
    ''' <summary>
    ''' Returns product rows of one store and one product whose movement date falls in the closed
    ''' range from sDtInicio to sDtFinal; both bounds are inclusive. The dates are compared as the
    ''' literal strings given, so their format must be one SQL Server can convert for
    ''' DTA_MOVIMENTACAO.
    ''' </summary>
    Public Shared Function VerificaPrimeiro(ByVal sCodLoja As String, _
                                            ByVal sCodProd As String, _
                                            ByVal sDtInicio As String, _
                                            ByVal sDtFinal As String) As String
        Dim stringSQL As String

        Try
            sCodLoja = TextoSql(sCodLoja)
            sCodProd = TextoSql(sCodProd)
            sDtInicio = TextoSql(sDtInicio)
            sDtFinal = TextoSql(sDtFinal)
            stringSQL = " SELECT " & vbNewLine & _
                        " COD_PRODUTO " & vbNewLine & _
                        " FROM TB_ITENS_MOVIMENTACAO " & vbNewLine & _
                        " WHERE " & vbNewLine & _
                        " COD_PRODUTO = '" & sCodProd & "' AND " & vbNewLine & _
                        " COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine & _
                        " DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND " & vbNewLine & _
                        " DTA_MOVIMENTACAO <= '" & sDtFinal & "' "
        Catch ex As Exception
            stringSQL = String.Empty
        End Try

        Return stringSQL
    End Function

    ''' <summary>
    ''' Same movement-date range query as VerificaPrimeiro but filtered only by store, so it returns
    ''' COD_PRODUTO for every product moved in the range, one row per movement item.
    ''' </summary>
    Public Shared Function VerificaPrimeiraMov(ByVal sCodLoja As String, _
                                        ByVal sCodProd As String, _
                                        ByVal sDtInicio As String, _
                                        ByVal sDtFinal As String) As String
        Dim stringSQL As String

        Try
            sCodLoja = TextoSql(sCodLoja)
            sDtInicio = TextoSql(sDtInicio)
            sDtFinal = TextoSql(sDtFinal)
            stringSQL = " SELECT " & vbNewLine & _
                        " COD_PRODUTO " & vbNewLine & _
                        " FROM TB_ITENS_MOVIMENTACAO " & vbNewLine & _
                        " WHERE " & vbNewLine & _
                        " COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine & _
                        " DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND " & vbNewLine & _
                        " DTA_MOVIMENTACAO <= '" & sDtFinal & "' " & vbNewLine

        Catch ex As Exception
            stringSQL = String.Empty
        End Try

        Return stringSQL
    End Function

    ''' <summary>
    ''' Computes the next NF-e number for a store, series and model as MAX + 1 over notes whose
    ''' STS_NFE is not empty. For example, with issued numbers 40 and 41 the result is 42; with none
    ''' it is 0 + 1 = 1. Rows with NULL STS_NFE are also excluded, because NULL &lt;&gt; '' is not
    ''' true in SQL, so numbers that UpdateNfe has not yet stamped are not counted. BIGINT is used
    ''' here while VerificaNfeMax uses INT.
    ''' </summary>
    Public Shared Function VerUltNfe() As String

        Dim stringSQL As String
        stringSQL = " SELECT" & vbNewLine & _
                    " ISNULL(MAX(CONVERT(BIGINT,NRO_NFE)),0) + 1" & vbNewLine & _
                    " FROM TB_NFE" & vbNewLine & _
                    " WHERE" & vbNewLine & _
                    " COD_LOJA = @CODLOJA AND" & vbNewLine & _
                    " NRO_SERIE = @NROSERIE AND" & vbNewLine & _
                    " NRO_MODELO = @NROMODELO AND" & vbNewLine & _
                    " STS_NFE <> ''" & vbNewLine

        Return stringSQL

    End Function

    ''' <summary>
    ''' Reads the current database's log files from sys.database_files, matched by a logical name
    ''' ending in _LOG and a physical file ending in .LDF. SIZE and MAX_SIZE are counted in 8 KB
    ''' pages, so * 8 / 1024 gives megabytes. For example, SIZE 1280 gives 10240 / 1024 = 10. MAXIMO
    ''' is reported as 0 whenever MAX_SIZE exceeds 30000. Integer division also rounds down, so a
    ''' file under 1 MB shows 0.
    ''' </summary>
    Public Shared Function LogSql() As String

        Dim stringSQL As String
        stringSQL = " SELECT " & vbNewLine & _
                    " NAME,  " & vbNewLine & _
                    " PHYSICAL_NAME,  " & vbNewLine & _
                    " (SIZE * 8) / 1024 AS TAMANHO,  " & vbNewLine & _
                    " CASE WHEN MAX_SIZE > 30000 THEN 0 ELSE (MAX_SIZE * 8) / 1024 END AS MAXIMO, " & vbNewLine & _
                    " GETDATE() AS DATA " & vbNewLine & _
                    " FROM SYS.DATABASE_FILES " & vbNewLine & _
                    " WHERE " & vbNewLine & _
                    " NAME LIKE '%_LOG' AND " & vbNewLine & _
                    " PHYSICAL_NAME LIKE '%.LDF' " & vbNewLine
        Return stringSQL
    End Function

    ''' <summary>
    ''' Builds DBCC SHRINKFILE for one file, where iTamanho is the target size in megabytes. It fits
    ''' the NAME and TAMANHO columns returned by LogSql. The file name goes through TextoSql; the
    ''' integer is inserted as is.
    ''' </summary>
    Public Shared Function LimpaLogSql(ByVal sArquivo As String, _
                                ByVal iTamanho As Integer) As String


        Dim stringSQL As String
        stringSQL = "DBCC SHRINKFILE ('" & TextoSql(sArquivo) & "' , " & iTamanho & ")"

        Return stringSQL

    End Function

    ''' <summary>
    ''' Returns one batch of DELETE statements, separated only by line breaks, that remove store
    ''' data dated before sDta. TB_BRINDE_PREMIO is cleared by date alone, for all stores, and
    ''' TB_TRANSLOJA is filtered by the origin store. Several tables only lose rows in a final
    ''' status ('Q' for movements, budgets, payments, titles and sales; 'E' for lots; anything but
    ''' 'A' for commissions) or, for TB_INFO_ESTOQUE, only rows that have a DTA_DOWN.
    ''' </summary>
    Public Shared Function Limpeza(ByVal sCodLoja As String, _
                                       ByVal sDta As String) As String

        Dim stringSQL As String

        sCodLoja = TextoSql(sCodLoja)
        sDta = TextoSql(sDta)

        ' Child rows are deleted before their parents. TB_INVENTARIO_PRODUTO finds its rows
        ' through TB_INVENTARIO, so it must run first; if the two are swapped, the IN subquery
        ' finds nothing and the product rows remain.
        stringSQL = " DELETE TB_BRINDE_PREMIO WHERE DTA_BRINDE_PREMIO < '" & sDta & "' " & vbNewLine & _
                    " DELETE TB_CAIXA WHERE DTA_HRA_VENDA < '" & sDta & "' AND COD_LOJA = '" & sCodLoja & "'" & vbNewLine & _
                    " DELETE TB_NOTA WHERE DTA_HRA_NOTA < '" & sDta & "'  AND COD_LOJA = '" & sCodLoja & "' " & vbNewLine & _
                    " DELETE TB_DELETADO WHERE DTA_DELETADO < '" & sDta & "'  AND COD_LOJA = '" & sCodLoja & "' " & vbNewLine & _
                    " DELETE TB_ENCOMENDAS WHERE DTA_ENTREGA < '" & sDta & "'  AND COD_LOJA = '" & sCodLoja & "' " & vbNewLine & _
                    " DELETE TB_INFO_ESTOQUE WHERE DTA_INFO_ESTOQUE < '" & sDta & "' AND DTA_DOWN IS NOT NULL  AND COD_LOJA = '" & sCodLoja & "' " & vbNewLine & _
                    " DELETE TB_INVENTARIO_PRODUTO WHERE NRO_INVENTARIO IN (SELECT NRO_INVENTARIO FROM TB_INVENTARIO WHERE DTA_MOVIMENTACAO < '" & sDta & "' AND COD_LOJA = '" & sCodLoja & "' ) AND COD_LOJA = '" & sCodLoja & "' " & vbNewLine & _
                    " DELETE TB_INVENTARIO WHERE DTA_MOVIMENTACAO < '" & sDta & "'  AND COD_LOJA = '" & sCodLoja & "' " & vbNewLine & _
                    " DELETE TB_ITENS_COMISSAO WHERE DTA_MOVIMENTACAO < '" & sDta & "'  AND COD_LOJA = '" & sCodLoja & "' AND STS_COMISSAO <> 'A' " & vbNewLine & _
                    " DELETE TB_ITENS_CONTROLADO WHERE " & _
                    " DTA_MOVIMENTACAO < '" & sDta & "'  AND " & _
                    " COD_LOJA = '" & sCodLoja & "' AND " & _
                    " (SELECT FLG_CONTROLE FROM TB_ITENS_MOVIMENTACAO I WHERE " & _
                    " I.COD_LOJA = TB_ITENS_CONTROLADO.COD_LOJA AND " & _
                    " I.COD_PRODUTO = TB_ITENS_CONTROLADO.COD_PRODUTO AND " & _
                    " I.DTA_MOVIMENTACAO = TB_ITENS_CONTROLADO.DTA_MOVIMENTACAO AND " & _
                    " I.IDE_SEQFIS = TB_ITENS_CONTROLADO.IDE_SEQFIS ) <> 'S' AND  " & _
                    " (SELECT FLAG_CONTROLE FROM TB_PRODUTO_ESTOQUE WHERE " & _
                    " COD_LOJA = TB_ITENS_CONTROLADO.COD_LOJA AND " & _
                    " COD_PRODUTO = TB_ITENS_CONTROLADO.COD_PRODUTO) <> 'S' " & vbNewLine
        ' Movement items go only when they are in status 'Q', are not flagged as controlled and
        ' their product stock entry is not controlled. Budget items and PBM budget rows are
        ' removed before TB_ORCAMENTOS, because their TOP 1 subqueries read STS_ORCAMENTO from it.
        ' TB_PEDIDO_PRODUTO is likewise removed before TB_PEDIDO.
        stringSQL = stringSQL & " DELETE TB_ITENS_MOVIMENTACAO WHERE " & _
                    " DTA_MOVIMENTACAO < '" & sDta & "'  AND " & _
                    " COD_LOJA = '" & sCodLoja & "' AND " & _
                    " STS_ITEM_MOVIMENTACAO = 'Q' AND " & _
                    " FLG_CONTROLE <> 'S' AND " & _
                    " (SELECT FLAG_CONTROLE FROM TB_PRODUTO_ESTOQUE WHERE " & _
                    " COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & _
                    " COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO) <> 'S' " & vbNewLine & _
                    " DELETE TB_ITENS_ORCAMENTO WHERE DTA_ORCAMENTO < '" & sDta & "'  AND COD_LOJA = '" & sCodLoja & "' AND (SELECT TOP 1 STS_ORCAMENTO FROM TB_ORCAMENTOS  WHERE " & _
                    " NRO_ORCAMENTO = TB_ITENS_ORCAMENTO.NRO_ORCAMENTO AND " & _
                    " COD_LOJA = TB_ITENS_ORCAMENTO.COD_LOJA AND " & _
                    " DTA_ORCAMENTO = TB_ITENS_ORCAMENTO.DTA_ORCAMENTO  ) = 'Q'  " & vbNewLine & _
                    " DELETE TB_ORCAMENTO_PBM WHERE DTA_ORCAMENTO < '" & sDta & "'  AND COD_LOJA = '" & sCodLoja & "' AND (SELECT TOP 1 STS_ORCAMENTO FROM TB_ORCAMENTOS  " & vbNewLine & _
                    " WHERE " & vbNewLine & _
                    " NRO_ORCAMENTO = TB_ORCAMENTO_PBM.NRO_ORCAMENTO AND " & vbNewLine & _
                    " COD_LOJA = TB_ORCAMENTO_PBM.COD_LOJA AND " & vbNewLine & _
                    " DTA_ORCAMENTO = TB_ORCAMENTO_PBM.DTA_ORCAMENTO  ) = 'Q'  " & vbNewLine & _
                    " DELETE TB_ORCAMENTOS WHERE DTA_ORCAMENTO < '" & sDta & "'  AND COD_LOJA = '" & sCodLoja & "' AND STS_ORCAMENTO = 'Q' " & vbNewLine & _
                    " DELETE TB_LOTE WHERE DTA_MOVIMENTACAO < '" & sDta & "'  AND COD_LOJA = '" & sCodLoja & "' AND STATUS_LOTE = 'E' " & vbNewLine & _
                    " DELETE TB_MOVIMENTACAO WHERE DTA_MOVIMENTACAO < '" & sDta & "' AND COD_LOJA = '" & sCodLoja & "' " & vbNewLine & _
                    " DELETE TB_NOTA WHERE DTA_HRA_NOTA < '" & sDta & "'  AND COD_LOJA = '" & sCodLoja & "' " & vbNewLine & _
                    " DELETE TB_OCORRENCIA WHERE DTA_OCORRENCIA < '" & sDta & "'  AND COD_LOJA = '" & sCodLoja & "' " & vbNewLine & _
                    " DELETE TB_PAGAMENTOS WHERE DTA_HRA_MOVIMENTACAO < '" & sDta & "'  AND COD_LOJA = '" & sCodLoja & "' AND STS_PAGAMENTO = 'Q' " & vbNewLine & _
                    " DELETE TB_PEDIDO_PRODUTO WHERE IDE_PEDIDO IN (SELECT IDE_PEDIDO FROM TB_PEDIDO WHERE DTA_EMISSAO < '" & sDta & "'  AND COD_LOJA = '" & sCodLoja & "' ) " & vbNewLine & _
                    " DELETE TB_PEDIDO WHERE DTA_EMISSAO < '" & sDta & "'  AND COD_LOJA = '" & sCodLoja & "' " & vbNewLine & _
                    " DELETE TB_QUITACAO WHERE DTA_HRA_VENDA < '" & sDta & "'  AND COD_LOJA = '" & sCodLoja & "' " & vbNewLine & _
                    " DELETE TB_TITULO_VENDA WHERE DTA_HRA_VENDA < '" & sDta & "'  AND COD_LOJA = '" & sCodLoja & "' " & vbNewLine & _
                    " DELETE TB_TITULO_FINANCEIRO WHERE DTA_TITULO_FINANCEIRO < '" & sDta & "'  AND COD_LOJA = '" & sCodLoja & "' AND STS_TITULO_FINANCEIRO = 'Q' " & vbNewLine & _
                    " DELETE TB_TRANSLOJA WHERE DTA_RECEBIDO < '" & sDta & "'  AND COD_LOJA_ORIGEM = '" & sCodLoja & "' " & vbNewLine & _
                    " DELETE TB_VDA_MOVCAIXA WHERE DTA_HRA_VENDA < '" & sDta & "'  AND COD_LOJA = '" & sCodLoja & "' " & vbNewLine & _
                    " DELETE TB_DADOS_VENDAS WHERE DTA_HRA_VENDA < '" & sDta & "'  AND COD_LOJA = '" & sCodLoja & "' AND STS_VENDA = 'Q' " & vbNewLine & _
                    " DELETE TB_VENDAS WHERE DTA_HRA_VENDA < '" & sDta & "'  AND COD_LOJA = '" & sCodLoja & "' AND STS_VENDA = 'Q' " & vbNewLine

        Return stringSQL

    End Function
    ''' <summary>
    ''' Lists occurrences of one type for one related code and store, newest first, with the type
    ''' description from TB_TIPO_OCORRENCIA; the LEFT JOIN keeps rows whose type is missing.
    ''' DSC_OCORRENCIA is cut at the position CHARINDEX returns for the first keyword found, checked
    ''' in the order UPDATE TB_, INSERT INTO, DELETE TB_, SELECT. A description that contains none
    ''' of them is returned whole.
    ''' </summary>
    Public Shared Function Ocorrencia_Alteracao() As String

        Dim strSql As String
        Try
            strSql = " SELECT " & vbNewLine & _
                         " TB_OCORRENCIA.DTA_OCORRENCIA, " & vbNewLine & _
                         " TB_OCORRENCIA.COD_LOJA, " & vbNewLine & _
                         " TB_OCORRENCIA.COD_RELACIONADO, " & vbNewLine & _
                         " TB_OCORRENCIA.COD_OCORRENCIA, " & vbNewLine & _
                         " CASE WHEN CHARINDEX('UPDATE TB_',TB_OCORRENCIA.DSC_OCORRENCIA,1) > 0 THEN " & vbNewLine & _
                         vbTab & vbTab & "                                  SUBSTRING(TB_OCORRENCIA.DSC_OCORRENCIA,1,CHARINDEX('UPDATE TB_',TB_OCORRENCIA.DSC_OCORRENCIA,1)) " & vbNewLine & _
                         vbTab & "                               WHEN CHARINDEX('INSERT INTO',TB_OCORRENCIA.DSC_OCORRENCIA,1) > 0 THEN " & vbNewLine & _
                         vbTab & vbTab & "                                  SUBSTRING(TB_OCORRENCIA.DSC_OCORRENCIA,1,CHARINDEX('INSERT INTO',TB_OCORRENCIA.DSC_OCORRENCIA,1))" & vbNewLine & _
                         vbTab & "                               WHEN CHARINDEX('DELETE TB_',TB_OCORRENCIA.DSC_OCORRENCIA,1) > 0 THEN " & vbNewLine & _
                         vbTab & vbTab & "                                  SUBSTRING(TB_OCORRENCIA.DSC_OCORRENCIA,1,CHARINDEX('DELETE TB_',TB_OCORRENCIA.DSC_OCORRENCIA,1)) " & vbNewLine & _
                         vbTab & "                               WHEN CHARINDEX('SELECT ',TB_OCORRENCIA.DSC_OCORRENCIA,1) > 0 THEN " & vbNewLine & _
                         vbTab & vbTab & "                                  SUBSTRING(TB_OCORRENCIA.DSC_OCORRENCIA,1,CHARINDEX('SELECT ',TB_OCORRENCIA.DSC_OCORRENCIA,1))" & vbNewLine & _
                         vbTab & "                               ELSE TB_OCORRENCIA.DSC_OCORRENCIA END AS DSC_OCORRENCIA, " & vbNewLine & _
                         " TB_OCORRENCIA.COD_USUARIO, " & vbNewLine & _
                         " TB_TIPO_OCORRENCIA.DSC_TIPO_OCORRENCIA " & vbNewLine & _
                         " FROM TB_OCORRENCIA " & vbNewLine & _
                         " LEFT OUTER JOIN TB_TIPO_OCORRENCIA ON " & vbNewLine & _
                         " TB_OCORRENCIA.COD_TIPO_OCORRENCIA = TB_TIPO_OCORRENCIA.COD_TIPO_OCORRENCIA " & vbNewLine & _
                         " WHERE " & vbNewLine & _
                         " TB_OCORRENCIA.COD_TIPO_OCORRENCIA = @TIPO AND " & vbNewLine & _
                         " COD_RELACIONADO = @CODRELAC AND " & vbNewLine & _
                         " COD_LOJA = @LOJA ORDER BY DTA_OCORRENCIA DESC"
        Catch ex As Exception
            strSql = String.Empty

        End Try
        Return strSql
    End Function

    Public Shared Function INSERT_OCORRENCIA() As String

        Dim strSql As String
        Try
            strSql = "INSERT INTO TB_OCORRENCIA ( " & vbNewLine & _
                        "DSC_OCORRENCIA, " & vbNewLine & _
                        "DTA_OCORRENCIA, " & vbNewLine & _
                        "COD_LOJA, " & vbNewLine & _
                        "COD_TIPO_OCORRENCIA, " & vbNewLine & _
                        "COD_RELACIONADO, " & vbNewLine & _
                        "DTA_ULT_ALTERACAO, " & vbNewLine & _
                        "DSC_TIPO_OCORRENCIA, " & vbNewLine & _
                        "COD_USUARIO) " & vbNewLine & _
                        "VALUES ( " & vbNewLine & _
                        "@DSCOCOR, " & vbNewLine & _
                        "@DTAOCOR, " & vbNewLine & _
                        "@CODLOJA, " & vbNewLine & _
                        "@FLAG, " & vbNewLine & _
                        "@CODRELAC, " & vbNewLine & _
                        "GETDATE(), " & vbNewLine & _
                        "@DSCTIPOOCORRENCIA, " & vbNewLine & _
                        "@CODUSUARIO) "
        Catch ex As Exception
            strSql = String.Empty
        End Try
        Return strSql

    End Function

    ''' <summary>
    ''' Overload that splices the values in directly instead of using parameters. Each text argument
    ''' goes through TextoSql first and is quoted. This version does not fill DSC_TIPO_OCORRENCIA,
    ''' so that column gets whatever the table supplies for an omitted column.
    ''' </summary>
    Public Shared Function INSERT_OCORRENCIA(ByVal sDscOcor As String, _
                                                    ByVal sDtOcor As String, _
                                                    ByVal sCodLoja As String, _
                                                    ByVal sCodTipOcor As String, _
                                                    ByVal sCodRelac As String, _
                                                    ByVal sCodUsu As String) As String

        Dim strSql As String
        Try
            sDscOcor = TextoSql(sDscOcor)
            sDtOcor = TextoSql(sDtOcor)
            sCodLoja = TextoSql(sCodLoja)
            sCodTipOcor = TextoSql(sCodTipOcor)
            sCodRelac = TextoSql(sCodRelac)
            sCodUsu = TextoSql(sCodUsu)
            strSql = "INSERT INTO TB_OCORRENCIA ( " & vbNewLine & _
                       " DSC_OCORRENCIA, " & vbNewLine & _
                        " DTA_OCORRENCIA, " & vbNewLine & _
                        " COD_LOJA, " & vbNewLine & _
                        " COD_TIPO_OCORRENCIA, " & vbNewLine & _
                        " COD_RELACIONADO, " & vbNewLine & _
                        " DTA_ULT_ALTERACAO, " & vbNewLine & _
                        " COD_USUARIO) " & vbNewLine & _
                        "VALUES ( " & vbNewLine & _
                        " '" & sDscOcor & "', " & vbNewLine & _
                        " '" & sDtOcor & "', " & vbNewLine & _
                        " '" & sCodLoja & "', " & vbNewLine & _
                        " '" & sCodTipOcor & "', " & vbNewLine & _
                        " '" & sCodRelac & "', " & vbNewLine & _
                        " GETDATE(), " & vbNewLine & _
                        " '" & sCodUsu & "') "
        Catch ex As Exception
            strSql = String.Empty
        End Try
        Return strSql

    End Function


End Class
