''' <summary>
''' Modal dialog that collects an authorization number and a reason for cancelling a transaction,
''' and reports the user's choice through DialogResult. F12, or Enter in the reason box, validates
''' both fields and closes with OK. F9 or Escape closes with No. Function keys go through the same
''' click handlers as the buttons, and each handler acts only while its button is enabled, so a
''' repeated press during handling is ignored.
''' </summary>
Public Class FormCancelarTransacao

    Public _oAguarde As FormAguarde

    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then
                F9Button.Enabled = False
                F12Button.Enabled = False
                ' No is set before closing so the caller can tell an abandoned dialog from a
                ' confirmed one.
                DialogResult = Windows.Forms.DialogResult.No
                Sair()
            End If
        Catch ex As Exception
            F9Button.Enabled = True
            F12Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled Then
                F9Button.Enabled = False
                F12Button.Enabled = False
                Confirmar()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Both buttons are re-enabled even after validation fails, so the user can correct the
            ' field and press F12 again.
            F9Button.Enabled = True
            F12Button.Enabled = True
        End Try
    End Sub

    Private Sub Confirmar()
        Try
            ' The dialog closes only when both fields pass; otherwise it stays open with focus on
            ' the failing field.
            If VerificarDadosTela() Then
                Me.Close()
                Me.DialogResult = DialogResult.OK
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Confirmar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub FormCancelarTransacao_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Starts with no result and puts focus on the authorization box, which is the first field
        ' validated.
        Me.DialogResult = DialogResult.None
        Me.TextBoxAutorizacao.Select()
    End Sub

    Private Sub Sair()
        Me.Close()
    End Sub

    Private Function VerificarDadosTela() As Boolean
        VerificarDadosTela = False
        Try
            ' Trim makes whitespace-only input count as empty. The authorization number is checked
            ' first, so each attempt shows at most one message.
            If String.IsNullOrEmpty(TextBoxAutorizacao.Text.Trim) Then
                MessageBox.Show(Me, "Número de Autorização Inválido", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.TextBoxAutorizacao.Focus()
            ElseIf String.IsNullOrEmpty(TextBoxMotivo.Text.Trim) Then
                MessageBox.Show(Me, "Motivo Inválido", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.TextBoxMotivo.Focus()
            Else
                VerificarDadosTela = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificarDadosTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    Private Sub FormCancelarTransacao_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' e.Control is a Boolean, and Keys.None (0) matches False, so these shortcuts fire only
        ' when Ctrl is not held.
        Select Case e.Control
            Case Keys.None
                Select Case e.KeyValue
                    Case Keys.F9, Keys.Escape
                        F9Button_Click(sender, New EventArgs)
                    Case Keys.F12
                        F12Button_Click(sender, New EventArgs)
                    Case Keys.Enter
                        ' Enter acts only when the focused control is exactly a TextBox. In the
                        ' reason box it confirms; in any other text box it moves focus to the next
                        ' control, wrapping around.
                        If sender.GetType Is GetType(FormCancelarTransacao) AndAlso
                           CType(sender, Form).ActiveControl.GetType Is GetType(TextBox) Then
                            If CType(CType(sender, Form).ActiveControl, TextBox).Name = TextBoxMotivo.Name Then
                                F12Button_Click(sender, New EventArgs)
                            Else
                                Me.SelectNextControl(Me.ActiveControl, True, True, False, True)
                            End If
                        End If
                End Select
        End Select
    End Sub
End Class
