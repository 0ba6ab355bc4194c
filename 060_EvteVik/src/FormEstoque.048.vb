Imports Conexao.GenericCommand
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas
Imports Conexao.Permissao

Partial Class FormEstoque
    Private Sub MovimentacaoButton_Click(sender As Object, e As EventArgs) Handles MovimentacaoButtonRedim.Click
        Dim objform As New FormMov001.FormInv006
        Try
            With objform
                ' All four movement rights are queried and stored on the screen before it opens,
                ' so the screen can enable each operation separately.
                ._strPermis.bMovimentacao = Autoriza_Modulo_Funcao(ModFun.eMovimentacao, sUser, sCodLoja, Conexao.GenericCommand.GenericConnection)
                ._strPermis.bEntrada = Autoriza_Modulo_Funcao(ModFun.eEntrada, sUser, sCodLoja, Conexao.GenericCommand.GenericConnection)
                ._strPermis.bSaida = Autoriza_Modulo_Funcao(ModFun.eSAIDA, sUser, sCodLoja, Conexao.GenericCommand.GenericConnection)
                ._strPermis.bTransferencia = Autoriza_Modulo_Funcao(ModFun.eTransferencia, sUser, sCodLoja, Conexao.GenericCommand.GenericConnection)
                ' The screen opens when at least one of the four rights is granted.
                If ._strPermis.bMovimentacao Or ._strPermis.bEntrada Or ._strPermis.bSaida Or ._strPermis.bTransferencia Then
                    Call Tela(True, Me)
                    objform.ShowDialog()
                    Call Tela(False, Me)
                Else
                    MessageBox.Show(Me, "Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MovimentacaoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Visible = True
            Exit Sub
        End Try
    End Sub

End Class
