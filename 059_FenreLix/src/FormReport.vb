' Shows one of several embedded RDLC reports in a ReportViewer, chosen by the _iRel value the
' caller sets before the form loads. The load handler builds a parameter array, then binds the
' caller's DataTable, or the first two tables of the DataSet, through binding sources under the
' data source names each report definition expects. It then selects the embedded report and
' refreshes the viewer. All inputs are read once in Load, so callers must set them before showing
' the form, and any exception is shown in a message box rather than raised.
Imports Microsoft.Reporting.WinForms
Imports Almevik
Imports Auxiliares.Auxiliar
Imports Auxiliares
Imports Conexao

Public Class FormReport
    ''' <summary>
    ''' These public fields are the form's inputs. _dtReport feeds every report except DadosCaixa,
    ''' which reads _dsReport instead.
    ''' </summary>
    Public _dtReport As New DataTable
    Public _dsReport As New DataSet
    ''' <summary>
    ''' Selects the branch in FormReport_Load, and with it the report layout, its parameters and its
    ''' data source names.
    ''' </summary>
    Public _iRel As FormRelatorio.Relatorio
    ''' <summary>
    ''' The date range strings are passed to the report unchanged, so they stay empty when the
    ''' caller does not set them.
    ''' </summary>
    Public _sDtade As String = String.Empty
    Public _sDtaAte As String = String.Empty
    ''' <summary>
    ''' Only the Expedicao report reads this flag, which it receives as the bTecnico parameter.
    ''' </summary>
    Public _bTecnica As Boolean = False

    Private Sub FormReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim iData As New Auxiliares.Data
        ' Declaring with upper bound 2 gives three slots, exactly what ItensCancelado fills. The
        ' other branches resize to 4 or 6 before filling every slot.
        Dim pParameter(2) As ReportParameter
        Dim rds As New ReportDataSource
        Dim rdsItem As New ReportDataSource
        Dim sRetorno As String = String.Empty

        Try
            Select Case _iRel
                Case FormRelatorio.Relatorio.DadosCaixa

                    ' The six slots hold six parameters. sCasasQtd and iCasasQtd both receive the
                    ' same ProPublicas.iCasasQtd value under two names.
                    Array.Resize(pParameter, 6)
                    pParameter(0) = New ReportParameter("sDscLoja", drEmpresa.Item("DSC_FANTASIA").ToString())
                    pParameter(1) = New ReportParameter("sDataGer", iData.DToCT(Util.PegaData))
                    pParameter(2) = New ReportParameter("sCasasQtd", ProPublicas.iCasasQtd)
                    pParameter(3) = New ReportParameter("sDtade", _sDtade)
                    pParameter(4) = New ReportParameter("sDtaate", _sDtaAte)
                    pParameter(5) = New ReportParameter("iCasasQtd", ProPublicas.iCasasQtd)

                    With Me.ReportViewer1.LocalReport
                        ' Clearing first leaves only this report's data sources on the
                        ' LocalReport.
                        .DataSources.Clear()
                        ' Tables(0) becomes "Sangrias" and Tables(1) becomes "Dados". A DataSet
                        ' with fewer than two tables throws here and ends in the Catch block.
                        ReportBindingSource.DataSource = _dsReport.Tables.Item(0)
                        rds.Name = "Sangrias"
                        rds.Value = ReportBindingSource
                        .DataSources.Add(rds)
                        ReportBindingSource1.DataSource = _dsReport.Tables.Item(1)
                        rdsItem.Name = "Dados"
                        rdsItem.Value = ReportBindingSource1
                        .DataSources.Add(rdsItem)

                        .ReportEmbeddedResource = "FenreLix.DadosCaixaReport.rdlc"
                        .SetParameters(pParameter)
                        Me.ReportViewer1.RefreshReport()
                    End With
                Case FormRelatorio.Relatorio.ItensCancelado

                    ' This branch keeps the original three-element array.
                    pParameter(0) = New ReportParameter("sDscLoja", drEmpresa.Item("DSC_FANTASIA").ToString())
                    pParameter(1) = New ReportParameter("sDataGer", iData.DToCT(Util.PegaData))
                    pParameter(2) = New ReportParameter("sCasasQtd", ProPublicas.iCasasQtd)

                    With Me.ReportViewer1.LocalReport
                        .DataSources.Clear()
                        .ReportEmbeddedResource = ("FenreLix.ItemCanceladoReport.rdlc")
                        ReportBindingSource.DataSource = _dtReport
                        rds.Name = "ItemCanceladoDataSet"
                        rds.Value = ReportBindingSource
                        .SetParameters(pParameter)

                        .DataSources.Add(rds)
                        Me.ReportViewer1.RefreshReport()
                    End With
                Case FormRelatorio.Relatorio.Expedicao

                    ' Looks up the per-user Expedicao/RelatorioObs setting into sRetorno, and a
                    ' missing value is treated as "N".
                    ProPublicas.Configuracao(Me, "Expedicao", "RelatorioObs", sRetorno, ProPublicas.ConfiguracaoEnum.Usuario, String.Empty, ProPublicas.sCodLoja, TipoConexao.Caixa, "R")
                    If sRetorno = String.Empty Then
                        sRetorno = "N"
                    End If

                    Array.Resize(pParameter, 6)
                    ' The header values come from the first row, so an empty _dtReport throws here
                    ' and the report is not shown.
                    pParameter(0) = New ReportParameter("NroOrcamento", _dtReport.Rows(0)("NRO_ORCAMENTO").ToString)
                    pParameter(1) = New ReportParameter("DtaOrcamento", iData.DToCT(_dtReport.Rows(0)("DTA_ORCAMENTO")))
                    pParameter(2) = New ReportParameter("PrazoPagto", _dtReport.Rows(0)("DSC_OBSERVACAO").ToString)
                    pParameter(3) = New ReportParameter("iCasasVlr", ProPublicas.iCasasVlr)
                    pParameter(4) = New ReportParameter("iCasasQtd", ProPublicas.iCasasQtd)
                    pParameter(5) = New ReportParameter("bTecnico", _bTecnica)

                    With Me.ReportViewer1.LocalReport
                        .DataSources.Clear()

                        ' Only the exact value "S" selects the layout with observations. Any other
                        ' value, including "s", uses the standard layout.
                        If sRetorno <> "S" Then
                            .ReportEmbeddedResource = ("FenreLix.ReportExpedicao.rdlc")
                        Else
                            .ReportEmbeddedResource = ("FenreLix.ReportExpedicaoObs.rdlc")
                        End If

                        ReportBindingSource1.DataSource = _dtReport
                        rds.Name = "DataSet1"
                        rds.Value = ReportBindingSource1
                        .SetParameters(pParameter)

                        .DataSources.Add(rds)
                        Me.ReportViewer1.RefreshReport()
                    End With

                Case FormRelatorio.Relatorio.Orcamento

                    ' This branch sends four parameters and names the generation date sDtaGeracao
                    ' instead of sDataGer. The names must match the report definition or
                    ' SetParameters fails.
                    Array.Resize(pParameter, 4)
                    pParameter(0) = New ReportParameter("sDscLoja", drEmpresa.Item("DSC_FANTASIA").ToString())
                    pParameter(1) = New ReportParameter("sDtaGeracao", iData.DToCT(Util.PegaData))
                    pParameter(2) = New ReportParameter("sDtaDe", _sDtade)
                    pParameter(3) = New ReportParameter("sDtaAte", _sDtaAte)

                    With Me.ReportViewer1.LocalReport
                        .DataSources.Clear()

                        .ReportEmbeddedResource = "FenreLix.OrcamentoReport.rdlc"
                        ReportBindingSource.DataSource = _dtReport
                        rds.Name = "DataSet1"
                        rds.Value = ReportBindingSource
                        .SetParameters(pParameter)

                        .DataSources.Add(rds)
                        Me.ReportViewer1.RefreshReport()
                    End With
                Case FormRelatorio.Relatorio.AutoriDesc

                    ' The authorization report uses its own parameter names: dtGeracao, dtInicio
                    ' and dtFinal for the same values the other reports receive.
                    Array.Resize(pParameter, 4)
                    pParameter(0) = New ReportParameter("sDscLoja", drEmpresa.Item("DSC_FANTASIA").ToString())
                    pParameter(1) = New ReportParameter("dtGeracao", iData.DToCT(Util.PegaData))
                    pParameter(2) = New ReportParameter("dtInicio", _sDtade)
                    pParameter(3) = New ReportParameter("dtFinal", _sDtaAte)

                    With Me.ReportViewer1.LocalReport
                        .DataSources.Clear()

                        .ReportEmbeddedResource = "FenreLix.ReportAutorizacao.rdlc"
                        ReportBindingSource.DataSource = _dtReport
                        rds.Name = "Autorizacao"
                        rds.Value = ReportBindingSource
                        .SetParameters(pParameter)

                        .DataSources.Add(rds)
                        Me.ReportViewer1.RefreshReport()
                    End With

                ' Any report value without a branch gets this message, and the viewer is left with
                ' no report assigned.
                Case Else
                    MessageBox.Show(Me, "Relatório Não Desenvolvido!", "FormReport_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Select

        Catch erro As Exception
            ' The error is only displayed, so the form stays open with whatever the viewer already
            ' holds.
            MessageBox.Show(Me, erro.Message, "Erro FormReport_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' This refresh runs on every path, including after an error or an unknown report, and
        ' repeats the refresh a successful branch already did.
        Me.ReportViewer1.RefreshReport()

    End Sub

End Class
