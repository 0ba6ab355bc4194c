' Handles keyboard shortcuts on the main form: each key press is routed by key code, then by the
' exact modifier combination, to dialogs, checks or database setup routines. Ctrl+N, Ctrl+P and
' Ctrl+W share one flow: connect, require a master login through FormLogSql, then run a pair of
' generated scripts on the shared _oComando. For N and P the pair is repeated on a local database
' when ProPublicas.VerBancos is false. Progress is shown through the form-wide _oMsg alert, which
' is closed before each replacement and again in Finally. The M, R and V keys also build a short
' sequence in _sDsv, which is tested when V is pressed.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.Util
Imports Almevik
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports OnDados

Partial Public Class FormEvteVik
    Inherits Form

    ''' <summary>
    ''' Runs on the UI thread, so every script below blocks the form until it returns. Any Exit Sub
    ''' inside the Try still passes through Finally, so on every path the alert is closed and the
    ''' FormOnline instance is disposed.
    ''' </summary>
    Private Sub FormEvteVik_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' A fresh command is built on each key press. Only the local-database branches of Ctrl+N
        ' and Ctrl+P use it; the online runs go through the shared _oComando.
        Dim oComando As New GenericCommand
        ' Created on every key press, even when the key is not Ctrl+Alt+M, and disposed in
        ' Finally.
        Dim oOnline As New FormOnline
        Try
            ' KeyCode holds only the key code, so each Case matches whatever modifiers are held.
            ' Modifiers are checked separately through Control.ModifierKeys.
            Select Case e.KeyCode
                Case Keys.A
                    ' Nothing converts to Keys.None, so this outer test passes when any modifier
                    ' is down, and the inner test then demands Ctrl alone. For example,
                    ' Ctrl+Shift+A opens nothing.
                    If Not Control.ModifierKeys = Nothing Then
                        If Control.ModifierKeys = Keys.Control Then
                            FormArquivo.ShowDialog()
                        End If
                    End If
                Case Keys.C
                    If Not Control.ModifierKeys = Nothing Then
                        If Control.ModifierKeys = Keys.Control Then
                            ' Ctrl+C with no other modifier runs the check; C alone or with Shift
                            ' does nothing here.
                            VerificaIbge()
                        End If
                    End If
                Case Keys.E
                    ' Equality, not a flag test, so Ctrl+Alt+E does not trigger the deliveries
                    ' button.
                    If Control.ModifierKeys = Keys.Alt Then
                        EntregasButton_Click(sender, New EventArgs)
                    End If
                Case Keys.F
                    If Control.ModifierKeys = Keys.Alt Then
                        ' Alt+F is ignored unless ProPublicas._bPaf is set.
                        If ProPublicas._bPaf Then GeraPaf.ClassFuncoes.Executar(Me, "REQUISITOVII| ; ")
                    End If
                Case Keys.F1
                    If Not Control.ModifierKeys = Nothing Then
                        If Control.ModifierKeys = Keys.Control Then
                            ' When no server address is loaded yet, one connection attempt is made
                            ' first. The condition is tested again afterwards, so if that attempt
                            ' leaves sIP empty, no message appears.
                            If _strDados.sIP = Nothing OrElse _strDados.sIP = String.Empty Then Conectar(False, False, False, False, True, False)
                            If Not _strDados.sIP = Nothing AndAlso Not _strDados.sIP = String.Empty Then
                                ' The text combines the loaded server address, database name and
                                ' user name with a fixed version label.
                                Dim infoUsuario As String = " Ip: " & _strDados.sIP & vbNewLine & " BANCO: " & _strDados.sBD & vbNewLine & " Usuário: " & _strDados.sUser & vbNewLine & " Versão: " & "VERSÃO 2.0"
                                MessageBox.Show(Me, infoUsuario, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            End If
                        End If
                    End If
                Case Keys.F5
                    ' There is no modifier check, so F5 with any combination of Ctrl, Alt or Shift
                    ' also runs this.
                    verificacolor()
                Case Keys.I
                    If Control.ModifierKeys = Keys.Control Then Indexar()
                Case Keys.N
                    If Not Control.ModifierKeys = Nothing Then
                        If Control.ModifierKeys = Keys.Control Then
                            ' Nothing further happens unless the connection call returns True. The
                            ' login form then receives GenericCommand.GenericConnection as its
                            ' connection.
                            If Conectar(True, True, False, False, True, True) Then
                                _oLogin = New FormLogSql
                                _oLogin._oConexao = GenericCommand.GenericConnection
                                _oLogin.ShowDialog(Me)
                                ' When the login form sets _bF9, the whole handler ends here, and
                                ' Finally still runs.
                                If _oLogin._bF9 Then Exit Sub
                                ' Only a master login proceeds; any other login gets the
                                ' not-authorized message below.
                                If _oLogin._bMaster Then
                                    _oComando.Connection = GenericCommand.GenericConnection
                                    ' The script pair is generated with the last argument False
                                    ' and then True. The error titles call the first run the View
                                    ' step and the second the User step.
                                    _oComando.CommandText = Script.NAPP(_strDados.sBD, "IntegracaoNapp", "IntegracaoNapp", False)
                                    ' Any previous alert is closed before a new one is created, so
                                    ' at most one stays open. Refresh paints the label before the
                                    ' blocking call below.
                                    FechaShow(_oMsg)
                                    _oMsg = New FrmShowAlert
                                    _oMsg.lblMSG.Text = "Verificando Banco."
                                    _oMsg.Show(Me)
                                    _oMsg.Refresh()
                                    ' Each run has its own Try, so a failing first script is
                                    ' reported and the second script still runs.
                                    Try
                                        _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                                    Catch ex As Exception
                                        MessageBox.Show(Me, ex.Message, "Erro View Napp Online", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End Try
                                    _oComando.CommandText = Script.NAPP(_strDados.sBD, "IntegracaoNapp", "IntegracaoNapp", True)
                                    FechaShow(_oMsg)
                                    _oMsg = New FrmShowAlert
                                    _oMsg.lblMSG.Text = "Verificando Banco."
                                    _oMsg.Show(Me)
                                    _oMsg.Refresh()
                                    Try
                                        _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                                    Catch ex As Exception
                                        MessageBox.Show(Me, ex.Message, "Erro User Napp Online", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End Try
                                    ' When VerBancos is false, the same pair is applied again to
                                    ' the connection set up by VerDadosInicial with
                                    ' TipoConexao.Local.
                                    If Not ProPublicas.VerBancos Then
                                        ' _strDados is replaced before the call, so sBD below is
                                        ' read from the new Server instance rather than the online
                                        ' one. The form-wide server data stays replaced after this
                                        ' branch.
                                        _strDados = New Server
                                        If ProPublicas.VerDadosInicial(Me, _strDados, oComando.Connection, False, False, ProPublicas.sCodLoja, True, True, True, TipoConexao.Local, True) Then
                                            FechaShow(_oMsg)
                                            _oMsg = New FrmShowAlert
                                            _oMsg.lblMSG.Text = "Verificando Banco."
                                            _oMsg.Show(Me)
                                            _oMsg.Refresh()
                                            ' From here on the method-local oComando is used, and
                                            ' _oComando keeps the online connection.
                                            oComando.CommandText = Script.NAPP(_strDados.sBD, "IntegracaoNapp", "IntegracaoNapp", False)
                                            Try
                                                _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True)
                                            Catch ex As Exception
                                                MessageBox.Show(Me, ex.Message, "Erro View Napp Local", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End Try
                                            FechaShow(_oMsg)
                                            _oMsg = New FrmShowAlert
                                            _oMsg.lblMSG.Text = "Verificando Banco."
                                            _oMsg.Show(Me)
                                            _oMsg.Refresh()
                                            oComando.CommandText = Script.NAPP(_strDados.sBD, "IntegracaoNapp", "IntegracaoNapp", True)
                                            Try
                                                _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True)
                                            Catch ex As Exception
                                                MessageBox.Show(Me, ex.Message, "Erro User Napp Local", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End Try
                                        End If
                                    End If
                                    ' Closes the last alert. If VerDadosInicial returned False,
                                    ' this is the alert from the online User step.
                                    FechaShow(_oMsg)
                                Else
                                    MessageBox.Show(Me, "Usuário Não Autorizado", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            End If
                        End If
                    End If

                Case Keys.M
                    ' Ctrl+Alt+M opens the online dialog. M in any other modifier state, including
                    ' none, is recorded in _sDsv instead.
                    If Control.ModifierKeys = (Keys.Control Or Keys.Alt) Then
                        oOnline.ShowDialog(Me)
                    Else
                        _sDsv &= "M"
                    End If
                Case Keys.P
                    If Not Control.ModifierKeys = Nothing Then
                        If Control.ModifierKeys = Keys.Control Then
                            ' Same gate and sequence as Ctrl+N, with the pair built from
                            ' Script.PGFARMA, including the local repeat when VerBancos is false.
                            If Conectar(True, True, False, False, True, True) Then
                                _oLogin = New FormLogSql
                                _oLogin._oConexao = GenericCommand.GenericConnection
                                _oLogin.ShowDialog(Me)
                                If _oLogin._bF9 Then Exit Sub
                                If _oLogin._bMaster Then
                                    _oComando.Connection = GenericCommand.GenericConnection
                                    _oComando.CommandText = Script.PGFARMA(_strDados.sBD, "PgFarma", "PgFarma", False)
                                    FechaShow(_oMsg)
                                    _oMsg = New FrmShowAlert
                                    _oMsg.lblMSG.Text = "Verificando Banco."
                                    _oMsg.Show(Me)
                                    _oMsg.Refresh()
                                    Try
                                        _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                                    Catch ex As Exception
                                        MessageBox.Show(Me, ex.Message, "Erro View PgFarma Online", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End Try
                                    _oComando.CommandText = Script.PGFARMA(_strDados.sBD, "PgFarma", "PgFarma", True)
                                    FechaShow(_oMsg)
                                    _oMsg = New FrmShowAlert
                                    _oMsg.lblMSG.Text = "Verificando Banco."
                                    _oMsg.Show(Me)
                                    _oMsg.Refresh()
                                    Try
                                        _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                                    Catch ex As Exception
                                        MessageBox.Show(Me, ex.Message, "Erro User PgFarma Online", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End Try
                                    If Not ProPublicas.VerBancos Then
                                        _strDados = New Server
                                        ' As in Ctrl+N, the local runs happen only when
                                        ' VerDadosInicial succeeds; otherwise the online results
                                        ' stand alone.
                                        If ProPublicas.VerDadosInicial(Me, _strDados, oComando.Connection, False, False, ProPublicas.sCodLoja, True, True, True, TipoConexao.Local, True) Then
                                            FechaShow(_oMsg)
                                            _oMsg = New FrmShowAlert
                                            _oMsg.lblMSG.Text = "Verificando Banco."
                                            _oMsg.Show(Me)
                                            _oMsg.Refresh()
                                            oComando.CommandText = Script.PGFARMA(_strDados.sBD, "PgFarma", "PgFarma", False)
                                            Try
                                                _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True)
                                            Catch ex As Exception
                                                MessageBox.Show(Me, ex.Message, "Erro View PgFarma Local", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End Try
                                            FechaShow(_oMsg)
                                            _oMsg = New FrmShowAlert
                                            _oMsg.lblMSG.Text = "Verificando Banco."
                                            _oMsg.Show(Me)
                                            _oMsg.Refresh()
                                            oComando.CommandText = Script.PGFARMA(_strDados.sBD, "PgFarma", "PgFarma", True)
                                            Try
                                                _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True)
                                            Catch ex As Exception
                                                MessageBox.Show(Me, ex.Message, "Erro User PGFARMA Local", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End Try
                                        End If
                                    End If
                                    FechaShow(_oMsg)
                                Else
                                    MessageBox.Show(Me, "Usuário Não Autorizado", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            End If
                        End If
                    End If
                Case Keys.R
                    ' R is appended whatever modifiers are held and is never tested on its own.
                    _sDsv &= "R"
                Case Keys.S
                    ' Ctrl+S only; the form's _bBloqueado flag is handed to the password check.
                    If Control.ModifierKeys = Keys.Control Then Almevik.ProPublicas.VerificaSenha(Me, _bBloqueado)
                Case Keys.V
                    _sDsv &= "V"
                    ' The double negation means: when Alt alone is held and the buffer is exactly
                    ' "MRV", keep the buffer and leave. For example, M, R, Alt+V gives "MRV" with
                    ' Alt and keeps it. Plain V after M, R clears it, and M, M, R, Alt+V gives
                    ' "MMRV" and clears it.
                    If Not (Not Control.ModifierKeys = Keys.Alt OrElse Not _sDsv = "MRV") Then Exit Sub
                    ' Any other V press empties the buffer, so a failed sequence must be started
                    ' again from M.
                    _sDsv = String.Empty
                Case Keys.W
                    If Not Control.ModifierKeys = Nothing Then
                        If Control.ModifierKeys = Keys.Control Then
                            ' Ctrl+W uses the same login gate as Ctrl+N, but it runs
                            ' Script.WebDecisor only on the online connection, with no local
                            ' repeat even when VerBancos is false.
                            If Conectar(True, True, False, False, True, True) Then
                                _oLogin = New FormLogSql
                                _oLogin._oConexao = GenericCommand.GenericConnection
                                _oLogin.ShowDialog(Me)
                                If _oLogin._bF9 Then Exit Sub
                                If _oLogin._bMaster Then
                                    _oComando.Connection = GenericCommand.GenericConnection
                                    _oComando.CommandText = Script.WebDecisor(_strDados.sBD, "webdecisor", "webdecisor", False)
                                    FechaShow(_oMsg)
                                    _oMsg = New FrmShowAlert
                                    _oMsg.lblMSG.Text = "Verificando Banco."
                                    _oMsg.Show(Me)
                                    _oMsg.Refresh()
                                    Try
                                        _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                                    Catch ex As Exception
                                        ' Errors here use the Information icon, unlike the Error
                                        ' icon used by the other shortcuts.
                                        MessageBox.Show(Me, ex.Message, "Erro View WebDecisor ", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End Try
                                    FechaShow(_oMsg)
                                    _oMsg = New FrmShowAlert
                                    _oMsg.lblMSG.Text = "Verificando Banco."
                                    _oMsg.Show(Me)
                                    _oMsg.Refresh()
                                    ' Unlike the N and P flows, the command text is set after the
                                    ' new alert is shown. Nothing reads it in between, so the
                                    ' order has no effect.
                                    _oComando.CommandText = Script.WebDecisor(_strDados.sBD, "webdecisor", "webdecisor", True)
                                    Try
                                        _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                                    Catch ex As Exception
                                        MessageBox.Show(Me, ex.Message, "Erro User WebDecisor ", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End Try
                                    FechaShow(_oMsg)
                                Else
                                    MessageBox.Show(Me, "Usuário Não Autorizado", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            End If
                        End If
                    End If

            End Select
        Catch ex As Exception
            ' Anything the per-script handlers do not catch ends up here, such as an exception
            ' from Conectar, the login dialog or VerDadosInicial. The rest of that shortcut is
            ' then skipped, and the box is shown without an owner window.
            MessageBox.Show(ex.Message, "Erro FormEvteVik_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Closes whatever alert is still open, even after an exception or an early Exit Sub.
            FechaShow(_oMsg)
            oOnline.Dispose()
        End Try

    End Sub
End Class
