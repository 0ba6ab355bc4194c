Imports System.Windows.Forms
Imports Auxiliares.Publicas
Imports Conexao.GenericCommand
Imports Conexao.Permissao
Imports Almevik.ProPublicas

Partial Class FormCompras
    Private Sub TransferenciaButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TransferenciaButtonRedim.Click

        Dim frmComTela As New FormTrans001.Transferencia

        Try

            If Autoriza_Modulo_Funcao(461, sUser, sCodLoja, GenericConnection, False) = True Then

                Tela(True, Me)
                frmComTela.Inicializa(Me)
                Tela(False, Me)

            Else
                MessageBox.Show("Usuário Não Autorizado !",
                                "Atenção",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
            End If

        Catch oExcept As Exception
            MessageBox.Show(oExcept.Message, "Erro TransferenciaButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Visible = True
        End Try

    End Sub

End Class
