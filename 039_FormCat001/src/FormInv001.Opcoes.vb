' Reacts to two checkbox toggles on the form: both handlers move focus to the quantity box and
' select its text, and any exception is shown in a message box titled with the handler's name.
Partial Public Class FormInv001
    Inherits System.Windows.Forms.Form

    Public WithEvents ExcluirButton As Button
    Private WithEvents TimerBkp As Timer

    Private Sub EstDemCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles EstDemCheckBox.CheckedChanged
        Try
            ' The minimum and demand boxes stay editable only while this checkbox is checked, so
            ' unchecking it disables both at once.
            MinTextBox.Enabled = EstDemCheckBox.Checked
            DemTextBox.Enabled = EstDemCheckBox.Checked
            QtdTextBox.Focus()
            QtdTextBox.SelectAll()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message,
                            "Erro EstDemCheckBox_CheckedChanged",
                            MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
        Exit Sub
    End Sub

    Private Sub VencCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles VencCheckBox.CheckedChanged
        Try
            QtdTextBox.Focus()
            QtdTextBox.SelectAll()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message,
                            "Erro VencCheckBox_CheckedChanged",
                            MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
        Exit Sub
    End Sub

End Class
