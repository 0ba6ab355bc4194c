''' <summary>
''' The store's parameters (menu Manutenção → Parâmetros): opens the parameter screens of this part.
''' </summary>
Public Class FormPar001

    ''' <summary>
    ''' The dialog is modal over this screen. Using disposes it once it closes, and any error is
    ''' shown in a message box rather than passed on.
    ''' </summary>
    Private Sub F2Button_Click(sender As Object, e As EventArgs) Handles F2Button.Click
        Try
            Using frm As New FormPre003
                frm.ShowDialog(Me)
            End Using
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F2Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Close()
    End Sub

    ''' <summary>
    ''' F2 and F9/Esc call the button handlers directly, so each key does the same as its button.
    ''' </summary>
    Private Sub FormPar001_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyValue
            Case Keys.F2
                F2Button_Click(sender, New EventArgs)
            Case Keys.F9, Keys.Escape
                F9Button_Click(sender, New EventArgs)
        End Select
    End Sub

End Class
