' Shows one of two embedded reports, chosen by _iRelat, over a DataTable the caller puts in
' _dtRelat along with date strings. On load, VerDadosInicial checks the database connection. If
' that succeeds, Relatorios builds the report parameters and GeraRel binds the table and renders
' it. A failed connection or an empty table shows a message and closes the form.
Imports System.Windows.Forms
Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.Util
Imports Auxiliares.Auxiliar
Imports Auxiliares
Imports TorneRia
Imports Conexao.GenericCommand
Imports Almevik.ProPublicas
Imports Microsoft.Reporting.WinForms

Public Class FormRelatorio

    ''' <summary>
    ''' _iRelat is compared against these members, so VendasLojas is 0 and ProdutoPorCliente is 1.
    ''' </summary>
    Enum Relatorio
        VendasLojas
        ProdutoPorCliente
    End Enum

    Private _oComando As New GenericCommand
    Private _oAdo As New ADOSeven.GenericSql


    Public _dtRelat As New DataTable
    Private _strDados As Server
    Private _oMsg As New FrmShowAlert
    Public _iRelat As Integer
    ''' <summary>
    ''' The three date strings are converted by _oData.SToC or SToCT before becoming report
    ''' parameters.
    ''' </summary>
    Public _sDtInicial As String = String.Empty
    Public _sDtFinal As String = String.Empty
    Public _sDtGeracao As String = String.Empty
    Private _oData As New Auxiliares.Data


    Private Sub FormRelatorio_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim bOk As Boolean
            _strDados = New Server

            ' The report is built only when this connection check returns True.
            bOk = VerDadosInicial(Me, _strDados, GenericCommand.GenericConnection, False, False, sCodLoja, True, False, False, TipoConexao.SqlServer, False)

            If bOk Then
                _oComando.Connection = GenericCommand.GenericConnection
                Relatorios()
            Else
                MessageBox.Show(Me, "Não Foi Possivel Conectar ao Banco de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Sair()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Binds dtRelat through RelatorioBindingSource; sDataset must match the dataset name inside
    ''' sReport, and an empty table closes the form instead.
    ''' </summary>
    Private Sub GeraRel(sReport As String, sDataset As String, dtRelat As DataTable, Param() As ReportParameter)
        Dim MyReport As New ReportDataSource
        Try
            If dtRelat.Rows.Count > 0 Then
                MyReport.Value = RelatorioBindingSource
                MyReport.Name = sDataset

                RelatorioReportViewer.LocalReport.ReportEmbeddedResource = sReport
                RelatorioReportViewer.Name = sDataset
                RelatorioBindingSource.DataSource = dtRelat
                RelatorioReportViewer.LocalReport.DataSources.Add(MyReport)
                ' A Nothing array skips parameter assignment entirely.
                If Param IsNot Nothing Then
                    RelatorioReportViewer.LocalReport.SetParameters(Param)
                End If

                RelatorioReportViewer.RefreshReport()
            Else
                MessageBox.Show(Me, "Não Existem Dados Para Geração de Relatório !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro GeraRel", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Relatorios()
        Try
            _oMsg = New FrmShowAlert

            _oMsg.lblMSG.Text = "Aguarde"
            _oMsg.Show(Me)
            _oMsg.Refresh()

            ' An _iRelat outside both enum values builds no report and only shows the wait alert.
            Select Case _iRelat
                Case Relatorio.VendasLojas
                    Dim Param(2) As ReportParameter
                    Param(0) = New ReportParameter("Dtinicial", _oData.SToC(_sDtInicial))
                    Param(1) = New ReportParameter("DtFinal", _oData.SToC(_sDtFinal))
                    Param(2) = New ReportParameter("dtGeracao", _oData.SToCT(_sDtGeracao))
                    GeraRel("Formcli001.VendasLojaReport.rdlc", "VendaLoja", _dtRelat, Param)

                Case Relatorio.ProdutoPorCliente
                    Dim Param(3) As ReportParameter
                    ' Only the product-per-client report turns on the viewer's export button.
                    RelatorioReportViewer.ShowExportButton = True
                    Param(0) = New ReportParameter("DtInicial", _oData.SToC(_sDtInicial))
                    Param(1) = New ReportParameter("DtFinal", _oData.SToC(_sDtFinal))
                    Param(2) = New ReportParameter("DtGeracao", _oData.SToCT(_sDtGeracao))
                    Param(3) = New ReportParameter("iCasasQtd", CStr(iCasasQtd))
                    GeraRel("Formcli001.ReportProdCliente.rdlc", "DataSet1", _dtRelat, Param)
            End Select
        Catch ex As Exception
            ' The error is rethrown with a prefix, and FormRelatorio_Load's handler shows it.
            Throw New Exception("Relatorios - " & vbNewLine & ex.Message)
        Finally
            ' Closes the wait alert whether the report succeeded or failed.
            FechaShow(_oMsg)
        End Try
    End Sub

    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
