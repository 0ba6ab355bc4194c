' Collects a date in a dialog. F12, a bare Enter in the date field or the F12 button confirm it,
' while F9, Escape or the F9 button cancel. Both paths disable the buttons first and set
' DialogResult, which closes a form shown with ShowDialog.
Imports System.Windows.Forms
Public Class FormData

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click

        Sair()
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click

        Confirmar()
    End Sub

    Private Sub Confirmar()

        ' Both buttons stay disabled while confirming, and the Finally block re-enables them only
        ' if the dialog is not closing.
        F9Button.Enabled = False
        F12Button.Enabled = F9Button.Enabled

        Try

            ' Removing slashes and blanks means a value such as " / / " counts as empty, so the
            ' form stays open.
            If (TEditDataInformada.Value.Replace("/", "").Trim <> String.Empty) Then
                TEditDataInformada.Text = TEditDataInformada.Value
                DialogResult = Windows.Forms.DialogResult.OK
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Confirmar", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            ' This covers both an empty date and an exception: the buttons come back and focus
            ' returns to the field for another try.
            If (DialogResult <> Windows.Forms.DialogResult.OK) Then
                F9Button.Enabled = True
                F12Button.Enabled = F9Button.Enabled
                TEditDataInformada.Focus()
            End If
        End Try

    End Sub

    Private Sub Sair()

        F9Button.Enabled = False
        F12Button.Enabled = F9Button.Enabled

        Try
            ' Cancelling leaves Text empty, unlike a confirmed date.
            TEditDataInformada.Text = ""
            DialogResult = Windows.Forms.DialogResult.Cancel
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F9Button.Enabled = True
            F12Button.Enabled = F9Button.Enabled
            TEditDataInformada.Focus()
        End Try

    End Sub

    Private Sub FormData_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Removes any selected text and leaves the caret at the start with nothing selected.
        TEditDataInformada.SelectedText = ""
        TEditDataInformada.SelectionLength = 0
        TEditDataInformada.SelectionStart = 0
    End Sub

    Private Sub FormData_keydown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try

            Select Case e.KeyValue

                Case Keys.F9, Keys.Escape
                    Sair()

                Case Keys.F12
                    Confirmar()

            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormData_keydown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub TEditDataInformada_KeyDown(sender As Object, e As KeyEventArgs) Handles TEditDataInformada.KeyDown

        ' Only a bare Enter confirms, so Enter with Shift, Ctrl or Alt is ignored here.
        If e.Modifiers = Nothing Then
            Select Case e.KeyValue
                Case Keys.Enter
                    Confirmar()
            End Select
        End If
    End Sub
End Class
