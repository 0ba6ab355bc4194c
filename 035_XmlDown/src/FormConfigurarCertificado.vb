' A modal dialog that edits a DadosCertificado object. The caller sets oDadosCertificado and
' tpConexao before showing it. Load copies the object into the radio buttons and text boxes. F12,
' by button or key, copies the controls back into the same object, calls
' SefazDownLoad.GetConfiguracao with mode "W" and closes with OK; F9 or Escape closes with Cancel.
' Type A1 keeps a .pfx path and a password, while type A3 clears both and disables their boxes;
' ProcessCmdKey turns arrow keys at a field's edge into focus moves.
Imports System.Windows.Forms
Imports Auxiliares

Public Class FormConfigurarCertificado

    ''' <summary>
    ''' Read in Load and written in place by F12 before the check, so after a Cancel from F12 it can
    ''' hold the values just entered.
    ''' </summary>
    Public oDadosCertificado As DadosCertificado
    ''' <summary>
    ''' Only passed through to GetConfiguracao; nothing else in this form reads it.
    ''' </summary>
    Public tpConexao As Auxiliar.TipoConexao
    ''' <summary>
    ''' Stays False until the first Activated pass finds an active control, so the focus setup runs
    ''' once and later activations only bring the form forward.
    ''' </summary>
    Public bShow As Boolean = False

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
        ' With AutoCheck off a click does not check a button by itself; RadioButtonA1_MouseClick
        ' sets both Checked values, and ProcessCmdKey routes Space there too.
        Me.RadioButtonA1.AutoCheck = False
        Me.RadioButtonA3.AutoCheck = False
    End Sub

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim parametros As CreateParams = MyBase.CreateParams
            ' The Or adds one class style bit and keeps every style the base class already set.
            parametros.ClassStyle = parametros.ClassStyle Or &H200
            Return parametros
        End Get
    End Property

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        ' Setting DialogResult closes the modal form and leaves the data object untouched.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        ' Progress window shown while saving; both the normal path and the Catch close it.
        Dim oFrmAguarde As New Auxiliares.FrmShowAlert
        Try
            Call Auxiliares.Auxiliar.IniciaShow(oFrmAguarde, "Aguarde, Gravando os Dados Informados !", Me, 0, False)

            ' Any state other than A1 checked yields A3.
            oDadosCertificado.Tipo = If(RadioButtonA1.Checked = True, "A1", "A3")
            If RadioButtonA3.Checked = True Then
                oDadosCertificado.Arquivo = ""
                oDadosCertificado.Senha = ""
            Else
                ' Trimmed, so a path or password made only of spaces becomes empty and the A1
                ' check below cancels.
                oDadosCertificado.Arquivo = TextBoxArquivo.Text.Trim
                oDadosCertificado.Senha = TextBoxSenha.Text.Trim
            End If

            ' The data is written only after validation, so an incomplete A1 entry is not passed to
            ' GetConfiguracao and the dialog ends as Cancel.

            ' The result is OK only when a type is set and, for A1, both file and password are
            ' non-empty. It is checked before GetConfiguracao, which receives the same object.
            If oDadosCertificado.Tipo = "" OrElse
                (oDadosCertificado.Tipo = "A1" AndAlso (oDadosCertificado.Arquivo = "" OrElse oDadosCertificado.Senha = "")) Then
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Else
                ' The form is passed as owner with mode "W"; if this throws, the Catch ends the
                ' dialog as Cancel instead of OK.
                Call SefazDownLoad.GetConfiguracao(Me, oDadosCertificado, tpConexao, "W")
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If

            Call Auxiliares.Auxiliar.FechaShowAndNull(oFrmAguarde)

        Catch ex As Exception
            ' The progress window is closed first, then the error is shown owned by this form and
            ' the result is Cancel.
            Call Auxiliares.Auxiliar.FechaShowAndNull(oFrmAguarde)
            MessageBox.Show(Me, "F12Button_Click: " & vbCrLf & ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End Try
    End Sub

    Private Sub DesenharTela()
        If Not oDadosCertificado Is Nothing Then
            ' Any Tipo other than "A1", including empty, checks A3; when Checked changes,
            ' CheckedChanged enables or disables the two boxes.
            RadioButtonA1.Checked = oDadosCertificado.Tipo = "A1"
            RadioButtonA3.Checked = Not RadioButtonA1.Checked

            ' Path and password are shown as stored, even when the type is A3.
            TextBoxArquivo.Text = oDadosCertificado.Arquivo
            TextBoxSenha.Text = oDadosCertificado.Senha
        End If
    End Sub

    ''' <summary>
    ''' On the first activation it sends one message to each top-level combo box, button, check box,
    ''' panel and radio button, then focuses the active control. Controls nested in panels are not
    ''' visited. If no control is active, bShow is reset so the next activation tries again; later
    ''' activations re-activate the form when it is visible but not focused.
    ''' </summary>
    Private Sub FormConfigurarCertificado_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If bShow = False Then
            bShow = True
            For Each ctrl As Control In Me.Controls
                If TypeOf ctrl Is ComboBox OrElse TypeOf ctrl Is Button OrElse TypeOf ctrl Is CheckBox _
                OrElse TypeOf ctrl Is Panel OrElse TypeOf ctrl Is RadioButton Then
                    ' Reading Handle creates the control's window handle if it does not exist yet.
                    clsWin32.SendMessage(ctrl.Handle, &H128, clsWin32.MakeParam(2, 1), 0)
                End If
            Next
            If Me.ActiveControl Is Nothing Then
                bShow = False
                Exit Sub
            End If
            Me.ActiveControl.Focus()
            Me.ActiveControl.Select()
        Else
            If Not Me.Focused AndAlso Me.Visible Then
                Me.Activate()
                Me.Focus()
            End If
        End If
    End Sub

    Private Sub FormConfigurarCertificado_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Enter handlers come from Handles clauses and these Leave handlers are added here;
            ' AlterarCorControl gets True on enter and False on leave.
            AddHandler TextBoxArquivo.Leave, AddressOf EventControlBackColorLeave
            AddHandler TextBoxSenha.Leave, AddressOf EventControlBackColorLeave

            ' Runs after the handlers are attached, so the first radio choice also sets the boxes'
            ' Enabled state.
            Call DesenharTela()
        Catch ex As Exception
            MessageBox.Show("FormConfigurarCertificado_Load: " & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Function ValidarDados() As Boolean
        ValidarDados = False

        If RadioButtonA1.Checked Then
            If TextBoxArquivo.Text.Trim = "" Then

            End If
        End If

    End Function

    ''' <summary>
    ''' Enter moves to the next tab stop, wrapping and entering nested controls, and is swallowed so
    ''' no control also acts on it. Escape, F9 and F12 call the button handlers directly with
    ''' Nothing as arguments.
    ''' </summary>
    Private Sub FormConfigurarCertificado_keydown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Windows.Forms.Keys.Enter
                    Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                    e.Handled = True
                    e.SuppressKeyPress = True
                Case Windows.Forms.Keys.Escape, Windows.Forms.Keys.F9
                    F9Button_Click(F9Button, Nothing)
                Case Windows.Forms.Keys.F12
                    F12Button_Click(F12Button, Nothing)
            End Select
        Catch ex As Exception
            MessageBox.Show("FormConfigurarCertificado_keydown: " & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Runs before the focused control gets the key; returning True consumes it, otherwise the base
    ''' handling runs.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        ' Nothing when the window is not a .NET control; then every key falls through to the base
        ' handling.
        Dim oControlSel As Control = Control.FromHandle(msg.HWnd)
        oControlSel = Control.FromHandle(msg.HWnd)

        Dim oControlSelectNext As Control = Nothing
        Dim oControlSelectPrevious As Control = Nothing

        Dim oControlNext As Control = Nothing

        ' Set to "L" when the key stays inside an editable box; nothing else is ever assigned.
        Dim tipoCor As String = ""

        ' The test is bitwise, so any key code whose bits include those of OemClear is swallowed.
        If (keyData And Keys.OemClear) = Keys.OemClear Then Return True
        If Not oControlSel Is Nothing Then
            Select Case keyData
                Case Keys.Up, Keys.Left
                    If TypeOf oControlSel Is TextBox Then
                        ' For text "abc" with no selection, the caret at 0 moves focus back, while
                        ' the caret at 2 sets "L" and the caret moves normally. An empty box has
                        ' SelectionLength = TextLength = 0, so any arrow leaves it.
                        If DirectCast(oControlSel, TextBox).SelectionLength = DirectCast(oControlSel, TextBox).TextLength OrElse
                        DirectCast(oControlSel, TextBox).SelectionStart = 0 Then
                            oControlSelectPrevious = oControlSel
                        Else
                            tipoCor = "L"
                        End If
                    ElseIf TypeOf oControlSel Is RichTextBox Then
                        If DirectCast(oControlSel, RichTextBox).SelectionLength = DirectCast(oControlSel, RichTextBox).TextLength OrElse
                        DirectCast(oControlSel, RichTextBox).SelectionStart = 0 Then
                            oControlSelectPrevious = oControlSel
                        Else
                            tipoCor = "L"
                        End If
                    ElseIf TypeOf oControlSel Is ComboBox Then
                        ' Up and Down stay with the combo box to change its item; only Left leaves
                        ' it.
                        If keyData = Keys.Left Then
                            oControlSelectPrevious = oControlSel
                        End If
                    ElseIf TypeOf oControlSel Is RadioButton Then
                        ' Up or Left moves focus back only from A1; from A3 the key goes to the
                        ' base handling.
                        If oControlSel Is RadioButtonA1 Then
                            oControlSelectPrevious = oControlSel
                        End If
                    Else
                        oControlSelectPrevious = oControlSel
                    End If
                Case Keys.Down, Keys.Right
                    If TypeOf oControlSel Is TextBox Then
                        If DirectCast(oControlSel, TextBox).SelectionLength = DirectCast(oControlSel, TextBox).TextLength OrElse
                        DirectCast(oControlSel, TextBox).SelectionStart = DirectCast(oControlSel, TextBox).TextLength Then
                            oControlSelectNext = oControlSel
                        Else
                            tipoCor = "L"
                        End If
                    ElseIf TypeOf oControlSel Is RichTextBox Then
                        If DirectCast(oControlSel, RichTextBox).SelectionLength = DirectCast(oControlSel, RichTextBox).TextLength OrElse
                        DirectCast(oControlSel, RichTextBox).SelectionStart = DirectCast(oControlSel, RichTextBox).TextLength Then
                            oControlSelectNext = oControlSel
                        Else
                            tipoCor = "L"
                        End If
                    ElseIf TypeOf oControlSel Is ComboBox Then
                        ' Down stays with the combo box; only Right leaves it.
                        If keyData = Keys.Right Then
                            oControlSelectNext = oControlSel
                        End If
                    ElseIf TypeOf oControlSel Is RadioButton Then
                        ' Down is never handled here for a radio button, and Right only from A3.
                        If keyData = Keys.Right AndAlso oControlSel Is RadioButtonA3 Then
                            oControlSelectNext = oControlSel
                        End If
                    Else
                        oControlSelectNext = oControlSel
                    End If
                ' Escape is handled here before any key event runs, whenever a control holds the
                ' message, and cancels the dialog.
                Case Keys.Escape
                    F9Button_Click(F9Button, Nothing)
                    Return True
                Case Keys.Space
                    If TypeOf oControlSel Is ComboBox Then
                        If DirectCast(oControlSel, ComboBox).DroppedDown = False Then
                            ' Space opens a closed list; an open one is left to the base handling.
                            DirectCast(oControlSel, ComboBox).DroppedDown = Not DirectCast(oControlSel, ComboBox).DroppedDown
                        End If
                    ElseIf TypeOf oControlSel Is RadioButton Then
                        ' Since AutoCheck is off, Space checks the button through the click
                        ' handler; the key then still reaches the base handling.
                        Call RadioButtonA1_MouseClick(oControlSel, Nothing)
                    End If
                Case Else
                    ' A key with no Alt, Shift or Control in a text box also gets the "L" call, so
                    ' Shift+letter does not.
                    If Not (keyData And Keys.Alt) = Keys.Alt AndAlso
                    Not (keyData And Keys.Shift) = Keys.Shift AndAlso
                    Not (keyData And Keys.Control) = Keys.Control Then
                        If TypeOf oControlSel Is TextBox OrElse TypeOf oControlSel Is RichTextBox Then
                            tipoCor = "L"
                        End If
                    End If
            End Select

            If tipoCor <> "" Then
                ' tipoCor is only "" or "L" here, so AlterarCorControl always receives False.
                FormControles.AlterarCorControl(oControlSel, tipoCor <> "L")
            End If

            If Not oControlSelectNext Is Nothing OrElse Not oControlSelectPrevious Is Nothing Then
                If Not oControlSel.Parent Is Nothing Then
                    ' Inside a Panel or GroupBox, GetNextControl walks the form's tab order,
                    ' skipping controls without TabStop but stopping at a Panel or GroupBox. If
                    ' the walk runs out, the target stays Nothing and the key goes to the base
                    ' handling.
                    If TypeOf oControlSel.Parent Is Panel OrElse TypeOf oControlSel.Parent Is GroupBox Then
                        If Not oControlSelectNext Is Nothing Then
                            oControlSelectNext = Nothing
                            ' TabIndex is compared with the parent's child count. A control whose
                            ' TabIndex equals Count - 1 is treated as last, and the move still
                            ' happens.
                            If oControlSel.TabIndex = oControlSel.Parent.Controls.Count - 1 Then
                                oControlSelectNext = oControlSel
                            Else
                                ' The control found only decides whether a move happens;
                                ' SelectNextControl below always starts from oControlSel.
                                oControlNext = GetNextControl(oControlSel, True)
                                While Not oControlNext Is Nothing
                                    If oControlNext.TabStop OrElse TypeOf oControlNext Is Panel OrElse TypeOf oControlNext Is GroupBox Then
                                        Exit While
                                    End If
                                    oControlNext = GetNextControl(oControlNext, True)
                                End While
                                If Not oControlNext Is Nothing Then
                                    oControlSelectNext = oControlNext
                                End If
                            End If
                        Else
                            oControlSelectPrevious = Nothing
                            ' TabIndex 0 is treated as first, and the backward move still happens.
                            If oControlSel.TabIndex = 0 Then
                                oControlSelectPrevious = oControlSel
                            Else
                                oControlNext = GetNextControl(oControlSel, False)
                                While Not oControlNext Is Nothing
                                    If oControlNext.TabStop OrElse TypeOf oControlNext Is Panel OrElse TypeOf oControlNext Is GroupBox Then
                                        Exit While
                                    End If
                                    oControlNext = GetNextControl(oControlNext, False)
                                End While
                                If Not oControlNext Is Nothing Then
                                    oControlSelectPrevious = oControlNext
                                End If
                            End If
                        End If
                    End If
                End If
                If Not oControlSelectNext Is Nothing OrElse Not oControlSelectPrevious Is Nothing Then
                    ' Forward when a next target was kept, otherwise backward, with wrapping and
                    ' nested controls on.
                    Me.SelectNextControl(oControlSel, Not oControlSelectNext Is Nothing, True, True, True)
                    Return True
                End If
            End If
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub ButtonArquivo_Click(sender As Object, e As EventArgs) Handles ButtonArquivo.Click
        ' Only one existing .pfx file can be picked; cancelling leaves the box unchanged.
        Dim dlg As New OpenFileDialog
        With dlg
            .AddExtension = False
            .CheckFileExists = True
            .CheckPathExists = True
            .Multiselect = False
            .Filter = "Certificado|*.pfx;"
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                TextBoxArquivo.Text = .FileName
            End If
        End With
    End Sub

    Private Sub EventControlBackColorEnter(sender As Object, e As EventArgs) Handles TextBoxArquivo.Enter, TextBoxSenha.Enter
        FormControles.AlterarCorControl(sender, True)
    End Sub

    Private Sub EventControlBackColorLeave(sender As Object, e As EventArgs)
        FormControles.AlterarCorControl(sender, False)
    End Sub

    ''' <summary>
    ''' Both buttons share this handler, so the boxes follow A1 whichever button raised it.
    ''' </summary>
    Private Sub RadioButtonA1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonA1.CheckedChanged, RadioButtonA3.CheckedChanged
        If Not sender Is Nothing AndAlso TypeOf sender Is RadioButton Then
            If RadioButtonA1.Checked Then
                TextBoxArquivo.Enabled = True
                TextBoxSenha.Enabled = True
            Else
                TextBoxArquivo.Enabled = False
                TextBoxSenha.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets both Checked values so exactly one stays checked; e is never read, which lets
    ''' ProcessCmdKey pass Nothing.
    ''' </summary>
    Private Sub RadioButtonA1_MouseClick(sender As Object, e As MouseEventArgs) Handles RadioButtonA1.MouseClick, RadioButtonA3.MouseClick
        If Not sender Is Nothing AndAlso TypeOf sender Is RadioButton Then
            If sender Is RadioButtonA1 Then
                RadioButtonA1.Checked = True
                RadioButtonA3.Checked = False
            Else
                RadioButtonA1.Checked = False
                RadioButtonA3.Checked = True
            End If
        End If
    End Sub

End Class
