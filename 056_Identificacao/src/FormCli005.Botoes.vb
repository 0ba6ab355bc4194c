' Each of the client form's button handlers opens a secondary form modally, with this form as
' owner, and disposes it once it closes. The F3 and F6 handlers disable their button while the
' dialog is open, so repeated clicks are ignored. Any exception appears in a message box titled
' with the handler's name.
Imports System.Drawing.Printing
Partial Public Class FormCli005
    Inherits System.Windows.Forms.Form

    Private Sub f3Button_Click(sender As Object, e As EventArgs) Handles f3Button.Click
        'Form Clientes-DCH-Cheques Devolvidos
        Dim frmDCH001 As New FormDch001()
        Try
            If f3Button.Enabled Then
                f3Button.Enabled = False
                ' Before opening, the dialog gets the user value held in
                ' Almevik.ProPublicas.sUser.
                frmDCH001.sUser = Almevik.ProPublicas.sUser
                frmDCH001.ShowDialog(Me)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f3Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Finally runs on both success and error, so the button always comes back enabled.
            ' ShowDialog leaves the closed form undisposed, so it is released here.
            f3Button.Enabled = True
            frmDCH001.Dispose()
        End Try
    End Sub
    '-----------------------------------------------------------------------------------
    Private Sub f5Button_Click(sender As Object, e As EventArgs) Handles f5Button.Click
        'Form Clientes-ACP-Formas de Acompanhar
        Dim frmAcomp001 As New FormAcomp002()
        Try
            frmAcomp001.ShowDialog(Me)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            frmAcomp001.Dispose()
        End Try
    End Sub

    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click
        'Form Clientes - OBS
        Dim frmObs001 As New FormObs()
        Try
            If F6Button.Enabled Then
                F6Button.Enabled = False
                ' The observation box is cleared so that the dialog opens empty.
                frmObs001.textObs.Text = String.Empty
                frmObs001.ShowDialog(Me)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            F6Button.Enabled = True
            ' The dialog is disposed here for the same reason as in the F3 handler, because
            ' ShowDialog does not free it on close.
            frmObs001.Dispose()
        End Try
    End Sub
    '-----------------------------------------------------------------------------

End Class
