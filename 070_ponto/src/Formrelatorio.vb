''' <summary>
''' Builds and shows the time-record report for the store, date range and user held in the public
''' fields. The caller must set those fields before the form loads, because Load runs the query at
''' once. Relatorio shows a wait alert, reads the rows, passes seven header parameters and binds the
''' table to the embedded report. With no rows it informs the user and closes, and any failure is
''' wrapped, shown by Load, and the form then closes.
''' </summary>
Public Class Formrelatorio

    Dim _oMsg As Auxiliares.FrmShowAlert = New Auxiliares.FrmShowAlert
    Dim _oData As Auxiliares.Data = New Auxiliares.Data
    Public _sDtDe As String = String.Empty
    Public _sDtAte As String = String.Empty
    Public _sUser As String = String.Empty
    Dim _oComand As Conexao.GenericCommand = New Conexao.GenericCommand
    Dim _oAdo As Conexao.ADOSeven.GenericSql = New Conexao.ADOSeven.GenericSql

    Private Sub Formrelatorio_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            Relatorio()

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Sair()

        End Try

    End Sub

    Private Sub Relatorio()


        ' An upper bound of 6 gives seven slots, one for each parameter set at indices 0 through
        ' 6.
        Dim vparams(6) As Microsoft.Reporting.WinForms.ReportParameter

        Dim reportDS As Microsoft.Reporting.WinForms.ReportDataSource = New Microsoft.Reporting.WinForms.ReportDataSource
        Dim _oDt As DataTable = New DataTable

        Try

            ' A fresh alert is created on each call, and the Finally block closes it on every exit
            ' path, including errors and the empty case.
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde"
            _oMsg.Show(Me)
            _oMsg.Refresh()


            _oComand.Connection = Conexao.GenericCommand.GenericConnection
            _oComand.CommandText = ClassComando.SelectPonto(Almevik.ProPublicas.sCodLoja, _sDtDe, _sDtAte, _sUser)

            If _oAdo.GenericReadSql(_oDt, _oComand, "Ponto", Nothing, True) Then

                If _oDt.Rows.Count > 0 Then

                    ' The user description is read from the first row only; values in the other
                    ' rows are not consulted.
                    vparams(0) = New Microsoft.Reporting.WinForms.ReportParameter("Usuario", Almevik.ProPublicas.sUser & " - " & _oDt.Rows(0).Item("DSC_USUARIO_SISTEMA").ToString)
                    vparams(1) = New Microsoft.Reporting.WinForms.ReportParameter("empresa", Auxiliares.Publicas.drEmpresa.Item("DSC_LOJA").ToString)
                    vparams(2) = New Microsoft.Reporting.WinForms.ReportParameter("dtgeracao", _oData.DToCT(Date.Now))
                    vparams(3) = New Microsoft.Reporting.WinForms.ReportParameter("dtDe", _oData.SToC(_sDtDe))
                    vparams(4) = New Microsoft.Reporting.WinForms.ReportParameter("dtAte", _oData.SToC(_sDtAte))
                    vparams(5) = New Microsoft.Reporting.WinForms.ReportParameter("cnpj", Auxiliares.Publicas.drEmpresa.Item("NRO_CNPJ").ToString)
                    vparams(6) = New Microsoft.Reporting.WinForms.ReportParameter("endereco", Auxiliares.Publicas.drEmpresa.Item("DSC_ENDERECO").ToString)

                    ' The data source holds the BindingSource itself, so assigning the table to it
                    ' two lines later still reaches the report.
                    reportDS.Value = Me.BindingSource1
                    reportDS.Name = "dsPonto"

                    Me.BindingSource1.DataSource = _oDt

                    ' The data source name dsPonto set above has to match a dataset defined in
                    ' this embedded report for it to render.
                    Me.PontoReportViewer.LocalReport.ReportEmbeddedResource = "ponto.ReportPonto.rdlc"
                    Me.PontoReportViewer.Name = "dsPonto"
                    Me.PontoReportViewer.LocalReport.DataSources.Add(reportDS)
                    Me.PontoReportViewer.LocalReport.SetParameters(vparams)


                    Auxiliares.Auxiliar.FechaShow(_oMsg)

                    Me.PontoReportViewer.RefreshReport()

                Else

                    MessageBox.Show(Me, "Não Existe Dados Para a Geração de Relatório !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Sair()

                End If

            End If

        Catch ex As Exception

            ' The prefix is added here; Load catches the wrapped exception, shows the message and
            ' closes the form.
            Throw New Exception("Relatorios - " & vbNewLine & ex.Message)
        Finally

            Auxiliares.Auxiliar.FechaShow(_oMsg)

        End Try

    End Sub

    Private Sub Sair()

        Try

            Me.Close()

        Catch ex As Exception

            Throw New Exception("Relatorios - " & vbNewLine & ex.Message)

        End Try

    End Sub

End Class
