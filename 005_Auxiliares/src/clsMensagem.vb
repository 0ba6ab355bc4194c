''' <summary>
''' Shows a small modal notice with a red label that can blink, and keeps it open until code calls
''' ReleaseWindow. Mensagem resets all state, builds the label, timer and form, and starts the
''' dialog through ShowDialogAsync. That call yields first, so Mensagem goes on and sets the text
''' through Display before the dialog appears. onFormClosing refuses every close until ReleaseWindow
''' sets bClose, ends the dialog and awaits oMensagemTask. Display can be called from another thread
''' and marshals itself onto the form's thread.
''' </summary>
Public Class clsMensagem

#Region "Campos Privados"
    Private oMensagem As Form = Nothing
    Delegate Sub _MSG(sMsg As String)
    ''' <summary>
    ''' Completes with the DialogResult once the dialog shown by Mensagem closes.
    ''' </summary>
    Public oMensagemTask As Task(Of DialogResult) = Nothing
    Private oLabel As Label = Nothing
    Private oTimerPisca As Timer = Nothing
    Private bClose As Boolean = False
    Private bonBotton As Boolean = False
    ''' <summary>
    ''' Blink interval in milliseconds; zero or less turns blinking off.
    ''' </summary>
    Private _iPiscaTempo As Integer = 500
    Private _wTela As Form
#End Region

    ''' <summary>
    ''' ControlBox is off, but closes such as Alt+F4 also land here and are cancelled until bClose
    ''' is set.
    ''' </summary>
    Private Sub onFormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        If Not bClose Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Each Tick flips visibility, so 500 ms gives 500 ms shown and 500 ms hidden, a one-second
    ''' cycle.
    ''' </summary>
    Private Sub OnTimedEvent(ByVal source As Object, ByVal e As EventArgs)
        If _iPiscaTempo > 0 Then oLabel.Visible = Not oLabel.Visible
    End Sub

    Public Sub Mensagem(ByVal sTexto As String, Optional ByVal iTimerPiscante As Integer = 500, Optional ByVal wTela As Form = Nothing)

        oMensagem = Nothing
        oMensagemTask = Nothing
        oLabel = Nothing
        ' Disposing stops the old timer from ticking against a label that is being replaced.
        If oTimerPisca IsNot Nothing Then oTimerPisca.Dispose()
        oTimerPisca = Nothing
        bClose = False
        bonBotton = False
        _iPiscaTempo = iTimerPiscante
        _wTela = wTela

        ' SetLabel and SetTimer build new objects only when their fields are Nothing, so the
        ' resets above make them start fresh.
        SetLabel()
        SetTimer()

        oMensagem = New Form
        bClose = False
        AddHandler oMensagem.FormClosing, AddressOf Me.onFormClosing
        oMensagem.StartPosition = FormStartPosition.Manual
        oMensagem.Controls.Add(oLabel)
        ' Matches the 444x50 label, which fills the client area.
        oMensagem.ClientSize = New System.Drawing.Size(444, 50)
        oMensagem.ControlBox = False
        oMensagem.ShowIcon = False
        oMensagem.ShowInTaskbar = False
        oMensagem.FormBorderStyle = FormBorderStyle.FixedSingle
        oMensagem.Controls.SetChildIndex(oLabel, 0)
        oLabel.BringToFront()

        If Not _wTela Is Nothing Then
            If bonBotton Then
                Dim nBorder As Integer = oMensagem.Width - oMensagem.ClientSize.Width
                oMensagem.Location = New Point(_wTela.DesktopBounds.Left + ((_wTela.Width - oMensagem.Width) / 2), _wTela.DesktopBounds.Top + (_wTela.DesktopBounds.Height - oMensagem.Height - nBorder - 25))
            Else
                oMensagem.StartPosition = FormStartPosition.CenterParent
            End If
        Else
            oMensagem.StartPosition = FormStartPosition.CenterScreen
        End If

        If Not oMensagem.Visible Then
            ' The form was just created, so this branch always starts the dialog; the task
            ' completes only when the dialog closes.
            oMensagemTask = ShowDialogAsync(oMensagem)
        End If

        Display(sTexto)

    End Sub

    Public Sub Display(ByVal sTexto As String)
        Dim _m As _MSG = Nothing
        ' From another thread, Display calls itself again through Invoke so that the label is
        ' touched on the form's thread.
        If Not oMensagem.InvokeRequired Then
            oLabel.Text = sTexto
            ' Refresh repaints at once, because the caller may keep the UI thread busy after
            ' showing the text.
            oLabel.Refresh()
            oMensagem.Refresh()
        Else
            _m = New _MSG(AddressOf Display)
            oMensagem.Invoke(_m, sTexto)
        End If
    End Sub

    Public Sub SetLabel()
        If oLabel Is Nothing Then
            oLabel = New Label
            oLabel.Dock = System.Windows.Forms.DockStyle.Fill
            oLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            oLabel.ForeColor = System.Drawing.Color.Red
            oLabel.Location = New System.Drawing.Point(0, 0)
            oLabel.Name = "LabelMensagem"
            oLabel.Size = New System.Drawing.Size(444, 50)
            oLabel.TabIndex = 0
            oLabel.Text = "__"
            oLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        End If
    End Sub

    Public Sub SetTimer()
        If oTimerPisca Is Nothing Then
            oTimerPisca = New Timer
            AddHandler oTimerPisca.Tick, AddressOf Me.OnTimedEvent
        End If
        oTimerPisca.Enabled = _iPiscaTempo > 0
        ' Interval is set only when enabled, since a Windows Forms Timer rejects intervals below
        ' one.
        If oTimerPisca.Enabled Then oTimerPisca.Interval = _iPiscaTempo
    End Sub

    ''' <summary>
    ''' As an Async Sub, the caller does not wait for the dialog to finish closing.
    ''' </summary>
    Public Async Sub ReleaseWindow()
        If oMensagem IsNot Nothing Then
            ' bClose must be set before the close, or onFormClosing cancels it. A notice on the screen ends
            ' through its DialogResult, as Close does a modal form on .NET: Mono refuses its Close while another
            ' modal form is the active one (the notice shown from a redraw's DoEvents under the screen that saves).
            Dim oForm As Form = oMensagem
            bClose = True
            oTimerPisca.Enabled = False
            If oMensagem.Modal Then oMensagem.DialogResult = DialogResult.Cancel Else oMensagem.Close()
            Await oMensagemTask
            ' Clears the field only if no newer Mensagem call replaced the form during the await.
            If oMensagem Is oForm Then oMensagem = Nothing
        End If
    End Sub

End Class
