Partial Class FormCliente
    Private Sub bt_Cobranca_Click(sender As Object, e As EventArgs) Handles bt_CobrancaRedim.Click
        Try
            If Conexao.Permissao.Autoriza_Modulo_Funcao(421, Almevik.ProPublicas.sUser, Almevik.ProPublicas.sCodLoja, Conexao.GenericCommand.GenericConnection, False) = True Then
                Dim Clientes_Cobranca As New Clientes_Cobranca.FormEscolha
                ' This gives the collections choice dialog a reference back to this form.
                Clientes_Cobranca._oTela = Me
                Clientes_Cobranca.ShowDialog(Me)
            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro bt_Cobranca_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
