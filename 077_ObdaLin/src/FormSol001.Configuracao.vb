' Copies the store's reference data from the online database into local storage, one table per
' method: alternative product codes, COFINS rates, configuration keys, cheque consultation codes,
' consumers, contacts and controlled products. Each method uses the shared command
' _oComandoOnline: it calls VerOn, sets the SQL from CommandSql and its parameters, reads the rows
' into a DataTable with _oAdo.GenericReadSql, and passes each usable row to a ClassLocal method
' that writes it locally. An empty sDtOnline asks for the full table; a non-empty one asks only
' for rows changed since that date. Progress is shown through Mensagem, and a running log is
' appended to the ByRef sLinha, so the caller keeps the log even when an exception is thrown.
Imports System.Threading
Imports System.ServiceModel
Imports Conexao
Imports Conexao.Util
Imports Conexao.ADOSeven
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas
Imports clseCommerce

Partial Public Class FormSol001
    Inherits System.Windows.Forms.Form


#Region "Assistencia Local"

    ''' <summary>
    ''' Returns True only if the connection check succeeds and every downloaded row is accepted
    ''' locally. It returns False without throwing when VerOn reports offline or when
    ''' ClassLocal.VerificaCodAlternativo rejects a row. Other exceptions are logged and rethrown.
    ''' </summary>
    Private Function AtuCodAlternativo(ByRef sLinha As String, sGetDate As String, sDtOnline As String) As Boolean
        Dim dtvLoc As New DataTable
        Dim oEst As New ClassEstrutura.TB_CODIGO_ALTERNATIVO
        Try
            AtuCodAlternativo = False
            Mensagem("Codigo Alternativo", False, False)
            ' Cleared before the connection check. AtuConfiguracao reads _strGeral.sBD and sIP
            ' right after the same VerOn call, so _strGeral is expected to hold the values from
            ' this check.
            _strGeral = Nothing
            sLinha = sLinha & "Verificando Banco AtuCodAlter." & vbNewLine
            ' The result is stored in the shared _bOnline field. When it is False, nothing is
            ' deleted or downloaded and the function returns its initial False.
            _bOnline = VerOn(_oComandoOnline, False)
            sLinha = sLinha & "Conexao AtuCodAlternativo " & _bOnline & vbNewLine
            If _bOnline Then
                'TRUNCA  TB_CODIGO_ALTERNATIVO
                If sDtOnline = String.Empty Then
                    If ClassLocal.ZeraAlternativo() Then
                        DeletaCodAlternativo(sLinha, True)
                        Registra_Ocor("Zerou Codigo Alternativo Base Local", _oData.DToS(drEmpresa("Dta_Faturamento")), sCodLoja, "S", sCodLoja, "OBDALIN", Nothing)
                    End If
                Else
                    DeletaCodAlternativo(sLinha, False)
                End If
                ' Called a second time after the delete step, and its result is not checked here.
                VerOn(_oComandoOnline, False)
                ' The query variant depends on whether a date was given. @DTAULTALTERACAO is added
                ' only in that same case, so the parameters match the SQL that was chosen.
                ' Clearing the collection first drops any parameters left on the shared command by
                ' an earlier method.
                _oComandoOnline.CommandText = CommandSql.AtuCodAlternativo(sDtOnline <> String.Empty)
                With _oComandoOnline.Parameters
                    .Clear()
                    .AddWithValue("@CODLOJA", sCodLoja)
                    If sDtOnline <> String.Empty Then
                        .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                    End If
                End With
                If _oAdo.GenericReadSql(dtvLoc, _oComandoOnline, "TB_CODIGO_ALTERNATIVO", Nothing, True) Then
                    If dtvLoc.Rows.Count > 0 Then
                        sLinha = sLinha & "Dado(s) Encontrado(s) " & dtvLoc.Rows.Count & "." & vbNewLine
                        ' The loop index i is declared implicitly by the For statement.
                        For i = 0 To dtvLoc.Rows.Count - 1
                            Mensagem("Codigo Alternativo " & i + 1 & " De " & dtvLoc.Rows.Count, False, False)
                            ' Every tenth row (i = 0, 10, 20, ...) sleeps 10 ms and pumps the
                            ' message loop so the form can repaint. For example, 95 rows give 10
                            ' such pauses.
                            If (i Mod 10 = 0) Then
                                Thread.Sleep(10)
                                Application.DoEvents()
                            End If

                            With dtvLoc.Rows(i)
                                oEst = New ClassEstrutura.TB_CODIGO_ALTERNATIVO
                                ' A row with any of the four key columns null is skipped without
                                ' logging. It does not count as a failure.
                                If .Item("COD_PRODUTO") Is DBNull.Value OrElse .Item("COD_ALTERNATIVO") Is DBNull.Value OrElse .Item("COD_FABRICANTE") Is DBNull.Value OrElse .Item("COD_LOJA") Is DBNull.Value Then
                                Else
                                    oEst.sCOD_PRODUTO = .Item("COD_PRODUTO")
                                    oEst.sCOD_ALTERNATIVO = .Item("COD_ALTERNATIVO")
                                    oEst.sCOD_FABRICANTE = .Item("COD_FABRICANTE")
                                    oEst.sCOD_LOJA = .Item("COD_LOJA")

                                    ' ToString turns DBNull into an empty string for the optional
                                    ' columns. The key columns above are assigned directly because
                                    ' the null check has already passed.
                                    oEst.sDSC_ALTERNATIVO = .Item("DSC_ALTERNATIVO").ToString
                                    oEst.sSTATUS_ALTERNATIVO = .Item("STATUS_ALTERNATIVO").ToString

                                    ' The first rejected row ends the function with False. Rows
                                    ' written before it stay in local storage, and the download
                                    ' marker below is not updated.
                                    If ClassLocal.VerificaCodAlternativo(oEst) Then
                                        sLinha = sLinha & "Verifica TB_CODIGO_ALTERNATIVO OK " & " =>COD_PRODUTO:" & oEst.sCOD_PRODUTO & " =>COD_ALTERNATIVO:" & oEst.sCOD_ALTERNATIVO & " =>COD_FABRICANTE:" & oEst.sCOD_FABRICANTE & vbNewLine
                                    Else
                                        sLinha = sLinha & "Verifica TB_CODIGO_ALTERNATIVO ERRO " & " =>COD_PRODUTO:" & oEst.sCOD_PRODUTO & " =>COD_ALTERNATIVO:" & oEst.sCOD_ALTERNATIVO & " =>COD_FABRICANTE:" & oEst.sCOD_FABRICANTE & vbNewLine
                                        Exit Function
                                    End If
                                End If
                            End With
                        Next
                        ' The "PRDCOD" marker is stamped with sGetDate and _sVersao only after all
                        ' rows were accepted. When the query returns zero rows, no marker is
                        ' written, but the function still returns True.
                        _oComandoOnline.CommandText = CommandSql.Update_Down(sCodLoja, "PRDCOD", sGetDate, _sVersao)
                        _oAdo.GenericExecSqlNonQuery(_oComandoOnline, False, False, True, True)

                    End If
                End If
                AtuCodAlternativo = True
            End If
        Catch tex As Threading.ThreadAbortException
        Catch ex As Exception
            ' sLinha is ByRef, so this log line reaches the caller before the wrapped exception is
            ' thrown.
            AtuCodAlternativo = False
            sLinha = sLinha & "ERRO AtuCodAlternativo: " & ex.Message & vbNewLine
            Throw New Exception("Erro AtuCodAlternativo" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns False only when ClassLocal.VerificaCofins rejects a row. It does not filter by
    ''' store, and it never stamps a download marker.
    ''' </summary>
    Private Function AtuCofins(ByRef sLinha As String, sDtOnline As String) As Boolean
        Dim dtvLoc As New DataTable
        Dim oEst As New ClassEstrutura.TB_COFINS
        Try
            AtuCofins = False
            Mensagem("Cofins", False, False)

            ' The result of VerOn is ignored, so the read is attempted even if the connection
            ' check fails.
            VerOn(_oComandoOnline, False)
            _oComandoOnline.CommandText = CommandSql.Cofins

            With _oComandoOnline.Parameters
                ' Without a date, everything from the first "WHERE" onward is removed, found
                ' case-insensitively. For example, "SELECT * FROM TB_COFINS WHERE
                ' DTA_ULT_ALTERACAO >= @DTAULTALTERACAO" becomes "SELECT * FROM TB_COFINS ", which
                ' reads the whole table.
                If sDtOnline <> String.Empty Then
                    .Clear()
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                ElseIf _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then
                    _oComandoOnline.CommandText = _oComandoOnline.CommandText.Substring(0, _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))
                End If
            End With


            If _oAdo.GenericReadSql(dtvLoc, _oComandoOnline, "TB_COFINS", Nothing, True) Then
                If dtvLoc.Rows.Count > 0 Then
                    sLinha = sLinha & "Dado(s) Encontrado(s) " & dtvLoc.Rows.Count & "." & vbNewLine
                    For i = 0 To dtvLoc.Rows.Count - 1
                        Mensagem("AtuCofins " & i + 1 & " De " & dtvLoc.Rows.Count, False, False)

                        With dtvLoc.Rows(i)
                            oEst = New ClassEstrutura.TB_COFINS
                            ' Only COD_COFINS and FLAG_COFINS are checked for null before the row
                            ' is used. PER_COFINS is assigned directly.
                            If .Item("COD_COFINS") Is DBNull.Value OrElse .Item("FLAG_COFINS") Is DBNull.Value Then
                            Else
                                oEst.sCOD_COFINS = .Item("COD_COFINS")
                                oEst.sFLAG_COFINS = .Item("FLAG_COFINS")
                                oEst.dPER_COFINS = .Item("PER_COFINS")

                                If ClassLocal.VerificaCofins(oEst) Then
                                Else
                                    sLinha = sLinha & "Verifica TB_COFINS ERRO " & " => COD_COFINS:" & oEst.sCOD_COFINS & vbNewLine
                                    Exit Function
                                End If
                            End If
                        End With
                    Next
                End If
            End If
            AtuCofins = True
        Catch tex As Threading.ThreadAbortException
        Catch ex As Exception
            sLinha = sLinha & "Erro AtuCofins:" & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuCofins" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Works in two phases. First it applies configuration deletions listed in TB_DELETADO to local
    ''' storage and sends back update statements for them. Then it downloads the changed
    ''' configuration rows for the store.
    ''' </summary>
    Private Function AtuConfiguracao(ByRef sLinha As String, sGetDate As String, sDtOnline As String) As Boolean
        Dim dtvLoc As New DataTable
        Dim oEst As New ClassEstrutura.TB_CONFIGURACAO
        Try
            AtuConfiguracao = False
            Mensagem("Configuracao", False, False)
            _strGeral = Nothing
            sLinha = sLinha & "Verificando Banco AtuConfiguracao." & vbNewLine
            _bOnline = VerOn(_oComandoOnline, False)
            sLinha = sLinha & "Conectado Banco AtuConfiguracao = " & _bOnline & vbNewLine
            If _bOnline Then
                sLinha = sLinha & "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbNewLine
                ' Reads the pending deletion records of type CONFIGURACAO.
                _oComandoOnline.CommandText = CommandSql.DadosDeletado(CommandSql.TipoDeletado.CONFIGURACAO, False)
                dtvLoc = New DataTable

                If _oAdo.GenericReadSql(dtvLoc, _oComandoOnline, "TB_DELETADO", Nothing, True) Then
                    If dtvLoc.Rows.Count > 0 Then
                        ' The command text is reset and then built up: each row deleted locally
                        ' appends one Update_Deletado statement. The statements are sent together
                        ' in a single non-query after the loop.
                        _oComandoOnline.CommandText = String.Empty
                        sLinha = sLinha & "Dado(s) Encontrado(s) Deleta AtuConfiguracao " & dtvLoc.Rows.Count & vbNewLine
                        For i = 0 To dtvLoc.Rows.Count - 1

                            With dtvLoc.Rows(i)
                                ' COD_DELETADO is split by objSTR.RetString on ";" into its parts
                                ' 1 and 2. These are passed with DSC_DELETADO, COD_AUXILIAR and
                                ' the store code. A row whose local delete returns False adds no
                                ' update statement.
                                If ClassLocal.DeletaConfiguracao(dtvLoc.Rows(i)("DSC_DELETADO").ToString.Trim, dtvLoc.Rows(i)("COD_AUXILIAR").ToString.Trim, objSTR.RetString(dtvLoc.Rows(i)("COD_DELETADO"), ";", 1).Trim, objSTR.RetString(dtvLoc.Rows(i)("COD_DELETADO"), ";", 2).Trim, sCodLoja) Then
                                    _oComandoOnline.CommandText &= CommandSql.Update_Deletado(.Item("COD_LOJA"), _oData.DToS(.Item("DTA_DELETADO")), .Item("FLG_DELETADO"), .Item("COD_DELETADO"), .Item("COD_AUXILIAR").ToString)
                                End If
                            End With
                        Next
                        ' Skips the batch call when no local delete succeeded, so an empty command
                        ' is never executed.
                        If _oComandoOnline.CommandText <> String.Empty Then
                            _oAdo.GenericExecSqlNonQuery(_oComandoOnline, False, False, False, True)
                        End If
                    End If
                End If


                VerOn(_oComandoOnline, False)
                ' Same pattern as the alternative codes: the date parameter is added only for the
                ' date-filtered query variant.
                _oComandoOnline.CommandText = CommandSql.Configuracao(sDtOnline <> String.Empty)
                With _oComandoOnline.Parameters
                    .Clear()
                    .AddWithValue("@CODLOJA", sCodLoja)
                    If sDtOnline <> String.Empty Then
                        .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                    End If
                End With
                ' dtvLoc is the same DataTable that held the deletion rows. It is not recreated
                ' before this read.
                If _oAdo.GenericReadSql(dtvLoc, _oComandoOnline, "TB_CONFIGURACAO", Nothing, True) Then
                    If dtvLoc.Rows.Count > 0 Then
                        sLinha = sLinha & "Dado(s) Encontrado(s) " & dtvLoc.Rows.Count & "." & vbNewLine
                        For i = 0 To dtvLoc.Rows.Count - 1
                            Mensagem("Configuracao " & i + 1 & " De " & dtvLoc.Rows.Count, False, False)
                            With dtvLoc.Rows(i)
                                oEst = New ClassEstrutura.TB_CONFIGURACAO
                                ' Rows whose DSC_SECAO is null or only whitespace are skipped.
                                ' .trim is called late-bound on the Object value, which works when
                                ' the column holds a string.
                                If .Item("DSC_SECAO") IsNot DBNull.Value Then
                                    If .Item("DSC_SECAO").trim <> String.Empty Then

                                        oEst.sCOD_LOJA = .Item("COD_LOJA").ToString
                                        oEst.sCOD_TERMINAL = .Item("COD_TERMINAL").ToString
                                        oEst.sCOD_USUARIO_SISTEMA = .Item("COD_USUARIO_SISTEMA").ToString
                                        oEst.sDSC_SECAO = .Item("DSC_SECAO").ToString
                                        oEst.sDSC_CHAVE = .Item("DSC_CHAVE").ToString
                                        oEst.sDSC_VALOR = .Item("DSC_VALOR").ToString
                                        oEst.sFLG_TIPO = .Item("FLG_TIPO").ToString

                                        ' A rejected row ends the function with False.
                                        ' Configuration written before it stays, and no marker is
                                        ' stamped.
                                        If ClassLocal.VerificaConfiguracao(oEst) Then
                                        Else
                                            sLinha = sLinha & "Verifica TB_CONFIGURACAO ERRO " & " => DSC_SECAO:" & oEst.sDSC_SECAO & vbNewLine
                                            Exit Function
                                        End If
                                    End If
                                End If

                            End With
                        Next
                        ' The "CONFIGURACAO" marker is written only after every row was accepted,
                        ' and only when at least one row arrived.
                        _oComandoOnline.CommandText = CommandSql.Update_Down(sCodLoja, "CONFIGURACAO", sGetDate, _sVersao)
                        _oAdo.GenericExecSqlNonQuery(_oComandoOnline, False, False, True, True)
                    End If
                End If
                AtuConfiguracao = True
            End If
        Catch tex As Threading.ThreadAbortException
        Catch ex As Exception
            sLinha = sLinha & "ERRO AtuConfiguracao: " & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuConfiguracao" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns False only when ClassLocal.VerificaConsultaCheque rejects a row. Rows with a null
    ''' COD_CONSULTA_CHEQUE are skipped.
    ''' </summary>
    Private Function AtuConsultaCheque(ByRef sLinha As String, sDtOnline As String) As Boolean
        Dim dtvLoc As New DataTable
        Dim oEst As New ClassEstrutura.TB_CONSULTA_CHEQUE
        Try
            AtuConsultaCheque = False
            Mensagem("ConsultaCheque", False, False)
            ' Logs _strGeral as left by the most recent VerOn call that set it. This method does
            ' not reset it.
            sLinha = sLinha & "Banco = " & _strGeral.sBD & " IP = " & _strGeral.sIP & "." & vbNewLine
            VerOn(_oComandoOnline, False)
            _oComandoOnline.CommandText = CommandSql.ConsultaCheque
            With _oComandoOnline.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", sCodLoja)
                If sDtOnline <> String.Empty Then
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                Else
                    ' Without a date, the date condition is removed by exact, case-sensitive text
                    ' replacement. The SQL from CommandSql.ConsultaCheque must contain that phrase
                    ' verbatim, or the unbound @DTAULTALTERACAO stays in the query.
                    _oComandoOnline.CommandText = _oComandoOnline.CommandText.Replace("AND DTA_ULT_ALTERACAO >= @DTAULTALTERACAO", "")
                End If
            End With
            If _oAdo.GenericReadSql(dtvLoc, _oComandoOnline, "TB_CONSULTA_CHEQUE", Nothing, True) Then
                If dtvLoc.Rows.Count > 0 Then
                    sLinha = sLinha & "Dado(s) Encontrado(s) " & dtvLoc.Rows.Count & "." & vbNewLine
                    For i = 0 To dtvLoc.Rows.Count - 1
                        Mensagem("Consulta Cheque " & i + 1 & " De " & dtvLoc.Rows.Count, False, False)
                        With dtvLoc.Rows(i)
                            oEst = New ClassEstrutura.TB_CONSULTA_CHEQUE
                            If .Item("COD_CONSULTA_CHEQUE") Is DBNull.Value Then
                            Else
                                oEst.sCOD_CONSULTA_CHEQUE = .Item("COD_CONSULTA_CHEQUE").ToString
                                oEst.sDSC_CONSULTA_CHEQUE = .Item("DSC_CONSULTA_CHEQUE").ToString
                                oEst.sSTATUS_CONSULTA_CHEQUE = .Item("STATUS_CONSULTA_CHEQUE").ToString
                                oEst.sCOD_LOJA = .Item("COD_LOJA").ToString

                                If ClassLocal.VerificaConsultaCheque(oEst) Then
                                Else
                                    sLinha = sLinha & "Verifica TB_CONSULTA_CHEQUE ERRO " & " => COD_CLASSIFICACAO:" & oEst.sCOD_CONSULTA_CHEQUE & vbNewLine
                                    Exit Function
                                End If
                            End If
                        End With
                    Next
                End If
            End If
            AtuConsultaCheque = True
        Catch tex As Threading.ThreadAbortException
        Catch ex As Exception
            sLinha = sLinha & "Erro AtuConsultaCheque:" & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuConsultaCheque" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Starts as True, so a failed read or an empty result returns True. Once rows exist, the
    ''' result becomes whatever ClassLocal.VerificaConsumidor last returned.
    ''' </summary>
    Private Function AtuConsumidor(ByRef sLinha As String, sDtOnline As String) As Boolean
        Dim dtvLoc As New DataTable
        Try
            AtuConsumidor = True
            VerOn(_oComandoOnline, False)
            ' The date goes into CommandSql.Consumidor as an argument rather than as a command
            ' parameter, and no parameters are cleared here.
            _oComandoOnline.CommandText = CommandSql.Consumidor(sDtOnline)
            If _oAdo.GenericReadSql(dtvLoc, _oComandoOnline, "TB_CONSUMIDOR_PRINC", Nothing, True) Then
                If dtvLoc.Rows.Count > 0 Then
                    AtuConsumidor = False
                    Mensagem("Gravando Dependente", False, False)
                    For i = 0 To dtvLoc.Rows.Count - 1
                        Mensagem("Gravando Dependente " & i + 1 & " de " & dtvLoc.Rows.Count, False, False)
                        ' Each whole DataRow goes to VerificaConsumidor. The loop stops at the
                        ' first False, leaving the remaining rows unprocessed.
                        AtuConsumidor = ClassLocal.VerificaConsumidor(dtvLoc.Rows(i))
                        If Not AtuConsumidor Then Exit For
                    Next
                End If
            End If
        Catch tex As Threading.ThreadAbortException
        Catch ex As Exception
            sLinha = sLinha & "ERRO AtuConsumidor: " & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuConsumidor" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Contact types are needed only when there are contacts. With no contacts the result is True;
    ''' with contacts but no type rows, or a failed type read, the result is False.
    ''' </summary>
    Private Function AtuContato(ByRef sLinha As String, sDtOnline As String) As Boolean
        Dim dtvLoc As New DataTable
        Dim dtvTip As New DataTable
        Try
            AtuContato = True
            VerOn(_oComandoOnline, False)
            _oComandoOnline.CommandText = CommandSql.Contato(sDtOnline)
            If _oAdo.GenericReadSql(dtvLoc, _oComandoOnline, "TB_CONTATO", Nothing, True) Then
                If dtvLoc.Rows.Count > 0 Then
                    ' The contact type query reuses the shared command, including whatever
                    ' parameters it already holds.
                    _oComandoOnline.CommandText = CommandSql.Tipo_Contato
                    AtuContato = False
                    If _oAdo.GenericReadSql(dtvTip, _oComandoOnline, "TB_TIPO_CONTATO", Nothing, True) Then
                        If dtvTip.Rows.Count > 0 Then
                            Mensagem("Gravando Contato", False, False)
                            ' Both tables are handed over in one call, and its result becomes the
                            ' function's result.
                            AtuContato = ClassLocal.VerificaContato(dtvTip, dtvLoc)
                        End If
                    End If
                End If
            End If
        Catch tex As Threading.ThreadAbortException
        Catch ex As Exception
            sLinha = sLinha & "ERRO AtuContato: " & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuContato" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns False only when ClassLocal.VerificaControlado rejects a row. It never stamps a
    ''' download marker.
    ''' </summary>
    Private Function AtuControlado(ByRef sLinha As String, sDtOnline As String) As Boolean
        Dim dtvLoc As New DataTable
        Dim oEst As ClassEstrutura.TB_CONTROLADO
        Try
            AtuControlado = False
            Mensagem("Controlado", False, False)
            VerOn(_oComandoOnline, False)
            ' The date filter here is bound as @DTAMOVIMENTACAO, not @DTAULTALTERACAO. It is added
            ' only for the date-filtered query variant.
            _oComandoOnline.CommandText = CommandSql.Controlado(sDtOnline <> String.Empty)

            With _oComandoOnline.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", sCodLoja)
                If sDtOnline <> String.Empty Then
                    .AddWithValue("@DTAMOVIMENTACAO", sDtOnline)
                End If
            End With


            If _oAdo.GenericReadSql(dtvLoc, _oComandoOnline, "TB_CONTROLADO", Nothing, True) Then
                If dtvLoc.Rows.Count > 0 Then
                    sLinha = sLinha & "Dado(s) Encontrado(s) " & dtvLoc.Rows.Count & vbNewLine
                    For i = 0 To dtvLoc.Rows.Count - 1
                        Mensagem("Controlado " & i + 1 & " De " & dtvLoc.Rows.Count, False, False)
                        ' The same 10-row yield as the alternative codes keeps the form responsive
                        ' during long controlled-product loads.
                        If (i Mod 10 = 0) Then
                            Thread.Sleep(10)
                            Application.DoEvents()
                        End If
                        With dtvLoc.Rows(i)
                            oEst = New ClassEstrutura.TB_CONTROLADO
                            ' Only COD_PRODUTO and COD_MS are null-checked. COD_LOJA and
                            ' QTD_PADRAO are assigned directly, while the other columns go through
                            ' ToString so that null becomes an empty string.
                            If .Item("COD_PRODUTO") Is DBNull.Value OrElse .Item("COD_MS") Is DBNull.Value Then
                            Else
                                oEst.sCOD_LOJA = .Item("COD_LOJA")
                                oEst.sCOD_PRODUTO = .Item("COD_PRODUTO")
                                oEst.sCOD_MS = .Item("COD_MS")

                                oEst.sCOD_DCB = .Item("COD_DCB").ToString
                                oEst.sCOD_RECEITUARIO = .Item("COD_RECEITUARIO").ToString
                                oEst.sCOD_TIPO_LIVRO = .Item("COD_TIPO_LIVRO").ToString
                                oEst.sDSC_APRESENTACAO = .Item("DSC_APRESENTACAO").ToString
                                oEst.sDSC_LISTA = .Item("DSC_LISTA").ToString
                                oEst.sDSC_SUBSTANCIA = .Item("DSC_SUBSTANCIA").ToString
                                oEst.sFLG_BMPO = .Item("FLG_BMPO").ToString
                                oEst.sFLG_MENSAL = .Item("FLG_MENSAL").ToString
                                oEst.sFLG_SNGPC = .Item("FLG_SNGPC").ToString
                                oEst.sSTS_CONTROLADO = .Item("STS_CONTROLADO").ToString
                                oEst.dQTD_PADRAO = .Item("QTD_PADRAO")

                                ' The first rejected product ends the function with False.
                                ' Products already written stay in local storage.
                                If ClassLocal.VerificaControlado(oEst) Then
                                Else
                                    sLinha = sLinha & "Verifica TB_CONTROLADO ERRO " & " => COD_PRODUTO:" & oEst.sCOD_PRODUTO & vbNewLine & " => COD_MS:" & oEst.sCOD_MS & vbNewLine
                                    Exit Function
                                End If
                            End If
                        End With
                    Next
                End If
            End If

            AtuControlado = True
        Catch tex As Threading.ThreadAbortException
        Catch ex As Exception
            sLinha = sLinha & "AtuControlado Erro: " & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuControlado" & vbNewLine & ex.Message)
        End Try
    End Function

#End Region

End Class
