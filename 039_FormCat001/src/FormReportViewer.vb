' Shows one of two embedded local reports in a report viewer, chosen by _sTipo when the form
' loads. Callers must fill the public fields first: _sTipo, then _strTermo or _strTermoProd, plus
' _dtProduto for the product report. The Load handler reads these fields only once. For "T" it
' sends the Termo values as nineteen report parameters and binds no data. For "P" it sends the
' TermoProd values, two decimal-place settings from ProPublicas, and the _dtProduto rows under the
' data source name "dtProduto". Any exception is shown in a message box instead of being raised.
Imports Auxiliares.Auxiliares
Imports Almevik
Imports System.Windows.Forms

Public Class FormReportViewer

    ''' <summary>
    ''' Read only in the "P" branch, where its rows become the product report's data.
    ''' </summary>
    Public _dtProduto As New DataTable
    ''' <summary>
    ''' "T" picks the term report and "P" the product report; any other value matches no Case, so
    ''' the viewer gets no report definition or parameters.
    ''' </summary>
    Public _sTipo As String
    ''' <summary>
    ''' Created with default values, so its string fields are Nothing until a caller sets them.
    ''' </summary>
    Public _strTermo As New Termo
    Public _strTermoProd As New TermoProd
    Public _bTecnica As Boolean

    ''' <summary>
    ''' Text values for the term report; iQtdFolhas is its only numeric field and is sent as text
    ''' under the parameter name "iPag".
    ''' </summary>
    Public Structure Termo
        Dim sContador As String
        Dim sCnpj As String
        Dim sCpf As String
        Dim sCrm As String
        Dim sDscRuaNum As String
        Dim sDscMunEst As String
        Dim sDtExtenso As String
        Dim sDtFinal As String
        Dim sDtInicial As String
        Dim sDtInicio As String
        Dim sEmpresa As String
        Dim sFlgTermo As String
        Dim sInsEstadual As String
        Dim sMunicipio As String
        Dim sNroRegistro As String
        Dim sNroOrdem As String
        Dim sOrgCom As String
        Dim sResponsavel As String
        Dim iQtdFolhas As Integer
    End Structure

    ''' <summary>
    ''' The decimal fields are turned into report parameters with CStr, which uses the current
    ''' culture, so 1234.5 becomes "1234,5" under a comma-decimal culture.
    ''' </summary>
    Public Structure TermoProd
        Dim dTotal As Decimal
        Dim dIsento As Decimal
        Dim dSubs As Decimal
        Dim dTributosIcms As Decimal
        Dim dTributadoIcms As Decimal
        Dim dTransportar As Decimal
        Dim sEmpresa As String
        Dim sFlgRelatorio As String
        Dim sCnpj As String
        Dim sIE As String
        Dim sEndereco As String
        Dim sData As String
        Dim sMunicipio As String
        Dim sPeriodo As String
        Dim sUF As String
        Dim sCCM As String
    End Structure

    ''' <summary>
    ''' Builds the parameter array for the selected report, applies it to the viewer's LocalReport
    ''' and then refreshes the viewer.
    ''' </summary>
    Private Sub FormReport_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim aParameter() As Microsoft.Reporting.WinForms.ReportParameter
        Dim ds As New Microsoft.Reporting.WinForms.ReportDataSource

        Try
            Select Case _sTipo
                Case "T"
                    ' ReDim with an upper bound of 18 makes 19 slots, indexed 0 to 18, and
                    ' SetParameters receives the whole array.
                    ReDim aParameter(18)
                    With TermoReportViewer.LocalReport
                        .ReportEmbeddedResource = "FormCat001.ReportTermo.rdlc"
                        ' The term report is given no data source, so any source left over from an
                        ' earlier load is removed.
                        .DataSources.Clear()

                        ' This call leaves out the visibility argument, so this parameter keeps
                        ' the constructor default, while the other parameters pass False.
                        aParameter(0) = New Microsoft.Reporting.WinForms.ReportParameter("sDtInicial", _strTermo.sDtInicial)
                        aParameter(1) = New Microsoft.Reporting.WinForms.ReportParameter("sDtFinal", _strTermo.sDtFinal, False)
                        aParameter(2) = New Microsoft.Reporting.WinForms.ReportParameter("sIniAtividade", _strTermo.sDtInicio, False)
                        aParameter(3) = New Microsoft.Reporting.WinForms.ReportParameter("sDscContador", _strTermo.sContador, False)
                        aParameter(4) = New Microsoft.Reporting.WinForms.ReportParameter("sCpf", _strTermo.sCpf, False)
                        aParameter(5) = New Microsoft.Reporting.WinForms.ReportParameter("sFlgTermo", _strTermo.sFlgTermo, False)
                        aParameter(6) = New Microsoft.Reporting.WinForms.ReportParameter("sCrm", _strTermo.sCrm, False)
                        aParameter(7) = New Microsoft.Reporting.WinForms.ReportParameter("iPag", CStr(_strTermo.iQtdFolhas), False)
                        aParameter(8) = New Microsoft.Reporting.WinForms.ReportParameter("sRegistro", _strTermo.sNroRegistro, False)
                        aParameter(9) = New Microsoft.Reporting.WinForms.ReportParameter("sOrdem", _strTermo.sNroOrdem, False)
                        aParameter(10) = New Microsoft.Reporting.WinForms.ReportParameter("sOrgao", _strTermo.sOrgCom, False)
                        aParameter(11) = New Microsoft.Reporting.WinForms.ReportParameter("sDscResponsavel", _strTermo.sResponsavel, False)
                        ' ToUpper on a field that is still Nothing throws, and the Catch block
                        ' then shows the error instead of the report.
                        aParameter(12) = New Microsoft.Reporting.WinForms.ReportParameter("sDscEmpresa", _strTermo.sEmpresa.ToUpper, False)
                        aParameter(13) = New Microsoft.Reporting.WinForms.ReportParameter("sDscRuaNum", _strTermo.sDscRuaNum.ToUpper, False)
                        aParameter(14) = New Microsoft.Reporting.WinForms.ReportParameter("sDscMunEst", _strTermo.sDscMunEst.ToUpper, False)
                        aParameter(15) = New Microsoft.Reporting.WinForms.ReportParameter("sDtExtenso", _strTermo.sDtExtenso, False)
                        aParameter(16) = New Microsoft.Reporting.WinForms.ReportParameter("sMunicipio", _strTermo.sMunicipio, False)
                        aParameter(17) = New Microsoft.Reporting.WinForms.ReportParameter("sCnpj", _strTermo.sCnpj, False)
                        aParameter(18) = New Microsoft.Reporting.WinForms.ReportParameter("sInsEstadual", _strTermo.sInsEstadual.ToUpper, False)

                        ' Parameters are set before RefreshReport so the rendered report uses
                        ' them; each name must match a parameter declared in the embedded rdlc.
                        .SetParameters(aParameter)
                    End With
                    TermoReportViewer.RefreshReport()

                Case "P"

                    ' Upper bound 17 gives 18 slots, indexed 0 to 17.
                    ReDim aParameter(17)
                    With TermoReportViewer.LocalReport

                        .ReportEmbeddedResource = "FormCat001.ReportProduto.rdlc"
                        .DataSources.Clear()

                        ' Only the company name is upper-cased here; ToUpper throws if sEmpresa
                        ' was never set.
                        aParameter(0) = New Microsoft.Reporting.WinForms.ReportParameter("sEmpresa", _strTermoProd.sEmpresa.ToUpper, False)
                        aParameter(1) = New Microsoft.Reporting.WinForms.ReportParameter("sFlgRelatorio", _strTermoProd.sFlgRelatorio, False)
                        aParameter(2) = New Microsoft.Reporting.WinForms.ReportParameter("sCnpj", _strTermoProd.sCnpj, False)
                        aParameter(3) = New Microsoft.Reporting.WinForms.ReportParameter("sEndereco", _strTermoProd.sEndereco, False)
                        aParameter(4) = New Microsoft.Reporting.WinForms.ReportParameter("sPeriodo", _strTermoProd.sPeriodo, False)
                        aParameter(5) = New Microsoft.Reporting.WinForms.ReportParameter("sData", _strTermoProd.sData, False)
                        aParameter(6) = New Microsoft.Reporting.WinForms.ReportParameter("sIE", _strTermoProd.sIE, False)
                        aParameter(7) = New Microsoft.Reporting.WinForms.ReportParameter("sMunicipio", _strTermoProd.sMunicipio, False)
                        aParameter(8) = New Microsoft.Reporting.WinForms.ReportParameter("sUF", _strTermoProd.sUF, False)
                        aParameter(9) = New Microsoft.Reporting.WinForms.ReportParameter("sCCM", _strTermoProd.sCCM, False)
                        aParameter(10) = New Microsoft.Reporting.WinForms.ReportParameter("dIsento", CStr(_strTermoProd.dIsento), False)
                        aParameter(11) = New Microsoft.Reporting.WinForms.ReportParameter("dSubs", CStr(_strTermoProd.dSubs), False)
                        aParameter(12) = New Microsoft.Reporting.WinForms.ReportParameter("dTributadoIcms", CStr(_strTermoProd.dTributadoIcms), False)
                        aParameter(13) = New Microsoft.Reporting.WinForms.ReportParameter("dTributosIcms", CStr(_strTermoProd.dTributosIcms), False)
                        aParameter(14) = New Microsoft.Reporting.WinForms.ReportParameter("dTotal", CStr(_strTermoProd.dTotal), False)
                        aParameter(15) = New Microsoft.Reporting.WinForms.ReportParameter("dTransportar", CStr(_strTermoProd.dTransportar), False)
                        ' These two values come from ProPublicas rather than from the TermoProd
                        ' structure.
                        aParameter(16) = New Microsoft.Reporting.WinForms.ReportParameter("iCasasQtd", CStr(ProPublicas.iCasasQtd), False)
                        aParameter(17) = New Microsoft.Reporting.WinForms.ReportParameter("iCasasValor", CStr(ProPublicas.iCasasVlr), False)

                        ' This name must match the dataset name that ReportProduto.rdlc expects,
                        ' or the report's data regions cannot bind.
                        ds.Name = "dtProduto"
                        ' The table reaches the report through the form's binding source, not
                        ' directly.
                        DataTableBindingSource.DataSource = _dtProduto
                        ds.Value = DataTableBindingSource

                        .SetParameters(aParameter)
                        ' Because the list was cleared earlier, this is the only data source
                        ' attached to the product report.
                        .DataSources.Add(ds)
                    End With
                    TermoReportViewer.RefreshReport()

            End Select

        Catch ex As Exception
            ' Any exception from the steps above, such as a missing embedded resource or a
            ' parameter name that does not match, ends here with its message shown.
            MessageBox.Show(ex.Message, "Erro FormReport_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
