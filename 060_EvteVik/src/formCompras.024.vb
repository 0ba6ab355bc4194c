Imports System.Windows.Forms
Imports Auxiliares.Publicas
Imports Conexao.GenericCommand
Imports Conexao.Permissao
Imports Almevik.ProPublicas

Partial Class FormCompras
    Private Sub ManutençãoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManutençãoButtonRedim.Click

        Dim frmComTela As New CpaMan001.FormCpa010

        Try

            If Autoriza_Modulo_Funcao(462, sUser, sCodLoja, GenericConnection, False) = True Then

                Tela(True, Me)

                ' Both flags are set by whoever opens this form. They must be copied before
                ' ShowDialog and are forwarded only to the maintenance screen.
                frmComTela._bAdmin = _bAdmin
                frmComTela._bTotal = _bTotal

                frmComTela.ShowDialog(Me)
                Tela(False, Me)

            Else
                MessageBox.Show("Usuário Não Autorizado !",
                                "Atenção",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
            End If

        Catch oExcept As Exception
            MessageBox.Show(oExcept.Message, "Erro ManutençãoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Visible = True
        End Try

    End Sub

End Class
