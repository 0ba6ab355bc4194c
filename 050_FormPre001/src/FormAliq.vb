''' <summary>
''' Asks the ICMS rate whose prices the supplier's web server answer is read at; Enter or F12
''' takes the typed rate, Esc leaves it blank.
''' </summary>
Public Class FormAliq

    Private Sub FormAliq_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter, Keys.F12
                e.SuppressKeyPress = True
                Me.Close()
            Case Keys.Escape
                AliquotaTextBox.Text = String.Empty
                Me.Close()
        End Select
    End Sub

End Class
