' A modal date-range picker with two date editors. Load seeds them from the public fields the
' caller set, from the company's DTA_FATURAMENTO value, or from today. Pressing Enter in the final
' editor validates the range, copies each editor's ValueAMD into sDtInicio and sDtFinal, and
' returns OK. F9 or Escape clears both fields and returns Cancel. ProcessCmdKey lets arrow keys
' move between controls, and the Enter and Leave handlers call AlterarCorControl with True and
' False.
Imports Auxiliares.Publicas
Imports ZenreRa

Public Class FormData001


    ''' <summary>
    ''' The border style is set after InitializeComponent, so FixedSingle replaces whatever the
    ''' designer chose and the user cannot drag-resize the window.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
    End Sub

    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim baseParams As System.Windows.Forms.CreateParams = MyBase.CreateParams
            ' An extra class-style bit is ORed onto the base parameters, so every bit the base
            ' already set is kept; Windows reads this when the handle is created.
            baseParams.ClassStyle = baseParams.ClassStyle Or &H200
            Return baseParams
        End Get
    End Property

    ''' <summary>
    ''' These fields work as both input and output: values preset before Load seed the editors
    ''' through objDATA.SToC, and on confirm they are overwritten with ValueAMD strings, or emptied
    ''' on cancel.
    ''' </summary>
    Public sDtInicio As String = New String(String.Empty)
    Public sDtFinal As String = New String(String.Empty)
    ''' <summary>
    ''' When non-empty, this seeds both editors in Load, and on confirm it is the latest final date
    ''' accepted.
    ''' </summary>
    Public sDtMin As String = New String(String.Empty)
    ''' <summary>
    ''' This is the largest allowed day difference from the initial date to the final date; zero
    ''' turns the check off.
    ''' </summary>
    Public _iMaxDia As Integer
    'MA-Mes Anterior
    Public TipoDataDefault As String

    ''' <summary>
    ''' The results are cleared before the Cancel result ends the modal dialog, so a caller reading
    ''' the fields after Cancel sees empty strings.
    ''' </summary>
    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        sDtInicio = ""
        sDtFinal = ""
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub FormData001_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Concatenating "" turns Nothing into an empty string before Trim. Only "" and "MA" have
        ' branches below; any other value leaves both editors for the fallback further down.
        TipoDataDefault = (TipoDataDefault & "").Trim
        Try
            If TipoDataDefault = "" Then
                ' sDtMin takes precedence over sDtInicio and sDtFinal: both editors start on that
                ' single day.
                If sDtMin <> String.Empty Then
                    TEditDataFinal.Text = objDATA.SToC(sDtMin)
                    TEditDataInicial.Text = TEditDataFinal.Text
                Else
                    If sDtFinal = "" _
                    Then
                        ' With no preset final date, the company's DTA_FATURAMENTO is used, or
                        ' today when GetValueDBNull falls back.
                        TEditDataFinal.Text = objDATA.DToC(objAUX.GetValueDBNull(drEmpresa("DTA_FATURAMENTO"), Date.Now))
                    Else
                        TEditDataFinal.Text = objDATA.SToC(sDtFinal)
                    End If

                    If sDtInicio <> "" _
                    Then
                        TEditDataInicial.Text = objDATA.SToC(sDtInicio)
                    Else
                        ' With no preset initial date, the range starts as one day, equal to the
                        ' final date.
                        TEditDataInicial.Text = TEditDataFinal.Text
                    End If

                End If

                TEditDataInicial.Focus()
            ElseIf TipoDataDefault = "MA" Then
                Dim wDtIni As Date
                If objAUX.GetValueDBNull(drEmpresa("DTA_FATURAMENTO"), "").ToString = "" Then
                    wDtIni = Date.Now
                Else
                    wDtIni = drEmpresa("DTA_FATURAMENTO")
                End If

                ' From day 28 on, the billing month itself is used; earlier, subtracting Day lands
                ' on the previous month's last day. Example: 15 March becomes the last day of
                ' February, so the range is 1 Feb to end of Feb; 30 March gives 1 March to 30
                ' March.
                If wDtIni.Day < 28 Then
                    wDtIni = wDtIni.AddDays(wDtIni.Day * -1)
                End If
                ' Subtracting Day - 1 days moves to the first day of the same month.
                TEditDataInicial.Text = objDATA.DToC(wDtIni.AddDays((wDtIni.Day - 1) * -1))
                TEditDataFinal.Text = objDATA.DToC(wDtIni)
                Me.ActiveControl = TEditDataFinal
                TEditDataFinal.Focus()

            End If

            ' This fallback fills whichever editor is still empty, including after an unhandled
            ' TipoDataDefault.
            If TEditDataInicial.Text = "" Then
                TEditDataInicial.Text = objDATA.DToC(objAUX.GetValueDBNull(drEmpresa("DTA_FATURAMENTO"), Date.Now))
            End If

            If TEditDataFinal.Text = "" Then
                TEditDataFinal.Text = objDATA.DToC(objAUX.GetValueDBNull(drEmpresa("DTA_FATURAMENTO"), Date.Now))
            End If

            ' Leave handlers are attached here in code, while the Enter handler is wired with
            ' Handles; both editors share the same pair.
            AddHandler TEditDataFinal.Leave, AddressOf EventControlBackColorLeave
            AddHandler TEditDataInicial.Leave, AddressOf EventControlBackColorLeave

        Catch ex As Exception
            ' Errors are only shown; the form stays open with whatever the editors already hold.
            MessageBox.Show("FormData001_Load: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the limit is off or the range fits. Every warning path falls through
    ''' with the initial False, so callers just stop.
    ''' </summary>
    Private Function VerificaMaxDia() As Boolean
        Dim sMsgAux As String = String.Empty
        VerificaMaxDia = False
        Try

            ' A zero limit skips even the empty-date checks; the Enter handler repeats those
            ' checks for that case.
            If _iMaxDia = 0 Then
                Return True
            End If

            If TEditDataInicial.ValueAMD = String.Empty Then
                sMsgAux &= If(sMsgAux <> "", vbNewLine, "") & "Data Inicial Inválida !"
            End If

            If TEditDataFinal.ValueAMD = String.Empty Then
                sMsgAux &= If(sMsgAux <> "", vbNewLine, "") & "Data Final Inválida !"
            End If

            If sMsgAux = String.Empty Then
                ' DateDiff counts final minus initial. With a limit of 31, 1 Jan to 31 Jan gives
                ' 30 and passes, while 1 Jan to 2 Feb gives 32 and warns. An inverted range gives
                ' a negative count and passes here; the caller rejects it afterwards.
                If CInt(DateDiff(DateInterval.Day, objDATA.CToD(TEditDataInicial.Text), objDATA.CToD(TEditDataFinal.Text))) <= _iMaxDia Then
                    Return True
                Else
                    MessageBox.Show(Me, "Intervalo Máximo de " & _iMaxDia & " Dia(s) !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Else
                MessageBox.Show(Me, sMsgAux, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            ' The wrapped exception propagates to the final editor's KeyDown handler, which
            ' catches it and shows it.
            Throw New Exception("Erro VerificaMaxDia: " & vbNewLine & ex.Message)
        End Try
    End Function

    Private Sub FormData001_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try

            ' Both F9 and Escape go through the same cancel path as the button.
            Select Case e.KeyValue
                Case Keys.F9, Keys.Escape
                    F9Button_Click(Me.F9Button, Nothing)
            End Select

        Catch ex As Exception
            MessageBox.Show("FormData001_keydown: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub TEditDataFinal_keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TEditDataFinal.KeyDown
        Dim sMsg As String = ""
        Dim bFocus As Control = Nothing

        Try

            Select Case e.KeyValue
                Case Keys.Enter

                    ' A final date later than sDtMin is replaced by sDtMin, and the user must
                    ' press Enter again to confirm.
                    If sDtMin <> String.Empty AndAlso objDATA.SToD(sDtMin) < objDATA.CToD(TEditDataFinal.Text) Then
                        MessageBox.Show("Data Maior que Data Permitida: " & objDATA.SToC(sDtMin), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        TEditDataFinal.Text = objDATA.SToC(sDtMin)
                        TEditDataFinal.Focus()
                        Exit Sub
                    End If

                    ' The range-length check runs before the individual checks, so its warning
                    ' appears first and stops the handler.
                    If VerificaMaxDia() = False Then Exit Sub

                    ' Messages accumulate on separate lines, and bFocus keeps the first failing
                    ' editor so focus returns to it.
                    If TEditDataInicial.ValueAMD = String.Empty Then
                        sMsg &= If(sMsg <> "", vbNewLine, "") & "Data Inicial Inválida !"
                        bFocus = If(bFocus Is Nothing, TEditDataInicial, bFocus)
                    End If

                    If TEditDataFinal.ValueAMD = String.Empty Then
                        sMsg &= If(sMsg <> "", vbNewLine, "") & "Data Final Inválida !"
                        bFocus = If(bFocus Is Nothing, TEditDataFinal, bFocus)
                    End If

                    ' The order is compared only when both dates are valid, because SToD is not
                    ' called on empty values.
                    If TEditDataInicial.ValueAMD <> String.Empty AndAlso TEditDataFinal.ValueAMD <> String.Empty AndAlso objDATA.SToD(TEditDataInicial.ValueAMD) > objDATA.SToD(TEditDataFinal.ValueAMD) Then
                        sMsg &= If(sMsg <> "", vbNewLine, "") & "Data Inicial Maior que a Final !"
                        bFocus = If(bFocus Is Nothing, TEditDataInicial, bFocus)
                    End If

                    ' Only this path writes the results; setting DialogResult to OK ends a modal
                    ' ShowDialog.
                    If sMsg = "" Then

                        sDtInicio = TEditDataInicial.ValueAMD
                        sDtFinal = TEditDataFinal.ValueAMD

                        Me.DialogResult = DialogResult.OK
                    Else
                        MessageBox.Show(sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        If Not bFocus Is Nothing Then
                            bFocus.Focus()
                        End If


                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show("TEditDataFinal_keydown: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub TEditDataInicial_keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TEditDataInicial.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    ' Enter in the initial editor only moves to the final editor, so confirmation
                    ' always happens from the final editor.
                    TEditDataFinal.Focus()
            End Select
        Catch ex As Exception
            MessageBox.Show("TEditDataInicial_keydown: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean

        ' The focused child is found from the message's window handle; when none is found, every
        ' key goes straight to the base class.
        Dim fCtrl As Control = Control.FromHandle(msg.HWnd)
        fCtrl = Control.FromHandle(msg.HWnd)
        Dim fNxCtrl As Control = Nothing

        ' Any key code containing all the bits of Keys.OemClear is consumed here and never reaches
        ' a control.
        If (keyData And Keys.OemClear) = Keys.OemClear Then Return True

        If (fCtrl IsNot Nothing) Then
            Dim fNxTabCtrlWrk As Control = Nothing
            Dim fPvTabCtrlWrk As Control = Nothing
            Dim sCursor As String = ""
            Select Case keyData
                Case Keys.Right, Keys.Down
                    If TypeOf fCtrl Is TextBox Then
                        ' Right or Down leaves a text box only when its whole text is selected or
                        ' the caret is at the end; otherwise the key stays inside the text and
                        ' sCursor marks it.
                        If CType(fCtrl, TextBox).SelectionLength = CType(fCtrl, TextBox).TextLength OrElse _
                            CType(fCtrl, TextBox).SelectionStart = CType(fCtrl, TextBox).TextLength Then
                            fNxTabCtrlWrk = fCtrl
                        Else
                            sCursor = "L"
                        End If
                    ElseIf TypeOf fCtrl Is RichTextBox Then
                        If CType(fCtrl, RichTextBox).SelectionLength = CType(fCtrl, RichTextBox).TextLength OrElse _
                            CType(fCtrl, RichTextBox).SelectionStart = CType(fCtrl, RichTextBox).TextLength Then
                            fNxTabCtrlWrk = fCtrl
                        Else
                            sCursor = "L"
                        End If
                    ElseIf TypeOf fCtrl Is ComboBox Then
                        ' In a combo box only Right moves on; Down is left to the combo box to
                        ' change its item.
                        If keyData = Keys.Right Then
                            fNxTabCtrlWrk = fCtrl
                        End If
                    Else
                        fNxTabCtrlWrk = fCtrl
                    End If
                Case Keys.Left, Keys.Up
                    If TypeOf fCtrl Is TextBox Then
                        If CType(fCtrl, TextBox).SelectionLength = CType(fCtrl, TextBox).TextLength OrElse _
                            CType(fCtrl, TextBox).SelectionStart = 0 Then
                            fPvTabCtrlWrk = fCtrl
                        Else
                            sCursor = "L"
                        End If
                    ElseIf TypeOf fCtrl Is RichTextBox Then
                        If CType(fCtrl, RichTextBox).SelectionLength = CType(fCtrl, RichTextBox).TextLength OrElse _
                            CType(fCtrl, RichTextBox).SelectionStart = 0 Then
                            fPvTabCtrlWrk = fCtrl
                        Else
                            sCursor = "L"
                        End If
                    ElseIf TypeOf fCtrl Is ComboBox Then
                        If keyData = Keys.Left Then
                            fPvTabCtrlWrk = fCtrl
                        End If
                    Else
                        fPvTabCtrlWrk = fCtrl
                    End If
                ' Escape is consumed here after cancelling, so it does not reach the KeyDown
                ' handlers.
                Case Keys.Escape
                    F9Button_Click(Me.F9Button, Nothing)
                    Return True
                Case Keys.Space
                    ' Space opens a closed combo box; the key still continues to the base class.
                    If TypeOf fCtrl Is ComboBox Then
                        If CType(fCtrl, ComboBox).DroppedDown = False Then
                            CType(fCtrl, ComboBox).DroppedDown = Not (CType(fCtrl, ComboBox).DroppedDown)
                        End If
                    End If
                Case Else
                    ' Unmodified keys typed in a text box set the same marker as caret moves
                    ' inside the text.
                    If ((keyData And Keys.Alt) <> Keys.Alt) AndAlso ((keyData And Keys.Shift) <> Keys.Shift) AndAlso _
                        ((keyData And Keys.Control) <> Keys.Control) Then
                        If TypeOf fCtrl Is TextBox OrElse TypeOf fCtrl Is RichTextBox Then
                            sCursor = "L"
                        End If
                    End If
            End Select
            ' The marker always leads to a False argument, the same one the Leave handler passes.
            If sCursor <> "" Then
                AlterarCorControl(CType(fCtrl, Control), sCursor <> "L")
            End If
            If Not fNxTabCtrlWrk Is Nothing OrElse Not fPvTabCtrlWrk Is Nothing Then
                ' A Panel or GroupBox parent turns the candidate into a real next or previous
                ' control, or clears it; for any other parent the control itself stays as the
                ' candidate.
                If Not (fCtrl.Parent Is Nothing) Then
                    If TypeOf fCtrl.Parent Is System.Windows.Forms.Panel OrElse TypeOf fCtrl.Parent Is Windows.Forms.GroupBox Then
                        If Not fNxTabCtrlWrk Is Nothing Then
                            fNxTabCtrlWrk = Nothing
                            ' The last TabIndex in the container counts as a boundary, and the
                            ' control stays as its own candidate.
                            If fCtrl.TabIndex = fCtrl.Parent.Controls.Count - 1 Then
                                fNxTabCtrlWrk = fCtrl
                            Else
                                ' GetNextControl is walked forward, skipping controls without
                                ' TabStop unless they are a Panel or GroupBox. If none is found,
                                ' the candidate stays Nothing and the key goes to the base class.
                                fNxCtrl = Me.GetNextControl(fCtrl, True)
                                Do Until fNxCtrl Is Nothing
                                    If fNxCtrl.TabStop OrElse TypeOf fNxCtrl Is System.Windows.Forms.Panel OrElse TypeOf fNxCtrl Is System.Windows.Forms.GroupBox Then
                                        Exit Do
                                    Else
                                        fNxCtrl = Me.GetNextControl(fNxCtrl, True)
                                    End If
                                Loop
                                If Not fNxCtrl Is Nothing Then
                                    fNxTabCtrlWrk = fNxCtrl
                                End If
                            End If
                        Else
                            fPvTabCtrlWrk = Nothing
                            If fCtrl.TabIndex = 0 Then
                                fPvTabCtrlWrk = fCtrl
                            Else
                                fNxCtrl = Me.GetNextControl(fCtrl, False)
                                Do Until fNxCtrl Is Nothing
                                    If fNxCtrl.TabStop OrElse TypeOf fNxCtrl Is System.Windows.Forms.Panel OrElse TypeOf fNxCtrl Is System.Windows.Forms.GroupBox Then
                                        Exit Do
                                    Else
                                        fNxCtrl = Me.GetNextControl(fNxCtrl, False)
                                    End If
                                Loop
                                If Not fNxCtrl Is Nothing Then
                                    fPvTabCtrlWrk = fNxCtrl
                                End If
                            End If
                        End If
                    End If
                End If
                If Not fNxTabCtrlWrk Is Nothing OrElse Not fPvTabCtrlWrk Is Nothing Then
                    ' The candidate only decides the direction: forward if a next control was set,
                    ' otherwise backward. Selection always starts from fCtrl, with tab-stop-only,
                    ' nested and wrap enabled, and the key is consumed.
                    Me.SelectNextControl(fCtrl, Not fNxTabCtrlWrk Is Nothing, True, True, True)

                    Return True
                End If
            End If
        End If

        ' Keys that produced no navigation get the default processing.
        Return MyBase.ProcessCmdKey(msg, keyData)

    End Function

    ''' <summary>
    ''' Both editors share this handler. The caret goes to position 0 and AlterarCorControl gets
    ''' True, the counterpart of the Leave handler's False.
    ''' </summary>
    Private Sub TEditDataInicial_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TEditDataInicial.Enter, TEditDataFinal.Enter
        With CType(sender, TEditData)
            .SelectionStart = 0
        End With
        AlterarCorControl(sender, True)
    End Sub

    ''' <summary>
    ''' This handler is attached to both editors in Load.
    ''' </summary>
    Private Sub EventControlBackColorLeave(ByVal sender As System.Object, ByVal e As System.EventArgs)
        AlterarCorControl(sender, False)
    End Sub
End Class
