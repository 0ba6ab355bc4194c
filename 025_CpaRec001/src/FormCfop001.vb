''' <summary>
''' Collects a numeric CFOP code in a text box and then closes the form. Only digits and control
''' keys are accepted while typing. Enter in the box, or F12 anywhere on the form, closes the form
''' only when the box holds non-blank text. F9 goes through Sair, which asks for confirmation before
''' closing when the box is blank. On load, focus is placed in the box.
''' </summary>
Public Class FormCfop001
    Private Sub CfopTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles CfopTextBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Windows.Forms.Keys.Enter
                    ' Trim makes whitespace-only text count as blank, so Enter on a blank box does
                    ' nothing here; the confirmation path in Sair is reached only through F9.
                    If Trim(CfopTextBox.Text) <> String.Empty Then
                        Sair()
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CfopTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub CfopTextBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles CfopTextBox.KeyPress
        Try
            ' Backspace and other control characters pass through so editing still works; any
            ' other non-digit keystroke is discarded by setting Handled.
            If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsDigit(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CfopTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub FormCfop001_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Windows.Forms.Keys.F9
                    Sair()
                Case Windows.Forms.Keys.F12
                    ' Reuses the box's Enter handler with synthetic arguments, so F12 follows the
                    ' same rule: it closes only when the box is non-blank.
                    CfopTextBox_KeyDown(sender, New KeyEventArgs(Keys.Enter))
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormCfop001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub FormCfop001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            CfopTextBox.Select()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormCfop001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub Sair()
        Try
            If Trim(CfopTextBox.Text) = String.Empty Then
                ' With a blank box, answering Yes closes the form and No leaves it open for input;
                ' any exception in Sair is swallowed without a message.
                If MessageBox.Show("Confirma Abandono Sem Informar CFOP?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    Me.Close()
                End If
            Else
                Me.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
