' Shows one of several embedded RDLC reports in a maximized ReportViewer, chosen by the number in
' _iRel. A caller fills the public fields (report number, date range, DataTables or DataSet,
' totals and a variant flag) before the form loads, because FormReport_Load reads them once at
' that point. For each case the load handler builds an array of named report parameters, points
' the local report at an embedded .rdlc resource, wraps the data in BindingSources registered
' under the dataset names that report expects, then refreshes the viewer. Any exception is shown
' in a message box rather than propagated.
Imports Auxiliares
Imports Almevik
Imports Conexao.Util
Public Class FormReport

    ''' <summary>
    ''' Five totals passed unchanged as parameters to the case-2 report; a member left unset stays
    ''' at Decimal's default of zero.
    ''' </summary>
    Structure Demostracao
        Public dPagar As Decimal
        Public dReceber As Decimal
        Public dComissao As Decimal
        Public dEstoque As Decimal
        Public dEmprestimo As Decimal
    End Structure

    ''' <summary>
    ''' Main table for every case except 4, bound through the designer's ReportBindingSource.
    ''' </summary>
    Public _dtReport As New DataTable
    ''' <summary>
    ''' Read only by case 1, as its dtMaior dataset.
    ''' </summary>
    Public _dtMaior As New DataTable
    ''' <summary>
    ''' Read only by case 1, as its dtPagamento dataset.
    ''' </summary>
    Public _dtPagto As New DataTable
    ''' <summary>
    ''' Read only by case 1, as its dtMaiorQtd dataset.
    ''' </summary>
    Public _dtMaiorQtd As New DataTable
    ''' <summary>
    ''' Read only by case 4, which needs at least two tables, Tables(0) and Tables(1); with fewer,
    ''' the index fails and the Catch block shows the error.
    ''' </summary>
    Public _dsReport As New DataSet
    ''' <summary>
    ''' Sent only to the case-1 report, as dQtdLinha.
    ''' </summary>
    Public _dQtdLinha As Decimal
    ''' <summary>
    ''' Selects the report; the Nothing initializer leaves it 0, which no case matches, so a form
    ''' shown without setting it ends in the "Relatório Não Desenvolvido!" message.
    ''' </summary>
    Public _iRel As Integer = Nothing
    ''' <summary>
    ''' Start and end dates as text, passed through _oData.SToC before becoming report parameters;
    ''' cases 9 and 10 ignore both.
    ''' </summary>
    Public _sDtade As String = String.Empty
    Public _sDtaAte As String = String.Empty
    ''' <summary>
    ''' Variant flag read only by case 8: empty or "N" in either letter case picks ReportVenda,
    ''' anything else picks ReportVenda2.
    ''' </summary>
    Public _sRelat As String = String.Empty
    ''' <summary>
    ''' Private helper whose SToC and DToC calls produce the date parameter values.
    ''' </summary>
    Dim _oData As New Data
    Public _strDemo As New Demostracao

    ''' <summary>
    ''' Runs once when the form first loads, so the public fields must already be set; changing them
    ''' afterwards does not redraw the report.
    ''' </summary>
    Private Sub FormReport_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Declared with two slots, then resized in each case to exactly its parameter count, so
        ' every slot handed to SetParameters holds a parameter.
        Dim rpts(1) As Microsoft.Reporting.WinForms.ReportParameter
        ' Cases needing one dataset reuse this source under their own name; case 4 also reuses
        ' rptMaior and bsPagto under different names.
        Dim rptFichaTec As New Microsoft.Reporting.WinForms.ReportDataSource
        Dim rptMaior As New Microsoft.Reporting.WinForms.ReportDataSource
        Dim rptPagto As New Microsoft.Reporting.WinForms.ReportDataSource
        Dim rptMaiorQtd As New Microsoft.Reporting.WinForms.ReportDataSource
        Dim bsMaior As New BindingSource
        Dim bsPagto As New BindingSource
        Dim bsMaiorQtd As New BindingSource
        Try
            Me.WindowState = FormWindowState.Maximized
            ' Each case follows the same order: build parameters, clear data sources, set the
            ' embedded resource, bind data, set parameters, add sources, refresh. The resource
            ' must be assigned before SetParameters, because parameter names are checked against
            ' that report's definition; an unknown name throws and lands in the Catch.
            Select Case _iRel
                Case 1
                    ' Case 1 has five parameters and four datasets.
                    Array.Resize(rpts, 5)
                    rpts(0) = New Microsoft.Reporting.WinForms.ReportParameter("pDataIni", _oData.SToC(_sDtade))
                    rpts(1) = New Microsoft.Reporting.WinForms.ReportParameter("pDataFim", _oData.SToC(_sDtaAte))
                    rpts(2) = New Microsoft.Reporting.WinForms.ReportParameter("pDscEmpresa", drEmpresa.Item("DSC_LOJA").ToString)
                    ' ReportParameter takes string values, so the Decimal is converted implicitly
                    ' by Visual Basic using the current culture.
                    rpts(3) = New Microsoft.Reporting.WinForms.ReportParameter("dQtdLinha", _dQtdLinha)
                    rpts(4) = New Microsoft.Reporting.WinForms.ReportParameter("iCasasQtd", ProPublicas.iCasasQtd)

                    With ReportViewer1.LocalReport
                        ' Clearing first drops sources left from the designer or an earlier
                        ' binding, so only the sources added below are supplied.
                        .DataSources.Clear()
                        .ReportEmbeddedResource = "EvteVik.ReportFichaTecnica2.rdlc"

                        ReportBindingSource.DataSource = _dtReport
                        ' Each Name must equal a dataset name declared in the .rdlc; a mismatch
                        ' leaves that dataset without data and the viewer shows an error instead
                        ' of the report.
                        rptFichaTec.Name = "dtFichaTec"
                        rptFichaTec.Value = ReportBindingSource

                        bsMaior.DataSource = _dtMaior
                        rptMaior.Name = "dtMaior"
                        rptMaior.Value = bsMaior

                        bsPagto.DataSource = _dtPagto
                        rptPagto.Name = "dtPagamento"
                        rptPagto.Value = bsPagto

                        bsMaiorQtd.DataSource = _dtMaiorQtd
                        rptMaiorQtd.Name = "dtMaiorQtd"
                        rptMaiorQtd.Value = bsMaiorQtd

                        .SetParameters(rpts)
                        .DataSources.Add(rptFichaTec)
                        .DataSources.Add(rptMaior)
                        .DataSources.Add(rptPagto)
                        .DataSources.Add(rptMaiorQtd)

                        ' Rendering happens only here, after parameters and all sources are in
                        ' place.
                        ReportViewer1.RefreshReport()
                    End With
                Case 2
                    ' Case 2 takes nine parameters: dates, store code, company name and the five
                    ' _strDemo totals.
                    Array.Resize(rpts, 9)
                    rpts(0) = New Microsoft.Reporting.WinForms.ReportParameter("pDataIni", _oData.SToC(_sDtade))
                    rpts(1) = New Microsoft.Reporting.WinForms.ReportParameter("pDataFim", _oData.SToC(_sDtaAte))
                    rpts(2) = New Microsoft.Reporting.WinForms.ReportParameter("pCodLoja", ProPublicas.sCodLoja)
                    rpts(3) = New Microsoft.Reporting.WinForms.ReportParameter("pDscEmpresa", drEmpresa.Item("DSC_LOJA").ToString)
                    ' Decimal totals become text implicitly, as with dQtdLinha in case 1.
                    rpts(4) = New Microsoft.Reporting.WinForms.ReportParameter("dPagar", _strDemo.dPagar)
                    rpts(5) = New Microsoft.Reporting.WinForms.ReportParameter("dReceber", _strDemo.dReceber)
                    rpts(6) = New Microsoft.Reporting.WinForms.ReportParameter("dComissao", _strDemo.dComissao)
                    rpts(7) = New Microsoft.Reporting.WinForms.ReportParameter("dEmprestimo", _strDemo.dEmprestimo)
                    rpts(8) = New Microsoft.Reporting.WinForms.ReportParameter("dEstoque", _strDemo.dEstoque)

                    With ReportViewer1.LocalReport
                        .DataSources.Clear()
                        .ReportEmbeddedResource = "EvteVik.RelatDemonstrativo.rdlc"

                        ReportBindingSource.DataSource = _dtReport
                        rptFichaTec.Value = ReportBindingSource
                        rptFichaTec.Name = "dsDemonstrativo"

                        .SetParameters(rpts)
                        .DataSources.Add(rptFichaTec)

                        ReportViewer1.RefreshReport()
                    End With

                Case 3

                    ' Case 3 sends no company name; besides the date range it sends a generation
                    ' date taken from Conexao.Util.PegaData through _oData.DToC.
                    Array.Resize(rpts, 3)
                    rpts(0) = New Microsoft.Reporting.WinForms.ReportParameter("sDtInicio", _oData.SToC(_sDtade))
                    rpts(1) = New Microsoft.Reporting.WinForms.ReportParameter("sDtFinal", _oData.SToC(_sDtaAte))
                    rpts(2) = New Microsoft.Reporting.WinForms.ReportParameter("sDtGeracao", _oData.DToC(Conexao.Util.PegaData))
                    With ReportViewer1.LocalReport
                        .DataSources.Clear()
                        .ReportEmbeddedResource = "EvteVik.ReportNivel.rdlc"

                        ReportBindingSource.DataSource = _dtReport
                        rptFichaTec.Value = ReportBindingSource
                        rptFichaTec.Name = "dtNivel"

                        .SetParameters(rpts)
                        .DataSources.Add(rptFichaTec)

                        ReportViewer1.RefreshReport()
                    End With

                Case 4

                    ' Case 4 binds two tables of _dsReport instead of _dtReport and sends a fixed
                    ' 0 as pCasasQtd.
                    Array.Resize(rpts, 4)
                    rpts(0) = New Microsoft.Reporting.WinForms.ReportParameter("pDscEmpresa", drEmpresa.Item("DSC_LOJA").ToString)
                    rpts(1) = New Microsoft.Reporting.WinForms.ReportParameter("pCasasQtd", 0)
                    rpts(2) = New Microsoft.Reporting.WinForms.ReportParameter("sDtInicio", _oData.SToC(_sDtade))
                    rpts(3) = New Microsoft.Reporting.WinForms.ReportParameter("sDtFinal", _oData.SToC(_sDtaAte))
                    With ReportViewer1.LocalReport
                        .DataSources.Clear()
                        .ReportEmbeddedResource = "EvteVik.ReportEstoqueCurva2.rdlc"

                        ReportBindingSource.DataSource = _dsReport.Tables(0)
                        rptFichaTec.Name = "DataSet1"
                        rptFichaTec.Value = ReportBindingSource

                        ' bsPagto and rptMaior are reused for the second table, registered as
                        ' DataSetA; their case-1 names do not apply here.
                        bsPagto.DataSource = _dsReport.Tables(1)
                        rptMaior.Name = "DataSetA"
                        rptMaior.Value = bsPagto

                        .SetParameters(rpts)
                        .DataSources.Add(rptFichaTec)
                        .DataSources.Add(rptMaior)

                        ReportViewer1.RefreshReport()
                    End With

                Case 5

                    ' Cases 5, 6 and 7 differ only in the embedded resource: each sends the date
                    ' range and ProPublicas.iCasasVlr and binds _dtReport as DataSet1.
                    Array.Resize(rpts, 3)
                    rpts(0) = New Microsoft.Reporting.WinForms.ReportParameter("pDataIni", _oData.SToC(_sDtade))
                    rpts(1) = New Microsoft.Reporting.WinForms.ReportParameter("pDataFim", _oData.SToC(_sDtaAte))
                    rpts(2) = New Microsoft.Reporting.WinForms.ReportParameter("iCasasVlr", ProPublicas.iCasasVlr)
                    With ReportViewer1.LocalReport
                        .DataSources.Clear()
                        .ReportEmbeddedResource = "EvteVik.ReportLucNormal.rdlc"

                        ReportBindingSource.DataSource = _dtReport
                        rptFichaTec.Name = "DataSet1"
                        rptFichaTec.Value = ReportBindingSource


                        .SetParameters(rpts)
                        .DataSources.Add(rptFichaTec)

                        ReportViewer1.RefreshReport()
                    End With

                Case 6

                    Array.Resize(rpts, 3)
                    rpts(0) = New Microsoft.Reporting.WinForms.ReportParameter("pDataIni", _oData.SToC(_sDtade))
                    rpts(1) = New Microsoft.Reporting.WinForms.ReportParameter("pDataFim", _oData.SToC(_sDtaAte))
                    rpts(2) = New Microsoft.Reporting.WinForms.ReportParameter("iCasasVlr", ProPublicas.iCasasVlr)
                    With ReportViewer1.LocalReport
                        .DataSources.Clear()
                        .ReportEmbeddedResource = "EvteVik.ReportLucGrupo.rdlc"

                        ReportBindingSource.DataSource = _dtReport
                        rptFichaTec.Name = "DataSet1"
                        rptFichaTec.Value = ReportBindingSource


                        .SetParameters(rpts)
                        .DataSources.Add(rptFichaTec)

                        ReportViewer1.RefreshReport()
                    End With

                Case 7

                    Array.Resize(rpts, 3)
                    rpts(0) = New Microsoft.Reporting.WinForms.ReportParameter("pDataIni", _oData.SToC(_sDtade))
                    rpts(1) = New Microsoft.Reporting.WinForms.ReportParameter("pDataFim", _oData.SToC(_sDtaAte))
                    rpts(2) = New Microsoft.Reporting.WinForms.ReportParameter("iCasasVlr", ProPublicas.iCasasVlr)
                    With ReportViewer1.LocalReport
                        .DataSources.Clear()
                        .ReportEmbeddedResource = "EvteVik.ReportLucTotal2.rdlc"

                        ReportBindingSource.DataSource = _dtReport
                        rptFichaTec.Name = "DataSet1"
                        rptFichaTec.Value = ReportBindingSource


                        .SetParameters(rpts)
                        .DataSources.Add(rptFichaTec)

                        ReportViewer1.RefreshReport()
                    End With

                Case 8

                    ' Case 8 sends both decimal-place settings with the date range and chooses
                    ' between two layouts.
                    Array.Resize(rpts, 5)
                    rpts(0) = New Microsoft.Reporting.WinForms.ReportParameter("pDscEmpresa", drEmpresa.Item("DSC_LOJA").ToString)
                    rpts(1) = New Microsoft.Reporting.WinForms.ReportParameter("iCasasVlr", ProPublicas.iCasasVlr)
                    rpts(2) = New Microsoft.Reporting.WinForms.ReportParameter("iCasasQtd", ProPublicas.iCasasQtd)
                    rpts(3) = New Microsoft.Reporting.WinForms.ReportParameter("sDataIni", _oData.SToC(_sDtade))
                    rpts(4) = New Microsoft.Reporting.WinForms.ReportParameter("sDataFim", _oData.SToC(_sDtaAte))

                    With Me.ReportViewer1.LocalReport
                        .DataSources.Clear()

                        ' Example: "n" becomes "N" after ToUpper and picks ReportVenda, while "S"
                        ' picks ReportVenda2. In Visual Basic a Nothing string compares equal to
                        ' String.Empty, so OrElse stops there and ToUpper is not called on
                        ' Nothing.
                        If _sRelat = String.Empty OrElse _sRelat.ToUpper = "N" Then
                            .ReportEmbeddedResource = "EvteVik.ReportVenda.rdlc"
                        Else
                            .ReportEmbeddedResource = "EvteVik.ReportVenda2.rdlc"

                        End If
                        ReportBindingSource.DataSource = _dtReport
                        rptFichaTec.Name = "DataSet1"
                        rptFichaTec.Value = ReportBindingSource

                        .SetParameters(rpts)
                        .DataSources.Add(rptFichaTec)

                        ReportViewer1.RefreshReport()
                    End With

                Case 9

                    ' Case 9 sends only the quantity decimal places, with no dates or company
                    ' name.
                    Array.Resize(rpts, 1)
                    rpts(0) = New Microsoft.Reporting.WinForms.ReportParameter("iCasasQtd", ProPublicas.iCasasQtd)
                    With Me.ReportViewer1.LocalReport
                        .DataSources.Clear()
                        .ReportEmbeddedResource = "EvteVik.ReportEstoqueDif.rdlc"

                        ReportBindingSource.DataSource = _dtReport
                        rptFichaTec.Name = "DataSet1"
                        rptFichaTec.Value = ReportBindingSource

                        .SetParameters(rpts)
                        .DataSources.Add(rptFichaTec)

                        ReportViewer1.RefreshReport()
                    End With

                Case 10

                    ' Case 10 sends the company name and a fixed 0 for pCasasQtd, as case 4 does,
                    ' and no dates.
                    Array.Resize(rpts, 2)
                    rpts(0) = New Microsoft.Reporting.WinForms.ReportParameter("pDscEmpresa", drEmpresa.Item("DSC_LOJA").ToString)
                    rpts(1) = New Microsoft.Reporting.WinForms.ReportParameter("pCasasQtd", 0)
                    With Me.ReportViewer1.LocalReport
                        .DataSources.Clear()
                        .ReportEmbeddedResource = "EvteVik.ReportNaoVendido.rdlc"

                        ReportBindingSource.DataSource = _dtReport
                        rptFichaTec.Name = "DataSet1"
                        rptFichaTec.Value = ReportBindingSource

                        .SetParameters(rpts)
                        .DataSources.Add(rptFichaTec)

                        ReportViewer1.RefreshReport()
                    End With

                Case 11

                    ' Case 11 uses the same parameters and dataset name as cases 5 to 7, with its
                    ' own resource.
                    Array.Resize(rpts, 3)
                    rpts(0) = New Microsoft.Reporting.WinForms.ReportParameter("pDataIni", _oData.SToC(_sDtade))
                    rpts(1) = New Microsoft.Reporting.WinForms.ReportParameter("pDataFim", _oData.SToC(_sDtaAte))
                    rpts(2) = New Microsoft.Reporting.WinForms.ReportParameter("iCasasVlr", ProPublicas.iCasasVlr)
                    With Me.ReportViewer1.LocalReport
                        .DataSources.Clear()
                        .ReportEmbeddedResource = "EvteVik.ReportPerformaceVda.rdlc"

                        ReportBindingSource.DataSource = _dtReport
                        rptFichaTec.Name = "DataSet1"
                        rptFichaTec.Value = ReportBindingSource

                        .SetParameters(rpts)
                        .DataSources.Add(rptFichaTec)

                        ReportViewer1.RefreshReport()
                    End With

                Case 12

                    ' Case 12 names its date parameters dtInicio and dtFinal and its decimal
                    ' setting pCasasVlr, and registers the table as dsPreco; its .rdlc must
                    ' declare exactly these names.
                    Array.Resize(rpts, 3)
                    rpts(0) = New Microsoft.Reporting.WinForms.ReportParameter("dtInicio", _oData.SToC(_sDtade))
                    rpts(1) = New Microsoft.Reporting.WinForms.ReportParameter("dtFinal", _oData.SToC(_sDtaAte))
                    rpts(2) = New Microsoft.Reporting.WinForms.ReportParameter("pCasasVlr", ProPublicas.iCasasVlr)
                    With Me.ReportViewer1.LocalReport
                        .DataSources.Clear()
                        .ReportEmbeddedResource = "EvteVik.ReportAlteracaoPreco.rdlc"

                        ReportBindingSource.DataSource = _dtReport
                        rptFichaTec.Value = ReportBindingSource
                        rptFichaTec.Name = "dsPreco"

                        .SetParameters(rpts)
                        .DataSources.Add(rptFichaTec)

                        ReportViewer1.RefreshReport()
                    End With

                Case Else

                    ' Reached for 0, negatives or any number above 12; the viewer is left without
                    ' a report.
                    MessageBox.Show(Me, "Relatório Não Desenvolvido!", "FormReport_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Select

        Catch ex As Exception
            ' Any exception from the cases shows only its message, and the form still opens with
            ' the viewer not refreshed.
            MessageBox.Show(Me, ex.Message, "Erro FormReport_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
