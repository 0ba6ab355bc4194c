''' <summary>
''' The marked sales' report (Alt+F1 on the sales grid): the rows of ClassCommand.InfoVda shown
''' through the layout RelVendas.rdlc, whose data set is named Vendas.
''' </summary>
Public Class FormReport
    Inherits System.Windows.Forms.Form

    Public _dtDados As New DataTable
    Friend WithEvents RelatorioReportViewer As New Microsoft.Reporting.WinForms.ReportViewer With {.Name = "RelatorioReportViewer", .Dock = DockStyle.Fill}

    Public Sub New()
        Me.Controls.Add(RelatorioReportViewer)
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Vendas"
    End Sub

    Private Sub FormReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            With RelatorioReportViewer.LocalReport
                .ReportEmbeddedResource = "Quitacao.RelVendas.rdlc"
                .DataSources.Clear()
                .DataSources.Add(New Microsoft.Reporting.WinForms.ReportDataSource("Vendas", _dtDados))
            End With
            RelatorioReportViewer.RefreshReport()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormReport_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
