' Shows, for each row of a grid filled by the caller, the order price, the purchase unit price and
' their percentage difference, marked red when positive. The caller must fill dgvProdutos before
' the form loads, because Load reads it. If it is empty, Load shows a notice and closes the form.
' Otherwise Desenhar builds the columns and then Preenche adds the rows. Errors in both methods
' are rethrown with the method name as a prefix and shown by Load.
Imports System.Data.Common
Imports System.Data.SqlClient
Imports Auxiliares
Imports Conexao

Public Class FormCompara

    ''' <summary>
    ''' Filled by the caller; each row must have cells named VPEDIDO and UNITARIO, which Preenche
    ''' reads by name.
    ''' </summary>
    Public dgvProdutos As New DataGridView

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            sair()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCompara_KeyDown", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub Desenhar()
        Try
            With ProdutoDataGridView

                ' Preenche adds rows by position, so the column order Pedido, Compra, Diferenca
                ' must match its Rows.Add arguments.
                .Columns.Add("Pedido", "Pedido")
                .Columns("Pedido").Width = 122
                .Columns("Pedido").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                '
                .Columns.Add("Compra", "Compra")
                .Columns("Compra").Width = 122
                .Columns("Compra").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                '
                .Columns.Add("Diferenca", "Diferença %")
                .Columns("Diferenca").Width = 115
                .Columns("Diferenca").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            End With
        Catch ex As Exception
            ' Wraps the error with the method name so the message box in Load shows where it
            ' failed.
            Throw New Exception("Desenhar - " & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Sub FormCompara_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            If dgvProdutos.RowCount > 0 Then
                Desenhar()
                Preenche()
            Else
                MessageBox.Show(Me, "Não Há Produtos Para Comparação !", "Atenção", MessageBoxButtons.OK)
                sair()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCompara_Load", MessageBoxButtons.OK)
        End Try
    End Sub

    ''' <summary>
    ''' The difference is 100 minus VPEDIDO as a percentage of UNITARIO. For example, VPEDIDO 90 and
    ''' UNITARIO 100 gives 9000 / 100 = 90, then 100 - 90 = 10, shown in red. VPEDIDO 110 gives -10,
    ''' shown without red.
    ''' </summary>
    Private Sub Preenche()
        Try
            For i As Integer = 0 To dgvProdutos.RowCount - 1
                Dim dgvRow As DataGridViewRow = dgvProdutos.Rows(i)
                Dim ppeso_dif As Decimal = 0
                '
                ppeso_dif = 0
                ' A zero in either cell forces a difference of 0, which avoids dividing by a zero
                ' UNITARIO; a zero VPEDIDO with a nonzero UNITARIO also shows 0 rather than 100.
                If dgvRow.Cells("VPEDIDO").Value = 0 OrElse dgvRow.Cells("UNITARIO").Value = 0 Then
                    ppeso_dif = 0
                Else
                    ppeso_dif = (dgvRow.Cells("VPEDIDO").Value * 100)
                    ppeso_dif = ppeso_dif / dgvRow.Cells("UNITARIO").Value
                    ppeso_dif = 100 - ppeso_dif
                End If
                '
                ProdutoDataGridView.Rows.Add(dgvRow.Cells("VPEDIDO").Value, dgvRow.Cells("UNITARIO").Value, Publicas.objAUX.FormatDec(CStr(ppeso_dif), 2, True) & "%")
                '
                If ppeso_dif > 0 Then
                    ' The row just added is the last one, so its index is RowCount - 1.
                    Dim linha_atual As Integer = ProdutoDataGridView.RowCount - 1
                    ProdutoDataGridView.Rows(linha_atual).Cells("Diferenca").Style.ForeColor = Color.Red
                End If
            Next
        Catch ex As Exception
            Throw New Exception("Preenche - " & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Sub sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub FormCompara_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                ' F9 and Escape both close the form, the same as clicking F9Button.
                Case Windows.Forms.Keys.F9, Windows.Forms.Keys.Escape
                    sair()
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCompara_KeyDown", MessageBoxButtons.OK)
        End Try
    End Sub
End Class
