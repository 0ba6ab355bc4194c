' Shows one of two local reports in a report viewer, picked by the _sTipo code the caller sets
' before showing the form. Load maximises and hides the form and binds the shared command to the
' common connection; Shown then runs Livro or Movimentacao. Each of these asks for a date range,
' runs a query through the shared command, binds the rows to the viewer and sets the report
' parameters. Errors from either are rethrown with the method name in front and shown by the Shown
' handler.
Imports System.Windows.Forms
Imports Microsoft.Reporting.WinForms
Imports Conexao
Imports Auxiliares
Imports Almevik

Public Class FormRelatorio
    ''' <summary>
    ''' Replaced with a new instance on each report run.
    ''' </summary>
    Private _rpds As New ReportDataSource
    Private _oComando As New GenericCommand
    Private _oAdo As New ADOSeven.GenericSql
    ''' <summary>
    ''' Progress alert; each report closes any earlier one before opening its own, and closes it
    ''' again in Finally.
    ''' </summary>
    Private _oMsg As New FrmShowAlert
    ''' <summary>
    ''' Report code set by the caller before the form is shown; "L" or "M", and empty is treated as
    ''' "L".
    ''' </summary>
    Public _sTipo As String = String.Empty

    Private Sub FormRelatorio_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
            _oComando.Connection = GenericCommand.GenericConnection
            ' The form stays hidden until a report is bound; the parameter dialogs are shown with
            ' it as owner.
            Me.Visible = False
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro " & NameOf(FormRelatorio_Load), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub FormRelatorio_Shown(sender As System.Object, e As System.EventArgs) Handles MyBase.Shown
        Try
            ' Shown runs after Load, so the command already has its connection here.
            If _sTipo = String.Empty Then _sTipo = "L"

            Select Case _sTipo
                Case "L" : Call Livro()
                Case "M" : Call Movimentacao()
                ' Any other code only shows a notice and closes the form.
                Case Else
                    MessageBox.Show(Me, "Relatório Não Desenvolvido!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Sair()
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro " & NameOf(FormRelatorio_Shown), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Stock-book report: asks for a date range and then a book choice, and turns QTD_ESTOQUE into
    ''' a running balance per product.
    ''' </summary>
    Private Sub Livro()
        Dim fForm As New FormLivro
        Dim fParam As New FormDat002
        Dim _dtData As New DataTable
        Dim rpParams As ReportParameter() = New ReportParameter(2) {}
        Dim sCod As String = String.Empty
        Dim dqtd As Decimal

        Try
            fParam.ShowDialog(Me)

            ' _bF9 set on the date dialog means the user cancelled, so the form closes without a
            ' report.
            If Not fParam._bF9 Then
                fForm.ShowDialog(Me)

                FechaShow(_oMsg)
                _oMsg = New FrmShowAlert : _oMsg.lblMSG.Text = "Gerando Relatório!"
                _oMsg.Show() : _oMsg.Refresh()

                ' The time appended to the end date makes the upper bound reach the last second of
                ' that day.
                _oComando.CommandText = ClassComandos.RelatLivro(ProPublicas.sCodLoja, fParam.sDtInicio, fParam.sDtFinal & " 23:59:59", fForm._sLivro, fForm._sLista)
                If _oAdo.GenericReadSql(_dtData, _oComando, NameOf(Livro)) AndAlso _dtData.Rows.Count > 0 Then
                    Dim nAtual As Integer = _dtData.Rows.Count - 1
                    For i As Integer = 0 To nAtual
                        With _dtData.Rows(i)
                            ' A new product code starts a group: that row keeps its own
                            ' QTD_ESTOQUE, and the balance becomes stock minus QTD_SAIDA minus
                            ' QTD_PERDA plus QTD_ENTRADA.
                            If sCod <> .Item("COD_PRODUTO").ToString Then
                                sCod = .Item("COD_PRODUTO").ToString
                                dqtd = CDec(.Item("QTD_ESTOQUE"))
                                dqtd = dqtd - .Item("QTD_SAIDA")
                                dqtd = dqtd - .Item("QTD_PERDA")
                                dqtd = dqtd + .Item("QTD_ENTRADA")
                            Else
                                .Item("QTD_ESTOQUE") = dqtd
                                dqtd = dqtd - .Item("QTD_SAIDA")
                                dqtd = dqtd - .Item("QTD_PERDA")
                                dqtd = dqtd + .Item("QTD_ENTRADA")
                            End If
                        End With
                    Next

                    _rpds = New ReportDataSource
                    RelatReportViewer.LocalReport.DataSources.Clear()
                    RelatReportViewer.Visible = True
                    ' The data source name must match the dataset name in the embedded report
                    ' definition.
                    _rpds.Name = "Livro"
                    _rpds.Value = _dtData

                    RelatReportViewer.LocalReport.DataSources.Clear()
                    RelatReportViewer.LocalReport.DataSources.Add(_rpds)
                    RelatReportViewer.LocalReport.ReportEmbeddedResource = "Estoque_Controlado.LivroReport.rdlc"

                    ' Each parameter name must exist in the report definition, or SetParameters
                    ' throws.
                    rpParams(0) = New ReportParameter("DscLoja", Publicas.drEmpresa.Item("DSC_LOJA").ToString, False)
                    rpParams(1) = New ReportParameter("Livro", fForm._sLivro, False)
                    rpParams(2) = New ReportParameter("iCasasDecimais", 0, False)

                    ' The alert is closed before rendering so it does not sit over the viewer.
                    FechaShow(_oMsg)
                    RelatReportViewer.LocalReport.SetParameters(rpParams)
                    RelatReportViewer.RefreshReport()
                Else
                    MessageBox.Show(Me, "Não Há Dados Para Gerar Relatório ! ", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Me.Close()
                End If
            Else
                Sair()
            End If
        Catch ex As Exception
            ' Rethrown so the Shown handler shows the failure with this method's name in the
            ' message.
            Throw New Exception($"{NameOf(Livro)} -{vbNewLine}{ex.Message}")
        Finally
            FechaShow(_oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Movement report: date range, then a yes/no on including purchases and sales, then the same
    ''' bind-and-render steps as Livro.
    ''' </summary>
    Private Sub Movimentacao()
        Dim fParam As New FormDat002
        Dim _dtData As New DataTable
        Dim rpParams As ReportParameter() = New ReportParameter(4) {}
        Dim sCompraVenda As String = String.Empty
        Dim oData As New Auxiliares.Data

        Try
            fParam.ShowDialog(Me)

            If Not fParam._bF9 Then
                ' No is the default button, so pressing Enter leaves purchases and sales out.
                If MessageBox.Show(Me, "Inclui COMPRA e VENDA ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    sCompraVenda = "S"
                Else
                    sCompraVenda = "N"
                End If

                FechaShow(_oMsg)
                _oMsg = New FrmShowAlert : _oMsg.lblMSG.Text = "Gerando Relatório!"
                _oMsg.Show() : _oMsg.Refresh()

                ' The answer reaches the query as a Boolean: true only for "S".
                _oComando.CommandText = ClassComandos.RelatMovimentacao(ProPublicas.sCodLoja, fParam.sDtInicio, fParam.sDtFinal & " 23:59:59", (sCompraVenda.ToUpper = "S"))

                If _oAdo.GenericReadSql(_dtData, _oComando, NameOf(Movimentacao)) AndAlso _dtData.Rows.Count > 0 Then
                    _rpds = New ReportDataSource
                    RelatReportViewer.LocalReport.DataSources.Clear()
                    RelatReportViewer.Visible = True
                    _rpds.Name = "DataSet1"
                    _rpds.Value = _dtData

                    RelatReportViewer.LocalReport.DataSources.Clear()
                    RelatReportViewer.LocalReport.DataSources.Add(_rpds)
                    RelatReportViewer.LocalReport.ReportEmbeddedResource = "Estoque_Controlado.ReportMovimentacao.rdlc"

                    rpParams(0) = New ReportParameter("sDscLoja", Publicas.drEmpresa.Item("DSC_LOJA").ToString, False)
                    rpParams(1) = New ReportParameter("sDtInicio", oData.SToC(fParam.sDtInicio), False)
                    rpParams(2) = New ReportParameter("sDtFinal", oData.SToC(fParam.sDtFinal), False)
                    ' The generation timestamp is obtained through the command's connection, not
                    ' from the local clock.
                    rpParams(3) = New ReportParameter("sDtGeracao", oData.DToCT(Util.PegaData(_oComando.Connection)), False)
                    ' The quantity decimal places go to the report as text.
                    rpParams(4) = New ReportParameter("iCasasQtd", CStr(ProPublicas.iCasasQtd), False)

                    FechaShow(_oMsg)
                    RelatReportViewer.LocalReport.SetParameters(rpParams)
                    RelatReportViewer.RefreshReport()
                Else
                    MessageBox.Show(Me, "Não Há Dados Para Gerar Relatório ! ", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Me.Close()
                End If
            Else
                Sair()
            End If
        Catch ex As Exception
            Throw New Exception($"{NameOf(Movimentacao)} -{vbNewLine}{ex.Message}")
        Finally
            FechaShow(_oMsg)
        End Try
    End Sub


    Private Sub Sair()
        Me.Close()
    End Sub
End Class
