' Modal dialog that asks for a delivery deadline date and pre-fills it on load, from
' _sDtaPrazoEntrega or else from the company's billing date. F12, its button, or Enter in the date
' field confirm through F12Button_Click, which stores the entered date and sets DialogResult to
' OK. F9 cancels through Sair, which clears the date and sets Cancel. The caller reads
' _sDtaPrazoEntrega and _bSair afterwards. ProcessCmdKey turns arrow keys into focus moves, and
' the Enter/Leave handlers use FormControles to highlight the focused field and reset its colour
' while the user types.
Imports Auxiliares
Public Class FormEntrega

    ''' <summary>
    ''' Two-way value: the caller sets it before Load to pre-fill the field. After closing it holds
    ''' the ValueAMD text on confirm, or is empty on cancel.
    ''' </summary>
    Public _sDtaPrazoEntrega As String = String.Empty
    ''' <summary>
    ''' True after F9 cancelled the dialog and False after a confirmed date; it is set only in Sair.
    ''' </summary>
    Public _bSair As Boolean

    Protected Overrides ReadOnly Property CreateParams As CreateParams
        Get
            ' Adding the CS_NOCLOSE class style disables the window's close button, so the dialog
            ' is left through F9 or F12, which set DialogResult.
            Const CS_NOCLOSE As Integer = &H200
            Dim cp As CreateParams = MyBase.CreateParams
            cp.ClassStyle = cp.ClassStyle Or CS_NOCLOSE
            Return cp
        End Get
    End Property

    Private Sub F9Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles F9Button.Click

        Try
            ' Both buttons are disabled first so a second press or key repeat cannot run the
            ' handler again while it is still working; the catch turns them back on.
            If F9Button.Enabled Then
                F9Button.Enabled = False
                F12Button.Enabled = False

                Call Sair(True)
            End If

        Catch ex As Exception
            F9Button.Enabled = True
            F12Button.Enabled = True
            MessageBox.Show(Me, "F9Button_click: " & Chr(13) & Chr(10) & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub F12Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles F12Button.Click

        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False
                F9Button.Enabled = False

                ' An empty ValueAMD counts as an invalid date: the user is told, focus returns to
                ' the field, and both buttons are re-enabled so the dialog stays open.
                If TEditData.ValueAMD.Trim = String.Empty Then
                    MessageBox.Show(Me, "Data Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TEditData.Focus()
                    TEditData.Select()
                    F9Button.Enabled = True
                    F12Button.Enabled = True
                    Exit Sub
                Else
                    ' The ValueAMD text is kept as it is; Load converts the same format back to
                    ' display text with SToC if the dialog is opened again with this value.
                    _sDtaPrazoEntrega = TEditData.ValueAMD
                    Call Sair(False)
                End If

            End If

        Catch ex As Exception
            F9Button.Enabled = True
            F12Button.Enabled = True
            MessageBox.Show(Me, "F2Button_click: " & Chr(13) & Chr(10) & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub FormEntrega_Load(sender As Object, e As EventArgs) Handles Me.Load

        Try
            ' Eventos para pintar background do controle
            AddHandler TEditData.Enter, AddressOf EventControlBackColorEnter
            ' Enter highlights the date field and Leave resets it to white; TEditData is the only
            ' control wired to these handlers.
            AddHandler TEditData.Leave, AddressOf EventControlBackColorLeave

            ' A preset value wins; otherwise the field starts at the company row's
            ' DTA_FATURAMENTO, formatted with DToC.
            If _sDtaPrazoEntrega <> String.Empty Then
                TEditData.Text = Publicas.objDATA.SToC(_sDtaPrazoEntrega)
            Else
                TEditData.Text = Publicas.objDATA.DToC(CDate(Publicas.drEmpresa.Item("DTA_FATURAMENTO")))
            End If

            ' Focus goes to the date field so the user can type the date right away.
            TEditData.Focus()
            TEditData.Select()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub Sair(bF9 As Boolean)

        Try

            ' bF9 True means cancel, so the stored date is cleared and a caller reading
            ' _sDtaPrazoEntrega gets an empty value. Setting DialogResult on a modal form closes
            ' it.
            _bSair = bF9

            If _bSair Then
                _sDtaPrazoEntrega = String.Empty
                DialogResult = DialogResult.Cancel

            Else
                DialogResult = DialogResult.OK

            End If

        Catch ex As Exception
            ' Failures are rethrown with a prefix; the calling button handler shows them and
            ' re-enables both buttons.
            Throw New Exception("Erro Sair" & Chr(13) & Chr(10) & ex.Message)
        End Try

    End Sub

    Private Sub FormEntrega_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Try

            '*** Checando as Teclas de Funcao e eventos F9 commf12 
            Select Case e.KeyValue

                ' Enter in the date field acts as F12. The key press is suppressed so it does not
                ' reach the control, then the confirm path runs.
                Case Keys.Enter
                    If Me.ActiveControl Is TEditData Then
                        e.SuppressKeyPress = True
                        e.Handled = True
                        Call F12Button_Click(sender, New System.EventArgs)
                    End If

                Case Keys.F9
                    Call F9Button_Click(F9Button, New System.EventArgs)

                Case Keys.F12
                    Call F12Button_Click(F12Button, New System.EventArgs)

            End Select

        Catch ex As Exception
            MessageBox.Show(Me, "FormEntrega_KeyDown: " & Chr(13) & Chr(10) & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Runs before the focused control sees the key. It returns True to consume a key, or falls
    ''' through to the base class. Setting wFocusNextControl or wFocusPrevControl picks a focus
    ''' direction. wTipoAcao "L" marks keys that stay inside a text box, and the box's colour is
    ''' then reset to white.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean

        Dim wControl As Control = Control.FromHandle(msg.HWnd)

        wControl = Control.FromHandle(msg.HWnd)

        Dim wFocusNextControl As Control = Nothing
        Dim wFocusPrevControl As Control = Nothing
        Dim wTipoAcao As String = ""

        Dim wControlAux As Control = Nothing

        ' A key code whose bits include all of OemClear's bits is consumed here and never reaches
        ' the control.
        If (keyData And Keys.OemClear) = Keys.OemClear Then
            Return True
        End If

        If Not wControl Is Nothing Then

            wFocusNextControl = Nothing
            wFocusPrevControl = Nothing
            wTipoAcao = ""

            Select Case keyData

                ' Up and Left leave a text box only when its whole text is selected or the caret
                ' is at position 0. Otherwise the caret moves inside the text and the field is
                ' marked for the colour reset. In a ComboBox only Left moves focus, leaving Up for
                ' the list; any other control moves back.
                Case Keys.Up, Keys.Left

                    If TypeOf wControl Is TextBox Then
                        With CType(wControl, TextBox)
                            If .SelectionLength = .TextLength OrElse .SelectionStart = 0 Then
                                wFocusPrevControl = wControl
                            Else
                                wTipoAcao = "L"
                            End If
                        End With

                    ElseIf TypeOf wControl Is RichTextBox Then
                        With CType(wControl, RichTextBox)
                            If .SelectionLength = .TextLength OrElse .SelectionStart = 0 Then
                                wFocusPrevControl = wControl
                            Else
                                wTipoAcao = "L"
                            End If
                        End With

                    ElseIf TypeOf wControl Is ComboBox Then
                        If keyData = Keys.Left Then wFocusPrevControl = wControl
                    Else
                        wFocusPrevControl = wControl
                    End If

                ' Mirror of the Up/Left case, but the caret must be at the end of the text, and
                ' only Right leaves a ComboBox. Example: with text "abc", Right moves focus when
                ' the caret is at 3 but stays in the box when it is at 1.
                Case Keys.Down, Keys.Right

                    If TypeOf wControl Is TextBox Then
                        With CType(wControl, TextBox)
                            If .SelectionLength = .TextLength OrElse .SelectionStart = .TextLength Then
                                wFocusNextControl = wControl
                            Else
                                wTipoAcao = "L"
                            End If
                        End With

                    ElseIf TypeOf wControl Is RichTextBox Then

                        With CType(wControl, RichTextBox)

                            If .SelectionLength = .TextLength OrElse .SelectionStart = .TextLength Then
                                wFocusNextControl = wControl
                            Else
                                wTipoAcao = "L"
                            End If

                        End With

                    ElseIf TypeOf wControl Is ComboBox Then
                        If keyData = Keys.Right Then wFocusNextControl = wControl
                    Else
                        wFocusNextControl = wControl
                    End If

                ' Escape is swallowed so it reaches neither the form nor the control.
                Case Keys.Escape

                    Return True

                Case Keys.Space

                    ' Space opens a closed ComboBox list; an open list is left as it is.
                    If TypeOf wControl Is ComboBox Then

                        If Not CType(wControl, ComboBox).DroppedDown Then CType(wControl, ComboBox).DroppedDown = (Not CType(wControl, ComboBox).DroppedDown)

                    ElseIf TypeOf wControl Is RadioButton Then
                    End If

                Case Else

                    ' Plain typing keys, without Alt, Shift or Control, mark a text box so its
                    ' highlight is reset while the user types. wTipoAcao is only ever "" or "L",
                    ' so AlterarCorControl is always called with False.
                    If (keyData And Keys.Alt) <> Keys.Alt AndAlso (keyData And Keys.Shift) <> Keys.Shift AndAlso (keyData And Keys.Control) <> Keys.Control Then
                        If TypeOf wControl Is TextBox OrElse TypeOf wControl Is RichTextBox Then wTipoAcao = "L"
                    End If

            End Select

            'Alterando a cor do Controle.
            If wTipoAcao <> "" Then FormControles.AlterarCorControl(wControl, wTipoAcao <> "L")

            'Focando um novo Controle...
            If wFocusNextControl IsNot Nothing OrElse wFocusPrevControl IsNot Nothing Then

                ' Inside a Panel or GroupBox the target is worked out again. Elsewhere the control
                ' itself stays in the variable and only sets the direction.
                If wControl.Parent IsNot Nothing Then

                    'Verificar se o Pai do Controle é Panel ou GroupBox...
                    If TypeOf wControl.Parent Is Panel OrElse TypeOf wControl.Parent Is GroupBox Then

                        If wFocusNextControl IsNot Nothing Then
                            'Já existe um proximo Controle a ser focado...
                            wFocusNextControl = Nothing

                            '// o Controle é o ultimo na coleção do Parent ???...
                            If wControl.TabIndex = wControl.Parent.Controls.Count - 1 Then
                                ' The last control by TabIndex in its parent keeps itself as the
                                ' marker, so the forward move below still happens. Example: with 3
                                ' children, TabIndex 2 equals 3 - 1.
                                wFocusNextControl = wControl

                            Else
                                'O Controle não é o ultimo na coleção do Parent...
                                'Verificando se existe algum Panel ou GroupBox(ProxContPanGrp)...
                                wControlAux = Me.GetNextControl(wControl, True)

                                ' Walks forward in tab order until it finds a tab stop, Panel or
                                ' GroupBox. If it finds none, both variables stay empty and the
                                ' key goes to the base class.
                                Do While wControlAux IsNot Nothing
                                    If wControlAux.TabStop OrElse TypeOf wControlAux Is Panel OrElse TypeOf wControlAux Is GroupBox Then Exit Do
                                    wControlAux = Me.GetNextControl(wControlAux, True)
                                Loop
                                If wControlAux IsNot Nothing Then wFocusNextControl = wControlAux
                            End If

                        Else

                            'Verificando se existe algum Panel ou GroupBox(ProxContPanGrp) antes do Controle atual...
                            wFocusPrevControl = Nothing

                            '// o Controle é o primeiro na coleção...?
                            If wControl.TabIndex = 0 Then
                                'O Controle é o primeiro na coleção.
                                wFocusPrevControl = wControl
                            Else
                                'O Controle não é o primeiro, verificar se existe Panel ou GroupBox antes do Controle...
                                wControlAux = Me.GetNextControl(wControl, False)

                                ' The same search, walking backwards in tab order.
                                Do While wControlAux IsNot Nothing
                                    If wControlAux.TabStop OrElse TypeOf wControlAux Is Panel OrElse TypeOf wControlAux Is GroupBox Then Exit Do
                                    wControlAux = Me.GetNextControl(wControlAux, False)
                                Loop
                                If wControlAux IsNot Nothing Then wFocusPrevControl = wControlAux
                            End If
                        End If
                    End If
                End If

                If wFocusNextControl IsNot Nothing OrElse wFocusPrevControl IsNot Nothing Then
                    ' The found control is only tested for Nothing. SelectNextControl starts from
                    ' wControl and moves forward if a next control was set, backward otherwise; it
                    ' counts only tab stops, enters nested containers and wraps around at the
                    ' ends.
                    MyBase.SelectNextControl(wControl, (wFocusNextControl IsNot Nothing), True, True, True)
                    Return True
                End If
            End If
        End If

        ' Keys not consumed above get the normal form handling.
        Return MyBase.ProcessCmdKey(msg, keyData)

    End Function

#Region "Metodos - Evento Control Enter/Leave"

    Private Sub EventControlBackColorEnter(ByVal sender As Object, ByVal e As EventArgs)

        If sender Is TEditData Then
            ' On entering, the caret goes to the start of TEditData with nothing selected. If the
            ' field is a TextBox or RichTextBox, this caret and selection then drive the arrow-key
            ' checks in ProcessCmdKey.
            TEditData.SelectionStart = 0
            TEditData.SelectionLength = 0
        End If

        FormControles.AlterarCorControl(sender, True)

    End Sub

    Private Sub EventControlBackColorLeave(ByVal sender As Object, ByVal e As EventArgs)

        ' Leaving restores the white background and, for an enabled control, black text.
        FormControles.AlterarCorControl(sender, False)

    End Sub

#End Region

End Class
