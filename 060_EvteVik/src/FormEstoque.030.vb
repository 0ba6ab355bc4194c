Imports Conexao.GenericCommand
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas
Imports Conexao.Permissao

Partial Class FormEstoque
    Private Sub ImprimeButton_Click(sender As Object, e As EventArgs) Handles ImprimeButtonRedim.Click
        Dim objform As New Estoque_Imprime.FrmEscolha
        Try
            If Autoriza_Modulo_Funcao(ModFun.eImprime, sUser, sCodLoja, Conexao.GenericCommand.GenericConnection) Then
                Call Tela(True, Me)
                objform.ShowDialog()
                Call Tela(False, Me)
            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro PrecoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Visible = True
            Exit Sub
        End Try
    End Sub

End Class
