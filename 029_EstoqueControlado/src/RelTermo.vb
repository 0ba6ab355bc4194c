' Shows a report viewer for a termo document whose eighteen report parameters are all taken from
' the public str record. On Load the form shows a progress alert and has PreencheParametros write
' each parameter into an 18-slot array, with FormataData turning str.sDta into a long Portuguese
' date. It then hands the array and the rpds data source to rpvTermo and refreshes it. str must be
' assigned before the form loads, since both helpers read it. Each method rethrows failures
' prefixed with its own name, so the final message lists the chain of calls that failed.
Imports Estoque_Controlado.EstruturaControlados
Imports Auxiliares

Public Class RelTermo

    ''' <summary>
    ''' Source of every report value. It is only read here and never assigned, so the caller sets it
    ''' between construction and showing the form.
    ''' </summary>
    Public str As Relatorios
    Private rpds As New Microsoft.Reporting.WinForms.ReportDataSource

    Sub New()
        InitializeComponent()
    End Sub

    Protected Function FormataData() As String

        Dim sData As String = String.Empty
        Dim sDia As String = String.Empty
        Dim sMes As String = String.Empty
        Dim dt As New Date
        Dim ifmt As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("pt-BR")
        Dim dtf As System.Globalization.DateTimeFormatInfo = ifmt.DateTimeFormat

        Dim START As String() = New String(2) {}

        Try

            ' Expects str.sDta as day/month/year separated by slashes, so START(0) is the day,
            ' START(1) the month and START(2) the year. Fewer than three parts, or a non-numeric
            ' or out-of-range part, throws here and is rethrown below with the method name.
            START = str.sDta.ToString().Split("/"c)
            dt = New Date(Convert.ToInt32(START(2)), Convert.ToInt32(START(1)), Convert.ToInt32(START(0)))
            sDia = ifmt.TextInfo.ToTitleCase(dtf.GetDayName(dt.DayOfWeek))
            sMes = ifmt.TextInfo.ToTitleCase(dtf.GetMonthName(dt.Month))

            ' Day and month names come from pt-BR and are title-cased. An input of 05/03 with some
            ' year gives the weekday, then "05 de Março de" and the year exactly as typed. The day
            ' keeps its leading zero because START(0) is used rather than dt.Day.
            sData = sDia & ", " & START(0) & " de " & sMes & " de " & START(2)

            Return sData

        Catch ex As Exception

            Throw New Exception("FormataData -" & vbNewLine & ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Writes into the array it is given rather than returning one. Because the caller passes an
    ''' existing array to the ParamArray, the writes land in that array, which needs at least 18
    ''' slots. SetParameters on the viewer later matches these names.
    ''' </summary>
    Protected Sub PreencheParametros(ParamArray rp() As Microsoft.Reporting.WinForms.ReportParameter)

        Try
            With str
                rp(0) = New Microsoft.Reporting.WinForms.ReportParameter("pNumero", .sNumero)
                rp(1) = New Microsoft.Reporting.WinForms.ReportParameter("pTipoTermo", .sTipo)
                rp(2) = New Microsoft.Reporting.WinForms.ReportParameter("pEmpresa", .sEmpresa)
                rp(3) = New Microsoft.Reporting.WinForms.ReportParameter("pFarmacia", .sFarmacia)
                rp(4) = New Microsoft.Reporting.WinForms.ReportParameter("pFarmaceutico", .sFarmaceutico)
                rp(5) = New Microsoft.Reporting.WinForms.ReportParameter("pCRF", .sCrf)
                rp(6) = New Microsoft.Reporting.WinForms.ReportParameter("pEndereco", .sEndereco)
                rp(7) = New Microsoft.Reporting.WinForms.ReportParameter("pBairro", .sBairro)
                rp(8) = New Microsoft.Reporting.WinForms.ReportParameter("pMunicipio", .sCidade)
                rp(9) = New Microsoft.Reporting.WinForms.ReportParameter("pUF", .sUF)
                rp(10) = New Microsoft.Reporting.WinForms.ReportParameter("pTelefone", .sTelefone)
                rp(11) = New Microsoft.Reporting.WinForms.ReportParameter("pInsEstadual", .sInsEst)
                rp(12) = New Microsoft.Reporting.WinForms.ReportParameter("pCNPJ", .sCnpj)
                rp(13) = New Microsoft.Reporting.WinForms.ReportParameter("pQtdFolhas", .sQtdFolhas)
                rp(14) = New Microsoft.Reporting.WinForms.ReportParameter("pLivro", .sLivro)
                rp(15) = New Microsoft.Reporting.WinForms.ReportParameter("pCPF", .sCPF)
                ' pData is the only computed value, so a malformed sDta makes the whole fill fail
                ' at this slot.
                rp(16) = New Microsoft.Reporting.WinForms.ReportParameter("pData", FormataData())
                rp(17) = New Microsoft.Reporting.WinForms.ReportParameter("pPortaria", .sPortaria)

            End With

        Catch ex As Exception

            Throw New Exception("PreencheParametros -" & vbNewLine & ex.Message)

        End Try

    End Sub

    Private Sub RelatTermo_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' An upper bound of 17 gives the 18 elements PreencheParametros fills.
        Dim rpParams(17) As Microsoft.Reporting.WinForms.ReportParameter

        Dim oShowAlert As New FrmShowAlert

        Try

            oShowAlert = New FrmShowAlert()
            oShowAlert.lblMSG.Text = "Gerando Relatório"
            oShowAlert.Show()
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()
            ' The alert is shown and repainted before the fill so its message is visible while the
            ' work runs on the UI thread.
            PreencheParametros(rpParams)

            ' Clearing first keeps a reload from stacking a second data source beside rpds.
            rpvTermo.LocalReport.DataSources.Clear()
            rpvTermo.LocalReport.DataSources.Add(rpds)
            rpvTermo.LocalReport.SetParameters(rpParams)
            rpvTermo.RefreshReport()

        Catch ex As Exception
            Throw New Exception("RelatTermo_Load -" & vbNewLine & ex.Message)
        Finally
            ' Runs on success and on failure alike, so the alert is disposed whichever way the
            ' load ends.
            oShowAlert.Dispose()

        End Try

    End Sub
End Class
