''' <summary>
''' The profitability screen's totals (F4): each money column of _drTotais, the sums of the marked
''' rows, on one line; Esc closes.
''' </summary>
Public Class FormTotal
    Inherits Form

    ''' <summary>
    ''' Must be set before the form is shown. Load walks this row's Table columns, so Nothing here
    ''' makes Load throw, and each column gives one grid line.
    ''' </summary>
    Public _drTotais As DataRow
    Private ReadOnly TotaisDataGridView As New DataGridView With {.Name = "TotaisDataGridView", .Dock = DockStyle.Fill, .ReadOnly = True,
        .AllowUserToAddRows = False, .RowHeadersVisible = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}

    Public Sub New()
        Me.Text = "Totais"
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Size = New Size(380, 260)
        ' KeyPreview lets the form's KeyDown see Esc even while the grid has focus.
        Me.KeyPreview = True
        TotaisDataGridView.Columns.Add("TOTAL", "Total")
        TotaisDataGridView.Columns.Add("VALOR", "Valor")
        TotaisDataGridView.Columns("VALOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Me.Controls.Add(TotaisDataGridView)
    End Sub

    Private Sub FormTotal_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        For Each oColuna As DataColumn In _drTotais.Table.Columns
            ' The label drops "VLR_" and turns underscores into spaces, so VLR_CUSTO_MEDIO shows
            ' as "CUSTO MEDIO". The value goes through FormatDec with 2 decimals.
            TotaisDataGridView.Rows.Add(oColuna.ColumnName.Replace("VLR_", "").Replace("_", " "), Auxiliares.Publicas.objAUX.FormatDec(_drTotais(oColuna).ToString, 2, True))
        Next
    End Sub

    Private Sub FormTotal_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

End Class
