' Dialog for reviewing a purchase suggestion: it shows the purchase amount and calculated demand
' as read-only, and lets the user edit the minimum stock and the informed demand. The caller must
' assign _strSugestao before the form loads, because Load fills the fields from it. F12
' recalculates the suggestion into that same object and closes with OK, but only when a value
' changed and the user confirms. F9 closes with Cancel and sets _bSair. ProcessCmdKey and KeyDown
' handle keyboard navigation: arrows, Enter, F9 and F12.
Imports System.Windows.Forms

Imports Auxiliares
Imports Conexao
Imports ZenreRa
Imports Almevik.ProPublicas

Public Class FormMin001

    ''' <summary>
    ''' Suggestion data shared with the caller. Load reads dCompra, dDemCalc, dDemInfAnt and
    ''' dEstMinAnt from it, and Recalc_Sugestao writes the new values back into it.
    ''' </summary>
    Public _strSugestao As CalcSugestao
    ''' <summary>
    ''' Set to True only by F9, so the caller can tell an explicit exit apart from other ways the
    ''' dialog closes.
    ''' </summary>
    Public _bSair As Boolean = False

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.CompraTextBox.TextAlign = HorizontalAlignment.Right
        ' CompraTextBox and TEditDemanda blend into the form background, are skipped by Tab and
        ' reject edits, so only TEditDemInf and TEditMin take input.
        Me.CompraTextBox.BackColor = Me.BackColor
        Me.CompraTextBox.ForeColor = Color.Maroon
        Me.CompraTextBox.TabStop = False
        Me.CompraTextBox.ReadOnly = True

        ' The two editable fields copy TEditDemanda's input type, decimal count (4) and max length
        ' (10), so all three demand and stock fields share one numeric format.
        Me.TEditDemanda.InputType = TEdit._ITipo.Decimal
        Me.TEditDemInf.InputType = Me.TEditDemanda.InputType
        Me.TEditMin.InputType = Me.TEditDemanda.InputType

        Me.TEditDemanda.Decimais = 4
        Me.TEditDemInf.Decimais = Me.TEditDemanda.Decimais
        Me.TEditMin.Decimais = Me.TEditDemanda.Decimais

        Me.TEditDemanda.MaxLength = 10
        Me.TEditDemInf.MaxLength = Me.TEditDemanda.MaxLength
        Me.TEditMin.MaxLength = Me.TEditDemanda.MaxLength

        Me.TEditDemanda.BackColor = Me.BackColor
        Me.TEditDemanda.ForeColor = Color.Maroon
        Me.TEditDemanda.TabStop = False
        Me.TEditDemanda.ReadOnly = True

    End Sub

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim parameter As CreateParams = MyBase.CreateParams
            ' ORs a flag into the window class style the base class supplies, keeping every other
            ' style bit unchanged.
            parameter.ClassStyle = parameter.ClassStyle Or &H200
            Return parameter
        End Get
    End Property

    ''' <summary>
    ''' Cancel path. Setting DialogResult closes the dialog when it is shown modally. The Enabled
    ''' check stops a second run when F9 arrives from the keyboard while the button is already
    ''' disabled.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click

        Try

            If Me.F9Button.Enabled Then
                Me.F9Button.Enabled = False
                Me.F12Button.Enabled = False

                ' Buttons stay disabled on this path because the form is closing.
                _bSair = True
                Me.DialogResult = Windows.Forms.DialogResult.Cancel

            End If

        Catch ex As Exception
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Confirm path. If neither editable value differs from its previous value, nothing is
    ''' recalculated, the buttons are re-enabled and the dialog stays open.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click

        Try

            If Me.F12Button.Enabled Then
                Me.F9Button.Enabled = False
                Me.F12Button.Enabled = False

                'Testa se Alterou Informação de Estoque Mínimo e Demanda informada para Recalcular
                If (Convert.ToDecimal(Me.TEditMin.Text) <> _strSugestao.dEstMinAnt) OrElse (Convert.ToDecimal(Me.TEditDemInf.Text) <> _strSugestao.dDemInfAnt) Then
                    ' Convert.ToDecimal in the test above throws on empty or non-numeric text. The
                    ' Catch then re-enables both buttons and shows the error.
                    If MessageBox.Show(Me, "Confirma Alterações ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) = Windows.Forms.DialogResult.Yes Then
                        Recalc_Sugestao()
                        Me.DialogResult = Windows.Forms.DialogResult.OK
                    End If
                End If

                'Fim Rotina

                Me.F9Button.Enabled = True
                Me.F12Button.Enabled = True
            End If

        Catch ex As Exception
            ' Restores the buttons so the user can correct the input and try again.
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    ''' <summary>
    ''' Fills the fields from _strSugestao. The purchase amount uses the shared value decimal count,
    ''' and the other fields use the 4 decimals set in the constructor.
    ''' </summary>
    Private Sub FormMin001_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            ' Only the two editable fields get the highlight handlers: True when focus arrives,
            ' False when it leaves.
            AddHandler TEditDemInf.Enter, AddressOf EventControlBackColorEnter
            AddHandler TEditMin.Enter, AddressOf EventControlBackColorEnter

            AddHandler TEditDemInf.Leave, AddressOf EventControlBackColorLeave
            AddHandler TEditMin.Leave, AddressOf EventControlBackColorLeave

            Me.CompraTextBox.Text = Publicas.objAUX. _
                                    FormatDec(_strSugestao.dCompra, Almevik.ProPublicas.iCasasVlr, True)

            Me.TEditDemanda.Text = Publicas.objAUX. _
                                   FormatDec(_strSugestao.dDemCalc, Me.TEditDemanda.Decimais, True)

            Me.TEditDemInf.Text = Publicas.objAUX. _
                                    FormatDec(_strSugestao.dDemInfAnt, Me.TEditDemInf.Decimais, True)

            Me.TEditMin.Text = Publicas.objAUX. _
                                    FormatDec(_strSugestao.dEstMinAnt, Me.TEditMin.Decimais, True)

            ' Starts editing in the minimum stock field.
            Me.TEditMin.Focus()
            Me.TEditMin.Select()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormMin001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds dSugestao as the largest of three values: minimum stock minus current stock,
    ''' calculated demand, and informed demand. It then converts that to package units and clamps it
    ''' at zero. Example: dEstMin 50, dEstoque 20 gives 30. dDemCalc 25 does not raise it, but
    ''' dDemInf 40 does, giving 40. With dEmbalagem 12 the result is 40 / 12 ≈ 3.3333, with no
    ''' rounding.
    ''' </summary>
    Private Sub Recalc_Sugestao()

        Try

            With _strSugestao
                ' dCalcSug is reset to its default value. The new edits go into dEstMin and
                ' dDemInf, while the *Ant fields keep the values that were loaded.
                .dCalcSug = Nothing
                .dEstMin = Convert.ToDecimal(Me.TEditMin.Text)
                .dDemInf = Convert.ToDecimal(Me.TEditDemInf.Text)
                .dSugestao = .dEstMin - .dEstoque
                If .dSugestao < .dDemCalc Then
                    .dSugestao = .dDemCalc
                End If
                If .dSugestao < .dDemInf Then
                    .dSugestao = .dDemInf
                End If
                ' Division happens only when both values are positive, so a zero or negative
                ' package size leaves the unit count as it is and avoids dividing by zero.
                If .dSugestao > 0 AndAlso .dEmbalagem > 0 Then
                    .dSugestao = .dSugestao / .dEmbalagem
                End If
                ' Example: dEstMin 10, dEstoque 30 and both demands negative leave a negative
                ' value, which becomes 0 here.
                If .dSugestao < 0 Then
                    .dSugestao = 0
                End If
            End With


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Recalc_Sugestao", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub FormMin001_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        Try

            Select Case e.KeyValue
                ' Enter inside a TEdit moves focus instead of reaching the field. From the
                ' informed demand field, the last input, it jumps straight to F12 so a further
                ' confirmation is one action away.
                Case Keys.Enter
                    Dim activeControl = Me.ActiveControl
                    If TypeOf activeControl Is TEdit Then
                        e.SuppressKeyPress = True
                        If activeControl Is TEditDemInf Then
                            Me.F12Button.Focus()
                            Me.F12Button.Select()
                        Else
                            Me.SelectNextControl(activeControl, True, True, True, True)
                        End If
                    End If
                ' Function keys call the click handlers directly. Their own Enabled checks block
                ' repeated triggering.
                Case Keys.F9
                    F9Button_Click(sender, New EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New EventArgs)
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormMin001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Runs before the focused control sees the key. Arrows move between fields only when the caret
    ''' is at the edge of the text or all text is selected; otherwise the control keeps the key.
    ''' Returning True consumes the key.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, _
                               ByVal keyData As System.Windows.Forms.Keys) As Boolean

        Dim ctrl As System.Windows.Forms.Control = _
            System.Windows.Forms.Control.FromHandle(msg.HWnd)
        ctrl = Control.FromHandle(msg.HWnd)
        ' Any key combination containing all bits of Keys.OemClear is swallowed.
        If (keyData And Keys.OemClear) = Keys.OemClear Then
            Return True
        End If
        If ctrl IsNot Nothing Then
            Dim frwControl As Control = Nothing
            Dim bwdControl As Control = Nothing
            Dim NewColor As String = ""
            Select Case keyData
                ' Example: TextBox "12,5" with the caret at 2 of 4 keeps the key and the caret
                ' moves. With the caret at 4, or all text selected, focus moves forward. A
                ' ComboBox navigates only on Right, leaving Down to the list.
                Case Keys.Right, Keys.Down
                    If TypeOf ctrl Is TextBox Then
                        If CType(ctrl, TextBox).SelectionLength = CType(ctrl, TextBox).TextLength OrElse _
                            CType(ctrl, TextBox).SelectionStart = CType(ctrl, TextBox).TextLength Then
                            frwControl = ctrl
                        Else
                            NewColor = "L"
                        End If
                    ElseIf TypeOf ctrl Is RichTextBox Then
                        If CType(ctrl, RichTextBox).SelectionLength = CType(ctrl, RichTextBox).TextLength OrElse _
                            CType(ctrl, RichTextBox).SelectionStart = CType(ctrl, RichTextBox).TextLength Then
                            frwControl = ctrl
                        Else
                            NewColor = "L"
                        End If
                    ElseIf TypeOf ctrl Is ComboBox Then
                        If keyData = Keys.Right Then
                            frwControl = ctrl
                        End If
                    Else
                        frwControl = ctrl
                    End If
                ' Mirror of the forward case, using a caret at position 0 as the edge.
                Case Keys.Left, Keys.Up
                    If TypeOf ctrl Is TextBox Then
                        If CType(ctrl, TextBox).SelectionLength = CType(ctrl, TextBox).TextLength OrElse _
                            CType(ctrl, TextBox).SelectionStart = 0 Then
                            bwdControl = ctrl
                        Else
                            NewColor = "L"
                        End If
                    ElseIf TypeOf ctrl Is RichTextBox Then
                        If CType(ctrl, RichTextBox).SelectionLength = CType(ctrl, RichTextBox).TextLength OrElse _
                            CType(ctrl, RichTextBox).SelectionStart = 0 Then
                            bwdControl = ctrl
                        Else
                            NewColor = "L"
                        End If
                    ElseIf TypeOf ctrl Is ComboBox Then
                        If keyData = Keys.Left Then
                            bwdControl = ctrl
                        End If
                    Else
                        bwdControl = ctrl
                    End If
                ' Escape is consumed here, so it never reaches the form's default handling.
                Case Keys.Escape
                    Return True
                ' Space opens a closed ComboBox list and never closes an open one. The key still
                ' goes on to base processing.
                Case Keys.Space
                    If TypeOf ctrl Is ComboBox Then
                        If CType(ctrl, ComboBox).DroppedDown = False Then
                            CType(ctrl, ComboBox).DroppedDown = Not CType(ctrl, ComboBox).DroppedDown
                        End If
                    ElseIf TypeOf ctrl Is RadioButton Then
                    End If
                Case Else
                    ' An unmodified typing key in a text box marks the field for the recolor
                    ' below.
                    If (keyData And Keys.Alt) <> Keys.Alt _
                                    AndAlso (keyData And Keys.Shift) <> Keys.Shift _
                                     AndAlso (keyData And Keys.Control) <> Keys.Control Then
                        If TypeOf ctrl Is TextBox OrElse TypeOf ctrl Is RichTextBox Then
                            NewColor = "L"
                        End If
                    End If
            End Select
            ' The only value NewColor ever gets is "L", so this always passes False, the same call
            ' the Leave handler makes.
            If NewColor <> "" Then FormControles.AlterarCorControl(ctrl, (NewColor <> "L"))
            If frwControl IsNot Nothing OrElse bwdControl IsNot Nothing Then
                If ctrl.Parent IsNot Nothing Then
                    ' Inside a Panel or GroupBox, navigation happens only if a stop exists in that
                    ' direction. The control in the last tab position (TabIndex equal to the
                    ' parent's control count minus one) or the first (TabIndex 0) always
                    ' navigates.
                    If TypeOf ctrl.Parent Is Panel OrElse _
                       TypeOf ctrl.Parent Is GroupBox Then
                        If frwControl IsNot Nothing Then
                            frwControl = Nothing
                            If ctrl.TabIndex = ctrl.Parent.Controls.Count - 1 Then
                                frwControl = ctrl
                            Else
                                ' Walks the form's tab order until it finds a tab stop, a
                                ' container or the end. If it reaches the end, frwControl stays
                                ' Nothing and the key falls through to base processing.
                                Dim nextctrl As Control = GetNextControl(ctrl, True)
                                Do
                                    If nextctrl Is Nothing OrElse _
                                       nextctrl.TabStop OrElse _
                                       TypeOf nextctrl Is Panel OrElse _
                                       TypeOf nextctrl Is GroupBox Then Exit Do
                                    nextctrl = GetNextControl(nextctrl, True)
                                Loop
                                If nextctrl IsNot Nothing Then frwControl = nextctrl
                            End If
                        Else
                            bwdControl = Nothing
                            If ctrl.TabIndex = 0 Then
                                bwdControl = ctrl
                            Else
                                ' Backward version of the same walk.
                                Dim FirstCtrl As Control = GetNextControl(ctrl, False)
                                Do
                                    If FirstCtrl Is Nothing OrElse _
                                       FirstCtrl.TabStop OrElse _
                                       TypeOf FirstCtrl Is Panel OrElse _
                                       TypeOf FirstCtrl Is GroupBox Then Exit Do
                                    FirstCtrl = GetNextControl(FirstCtrl, False)
                                Loop
                                If FirstCtrl IsNot Nothing Then bwdControl = FirstCtrl
                            End If
                        End If
                    End If
                End If
                If frwControl IsNot Nothing OrElse bwdControl IsNot Nothing Then
                    ' Focus moves relative to ctrl, in the direction recorded, wrapping around.
                    ' The control found by the walk only decides whether the move happens.
                    SelectNextControl(ctrl, (frwControl IsNot Nothing), True, True, True)
                    Return True
                End If
            End If
        End If

        ' Keys not consumed above get the default form processing.
        Return MyBase.ProcessCmdKey(msg, keyData)

    End Function

    ''' <summary>
    ''' Highlights a field as it gains focus. It is paired with EventControlBackColorLeave, which
    ''' restores the field when focus leaves.
    ''' </summary>
    Private Sub EventControlBackColorEnter(sender As Object, e As EventArgs)

        FormControles.AlterarCorControl(sender, True)

    End Sub

    Private Sub EventControlBackColorLeave(sender As Object, e As EventArgs)

        FormControles.AlterarCorControl(sender, False)

    End Sub

End Class
