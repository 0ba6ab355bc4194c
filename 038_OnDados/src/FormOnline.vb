' A WinForms dialog that edits the connection settings for two SQL Server databases, the "Online"
' and "IXROVEL" sections, plus a store contract, all kept in Dados.cfg in the current directory.
' Load reads the stored values into _strOnline and _strLocal without touching them. Shown then
' passes each value through objAUX.Cript and fills the boxes. F12 runs the boxes back through
' Cript and QuotedStr, writes each key or deletes it, and checks the contract against TB_EMPRESAS
' when the contract, multiloja or time text has changed. The two test buttons only try
' SqlConnections from the boxes and save nothing. Closing is gated by _bF9, which only sair sets.
Imports System.Data.SqlClient
Imports Almevik.ProPublicas
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Conexao.ADOSeven
Imports Lojas

Public Class FormOnline
    ''' <summary>
    ''' Close gate checked by FormClosing. It stays False until sair sets it, and every close
    ''' request is cancelled while it is False, so the form closes only through sair.
    ''' </summary>
    Private _bF9 As Boolean = False
    ''' <summary>
    ''' _sOnline holds the config path set in Load and in F12. _sInicial is the LerDados snapshot
    ''' taken at the end of Load. _sContrato keeps the contract read at Load, so F12 can restore it
    ''' when the user declines to register an unknown one.
    ''' </summary>
    Dim _sInicial, _sOnline, _sContrato As New String(String.Empty)
    ''' <summary>
    ''' Working copies of the two sections: _strOnline goes with the Online section and the online
    ''' tab, _strLocal with IXROVEL and the off tab. Their strings hold stored text between Load and
    ''' Shown, Cript output after Shown, and Cript-then-QuotedStr text while F12 writes.
    ''' </summary>
    Private _strOnline, _strLocal As Banco
    ''' <summary>
    ''' Alert reused for the "Aguarde" messages; each test creates a fresh instance before showing
    ''' it, because an earlier one has already gone through FechaShow.
    ''' </summary>
    Private _oMsg As FrmShowAlert = New FrmShowAlert
    ''' <summary>
    ''' Result flag set by F12: True when the LerDados text (contract, multiloja, time) differs from
    ''' the snapshot taken at Load.
    ''' </summary>
    Public _bMudou As Boolean = False
    ''' <summary>
    ''' Tests the online-tab credentials by opening a SqlConnection. When both master boxes are
    ''' filled, it then opens a second connection as the master user. Only the boxes are used;
    ''' nothing is written to the config.
    ''' </summary>
    Private Sub ConexaoButton_Click(sender As Object, e As EventArgs) Handles ConexaoButton.Click
        Dim oCon As SqlConnection = New SqlConnection
        Dim sTexto As String = New String(String.Empty)
        Dim sOnline As String = New String(String.Empty)
        Try
            ' A blank IP, user, password or database ends the test silently, before any alert is
            ' shown.
            If Trim(IpTextBox.Text) = String.Empty OrElse Trim(UsuarioTextBox.Text) = String.Empty OrElse Trim(SenhaTextBox.Text) = String.Empty OrElse Trim(BancoTextBox.Text) = String.Empty Then Return

            ' PING/Verifica in online.ini decides whether a reachability check runs before Open;
            ' ToUpper makes "s" and "S" equivalent.
            objINI.VarIni("PING", "Verifica", sOnline, CurDir() & "\online.ini", "RW")
            sOnline = sOnline.ToUpper
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde"
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()
            ' Data Source takes the trimmed IP box as typed; the port box is not part of this
            ' string.
            oCon.ConnectionString = "Data Source=" & Trim(IpTextBox.Text) & ";" & "User Id=" & Trim(UsuarioTextBox.Text) & ";" & "Password=" & Trim(SenhaTextBox.Text) & ";" & "Initial Catalog=" & Trim(BancoTextBox.Text) & ";"
            If sOnline = "S" Then
                ' With the check on, Open is skipped when IsConnectedToInternet returns False. The
                ' connection stays Closed, so the failure message below runs with whatever text
                ' the check placed in sTexto appended.
                If IsConnectedToInternet(Trim(IpTextBox.Text), True, sTexto) Then
                    oCon.Open()
                End If
            Else
                oCon.Open()
            End If
            FechaShow(_oMsg)

            ' SqlConnection.Open either opens or throws, so a server or login error lands in the
            ' Catch and is shown as ex.Message instead of the failure text.
            If oCon.State = ConnectionState.Open Then
                MessageBox.Show(Me, "Conectado Com Sucesso.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                oCon.Close()
                ' The first connection is closed and disposed before the master test, which builds
                ' a new connection from the master user and password boxes against the same IP and
                ' database.
                oCon.Dispose()

                ' The master test runs only when both master boxes are non-blank; filling just one
                ' of them skips it with no message.
                If Trim(SenhaMasterTextBox.Text) <> String.Empty AndAlso Trim(UsuarioMasterTextBox.Text) <> String.Empty Then

                    _oMsg = New FrmShowAlert
                    _oMsg.lblMSG.Text = "Aguarde Verificando Usuário Master."
                    _oMsg.Show(Me)
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()

                    oCon = New SqlConnection
                    oCon.ConnectionString = "Data Source=" & Trim(IpTextBox.Text) & ";" & "User Id=" & Trim(UsuarioMasterTextBox.Text) & ";" & "Password=" & Trim(SenhaMasterTextBox.Text) & ";" & "Initial Catalog=" & Trim(BancoTextBox.Text) & ";"
                    ' No reachability check here: the first test already reached this server.
                    oCon.Open()
                    FechaShow(_oMsg)
                    If oCon.State = ConnectionState.Open Then
                        MessageBox.Show(Me, "Usuário Master Conectado Com Sucesso.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show(Me, "Usuário Master Não Foi Possivel Conectar Ao Banco.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Else
                MessageBox.Show(Me, "Não Foi Possivel Conectar Ao Banco." & sTexto, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ConexaoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' ConnectionState.Closed is 0, so this Boolean test closes the connection in any other
            ' state. The alert goes through FechaShow again so it is handled even when an
            ' exception skipped the earlier call.
            If oCon.State Then oCon.Close()
            FechaShow(_oMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Closes without saving anything: sair opens the close gate, and edits in the boxes are
    ''' discarded.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            sair()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Saves both sections and the contract. Then, if the contract, multiloja or time text changed
    ''' since Load, it confirms the contract exists in TB_EMPRESAS and offers to register it before
    ''' closing.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim sPasta As String = New String(String.Empty)
        Dim sPath As Conexao.Util.Server = Nothing
        Dim oCmd As Conexao.GenericCommand = New Conexao.GenericCommand
        Dim oTable As DataTable = New DataTable
        Dim oDados As GenericSql = New GenericSql
        Dim bAlert As Boolean = True
        Dim frmLojas As FormLojas = New FormLojas
        Try
            ' Same file Load reads, in the current directory, so the next Load sees what is
            ' written here.
            _sOnline = CurDir() & "\Dados.cfg"
            With _strOnline
                .sIp = Trim(IpTextBox.Text)
                .sPorta = Trim(PortaTextBox.Text)
                .sBanco = Trim(BancoTextBox.Text)
                .sUsuario = Trim(UsuarioTextBox.Text)
                .sSenha = Trim(SenhaTextBox.Text)
                .sSenhaMaster = Trim(SenhaMasterTextBox.Text)
                .sUserMaster = Trim(UsuarioMasterTextBox.Text)
                ' Integer.TryParse leaves 0 for blank or non-numeric text, and 0 is replaced by 30
                ' before writing.
                Integer.TryParse(Trim(TimeTextBox.Text), .iTimer)
                Integer.TryParse(Trim(TimeConexaoTextBox.Text), .iTimerConexao)
                ' Each non-empty value goes through objAUX.Cript with "X", the same call Shown
                ' applies after reading, and then through objSTR.QuotedStr. Empty values skip
                ' both, so they stay empty and trigger the key deletion below.
                If .sIp <> String.Empty Then .sIp = objAUX.Cript(.sIp, "X")
                If .sBanco <> String.Empty Then .sBanco = objAUX.Cript(.sBanco, "X")
                If .sPorta <> String.Empty Then .sPorta = objAUX.Cript(.sPorta, "X")
                If .sUsuario <> String.Empty Then .sUsuario = objAUX.Cript(.sUsuario, "X")
                If .sSenha <> String.Empty Then .sSenha = objAUX.Cript(.sSenha, "X")
                If .sUserMaster <> String.Empty Then .sUserMaster = objAUX.Cript(.sUserMaster, "X")
                If .sSenhaMaster <> String.Empty Then .sSenhaMaster = objAUX.Cript(.sSenhaMaster, "X")
                '******************
                If .sIp <> String.Empty Then .sIp = objSTR.QuotedStr(.sIp, False)
                If .sPorta <> String.Empty Then .sPorta = objSTR.QuotedStr(.sPorta, False)
                If .sBanco <> String.Empty Then .sBanco = objSTR.QuotedStr(.sBanco, False)
                If .sUsuario <> String.Empty Then .sUsuario = objSTR.QuotedStr(.sUsuario, False)
                If .sSenha <> String.Empty Then .sSenha = objSTR.QuotedStr(.sSenha, False)
                If .sUserMaster <> String.Empty Then .sUserMaster = objSTR.QuotedStr(.sUserMaster, False)
                If .sSenhaMaster <> String.Empty Then .sSenhaMaster = objSTR.QuotedStr(.sSenhaMaster, False)


                ' Non-empty values are written and empty ones delete their key, so clearing a box
                ' removes the setting instead of storing an empty entry.
                If .sIp <> String.Empty Then objINI.VarIni("Online", "IP", .sIp, _sOnline, "W") Else objINI.oldDelChave("Online", "IP", _sOnline)
                If .sPorta <> String.Empty Then objINI.VarIni("Online", "Porta", .sPorta, _sOnline, "W") Else objINI.oldDelChave("Online", "Porta", _sOnline)
                If .sSenha <> String.Empty Then objINI.VarIni("Online", "Senha", .sSenha, _sOnline, "W") Else objINI.oldDelChave("Online", "Senha", _sOnline)
                If .sUsuario <> String.Empty Then objINI.VarIni("Online", "User", .sUsuario, _sOnline, "W") Else objINI.oldDelChave("Online", "User", _sOnline)
                If .sBanco <> String.Empty Then objINI.VarIni("Online", "Banco", .sBanco, _sOnline, "W") Else objINI.oldDelChave("Online", "Banco", _sOnline)
                If .sUserMaster <> String.Empty Then objINI.VarIni("Online", "UserMaster", .sUserMaster, _sOnline, "W") Else objINI.oldDelChave("Online", "UserMaster", _sOnline)
                ' SenhaMaster's write depends on UserMaster, not on SenhaMaster. With a master
                ' user the password key is written even when empty; without one it is deleted.
                If .sUserMaster <> String.Empty Then objINI.VarIni("Online", "SenhaMaster", .sSenhaMaster, _sOnline, "W") Else objINI.oldDelChave("Online", "SenhaMaster", _sOnline)
                ' Example: time box "abc" or blank parses to 0 and is stored as 30, while "45" is
                ' stored as 45.
                If .iTimer = 0 Then .iTimer = 30
                objINI.VarIni("Online", "Time-Out", .iTimer, _sOnline, "W")
                If .iTimerConexao = 0 Then .iTimerConexao = 30
                objINI.VarIni("Online", "TimeConexao", .iTimerConexao, _sOnline, "W")

            End With

            ' IXROVEL repeats the same steps from the off-tab boxes. Its two timers come from the
            ' same TimeTextBox and TimeConexaoTextBox as the online section, so both sections
            ' receive equal timeouts.
            With _strLocal
                .sIp = Trim(IpOffTextBox.Text)
                .sPorta = Trim(PortaoffTextBox.Text)
                .sBanco = Trim(BancooffTextBox.Text)
                .sUsuario = Trim(UsuariooffTextBox.Text)
                .sSenha = Trim(SenhaoffTextBox.Text)
                .sSenhaMaster = Trim(PwdMasteroffTextBox.Text)
                .sUserMaster = Trim(UsermasteroffTextBox.Text)
                Integer.TryParse(Trim(TimeTextBox.Text), .iTimer)
                Integer.TryParse(Trim(TimeConexaoTextBox.Text), .iTimerConexao)
                If .sIp <> String.Empty Then .sIp = objAUX.Cript(.sIp, "X")
                If .sBanco <> String.Empty Then .sBanco = objAUX.Cript(.sBanco, "X")
                If .sPorta <> String.Empty Then .sPorta = objAUX.Cript(.sPorta, "X")
                If .sUsuario <> String.Empty Then .sUsuario = objAUX.Cript(.sUsuario, "X")
                If .sSenha <> String.Empty Then .sSenha = objAUX.Cript(.sSenha, "X")
                If .sUserMaster <> String.Empty Then .sUserMaster = objAUX.Cript(.sUserMaster, "X")
                If .sSenhaMaster <> String.Empty Then .sSenhaMaster = objAUX.Cript(.sSenhaMaster, "X")
                '******************
                If .sIp <> String.Empty Then .sIp = objSTR.QuotedStr(.sIp, False)
                If .sPorta <> String.Empty Then .sPorta = objSTR.QuotedStr(.sPorta, False)
                If .sBanco <> String.Empty Then .sBanco = objSTR.QuotedStr(.sBanco, False)
                If .sUsuario <> String.Empty Then .sUsuario = objSTR.QuotedStr(.sUsuario, False)
                If .sSenha <> String.Empty Then .sSenha = objSTR.QuotedStr(.sSenha, False)
                If .sUserMaster <> String.Empty Then .sUserMaster = objSTR.QuotedStr(.sUserMaster, False)
                If .sSenhaMaster <> String.Empty Then .sSenhaMaster = objSTR.QuotedStr(.sSenhaMaster, False)


                If .sIp <> String.Empty Then objINI.VarIni("IXROVEL", "IP", .sIp, _sOnline, "W") Else objINI.oldDelChave("IXROVEL", "IP", _sOnline)
                If .sPorta <> String.Empty Then objINI.VarIni("IXROVEL", "Porta", .sPorta, _sOnline, "W") Else objINI.oldDelChave("IXROVEL", "Porta", _sOnline)
                If .sSenha <> String.Empty Then objINI.VarIni("IXROVEL", "Senha", .sSenha, _sOnline, "W") Else objINI.oldDelChave("IXROVEL", "Senha", _sOnline)
                If .sUsuario <> String.Empty Then objINI.VarIni("IXROVEL", "User", .sUsuario, _sOnline, "W") Else objINI.oldDelChave("IXROVEL", "User", _sOnline)
                If .sBanco <> String.Empty Then objINI.VarIni("IXROVEL", "Banco", .sBanco, _sOnline, "W") Else objINI.oldDelChave("IXROVEL", "Banco", _sOnline)
                If .sUserMaster <> String.Empty Then objINI.VarIni("IXROVEL", "UserMaster", .sUserMaster, _sOnline, "W") Else objINI.oldDelChave("IXROVEL", "UserMaster", _sOnline)
                If .sUserMaster <> String.Empty Then objINI.VarIni("IXROVEL", "SenhaMaster", .sSenhaMaster, _sOnline, "W") Else objINI.oldDelChave("IXROVEL", "SenhaMaster", _sOnline)
                If .iTimer = 0 Then .iTimer = 30
                objINI.VarIni("IXROVEL", "Time-Out", .iTimer, _sOnline, "W")
                If .iTimerConexao = 0 Then .iTimerConexao = 30
                objINI.VarIni("IXROVEL", "TimeConexao", .iTimerConexao, _sOnline, "W")
            End With

            ' The contract is written as plain trimmed text, without Cript or quoting. Multiloja
            ' is always written as "S" or "N", never deleted.
            If Trim(ContratoTextBox.Text) <> String.Empty Then objINI.VarIni("Contrato", "Loja", Trim(ContratoTextBox.Text), _sOnline, "W") Else objINI.oldDelChave("Contrato", "Loja", _sOnline)
            If MultilojaCheckBox.Checked = True Then objINI.VarIni("Contrato", "Multiloja", "S", _sOnline, "W") Else objINI.VarIni("Contrato", "Multiloja", "N", _sOnline, "W")


            ' The comparison uses only the contract, multiloja and time text. Changing IPs, users
            ' or passwords alone does not trigger the contract check.
            LerDados(sPasta)
            _bMudou = _sInicial <> sPasta
            Try
                If _bMudou Then
                    If ContratoTextBox.Text.Trim() <> String.Empty Then
                        ' The lookup runs only when VerDadosInicial returns True; otherwise the
                        ' check is skipped and the form closes after saving.
                        If Almevik.ProPublicas.VerDadosInicial(Me, sPath, Conexao.GenericCommand.GenericConnection, False, False, Almevik.ProPublicas.sCodLoja, False, True, False, Auxiliar.TipoConexao.Online, False) Then
                            oCmd.Connection = Conexao.GenericCommand.GenericConnection
                            ' Single quotes in the contract are doubled so the value stays inside
                            ' the SQL string literal.
                            oCmd.CommandText = " SELECT * FROM TB_EMPRESAS WHERE COD_LOJA = '" & Replace(ContratoTextBox.Text.Trim(), "'", "''") & "'"
                            ' Repeats the query after each registration attempt. It ends when a
                            ' row is found, when registration is cancelled, or when the user
                            ' declines and the method exits.
                            While bAlert
                                If oDados.GenericReadSql(oTable, oCmd, "Loja", Nothing, True) AndAlso oTable.Rows.Count > 0 Then
                                    bAlert = False
                                Else
                                    If MessageBox.Show(Me, "Contrato Configurado Não Existe No Banco de Dados! Cadastra?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                                        frmLojas.CodigoTextBox.Text = ContratoTextBox.Text
                                        frmLojas._bCadastra = True
                                        frmLojas.ShowDialog(Me)
                                        ' If FormLojas leaves _bCadastra False, the registration
                                        ' counts as cancelled: the contract key and box are
                                        ' cleared and the form then closes. If it stays True, the
                                        ' loop queries again.
                                        If Not frmLojas._bCadastra Then
                                            objINI.oldDelChave("Contrato", "Loja", _sOnline)
                                            ContratoTextBox.Text = String.Empty
                                            bAlert = False
                                        End If
                                    Else
                                        ' Declining registration restores the contract read at
                                        ' Load and writes it back. It moves focus to the contract
                                        ' tab and exits before sair, so the form stays open for
                                        ' correction.
                                        ContratoTextBox.Text = _sContrato
                                        objINI.VarIni("Contrato", "Loja", Trim(ContratoTextBox.Text), _sOnline, "W")
                                        TabControl1.SelectedTab = TabPage3
                                        TabPage3.Capture = True
                                        ContratoTextBox.SelectAll()
                                        ContratoTextBox.Select()
                                        bAlert = False
                                        Exit Sub
                                    End If
                                End If
                            End While
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Errors during the contract check are reported, but the settings are already
                ' saved and the close below still happens.
                MessageBox.Show(Me, "Não Foi Possível Verificar Contrato No Banco de Dados:" & vbNewLine & ex.Message, "Atenção", MessageBoxButtons.OK)
            End Try
            sair()
        Catch ex As Exception
            ' A failure while saving lands here, before sair, so the form stays open.
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub MultilojaCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles MultilojaCheckBox.CheckedChanged
        Try
            ' Red text flags multiloja as on; the value itself is saved only by F12.
            If MultilojaCheckBox.Checked = True Then
                MultilojaCheckBox.ForeColor = Color.Red
            Else
                MultilojaCheckBox.ForeColor = Color.Black
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MultilojaCheckBox_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Same test as the online button, built from the off-tab boxes, with the same PING switch,
    ''' master-user second step and cleanup.
    ''' </summary>
    Private Sub TesteoffButton_Click(sender As Object, e As EventArgs) Handles TesteoffButton.Click
        Dim oCon As SqlConnection = New SqlConnection
        Dim sTexto As String = New String(String.Empty)
        Dim sOnline As String = New String(String.Empty)
        Try
            ' A blank IP, user, password or database ends the test silently.
            If Trim(IpOffTextBox.Text) = String.Empty OrElse Trim(UsuariooffTextBox.Text) = String.Empty OrElse Trim(SenhaoffTextBox.Text) = String.Empty OrElse Trim(BancooffTextBox.Text) = String.Empty Then Return

            objINI.VarIni("PING", "Verifica", sOnline, CurDir() & "\online.ini", "RW")
            sOnline = sOnline.ToUpper
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde"
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()
            oCon.ConnectionString = "Data Source=" & Trim(IpOffTextBox.Text) & ";" & "User Id=" & Trim(UsuariooffTextBox.Text) & ";" & "Password=" & Trim(SenhaoffTextBox.Text) & ";" & "Initial Catalog=" & Trim(BancooffTextBox.Text) & ";"
            If sOnline = "S" Then
                ' With the check on, a False result skips Open, and the failure message appends
                ' sTexto.
                If IsConnectedToInternet(Trim(IpOffTextBox.Text), True, sTexto) Then
                    oCon.Open()
                End If
            Else
                oCon.Open()
            End If
            FechaShow(_oMsg)

            If oCon.State = ConnectionState.Open Then
                MessageBox.Show(Me, "Conectado Com Sucesso.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                oCon.Close()
                ' The first connection is released before the master connection is built from the
                ' off-tab master boxes.
                oCon.Dispose()

                If Trim(PwdMasteroffTextBox.Text) <> String.Empty AndAlso Trim(UsermasteroffTextBox.Text) <> String.Empty Then

                    _oMsg = New FrmShowAlert
                    _oMsg.lblMSG.Text = "Aguarde Verificando Usuário Master."
                    _oMsg.Show(Me)
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()

                    oCon = New SqlConnection
                    oCon.ConnectionString = "Data Source=" & Trim(IpOffTextBox.Text) & ";" & "User Id=" & Trim(UsermasteroffTextBox.Text) & ";" & "Password=" & Trim(PwdMasteroffTextBox.Text) & ";" & "Initial Catalog=" & Trim(BancooffTextBox.Text) & ";"
                    oCon.Open()
                    FechaShow(_oMsg)
                    If oCon.State = ConnectionState.Open Then
                        MessageBox.Show(Me, "Usuário Master Conectado Com Sucesso.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show(Me, "Usuário Master Não Foi Possivel Conectar Ao Banco.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Else
                MessageBox.Show(Me, "Não Foi Possivel Conectar Ao Banco." & sTexto, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TesteoffButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Closed is 0, so any other state closes the connection; the alert is passed to
            ' FechaShow even on the exception path.
            If oCon.State Then oCon.Close()
            FechaShow(_oMsg)
        End Try
    End Sub
    Private Sub FormCliente_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Every close request, including the title-bar button, is cancelled until sair has set
            ' _bF9.
            If Not _bF9 Then e.Cancel = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormClosing", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the comparison text used by Load and F12 to detect changes. Any exception is
    ''' swallowed, leaving sDados unchanged.
    ''' </summary>
    Private Sub LerDados(ByRef sDados As String)
        Try
            ' Checked converts to "True" or "False". Example: contract "12", multiloja checked,
            ' time "30" gives "12True30".
            sDados = Trim(ContratoTextBox.Text) & MultilojaCheckBox.Checked & Trim(TimeTextBox.Text)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Reads both sections and the contract from dados.cfg into the structures exactly as stored;
    ''' the Cript pass that fills the boxes happens later, in Shown.
    ''' </summary>
    Private Sub FormCliente_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            _sOnline = CurDir() & "\dados.cfg"
            With _strOnline
                .sBanco = String.Empty
                .sIp = String.Empty
                .sPorta = String.Empty
                .sSenha = String.Empty
                .sUsuario = String.Empty
                .sSenhaMaster = String.Empty
                .sUserMaster = String.Empty

                objINI.VarIni("Online", "IP", .sIp, _sOnline, "R")
                objINI.VarIni("Online", "Porta", .sPorta, _sOnline, "R")
                objINI.VarIni("Online", "Senha", .sSenha, _sOnline, "R")
                objINI.VarIni("Online", "User", .sUsuario, _sOnline, "R")
                objINI.VarIni("Online", "Banco", .sBanco, _sOnline, "R")
                objINI.VarIni("Online", "UserMaster", .sUserMaster, _sOnline, "R")
                objINI.VarIni("Online", "SenhaMaster", .sSenhaMaster, _sOnline, "R")
                ' Timers are read for the online section only; Shown turns a zero into 30.
                objINI.VarIni("Online", "Time-Out", .iTimer, _sOnline, "R")
                objINI.VarIni("Online", "TimeConexao", .iTimerConexao, _sOnline, "R")
                ' When IP, user, database and port are all missing, defaults are supplied already
                ' passed through Cript, so Shown's Cript pass handles them the same way as values
                ' read from the file.
                If .sIp = String.Empty AndAlso .sUsuario = String.Empty AndAlso .sBanco = String.Empty AndAlso .sPorta = String.Empty Then
                    .sBanco = objAUX.Cript("TESTE", "X")
                    .sIp = objAUX.Cript("10.0.0.1", "X")
                    .sPorta = objAUX.Cript("1433", "X")
                    .sUsuario = objAUX.Cript("TESTE", "X")
                End If
            End With
            ' Local timers are not read here, and Shown has no boxes for them.
            With _strLocal
                .sBanco = String.Empty
                .sIp = String.Empty
                .sPorta = String.Empty
                .sSenha = String.Empty
                .sUsuario = String.Empty
                .sSenhaMaster = String.Empty
                .sUserMaster = String.Empty
                objINI.VarIni("IXROVEL", "IP", .sIp, _sOnline, "R")
                objINI.VarIni("IXROVEL", "Porta", .sPorta, _sOnline, "R")
                objINI.VarIni("IXROVEL", "Senha", .sSenha, _sOnline, "R")
                objINI.VarIni("IXROVEL", "User", .sUsuario, _sOnline, "R")
                objINI.VarIni("IXROVEL", "Banco", .sBanco, _sOnline, "R")
                objINI.VarIni("IXROVEL", "UserMaster", .sUserMaster, _sOnline, "R")
                objINI.VarIni("IXROVEL", "SenhaMaster", .sSenhaMaster, _sOnline, "R")
            End With
            ' Both contract values are initialised before reading, so a missing key does not leave
            ' stale text from an earlier run.
            _sContrato = String.Empty : Dim sMultiloja As String = "N"
            objINI.VarIni("Contrato", "Loja", _sContrato, _sOnline, "R")
            objINI.VarIni("Contrato", "Multiloja", sMultiloja, _sOnline, "R")

            If _sContrato <> String.Empty Then ContratoTextBox.Text = _sContrato
            ' Any Multiloja value other than "S" or "s" leaves the box unchecked.
            If sMultiloja.ToUpper = "S" Then MultilojaCheckBox.Checked = True Else MultilojaCheckBox.Checked = False

            ' Snapshot for F12's change test. TimeTextBox is only filled in Shown, which runs
            ' after Load, so the time part of this snapshot is the box's text before that.
            LerDados(_sInicial)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCliente_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Runs after Load. Each non-empty stored value goes through objAUX.Cript with "X" once more
    ''' before filling its box, and zero timers are shown as 30.
    ''' </summary>
    Private Sub FormCliente_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            With _strOnline
                If .sIp <> String.Empty Then .sIp = objAUX.Cript(.sIp, "X")
                IpTextBox.Text = .sIp
                If .sBanco <> String.Empty Then .sBanco = objAUX.Cript(.sBanco, "X")
                BancoTextBox.Text = .sBanco
                If .sPorta <> String.Empty Then .sPorta = objAUX.Cript(.sPorta, "X")
                PortaTextBox.Text = .sPorta
                If .sUsuario <> String.Empty Then .sUsuario = objAUX.Cript(.sUsuario, "X")
                UsuarioTextBox.Text = .sUsuario
                If .sSenha <> String.Empty Then .sSenha = objAUX.Cript(.sSenha, "X")
                SenhaTextBox.Text = .sSenha
                If .sUserMaster <> String.Empty Then .sUserMaster = objAUX.Cript(.sUserMaster, "X")
                UsuarioMasterTextBox.Text = .sUserMaster
                If .sSenhaMaster <> String.Empty Then .sSenhaMaster = objAUX.Cript(.sSenhaMaster, "X")
                SenhaMasterTextBox.Text = .sSenhaMaster
                ' A timer that was missing or stored as 0 appears as 30, the same default F12
                ' writes.
                If .iTimer = 0 Then .iTimer = 30
                TimeTextBox.Text = .iTimer
                If .iTimerConexao = 0 Then .iTimerConexao = 30
                TimeConexaoTextBox.Text = .iTimerConexao

            End With
            ' Same pass for the off tab; its timers have no boxes of their own.
            With _strLocal
                If .sIp <> String.Empty Then .sIp = objAUX.Cript(.sIp, "X")
                IpOffTextBox.Text = .sIp
                If .sBanco <> String.Empty Then .sBanco = objAUX.Cript(.sBanco, "X")
                BancooffTextBox.Text = .sBanco
                If .sPorta <> String.Empty Then .sPorta = objAUX.Cript(.sPorta, "X")
                PortaoffTextBox.Text = .sPorta
                If .sUsuario <> String.Empty Then .sUsuario = objAUX.Cript(.sUsuario, "X")
                UsuariooffTextBox.Text = .sUsuario
                If .sSenha <> String.Empty Then .sSenha = objAUX.Cript(.sSenha, "X")
                SenhaoffTextBox.Text = .sSenha
                If .sUserMaster <> String.Empty Then .sUserMaster = objAUX.Cript(.sUserMaster, "X")
                UsermasteroffTextBox.Text = .sUserMaster
                If .sSenhaMaster <> String.Empty Then .sSenhaMaster = objAUX.Cript(.sSenhaMaster, "X")
                PwdMasteroffTextBox.Text = .sSenhaMaster
            End With

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCliente_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Setting _bF9 before Close is required, because FormClosing cancels every close while it is
    ''' False.
    ''' </summary>
    Private Sub sair()
        Try
            _bF9 = True
            Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Enter moves focus through each tab in the order IP, database, user, password, port, master
    ''' user, master password. sender.name is resolved late-bound, and the last box of each tab has
    ''' no case, so Enter stays there.
    ''' </summary>
    Private Sub Campos_KeyDown(sender As Object, e As KeyEventArgs) Handles IpTextBox.KeyDown, BancoTextBox.KeyDown, UsuarioTextBox.KeyDown, SenhaTextBox.KeyDown, UsuarioMasterTextBox.KeyDown, SenhaMasterTextBox.KeyDown, _
    BancooffTextBox.KeyDown, IpOffTextBox.KeyDown, UsuariooffTextBox.KeyDown, SenhaoffTextBox.KeyDown, UsermasteroffTextBox.KeyDown, PwdMasteroffTextBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    Select Case sender.name
                        Case "IpTextBox"
                            BancoTextBox.Select()
                        Case "BancoTextBox"
                            UsuarioTextBox.Select()
                        Case "UsuarioTextBox"
                            SenhaTextBox.Select()
                        Case "SenhaTextBox"
                            PortaTextBox.Select()
                        Case "PortaTextBox"
                            UsuarioMasterTextBox.Select()
                        Case "UsuarioMasterTextBox"
                            SenhaMasterTextBox.Select()
                            '*********************************
                        Case "IpOffTextBox"
                            BancooffTextBox.Select()
                        Case "BancooffTextBox"
                            UsuariooffTextBox.Select()
                        Case "UsuariooffTextBox"
                            SenhaoffTextBox.Select()
                        Case "SenhaoffTextBox"
                            PortaoffTextBox.Select()
                        Case "PortaoffTextBox"
                            UsermasteroffTextBox.Select()
                        Case "UsermasteroffTextBox"
                            PwdMasteroffTextBox.Select()
                    End Select
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro campos_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub FormCliente_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Forwards F9 and F12 to the button handlers with a fresh EventArgs, so the keys
            ' behave exactly like the buttons.
            Select Case e.KeyValue
                Case Keys.F9
                    F9Button_Click(sender, New EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCliente_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub TimeTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TimeTextBox.KeyPress
        Try

            ' Only digits and control keys such as Backspace get through. Char.IsNumber also
            ' accepts other Unicode numeric characters; if the text then fails Integer.TryParse in
            ' F12, the timeout is saved as 30.
            If Not Char.IsNumber(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then e.Handled = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro TimerTextBox_Keypress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        Dim sPage As Integer = 0
        Try
            ' Index 0 is the online tab, 1 the off tab and 2 the contract tab; any other index
            ' only selects the page.
            sPage = TabControl1.SelectedIndex
            TabControl1.TabPages(sPage).Select()
            Select Case sPage
                Case 0
                    ' The caret goes to the end of the first box, so typing appends to the loaded
                    ' value instead of replacing it.
                    IpTextBox.SelectionStart = IpTextBox.TextLength
                    IpTextBox.Select()
                Case 1
                    IpOffTextBox.SelectionStart = IpOffTextBox.TextLength
                    IpOffTextBox.Select()
                Case 2
                    ContratoTextBox.SelectionStart = ContratoTextBox.TextLength
                    ContratoTextBox.Select()
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TabControl1_SelectedIndexChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


End Class
