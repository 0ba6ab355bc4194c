' Edits the additional NFe options for one terminal and connection type, loading and saving them
' through ClassPublicas.BuscarCfgAdicionais. The caller sets _sIntegracao, _sTerminal and
' _tcTipoConexao before showing the form. On Load, an empty _sIntegracao closes the form at once.
' Otherwise every control is hidden, DesenharTela reads the stored values, and Visivel decides
' what to show. _sGuardaDados keeps a snapshot from MontaDadosString, taken after each load and
' save; comparing against it decides whether F12 writes anything and whether F9 asks before
' discarding edits. FormClosing only lets the form close once _bClose is True.
Imports Conexao

Public Class FormConfigNFeAdicionais
    ''' <summary>
    ''' Section key chosen by the caller. Only clsInvoicy.WS._sSecaoCfg gets fields, tooltips, key
    ''' filtering and saving; an empty value makes Load close the form.
    ''' </summary>
    Public _sIntegracao As String = New String("")
    ''' <summary>
    ''' Terminal and connection type are passed unchanged to BuscarCfgAdicionais on both the read
    ''' ("R") and the write ("W").
    ''' </summary>
    Public _sTerminal As String = New String("")
    Public _tcTipoConexao As Auxiliares.Auxiliar.TipoConexao = Auxiliares.Auxiliar.TipoConexao.Release
    ''' <summary>
    ''' Gate checked by FormClosing. It is set to True only on the empty-integration path in Load
    ''' and on a confirmed F9.
    ''' </summary>
    Public _bClose As Boolean = False
    ''' <summary>
    ''' Tab-joined snapshot of the fields as last loaded or saved. F9 and F12 compare it with
    ''' MontaDadosString to detect unsaved edits.
    ''' </summary>
    Private _sGuardaDados As String = ""

    Public Sub New()


        ' Chamada necessária ao Designer.
        InitializeComponent()

        ' Adicione quaisquer inicializações após a chamada a InitializeComponent().
        Dim sPBM As String = ""
        ' Lets FormConfigPBM_KeyDown receive F9 and F12 even while a textbox or combobox has
        ' focus.
        Me.KeyPreview = True        ' Habilita o teste de tecla no Formulário
        Me.MinimizeBox = False      ' Desabilita auxiliar a Minimizar o Formulário (Esconde os botões de Minimizar e Restaura)
        Me.ShowIcon = False         ' Desabilita exibição do Ícone no topo esquerdo do Formulário
        Me.StartPosition = FormStartPosition.CenterScreen   ' Inicia o Formulário no Centro da Tela
        Me.Text = "Configurar NFes"         ' Texto do Formulário - Nome que irá aparecer na barra de títulos
        ' The designer size becomes the floor, so the user can enlarge the form but never shrink
        ' it below the laid-out controls.
        Me.MinimumSize = New Size(Me.Width, Me.Height)          ' Tamanho mínimo do Formulário
        Me.ShowInTaskbar = False

        ' Sets anchors by control type so the layout stretches with the form. The explicit
        ' assignments after the loop override what the loop sets for the frame lines,
        ' llblValorPadrao and the buttons.
        For Each oControl As Control In Controls
            sPBM = oControl.GetType.ToString
            ' Exact type comparison, so a LinkLabel (which derives from Label) skips this branch
            ' and reaches the LinkLabel one.
            If oControl.GetType Is GetType(Label) Then
                If DirectCast(oControl, Label).Text.ToLower = "nfe" Then
                    oControl.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right 'posição padrão
                Else
                    ' Anchored Left only, not Top, so these labels move vertically when the form
                    ' height changes instead of staying pinned to the top.
                    oControl.Anchor = AnchorStyles.Left
                End If
            ElseIf oControl.GetType Is GetType(LinkLabel) Then
                oControl.Anchor = AnchorStyles.Right
            ElseIf sPBM.IndexOf("textbox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                oControl.Anchor = AnchorStyles.Left Or AnchorStyles.Right 'posição padrão
            ElseIf sPBM.IndexOf("button", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                oControl.Anchor = AnchorStyles.Top Or AnchorStyles.Left
            ElseIf sPBM.IndexOf("combobox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                If DirectCast(oControl, ComboBox).Name.ToLower <> "pbmcombobox" Then
                    oControl.Anchor = AnchorStyles.Left Or AnchorStyles.Right
                Else
                    oControl.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                End If
            End If
        Next


        ' The frame lines stretch along the edges they border, and F9/F12 are pinned only to the
        ' bottom so they float horizontally.
        lblTopLine.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        lblLeftLine.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Bottom
        lblRightLine.Anchor = AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Bottom
        lblMiddleLineTop.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        lblMiddleLineBottom.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lblBottomLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        llblValorPadrao.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left 'posição padrão
        F9Button.Anchor = AnchorStyles.Bottom
        F12Button.Anchor = AnchorStyles.Bottom

    End Sub

    ''' <summary>
    ''' Boxes are cleared first so nothing from an earlier call survives. It also means the unused
    ''' TextBox006-008 enter the snapshot as empty strings.
    ''' </summary>
    Private Sub DesenharTela(sPBM As String, bExibir As Boolean)


        Dim sNome As String = ""

        TextBoxTransportador.Text = ""
        TextBoxFaturamento.Text = ""
        TextBoxDadosPadrao.Text = ""
        TextBoxDependenteDA.Text = ""
        TextBoxDataEmiEntSai.Text = ""
        TextBox006.Text = ""
        TextBox007.Text = ""
        TextBox008.Text = ""
        llbl001.Text = ""
        If sPBM = clsInvoicy.WS._sSecaoCfg Then
            Dim stDadosAdic As New NotaParceiros.strCfgAdicionais

            sNome = "NFE"
            'coloca o que existir no config.ini
            LabelTransportador.Text = "Transportador"
            LabelFaturamento.Text = "Faturamento"
            LabelDadosPadrao.Text = "Dados Adicionais Padrão"
            LabelDependenteDA.Text = "Dependente (Dados Adicionais)"
            LabelDataEmiEntSai.Text = "Data Emissão/Entrada/Saída"
            TextBoxTransportador.CharacterCasing = CharacterCasing.Upper
            TextBoxTransportador.TextAlign = HorizontalAlignment.Center
            ' Together with CharacterCasing.Upper and the KeyPress filter, each option holds a
            ' single uppercase letter.
            TextBoxTransportador.MaxLength = 1
            TextBoxFaturamento.CharacterCasing = CharacterCasing.Upper
            TextBoxFaturamento.TextAlign = HorizontalAlignment.Center
            TextBoxFaturamento.MaxLength = 1
            TextBoxDadosPadrao.CharacterCasing = CharacterCasing.Upper
            TextBoxDadosPadrao.TextAlign = HorizontalAlignment.Center
            TextBoxDadosPadrao.MaxLength = 1
            TextBoxDependenteDA.CharacterCasing = CharacterCasing.Upper
            TextBoxDependenteDA.TextAlign = HorizontalAlignment.Center
            TextBoxDependenteDA.MaxLength = 1
            TextBoxDataEmiEntSai.CharacterCasing = CharacterCasing.Upper
            TextBoxDataEmiEntSai.TextAlign = HorizontalAlignment.Center
            TextBoxDataEmiEntSai.MaxLength = 1

            ToolTip1.SetToolTip(TextBoxTransportador, "S - Apresenta Tela de Transportadora" & vbCr &
                                                           "N - Não Apresenta")
            ToolTip1.SetToolTip(TextBoxFaturamento, "S - Apresenta Tela de Faturamento" & vbCr &
                                                           "N - Não Apresenta")
            ToolTip1.SetToolTip(TextBoxDadosPadrao, "S - Apresenta os Dados Adicionais Padrão, na Tela de Transportadora" & vbCr &
                                                           "N - Não Apresenta")
            ToolTip1.SetToolTip(TextBoxDependenteDA, "S - Apresenta o Nome e Endereco do Dependente nos Dados Adicionais" & vbCr &
                                                           "N - Não Apresenta")
            ToolTip1.SetToolTip(TextBoxDataEmiEntSai, "S - Altera Data de Entrada/Saída" & vbCr &
                                                          "A - Altera Data de Emissão/Entrada/Saída" & vbCr &
                                                          "N - Não Apresenta")

            ' Fills the structure with defaults, then calls the same routine that GravarDados
            ' uses, but in mode "R", to read the stored settings for this terminal and connection
            ' type.
            ClassPublicas.DefaultCfgAdicionais(stDadosAdic)
            ClassPublicas.BuscarCfgAdicionais(Me, stDadosAdic, sNome, _sTerminal, _tcTipoConexao, "R")

            TextBoxTransportador.Text = stDadosAdic.sTransportadora
            TextBoxFaturamento.Text = stDadosAdic.sFaturamento
            TextBoxDadosPadrao.Text = stDadosAdic.sDadosAdicionaisPadrao
            TextBoxDependenteDA.Text = stDadosAdic.sDependenteNosDadosAdicionais
            TextBoxDataEmiEntSai.Text = stDadosAdic.sDataEmiEntSai

            ' Level 5 shows the numbered controls 1 to 5 and hides 6 and above (TextBox006 gives 6
            ' > 5, so it is hidden). Load passes bExibir = False, so those controls stay enabled.
            Visivel(5, bExibir)

        Else
            ' Any other section shows no numbered or named fields at all.
            Visivel(0, True)
        End If

        ' The snapshot is taken after the boxes are filled, so a form that was opened and left
        ' untouched compares equal and F9 closes it without asking.
        _sGuardaDados = MontaDadosString()

    End Sub

    Private Sub Executar_llbl001(sPBM As String)

        If sPBM = clsInvoicy.WS._sSecaoCfg Then

        End If

    End Sub

    Private Sub FormConfigPBM_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Cancels every close attempt (title-bar X, Alt+F4, Me.Close) unless a path that sets
        ' _bClose first started it.
        If _bClose = False Then
            e.Cancel = True
        End If
    End Sub

    Private Sub FormConfigPBM_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' With no section to edit, _bClose is raised before Close so FormClosing does not cancel
        ' the close.
        If String.IsNullOrEmpty(_sIntegracao) Then
            _bClose = True
            Me.Close()
        Else
            _bClose = False
            'oculta todos controles
            Visivel(0, False)
            ' Hides everything before drawing, so controls that DesenharTela does not reveal stay
            ' hidden.
            DesenharTela(_sIntegracao, False)
        End If
    End Sub

    ''' <summary>
    ''' Copies the trimmed box values into a new structure and writes it in mode "W". Only the
    ''' clsInvoicy.WS._sSecaoCfg section is written.
    ''' </summary>
    Private Sub GravarDados(sPBM As String)

        Dim sNome As String = ""
        Dim stDadosAdic As New NotaParceiros.strCfgAdicionais

        If sPBM = clsInvoicy.WS._sSecaoCfg Then

            sNome = "NFE"
            stDadosAdic.sTransportadora = TextBoxTransportador.Text.Trim
            stDadosAdic.sFaturamento = TextBoxFaturamento.Text.Trim
            stDadosAdic.sDadosAdicionaisPadrao = TextBoxDadosPadrao.Text.Trim
            stDadosAdic.sDependenteNosDadosAdicionais = TextBoxDependenteDA.Text.Trim
            stDadosAdic.sDataEmiEntSai = TextBoxDataEmiEntSai.Text.Trim

            ClassPublicas.BuscarCfgAdicionais(Me, stDadosAdic, sNome, _sTerminal, _tcTipoConexao, "W")
        End If


        ' Refreshing the snapshot makes the saved values the new baseline, so a later F9 closes
        ' without a prompt. This runs even when sPBM matched nothing and no write happened.
        _sGuardaDados = MontaDadosString()

    End Sub

    ''' <summary>
    ''' Each of the eight boxes is trimmed and followed by a tab. For example S, N, S, N, A and
    ''' three empty boxes give "S\tN\tS\tN\tA\t\t\t\t". Because of the trim, edits that only add
    ''' whitespace do not count as changes.
    ''' </summary>
    Private Function MontaDadosString() As String
        Dim sRetorno As String = ""

        sRetorno = sRetorno & TextBoxTransportador.Text.Trim & vbTab &
                                TextBoxFaturamento.Text.Trim & vbTab &
                                TextBoxDadosPadrao.Text.Trim & vbTab &
                                TextBoxDependenteDA.Text.Trim & vbTab &
                                TextBoxDataEmiEntSai.Text.Trim & vbTab &
                                TextBox006.Text.Trim & vbTab &
                                TextBox007.Text.Trim & vbTab &
                                TextBox008.Text.Trim & vbTab

        Return sRetorno

    End Function

    Private Sub ShapeContainer1_Load(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Puts the defaults into the boxes without saving and without touching _sGuardaDados. If they
    ''' differ from the stored values, F9 will ask before discarding and F12 will write them.
    ''' </summary>
    Private Sub ValoresDefault(sPBM As String)
        If sPBM = clsInvoicy.WS._sSecaoCfg Then
            Dim stDadosAdic As New NotaParceiros.strCfgAdicionais

            ClassPublicas.DefaultCfgAdicionais(stDadosAdic)

            TextBoxTransportador.Text = stDadosAdic.sTransportadora
            TextBoxFaturamento.Text = stDadosAdic.sFaturamento
            TextBoxDadosPadrao.Text = stDadosAdic.sDadosAdicionaisPadrao
            TextBoxDependenteDA.Text = stDadosAdic.sDependenteNosDadosAdicionais
            TextBoxDataEmiEntSai.Text = stDadosAdic.sDataEmiEntSai

        End If
    End Sub

    ''' <summary>
    ''' Método que exibe os Controles
    ''' </summary>
    Private Sub Visivel(iNivel As Integer, bExibir As Boolean)

        ' iTemp is reused across controls. Integer.TryParse sets it to 0 when the name suffix is
        ' not numeric, so named controls such as LabelTransportador take the "else" path.
        Dim sNome As String = ""
        Dim iTemp As Integer = -1

        'exibe os controles Labels
        For Each oControl As Control In Controls
            sNome = oControl.GetType.ToString
            If oControl.GetType Is GetType(Label) Then
                ' The "labelpbm" label and any label whose name contains "line" (the frame) are
                ' never hidden here.
                If DirectCast(oControl, Label).Name.ToLower <> "labelpbm" AndAlso DirectCast(oControl, Label).Name.IndexOf("line", StringComparison.InvariantCultureIgnoreCase) = -1 Then
                    sNome = DirectCast(oControl, Label).Name.ToLower.Replace("label", "")
                    Integer.TryParse(sNome, iTemp)
                    ' A numbered label is shown when level >= 1 and its number <= level. For
                    ' example Label003 at level 5 is visible, and at level 2 it is hidden. Named
                    ' labels are shown only when the level is above 1.
                    If iTemp > 0 Then
                        oControl.Visible = (iNivel >= 1) AndAlso Not (iTemp > iNivel)
                        oControl.Enabled = Not bExibir
                    Else
                        oControl.Visible = (iNivel > 1)
                    End If
                End If
            ElseIf oControl.GetType Is GetType(LinkLabel) Then
                ' Numbered link labels such as llbl001 are always hidden and disabled.
                ' llblValorPadrao parses to 0, so it is left for the lines at the end of this
                ' method.
                sNome = DirectCast(oControl, LinkLabel).Name.ToLower.Replace("llbl", "")
                Integer.TryParse(sNome, iTemp)
                If iTemp > 0 Then
                    oControl.Visible = False
                    oControl.Enabled = False
                End If
            ElseIf sNome.IndexOf("textbox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                sNome = DirectCast(oControl, TextBox).Name.ToLower.Replace("textbox", "")
                Integer.TryParse(sNome, iTemp)
                ' The box numbered 3 is always hidden and disabled, whatever the level.
                If iTemp <> 3 Then
                    If iTemp > 0 Then
                        oControl.Visible = (iNivel >= 1) AndAlso Not (iTemp > iNivel)
                        oControl.Enabled = Not bExibir
                    Else
                        oControl.Visible = (iNivel > 1)
                    End If
                Else
                    oControl.Visible = False
                    oControl.Enabled = False
                End If
            ElseIf sNome.IndexOf("combobox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                ' The selector combobox is never hidden. With bExibir False it is enabled only at
                ' level 0 or below, and with bExibir True it is always enabled.
                If DirectCast(oControl, ComboBox).Name.ToLower <> "pbmcombobox" Then
                    sNome = DirectCast(oControl, ComboBox).Name.ToLower.Replace("combobox", "")
                    Integer.TryParse(sNome, iTemp)
                    If iTemp > 0 Then
                        oControl.Visible = False
                        oControl.Enabled = False
                    Else
                        oControl.Visible = (iNivel > 1)
                    End If
                Else
                    If bExibir = False Then
                        oControl.Enabled = (iNivel <= 0)
                    Else
                        oControl.Enabled = True
                    End If
                End If
            End If
        Next

        ' The restore-defaults link follows the Transportador label, so it appears only when the
        ' named NFe fields do.
        llblValorPadrao.Visible = LabelTransportador.Visible
        llblValorPadrao.Enabled = LabelTransportador.Enabled

    End Sub

    Private Sub FormConfigPBM_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        ' Calls the click handlers directly. Each handler first checks its own button's Enabled
        ' state, so a key pressed while an action is still running is ignored.
        Select Case e.KeyValue
            Case Keys.F9
                'executa o click do botão F9 e retorna para tela que chamou esta
                F9Button_Click(sender, New System.EventArgs)
            Case Keys.F12
                'executa o click do botão F12 e retorna para tela que chamou esta
                F12Button_Click(sender, New System.EventArgs)
        End Select

    End Sub

    Private Sub PBMComboBox_KeyDown(sender As Object, e As KeyEventArgs)
        Select Case e.KeyValue
            Case Keys.Enter
                ' Enter triggers the save path. Passing Nothing as the event args works because
                ' F12Button_Click never reads e.
                F12Button_Click(sender, Nothing)
        End Select
    End Sub

    Private Sub TextBoxTransportador_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxTransportador.KeyPress, TextBoxFaturamento.KeyPress, TextBoxDadosPadrao.KeyPress, TextBoxDependenteDA.KeyPress, TextBoxDataEmiEntSai.KeyPress
        Try

            ' Filtering applies only to the NFe section and only when the sender is exactly a
            ' TextBox.
            If _sIntegracao = clsInvoicy.WS._sSecaoCfg AndAlso (sender.GetType Is GetType(TextBox)) Then
                If DirectCast(sender, TextBox).Name = TextBoxTransportador.Name OrElse DirectCast(sender, TextBox).Name = TextBoxFaturamento.Name OrElse DirectCast(sender, TextBox).Name = TextBoxDadosPadrao.Name OrElse DirectCast(sender, TextBox).Name = TextBoxDependenteDA.Name Then

                    ' The first test rejects digits and symbols, and the second rejects letters
                    ' other than S or N. Control characters such as Backspace pass both tests.
                    ' Case does not matter because the box uppercases the text.
                    If Not Char.IsLetter(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
                        e.Handled = True
                    ElseIf (e.KeyChar.ToString.ToUpper <> "S" AndAlso e.KeyChar.ToString.ToUpper <> "N") And Not Char.IsControl(e.KeyChar) Then
                        e.Handled = True
                    End If
                ElseIf DirectCast(sender, TextBox).Name = TextBoxDataEmiEntSai.Name Then
                    ' The date option also accepts A, matching the three choices in its tooltip.
                    If Not Char.IsLetter(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
                        e.Handled = True
                    ElseIf (e.KeyChar.ToString.ToUpper <> "S" AndAlso e.KeyChar.ToString.ToUpper <> "N" AndAlso e.KeyChar.ToString.ToUpper <> "A") And Not Char.IsControl(e.KeyChar) Then
                        e.Handled = True
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TextBoxTransportador_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#Region "Buttons"
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            ' Stops re-entry from repeated F9 presses, since the keyboard path reaches here even
            ' while the button is disabled.
            If F9Button.Enabled = False Then Exit Sub

            'desabilita os botões F9 e F12
            F9Button.Enabled = False
            F12Button.Enabled = False

            Dim oReturn As DialogResult = Windows.Forms.DialogResult.Yes

            If _sGuardaDados <> MontaDadosString() Then
                ' Asks only when there are unsaved edits, with "No" as the default button, so
                ' pressing Enter keeps the form open.
                oReturn = MessageBox.Show(Me, "Os Dados Alterados Serão Ignorados !" & vbCr & "Confirma ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            End If

            If oReturn = Windows.Forms.DialogResult.Yes Then
                ' Setting _bClose before Close lets FormClosing allow the close. This confirmed F9
                ' is the only user action that closes the form.
                _bClose = True
                Me.Close()
            Else
                'habilita os botões F9 e F12
                F9Button.Enabled = True
                F12Button.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            'habilita os botões F9 e F12
            F9Button.Enabled = True
            F12Button.Enabled = True
        End Try

    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled = False Then Exit Sub

            'desabilita os botões F9 e F12
            F9Button.Enabled = False
            F12Button.Enabled = False

            ' Writes only when the fields differ from the snapshot, so pressing F12 repeatedly
            ' without edits does no I/O. The form stays open after saving.
            If _sGuardaDados <> MontaDadosString() Then
                GravarDados(_sIntegracao)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            'habilita os botões F9 e F12
            F9Button.Enabled = True
            F12Button.Enabled = True
        End Try

    End Sub

    Private Sub llbl001_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llbl001.LinkClicked
        Try

            ' Same re-entry guard as the buttons. The link and both buttons are disabled while the
            ' action runs and restored in Finally.
            If llbl001.Enabled = False Then Exit Sub

            'desabilita os botões F9, F12 e llbl001
            llbl001.Enabled = False
            F9Button.Enabled = False
            F12Button.Enabled = False

            'executa a ação do botão
            Executar_llbl001(_sIntegracao)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro llbl001_LinkClicked", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

            'habilita os botões F9, F12 e llbl001
            llbl001.Enabled = True
            F9Button.Enabled = True
            F12Button.Enabled = True
        End Try
    End Sub
    Private Sub llblValorPadrao_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llblValorPadrao.LinkClicked
        ' Restores the defaults on screen only; F12 is still needed to store them.
        ValoresDefault(_sIntegracao)
    End Sub
#End Region


End Class
