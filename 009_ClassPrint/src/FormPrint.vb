''' <summary>
''' Shows a label report chosen by the integer code in iEtiqueta. All the work happens in the Load
''' handler, so the caller must set iEtiqueta, dtEtiqueta and, if wanted, _sImg before the form
''' loads. The handler maps each known code to an embedded RDLC resource, a data source name and one
''' of two designer binding sources, then binds dtEtiqueta to them. It attaches the single resulting
''' ReportDataSource to the viewer and renders it. A "please wait" alert covers the setup, and a
''' zero, negative or unknown code shows a message and closes the form instead.
''' </summary>
Public Class FormPrint
    ''' <summary>
    ''' A fresh alert is created again at the start of each load, so this initial instance is
    ''' replaced before use.
    ''' </summary>
    Private _oMsg As Auxiliares.FrmShowAlert = New Auxiliares.FrmShowAlert
    ''' <summary>
    ''' Handed unchanged to whichever binding source the chosen code uses, so its rows become the
    ''' report's rows.
    ''' </summary>
    Public dtEtiqueta As DataTable = New DataTable
    ''' <summary>
    ''' Nothing on an Integer is 0, so an unset code falls into the "no label selected" branch of
    ''' the load handler.
    ''' </summary>
    Public iEtiqueta As Integer = Nothing
    ''' <summary>
    ''' Only read for code 705, where it becomes the sImg report parameter; if left empty, load
    ''' tries LogoLoja.jpg in the current directory.
    ''' </summary>
    Public _sImg As String = String.Empty

    Private Sub FormPrint_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim oImpressora As New Printing.PrinterSettings
        ' One data source object is filled by whichever case matches and is added to the viewer
        ' only after the Select.
        Dim rds As New Microsoft.Reporting.WinForms.ReportDataSource
        ' A one-element parameter array, filled only by the 705 case.
        Dim RParameter(0) As Microsoft.Reporting.WinForms.ReportParameter

        Try
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.Show(Me)
            ' Forcing a repaint lets the waiting text appear before the synchronous report setup
            ' that follows blocks the UI thread.
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()
            ' Any value of 0 or below, including the default, goes straight to the Else branch.
            If iEtiqueta > 0 Then

                ' Each case sets three things: the embedded report, the data source name that
                ' report expects, and the binding source. Codes are not contiguous and do not
                ' follow report numbers. For example, 13 reuses Report001 like code 1 but through
                ' DataTable3BindingSource, 14 and 15 share the name ETQ014 for different reports,
                ' and 30 and 31 both use ETQ031.
                Select Case iEtiqueta
                    Case 1
                        ' The resource name is the assembly's default namespace followed by the
                        ' .rdlc file name, so renaming a report file or the namespace breaks this
                        ' lookup.
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report001.rdlc"
                        ' ReportViewer matches data by this name against the dataset declared
                        ' inside the RDLC, so it must equal that dataset's name exactly.
                        rds.Name = "DataSet1"
                        DataTable2BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable2BindingSource
                    Case 4
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report002.rdlc"
                        rds.Name = "ETQ004"
                        ' Code 4 and code 13 are the only ones bound through
                        ' DataTable3BindingSource; every other case uses DataTable2BindingSource.
                        DataTable3BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable3BindingSource
                    Case 13
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report001.rdlc"
                        rds.Name = "DataSet1"
                        DataTable3BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable3BindingSource

                    Case 14
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report006.rdlc"
                        rds.Name = "ETQ014"
                        DataTable2BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable2BindingSource

                    Case 15
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report005.rdlc"
                        rds.Name = "ETQ014"
                        DataTable2BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable2BindingSource

                    Case 16
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report007.rdlc"
                        rds.Name = "ETQ026"
                        DataTable2BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable2BindingSource

                    Case 17
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report008.rdlc"
                        rds.Name = "ETQ027"
                        DataTable2BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable2BindingSource

                    Case 18
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report009.rdlc"
                        rds.Name = "ETQ737"
                        DataTable2BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable2BindingSource


                    Case 30
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report004.rdlc"
                        rds.Name = "ETQ031"
                        DataTable2BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable2BindingSource

                    Case 31
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report003.rdlc"
                        rds.Name = "ETQ031"
                        DataTable2BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable2BindingSource

                    Case 32
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report010.rdlc"
                        rds.Name = "ETQ032"
                        DataTable2BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable2BindingSource
                    Case 33
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report011.rdlc"
                        rds.Name = "ETQ033"
                        DataTable2BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable2BindingSource
                    Case 34
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report012.rdlc"
                        rds.Name = "ETQ034"
                        DataTable2BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable2BindingSource
                    Case 35
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report013.rdlc"
                        rds.Name = "ETQ035"
                        DataTable2BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable2BindingSource
                    Case 36
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report014.rdlc"
                        rds.Name = "ETQ036"
                        DataTable2BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable2BindingSource
                    Case 37
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report015.rdlc"
                        rds.Name = "ETQ037"
                        DataTable2BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable2BindingSource
                    Case 38
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report016.rdlc"
                        rds.Name = "ETQ038"
                        DataTable2BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable2BindingSource
                    Case 39
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report017.rdlc"
                        rds.Name = "ETQ039"
                        DataTable2BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable2BindingSource
                    Case 40
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report018.rdlc"
                        rds.Name = "ETQ040"
                        DataTable2BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable2BindingSource
                    Case 41
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report019.rdlc"
                        rds.Name = "ETQ041"
                        DataTable2BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable2BindingSource
                    Case 42
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report020.rdlc"
                        rds.Name = "ETQ042"
                        DataTable2BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable2BindingSource
                    Case 49
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report021.rdlc"
                        rds.Name = "ETQ049"
                        DataTable2BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable2BindingSource
                    Case 50
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report022.rdlc"
                        rds.Name = "ETQ050"
                        DataTable2BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable2BindingSource
                    Case 53
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report023.rdlc"
                        rds.Name = "ETQ053"
                        DataTable2BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable2BindingSource
                    Case 54
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report024.rdlc"
                        rds.Name = "ETQ054"
                        DataTable2BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable2BindingSource
                    Case 55
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report025.rdlc"
                        rds.Name = "ETQ055"
                        DataTable2BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable2BindingSource

                    Case 60
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report027.rdlc"
                        rds.Name = "ETQ060"
                        DataTable2BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable2BindingSource
                    Case 61
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report028.rdlc"
                        rds.Name = "ETQ061"
                        DataTable2BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable2BindingSource

                    Case 705
                        ' A path supplied by the caller takes precedence over the logo fallback.
                        If _sImg = String.Empty Then
                            ' CurDir is the process working directory, which may differ from the
                            ' executable's folder. If the file is absent, _sImg stays empty and is
                            ' passed to the report as-is.
                            If IO.File.Exists(CurDir() & "\LogoLoja.jpg") = True Then _sImg = CurDir() & "\LogoLoja.jpg"
                        End If


                        ' The parameter name must match the sImg parameter declared in Report026.
                        RParameter(0) = New Microsoft.Reporting.WinForms.ReportParameter("sImg", _sImg)
                        EtiquetaReportViewer.LocalReport.ReportEmbeddedResource = "ClassPrint.Report026.rdlc"
                        ' External images must be enabled for the report to load a picture from a
                        ' file path rather than from embedded data.
                        EtiquetaReportViewer.LocalReport.EnableExternalImages = True
                        ' SetParameters validates against the loaded report definition, so the
                        ' embedded resource must be set before this call, as the order here does.
                        EtiquetaReportViewer.LocalReport.SetParameters(RParameter)
                        rds.Name = "ETQ705"
                        DataTable2BindingSource.DataSource = dtEtiqueta
                        rds.Value = DataTable2BindingSource

                    Case Else
                        ' The alert is closed before the modal message box so it does not remain
                        ' over the dialog.
                        Auxiliares.Auxiliar.FechaShow(_oMsg)
                        MessageBox.Show(Me, "Etiqueta " & iEtiqueta.ToString & " Não Encontrada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        ' Exit Sub skips adding a data source and rendering. The Finally block
                        ' still calls FechaShow again on this path.
                        Me.Close()
                        Exit Sub
                End Select
                ' The source is added once here, after the Select, so every model shares the same
                ' step. A source of the same name already on the viewer is replaced by this one.
                For i As Integer = EtiquetaReportViewer.LocalReport.DataSources.Count - 1 To 0 Step -1
                    ' Walking from the last index down keeps the indexes not yet visited valid
                    ' after each RemoveAt.
                    If EtiquetaReportViewer.LocalReport.DataSources(i).Name = rds.Name Then EtiquetaReportViewer.LocalReport.DataSources.RemoveAt(i)
                Next
                ' The viewer now holds exactly one source with this name, the one just built for
                ' the selected code.
                EtiquetaReportViewer.LocalReport.DataSources.Add(rds)
                ' The alert is closed before rendering starts, so it does not cover the report.
                Auxiliares.Auxiliar.FechaShow(_oMsg)
                ' Renders using the embedded definition, data source and any parameters set above.
                EtiquetaReportViewer.RefreshReport()
            Else
                ' Nothing follows the Else branch, so no Exit Sub is needed after closing the
                ' form.
                Auxiliares.Auxiliar.FechaShow(_oMsg)
                MessageBox.Show(Me, "Não Existe Etiqueta Selecionada", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()

            End If

        Catch ex As Exception
            ' The message box has no owner window, and this path does not close the form, so the
            ' viewer stays open with whatever setup was done before the error.
            MessageBox.Show(ex.Message, "Erro FormPrint_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on every path, including after an exception, so the alert never outlives the
            ' load; on the normal and Else paths this is a second call to FechaShow.
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try

    End Sub


End Class
