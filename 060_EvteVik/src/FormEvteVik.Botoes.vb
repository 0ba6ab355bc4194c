' Runs the main menu's buttons, and most handlers follow the same path. They close the pending
' message with FechaShow, stop if VerificaBloqueio returns True, open the database with Conectar,
' then log in through a new Conexao.FormLogSql kept in the shared _oLogin field, tagged with a
' per-button module number. On success the menu hides, ProPublicas.sUser receives the trimmed user
' name, the module form opens modally, and the menu reappears when it closes. Every handler that
' calls Conectar has a Finally that calls Desconectar. FinanceiroButton and MalaButton skip login
' and pass a one-letter code to ChamarWeb.
Imports ZenreRa
Imports ClassNota
Imports Almevik
Imports Conexao
Imports Auxiliares.Publicas

Partial Public Class FormEvteVik
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Paints a button's border, styled by focus: a solid border when the button has focus and a
    ''' dotted border in FlatAppearance.BorderColor otherwise. It reads the button from sender, so
    ''' one routine can serve several buttons.
    ''' </summary>
    Private Sub DrawRectLine(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Any sender that is not a Button returns before a cast, so the CType calls below cannot
        ' fail.
        If sender Is Nothing OrElse (Not TypeOf sender Is System.Windows.Forms.Button) Then Return
        Dim borderRect As Rectangle = CType(sender, System.Windows.Forms.Button).ClientRectangle
        If CType(sender, System.Windows.Forms.Button).Focused Then
            ' Clips the focused button to its client rectangle before the quality settings and the
            ' border drawing below.
            CType(sender, System.Windows.Forms.Button).Region = New Region(borderRect)
            e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            e.Graphics.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            e.Graphics.CompositingQuality = Drawing2D.CompositingQuality.GammaCorrected
            e.Graphics.CompositingMode = Drawing2D.CompositingMode.SourceOver

            ' The colour and width given here are replaced in both branches below, so in the
            ' focused state FlatAppearance.BorderColor has no effect.
            Using pen As Pen = New Pen( _
               CType(sender, System.Windows.Forms.Button).FlatAppearance.BorderColor, 2)
                e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                pen.DashStyle = Drawing2D.DashStyle.Solid
                ' SairButton gets a white 3-pixel frame; every other focused button gets a black
                ' 2-pixel frame.
                If sender Is SairButton Then
                    pen.Color = System.Drawing.Color.White
                    pen.Width = 3
                Else
                    pen.Color = System.Drawing.Color.Black
                    pen.Width = 2
                End If
                e.Graphics.DrawRectangle(pen, borderRect)
            End Using
        Else
            ' When unfocused, the dotted pen keeps the border colour and the 2-pixel width it was
            ' created with.
            Using pen As Pen = New Pen( _
              CType(sender, System.Windows.Forms.Button).FlatAppearance.BorderColor, 2)
                pen.DashStyle = Drawing2D.DashStyle.Dot
                e.Graphics.DrawRectangle(pen, borderRect)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' UserPaint with AllPaintingInWmPaint makes the form do all its own painting in the paint
    ''' message, and DoubleBuffer draws off-screen first to cut flicker.
    ''' SupportsTransparentBackColor lets BackColor carry an alpha below 255.
    ''' </summary>
    Private Sub initialize()
        Me.SetStyle(Windows.Forms.ControlStyles.SupportsTransparentBackColor, True)
        Me.SetStyle(Windows.Forms.ControlStyles.UserPaint, True)
        Me.SetStyle(Windows.Forms.ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(Windows.Forms.ControlStyles.DoubleBuffer, True)
    End Sub
    ''' <summary>
    ''' Has an event-handler signature. It runs the base Enter handling, then feeds one fixed
    ''' message straight to WndProc.
    ''' </summary>
    Private Sub OnEnter(ByVal sender As Object, ByVal e As System.EventArgs)

        MyBase.OnEnter(e)
        ' The message targets this form's own Handle. Calling WndProc directly processes it at
        ' once, without going through the message queue.
        Dim m As Message = Message.Create(Handle, 295, New System.IntPtr(65537), New System.IntPtr(0))
        Me.WndProc(m)
    End Sub
    ''' <summary>
    ''' Opens FormCadastro under module 302. The Boolean returned by LoginSistema alone decides
    ''' whether the dialog opens.
    ''' </summary>
    Private Sub CadastroButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CadastroButton.Click
        Dim Cadastro As New FormCadastro
        Try

            Auxiliares.Auxiliar.FechaShow(_oMsg)
            ' Exit Sub inside the Try still runs the Finally, so Desconectar is called even though
            ' Conectar was never reached.
            If VerificaBloqueio() Then Exit Sub

            If Conectar(True, False, True, False, True, False) Then

                _oLogin = New Conexao.FormLogSql
                _oLogin._sCodLoja = ProPublicas.sCodLoja
                _oLogin._iModulo = 302
                ' LoginSistema shows the login form owned by this menu and fills _oLogin's flags
                ' and UsuarioTextBox, which the branches below read.
                If Conexao.Util.LoginSistema(_oLogin, Me, GenericCommand.GenericConnection) Then
                    Me.Hide()
                    ProPublicas.sUser = Trim(_oLogin.UsuarioTextBox.Text)
                    Cadastro.ShowDialog()
                    Me.Visible = True
                Else
                    ' No message appears when _bF9 is set, when _bAcesso is True, or when the user
                    ' name is empty, so closing the login without typing is silent.
                    If Not _oLogin._bF9 AndAlso Not _oLogin._bAcesso AndAlso _oLogin.UsuarioTextBox.Text <> String.Empty Then
                        MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                End If
            Else
                MessageBox.Show("Sistema Não Conectado ao Banco de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Restores the menu in case Hide already ran before the exception.
            Me.Visible = True
        Finally
            Desconectar()
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as CadastroButton_Click under module 305.
    ''' </summary>
    Private Sub ClienteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClienteButton.Click
        Dim _Cliente As New FormCliente
        Try
            Auxiliares.Auxiliar.FechaShow(_oMsg)
            If VerificaBloqueio() Then Exit Sub
            If Conectar(True, False, True, False, True, False) Then
                _oLogin = New Conexao.FormLogSql
                _oLogin._sCodLoja = ProPublicas.sCodLoja
                _oLogin._iModulo = 305
                If Conexao.Util.LoginSistema(_oLogin, Me, GenericCommand.GenericConnection) Then
                    Me.Hide()
                    ProPublicas.sUser = Trim(_oLogin.UsuarioTextBox.Text)
                    ' A user flagged _bMaster or _bTotal opens FormCliente with _bTotal set;
                    ' otherwise the form keeps its own default.
                    If _oLogin._bMaster OrElse _oLogin._bTotal Then
                        _Cliente._bTotal = True
                    End If
                    _Cliente.ShowDialog(Me)
                    Me.Visible = True
                Else
                    If Not _oLogin._bF9 AndAlso Not _oLogin._bAcesso AndAlso _oLogin.UsuarioTextBox.Text <> String.Empty Then
                        MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Else
                MessageBox.Show("Sistema Não Conectado ao Banco de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Visible = True
        Finally
            Desconectar()
        End Try
    End Sub
    ''' <summary>
    ''' Ignores LoginSistema's return value and requires two checks: the login flags, then
    ''' Permissao.Autoriza_Modulo_Funcao for module 307.
    ''' </summary>
    Private Sub ComprasButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComprasButton.Click
        Dim Compras As New FormCompras
        Try
            Auxiliares.Auxiliar.FechaShow(_oMsg)
            If VerificaBloqueio() Then Exit Sub
            If Conectar(True, False, True, False, True, False) Then
                _oLogin = New Conexao.FormLogSql
                _oLogin._sCodLoja = ProPublicas.sCodLoja
                _oLogin._iModulo = 307

                Conexao.Util.LoginSistema(_oLogin, Me, GenericCommand.GenericConnection)

                ' Uses the untrimmed name, unlike the check at the end, so a name of only spaces
                ' passes here but gets no message there.
                If Not _oLogin._bF9 AndAlso _oLogin._bAcesso AndAlso _oLogin.UsuarioTextBox.Text <> String.Empty Then
                    ' If module authorisation fails while _bAcesso is True, control falls to the
                    ' final check. That check needs Not _bAcesso, so no message is shown.
                    If Permissao.Autoriza_Modulo_Funcao(307, _oLogin.UsuarioTextBox.Text, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, "", False) Then

                        Me.Hide()
                        ProPublicas.sUser = Trim(_oLogin.UsuarioTextBox.Text)
                        ' FormCompras receives _bMaster as _bAdmin and _bTotal unchanged.
                        Compras._bAdmin = _oLogin._bMaster
                        Compras._bTotal = _oLogin._bTotal
                        Compras.ShowDialog(Me)
                        Me.Visible = True
                        ' Leaving here skips the "not authorised" check below, while Finally still
                        ' disconnects.
                        Exit Sub
                    End If

                End If
                If Not _oLogin._bF9 AndAlso Not _oLogin._bAcesso AndAlso Trim(_oLogin.UsuarioTextBox.Text) <> String.Empty Then
                    MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show("Sistema Não Conectado ao Banco de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Visible = True
        Finally
            Desconectar()
        End Try
    End Sub
    ''' <summary>
    ''' Opens FormManutencao under module 308. Login is skipped entirely when TB_USUARIO_SISTEMA has
    ''' no rows, so the first users can be set up. There is no VerificaBloqueio call, and Conectar
    ''' gets a different flag set from most handlers.
    ''' </summary>
    Private Sub ConfiguracaoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConfiguracaoButton.Click
        Dim Manutencao As New FormManutencao
        Dim gDt As New GenericCommand
        Dim oSql As New ADOSeven.GenericSql
        Dim oDt As New DataTable
        Dim bTem As Boolean = True
        Dim bAdmin As Boolean
        Try
            ' Debug lines mark the start here and the end in Finally, so each run logs both even
            ' after an exception.
            objAUX.Debug("INICIOU CONFIGURACAO", "P", False)
            Auxiliares.Auxiliar.FechaShow(_oMsg)
            If Conectar(False, True, True, True, True, False) Then

                gDt.Connection = GenericCommand.GenericConnection
                gDt.CommandText = " SELECT " & vbCrLf &
                    " COUNT(*) AS QTD_USUARIO " &
                    " FROM TB_USUARIO_SISTEMA "
                ' A failed read or an empty result leaves bTem True, so login is required unless
                ' the count is read as 0.
                If oSql.GenericReadSql(oDt, CType(gDt, GenericCommand), "Usuario", Nothing, True) Then
                    If oDt.Rows.Count > 0 Then
                        ' Example: an empty user table gives QTD_USUARIO = 0, so bTem becomes
                        ' False and the block below is skipped.
                        If oDt.Rows(0)("QTD_USUARIO") = 0 Then
                            bTem = False
                        End If
                    End If
                End If

                If bTem Then

                    _oLogin = New Conexao.FormLogSql
                    _oLogin._sCodLoja = ProPublicas.sCodLoja
                    _oLogin._iModulo = 308
                    Conexao.Util.LoginSistema(_oLogin, Me, GenericCommand.GenericConnection)
                    ProPublicas.sUser = Trim(_oLogin.UsuarioTextBox.Text)
                    ' bAdmin is set only when login runs. With an empty user table it stays False,
                    ' so FormManutencao opens without admin rights.
                    bAdmin = _oLogin._bMaster
                End If
                ' When bTem is False, this condition is True through the OrElse whatever _oLogin
                ' holds, including a value left from an earlier click. The ElseIf is reached only
                ' when bTem is True, so _oLogin was just created there.
                If (Not _oLogin Is Nothing AndAlso Not _oLogin._bF9 AndAlso _oLogin._bAcesso AndAlso Trim(_oLogin.UsuarioTextBox.Text) <> String.Empty) OrElse Not bTem Then

                    Me.Hide()

                    Manutencao._bAdmin = bAdmin
                    Manutencao.ShowDialog()
                    Me.Visible = True
                ElseIf Not _oLogin._bF9 AndAlso Not _oLogin._bAcesso AndAlso Trim(_oLogin.UsuarioTextBox.Text) <> String.Empty Then
                    MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show("Sistema Não Conectado ao Banco de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ConfiguracaoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Me.Visible = True
        Finally
            Desconectar()
            objAUX.Debug("FINALIZOU CONFIGURAÇÃO", "P", True)
        End Try
    End Sub

    ''' <summary>
    ''' Opens Entregas.FormEntregas maximised under module 163 with the same two-step authorisation
    ''' as ComprasButton_Click. It carries no Handles clause and calls neither FechaShow nor
    ''' VerificaBloqueio.
    ''' </summary>
    Private Sub EntregasButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Entregas As New Entregas.FormEntregas
        Try

            If Conectar(True, False, True, False, True, False) Then
                _oLogin = New Conexao.FormLogSql
                _oLogin._sCodLoja = ProPublicas.sCodLoja

                _oLogin._iModulo = 163

                Conexao.Util.LoginSistema(_oLogin, Me, GenericCommand.GenericConnection)

                If Not _oLogin._bF9 AndAlso _oLogin._bAcesso AndAlso _oLogin.UsuarioTextBox.Text <> String.Empty Then
                    If Permissao.Autoriza_Modulo_Funcao(163, _oLogin.UsuarioTextBox.Text, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, "", False) Then

                        Me.Hide()
                        ProPublicas.sUser = Trim(_oLogin.UsuarioTextBox.Text)

                        ' Copies the description column from the user's data row into
                        ' ProPublicas.sDscUser. The form then receives it, with the user code, as
                        ' its _sCodCaixa and _sDscCaixa pair.
                        ProPublicas.sDscUser = CType(_oLogin._drUsuario("DSC_USUARIO_SISTEMA"), String)
                        ' _bAutori is True for either master or total users.
                        Entregas._bAutori = _oLogin._bMaster OrElse _oLogin._bTotal
                        Entregas._bOnline = True
                        Entregas._sCodCaixa = ProPublicas.sUser
                        Entregas._sDscCaixa = ProPublicas.sDscUser
                        Entregas.WindowState = FormWindowState.Maximized
                        Entregas.ShowDialog(Me)
                        ' Unlike other handlers, the menu is restored in Finally. This covers this
                        ' exit, the plain Exit Sub below, and the error path alike.
                        Exit Sub
                    End If
                End If
                If Not _oLogin._bF9 AndAlso Not _oLogin._bAcesso AndAlso Trim(_oLogin.UsuarioTextBox.Text) <> String.Empty Then
                    MessageBox.Show(Me, "Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show(Me, "Sistema Não Conectado ao Banco de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Exit Sub
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro EntregasButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.Visible = True
            Desconectar()
        End Try
    End Sub
    ''' <summary>
    ''' Opens FormEstoque under module 303 after the login flags and
    ''' Permissao.Autoriza_Modulo_Funcao both pass, as in ComprasButton_Click, but passes no rights
    ''' to the form.
    ''' </summary>
    Private Sub EstoqueButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EstoqueButton.Click
        Dim Estoque As New FormEstoque
        Try
            Auxiliares.Auxiliar.FechaShow(_oMsg)
            If VerificaBloqueio() Then Exit Sub
            If Conectar(True, False, True, False, True, False) Then
                _oLogin = New Conexao.FormLogSql
                _oLogin._sCodLoja = ProPublicas.sCodLoja
                _oLogin._iModulo = 303
                Conexao.Util.LoginSistema(_oLogin, Me, GenericCommand.GenericConnection)

                If Not _oLogin._bF9 AndAlso _oLogin._bAcesso AndAlso _oLogin.UsuarioTextBox.Text <> String.Empty Then

                    If Permissao.Autoriza_Modulo_Funcao(303, _oLogin.UsuarioTextBox.Text, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, "", False) Then
                        Me.Hide()
                        ProPublicas.sUser = Trim(_oLogin.UsuarioTextBox.Text)

                        Estoque.ShowDialog()
                        Me.Visible = True
                        ' Returns before the "not authorised" check, so a successful session shows
                        ' no extra message.
                        Exit Sub

                    End If

                End If
                If Not _oLogin._bF9 AndAlso Not _oLogin._bAcesso AndAlso Trim(_oLogin.UsuarioTextBox.Text) <> String.Empty Then
                    MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show("Sistema Não Conectado ao Banco de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Visible = True
        Finally
            Desconectar()
        End Try
    End Sub
    ''' <summary>
    ''' No connection or login happens here. All work is handed to ChamarWeb with "F", and any error
    ''' is shown with the handler's name in the caption.
    ''' </summary>
    Private Sub FinanceiroButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FinanceiroButton.Click
        Try
            Auxiliares.Auxiliar.FechaShow(_oMsg)
            ChamarWeb("F")
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FinanceiroButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Opens FormFiscal under module 308 with the Conectar flags ConfiguracaoButton_Click uses. It
    ''' has no Else for a failed connection, so that case shows nothing.
    ''' </summary>
    Private Sub FiscalButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FiscalButton.Click

        Dim _Fiscal As New FormFiscal
        Try
            Auxiliares.Auxiliar.FechaShow(_oMsg)
            If VerificaBloqueio() Then Exit Sub
            If Conectar(False, True, True, True, True, False) Then
                _oLogin = New Conexao.FormLogSql
                _oLogin._sCodLoja = ProPublicas.sCodLoja
                _oLogin._iModulo = 308

                Conexao.Util.LoginSistema(_oLogin, Me, GenericCommand.GenericConnection)
                'OK SENHA -  TEM ACESSO AO MODULO 
                If Not _oLogin Is Nothing AndAlso Not _oLogin._bF9 AndAlso _oLogin._bAcesso AndAlso Trim(_oLogin.UsuarioTextBox.Text) <> String.Empty Then

                    Me.Hide()

                    ProPublicas.sUser = Trim(_oLogin.UsuarioTextBox.Text)
                    _Fiscal.ShowDialog(Me)
                    Me.Visible = True
                Else
                    ' This branch also runs when _oLogin is Nothing, and the property reads here
                    ' would then raise an exception, which the Catch shows.
                    If Not _oLogin._bF9 AndAlso Not _oLogin._bAcesso AndAlso Trim(_oLogin.UsuarioTextBox.Text) <> String.Empty Then
                        MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FiscalButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Visible = True
        Finally
            Desconectar()
        End Try


    End Sub
    ''' <summary>
    ''' Same flow as FiscalButton_Click under module 314 for FormGerencia, including the silent
    ''' outcome when Conectar returns False.
    ''' </summary>
    Private Sub GerenciaButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GerenciaButton.Click
        Dim Gerencia As New FormGerencia
        Try
            Auxiliares.Auxiliar.FechaShow(_oMsg)
            If VerificaBloqueio() Then Exit Sub
            If Conectar(False, True, True, True, True, False) Then
                _oLogin = New Conexao.FormLogSql
                _oLogin._sCodLoja = ProPublicas.sCodLoja
                _oLogin._iModulo = 314
                Conexao.Util.LoginSistema(_oLogin, Me, GenericCommand.GenericConnection)
                If Not _oLogin Is Nothing AndAlso Not _oLogin._bF9 AndAlso _oLogin._bAcesso AndAlso Trim(_oLogin.UsuarioTextBox.Text) <> String.Empty Then
                    Me.Hide()
                    ProPublicas.sUser = Trim(_oLogin.UsuarioTextBox.Text)

                    Gerencia.ShowDialog(Me)
                    Me.Visible = True

                Else
                    If Not _oLogin._bF9 AndAlso Not _oLogin._bAcesso AndAlso Trim(_oLogin.UsuarioTextBox.Text) <> String.Empty Then
                        MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro GerenciaButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Visible = True
        Finally
            Desconectar()
        End Try
    End Sub
    ''' <summary>
    ''' Like FinanceiroButton_Click, but passes "M" to ChamarWeb.
    ''' </summary>
    Private Sub MalaButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MalaButton.Click
        Try
            Auxiliares.Auxiliar.FechaShow(_oMsg)
            ChamarWeb("M")
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MalaButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
