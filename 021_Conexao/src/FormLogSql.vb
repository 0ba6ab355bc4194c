' A login dialog that checks a user code and password against the database, or identifies the user
' by fingerprint through Digitalizador.Digital. It can also change the password and release a till
' held by a user. On load it finds an open connection and tries fingerprint identification. In the
' user field, Enter or leaving the field runs User, which caches the user row in _drUsu; the same
' in the password field runs Senha, which compares against the encoded stored password. F12 runs
' VerificaUsuario through Permissao.Usuario_Senha, which sets the public flags and oUsuarioLogado,
' and then closes the form. The caller reads the public fields after the dialog closes. Closing
' without a validated password clears the access flags and sets _bF9.
Imports System.Windows.Forms
Imports Auxiliares
Imports ADOSeven
Public Class FormLogSql

#Region "Enumerador"
    ''' <summary>
    ''' The values are compared as numbers: VerificaUsuario sets _bAcesso when the result is
    ''' UsuarioMaster or higher. So the last three members are the ones that grant access, and their
    ''' order must be kept.
    ''' </summary>
    Public Enum Acesso
        ErroValida = 0
        UsuarioInvalido = 1
        SenhaInvalida = 2
        AcessoNegado = 3
        UsuarioMaster = 4
        AcessoModulo = 5
        AcessoTotal = 6
    End Enum
#End Region
    ''' <summary>
    ''' Store code used in the till-release UPDATE and passed to Permissao.Usuario_Senha; single
    ''' quotes are doubled before it is put into SQL text.
    ''' </summary>
    Public _sCodLoja As String = String.Empty
    Public _bMaster As Boolean
    ''' <summary>
    ''' Set by VerificaUsuario to whether the access code is UsuarioMaster or above; cleared again
    ''' by F9, by ZeraCampos and by closing without a validated password.
    ''' </summary>
    Public _bAcesso As Boolean
    Public _bF9 As Boolean
    Public _bConectado As Boolean
    Public _bTotal As Boolean
    Public _iModulo As Integer
    ''' <summary>
    ''' Handed to Permissao.Usuario_Senha; when access is granted, VerificaUsuario reads
    ''' DSC_USUARIO_SISTEMA from it to fill oUsuarioLogado.Nome.
    ''' </summary>
    Public _drUsuario As DataRow = Nothing
    ''' <summary>
    ''' When True, Load disables the new-password label and box, so a correct password goes straight
    ''' to F12 instead of offering a password change.
    ''' </summary>
    Public _bCaixa As Boolean = False
    ''' <summary>
    ''' Only when this is False and _iModulo is 560 does Load pass _sVerSenha to the INI lookup;
    ''' otherwise it keeps the "S" set just before that lookup.
    ''' </summary>
    Public _bVerSenha As Boolean = True
    ''' <summary>
    ''' A plain Object has no State member, so the late-bound check in Load throws and is swallowed,
    ''' and Load falls back to GenericCommand.GenericConnection unless the caller assigned a real
    ''' connection.
    ''' </summary>
    Public _oConexao As Object = New Object
    ''' <summary>
    ''' Set once F12 validates the user; F12 then skips revalidation, and FormClosing uses it to
    ''' tell a completed login from an abandoned one.
    ''' </summary>
    Private _bSenha As Boolean
    Private _iAcesso As Integer
    ''' <summary>
    ''' _sSenha holds the first entry of a new password until it is confirmed. _sVerSenha set to "N"
    ''' means no password is required.
    ''' </summary>
    Private _sSenha, _sVerSenha As String
    Private _oComando As New GenericCommand
    Private _oAdo As New GenericSql
    Private _oMsg As FrmShowAlert
    ''' <summary>
    ''' The last user row read by User. Senha compares against it, and User reuses it without a
    ''' query while the typed code still matches.
    ''' </summary>
    Private _drUsu As DataRow
    Private _oDig As Digitalizador.Digital

#Region "Eventos Proprios"
    Private Sub F9Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try
            ' Leaving with F9 is reported to the caller as no access, and _bF9 marks that the user
            ' chose to exit.
            _bAcesso = False
            _bMaster = False
            _bF9 = True
            Sair()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Try
            ' Disabling the button blocks a second validation while this one runs.
            ' IdentificarDigital reads the button state afterwards: disabled means the login went
            ' through.
            If F12Button.Enabled Then
                F12Button.Enabled = False
                If Not _bSenha Then _bSenha = VerificaUsuario(Me)
                If _bSenha Then
                    If Me.CheckBoxDigitais.Visible AndAlso Me.CheckBoxDigitais.Checked Then
                        ' _bMaster and _bTotal were just set by VerificaUsuario, so
                        ' ManutencaoDigitais can grant admin enrolment. ZeraCampos then clears
                        ' _bSenha, so FormClosing clears the access flags and sets _bF9, and the
                        ' caller sees the same outcome as F9.
                        ManutencaoDigitais()
                        ZeraCampos()
                    End If
                    Sair()
                Else
                    ' On a failed check the fields are wiped and the button re-enabled so another
                    ' attempt is possible; the catch below re-enables it too.
                    ZeraCampos()
                    F12Button.Enabled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F12Button.Enabled = True
        End Try
    End Sub

    Private Function DigitalizadorAtivo() As Boolean
        ' Creates the reader object lazily and keeps it for later calls. If creating or querying
        ' it throws, the function falls through to its default False.
        Try
            If _oDig Is Nothing Then _oDig = New Digitalizador.Digital
            _oDig.Tela = Me
            Return _oDig.Ativo
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormLogSql.DigitalizadorAtivo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    Private Sub FormLogSql_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' Runs on every close, including the one Sair requests after a successful F12. Only a
            ' close without a validated password is turned into "no access".
            If Not _bSenha Then
                _bAcesso = False
                _bMaster = False
                _bF9 = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormLogSql_FormClosing", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' Mono validates every field as the form closes (WM_CLOSE), so leaving the login with the user emptied
    ' answered "Usuário Inválido !"; .NET validates none as a dialog closes.
    Public Overrides Function ValidateChildren() As Boolean
        Return True
    End Function

    Private Sub FormLogSql_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The connection is checked first: IdentificarDigital and the password change both run
            ' commands on _oComando, which needs it.
            _bConectado = False
            Me.CheckBoxDigitais.Visible = DigitalizadorAtivo()
            ZeraCampos()
            Try
                NovaLabel.Enabled = Not _bCaixa
                NovaTextBox.Enabled = Not _bCaixa
                Try
                    ' The inner try absorbs late-binding failures when _oConexao is not a
                    ' connection object, so the shared GenericConnection is tried next.
                    _bConectado = _oConexao.State = ConnectionState.Open
                Catch ex As Exception
                End Try
                If Not _bConectado Then
                    _bConectado = GenericCommand.GenericConnection.State = ConnectionState.Open
                    If _bConectado Then _oConexao = GenericCommand.GenericConnection
                End If
            Catch ex As Exception
                _bConectado = False
            End Try

            If _bConectado Then
                _oComando.Connection = _oConexao
                _sVerSenha = "S"
                ' Reads the "Atendimento"/"SENHA" setting from Online.ini in the current directory
                ' into _sVerSenha, which decides whether a password is asked for.
                If Not _bVerSenha AndAlso _iModulo = 560 Then Publicas.objINI.VarIni("Atendimento", "SENHA", _sVerSenha, CurDir() & "\Online.ini", "RW")
                ' Fingerprint identification starts as soon as the form loads; if it succeeds, F12
                ' runs and the form closes before the user types anything.
                IdentificarDigital()
            Else
                MessageBox.Show(Me, "O Sistema Não Está Conectado Ao Banco De Dados.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Sair()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormLogSql_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Function IdentificarDigital() As Boolean
        Dim bFim As Boolean
        Try
            Dim bErro As Boolean = False
            If DigitalizadorAtivo() Then
                _oDig.Tela = Me
                _oDig.Funcao = Digitalizador.clsPublicas.eFuncoes.Identificar.ToString
                _oDig.FileDB = ""
                _oDig.Terminal = ""
                'No while eu faço a consulta sobre o erro da digital
                While Not bErro
                    _oDig.Usuario = ""
                    _oDig.Executar()
                    bErro = True
                    If _oDig.Status = Digitalizador.clsPublicas.eStatus.OK Then
                        bErro = True
                        'Verifica se Existe o Usuário
                        UsuarioTextBox.Text = _oDig.Usuario
                        If User() Then
                            F12Button_Click(Nothing, Nothing)
                            ' F12Button_Click leaves the button disabled only when validation
                            ' succeeded, so that state becomes the return value.
                            bFim = Not Me.F12Button.Enabled
                        Else
                            MessageBox.Show(Me, "Usuário Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            UsuarioTextBox.Text = String.Empty
                            UsuarioTextBox.Select()
                            ' Resets the reader after an unknown code so that a later read starts
                            ' fresh.
                            _oDig.IniciarDados()
                        End If
                    ElseIf (_oDig.Status = Digitalizador.clsPublicas.eStatus.NaoCadastrado) Then
                        MessageBox.Show(Me, "Nenhuma Digital Cadastrada. Utilize a Opção" & vbCr & _
                                        "[Manutenção Digitais] na Tela de Login", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ElseIf Not String.IsNullOrEmpty(_oDig.MsgErro) Then
                        If MessageBox.Show(Me, "(" & _oDig.CdStatus & ") " & _oDig.MsgErro & vbCr & "Tenta Novamente ?", "Atenção", _
                                           MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                            bErro = False
                        End If
                    Else
                        MessageBox.Show(Me, "IdentificarDigital" & vbCr & _
                                "Erro Desconhecido", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End While
            End If
        Catch ex As Exception
            MessageBox.Show(Me, "FormLogSql.IdentificarDigital" & vbCr & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return bFim
    End Function

    'Liberar Usuário
    Private Sub LiberaUser()
        Dim oData As New Auxiliares.Data
        Try
            ' Runs only with a user code typed, so the release below always filters by that user.
            If UsuarioTextBox.Text.Trim <> String.Empty Then
                _oMsg = New FrmShowAlert
                If UsuarioTextBox.Text.Trim <> String.Empty Then
                    _oMsg.lblMSG.Text = "Liberando Caixa " & UsuarioTextBox.Text.Trim
                Else
                    _oMsg.lblMSG.Text = "Liberando Caixas"
                End If
                _oMsg.Show(Me)
                _oMsg.Refresh()
                _oMsg.lblMSG.Refresh()
                ' Builds two UPDATE statements sent as one command text. The first sets the
                ' store's tills in state 'U' held by this user back to 'A'. The second clears the
                ' module and store the user is logged into. A typed code AB'C goes into the SQL as
                ' 'AB''C'.
                _oComando.CommandText = " UPDATE TB_DADOS_CAIXA SET " & vbCrLf & _
                                        " STS_CAIXA = 'A' " & vbCrLf & _
                                        " WHERE " & vbCrLf & _
                                        " COD_LOJA = '" & Replace(_sCodLoja, "'", "''") & "' AND " & vbCrLf & _
                                        " STS_CAIXA = 'U' " & vbCrLf
                If UsuarioTextBox.Text.Trim <> String.Empty Then
                    _oComando.CommandText &= " AND COD_USUARIO_SISTEMA = '" & Replace(UsuarioTextBox.Text.Trim, "'", "''") & "'" & vbCrLf
                End If
                _oComando.CommandText &= " UPDATE TB_USUARIO_SISTEMA SET " & vbCrLf & _
                                        " ID_MODULO_LOGADO = NULL, " & vbCrLf & _
                                        " COD_LOJA_LOGADO = NULL " & vbCrLf
                If UsuarioTextBox.Text.Trim <> String.Empty Then
                    _oComando.CommandText &= " WHERE COD_USUARIO_SISTEMA = '" & Replace(UsuarioTextBox.Text.Trim, "'", "''") & "'" & vbCrLf
                End If
                If _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True, True) Then
                    ' Records the release as an occurrence under the user, dated with the
                    ' company's billing date converted by DToS.
                    Util.Registra_Ocor(UsuarioTextBox.Text, oData.DToS(CDate(drEmpresa("DTA_FATURAMENTO"))), _sCodLoja, "Q", UsuarioTextBox.Text, "LOGIN", Nothing)
                    MessageBox.Show(Me, "Caixa " & UsuarioTextBox.Text & " Liberado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    UsuarioTextBox.Select()
                Else
                    MessageBox.Show(Me, "Não Foi Possível Liberar o Caixa " & UsuarioTextBox.Text & ".", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            ' Rewraps the error with the method name; the KeyDown handler that calls this shows
            ' it.
            Throw New Exception("Erro LiberaUser" & vbCrLf & ex.Message)
        Finally
            Auxiliar.FechaShowAndNull(_oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Enrols fingerprints for the user code in the box. Admin is True when VerificaUsuario granted
    ''' total or master access, so this must run after that check.
    ''' </summary>
    Private Sub ManutencaoDigitais()
        Try
            If DigitalizadorAtivo() Then
                _oDig.Tela = Me
                _oDig.Funcao = Digitalizador.clsPublicas.eFuncoes.Cadastrar.ToString
                _oDig.FileDB = ""
                _oDig.Terminal = ""
                _oDig.Usuario = UsuarioTextBox.Text.Trim
                _oDig.Admin = _bTotal OrElse _bMaster
                _oDig.Executar()
                If Not String.IsNullOrEmpty(_oDig.MsgErro) Then
                    MessageBox.Show(Me, "(" & _oDig.CdStatus & ") " & _oDig.MsgErro, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, "FormLogSql.ManutencaoDigitais" & vbCr & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Function Senha() As Boolean
        Try
            Senha = False
            Auxiliar.FechaShowAndNull(_oMsg)
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Verificando Senha"
            _oMsg.Show(Me)
            _oMsg.Refresh()
            ' A blank password returns False without any message, so focus stays where it is.
            If SenhaTextBox.Text.Trim <> String.Empty Then
                If Not _drUsu Is Nothing Then
                    ' The stored CD_SENHA is trimmed, right-padded with spaces to 5 characters,
                    ' encoded with Cript and trimmed again before the typed text is compared to
                    ' it. A stored "AB" becomes "AB   " before encoding.
                    Senha = SenhaTextBox.Text.Trim = objAUX.Cript(objSTR.PadR(_drUsu.Item("CD_SENHA").ToString.Trim, 5, " "c), "X"c).Trim
                    If Not Senha Then
                        Auxiliar.FechaShowAndNull(_oMsg)
                        MessageBox.Show(Me, "Senha Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        SenhaTextBox.Text = String.Empty
                        SenhaTextBox.Select()
                    End If
                Else
                    Auxiliar.FechaShowAndNull(_oMsg)
                    MessageBox.Show(Me, "Usuário Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    UsuarioTextBox.Text = String.Empty
                    UsuarioTextBox.Select()
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro Senha" & vbCrLf & ex.Message)
        Finally
            Auxiliar.FechaShowAndNull(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the typed code has a user row. A cached row with the same code is reused,
    ''' so the Enter handler and the Validated event that follows it run only one query between
    ''' them.
    ''' </summary>
    Private Function User() As Boolean
        Dim dtUsuario As New DataTable
        Dim exLeitura As Exception = Nothing
        Try
            User = False
            Auxiliar.FechaShowAndNull(_oMsg)
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Verificando Usuário"
            _oMsg.Show(Me)
            _oMsg.Refresh()
            _oMsg.lblMSG.Refresh()
            If UsuarioTextBox.Text.Trim <> String.Empty Then
                If Not _drUsu Is Nothing Then User = _drUsu.Item("COD_USUARIO_SISTEMA") = UsuarioTextBox.Text.Trim
                If Not User Then
                    _drUsu = Nothing
                    _oComando.CommandText = ComandoConexao.Usuario
                    With _oComando.Parameters
                        .Clear()
                        ' The code is passed as a parameter, not concatenated; only the first
                        ' returned row is kept.
                        .AddWithValue("@CODUSUARIOSISTEMA", Trim(UsuarioTextBox.Text))
                    End With
                    If _oAdo.GenericReadSql(dtUsuario, _oComando, "Usuario", exLeitura, True) AndAlso dtUsuario.Rows.Count > 0 Then
                        _drUsu = dtUsuario.Rows(0)
                        If Not _oDig Is Nothing AndAlso _oDig.Status = Digitalizador.clsPublicas.eStatus.OK Then SenhaTextBox.Text = objAUX.Cript(objSTR.PadR(_drUsu.Item("CD_SENHA").ToString.Trim, 5, " "c), "X"c).Trim
                        User = True
                    End If
                End If
            Else
                ' An empty user code drops the cached row, so Senha will report an invalid user
                ' until a code is checked again.
                _drUsu = Nothing
            End If
        Catch ex As Exception
            Throw New Exception("Erro User" & vbCrLf & ex.Message)
        Finally
            Auxiliar.FechaShowAndNull(_oMsg)
        End Try
    End Function

    Public Function VerificaUsuario(ByVal oTela As IWin32Window) As Boolean
        VerificaUsuario = False
        ' The flags are cleared before the check, so a failed or throwing check never leaves
        ' access from a previous attempt.
        _bMaster = False
        _bAcesso = False

        Try
            If oTela Is Nothing Then oTela = Me

            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Verificando Usuário."
            _oMsg.Show(oTela)

            ' Appending "" turns Nothing into an empty string, for calls made before Load has set
            ' _sVerSenha.
            _sVerSenha = (_sVerSenha & "").Trim

            If Trim(Me.UsuarioTextBox.Text) <> String.Empty Then
                If Trim(Me.SenhaTextBox.Text) <> String.Empty OrElse _sVerSenha.ToUpper = "N" Then
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()
                    ' The last argument asks Usuario_Senha to check the password unless _sVerSenha
                    ' is "N". The user code and password are passed untrimmed.
                    _iAcesso = Permissao.Usuario_Senha(Me.UsuarioTextBox.Text, Me.SenhaTextBox.Text, _sCodLoja, CStr(_iModulo), _oConexao, _drUsuario, _sVerSenha.ToUpper <> "N")

                    ' A negative module number turns "access denied" into module access.
                    If _iAcesso = Acesso.AcessoNegado AndAlso _iModulo < 0 Then _iAcesso = Acesso.AcessoModulo

                    Select Case _iAcesso
                        Case FormLogSql.Acesso.ErroValida
                            VerificaUsuario = False
                            Auxiliar.FechaShowAndNull(_oMsg)
                            MessageBox.Show(oTela, "Ocorreu Um Erro Ao tentar Válidar o Usuário.", "Erro Válida Usuario.", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Case FormLogSql.Acesso.UsuarioInvalido
                            VerificaUsuario = False
                            Auxiliar.FechaShowAndNull(_oMsg)
                            MessageBox.Show(oTela, "Usuário Inválido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Case FormLogSql.Acesso.SenhaInvalida
                            VerificaUsuario = False
                            Auxiliar.FechaShowAndNull(_oMsg)
                            MessageBox.Show(oTela, "Senha Inválida.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Case FormLogSql.Acesso.AcessoNegado
                            Auxiliar.FechaShowAndNull(_oMsg)
                            VerificaUsuario = False
                            MessageBox.Show(oTela, "Usuário " & Me.UsuarioTextBox.Text & " Não Possui Acesso a Função !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Case FormLogSql.Acesso.UsuarioMaster
                            VerificaUsuario = True
                            _bMaster = True
                        Case FormLogSql.Acesso.AcessoModulo
                            VerificaUsuario = True
                        Case FormLogSql.Acesso.AcessoTotal
                            VerificaUsuario = True
                            _bTotal = True
                    End Select
                    _bAcesso = _iAcesso >= Acesso.UsuarioMaster
                Else
                    VerificaUsuario = False
                End If
            Else
                VerificaUsuario = False
            End If
            ' These blank-field messages are shown after the check. They appear only when the
            ' check above was skipped for that reason.
            If Trim(Me.UsuarioTextBox.Text) = String.Empty Then
                MessageBox.Show(oTela, "Usuário Em Branco.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.UsuarioTextBox.Select()
            ElseIf Trim(Me.SenhaTextBox.Text) = String.Empty AndAlso _sVerSenha.ToUpper <> "N" Then
                MessageBox.Show(oTela, "Senha Em Branco.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.SenhaTextBox.Select()
            End If

            If VerificaUsuario Then
                ' Fills the logged-in user only on success; the name comes from _drUsuario as left
                ' after the Usuario_Senha call.
                oUsuarioLogado.Codigo = UsuarioTextBox.Text.Trim
                oUsuarioLogado.Nome = _drUsuario.Item("DSC_USUARIO_SISTEMA").ToString.Trim
                oUsuarioLogado.Senha = SenhaTextBox.Text.Trim
                oUsuarioLogado.DataLogIn = System.DateTime.Now
            End If
        Catch ex As Exception
            VerificaUsuario = False
            MessageBox.Show(oTela, ex.Message, "Erro VerificaUsuario.", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShowAndNull(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Resets the typed fields and per-attempt state: _bSenha, _bAcesso, _bMaster, _iAcesso,
    ''' _sSenha and _drUsu. _bF9, _bTotal and _drUsuario are left as they are.
    ''' </summary>
    Private Sub ZeraCampos()
        Try
            UsuarioTextBox.Text = String.Empty
            SenhaTextBox.Text = String.Empty
            NovaTextBox.Text = String.Empty
            _sSenha = String.Empty
            _bSenha = False
            _bAcesso = False
            _bMaster = False
            _iAcesso = 0
            _drUsu = Nothing
            UsuarioTextBox.Focus()
            UsuarioTextBox.Select()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ZeraCampo", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    Private Sub Campos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UsuarioTextBox.KeyPress, SenhaTextBox.KeyPress
        Try
            ' Enter is swallowed here because the form's KeyDown handler acts on it; this stops
            ' the key press from also reaching the box.
            If e.KeyChar = Convert.ToChar(Keys.Return) Then
                e.Handled = True
            End If
            ' Typing in the user or password field drops a half-entered new password, so the
            ' confirmation step starts over.
            If _sSenha <> String.Empty Then _sSenha = String.Empty
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormLogSql_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim octl As Control = Nothing
        ' When the event comes from the form itself, the focused control decides what Enter does.
        If sender.GetType Is Me.GetType Then
            octl = CType(sender, Form).ActiveControl
        Else
            octl = sender
        End If
        Try
            ' Alt must be the only modifier held: Alt+L in the user field releases that user's
            ' till instead of logging in.
            If Control.ModifierKeys = System.Windows.Forms.Keys.Alt Then
                If octl Is UsuarioTextBox Then
                    If e.KeyCode = Keys.L Then
                        e.Handled = True
                        LiberaUser()
                        Exit Sub
                    End If
                End If
            End If
            Select Case e.KeyValue
                Case Keys.Enter
                    e.Handled = True
                    Select Case octl.Name
                        Case "UsuarioTextBox"
                            e.Handled = True
                            e.SuppressKeyPress = True
                            If User() Then
                                ' With no password required, Enter on the user code goes straight
                                ' to validation.
                                If _sVerSenha.ToUpper = "N" Then
                                    F12Button_Click(sender, New System.EventArgs)
                                Else
                                    SenhaTextBox.Select()
                                End If
                            Else
                                MessageBox.Show(Me, "Usuário Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                UsuarioTextBox.Text = String.Empty
                                UsuarioTextBox.Select()
                            End If
                        Case "SenhaTextBox"
                            If Senha() Then
                                ' When the new-password box is enabled, a correct password moves
                                ' there to offer a change; otherwise validation runs.
                                If NovaTextBox.Enabled Then
                                    NovaTextBox.Select()
                                Else
                                    F12Button_Click(sender, New System.EventArgs)
                                End If
                            End If
                        Case "NovaTextBox"
                            If Trim(NovaTextBox.Text) <> String.Empty Then
                                ' Two-step entry: the first Enter stores the new password and
                                ' clears the box, and the second must match it. Typing in this box
                                ' does not clear _sSenha, so the stored value survives retyping.
                                If _sSenha = String.Empty Then
                                    MessageBox.Show(Me, "Digite a Senha Novamente", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    _sSenha = NovaTextBox.Text
                                    NovaTextBox.Text = String.Empty
                                Else
                                    If NovaTextBox.Text = _sSenha Then
                                        _oComando.CommandText = ComandoConexao.Atu_Senha
                                        With _oComando.Parameters
                                            .Clear()
                                            ' The old and new passwords are left-padded to 5,
                                            ' encoded, trimmed and left-padded to 5 again. The
                                            ' password "12" becomes "   12" before encoding.
                                            .AddWithValue("@CDSENHAANT", objSTR.PadL(Trim(objAUX.Cript(objSTR.PadL(SenhaTextBox.Text, 5, " "c), "X"c)), 5, " "c))
                                            .AddWithValue("@CDSENHA", objSTR.PadL(Trim(objAUX.Cript(objSTR.PadL(_sSenha, 5, " "c), "X"c)), 5, " "c))
                                            .AddWithValue("@CODUSUARIOSISTEMA", Trim(UsuarioTextBox.Text))
                                        End With
                                        If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                                            ' The password box takes the new password so that
                                            ' F12's VerificaUsuario checks the user against it.
                                            SenhaTextBox.Text = NovaTextBox.Text
                                            F12Button_Click(Me.F12Button, New System.EventArgs)
                                        Else
                                            MessageBox.Show(Me, "Não Foi Possível Efetuar a Troca De Senha.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            _sSenha = String.Empty
                                        End If
                                    Else
                                        MessageBox.Show(Me, "Dados Diferente Da Primeira Senha Digitada. Tente Novamente", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        _sSenha = String.Empty
                                    End If
                                End If
                            Else
                                ' An empty new-password box means no change, and Enter validates
                                ' with the current password.
                                F12Button_Click(sender, New System.EventArgs)
                            End If
                    End Select
                    e.SuppressKeyPress = True
                Case Keys.F4
                    ' F4 toggles fingerprint maintenance only when a reader was detected at load.
                    If CheckBoxDigitais.Visible Then Me.CheckBoxDigitais.Checked = Not Me.CheckBoxDigitais.Checked
                Case Keys.F9 'Sair
                    F9Button_Click(sender, New System.EventArgs)
                Case Keys.F12  'Validar
                    F12Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormLogSql_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub NovaTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NovaTextBox.KeyPress
        Try
            If e.KeyChar = Convert.ToChar(Keys.Return) Then
                e.Handled = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Campos_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles UsuarioTextBox.Validated, SenhaTextBox.Validated
        Try
            ' Skipped while the exit button has focus, so clicking F9 doesn't trigger user or
            ' password messages on the way out.
            If Not F9Button.Focused Then
                Select Case sender.name
                    Case "UsuarioTextBox"
                        If User() Then
                            SenhaTextBox.SelectAll()
                            SenhaTextBox.Focus()
                        Else
                            MessageBox.Show(Me, "Usuário Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            UsuarioTextBox.Text = String.Empty
                            ' BeginInvoke queues the Select to run after the current focus change
                            ' finishes, so the cursor ends up back in the user box instead of the
                            ' control that was getting focus.
                            BeginInvoke(New MethodInvoker(AddressOf UsuarioTextBox.Select))
                        End If
                    Case "SenhaTextBox"
                        If Senha() Then
                            If NovaTextBox.Enabled Then
                                NovaTextBox.Focus()
                            Else
                                F12Button_Click(sender, New System.EventArgs)
                            End If
                        End If
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


#End Region
End Class
