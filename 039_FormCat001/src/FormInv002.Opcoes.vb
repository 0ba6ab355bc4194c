' Two check-box handlers: EstDemCheckBox enables MinTextBox and DemTextBox only while it is
' checked, and both handlers then return focus to QtdTextBox with its text selected, showing any
' exception in an error box.
Partial Public Class FormInv002
    Inherits System.Windows.Forms.Form

    Private Sub EstDemCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles EstDemCheckBox.CheckedChanged
        Try
            MinTextBox.Enabled = EstDemCheckBox.Checked
            DemTextBox.Enabled = EstDemCheckBox.Checked
            QtdTextBox.Focus()
            QtdTextBox.SelectAll()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro EstDemCheckBox_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub VencCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles VencCheckBox.CheckedChanged
        Try
            ' VencCheckBox's checked state is never read here; toggling it only moves focus.
            QtdTextBox.Focus()
            QtdTextBox.SelectAll()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VencCheckBox_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
