' Collects a surcharge amount in a dialog. A caller may preset _dAcrescimo before showing the
' form, and Load puts it into the text box through objAUX.FormatDec. Confirming happens through
' the F9 button or the Enter and F9 keys. Confirming parses the box back into _dAcrescimo and
' closes the form unless the value exceeds 99.99. The caller then reads the public field.
Imports Auxiliares
Imports Auxiliares.Publicas

Public Class FormAcrescimo
    ''' <summary>
    ''' Shared between Load, confirmation and the caller, and it stays set after Close.
    ''' </summary>
    Public _dAcrescimo As Decimal = 0
    Private Sub F9Button_Click(sender As System.Object, e As System.EventArgs) Handles F9Button.Click
        Try

            ' A blank or whitespace-only box is replaced with a formatted zero, so the parse below
            ' always has text and yields 0.
            If Trim(Me.AcrescimoTextBox.Text) = String.Empty Then
                Me.AcrescimoTextBox.Text = objAUX.FormatDec(0, 2, True)
            End If

            _dAcrescimo = objAUX.FormatDec(Me.AcrescimoTextBox.Text, 2, True)

            ' The same limit applies whether the value or the percentage option is selected. For
            ' example, 150 resets the box to zero and the form stays open.
            If _dAcrescimo > 99.99 Then
                Me.AcrescimoTextBox.Text = objAUX.FormatDec(0, 2, True)
                Exit Sub
            End If

            Sair()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub FormAcrescimo_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            Me.AcrescimoTextBox.Text = objAUX.FormatDec(_dAcrescimo, 2, True)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormAcrescimo_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub Sair()
        Try
            Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub
    Private Sub AcrescimoTextBox_KeyPress(ByVal sender As Object,
                                     ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles AcrescimoTextBox.KeyPress
        Try
            FormatVal.Valor(e, sender, False, 2)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AcrescimoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub
    Private Sub FormAcrescimo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try

            Select Case e.KeyData
                ' Both keys reuse the button handler, so there is one path for validating and
                ' closing.
                Case Keys.Enter, Keys.F9
                    F9Button_Click(sender, New System.EventArgs)
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormAcrescimo_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub
    Private Sub ValorRadioButton_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ValorRadioButton.CheckedChanged, PorcentagemRadioButton.CheckedChanged
        Try
            ' Both radio buttons share this handler, so either change refreshes the label and puts
            ' the cursor back in the amount box with its text selected.
            Label4.Visible = PorcentagemRadioButton.Checked
            AcrescimoTextBox.Select()
            AcrescimoTextBox.Focus()
            AcrescimoTextBox.SelectAll()
        Catch ex As Exception

        End Try
    End Sub
End Class
