' Runs the form's periodic status check and its login gates, all driven by VerDadosInicial, which
' the code treats as returning True when a database connection succeeds. Verificar first calls
' VerificaIp as a connectivity probe and then loads its settings through ProPublicas.Configuracao.
' It then opens its own connection and queries pending transfers, price changes and date-based
' alerts, reporting through Mensagem and Notificação and pausing the thread between steps.
' VerificaMaster and VerificaUsuario try the online base first, fall back to the offline base, and
' read the rights flags from a FormLogSql dialog stored in _oLogin. Shared state includes
' _bVerifica, sCodLoja, _oAdo, _oData, _strGeral and GenericCommand.GenericConnection.
Imports Conexao.ADOSeven
Imports Conexao.Util
Imports System.ServiceModel
Imports Conexao
Imports Almevik
Imports Almevik.ProPublicas
Imports Auxiliares
Imports Auxiliares.Auxiliar

Partial Public Class FormSol001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One check cycle: gate on _bVerifica and VerificaIp, read settings, connect, run three query
    ''' groups, notify, then sleep for the configured interval. The connection opened here is
    ''' released in Finally only when bConectado was set.
    ''' </summary>
    Private Sub Verificar()

        Dim sMsg As String = New String("")
        Dim sMsgP As String = New String("")
        Dim sMsgA As String = New String("")
        Dim sMsgD As String = New String("")
        Dim sMsgAviso As String = New String("")

        Dim sDtaAdmissao As String = New String("")
        Dim sQtdDtaAdmis As String = New String("")
        Dim sQtdPreco As String = New String("")

        Dim sPrecoEst As String = New String("")
        Dim sDataPrecoEst As String = New String("")
        Dim sExecuteMaior As String = New String("")
        Dim sDirPrecoEst As String = New String("")

        Dim sLoja As String = New String("")

        Dim iExisteP As Integer = Nothing
        Dim iExisteA As Integer = Nothing
        Dim server As New Util.Server
        Dim bConectado As Boolean = False
        Dim dtTempP As New DataTable
        Dim dtTemp As New DataTable
        Dim dsTemp As New DataSet

        Dim _oCmmdGenerico As New GenericCommand
        Dim tConexao As New SqlClient.SqlConnection

        Try

            'Verificar Inatividade
            If Not _bVerifica Then Exit Sub

            ' The probe opens and closes a separate connection, so an unreachable server ends the
            ' cycle before any settings are read or messages are shown.
            If Not VerificaIp() Then Exit Sub

            'Valores Default
            sDataPrecoEst = _oData.DToS(Publicas.drEmpresa.Item("DTA_FATURAMENTO"))
            ' Both quantities are millisecond pauses for Thread.Sleep. The value 3000 is also the
            ' fallback used when the stored setting is not numeric.
            sQtdPreco = "3000"
            sQtdDtaAdmis = "3000"

            ' Each call passes a variable that already holds its default. The code afterwards
            ' reads these same variables as the loaded values.
            Try
                'Carregar faixas
                ProPublicas.Configuracao(Me, "Transferencia", "Notificacao", sQtdPreco, ProPublicas.ConfiguracaoEnum.ObdaLin, String.Empty, sCodLoja, TipoConexao.Online, "RW")
                ProPublicas.Configuracao(Me, "Agenda", "Data", sDtaAdmissao, ProPublicas.ConfiguracaoEnum.ObdaLin, String.Empty, sCodLoja, TipoConexao.Online, "RW")
                ProPublicas.Configuracao(Me, "Agenda", "Preco", sDataPrecoEst, ProPublicas.ConfiguracaoEnum.ObdaLin, String.Empty, sCodLoja, TipoConexao.Online, "RW")
                ProPublicas.Configuracao(Me, "Agenda", "Notificacao", sQtdDtaAdmis, ProPublicas.ConfiguracaoEnum.ObdaLin, String.Empty, sCodLoja, TipoConexao.Online, "RW")
                ProPublicas.Configuracao(Me, "Terminal", "Data", sPrecoEst, ProPublicas.ConfiguracaoEnum.ObdaLin, String.Empty, sCodLoja, TipoConexao.Online, "RW")
                ProPublicas.Configuracao(Me, "Terminal", "Executale", sExecuteMaior, ProPublicas.ConfiguracaoEnum.ObdaLin, String.Empty, sCodLoja, TipoConexao.Online, "RW")
                ProPublicas.Configuracao(Me, "Terminal", "Leitor", sDirPrecoEst, ProPublicas.ConfiguracaoEnum.ObdaLin, String.Empty, sCodLoja, TipoConexao.Online, "RW")
            Catch Ex As Exception
                ' Any failure while reading the settings ends the cycle silently, with no message
                ' and no sleep.
                Exit Sub
            End Try

            ' Keeps Convert.ToInt32(sQtdPreco) at the sleeps from throwing on a non-numeric
            ' setting.
            If Not Publicas.objAUX.TestNumero(sQtdPreco) Then
                sQtdPreco = "3000"
            End If

            If Not Publicas.objAUX.TestNumero(sQtdDtaAdmis) Then
                sQtdDtaAdmis = "3000"
            End If

            sMsg += "Verificando Conexao" & vbCrLf

            ' sLoja starts empty and is later sent as @CODLOJA, so this call is relied on to fill
            ' it.
            bConectado = VerDadosInicial(Me, server, tConexao, False, False, sLoja, True, False, False, TipoConexao.Online, False)

            If bConectado AndAlso Publicas.drEmpresa IsNot Nothing Then

                _oCmmdGenerico.Connection = tConexao

                _oCmmdGenerico.CommandText = CommandSql.ObdaLinTrans

                With _oCmmdGenerico.Parameters

                    ' The command object is reused for every later query in this block, so its
                    ' parameters are reset here. The two flags select both P and S transfer rows.
                    .Clear()
                    .AddWithValue("@CODLOJA", sLoja)
                    .AddWithValue("@flagtransloja1", "P")
                    .AddWithValue("@flagtransloja2", "S")

                    dtTempP = New DataTable

                    sMsg += "Verificando Transferencia" & vbCrLf

                    If _oAdo.GenericReadSql(dtTempP, _oCmmdGenerico, "Transferencia", Nothing, True) AndAlso dtTempP.Rows.Count > 0 Then

                        For iCont As Integer = 0 To dtTempP.Rows.Count - 1

                            ' Rows flagged "P" count as order transfers and are listed by
                            ' DSC_PEDIDO. Any other flag counts as served and is listed by
                            ' DSC_ATENDIDO. For example, rows P, S, P give iExisteP = 2 and
                            ' iExisteA = 1.
                            If dtTempP.Rows(iCont).Item("FLAG_TRANSLOJA") = "P" Then
                                ' The counters were initialised with Nothing, which is 0 for
                                ' Integer, so the first increment gives 1.
                                iExisteP += 1
                                sMsgP &= "Loja " & dtTempP.Rows(iCont).Item("DSC_PEDIDO") & vbCrLf
                            Else
                                iExisteA += 1
                                sMsgA &= "Loja " & dtTempP.Rows(iCont).Item("DSC_ATENDIDO") & vbCrLf
                            End If

                        Next

                        ' Called with empty text once per successful non-empty read, before any
                        ' count is shown.
                        Notificação("", False, True)

                        If iExisteP > 0 OrElse iExisteA > 0 Then
                            ' Prints a line of 33 dashes only when at least one transfer is
                            ' pending.
                            Mensagem(Publicas.objSTR.PadL("-", 33, "-"c) & vbCrLf, True, False)
                        End If

                        If iExisteP > 0 Then
                            Mensagem("(" & _oData.DToC(Publicas.drEmpresa.Item("DTA_FATURAMENTO")) & " " & _oData.DToHS(Date.Now) & ")Existe " & iExisteP & " Transferência(s) de Pedido Pendente." & vbCrLf & sMsgP & vbCrLf, True, False)
                            Notificação("(" & _oData.DToC(Publicas.drEmpresa.Item("DTA_FATURAMENTO")) & " " & _oData.DToHS(Date.Now) & ")Existe " & iExisteP & " Transferência(s) de Pedido Pendente." & vbCrLf & sMsgP & vbCrLf, True, False)
                            ' Blocks the calling thread so that each notice stays visible. With
                            ' the default of 3000, each pending category adds a 3-second pause.
                            Threading.Thread.Sleep(Convert.ToInt32(sQtdPreco))
                        End If

                        If iExisteA > 0 Then
                            Mensagem("(" & _oData.DToC(Publicas.drEmpresa.Item("DTA_FATURAMENTO")) & " " & _oData.DToHS(Date.Now) & ")Existe " & iExisteA & " Transferência(s) Atendida Pendente." & vbCrLf & sMsgA & vbCrLf, True, False)
                            Notificação("(" & _oData.DToC(Publicas.drEmpresa.Item("DTA_FATURAMENTO")) & " " & _oData.DToHS(Date.Now) & ")Existe " & iExisteA & " Transferência(s) Atendida Pendente." & vbCrLf & sMsgA & vbCrLf, True, False)
                            Threading.Thread.Sleep(Convert.ToInt32(sQtdPreco))
                        End If

                    End If

                    ' Sits outside the read check. If the read failed, both counters are still 0
                    ' and this is skipped.
                    If iExisteP > 0 OrElse iExisteA > 0 Then
                        Notificação("", True, False)
                    End If

                    'Preco
                    sMsg += "Verificando Preco" & vbCrLf

                    ' The SQL text is built from the store code and the price date. The parameters
                    ' added for the transfer query remain attached to the command.
                    _oCmmdGenerico.CommandText = CommandSql.PrecoEst(Publicas.drEmpresa.Item("COD_LOJA"), sDataPrecoEst)

                    dtTemp = New DataTable

                    If _oAdo.GenericReadSql(dtTemp, _oCmmdGenerico, "Dados", Nothing, True) AndAlso dtTemp.Rows.Count > 0 Then
                        ' Column 0 holds the number of price changes. A value of 1 gives the
                        ' singular message and any larger value gives the plural.
                        If dtTemp.Rows(0).Item(0) > 0 Then

                            If dtTemp.Rows(0).Item(0) = 1 Then
                                sMsgAviso &= "Existe " & dtTemp.Rows(0).Item(0).ToString & " Alteração de Preço." & vbCrLf
                            Else
                                sMsgAviso &= "Existem " & dtTemp.Rows(0).Item(0).ToString & " Alterações de Preço." & vbCrLf
                            End If

                            ' The external program runs only when the Leitor setting is "S", an
                            ' executable name is set, and the stored date differs from the newest
                            ' DTA_MAXIMO.
                            If sDirPrecoEst.ToString = "S" Then
                                If Not sExecuteMaior = String.Empty Then
                                    If Not sPrecoEst = _oData.DToST(dtTemp.Rows(0).Item("DTA_MAXIMO"), False) Then
                                        ' Starts the executable from the current directory without
                                        ' waiting for it. Writing the new date back with "W" keeps
                                        ' the next cycle from launching it again for the same
                                        ' price date.
                                        Shell(CurDir() & "\" & sExecuteMaior, AppWinStyle.NormalNoFocus, False, -1)
                                        sPrecoEst = _oData.DToST(dtTemp.Rows(0).Item("DTA_MAXIMO"), False)
                                        ProPublicas.Configuracao(Me, "Terminal", "Data", sPrecoEst, ProPublicas.ConfiguracaoEnum.ObdaLin, String.Empty, sCodLoja, TipoConexao.Online, "W")
                                    End If

                                End If
                            End If

                        End If

                    End If

                    'Data
                    If sDtaAdmissao <> _oData.DToS(Publicas.drEmpresa.Item("DTA_FATURAMENTO")) Then

                        ' Four statements are joined into one batch, so the DataSet receives four
                        ' tables in this order: receivables, payables, birthdays, pending prices.
                        ' The indexes 0–3 below depend on this order. The block runs only when the
                        ' Agenda/Data setting differs from the billing date string.
                        _oCmmdGenerico.CommandText = CommandSql.Vencimento(_oData.DToS(Publicas.drEmpresa.Item("DTA_FATURAMENTO")))
                        _oCmmdGenerico.CommandText += CommandSql.Pagar(Publicas.drEmpresa.Item("COD_LOJA"), _oData.DToS(Publicas.drEmpresa.Item("DTA_FATURAMENTO")))
                        _oCmmdGenerico.CommandText += CommandSql.Aniversario(_oData.DToS(Publicas.drEmpresa.Item("DTA_FATURAMENTO")))
                        _oCmmdGenerico.CommandText += CommandSql.Preco(Publicas.drEmpresa.Item("COD_LOJA"), _oData.DToS(Publicas.drEmpresa.Item("DTA_FATURAMENTO")))

                        sMsg += "Verificando Vencimentos" & vbCrLf

                        dsTemp = New DataSet

                        If _oAdo.GenericReadSql(dsTemp, _oCmmdGenerico, "Dados", Nothing, True) AndAlso dsTemp.Tables.Count > 0 Then

                            ' An alert requires a row, a non-null first column and a value above
                            ' zero. An empty or null result adds nothing.
                            If dsTemp.Tables(0).Rows.Count > 0 AndAlso dsTemp.Tables(0).Rows(0).Item(0) IsNot DBNull.Value AndAlso dsTemp.Tables(0).Rows(0).Item(0) > 0 Then
                                sMsgAviso &= "Existe Conta Vencida a Receber." & vbCrLf
                            End If

                            If dsTemp.Tables(1).Rows.Count > 0 AndAlso dsTemp.Tables(1).Rows(0).Item(0) IsNot DBNull.Value AndAlso dsTemp.Tables(1).Rows(0).Item(0) > 0 Then
                                sMsgAviso &= "Existe Conta Vencida a Pagar." & vbCrLf
                            End If

                            If dsTemp.Tables(2).Rows.Count > 0 AndAlso dsTemp.Tables(2).Rows(0).Item(0) IsNot DBNull.Value AndAlso dsTemp.Tables(2).Rows(0).Item(0) > 0 Then
                                sMsgAviso &= "Existe Cliente Que Faz Aniversário Hoje." & vbCrLf
                            End If

                            If dsTemp.Tables(3).Rows.Count > 0 AndAlso dsTemp.Tables(3).Rows(0).Item(0) IsNot DBNull.Value AndAlso dsTemp.Tables(3).Rows(0).Item(0) > 0 Then
                                ' This text is the last one appended and carries no line break.
                                sMsgAviso &= "ATUALIZAÇÃO DE PREÇO PENDENTE."
                            End If

                        End If

                    End If

                    ' All price and date alerts are shown together in a single notification, and
                    ' only when at least one was collected.
                    If Not sMsgAviso = String.Empty Then
                        Notificação(sMsgAviso, True, True)
                    End If

                End With

            Else
                Mensagem("(" & _oData.DToC(Publicas.drEmpresa.Item("DTA_FATURAMENTO")) & " " & _oData.DToHS(Date.Now) & ")Não Foi Possível Conectar Ao Banco De Dados." & vbCrLf, True, False)
            End If

            'Tempo para notificação
            sMsgD = "120"
            ' The default of 120 seconds is passed to the Timer/Transferencia setting and kept if
            ' the stored value is not numeric.
            ProPublicas.Configuracao(Me, "Timer", "Transferencia", sMsgD, ProPublicas.ConfiguracaoEnum.ObdaLin, String.Empty, sCodLoja, TipoConexao.Online, "RW")
            If Publicas.objAUX.TestNumero(sMsgD) Then
                ' The string converts implicitly for AddSeconds. For example, "90" shows a finish
                ' time 90 seconds ahead and then sleeps 90000 ms.
                Mensagem("Transferência Finalizada. " & _oData.DToHS(Date.Now.AddSeconds(sMsgD)), False, True)
                Threading.Thread.Sleep(Convert.ToInt32(sMsgD) * 1000)
            Else
                Mensagem("Transferência Finalizada. " & _oData.DToHS(Date.Now.AddSeconds(120)), False, True)
                Threading.Thread.Sleep(120 * 1000)
            End If

        Catch ThEX As Threading.ThreadAbortException
            ' A thread abort ends the cycle without any message. The Finally block still runs.
            Exit Sub
        Catch ex As Exception
            Mensagem("Verificar" & vbCrLf & ex.Message, True, False)
        Finally
            ' Disconnects only what this method connected, and skips this when connecting failed
            ' or never happened.
            If bConectado Then
                _oAdo.GenericDisconnect(tConexao)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Opens a connection with a fresh Server, closes it again on success, and returns whether it
    ''' connected. On a thread abort, Exit Function returns the Boolean default, False.
    ''' </summary>
    Private Function VerificaIp() As Boolean

        Dim tConexao As New SqlClient.SqlConnection
        Dim sMsg As New String("")
        Dim Arquivo As String
        Dim server As Server

        Try

            Arquivo = CurDir() & "\Dados.cfg"

            server = New Server

            'True esta Ok False Esta com falha
            Dim bOk As Boolean = VerDadosInicial(Me, server, tConexao, False, False, sMsg, True, False, False, TipoConexao.Online, False)
            If bOk Then _oAdo.GenericDisconnect(tConexao)
            Return bOk

        Catch ThEX As Threading.ThreadAbortException
            Exit Function
        Catch Ex As Exception
            Mensagem("VerificaIp" & vbCrLf & Ex.Message, True, False)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns the master flag from a login dialog. Online, the dialog is set up for module 491 and
    ''' the current store. If only the offline base connects, the dialog runs in caixa mode instead.
    ''' False is returned when bOnlyOnline blocks the fallback or neither base connects.
    ''' </summary>
    Private Function VerificaMaster(ByVal bOnlyOnline As Boolean) As Boolean

        Dim server As Server

        Try

            VerificaMaster = False

            server = New Server

            If Not VerDadosInicial(Me, server, GenericCommand.GenericConnection, False, False, sCodLoja, True, False, False, TipoConexao.Online, False) Then
                MessageBox.Show(Me, "Não Foi Possível Conectar Ao Banco. O Sistema Validara Usuário da Base Local.", "Atenção", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Asterisk)

                If bOnlyOnline Then
                    ' Leaves with VerificaMaster still False, as set above.
                    Exit Function
                End If

                If VerDadosInicial(Me, server, GenericCommand.GenericConnection, False, False, sCodLoja, True, False, False, TipoConexao.Offline, False) Then

                    _oLogin = New FormLogSql()
                    _oLogin._bCaixa = True
                    _oLogin.ShowDialog(Me)

                    Return _oLogin._bMaster

                Else
                    MessageBox.Show(Me, "Não Foi Possível Conectar Na Base Local.", "Atenção", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Asterisk)
                End If


            Else

                _oLogin = New FormLogSql()
                _oLogin._iModulo = 491
                _oLogin._sCodLoja = sCodLoja
                _oLogin.ShowDialog(Me)

                Return _oLogin._bMaster

            End If

        Catch Ex As Exception
            ' Wraps every failure, dialog errors included, with the method name prefixed to the
            ' message.
            Throw New Exception("Erro VerificaMaster" & vbCrLf & Ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Decides whether the user may leave. bDbf reports whether the offline base was used. Online,
    ''' the user must confirm sMsg with Yes and then log in with access, total or master rights, and
    ''' the exit is recorded through Registra_Ocor.
    ''' </summary>
    Private Function VerificaUsuario(ByRef bDbf As Boolean, ByVal sMsg As String) As Boolean

        Dim bConectou As Boolean = False
        Dim server As New Server
        Dim msg As String = New String("")

        Try

            VerificaUsuario = False

            bConectou = VerDadosInicial(Me, server, GenericCommand.GenericConnection, False, False, msg, True, False, False, TipoConexao.Online, False)

            If Not bConectou Then
                MessageBox.Show("Não Foi Possível Conectar Ao Banco. O Sistema Validara Usuário da Base Local.", "Atenção", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Asterisk)

                ' Offline fallback. bConectou now reflects the offline connection, which is what
                ' Finally disconnects.
                bConectou = VerDadosInicial(Me, server, GenericCommand.GenericConnection, False, False, msg, True, False, False, TipoConexao.Offline, False)

                If bConectou Then

                    _oLogin = New FormLogSql()
                    _oLogin._bCaixa = True
                    _oLogin.ShowDialog(Me)

                    bDbf = True
                    ' On the offline path only a master login allows leaving. Any other outcome
                    ' returns False.
                    If _oLogin._bMaster Then
                        Return True
                    End If

                Else
                    MessageBox.Show(Me, "Não Foi Possível Conectar Na Base Local.", "Atenção", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Asterisk)
                End If
                ' The offline path always returns here, so the Yes/No confirmation appears only
                ' when online.
                Exit Function
            End If
            If MessageBox.Show(Me, sMsg, "Atenção", Windows.Forms.MessageBoxButtons.YesNo, Windows.Forms.MessageBoxIcon.Hand, Windows.Forms.MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then

                _oLogin = New FormLogSql
                _oLogin._iModulo = 491
                _oLogin._sCodLoja = sCodLoja
                _oLogin.ShowDialog(Me)

                ' Set only after a Yes answer. On No, bDbf keeps whatever value the caller passed
                ' in.
                bDbf = False

                If _oLogin._bAcesso OrElse _oLogin._bTotal OrElse _oLogin._bMaster Then
                    'Registrando Saida Do Usuario
                    Registra_Ocor("Usuario " & _oLogin.UsuarioTextBox.Text & " Saiu Do ObdaLin.", _oData.DToST(Publicas.drEmpresa.Item("DTA_FATURAMENTO"), False), Trim(Publicas.drEmpresa.Item("COD_LOJA").ToString), "S", "", ProPublicas.sUser, Nothing)

                    VerificaUsuario = True
                ElseIf Not _oLogin._bF9 Then
                    MessageBox.Show(Me, "Usuário Não Tem Permissão Para Sair Do ObdaLin.", "Atenção", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Hand, Windows.Forms.MessageBoxDefaultButton.Button1)
                End If

                _oLogin.Dispose()
            End If
        Catch ThEX As Threading.ThreadAbortException
            ' Rethrown rather than swallowed, unlike in the other methods, so the caller sees the
            ' abort.
            Throw ThEX
        Catch Ex As Exception
            Throw New Exception("Erro VerificaUsuario" & vbCrLf & Ex.Message)
        Finally
            ' Releases the shared GenericConnection for either base whenever a connection was
            ' made, including after an exception.
            If bConectou Then
                _oAdo.GenericDisconnect(GenericCommand.GenericConnection)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Returns True when the command's connection is already not Closed. If reading the state
    ''' throws, it counts as closed. Otherwise a new Server is stored in _strGeral, the command's
    ''' connection is replaced, and VerDadosInicial is asked to connect it with bScript passed
    ''' through.
    ''' </summary>
    Private Function VerOn(ByRef oComando As GenericCommand, Optional ByVal bScript As Boolean = False) As Boolean
        Try

            Try
                VerOn = oComando.Connection.state <> ConnectionState.Closed
            Catch ex As Exception
                VerOn = False
            End Try

            If Not VerOn Then

                _strGeral = New Server

                Dim oCn = New Object

                oComando.Connection = oCn

                VerOn = VerDadosInicial(Me, _strGeral, oComando.Connection, bScript, False, sCodLoja, True, False, False, TipoConexao.Online, False)

            End If

        Catch ThEX As Threading.ThreadAbortException
            Exit Function
        Catch Ex As Exception
            ' Failures other than a thread abort are rethrown with the method name prefixed.
            Throw New Exception("Erro VerOn" & vbCrLf & Ex.Message)
        End Try
    End Function

End Class
