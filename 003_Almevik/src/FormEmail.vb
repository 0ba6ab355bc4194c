''' <summary>
''' Asks for the recipients (separated by ";"), the subject and the text of an e-mail. F12 keeps
''' what was typed; Esc clears the recipients, which the callers take as "do not send".
''' </summary>
Public Class FormEmail

    ' False where a standard message is set (the sale's e-mail, 004): the text box stays hidden.
    Public _bMsg As Boolean = True

    Private Sub FormEmail_Load(sender As Object, e As EventArgs) Handles Me.Load
        MsgLabel.Visible = _bMsg
        MsgTextBox.Visible = _bMsg
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Close()
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        EmailTextBox.Text = String.Empty
        Close()
    End Sub

    Private Sub FormEmail_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F12 Then
            F12Button.PerformClick()
        ElseIf e.KeyCode = Keys.F9 OrElse e.KeyCode = Keys.Escape Then
            F9Button.PerformClick()
        End If
    End Sub

End Class
