' Serves as the till's start screen, a maximized launcher whose buttons open the checkout,
' service, operations, query, time-clock and expedition screens. Load disables every button, and
' Shown connects through VerDadosInicial, lays the buttons out (PAF mode or not), applies colours
' from ONLINE.INI and then re-enables them. Each button handler follows the same path: Conectar,
' usually a FormLogSql login, hide this form (and _frmPrincipal), show the module modally, then
' either close or reappear depending on _bEscritorio. ProcessCmdKey routes arrow keys through
' SetarBotao so focus moves between the left column and SairButton. KeyDown collects letter
' sequences for hidden functions and Ctrl shortcuts.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Threading
Imports Conexao
Imports Almevik.ProPublicas
Imports Auxiliares.Publicas
Imports Auxiliares.Auxiliar

Public Class FormCaixa

    ''' <summary>
    ''' Login dialog of the most recent handler; recreated on each use, and the handlers read its
    ''' flags and user text after it closes.
    ''' </summary>
    Dim _oLogin As Conexao.FormLogSql
    Dim _strDados As New Conexao.Util.Server
    ''' <summary>
    ''' Buffer of letters typed in KeyDown; Alt+V compares it with "DSV" or "MRV" to open the hidden
    ''' functions.
    ''' </summary>
    Private _sDsv As String = New String(String.Empty)
    ''' <summary>
    ''' When True, returning from any module closes this form through Sair instead of making it
    ''' visible again.
    ''' </summary>
    Public _bEscritorio As Boolean = False
    ''' <summary>
    ''' Optional host form, hidden while a module is open; Checkout's Finally shows it again if it
    ''' was left hidden.
    ''' </summary>
    Public _frmPrincipal As Form = Nothing

    Private _oData As New Auxiliares.Data
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    Private _oComando As New Conexao.GenericCommand
    Dim _oMsg As New Auxiliares.FrmShowAlert
    Private _bSenha As Boolean

    ''Bloqueio
    Dim _bBloqueio As Boolean
    ''' <summary>
    ''' Arrow-key memory used by SetarBotao: Prior is the left-column button to return to on Left
    ''' from SairButton, Next is the control to go to on Right.
    ''' </summary>
    Dim _oControlUltimoPrior As System.Windows.Forms.Control
    Dim _oControlUltimoNext As System.Windows.Forms.Control

    Dim bShow As Boolean = False

    ''' <summary>
    ''' Builds the form, sets its paint styles, makes every top-level button flat and transparent,
    ''' and adds the optional background image and system QR code.
    ''' </summary>
    Public Sub New()

        Me.DoubleBuffered = True

        ' Lets pending window messages run before the designer builds the controls.
        Application.DoEvents()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        initialize()
        ControlesForm(Me.Controls)

        ' CurDir is the process working directory, so the image is found only when the program
        ' starts from the folder holding Caixa.jpg; New Bitmap(path) keeps that file locked while
        ' the bitmap lives.
        If File.Exists(CurDir() & "\Caixa.jpg") Then
            Me.BackgroundImage = New Bitmap(CurDir() & "\Caixa.jpg")
        End If

        ' The QR code box is added only when QrCodePadrao returns a position object that has a
        ' bitmap; its size and location come entirely from that object.
        Dim _oPositionImage As clsBarrasQrCode.BarrasQrCode.PositionImage = _
        New clsBarrasQrCode.BarrasQrCode().QrCodePadrao(clsBarrasQrCode.clsQrCodeSistema.enumModulos.Caixa)

        If (Not (_oPositionImage Is Nothing)) AndAlso (Not (_oPositionImage.BitMap Is Nothing)) Then
            Dim oPictureBox As New PictureBox
            oPictureBox.BackColor = Color.White
            oPictureBox.Height = _oPositionImage.Height
            oPictureBox.Image = _oPositionImage.BitMap
            oPictureBox.Location = _oPositionImage.Location
            oPictureBox.Name = "QrCodeSistema"
            oPictureBox.Width = _oPositionImage.Width
            oPictureBox.SizeMode = PictureBoxSizeMode.CenterImage
            ' Anchored to the bottom so it follows the lower edge when the window is maximized or
            ' resized.
            oPictureBox.Anchor = AnchorStyles.Bottom
            Me.Controls.Add(oPictureBox)
        End If


    End Sub

    ''' <summary>
    ''' Hands the general-data API call to an Auxiliares.clsListTask under the key "DadosGerais"; an
    ''' error raised while adding the task is rewrapped with the prefix "Erro APIS".
    ''' </summary>
    Private Sub APIs()
        Dim _oList As New Auxiliares.clsListTask
        Try
            _oList.AddTask("DadosGerais", _
                Sub()
                    APIDadosGerais()
                End Sub)
        Catch ex As System.Exception
            Throw New System.Exception("Erro APIS" & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Calls ClassAPIFuncoes.DadosGerais with 0 and rewraps any failure with the method name so the
    ''' caller's message shows where it came from.
    ''' </summary>
    Private Sub APIDadosGerais()
        Try
            Dim oCFuncoes As New Auxiliares.ClassAPIFuncoes
            oCFuncoes.DadosGerais(0)
        Catch ex As System.Exception
            Throw New System.Exception("Erro APIDadosGerais" & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the service screen (type "A") without a login; unlike the other handlers it neither
    ''' disables its button nor checks _bBloqueio.
    ''' </summary>
    Public Sub AtendimentoButton_Click(sender As System.Object, e As System.EventArgs) Handles AtendimentoButton.Click

        Dim oTela As New Atendimento.Inicio
        Try

            ' Conectar(True, False): store-bound connection, no offer to delete the configuration
            ' file on failure.
            If Conectar(True, False) Then
                Me.Hide()
                oTela._sTipo = "A"
                oTela.AbreTela(Me)
                If _bEscritorio Then
                    Sair()
                Else
                    Me.Visible = True
                End If
            Else
                MessageBox.Show(Me, "O Sistema Não Está Conectado Ao Banco De Dados.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AtendimentoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Checkout throws wrapped exceptions instead of showing them, so this handler is where they
    ''' become a message box.
    ''' </summary>
    Public Sub CheckoutButton_Click(sender As System.Object, e As System.EventArgs) Handles CheckoutButton.Click

        Try
            Checkout(False)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CheckoutButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the query screen after connecting, with no login; an unsuccessful connection leaves
    ''' the form as it is without a message.
    ''' </summary>
    Public Sub ConsultaButton_Click(sender As System.Object, e As System.EventArgs) Handles ConsultaButton.Click
        Dim oTela As New Consulta.FormConsulta

        Try

            ' The button is disabled for the whole modal session so a second click cannot open a
            ' second screen; every exit path, including the Catch, enables it again.
            If Me.ConsultaButton.Enabled Then
                Me.ConsultaButton.Enabled = False
                If _bBloqueio = False Then
                    If Conectar(True, False) Then
                        Me.Hide()
                        oTela.ShowDialog(Me)
                        If _bEscritorio Then
                            Sair()
                        Else
                            Me.Visible = True
                        End If
                    End If
                Else
                    MsgBloq()
                End If
                Me.ConsultaButton.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ConsultaButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.ConsultaButton.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Opens the expedition screen only after LoginSistema accepts the user for module number 313.
    ''' </summary>
    Public Sub ExpedicaoButton_Click(sender As Object, e As EventArgs) Handles ExpedicaoButton.Click
        Dim oTela As New FormExpedicao

        Try

            If Me.ExpedicaoButton.Enabled Then
                Me.ExpedicaoButton.Enabled = False
                If _bBloqueio = False Then
                    If Conectar(True, False) Then
                        ' A new login form per click, so flags from an earlier login never carry
                        ' over.
                        _oLogin = New Conexao.FormLogSql()
                        _oLogin._sCodLoja = sCodLoja
                        _oLogin._iModulo = 313
                        ' When the login fails, the warning below appears only if _bF9 and
                        ' _bAcesso are both False and a user name was actually typed, so an empty
                        ' login closes silently.
                        If Conexao.Util.LoginSistema(_oLogin, Me, GenericCommand.GenericConnection) Then
                            If Not (_frmPrincipal Is Nothing) Then
                                _frmPrincipal.Hide()
                            End If
                            Me.Hide()
                            oTela.ShowDialog(Me)
                            If _bEscritorio Then
                                Sair()
                            Else
                                Me.Visible = True
                            End If
                        Else
                            If _oLogin._bF9 = False AndAlso _oLogin._bAcesso = False Then
                                If Trim(_oLogin.UsuarioTextBox.Text) <> String.Empty Then
                                    MessageBox.Show(Me, "Usuário Não Autorizado", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            End If
                        End If
                    Else
                        MessageBox.Show(Me, "O Sistema Não Está Conectado Ao Banco De Dados.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    MsgBloq()
                End If
                Me.ExpedicaoButton.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ExpedicaoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.ExpedicaoButton.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Opens the operations screen after a login for module 300 and a separate Caixa-module
    ''' permission check; the checked user becomes the global sUser.
    ''' </summary>
    Public Sub OperacaoButton_Click(sender As System.Object, e As System.EventArgs) Handles OperacaoButton.Click
        Dim oTela As New FormOperacao

        Try

            If Me.OperacaoButton.Enabled Then
                Me.OperacaoButton.Enabled = False
                If _bBloqueio = False Then
                    If Conectar(True, False) Then
                        ' Without a store code there is nothing to log into; the button is
                        ' re-enabled here because Exit Sub skips the re-enable at the end of the
                        ' block.
                        If sCodLoja = String.Empty Then
                            Me.OperacaoButton.Enabled = True
                            Exit Sub
                        End If
                        _oLogin = New Conexao.FormLogSql()
                        _oLogin._sCodLoja = sCodLoja
                        _oLogin._iModulo = 300
                        _oLogin._bCaixa = True
                        ' Its return value is ignored; the decision is made from the login form's
                        ' flags and the permission call that follow.
                        Conexao.Util.LoginSistema(_oLogin, Me, GenericCommand.GenericConnection)
                        If _oLogin._bF9 = False AndAlso _
                            _oLogin._bAcesso = True AndAlso _
                            _oLogin.UsuarioTextBox.Text <> String.Empty Then
                            ' The final False argument is passed through to Autoriza_Modulo_Funcao
                            ' unchanged; the screen opens only when this returns True.
                            If Conexao.Permissao.Autoriza_Modulo_Funcao(Conexao.Modules.Caixa, _
                                _oLogin.UsuarioTextBox.Text, _
                                sCodLoja, _
                                GenericCommand.GenericConnection, _
                                False) Then

                                If Not (_frmPrincipal Is Nothing) Then
                                    _frmPrincipal.Hide()
                                End If

                                Me.Hide()
                                sUser = Trim(_oLogin.UsuarioTextBox.Text)
                                oTela.ShowDialog()
                                If _bEscritorio Then
                                    Sair()
                                Else
                                    Me.Visible = True
                                End If

                            End If
                        End If
                        ' Runs whether or not the screen was opened; with access True it stays
                        ' silent, so it only reports logins the dialog itself refused.
                        If _oLogin._bF9 = False AndAlso _oLogin._bAcesso = False Then
                            If Trim(_oLogin.UsuarioTextBox.Text) <> String.Empty Then
                                MessageBox.Show(Me, "Usuário Não Autorizado", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If
                    Else
                        MessageBox.Show(Me, "O Sistema Não Está Conectado Ao Banco De Dados.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    MsgBloq()
                End If
                Me.OperacaoButton.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro OperacaoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.OperacaoButton.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Opens the time-clock screen for any user the login dialog accepts, passing that user's code,
    ''' name and the _bMaster and _bTotal flags to it.
    ''' </summary>
    Public Sub PontoButton_Click(sender As System.Object, e As System.EventArgs) Handles PontoButton.Click
        Dim oTela As New ponto.FormPonto
        Try

            If Me.PontoButton.Enabled Then
                Me.PontoButton.Enabled = False
                If _bBloqueio = False Then
                    If Conectar(True, False) Then
                        _oLogin = New Conexao.FormLogSql()
                        _oLogin._sCodLoja = sCodLoja
                        ' Module -1 is passed as is, and this login is shown directly with
                        ' ShowDialog instead of through LoginSistema.
                        _oLogin._iModulo = -1
                        _oLogin._bCaixa = False
                        _oLogin.ShowDialog(Me)
                        ' Only _bF9 is tested here, so _drUsuario must be filled whenever the
                        ' dialog closes with _bF9 False, or the reads below throw and land in the
                        ' Catch.
                        If _oLogin._bF9 = False Then
                            oTela._sUser = _oLogin._drUsuario("COD_USUARIO_SISTEMA").ToString()
                            oTela._sNome = _oLogin._drUsuario("DSC_USUARIO_SISTEMA").ToString()
                            oTela._bMaster = _oLogin._bMaster
                            oTela._bTotal = _oLogin._bTotal
                            If Not (_frmPrincipal Is Nothing) Then
                                _frmPrincipal.Hide()
                            End If
                            Me.Hide()
                            oTela.ShowDialog(Me)
                            If _bEscritorio Then
                                Sair()
                            Else
                                Me.Visible = True
                            End If
                        End If
                    Else
                        MessageBox.Show(Me, "Não Foi Possível Conectar Ao Banco De Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    MsgBloq()
                End If
                Me.PontoButton.Enabled = True
            End If
        Catch ex As Exception
            Me.PontoButton.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro PontoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub SairButton_Click(sender As System.Object, e As System.EventArgs) Handles SairButton.Click

        Try

            Sair()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro SairButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Checkout flow: login for module 301, Check_Out permission, optional automatic daily closing,
    ''' till registration, the product-sold step for some stores, then the service screen in type
    ''' "C". _bManual is handed to that screen; KeyDown passes True after the hidden "MRV" master
    ''' login.
    ''' </summary>
    Public Sub Checkout(ByVal _bManual As Boolean)
        Dim oTela As New Atendimento.Inicio
        Dim _sVendido As New String(String.Empty)
        Try
            If Conectar(True, False) Then
                _oLogin = New Conexao.FormLogSql()
                _oLogin._sCodLoja = sCodLoja
                _oLogin._iModulo = 301
                _oLogin._bCaixa = True
                _oLogin.ShowDialog(Me)
                If _oLogin._bF9 = False AndAlso _
                    _oLogin._bAcesso = True AndAlso _
                    _oLogin.UsuarioTextBox.Text <> String.Empty Then
                    If Conexao.Permissao.Autoriza_Modulo_Funcao(Conexao.Modules.Check_Out, _
                                           _oLogin.UsuarioTextBox.Text, _
                                           sCodLoja, _
                                           GenericCommand.GenericConnection, _
                                           False) Then
                        sUser = Trim(_oLogin.UsuarioTextBox.Text)
                        ' The closing dialog is owned by _frmPrincipal when there is one,
                        ' otherwise by this form; if closing was required but not completed,
                        ' checkout stops here before anything is hidden.
                        If Not FechamentoDiarioAutomatico(If(Not _frmPrincipal Is Nothing, _frmPrincipal, Me)) Then
                            Exit Sub
                        End If
                        oTela._drUsuario = _oLogin._drUsuario
                        oTela._sTipo = "C"
                        oTela._bTotal = _oLogin._bTotal
                        oTela._bManual = _bManual
                        ' A cashier's first checkout registers the till (as the daily closing does the store's) that the cash position opens.
                        _oComando.Connection = GenericCommand.GenericConnection
                        ' _oComando is a form-level command shared with the product-sold step
                        ' below, so old parameters are cleared before this statement binds its
                        ' own.
                        _oComando.Parameters.Clear()
                        _oComando.Parameters.AddWithValue("@LOJA", sCodLoja)
                        _oComando.Parameters.AddWithValue("@USUARIO", oTela._drUsuario("COD_USUARIO_SISTEMA"))
                        ' IF NOT EXISTS keeps the insert to one TB_DADOS_CAIXA row per store and
                        ' user pair, so later checkouts by the same cashier execute nothing.
                        _oComando.CommandText = "IF NOT EXISTS (SELECT 1 FROM TB_DADOS_CAIXA WHERE COD_LOJA = @LOJA AND COD_USUARIO_SISTEMA = @USUARIO) BEGIN " & Almevik.CommandFechamentoDiario.InsertCaixa(sCodLoja, oTela._drUsuario("COD_USUARIO_SISTEMA")) & " END"
                        _oAdo.GenericExecSqlNonQuery(_oComando)
                        If Not _frmPrincipal Is Nothing Then
                            _frmPrincipal.Hide()
                        End If
                        Me.Hide()
                        ' A master user gets _bTotal on the service screen even when the login did
                        ' not grant it.
                        If oTela._bTotal = False AndAlso _oLogin._bMaster = True Then
                            oTela._bTotal = True
                        End If

                        ' Only for companies whose UF is "SC" with COD_REGIME "1"; every other
                        ' company goes straight to the service screen.
                        If drEmpresa("UF").ToString() = "SC" AndAlso drEmpresa("COD_REGIME").ToString() = "1" Then
                            _sVendido = "N"
                            ' _sVendido is preset to "N" before reading, so a missing entry counts
                            ' as not yet done.
                            objINI.VarIni("TRIBUTACAO", "VENDIDO", _sVendido, CurDir() & "\ONLINE.INI", "RW")
                            If _sVendido.ToUpper() <> "S" Then
                                ' The step waits for listast.txt, which is the file ListaST writes
                                ' (Windows file names compare case-insensitively); without it
                                ' nothing runs and the flag stays "N".
                                If File.Exists(CurDir() & "\listast.txt") Then
                                    _oComando.Connection = GenericCommand.GenericConnection
                                    _oComando.CommandText = ClassComando.Gravavendido()
                                    ' On success "S" is written back to ONLINE.INI, so every later
                                    ' checkout skips the Gravavendido command; on failure it is
                                    ' retried on the next checkout.
                                    If _oAdo.GenericExecSqlNonQuery(_oComando) Then
                                        _sVendido = "S"
                                        objINI.VarIni("TRIBUTACAO", "VENDIDO", _sVendido, CurDir() & "\ONLINE.INI", "W")
                                    Else
                                        MessageBox.Show(Me, "Não Foi Possível Executar o Comando de Verificação de Produto Vendido!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End If
                                End If
                            End If
                        End If

                        ' AbreTela is expected to return only after the service screen ends, at
                        ' which point this form either closes or reappears.
                        oTela.AbreTela(Me)
                        If _bEscritorio Then
                            Sair()
                        Else
                            Me.Visible = True
                        End If
                    End If
                End If
                ' Same silent-on-empty rule as the other handlers: the warning needs a typed user
                ' name.
                If _oLogin._bF9 = False AndAlso _oLogin._bAcesso = False Then
                    If Trim(_oLogin.UsuarioTextBox.Text) <> String.Empty Then
                        MessageBox.Show(Me, "Usuário Não Autorizado", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Else
                MessageBox.Show(Me, "O Sistema Não Está Conectado Ao Banco De Dados.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            Throw New Exception("Erro Checkout" & vbNewLine & ex.Message)
        Finally
            ' Restores whichever window this method may have left hidden, including when an
            ' exception interrupted it after the Hide calls.
            If Not _frmPrincipal Is Nothing AndAlso Not _frmPrincipal.Visible Then
                _frmPrincipal.Visible = True
            ElseIf (_frmPrincipal Is Nothing) AndAlso Not Me.Visible Then
                Me.Visible = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns whether VerDadosInicial connected; bLoja and bContinue go to it unchanged, while
    ''' bMsg only controls whether, on failure with known server details, the user is offered
    ''' deletion of Dados.cfg. On success it also loads the login-screen timeout for the store.
    ''' </summary>
    Private Function Conectar(ByVal bLoja As Boolean, ByVal bMsg As Boolean, Optional ByVal bContinue As Boolean = False) As Boolean
        Const sMsg As String = "Não Foi Possível Conectar Ao Banco De Dados Local !"
        Dim _sRet As New String(String.Empty)
        Dim oResult As MsgBoxResult = MsgBoxResult.Yes
        Dim oMsg As New Auxiliares.FrmShowAlert
        Try

            _strDados = New Conexao.Util.Server()

            ' The omitted positional arguments keep VerDadosInicial's own defaults; _strDados is
            ' refilled by the call, which is why a fresh Server is created just before it.
            Conectar = VerDadosInicial(Me, _strDados, GenericCommand.GenericConnection, , True, sCodLoja, bLoja, bContinue, True, , False)

            If Conectar = False Then

                With _strDados

                    ' Any one of IP, database, password or user being empty is reported as no
                    ' local database configured; otherwise the details are listed, password
                    ' excluded.
                    If .sIP = String.Empty OrElse .sBD = String.Empty OrElse .sPWD = String.Empty OrElse .sUser = String.Empty Then
                        MessageBox.Show(Me, "Não Existe Dados Do Banco Local Configurado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        If Not (_strDados.sIP Is Nothing) AndAlso _strDados.sIP.Trim() <> String.Empty Then
                            _sRet = _sRet & vbNewLine & "IP: " & _strDados.sIP
                        End If
                        If Not (_strDados.sBD Is Nothing) AndAlso _strDados.sBD.Trim() <> String.Empty Then
                            _sRet = _sRet & vbNewLine & "BANCO: " & _strDados.sBD
                        End If
                        If Not (_strDados.sUser Is Nothing) AndAlso _strDados.sUser.Trim() <> String.Empty Then
                            _sRet = _sRet & vbNewLine & "USUÁRIO: " & _strDados.sUser
                        End If
                        ' After Dados.cfg is deleted, the next Conectar finds no server data and
                        ' takes the "not configured" branch until the configuration module
                        ' recreates the file.
                        If _sRet <> String.Empty AndAlso bMsg Then
                            oResult = MessageBox.Show(Me, "Não Foi Possível Conectar Ao Banco De Dados ! " & _sRet & vbNewLine & "Deseja Apagar Arquivo De Configuração De Banco?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
                            If oResult = MsgBoxResult.Yes Then
                                If File.Exists(CurDir() & "\Dados.cfg") Then
                                    File.Delete(CurDir() & "\Dados.cfg")
                                    FechaShow(oMsg)
                                    MessageBox.Show(Me, "Arquivo Deletado. Por Favor Entre Novamente No Modulo Configuração.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            End If
                        Else
                            MessageBox.Show(Me, "Não Foi Possível Conectar Ao Banco De Dados Local !" & _
                                            vbNewLine & _sRet, _
                                            "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If

                End With

            Else
                ' When connected without a store code, the contract store is read from Dados.cfg
                ' only to warn that none is registered; sCodLoja itself is not changed here.
                If sCodLoja = String.Empty Then
                    objINI.VarIni("Contrato", "Loja", _sRet, CurDir() & "\Dados.cfg", "R")
                    If _sRet.Trim() = String.Empty Then
                        MessageBox.Show(Me, "Não Existe Contrato de Loja Cadastrado." & vbNewLine & _
                                        "Para Cadastrar Contrato, Entre No Módulo Configuração " & vbNewLine & _
                                        "com o Usuário Master Da Web, Função Banco E Clique Na Aba Contrato.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If

            ' Runs only when connected and drEmpresa was loaded.
            If Conectar AndAlso Not drEmpresa Is Nothing Then

                ' True when sCodLoja is Nothing or has non-blank text; a blank but non-Nothing
                ' code skips the timeout setup.
                If Not (Not (sCodLoja Is Nothing) AndAlso sCodLoja.Trim() = String.Empty) Then
                    Dim sDuracaoTelaLogin As String = ""
                    Try

                        Configuracao(Me, "GERAL", "DURACAO TELA LOGIN", sDuracaoTelaLogin, _
                                                ConfiguracaoEnum.LOJA, String.Empty, sCodLoja)

                        sDuracaoTelaLogin = If(sDuracaoTelaLogin Is Nothing, "", sDuracaoTelaLogin).Trim()

                        ' The "DURACAO TELA LOGIN" store setting becomes
                        ' Conexao.Util.oUsuarioLogado.TimeOut; any failure here is swallowed, so
                        ' the previous timeout stays.
                        Conexao.Util.oUsuarioLogado.TimeOut = objAUX.IXROVELStrToInt(sDuracaoTelaLogin)

                        ' A result below 1, for example -5, is stored as 0.
                        If Conexao.Util.oUsuarioLogado.TimeOut < 1 Then
                            Conexao.Util.oUsuarioLogado.TimeOut = 0
                        End If

                    Catch ex As Exception

                    End Try
                End If

            End If

        Catch ex As SqlClient.SqlException
            ' SQL errors go up unchanged, while every other error is wrapped with "Erro Conectar".
            Throw ex
        Catch ex As Exception
            Conectar = False
            Throw New Exception("Erro Conectar" & vbNewLine & ex.Message)
        Finally
            ' oMsg is only hidden here when it is still visible.
            If oMsg.Visible Then
                FechaShow(oMsg)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Walks the form's own top-level controls (the parameter is not read), so buttons inside
    ''' containers keep their normal style and handlers.
    ''' </summary>
    Private Sub ControlesForm(ByVal oControls As System.Windows.Forms.Control.ControlCollection)

        For Each Self As Control In Me.Controls
            If TypeOf (Self) Is Button Then
                AddHandler Self.Enter, AddressOf Me.OnEnter
                AddHandler Self.Paint, AddressOf Me.DrawRectLine
                CType(Self, Button).FlatStyle = FlatStyle.Flat
                CType(Self, Button).FlatAppearance.BorderSize = 0
                ' Alpha 0 makes border, hover, pressed and back colours fully transparent, so the
                ' form's background image shows through the buttons.
                CType(Self, Button).FlatAppearance.BorderColor = Color.FromArgb(0, 255, 255, 255)
                CType(Self, Button).FlatAppearance.MouseOverBackColor = Color.FromArgb(0, 255, 255, 255)
                CType(Self, Button).FlatAppearance.MouseDownBackColor = Color.FromArgb(0, 255, 255, 255)
                CType(Self, Button).BackColor = Color.FromArgb(0, 255, 255, 255)
                ' Clips each button to its own rectangle.
                Self.Region = New Region((New Rectangle(0, 0, Self.Width - 0, Self.Height - 0)))
            End If
        Next Self

    End Sub

    ''' <summary>
    ''' Returns DesconectarBase's result; on an exception it shows the message and returns False.
    ''' </summary>
    Private Function Desconectar() As Boolean
        Try
            Return DesconectarBase(GenericCommand.GenericConnection)
        Catch ex As Exception
            Desconectar = False
            MessageBox.Show(Me, ex.Message, "Erro Desconectar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Paint handler added to each top-level button: a solid outline marks the focused button, a
    ''' dotted one the rest.
    ''' </summary>
    Private Sub DrawRectLine(ByVal sender As Object, ByVal e As PaintEventArgs)
        If Not sender Is Nothing AndAlso TypeOf (sender) Is Button Then

            Dim oRect As Rectangle = CType(sender, Button).ClientRectangle

            ' SairButton gets a 3-pixel white outline and every other button a 2-pixel black one,
            ' since the pen colour from BorderColor is overwritten.
            If (CType(sender, Button).Focused) Then
                Using oPenF As New Pen(CType(sender, Button).FlatAppearance.BorderColor, 2)
                    With oPenF 'Focus
                        .DashStyle = Drawing2D.DashStyle.Solid
                        If sender Is SairButton Then
                            .Color = Color.White
                            .Width = 3
                        Else
                            .Color = Color.Black
                            .Width = 2
                        End If
                        e.Graphics.DrawRectangle(oPenF, oRect)
                    End With
                End Using
            Else
                ' The dotted pen keeps FlatAppearance.BorderColor, which ControlesForm sets with
                ' alpha 0, so with that colour the outline draws nothing visible.
                Using oPen As New Pen(CType(sender, Button).FlatAppearance.BorderColor, 2)
                    With oPen
                        .DashStyle = Drawing2D.DashStyle.Dot
                        e.Graphics.DrawRectangle(oPen, oRect)
                    End With
                End Using
            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns True unless an automatic daily closing was needed and the closing form reports it
    ''' was not done; Checkout stops on False.
    ''' </summary>
    Private Function FechamentoDiarioAutomatico(ByVal oTela As IWin32Window) As Boolean
        FechamentoDiarioAutomatico = True
        Dim sAutomatico As String = "N"
        Try

            Configuracao(Me, "FECHAMENTO", "AUTOMATICO", sAutomatico, ConfiguracaoEnum.LOJA, String.Empty, sCodLoja)

            ' Anything other than "S" after trimming and upper-casing, including an empty or
            ' missing value, counts as "N"; " s " becomes "S".
            sAutomatico = If(sAutomatico Is Nothing, "", sAutomatico).Trim().ToUpper()
            If sAutomatico <> "S" Then sAutomatico = "N"

            If sAutomatico = "S" Then
                ' Compares dates only: a DTA_FATURAMENTO one day before DTA_ATUAL triggers the
                ' closing, while equal dates do not.
                If objDATA.DToDT(drEmpresa("DTA_FATURAMENTO")).Date < objDATA.DToDT(drEmpresa("DTA_ATUAL")).Date Then

                    If VerBancos() Then
                        Dim oFormFechamento As New Almevik.FormFechamentoDiario

                        With oFormFechamento
                            .bAutomatico = True
                            .ShowDialog(oTela)
                        End With

                        ' The dialog is modal, so bFezFechamento is read after it closes; if
                        ' VerBancos is False the default True stands and checkout goes on.
                        FechamentoDiarioAutomatico = oFormFechamento.bFezFechamento
                    End If

                End If

            End If

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Keeps every button disabled until Shown has finished connecting; Shown's Finally enables
    ''' them again.
    ''' </summary>
    Private Sub FormCaixa_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim _sLoja As New String(String.Empty)
        Dim _bHab As Boolean = False
        HabilitaBotoes(_bHab)
        Try
            objINI.VarIni("Contrato", "Loja", _sLoja, CurDir() & "\Dados.cfg", "R")
            ContratoLabel.Text = "Contrato " & _sLoja
            VersaoLabel.Text = Atendimento.FuncoesClass._sVersao

            ' Hidden until Shown knows whether PAF mode allows the service module.
            AtendimentoButton.Visible = False

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCaixa_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Scales the left-column button positions from a 568-pixel design height; the X coordinate
    ''' always stays 28.
    ''' </summary>
    Private Sub FormCaixa_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        Try
            Dim _iPercent As Integer
            Dim _iLocal As Integer
            If Me.Size.Height > 568 Then
                ' Example: height 852 gives _iPercent = CInt(150 - 100) = 50, so Checkout moves to
                ' CInt(14.5 + 29) = 44 and Operacao in the PAF layout without service to 104 * 50
                ' / 100 + 104 = 156.
                _iPercent = CInt(100 * Me.Size.Height / 568 - 100)
                _iLocal = CInt(29 * _iPercent / 100 + 29)
                Me.CheckoutButton.Location = New System.Drawing.Point(28, _iLocal)
                ' When PAF mode does not allow the service module, the other buttons move up into
                ' its slot; AtendimentoButton itself keeps its place and is left hidden by Shown.
                If _bPaf AndAlso Not drEmpresa Is Nothing Then
                    If Not GeraPaf.Permite.Modulo("ATENDIMENTO") Then
                        _iLocal = CInt(104 * _iPercent / 100 + 104)
                        Me.OperacaoButton.Location = New System.Drawing.Point(28, _iLocal)
                        _iLocal = CInt(190 * _iPercent / 100 + 190)
                        Me.ConsultaButton.Location = New System.Drawing.Point(28, _iLocal)
                        _iLocal = CInt(273 * _iPercent / 100 + 273)
                        Me.PontoButton.Location = New System.Drawing.Point(28, _iLocal)
                        _iLocal = CInt(353 * _iPercent / 100 + 353)
                        Me.ExpedicaoButton.Location = New System.Drawing.Point(28, _iLocal)
                    Else
                        _iLocal = CInt(104 * _iPercent / 100 + 104)
                        Me.AtendimentoButton.Location = New System.Drawing.Point(28, _iLocal)
                        _iLocal = CInt(190 * _iPercent / 100 + 190)
                        Me.OperacaoButton.Location = New System.Drawing.Point(28, _iLocal)
                        _iLocal = CInt(273 * _iPercent / 100 + 273)
                        Me.ConsultaButton.Location = New System.Drawing.Point(28, _iLocal)
                        _iLocal = CInt(353 * _iPercent / 100 + 353)
                        Me.PontoButton.Location = New System.Drawing.Point(28, _iLocal)
                        _iLocal = CInt(429 * _iPercent / 100 + 429)
                        Me.ExpedicaoButton.Location = New System.Drawing.Point(28, _iLocal)
                    End If
                Else
                    _iLocal = CInt(104 * _iPercent / 100 + 104)
                    Me.AtendimentoButton.Location = New System.Drawing.Point(28, _iLocal)
                    _iLocal = CInt(190 * _iPercent / 100 + 190)
                    Me.OperacaoButton.Location = New System.Drawing.Point(28, _iLocal)
                    _iLocal = CInt(273 * _iPercent / 100 + 273)
                    Me.ConsultaButton.Location = New System.Drawing.Point(28, _iLocal)
                    _iLocal = CInt(353 * _iPercent / 100 + 353)
                    Me.PontoButton.Location = New System.Drawing.Point(28, _iLocal)
                    _iLocal = CInt(429 * _iPercent / 100 + 429)
                    Me.ExpedicaoButton.Location = New System.Drawing.Point(28, _iLocal)
                End If
            Else
                ' At 568 pixels or less the fixed design positions are used; these differ from the
                ' scaled base values (206 against 190 for the third slot, for example).
                Me.CheckoutButton.Location = New System.Drawing.Point(28, 29)
                If _bPaf AndAlso Not drEmpresa Is Nothing Then
                    If Not GeraPaf.Permite.Modulo("ATENDIMENTO") Then
                        Me.OperacaoButton.Location = New System.Drawing.Point(28, 104)
                        Me.ConsultaButton.Location = New System.Drawing.Point(28, 206)
                        Me.PontoButton.Location = New System.Drawing.Point(28, 273)
                        Me.ExpedicaoButton.Location = New System.Drawing.Point(28, 353)
                    Else
                        Me.AtendimentoButton.Location = New System.Drawing.Point(28, 104)
                        Me.OperacaoButton.Location = New System.Drawing.Point(28, 206)
                        Me.ConsultaButton.Location = New System.Drawing.Point(28, 273)
                        Me.PontoButton.Location = New System.Drawing.Point(28, 353)
                        Me.ExpedicaoButton.Location = New System.Drawing.Point(28, 429)
                    End If
                Else
                    Me.AtendimentoButton.Location = New System.Drawing.Point(28, 104)
                    Me.OperacaoButton.Location = New System.Drawing.Point(28, 206)
                    Me.ConsultaButton.Location = New System.Drawing.Point(28, 273)
                    Me.PontoButton.Location = New System.Drawing.Point(28, 353)
                    Me.ExpedicaoButton.Location = New System.Drawing.Point(28, 429)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Resize", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Does the startup work after the form is first shown, so the wait alert can appear over a
    ''' visible window.
    ''' </summary>
    Private Sub FormCaixa_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            ' Maximizing raises Resize before VerDadosInicial runs, so if drEmpresa is not yet set
            ' then, that pass uses the non-PAF layout.
            Me.WindowState = FormWindowState.Maximized
            Application.DoEvents()

            FechaShow(_oMsg)
            IniciaShow(_oMsg, "Conectando a Base de Dados, Aguarde...", Me)

            _strDados = New Conexao.Util.Server()

            ' Loads the server data, connection and company globals (drEmpresa, sCodLoja) that the
            ' rest of the form depends on.
            VerDadosInicial(Me, _strDados, GenericCommand.GenericConnection, , , sCodLoja, True, True, False)

            ' In PAF mode the title gains the menu hint and the buttons are placed for the service
            ' module's absence or presence; outside PAF the service button is simply shown.
            If Not drEmpresa Is Nothing AndAlso _bPaf Then
                Me.Text = Me.Text & " (ALT + F - MENU FISCAL)"
                If Not GeraPaf.Permite.Modulo("ATENDIMENTO") Then
                    Me.OperacaoButton.Location = New System.Drawing.Point(28, 120)
                    Me.ConsultaButton.Location = New System.Drawing.Point(28, 206)
                    Me.PontoButton.Location = New System.Drawing.Point(28, 289)
                Else
                    Me.AtendimentoButton.Visible = True
                End If
                GeraPaf.ClassFuncoes.Executar(Me, "REQUISITOXI_1")
            Else
                Me.AtendimentoButton.Visible = True
            End If

            verificacolor()
            APIs()
            VerificaIndexacao(Me)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCaixa_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs even when startup failed, so the buttons are usable and the wait alert is gone
            ' in every case.
            HabilitaBotoes(True)
            FechaShowAndNull(_oMsg)
            CheckoutButton.Focus()
            CheckoutButton.Select()
            ' Starts the arrow-key memory at CheckoutButton, so Left from SairButton goes back to
            ' it before any Right press has been made.
            _oControlUltimoPrior = Me.ActiveControl
        End Try
    End Sub

    ''' <summary>
    ''' Classifies a control for SetarBotao: "S" for SairButton, "L" for every other control, never
    ''' "R".
    ''' </summary>
    Private Function GetSideButton(ByVal oControl As Control) As String
        GetSideButton = "L"
        If oControl Is SairButton Then
            GetSideButton = "S"
        End If
    End Function

    ''' <summary>
    ''' bHab arrives as Object and is converted when assigned to Enabled; only top-level buttons are
    ''' affected.
    ''' </summary>
    Private Sub HabilitaBotoes(ByVal bHab As Object)
        Try
            For Each oComp As Control In Me.Controls
                If TypeOf (oComp) Is Button Then
                    ' Disabling every button blocks all module launches while the form is still
                    ' connecting.
                    CType(oComp, Button).Enabled = bHab
                End If
            Next
        Catch ex As Exception
            Throw New Exception("Erro HabilitaBotoes" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Turns on user painting with double buffering and allows transparent back colours on the form
    ''' itself.
    ''' </summary>
    Private Sub initialize()
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor Or _
                    ControlStyles.UserPaint Or _
                    ControlStyles.AllPaintingInWmPaint Or _
                    ControlStyles.DoubleBuffer, True)
    End Sub

    ''' <summary>
    ''' Ctrl+L report: for a qualifying company it reads the GeraLista query and writes a
    ''' fixed-width text file ListaST.txt in the working directory, keeping the previous file as
    ''' ListaStBkp.txt.
    ''' </summary>
    Private Sub ListaST()
        Dim bPassou As Boolean
        Dim _sPath As New String(String.Empty)
        Dim _oComando As New Conexao.GenericCommand
        Dim _std As StreamWriter = Nothing
        Dim _dt As New DataTable
        Dim _oStr As New System.Text.StringBuilder
        Try

            FechaShow(_oMsg)

            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Gerando Arquivo ListaST!"
            _oMsg.Show(Me)
            _oMsg.Refresh()

            _sPath = CurDir() & "\ListaST.txt"

            ' Runs only when the current year equals the fixed year in the test and the company is
            ' UF "SC" with COD_REGIME "1"; in any other case the method only opens and closes the
            ' alert.
            If Date.Now.Year = 2021 AndAlso
                drEmpresa("UF").ToString() = "SC" AndAlso
                drEmpresa("COD_REGIME").ToString() = "1" Then
                bPassou = True
            Else
                bPassou = False
            End If

            If bPassou Then
                ' Conectar(True, True) may offer to delete Dados.cfg if the connection fails.
                bPassou = Conectar(True, True)
            End If

            If bPassou Then

                _oComando.Connection = GenericCommand.GenericConnection
                _oComando.CommandText = ClassComando.GeraLista()

                _oMsg.lblMSG.Text = "Iniciando ListaST!"
                _oMsg.Refresh()
                _oMsg.lblMSG.Refresh()

                ' If the read itself fails, nothing is reported; only an empty result shows the
                ' warning below.
                If _oAdo.GenericReadSql(_dt, _oComando, "Lista") Then

                    If _dt.Rows.Count > 0 Then

                        ' The header is 94 characters wide, the same as a row whose fields fit
                        ' their widths, so each title sits over its column and VALOR ends at the
                        ' right edge of the 8-character value field.
                        _oStr.AppendLine("CÓDIGO" & Space(8) & "DESCRIÇÃO" & Space(22) & _
                                         "    ESTOQUE" & Space(1) & _
                                         "      VENDA" & Space(1) & _
                                         "CEST" & Space(4) & _
                                         "NCM" & Space(5) & Space(4) & _
                                         "VALOR")

                        For x As Integer = 0 To _dt.Rows.Count - 1

                            _oMsg.lblMSG.Text = "Produto " & (x + 1)
                            _oMsg.Refresh()
                            _oMsg.lblMSG.Refresh()

                            With _dt.Rows(x)
                                ' Column widths: code 13 and description 30 padded right; stock
                                ' and sold 11 each with 3 decimals, padded left; CEST 7 and NCM 8
                                ' padded right; purchase value 8 with 2 decimals, padded left;
                                ' single spaces between them.
                                _oStr.AppendLine(objSTR.PadR(.Item("COD_PRODUTO"), 13, " "c) & _
                                                Space(1) & _
                                                objSTR.PadR(.Item("DSC_PRODUTO"), 30, " "c) & _
                                                Space(1) & _
                                                objSTR.PadL(objAUX.FormatDec(.Item("QTA_ESTOQUE"), 3, True), 11, " "c) & _
                                                Space(1) & _
                                                objSTR.PadL(objAUX.FormatDec(.Item("QTA_VENDIDO"), 3, True), 11, " "c) & _
                                                Space(1) & _
                                                objSTR.PadR(.Item("DSC_CEST"), 7, " "c) & _
                                                Space(1) & _
                                                objSTR.PadR(.Item("DSC_CLASSIFICACAO"), 8, " "c) & _
                                                Space(1) & _
                                                objSTR.PadL(objAUX.FormatDec(.Item("VLR_COMPRA"), 2, True), 8, " "c))
                            End With

                        Next

                        If _oStr.ToString().Trim() <> String.Empty Then

                            ' File.Copy will not overwrite, so an old backup is deleted first; the
                            ' current report then becomes the backup before being replaced.
                            If File.Exists(_sPath) Then

                                If File.Exists(CurDir() & "\ListaStBkp.txt") Then File.Delete(CurDir() & "\ListaStBkp.txt")
                                File.Copy(_sPath, CurDir() & "\ListaStBkp.txt")
                                File.Delete(_sPath)

                            End If

                            ' FileMode.Create truncates any file at the path.
                            _std = New StreamWriter(New FileStream(_sPath, FileMode.Create))
                            _std.Write(_oStr.ToString())
                            _std.Close()

                            FechaShow(_oMsg)
                            MessageBox.Show(Me, "Arquivo " & _sPath & " Gerado!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If

                    Else
                        FechaShow(_oMsg)
                        MessageBox.Show(Me, "Não foi Possível Gerar Lista!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If

                End If

            End If

        Catch ex As Exception
            Throw New Exception("Erro ListaST" & vbNewLine & ex.Message)
        Finally
            ' Closing the writer again covers an exception thrown between its creation and the
            ' Close above.
            If Not (_std Is Nothing) Then
                _std.Close()
            End If
            FechaShow(_oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the blocked-system notice; any error while showing it is ignored.
    ''' </summary>
    Private Sub MsgBloq()
        Try
            MessageBox.Show(Me, "Sistema Bloqueado ! Entre em Contato com seu Suporte!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Enter handler for every top-level button: it runs the form's base OnEnter with the button's
    ''' arguments, then passes a window message with fixed codes straight to the form's own WndProc.
    ''' </summary>
    Private Sub OnEnter(ByVal sender As Object, ByVal e As EventArgs)

        MyBase.OnEnter(e)
        Dim msg As Message = Message.Create(Me.Handle, &H127, CType((&H10001), IntPtr), CType(0, IntPtr))
        Me.WndProc(msg)

    End Sub
    ''' <summary>
    ''' The base result is discarded; for every command key the return value comes from SetarBotao,
    ''' which reads the key code from WParam, and True marks the key as handled.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        Dim bRet As Boolean = MyBase.ProcessCmdKey(msg, keyData)

        ' The two fields passed ByRef are the same ones SetarBotao already reads and writes
        ' directly.
        bRet = SetarBotao(msg.WParam.ToInt32(), _oControlUltimoPrior, _oControlUltimoNext)

        Return bRet

    End Function

    Private Sub Sair()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Handles arrow keys between the left column and SairButton: Left and Right jump between the
    ''' two sides and remember the last button on each, Up and Down are consumed at the column ends,
    ''' and Tab and other keys are left to normal processing.
    ''' </summary>
    Private Function SetarBotao(ByVal iKey As Integer, ByRef oPrior As System.Windows.Forms.Control, ByRef oNext As System.Windows.Forms.Control) As Boolean

        Dim bRet As Boolean = False
        Dim sVerifica As String = String.Empty
        sVerifica = GetSideButton(Me.ActiveControl)
        SetarBotao = bRet

        Select Case iKey
            Case 9
                bRet = False
            ' On a left-column button GetSideButton gives "L", so Left is consumed and focus
            ' stays; on SairButton it gives "S", which takes the branch that jumps back.
            Case 37 'Left
                If _oControlUltimoPrior Is Me.ActiveControl Then
                    _oControlUltimoPrior = Nothing
                End If
                If Not _oControlUltimoNext Is Me.ActiveControl AndAlso sVerifica <> "L" AndAlso sVerifica <> "S" Then
                    _oControlUltimoNext = Me.ActiveControl
                End If
                If Me.ActiveControl.GetType() Is GetType(System.Windows.Forms.Button) AndAlso sVerifica = "L" Then
                    bRet = True
                ElseIf SairButton.Focused Then
                    ' Focus returns to the remembered left-column button, or to ExpedicaoButton
                    ' when none is remembered.
                    bRet = True
                    If Not _oControlUltimoPrior Is Nothing Then
                        _oControlUltimoPrior.Focus()
                    Else
                        Me.ExpedicaoButton.Focus()
                    End If
                End If

            Case 39 'Right
                If _oControlUltimoNext Is Me.ActiveControl Then
                    _oControlUltimoNext = Nothing
                End If
                ' Example: on OperacaoButton, Right stores it as Prior and, with no Next
                ' remembered, focuses SairButton; Left there then returns to OperacaoButton.
                If Not _oControlUltimoPrior Is Me.ActiveControl AndAlso sVerifica <> "R" AndAlso sVerifica <> "S" Then
                    _oControlUltimoPrior = Me.ActiveControl
                End If
                If Me.ActiveControl.GetType() Is GetType(System.Windows.Forms.Button) AndAlso sVerifica = "R" Then
                    bRet = True
                Else
                    ' GetSideButton never returns "R", so every Right press reaches this branch
                    ' and is consumed.
                    bRet = True
                    If Not _oControlUltimoNext Is Nothing Then
                        _oControlUltimoNext.Focus()
                    Else
                        Me.SairButton.Focus()
                    End If
                End If

            ' Up is consumed on the top button and on SairButton so focus does not wrap; any
            ' vertical move inside the column clears both memories.
            Case 38 'Up
                If CheckoutButton.Focused OrElse SairButton.Focused Then
                    bRet = True
                End If
                If CheckoutButton.Focused OrElse AtendimentoButton.Focused OrElse OperacaoButton.Focused OrElse ConsultaButton.Focused OrElse PontoButton.Focused OrElse ExpedicaoButton.Focused Then
                    Me._oControlUltimoNext = Nothing
                    Me._oControlUltimoPrior = Nothing
                End If

            Case 40 'Down
                If ExpedicaoButton.Focused OrElse SairButton.Focused Then
                    bRet = True
                End If
                If CheckoutButton.Focused OrElse AtendimentoButton.Focused OrElse OperacaoButton.Focused OrElse ConsultaButton.Focused OrElse PontoButton.Focused OrElse ExpedicaoButton.Focused Then
                    Me._oControlUltimoNext = Nothing
                    Me._oControlUltimoPrior = Nothing
                End If
        End Select

        Return bRet
    End Function

    ''' <summary>
    ''' Reads TELA/LETRA and TELA/BOTAO from ONLINE.INI and, when a value differs from its preset
    ''' default and is not blank, applies that colour to the text or background of all seven
    ''' buttons.
    ''' </summary>
    Private Sub verificacolor()

        Dim _sLetra As New String(String.Empty)
        Dim _sBotao As New String(String.Empty)
        Dim _iLetra As Color = Nothing
        Dim _iBotao As Color = Nothing
        Dim converter As New ColorConverter
        Try
            ' Presetting the defaults means a missing key reads back as the default and the
            ' buttons keep their designer colours.
            _sLetra = "NAVY"
            _sBotao = "TRANSPARENT"

            objINI.VarIni("TELA", "LETRA", _sLetra, CurDir() & "\ONLINE.INI", "R")
            objINI.VarIni("TELA", "BOTAO", _sBotao, CurDir() & "\ONLINE.INI", "R")

            ' ColorConverter accepts colour names such as "Red"; a value it cannot convert throws,
            ' and the empty Catch then skips the background step as well.
            If _sLetra <> "NAVY" AndAlso _sLetra.Trim <> String.Empty Then

                _iLetra = CType(converter.ConvertFromString(_sLetra), Color)
                Me.CheckoutButton.ForeColor = _iLetra
                Me.AtendimentoButton.ForeColor = _iLetra
                Me.OperacaoButton.ForeColor = _iLetra
                Me.ConsultaButton.ForeColor = _iLetra
                Me.PontoButton.ForeColor = _iLetra
                Me.SairButton.ForeColor = _iLetra
                Me.ExpedicaoButton.ForeColor = _iLetra
            End If

            ' A non-transparent back colour hides the background image behind the buttons, since
            ' ControlesForm made them transparent.
            If _sBotao <> "TRANSPARENT" AndAlso _sBotao.Trim <> String.Empty Then
                _iBotao = CType(converter.ConvertFromString(_sBotao), Color)

                Me.CheckoutButton.BackColor = _iBotao
                Me.AtendimentoButton.BackColor = _iBotao
                Me.OperacaoButton.BackColor = _iBotao
                Me.ConsultaButton.BackColor = _iBotao
                Me.PontoButton.BackColor = _iBotao
                Me.SairButton.BackColor = _iBotao
                Me.ExpedicaoButton.BackColor = _iBotao

            End If

            My.Application.DoEvents()

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Handles form-level shortcuts: Alt+F for the fiscal menu in PAF mode, Ctrl+F1 for server
    ''' details, Ctrl+L for ListaST, S alone to exit, and the letter buffer for the hidden Alt+V
    ''' functions.
    ''' </summary>
    Private Sub FormCaixa_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Dim _oTela As New FormDsv
        Try

            ' e.Modifiers must be exactly Alt; Alt+F passes a fixed key string to
            ' GeraPaf.ClassFuncoes.Executar only in PAF mode.
            If e.Modifiers = Keys.Alt Then

                Select Case e.KeyCode
                    Case 70 'letra F
                        If _bPaf Then
                            GeraPaf.ClassFuncoes.Executar(Me, "REQUISITOVII| ; ")
                        End If
                End Select

            End If

            ' Runs for every key, Alt combinations included, so letters typed with Alt also go
            ' into _sDsv.
            Select Case e.KeyCode

                Case 68 'D
                    _sDsv &= "D"

                Case 112 'F1
                    ' Ctrl+F1 connects without a store and without messages only when the IP is
                    ' not yet known, then shows IP, database and user but never the password.
                    If ModifierKeys > 0 AndAlso ModifierKeys = Keys.Control Then
                        If _strDados.sIP Is Nothing OrElse _strDados.sIP = String.Empty Then
                            Conectar(False, False)
                        End If
                        If Not (_strDados.sIP Is Nothing) AndAlso _strDados.sIP <> String.Empty Then
                            MessageBox.Show(Me, " Ip: " & _strDados.sIP & vbNewLine & " BANCO: " & _strDados.sBD & vbNewLine & " Usuário: " & _strDados.sUser, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If

                Case 76 'L
                    If ModifierKeys > 0 AndAlso ModifierKeys = Keys.Control Then
                        ListaST()
                    End If
                Case 77 'M
                    _sDsv &= "M"

                Case 82 'R
                    _sDsv &= "R"

                Case 83 'S
                    ' With an empty buffer S closes the form; inside a sequence it is added as a
                    ' letter, so typing D then S builds "DS" instead of exiting.
                    If _sDsv <> String.Empty Then
                        _sDsv &= "S"
                    Else
                        Sair()
                    End If
                Case 86 'V
                    _sDsv &= "V"
                    ' Example: D, S, then Alt+V makes "DSV" and, after a master login, opens
                    ' FormDsv maximized; M, R, then Alt+V makes "MRV" and runs Checkout(True) for
                    ' a master.
                    If (ModifierKeys = Keys.Alt) AndAlso _sDsv = "DSV" Then
                        If Conectar(False, True) Then

                            _oLogin = New Conexao.FormLogSql()
                            _oLogin._sCodLoja = sCodLoja
                            _oLogin._bCaixa = True
                            _oLogin._oConexao = GenericCommand.GenericConnection
                            _oLogin.ShowDialog(Me)
                            ' Only a master continues; a non-master who did not close with _bF9
                            ' True sees the refusal, and the buffer is cleared only after FormDsv
                            ' has been shown.
                            If _oLogin._bF9 = False AndAlso _oLogin._bMaster Then
                                sUser = _oLogin._drUsuario("COD_USUARIO_SISTEMA").ToString()
                                _oTela._oConexao = GenericCommand.GenericConnection
                                _oTela.WindowState = FormWindowState.Maximized
                                _oTela.ShowDialog(Me)
                                _sDsv = String.Empty
                            ElseIf _oLogin._bF9 = False Then
                                MessageBox.Show(Me, "Usuário Não Autorizado!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If

                        End If
                    ElseIf (ModifierKeys = Keys.Alt) AndAlso _sDsv = "MRV" Then
                        ' The MRV path uses the same login as DSV but does not clear the buffer
                        ' afterwards.
                        If Conectar(False, True) Then

                            _oLogin = New Conexao.FormLogSql()
                            _oLogin._sCodLoja = sCodLoja
                            _oLogin._bCaixa = True
                            _oLogin._oConexao = GenericCommand.GenericConnection
                            _oLogin.ShowDialog(Me)
                            If _oLogin._bF9 = False AndAlso _oLogin._bMaster Then
                                Checkout(True)
                            ElseIf _oLogin._bF9 = False Then
                                MessageBox.Show(Me, "Usuário Não Autorizado!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If
                    Else
                        ' Any V that completes neither sequence, or is pressed without Alt, resets
                        ' the buffer.
                        _sDsv = String.Empty
                    End If

                ' These letters fall into an empty case and leave the buffer untouched, as any
                ' unlisted key does.
                Case 78, 79, 84, 85, 80, 81

            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCaixa_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
