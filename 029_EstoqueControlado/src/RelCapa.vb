' Shows the cover page of a controlled-stock report in a local report viewer, filled from the
' company and period data placed in _strRelatorio before the form loads. On load a waiting notice
' appears, PreencheParametros turns the fields into fourteen named report parameters (calling
' Periodo to spell the chosen period as text), and the viewer is refreshed; the notice is closed
' whatever the outcome.
Imports Microsoft.Reporting.WinForms
Imports Auxiliares
Public Class RelCapa
    ''' <summary>
    ''' Must be set by the caller before the form is shown; every report parameter is read from it.
    ''' </summary>
    Public _strRelatorio As EstruturaControlados.Relatorios
    Private rpds As New ReportDataSource
    Private Sub FormRelatCapa_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Upper bound 13 gives fourteen slots, one for each parameter PreencheParametros fills at
        ' indexes 0 to 13.
        Dim rpParams(13) As ReportParameter
        Dim oShowAlert As New FrmShowAlert
        Try
            oShowAlert = New FrmShowAlert()
            With oShowAlert
                .lblMSG.Text = "Gerando Relatório ..."
                .Show()
                .lblMSG.Refresh()
                .Refresh()
            End With
            PreencheParametros(rpParams)
            rpvCapa.LocalReport.DataSources.Clear()
            rpvCapa.LocalReport.DataSources.Add(rpds)
            rpvCapa.LocalReport.SetParameters(rpParams)
            rpvCapa.RefreshReport()
        Catch ex As Exception
            Throw New Exception("FormRelatCapa_Load -" + vbCrLf + ex.Message)
        Finally
            ' Runs in Finally, so the waiting notice is closed also when building the report
            ' throws.
            oShowAlert.Close()
            oShowAlert.Dispose()
        End Try
    End Sub

    Protected Sub PreencheParametros(ParamArray rp() As ReportParameter)
        Try
            With _strRelatorio
                rp(0) = New ReportParameter("pEstado", .sUF)
                rp(1) = New ReportParameter("pRazao", .sEmpresa)
                rp(2) = New ReportParameter("pEndereco", .sEndereco)
                rp(3) = New ReportParameter("pCnpj", .sCnpj)
                rp(4) = New ReportParameter("pTelefone", .sTelefone)
                rp(5) = New ReportParameter("pFarmaceutico", .sFarmaceutico)
                rp(6) = New ReportParameter("pCrf", .sCrf)
                rp(7) = New ReportParameter("pCidade", .sCidade)
                rp(8) = New ReportParameter("pPeriodo", Periodo())
                rp(9) = New ReportParameter("pAno", .sAno)
                ' Code A turns the flag on; for other codes bPeriodo keeps whatever value the
                ' caller set, and its text form, "True" or "False", goes out as pTriAno.
                If (.sPeriodo = "A") Then
                    .bPeriodo = True
                End If
                rp(10) = New ReportParameter("pTriAno", CStr(.bPeriodo))
                rp(11) = New ReportParameter("pData", .sDta)
                rp(12) = New ReportParameter("pNroLicenca", .sNroLicenca)
                rp(13) = New ReportParameter("pFax", .sFax)
            End With
        Catch ex As Exception
            Throw New Exception("PreencheParametros -" + vbCrLf + ex.Message)
        End Try

    End Sub
    Protected Function Periodo() As String
        Dim strPeriodo As String = String.Empty
        Try
            ' Quarter codes P, S, T and Q map to fixed day/month ranges of sAno joined by "  à  ",
            ' so P gives 01/01 to 31/03 of that year; A gives just the year, and any other code
            ' returns an empty string.
            Select Case _strRelatorio.sPeriodo
                Case "A"
                    strPeriodo = _strRelatorio.sAno
                Case "P"
                    strPeriodo = ("01/01/" + _strRelatorio.sAno + "  à  " + "31/03/" + _strRelatorio.sAno)
                Case "S"
                    strPeriodo = ("01/04/" + _strRelatorio.sAno + "  à  " + "30/06/" + _strRelatorio.sAno)
                Case "T"
                    strPeriodo = ("01/07/" + _strRelatorio.sAno + "  à  " + "30/09/" + _strRelatorio.sAno)
                Case "Q"
                    strPeriodo = ("01/10/" + _strRelatorio.sAno + "  à  " + "31/12/" + _strRelatorio.sAno)
            End Select
            Return strPeriodo
        Catch ex As Exception
            Throw New Exception("Periodo -" + vbCrLf + ex.Message)
        End Try
    End Function
End Class
