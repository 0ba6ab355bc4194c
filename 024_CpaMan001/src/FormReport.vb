''' <summary>
''' Renders _dtReport in the embedded ReportPedido report when the form loads, with five parameters:
''' trade name, current date, two ProPublicas settings, and user code with name. The table is bound
''' only in Load, so callers must fill _dtReport before showing the form.
''' </summary>
Public Class FormReport
    Public _dtReport As New DataTable
    Public _sDtade As String = String.Empty
    Public _sDtaAte As String = String.Empty

    Private Sub FormReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim Data As Auxiliares.Data
        Dim paramsReport As Microsoft.Reporting.WinForms.ReportParameter() = New Microsoft.Reporting.WinForms.ReportParameter(2) {}
        Data = New Auxiliares.Data

        Dim ReportDataSource1 As New Microsoft.Reporting.WinForms.ReportDataSource
        Dim sNome As String = String.Empty

        Try
            ' An empty user description falls back to a generic label.
            If Not Almevik.ProPublicas.sDscUser = String.Empty Then
                sNome = Almevik.ProPublicas.sDscUser
            Else
                sNome = "Usuário"
            End If

            'passando parâmetros para o relatório
            Array.Resize(paramsReport, 5)
            paramsReport(0) = New Microsoft.Reporting.WinForms.ReportParameter("sDscLoja", Auxiliares.Publicas.drEmpresa.Item("DSC_FANTASIA").ToString)
            paramsReport(1) = New Microsoft.Reporting.WinForms.ReportParameter("sDtGeracao", Data.DToCT(Conexao.Util.PegaData))
            paramsReport(2) = New Microsoft.Reporting.WinForms.ReportParameter("iCasasQtd", Almevik.ProPublicas.iCasasQtd)
            paramsReport(3) = New Microsoft.Reporting.WinForms.ReportParameter("iCasasVlr", Almevik.ProPublicas.iCasasVlr)
            paramsReport(4) = New Microsoft.Reporting.WinForms.ReportParameter("sDscUsuario", Almevik.ProPublicas.sUser + " - " + sNome)

            With RelatorioReportViewer.LocalReport()
                .DataSources.Clear()
                .ReportEmbeddedResource = "CpaMan001.ReportPedido.rdlc"

                ReportBindingSource.DataSource = _dtReport
                ' This name must match the dataset name inside the report definition, or the
                ' report finds no data.
                ReportDataSource1.Name = "DataSet1"
                ReportDataSource1.Value = ReportBindingSource

                ' Parameters are set before RefreshReport so that the first render uses them.
                .SetParameters(paramsReport)
                .DataSources.Add(ReportDataSource1)
            End With
            RelatorioReportViewer.RefreshReport()

        Catch ex As Exception
            ' Errors are only shown, and the viewer stays empty.
            MessageBox.Show(Me, ex.Message, "Erro FormReport_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class

Public Class XMLSchema1
End Class
