''' <summary>
''' Collects a note number and closes the form. Enter in the text box or F12 stores the trimmed
''' entry in _sNota and closes, while Escape or F9 close without storing, so _sNota keeps its
''' starting value. An empty entry shows a warning and puts focus back in the box instead of
''' closing.
''' </summary>
Public Class FormManual
    ''' <summary>
    ''' Changes only when a non-blank entry is confirmed, so code reading it after the form closes
    ''' can tell a cancel from a confirmation.
    ''' </summary>
    Public _sNota As String = New String(String.Empty)

    Private Sub sair()
        Me.Close()
    End Sub

    Private Sub FormManual_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Escape, Keys.F9
                    Call sair()
                Case Keys.F12
                    ' Trim makes an entry of only spaces count as empty, so it is rejected like a
                    ' blank one.
                    If Me.NotaTextBox.Text.Trim = String.Empty Then
                        MessageBox.Show(Me, "Por favor Informe um Número de Nota!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Me.NotaTextBox.Select()
                        Exit Sub
                    Else
                        _sNota = Me.NotaTextBox.Text.Trim
                        Call sair()
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub NotaTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles NotaTextBox.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                ' Same check as the F12 path, so Enter and F12 accept and reject exactly the same
                ' input.
                If Me.NotaTextBox.Text.Trim = String.Empty Then
                    MessageBox.Show(Me, "Por favor Informe um Número de Nota!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Me.NotaTextBox.Select()
                    Exit Sub
                Else
                    _sNota = Me.NotaTextBox.Text.Trim
                    Call sair()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
