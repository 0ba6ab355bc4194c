''' <summary>
''' Edits a note: the caller sets _sTitulo and _sTexto before showing the form, and Load copies them
''' into the caption and text box; after the form closes, _sTexto holds the trimmed edit only if F12
''' or its button closed it, while F9 closes without changing it.
''' </summary>
Public Class FormObs
    Public _sTexto As String
    Public _sTitulo As String
    Private Sub f12Button_Click(sender As Object, e As EventArgs) Handles f12Button.Click
        Try
            ' Stored before Close, so the caller reads the new text after the form shuts.
            _sTexto = Trim(textObs.Text)
            Me.Close()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub f9Button_Click(sender As Object, e As EventArgs) Handles f9Button.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub FormObs_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.Text = _sTitulo
            textObs.Text = _sTexto
            ' Starts the selection at the end of the text, so typing appends to the existing note.
            textObs.Select(textObs.Text.Length, textObs.Text.Length)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormObs_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormObs_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9
                    ' Calls the button handlers directly, so each key behaves exactly like its
                    ' button.
                    f9Button_Click(e, New EventArgs)
                Case Keys.F12
                    f12Button_Click(e, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormObs_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
