' Opens the export screen as a modal dialog over the maintenance form, keeping this form hidden
' and its button disabled while the dialog is open.
Imports System.Data.SqlClient
Imports Auxiliares.Auxiliar
Imports Conexao.GenericCommand
Imports Almevik.ProPublicas
Imports Conexao.Permissao
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar
Imports Auxiliares

Partial Class FormManutencao
    Private Sub ExportarButton_Click(sender As Object, e As EventArgs) Handles ExportarButtonRedim.Click
        Dim _Exportar As New FormExportar
        Try
            If ExportarButtonRedim.Enabled = True Then
                ' Disabling the button before ShowDialog keeps a second click from opening another
                ' export screen, and the form is shown again only after the dialog returns.
                ExportarButtonRedim.Enabled = False
                Me.Hide()
                _Exportar.ShowDialog(Me)
                Me.Visible = True
                ExportarButtonRedim.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ExportarButton.Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
