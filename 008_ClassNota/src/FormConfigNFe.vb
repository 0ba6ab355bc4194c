' Edits one web-service configuration section, identified by _sIntegracao, in a Windows form that
' reads and writes the values through clsInvoicy.WS. The caller must set _sIntegracao before the
' form loads. On load, the form closes at once if that value is empty. Otherwise Visivel hides the
' numbered fields and DesenharTela fills six of them from BuscarDadosWS and shows them.
' _sGuardaDados holds a tab-joined snapshot of the text boxes, so F9 (leave) and F12 (save) can
' tell whether anything changed. Closing is blocked unless _bClose is set first, so F9 is the
' normal way out.
Imports clsInvoicy.WS
Imports Auxiliares.Auxiliar
Imports Auxiliares

Partial Public Class FormConfigNFe
    Public Sub New()
        InitializeComponent()

        ' Set from each control's full type name in the loop below, so the TextBox, Button and
        ' ComboBox branches match by substring rather than by exact type.
        Dim sNomeControle As String = ""

        ' KeyPreview lets the form's KeyDown handler see F9 and F12 before the focused control
        ' does.
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Configurar NFes"
        ' The designer size becomes the minimum, so the anchored layout below can only stretch,
        ' never shrink.
        Me.MinimumSize = New Size(Width, Height)
        Me.ShowInTaskbar = False

        For Each oControle As Control In Me.Controls
            sNomeControle = oControle.GetType().ToString()

            ' The exact type check keeps LinkLabel, which derives from Label, out of this branch
            ' so it reaches its own branch below.
            If oControle.[GetType]() Is GetType(Label) Then
                If DirectCast(oControle, Label).Text.ToLower() = "nfe" Then
                    DirectCast(oControle, Label).Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                Else
                    DirectCast(oControle, Label).Anchor = AnchorStyles.Left
                End If
            ElseIf oControle.[GetType]() Is GetType(LinkLabel) Then
                DirectCast(oControle, LinkLabel).Anchor = AnchorStyles.Right
            ElseIf sNomeControle.IndexOf("textbox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                DirectCast(oControle, TextBox).Anchor = AnchorStyles.Left Or AnchorStyles.Right
            ElseIf sNomeControle.IndexOf("button", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                DirectCast(oControle, Button).Anchor = AnchorStyles.Top Or AnchorStyles.Left
            ElseIf sNomeControle.IndexOf("combobox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                If DirectCast(oControle, ComboBox).Name.ToLower() <> "pbmcombobox" Then
                    DirectCast(oControle, ComboBox).Anchor = AnchorStyles.Left Or AnchorStyles.Right
                Else
                    DirectCast(oControle, ComboBox).Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                End If
            End If
        Next

        ' These assignments run after the loop and override whatever the generic rules gave the
        ' default-values link and the border labels.
        Me.llblValorPadrao.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom

        Me.lblTopLine.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Me.lblLeftLine.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Bottom
        Me.lblRightLine.Anchor = AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom
        Me.lblMiddleLineTop.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Me.lblMiddleLineBottom.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.lblBottomLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

        ' Bottom-only anchoring keeps the two buttons at a fixed distance from the bottom edge
        ' while they move horizontally as the form widens.
        Me.F9Button.Anchor = AnchorStyles.Bottom
        Me.F12Button.Anchor = AnchorStyles.Bottom
    End Sub

    ''' <summary>
    ''' Name of the configuration section to edit. It is compared with _sSecaoCfg, and an empty
    ''' value makes the form close on load.
    ''' </summary>
    Public _sIntegracao As String = "" 'PBM
    Public _tcTipoConexao As TipoConexao = Auxiliares.Auxiliar.TipoConexao.Medver
    ''' <summary>
    ''' Closing gate checked in FormClosing. It is set to True only by the empty-section path in
    ''' Load and by a confirmed F9.
    ''' </summary>
    Public _bClose As Boolean = False
    ''' <summary>
    ''' Snapshot built by MontaDadosString after each load or save. F9 and F12 compare against it to
    ''' detect unsaved edits.
    ''' </summary>
    Private _sGuardaDados As String = ""

    ''' <summary>
    ''' Fills the form for one section. bExibir=True puts the fields in display-only mode, because
    ''' Visivel disables them.
    ''' </summary>
    Private Sub DesenharTela(ByVal sPBM As String, ByVal bExibir As Boolean)
        Dim sChave As String = ""
        Dim oWS As WSCfg

        Me.TextBox001.Text = ""
        Me.TextBox002.Text = ""
        Me.TextBox003.Text = ""
        Me.TextBox004.Text = ""
        Me.TextBox005.Text = ""
        Me.TextBox006.Text = ""
        Me.TextBox007.Text = ""
        Me.TextBox008.Text = ""

        Me.llbl001.Text = ""

        Try
            ' Only the section named by _sSecaoCfg has a layout. Any other value hides every
            ' numbered field through Visivel(0, True).
            If sPBM = _sSecaoCfg Then
                sChave = _sSecaoCfg

                Me.Label001.Text = "URL"
                Me.Label002.Text = "EmpPK"
                Me.Label003.Text = "EmpCA"
                Me.Label004.Text = "Ambiente"
                Me.Label005.Text = "Versão"
                Me.Label006.Text = "Path XML/PDF"

                ToolTip1.SetToolTip(Me.TextBox004, "" & Chr(49) & " - Produção" & Chr(13) & "" & Chr(50) & " - Homologação")

                Try
                    clsInvoicy.WS.BuscarDadosWS(Me, oWS, sChave, Me._tcTipoConexao, "R")
                Catch ex As Exception
                    MessageBox.Show("BuscarDadosWS: " & Chr(13) & Chr(10) & ex.Message)
                End Try

                Me.TextBox001.Text = oWS.sURL
                Me.TextBox002.Text = oWS.sEmpPK
                Me.TextBox003.Text = oWS.sEmpCA
                Me.TextBox004.Text = oWS.sTpAmb
                Me.TextBox005.Text = oWS.sVersao
                Me.TextBox006.Text = oWS.sPathXMLPDF
                Me.TextBox008.Text = oWS.sCNPJTST

                ' With level 6, Label001–006 and TextBox001–006 are shown. TextBox008 stays hidden
                ' (8 > 6) even though it is filled from sCNPJTST.
                Visivel(6, bExibir)

                ' Visivel always hides and disables TextBox003, so it has to be shown again here
                ' after that call.
                Me.TextBox003.Visible = True
                Me.TextBox003.Enabled = Not bExibir

            Else
                Visivel(0, True)
            End If

            ' The snapshot is taken after filling, so an untouched form compares equal and F9
            ' closes without asking.
            Me._sGuardaDados = MontaDadosString()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    Private Sub Executar_llbl001(ByVal sPBM As String)
        Dim sChave As String = ""

        If sPBM = clsInvoicy.WS._sSecaoCfg Then
            sChave = clsInvoicy.WS._sSecaoCfg
        End If
    End Sub
    Private Sub FormConfigPBM_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Any close attempt, including the window's X button, is cancelled while _bClose is False.
        If Me._bClose = False Then
            e.Cancel = True
        End If
    End Sub
    Private Sub FormConfigPBM_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With no section to edit, _bClose is set before Close so the FormClosing handler lets
        ' this close through.
        If String.IsNullOrEmpty(Me._sIntegracao) Then
            Me._bClose = True
            Me.Close()
            Exit Sub
        Else
            Me._bClose = False
        End If

        ' Hides and enables the numbered controls first. DesenharTela then redraws them at level 6
        ' for a known section.
        Visivel(0, False)
        Me.DesenharTela(Me._sIntegracao, False)
    End Sub
    ''' <summary>
    ''' Writes the trimmed text boxes to the section through the same BuscarDadosWS routine used for
    ''' reading, here with "W". It then refreshes the snapshot so F9 no longer sees the saved values
    ''' as changes.
    ''' </summary>
    Private Sub GravarDados(ByVal sPBM As String)
        Dim sChave As String = ""
        Dim oWS As WSCfg

        If sPBM = _sSecaoCfg Then
            sChave = _sSecaoCfg

            oWS.sURL = Me.TextBox001.Text.Trim
            oWS.sEmpPK = Me.TextBox002.Text.Trim
            oWS.sEmpCA = Me.TextBox003.Text.Trim
            oWS.sTpAmb = Me.TextBox004.Text.Trim
            oWS.sVersao = Me.TextBox005.Text.Trim
            oWS.sPathXMLPDF = Me.TextBox006.Text.Trim
            oWS.sCNPJTST = Me.TextBox008.Text.Trim

            clsInvoicy.WS.BuscarDadosWS(Me, oWS, sChave, Me._tcTipoConexao, "W")
        End If

        Me._sGuardaDados = MontaDadosString()
    End Sub
    ''' <summary>
    ''' Joins the trimmed text of TextBox001–008, each followed by a tab. For example, URL "a" with
    ''' all other boxes empty gives "a" plus eight tabs. TextBox007 is included even though no
    ''' method here fills it.
    ''' </summary>
    Private Function MontaDadosString() As String
        Dim sRetorno As String = ""

        sRetorno &= Me.TextBox001.Text.Trim & vbTab
        sRetorno &= Me.TextBox002.Text.Trim & vbTab
        sRetorno &= Me.TextBox003.Text.Trim & vbTab
        sRetorno &= Me.TextBox004.Text.Trim & vbTab
        sRetorno &= Me.TextBox005.Text.Trim & vbTab
        sRetorno &= Me.TextBox006.Text.Trim & vbTab
        sRetorno &= Me.TextBox007.Text.Trim & vbTab
        sRetorno &= Me.TextBox008.Text.Trim & vbTab

        Return sRetorno
    End Function
    Private Sub ShapeContainer1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Loads default values into the boxes but leaves _sGuardaDados alone. The form then counts as
    ''' changed, so F12 saves the defaults and F9 asks for confirmation.
    ''' </summary>
    Private Sub ValoresDefault(ByVal sPBM As String)
        Dim oWS As WSCfg

        If sPBM = _sSecaoCfg Then
            clsInvoicy.WS.DefaultDadosWS(oWS)

            Me.TextBox001.Text = oWS.sURL
            Me.TextBox002.Text = oWS.sEmpPK
            Me.TextBox003.Text = oWS.sEmpCA
            Me.TextBox004.Text = oWS.sTpAmb
            Me.TextBox005.Text = oWS.sVersao
            Me.TextBox006.Text = oWS.sPathXMLPDF
            Me.TextBox008.Text = oWS.sCNPJTST
        End If
    End Sub
    ''' <summary>
    ''' Shows the controls numbered in their names up to iNivel and disables them when bExibir is
    ''' True. For example, at level 6 "Label004" becomes 4, and 4 ≤ 6 makes it visible, while
    ''' "TextBox007" gives 7 and is hidden.
    ''' </summary>
    Private Sub Visivel(ByVal iNivel As Integer, ByVal bExibir As Boolean)
        Dim sTexto As String = ""
        Dim iControle As Integer = -1

        For Each oControle As Control In Me.Controls
            sTexto = oControle.GetType().ToString()

            If oControle.[GetType]() Is GetType(Label) Then
                ' Skips the PBM label and the border labels whose names contain "line", so the
                ' frame lines are never hidden.
                If DirectCast(oControle, Label).Name.ToLower() <> "labelpbm" AndAlso DirectCast(oControle, Label).Name.IndexOf("line", StringComparison.InvariantCultureIgnoreCase) = -1 Then
                    sTexto = DirectCast(oControle, Label).Name.ToLower().Replace("label", "")
                    ' TryParse sets iControle to 0 when the name has no number, so unnumbered
                    ' controls fall into the Else branch and are shown only when iNivel > 1.
                    Integer.TryParse(sTexto, iControle)

                    If iControle > 0 Then
                        DirectCast(oControle, Label).Visible = iNivel >= 1 AndAlso Not (iControle > iNivel)
                        DirectCast(oControle, Label).Enabled = Not bExibir
                    Else
                        DirectCast(oControle, Label).Visible = iNivel > 1
                    End If
                End If
            ElseIf oControle.[GetType]() Is GetType(LinkLabel) Then
                sTexto = DirectCast(oControle, LinkLabel).Name.ToLower().Replace("llbl", "")
                Integer.TryParse(sTexto, iControle)

                If iControle > 0 Then
                    ' Numbered link labels such as llbl001 are always hidden and disabled here,
                    ' whatever the level.
                    DirectCast(oControle, LinkLabel).Visible = False
                    DirectCast(oControle, LinkLabel).Enabled = False
                End If
            ElseIf sTexto.IndexOf("textbox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                sTexto = DirectCast(oControle, TextBox).Name.ToLower().Replace("textbox", "")
                Integer.TryParse(sTexto, iControle)
                ' TextBox003 is always hidden and disabled here. DesenharTela is responsible for
                ' showing it again.
                If iControle <> 3 Then
                    If iControle > 0 Then
                        DirectCast(oControle, TextBox).Visible = iNivel >= 1 AndAlso Not (iControle > iNivel)
                        DirectCast(oControle, TextBox).Enabled = Not bExibir
                    Else
                        DirectCast(oControle, TextBox).Visible = iNivel > 1
                    End If
                Else
                    DirectCast(oControle, TextBox).Visible = False
                    DirectCast(oControle, TextBox).Enabled = False
                End If

            ElseIf sTexto.IndexOf("combobox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                If DirectCast(oControle, ComboBox).Name.ToLower() <> "pbmcombobox" Then
                    sTexto = DirectCast(oControle, ComboBox).Name.ToLower().Replace("combobox", "")
                    Integer.TryParse(sTexto, iControle)

                    If iControle > 0 Then
                        DirectCast(oControle, ComboBox).Visible = False
                        DirectCast(oControle, ComboBox).Enabled = False
                    Else
                        DirectCast(oControle, ComboBox).Visible = iNivel > 1
                    End If
                Else
                    ' The PBM selector is enabled in display mode. In edit mode it is enabled only
                    ' at level 0 or below, so it is locked while a section's fields are shown.
                    If (Not bExibir) Then
                        DirectCast(oControle, ComboBox).Enabled = iNivel <= 0
                    Else
                        DirectCast(oControle, ComboBox).Enabled = True
                    End If
                End If
            End If
        Next

        ' The default-values link follows Label001. It appears only when the section's fields are
        ' visible and is disabled in display mode.
        Me.llblValorPadrao.Visible = Me.Label001.Visible
        Me.llblValorPadrao.Enabled = Me.Label001.Enabled
    End Sub

    Private Sub FormConfigPBM_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' Key codes 120 and 123 are Keys.F9 and Keys.F12. They run the same handlers as the
        ' buttons, so the Enabled guards there also block repeated key presses.
        Select Case e.KeyValue
            Case 120 'F9
                Me.F9Button_Click(sender, New System.EventArgs())
            Case 123 'F12
                Me.F12Button_Click(sender, New System.EventArgs())
            Case Else

        End Select
    End Sub
    Private Sub PBMComboBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Dim Codigo As Integer = e.KeyValue

        Select Case Codigo
            Case System.Windows.Forms.Keys.Enter
                ' Enter in the selector triggers a save with no event arguments. F12Button_Click
                ' does not read them.
                Me.F12Button_Click(sender, Nothing)
        End Select
    End Sub

    Private Sub F9Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Dim dlResult As DialogResult

        Try
            ' Both buttons are disabled while this runs, so a second click or F9 press during the
            ' confirmation dialog does nothing.
            If (Me.F9Button.Enabled) Then
                Me.F9Button.Enabled = False

                Me.F12Button.Enabled = False

                dlResult = System.Windows.Forms.DialogResult.Yes

                If (_sGuardaDados <> MontaDadosString()) Then
                    ' The default button is No, so pressing Enter keeps the edits and re-enables
                    ' the buttons.
                    dlResult = MessageBox.Show(Me, "Os Dados Alterados Serão Ignorados !" & Chr(13) & "Confirma ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                End If

                If (dlResult = System.Windows.Forms.DialogResult.Yes) Then
                    ' _bClose must be set before Close, or FormClosing cancels the close.
                    Me._bClose = True
                    Me.Close()
                Else
                    Me.F9Button.Enabled = True
                    Me.F12Button.Enabled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = True
        End Try
    End Sub
    Private Sub F12Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Try
            If (Me.F12Button.Enabled) Then
                Me.F9Button.Enabled = False

                Me.F12Button.Enabled = False

                ' Saves only when the text differs from the snapshot. The form stays open either
                ' way, and the Finally block re-enables both buttons even after an error.
                If (_sGuardaDados <> MontaDadosString()) Then
                    GravarDados(Me._sIntegracao)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = True
        End Try
    End Sub

    Private Sub llbl001_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles llbl001.LinkClicked
        Try
            ' The link and both buttons are disabled while the action runs, and Finally restores
            ' all three even when an exception is shown.
            If Me.llbl001.Enabled Then
                Me.llbl001.Enabled = False
                Me.F9Button.Enabled = False
                Me.F12Button.Enabled = False

                Executar_llbl001(Me._sIntegracao)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro llbl001_LinkClicked", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.llbl001.Enabled = True
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = True
        End Try
    End Sub
    Private Sub llblValorPadrao_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles llblValorPadrao.LinkClicked
        ValoresDefault(Me._sIntegracao)
    End Sub
End Class
