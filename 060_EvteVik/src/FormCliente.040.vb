Partial Class FormCliente
    Private Sub ClienteButton_Click(sender As Object, e As EventArgs) Handles ClienteButtonRedim.Click
        Dim FormCli001 As New Formcli001.FormCli001
        Dim Formrelcli As New TorneRia.Formrelcli
        Try
            If Conexao.Permissao.Autoriza_Modulo_Funcao(420, Almevik.ProPublicas.sUser, Almevik.ProPublicas.sCodLoja, Conexao.GenericCommand.GenericConnection, False) = True Then
                Formrelcli.ShowDialog()
                ' The customer form opens only if the report dialog closed without bF9 set.
                If Formrelcli.bF9 = False Then
                    FormCli001.sCdUser = Almevik.ProPublicas.sUser
                    FormCli001.TopMost = True
                    Tela(True, Me)
                    FormCli001.ShowDialog()

                End If
                ' This runs whether or not the customer form was shown.
                Tela(False, Me)

            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ClienteButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Visible = True
        End Try
    End Sub

End Class
