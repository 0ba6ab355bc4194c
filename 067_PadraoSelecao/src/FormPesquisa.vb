' Fills a grid with the store's selection patterns when the form loads, reading them with @CODLOJA
' from ProPublicas.sCodLoja. It leaves the chosen row in drSelecao for the caller to read after
' the form closes. Load resets drSelecao to Nothing, so closing without a choice, or with no
' current row, hands back Nothing.
Imports Almevik
Imports Conexao
Imports Conexao.ADOSeven

''' <summary>
''' The store's selection patterns (TB_PADRAO_SELECAO), which FormPped01 opens to pick one: Enter or
''' a double click hands the row back in drSelecao, Esc or F9 closes with none.
''' </summary>
Public Class FormPesquisa
    Public drSelecao As DataRow

    Private Sub FormPesquisa_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dt As New DataTable
        Dim oComando As New GenericCommand
        Try
            drSelecao = Nothing
            oComando.Connection = GenericCommand.GenericConnection
            oComando.CommandText = StringConexao.StringPadraoSel(False)
            oComando.Parameters.AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
            If New GenericSql().GenericReadSql(dt, oComando, "Padrao", Nothing, True) Then
                PadraoDataGridView.DataSource = dt
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormPesquisa_Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub Escolher()
        If PadraoDataGridView.CurrentRow IsNot Nothing Then
            ' The grid is bound to a DataTable, so each item is a DataRowView and its Row is a row
            ' of that table.
            drSelecao = CType(PadraoDataGridView.CurrentRow.DataBoundItem, DataRowView).Row
        End If
        Me.Close()
    End Sub

    Private Sub PadraoDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles PadraoDataGridView.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                ' Marking the key handled stops the grid from moving to the next row.
                e.SuppressKeyPress = True
                Escolher()
            Case Keys.Escape, Keys.F9
                Me.Close()
        End Select
    End Sub

    Private Sub PadraoDataGridView_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles PadraoDataGridView.CellDoubleClick
        ' RowIndex -1 is the header, so a double click on the header picks nothing.
        If e.RowIndex >= 0 Then Escolher()
    End Sub

End Class
