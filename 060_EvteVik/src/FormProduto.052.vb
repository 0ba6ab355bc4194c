Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.Util
Imports System.Data.OleDb
Imports Auxiliares
Imports Almevik
Imports System.ServiceModel
Imports System.IO

Partial Class FormProduto
    Private Sub PromocaoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PromocaoButtonRedim.Click
        Try
            If Permissao.Autoriza_Modulo_Funcao(407, ProPublicas.sUser, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, "", False) Then
                Dim oForm As New FormPrm001.FormPrm001

                ClassSevAux.Tela(True, Me)

                oForm.ShowDialog()

                ClassSevAux.Tela(False, Me)
            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch Ex As Exception
            MessageBox.Show(Ex.Message, "Erro PromocaoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
