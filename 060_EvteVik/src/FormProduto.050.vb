Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.Util
Imports System.Data.OleDb
Imports Auxiliares
Imports Almevik
Imports System.ServiceModel
Imports System.IO

Partial Class FormProduto
    Private Sub PrecoButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrecoButtonRedim.Click
        Try
            If Permissao.Autoriza_Modulo_Funcao(412, ProPublicas.sUser, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, "", False) Then
                Dim oform As New FormPre001.FormPre001

                ClassSevAux.Tela(True, Me)
                oform.ShowDialog()
                ClassSevAux.Tela(False, Me)
            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch Ex As Exception
            MessageBox.Show(Ex.Message, "Erro PrecoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
