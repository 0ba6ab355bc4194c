''' <summary>
''' Asks for the code of the dependant's dependant when the identification works off-line (Clien.ini
''' OnLine "2"): Enter keeps the typed code in CodDepDepString, Esc leaves it empty.
''' </summary>
Public Class FormDepDep002
    Inherits Form

    Public CodDepDepString As String = String.Empty
    Friend WithEvents CodigoTextBox As New TextBox With {.Left = 12, .Top = 28, .Width = 180, .MaxLength = 10}

    Public Sub New()
        Text = "Dependente do Dependente"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(204, 64)
        KeyPreview = True
        Controls.Add(New Label With {.Text = "Código:", .Left = 12, .Top = 8, .AutoSize = True})
        Controls.Add(CodigoTextBox)
    End Sub

    Private Sub FormDepDep002_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                CodDepDepString = CodigoTextBox.Text.Trim
                Close()
            Case Keys.Escape
                CodDepDepString = String.Empty
                Close()
        End Select
    End Sub
End Class
