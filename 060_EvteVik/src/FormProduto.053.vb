Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.Util
Imports System.Data.OleDb
Imports Auxiliares
Imports Almevik
Imports System.ServiceModel
Imports System.IO

Partial Class FormProduto
    Private Sub ProdutoButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProdutoButtonRedim.Click
        Dim bRetorno As Boolean
        Dim bPessoa As Boolean
        Try
            bRetorno = Permissao.Autoriza_Modulo_Funcao(410, ProPublicas.sUser, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, "", False)

            If Not bRetorno Then
                bRetorno = Permissao.Autoriza_Modulo_Funcao(409, ProPublicas.sUser, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, "", False)
                bPessoa = bRetorno
            End If

            If bRetorno Then
                Dim oForm As New FormPro001.FormPro001
                ClassSevAux.Tela(True, Me)
                oForm._bAdmin = _bAdmin
                oForm._bTotal = _bTotal
                oForm._bAtivacao = bPessoa
                oForm.ShowDialog()
                ClassSevAux.Tela(False, Me)
            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch Ex As Exception
            MessageBox.Show(Ex.Message, "Erro ProdutoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
