Imports System.Windows.Forms
Imports Auxiliares.Publicas
Imports Conexao.GenericCommand
Imports Conexao.Permissao
Imports Almevik.ProPublicas

Partial Class FormCompras
    Private Sub PedidoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PedidoButtonRedim.Click

        Dim frmComTela As New CpaAut001.Automatica

        Try

            If Autoriza_Modulo_Funcao(460, sUser, sCodLoja, GenericConnection, False) = True Then

                Tela(True, Me)
                ' Orders and transfers are opened through Inicializa with this form rather than
                ' ShowDialog.
                frmComTela.Inicializa(Me)
                Tela(False, Me)

            Else
                MessageBox.Show("Usuário Não Autorizado !",
                                "Atenção",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
            End If

        Catch oExcept As Exception
            MessageBox.Show(oExcept.Message, "Erro PedidoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Visible = True
        End Try

    End Sub

End Class
