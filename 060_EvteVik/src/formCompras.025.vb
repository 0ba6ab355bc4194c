Imports System.Windows.Forms
Imports Auxiliares.Publicas
Imports Conexao.GenericCommand
Imports Conexao.Permissao
Imports Almevik.ProPublicas

Partial Class FormCompras
    Private Sub RecepcaoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecepcaoButtonRedim.Click

        Dim frmComTela As New CpaRec001.FormRecPen

        Try

            If Autoriza_Modulo_Funcao(463, sUser, sCodLoja, GenericConnection, False) = True Then

                ' Only a company whose COD_RAMO is "M" gets the controlled-products warning.
                ' Cancel leaves before the receiving screen opens, so no Tela call runs on that
                ' path.
                If drEmpresa("COD_RAMO").ToString = "M" Then
                    If MessageBox.Show(
                         "Antes de Receber Notas com Produtos Controlados, " & ControlChars.NewLine &
                         "Certifique-se que o Cadastro dos Mesmos Estejam Corretos ! ",
                         "Atenção",
                         MessageBoxButtons.OKCancel,
                         MessageBoxIcon.Warning) = DialogResult.Cancel Then
                        Exit Sub
                    End If
                End If


                Tela(True, Me)
                frmComTela.ShowDialog()
                Tela(False, Me)

            Else
                MessageBox.Show("Usuário Não Autorizado !",
                                "Atenção",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
            End If

        Catch oExcept As Exception
            MessageBox.Show(oExcept.Message, "Erro RecepcaoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Visible = True
        End Try

    End Sub

End Class
