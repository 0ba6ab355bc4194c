' Copies reference data from the online database into local storage, one table per method: product
' groups, tax classifications, check and fiscal printers, related ICMS rates, interstate rates and
' kits. Most methods follow the same path. They set a progress message, take SQL from CommandSql,
' and bind the store code and, for incremental loads, the last-change date. Then they read into a
' DataTable, map each row into a TB_* structure and hand it to a ClassLocal Verifica* call,
' stopping at the first one that fails. All methods share the form-level _oComandoOnline, so each
' one overwrites its CommandText and parameters, and all append to the same by-reference log text
' sLinha. Other exceptions are logged and rethrown, while a ThreadAbortException is caught and the
' method returns whatever result it had set so far.
Imports System.Data.SqlClient
Imports System.Threading
Imports Conexao
Imports Conexao.Util
Imports Conexao.ADOSeven
Imports Auxiliares.Data
Imports Auxiliares.Publicas

Imports Integracao.ClassEstrutura

Imports Integracao.ClassOrdem

Imports Almevik
Imports Almevik.ProPublicas


Partial Public Class FormSol001
    Inherits Form

#Region "SubAtualiza"


    ''' <summary>
    ''' Returns True when the read fails or finds no rows as well as when every row passes. It
    ''' returns False only when a local check fails. An empty sDtOnline means a full load; otherwise
    ''' only rows changed since that date are requested.
    ''' </summary>
    Private Function AtuGrupoPrd(ByRef sLinha As String, sDtOnline As String) As Boolean
        Dim dtGrupoPrd As New DataTable
        Dim strGrupoPrd As New TB_GRUPO_PRODUTO

        Try
            AtuGrupoPrd = False
            Mensagem("GrupoPro", False)
            _oComandoOnline.CommandText = CommandSql.Grupo_Produto
            ' For an incremental load, the parameter list is cleared first so values bound by an
            ' earlier method on the shared command do not remain attached to it.
            If sDtOnline <> String.Empty Then
                With _oComandoOnline.Parameters
                    .Clear()
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                End With
            Else
                ' For a full load, the text is cut at the first "WHERE", found case-insensitively,
                ' so the date filter and anything after it are dropped. For example, "SELECT *
                ' FROM G WHERE DTA >= @DTAULTALTERACAO" becomes "SELECT * FROM G ".
                If _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then
                    _oComandoOnline.CommandText = _oComandoOnline.CommandText.Substring(0, _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))
                End If
            End If

            If _oAdo.GenericReadSql(dtGrupoPrd, _oComandoOnline, "TB_GRUPO_PRODUTO") Then
                If dtGrupoPrd.Rows.Count > 0 Then
                    sLinha = sLinha & "Dado(s) Encontrado(s) " & dtGrupoPrd.Rows.Count & "." & vbNewLine
                    For i As Integer = 0 To dtGrupoPrd.Rows.Count - 1
                        Mensagem("GrupoPro " & i + 1 & " De " & dtGrupoPrd.Rows.Count)

                        ' On rows 0, 10, 20 and so on, the loop pauses 10 ms and pumps the message
                        ' queue so the form can repaint the progress text during long loads.
                        If i Mod 10 = 0 Then
                            Thread.Sleep(10)
                            Application.DoEvents()
                        End If

                        With dtGrupoPrd.Rows(i)
                            strGrupoPrd = New TB_GRUPO_PRODUTO
                            ' A row with a null key is skipped without logging and does not stop
                            ' the loop.
                            If .Item("COD_GRUPO_PRODUTO") IsNot DBNull.Value Then
                                strGrupoPrd.sCOD_GRUPO_PRODUTO = .Item("COD_GRUPO_PRODUTO")
                                strGrupoPrd.sDSC_GRUPO_PRODUTO = .Item("DSC_GRUPO_PRODUTO").ToString

                                ' The first failing local write logs its key and leaves with a
                                ' False result. Rows written before it stay written, and later
                                ' rows are not processed.
                                If ClassLocal.VerificaGrupoPrd(strGrupoPrd) = False Then
                                    sLinha = sLinha & "Verifica TB_GRUPO_PRODUTO ERRO  => COD_GRUPO_PRODUTO:" & strGrupoPrd.sCOD_GRUPO_PRODUTO & vbNewLine
                                    Exit Function
                                End If
                            End If
                        End With
                    Next
                End If
            End If
            AtuGrupoPrd = True
        Catch ex As ThreadAbortException

        Catch ex As Exception
            ' The exception is rethrown as a new Exception carrying only the message text, so
            ' callers see the method name but not the original exception type.
            sLinha = sLinha & "Erro AtuGrupoPrd:" & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuGrupoPrd" & vbNewLine & ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Builds the list of product classifications from the server, then hands it to CadastraImp
    ''' together with the store's UF. Returns False when the classification read fails or returns no
    ''' rows. Otherwise the result is the outcome of recording the download, which runs only after
    ''' CadastraImp succeeds.
    ''' </summary>
    Private Function AtuImposto(ByRef sLinha As String, sGetDate As String, sDtOnline As String) As Boolean
        Dim dtImposto As New DataTable
        Dim SqlCon As New SqlConnection
        Dim sCod As New String(String.Empty)
        Dim sqlcmdTemp As New GenericCommand

        Try
            AtuImposto = False

            Mensagem("Imposto", False)
            sLinha = sLinha & "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbNewLine
            ' No parameters are bound or cleared here, so any parameters left by a previous method
            ' remain attached to the shared command.
            _oComandoOnline.CommandText = CommandSql.ProdClass
            If _oAdo.GenericReadSql(dtImposto, _oComandoOnline, "Class") Then
                If dtImposto.Rows.Count > 0 Then
                    For i As Integer = 0 To dtImposto.Rows.Count - 1
                        With dtImposto.Rows(i)
                            ' Each description is wrapped in single quotes with inner quotes
                            ' doubled, so the list can be embedded as SQL literals. For example,
                            ' rows A and B'C give 'A','B''C'.
                            sCod = sCod & "'" & .Item("DSC_CLASSIFICACAO").ToString.Replace("'", "''") & "'"
                            ' A comma is added between items but not after the last one.
                            If i < dtImposto.Rows.Count - 1 Then
                                sCod = sCod & ","
                            End If
                        End With
                    Next
                Else
                    Exit Function
                End If
            Else
                Exit Function
            End If

            ' A full load deletes all local tax data before CadastraImp repopulates it. An
            ' incremental load keeps the existing rows.
            If sDtOnline = String.Empty Then
                ClassLocal.DeletaImposto()
            End If

            If CadastraImp(sDtOnline, sCod, drEmpresa.Item("UF")) Then
                ' Marks the "IMPOSTO" download with sGetDate on the server. This runs only when
                ' CadastraImp returned True.
                _oComandoOnline.CommandText = CommandSql.Update_Down(ProPublicas.sCodLoja, "IMPOSTO", sGetDate, _sVersao)
                AtuImposto = _oAdo.GenericExecSqlNonQuery(_oComandoOnline)
            End If

        Catch ex As ThreadAbortException

        Catch ex As Exception
            sLinha = sLinha & "Erro AtuImposto:" & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("AtuImposto - " & vbNewLine & ex.Message)
        Finally
            If SqlCon.State <> ConnectionState.Closed Then SqlCon.Close()
        End Try
    End Function


    ''' <summary>
    ''' Loads the store's check printers. It returns True when the read fails or is empty, and False
    ''' only on a failed local check.
    ''' </summary>
    Private Function AtuImpressorasCheque(ByRef sLinha As String, sDtOnline As String) As Boolean
        Dim dtImpCheque As New DataTable
        Dim strImpCheque As New TB_IMPRESSORAS_CHEQUE

        Try
            AtuImpressorasCheque = False
            Mensagem("ImpressorasCheque", False)

            sLinha = sLinha & "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbNewLine
            ' _bOnline is refreshed from VerOn before the query, and the method goes on to read
            ' whatever VerOn returns.
            _bOnline = VerOn(_oComandoOnline)
            _oComandoOnline.CommandText = CommandSql.ImpressorasCheque
            With _oComandoOnline.Parameters
                .Clear()
                ' Both the store-code and date parameters are bound on the freshly cleared list.
                ' The date is bound only for incremental loads.
                .AddWithValue("@CODLOJA", sCodLoja)
                If sDtOnline <> String.Empty Then
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                Else
                    ' A full load removes exactly this text from the SQL so that no date parameter
                    ' is referenced. This requires the CommandSql text to contain the clause
                    ' written exactly this way.
                    _oComandoOnline.CommandText = _oComandoOnline.CommandText.Replace("AND DTA_ULT_ALTERACAO >= @DTAULTALTERACAO", "")
                End If
            End With
            If _oAdo.GenericReadSql(dtImpCheque, _oComandoOnline, "TB_IMPRESSORAS_CHEQUE") Then
                If dtImpCheque.Rows.Count > 0 Then
                    sLinha = sLinha & "Dado(s) Encontrado(s) " & dtImpCheque.Rows.Count & "." & vbNewLine
                    For i As Integer = 0 To dtImpCheque.Rows.Count - 1
                        Mensagem("Impressora Cheque " & i + 1 & " De " & dtImpCheque.Rows.Count)

                        With dtImpCheque.Rows(i)
                            strImpCheque = New TB_IMPRESSORAS_CHEQUE
                            ' Both the printer code and the store code must be non-null. Other
                            ' columns go through ToString, so a null becomes an empty string.
                            If (.Item("COD_IMPRESSORAS_CHEQUE") IsNot DBNull.Value) AndAlso (.Item("COD_LOJA") IsNot DBNull.Value) Then
                                strImpCheque.sCOD_LOJA = .Item("COD_LOJA")
                                strImpCheque.sCOD_IMPRESSORAS_CHEQUE = .Item("COD_IMPRESSORAS_CHEQUE")
                                strImpCheque.sDSC_IMPRESSORAS_CHEQUE = .Item("DSC_IMPRESSORAS_CHEQUE").ToString
                                strImpCheque.sDSC_COMPLEMENTO = .Item("DSC_COMPLEMENTO").ToString
                                strImpCheque.sDSC_AUXILIAR = .Item("DSC_AUXILIAR").ToString

                                ' A failed local write logs the printer code and returns False,
                                ' leaving later rows unprocessed.
                                If ClassLocal.VerificaImpCheque(strImpCheque) = False Then
                                    sLinha = sLinha & "Verifica TB_IMPRESSORAS_CHEQUE ERRO  => COD_IMPRESSORAS_CHEQUE:" & strImpCheque.sCOD_IMPRESSORAS_CHEQUE & vbNewLine
                                    Exit Function
                                End If
                            End If
                        End With
                    Next
                End If
            End If
            AtuImpressorasCheque = True
        Catch ex As ThreadAbortException

        Catch ex As Exception
            sLinha = sLinha & "Erro AtuImpressorasCheque:" & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuImpressorasCheque" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Works in two passes. The first loads the store's fiscal printers in the same way as the
    ''' check printers. The second reads printers deleted on the server, removes them locally and
    ''' acknowledges each removal back to the server.
    ''' </summary>
    Private Function AtuImpressorasFiscal(ByRef sLinha As String, sDtOnline As String) As Boolean
        Dim dtImpFiscal As New DataTable
        Dim strImpFiscal As New TB_IMPRESSORAS_FISCAL
        Dim oData As New Auxiliares.Data

        Try
            AtuImpressorasFiscal = False
            Mensagem("ImpressorasFiscal", False)

            sLinha = sLinha & "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbNewLine
            _bOnline = VerOn(_oComandoOnline)
            _oComandoOnline.CommandText = CommandSql.ImpressorasFiscal
            With _oComandoOnline.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", sCodLoja)
                If sDtOnline <> String.Empty Then
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                Else
                    _oComandoOnline.CommandText = _oComandoOnline.CommandText.Replace("AND DTA_ULT_ALTERACAO >= @DTAULTALTERACAO", "")
                End If
            End With
            If _oAdo.GenericReadSql(dtImpFiscal, _oComandoOnline, "TB_IMPRESSORAS_FISCAL") Then
                If dtImpFiscal.Rows.Count > 0 Then
                    sLinha = sLinha & "Dado(s) Encontrado(s) " & dtImpFiscal.Rows.Count & "." & vbNewLine
                    For i As Integer = 0 To dtImpFiscal.Rows.Count - 1
                        Mensagem("Impressora Fiscal " & i + 1 & " De " & dtImpFiscal.Rows.Count)

                        With dtImpFiscal.Rows(i)
                            strImpFiscal = New TB_IMPRESSORAS_FISCAL
                            ' The printer code and store code are required, and rows missing
                            ' either are skipped without logging.
                            If (.Item("COD_IMPRESSORAS_FISCAL") IsNot DBNull.Value) AndAlso (.Item("COD_LOJA") IsNot DBNull.Value) Then
                                strImpFiscal.sCOD_LOJA = .Item("COD_LOJA")
                                strImpFiscal.sCOD_IMPRESSORAS_FISCAL = .Item("COD_IMPRESSORAS_FISCAL")
                                strImpFiscal.sDSC_IMPRESSORAS_FISCAL = .Item("DSC_IMPRESSORAS_FISCAL").ToString
                                strImpFiscal.sDSC_COMPLEMENTO = .Item("DSC_COMPLEMENTO").ToString
                                strImpFiscal.sDSC_AUXILIAR = .Item("DSC_AUXILIAR").ToString

                                If ClassLocal.VerificaImpFiscal(strImpFiscal) = False Then
                                    sLinha = sLinha & "Verifica TB_IMPRESSORAS_FISCAL ERRO  => COD_IMPRESSORAS_FISCAL:" & strImpFiscal.sCOD_IMPRESSORAS_FISCAL & vbNewLine
                                    Exit Function
                                End If
                            End If
                        End With
                    Next

                End If
            End If
            ' The result is set before the deletion pass, so it reflects only the first pass. A
            ' failed or empty deletion read still returns True, while an exception there is logged
            ' and rethrown.
            AtuImpressorasFiscal = True

            ' Only CommandText is replaced here, so the store-code and date parameters bound for
            ' the first query remain attached to the command.
            _oComandoOnline.CommandText = CommandSql.DadosDeletado(CommandSql.TipoDeletado.IMPRESSORA)
            ' A new table is used so rows from the first pass do not mix with the deletion rows.
            dtImpFiscal = New DataTable
            If _oAdo.GenericReadSql(dtImpFiscal, _oComandoOnline, "TB_IMPRESSORAS_FISCAL") Then
                If dtImpFiscal.Rows.Count > 0 Then
                    ' CommandText is emptied so it can accumulate one Update_Deletado statement
                    ' per removed printer. These are then sent together in a single execution.
                    _oComandoOnline.CommandText = String.Empty
                    sLinha = sLinha & "Dado(s) Encontrado(s) Deleta - Impressora Fiscal " & dtImpFiscal.Rows.Count & vbNewLine
                    For i As Integer = 0 To dtImpFiscal.Rows.Count - 1
                        With dtImpFiscal.Rows(i)
                            ' Only codes that DeletaImpFiscal reports as removed locally are
                            ' acknowledged. Each acknowledgement carries the deletion date
                            ' converted by DToS, the flag and the code.
                            If CBool(ClassLocal.DeletaImpFiscal(.Item("COD_DELETADO"))) Then
                                _oComandoOnline.CommandText = _oComandoOnline.CommandText & CommandSql.Update_Deletado(sCodLoja, _oData.DToS(.Item("DTA_DELETADO")), .Item("FLG_DELETADO"), .Item("COD_DELETADO"))
                            End If
                        End With
                    Next

                    _oAdo.GenericExecSqlNonQuery(_oComandoOnline)
                End If
            End If

        Catch ex As ThreadAbortException

        Catch ex As Exception
            sLinha = sLinha & "Erro AtuImpressorasFiscal:" & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuImpressorasFiscal" & vbNewLine & ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Loads the store's ICMS rates per UF. It returns True when the read fails or finds no rows,
    ''' and False only when a local check fails.
    ''' </summary>
    Private Function AtuICMSRelacionado(ByRef sLinha As String, sDtOnline As String) As Boolean
        Dim dtICMSRelacionado As New DataTable
        Dim strICMSRelacionado As New TB_ICMS_RELACIONADO

        Try
            AtuICMSRelacionado = False
            Mensagem("ICMSRelacionado", False)

            sLinha = sLinha & "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbNewLine
            _bOnline = VerOn(_oComandoOnline)

            ' The full-load and incremental-load handling of the date filter matches the printer
            ' methods.
            _oComandoOnline.CommandText = CommandSql.IcmsRelacionado
            With _oComandoOnline.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", sCodLoja)
                If sDtOnline <> String.Empty Then
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                Else
                    _oComandoOnline.CommandText = _oComandoOnline.CommandText.Replace("AND DTA_ULT_ALTERACAO >= @DTAULTALTERACAO", "")
                End If
            End With
            If _oAdo.GenericReadSql(dtICMSRelacionado, _oComandoOnline, "TB_ICMS_RELACIONADO") Then
                If dtICMSRelacionado.Rows.Count > 0 Then
                    sLinha = sLinha & "Dado(s) Encontrado(s) " & dtICMSRelacionado.Rows.Count & "." & vbNewLine

                    For i As Integer = 0 To dtICMSRelacionado.Rows.Count - 1
                        Mensagem("ICMSRelacionado " & i + 1 & " De " & dtICMSRelacionado.Rows.Count)
                        If i Mod 10 = 0 Then
                            Thread.Sleep(10)
                            Application.DoEvents()
                        End If

                        With dtICMSRelacionado.Rows(i)
                            strICMSRelacionado = New TB_ICMS_RELACIONADO
                            ' UF and store code are required. PER_DESTINO and PER_ORIGEM are
                            ' assigned as read, without a null check.
                            If (.Item("UF") IsNot DBNull.Value) AndAlso (.Item("COD_LOJA") IsNot DBNull.Value) Then
                                strICMSRelacionado.dPER_DESTINO = .Item("PER_DESTINO")
                                strICMSRelacionado.dPER_ORIGEM = .Item("PER_ORIGEM")
                                strICMSRelacionado.sCOD_LOJA = .Item("COD_LOJA")
                                strICMSRelacionado.sUF = .Item("UF").ToString

                                ' The failure log identifies the row by UF and origin rate.
                                If ClassLocal.VerificaIcmsRelacionado(strICMSRelacionado) = False Then
                                    sLinha = sLinha & "Verifica TB_ICMS_RELACIONADO ERRO  => UF:" & strICMSRelacionado.sUF & " => PER_ORIGEM:" & strICMSRelacionado.dPER_ORIGEM & vbNewLine
                                    Exit Function
                                End If
                            End If
                        End With
                    Next
                End If
            End If
            AtuICMSRelacionado = True
        Catch ex As ThreadAbortException

        Catch ex As Exception
            sLinha = sLinha & "Erro AtuICMSRelacionado:" & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuICMSRelacionado" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Loads the store's interstate rates. The result follows the same rules as the other loaders:
    ''' False only when a local check fails.
    ''' </summary>
    Private Function AtuInterEstadual(ByRef sLinha As String, sDtOnline As String) As Boolean
        Dim dtInterEstadual As New DataTable
        Dim strInterEstadual As New TB_INTER_ESTADUAL

        Try
            AtuInterEstadual = False
            Mensagem("InterEstadual", False)

            sLinha = sLinha & "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbNewLine
            _bOnline = VerOn(_oComandoOnline)

            _oComandoOnline.CommandText = CommandSql.Inter_Estadual
            With _oComandoOnline.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", sCodLoja)
                If sDtOnline <> String.Empty Then
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                Else
                    _oComandoOnline.CommandText = _oComandoOnline.CommandText.Replace("AND DTA_ULT_ALTERACAO >= @DTAULTALTERACAO", "")
                End If
            End With
            If _oAdo.GenericReadSql(dtInterEstadual, _oComandoOnline, "TB_INTER_ESTADUAL") Then
                If dtInterEstadual.Rows.Count > 0 Then
                    sLinha = sLinha & "Dado(s) Encontrado(s) " & dtInterEstadual.Rows.Count & "." & vbNewLine

                    For i As Integer = 0 To dtInterEstadual.Rows.Count - 1
                        Mensagem("InterEstadual " & i + 1 & " De " & dtInterEstadual.Rows.Count)
                        ' Every tenth row yields to the UI, as in the other loops.
                        If i Mod 10 = 0 Then
                            Thread.Sleep(10)
                            Application.DoEvents()
                        End If

                        With dtInterEstadual.Rows(i)
                            strInterEstadual = New TB_INTER_ESTADUAL
                            ' Three keys are required: the identifier, the code and the store
                            ' code. PER_ALIQUOTA is assigned without a null check.
                            If (.Item("IDE_INTER_ESTADUAL") IsNot DBNull.Value) AndAlso _
                                    (.Item("COD_INTER_ESTADUAL") IsNot DBNull.Value) AndAlso _
                                    (.Item("COD_LOJA") IsNot DBNull.Value) Then
                                strInterEstadual.sIDE_INTER_ESTADUAL = .Item("IDE_INTER_ESTADUAL")
                                strInterEstadual.sCOD_INTER_ESTADUAL = .Item("COD_INTER_ESTADUAL")
                                strInterEstadual.sCOD_LOJA = .Item("COD_LOJA")
                                strInterEstadual.sDSC_INTER_ESTADUAL = .Item("DSC_INTER_ESTADUAL").ToString
                                strInterEstadual.sFLAG_INTER_ESTADUAL = .Item("FLAG_INTER_ESTADUAL").ToString
                                strInterEstadual.dPER_ALIQUOTA = .Item("PER_ALIQUOTA")

                                ' The failure log identifies the row by both the identifier and
                                ' the code.
                                If ClassLocal.VerificaInterEstadual(strInterEstadual) = False Then
                                    sLinha = sLinha & "Verifica TB_INTER_ESTADUAL ERRO  => IDE_INTER_ESTADUAL:" & strInterEstadual.sIDE_INTER_ESTADUAL & _
                                            " => COD_INTER_ESTADUAL:" & strInterEstadual.sCOD_INTER_ESTADUAL & vbNewLine
                                    Exit Function
                                End If
                            End If
                        End With
                    Next
                End If
            End If
            AtuInterEstadual = True
        Catch ex As ThreadAbortException

        Catch ex As Exception
            sLinha = sLinha & "Erro AtuInterEstadual:" & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuInterEstadual" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Unlike the other loaders, this one proceeds only when VerOn reports the server is online,
    ''' and it returns False when offline. It always runs DeletaPrdKit first, wipes all local kits
    ''' on a full load, and then loads kits for the store.
    ''' </summary>
    Private Function AtuKit(ByRef sLinha As String, sGetDate As String, sDtOnline As String) As Boolean
        Dim dtKit As New DataTable
        Dim strKit As New TB_KIT
        Dim sCod As New String(String.Empty)

        Try
            AtuKit = False
            Mensagem("Kit", False)

            ' _strGeral is replaced before VerOn runs. The shared field is not restored
            ' afterwards, so the database and IP shown in the log come from this new instance,
            ' both here and in methods called after it.
            _strGeral = New Server()

            sLinha = sLinha & "Verificando Banco AtuKit." & vbNewLine
            _bOnline = VerOn(_oComandoOnline)

            sLinha = sLinha & "Conectado Banco AtuKit = " & _bOnline & vbNewLine
            If _bOnline Then
                sLinha = sLinha & "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbNewLine

                Mensagem("Deletando Kit")
                ' DeletaPrdKit receives the same log text by reference, so its output appears in
                ' sLinha before the kit rows.
                DeletaPrdKit(sLinha)
                If sDtOnline = String.Empty Then
                    ClassLocal.DeletaKitTotal()
                End If

                ' The date and store code are passed to CommandSql.Kit to build the SQL text. No
                ' parameters are bound here, so an empty sDtOnline leaves the filtering to that
                ' builder.
                _oComandoOnline.CommandText = CommandSql.Kit(sDtOnline, sCodLoja)
                If _oAdo.GenericReadSql(dtKit, _oComandoOnline, "TB_KIT") Then
                    If dtKit.Rows.Count > 0 Then
                        sLinha = sLinha & "Dado(s) Encontrado(s) " & dtKit.Rows.Count & "." & vbNewLine

                        For i As Integer = 0 To dtKit.Rows.Count - 1
                            Mensagem("Kit " & i + 1 & " De " & dtKit.Rows.Count)
                            If i Mod 10 = 0 Then
                                Thread.Sleep(10)
                                Application.DoEvents()
                            End If

                            With dtKit.Rows(i)
                                strKit = New TB_KIT
                                ' The product, store and kit codes must all be non-null.
                                ' QTA_PEDIDO is assigned as read.
                                If (.Item("COD_PRODUTO") IsNot DBNull.Value) AndAlso (.Item("COD_LOJA") IsNot DBNull.Value) AndAlso (.Item("COD_KIT") IsNot DBNull.Value) Then
                                    strKit.sCOD_PRODUTO = .Item("COD_PRODUTO")
                                    strKit.sCOD_LOJA = .Item("COD_LOJA")
                                    strKit.sCOD_KIT = .Item("COD_KIT")
                                    strKit.dQTA_PEDIDO = .Item("QTA_PEDIDO")

                                    ' A failed local write logs all three keys and returns False
                                    ' before the download is recorded.
                                    If ClassLocal.VerificaKit(strKit) = False Then
                                        sLinha = sLinha & "Verifica TB_KIT ERRO  => COD_KIT:" & strKit.sCOD_KIT & " =>" & _
                                                " COD_PRODUTO:" & strKit.sCOD_PRODUTO & " => COD_LOJA:" & strKit.sCOD_LOJA & vbNewLine
                                        Exit Function
                                    End If
                                End If
                            End With
                        Next
                        ' The "PRDKIT" download is recorded only when rows were found and every
                        ' check passed. An empty result records nothing but still returns True.
                        _oComandoOnline.CommandText = CommandSql.Update_Down(ProPublicas.sCodLoja, "PRDKIT", sGetDate, _sVersao)
                        _oAdo.GenericExecSqlNonQuery(_oComandoOnline)
                    End If
                End If
                ' True whenever the server was online and no local check failed, which includes
                ' the case where the read itself failed.
                AtuKit = True

            End If

        Catch ex As ThreadAbortException

        Catch ex As Exception
            sLinha = sLinha & "ERRO AtuKit: " & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuKit" & vbNewLine & ex.Message)
        End Try
    End Function

#End Region

End Class
