Partial Class FormCliente
    Private Sub FechamentoButton_Click(sender As Object, e As EventArgs) Handles FechamentoButtonRedim.Click
        Dim FormQui001 As New Quitacao.FormQui001
        Dim FormSl003 As New Quitacao.FormSl003
        Try
            ' Settlement and collections both check function 421, while the customer register
            ' checks 420.
            If Conexao.Permissao.Autoriza_Modulo_Funcao(421, Almevik.ProPublicas.sUser, Almevik.ProPublicas.sCodLoja, Conexao.GenericCommand.GenericConnection, False) = True Then
                ' The settlement screen opens only when the store choice is confirmed with OK. The
                ' store code is trimmed before it is handed over.
                If FormSl003.ShowDialog() = DialogResult.OK Then
                    FormQui001.sLoja = Trim(FormSl003.LojaTextBox.Text)
                    ' This public flag is passed on unchanged to the settlement screen.
                    FormQui001._bTotal = _bTotal
                    Tela(True, Me)
                    FormQui001.ShowDialog(Me)
                    Tela(False, Me)
                End If
            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro BancoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Visible = True
        End Try
    End Sub

End Class
