' Handles the F7, F8 and F9 function-key buttons of the transfer form. F7 asks for the report
' scope and whether to ignore discard/promotion items, then passes both flags to GeraRelatorio. F8
' switches focus between the products grid and the current store's TransferirTextBox by toggling
' the grid's Enabled state. F9 calls Sair. Every handler shows errors in a message box instead of
' letting them escape.
Imports System.Data.OleDb
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
Imports Conexao.Conexao
Imports Auxiliares.SMessages

' ReSharper disable InconsistentNaming
Partial Public Class FormTrans001
    Inherits System.Windows.Forms.Form

    Private Sub F7Button_Click(sender As Object, e As EventArgs) Handles F7Button.Click
        Dim Res As DialogResult = New DialogResult
        Dim Msg = New Auxiliares.SMessages
        Dim NtFogo As Boolean
        Dim Todas As Boolean
        Try
            Res = Msg.SvMsgBox("Atenção", "Relatório de Remanejamento:", MessageBoxIcon.Information,
                               "OK;Yes;No;", "&Loja;&Todas;&Cancela;", Me, DialogResult.OK, ContentAlignment.MiddleCenter)

            ' The labels "&Loja;&Todas;&Cancela;" line up with OK, Yes and No. OK reports one
            ' store and Yes reports all stores. No cancels, and any other result leaves Todas at
            ' its default False.
            Select Case Res
                Case DialogResult.OK
                    Todas = False
                Case DialogResult.Yes
                    Todas = True
                Case DialogResult.No
                    Exit Sub
            End Select

            ' NtFogo is the inverse of the answer: No sets it True, and Yes, the default button,
            ' sets it False.
            If MessageBox.Show(Me, "Ignora Descarte/Promoção? ", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                               MessageBoxDefaultButton.Button1) = DialogResult.No Then
                NtFogo = True
            Else
                NtFogo = False
            End If

            GeraRelatorio(NtFogo, Todas)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F7Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub F8Button_Click(sender As Object, e As EventArgs) Handles F8Button.Click
        Dim Loja As Integer
        Try
            If F8Button.Enabled Then
                F8Button.Select()
                PegaLoja(Loja)
                ' Keeping the button disabled during the toggle, and re-enabling it in the Catch,
                ' stops an error from leaving F8 permanently off.
                F8Button.Enabled = False
                ' Each press flips the grid. When it is enabled, Botao(False) runs and the grid
                ' gets focus. When it is disabled, Botao(True) runs and focus goes to the text box
                ' on the tab page indexed by Loja.
                ProdutosDataGridView.Enabled = Not ProdutosDataGridView.Enabled
                If ProdutosDataGridView.Enabled Then
                    Botao(False)
                    ProdutosDataGridView.Refresh()
                    ProdutosDataGridView.Select()
                Else
                    Botao(True)
                    LojaTabControl.TabPages(Loja).Controls("TransferirTextBox").Select()
                End If
                F8Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F8Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F8Button.Enabled = True
        End Try
    End Sub
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            Sair()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
