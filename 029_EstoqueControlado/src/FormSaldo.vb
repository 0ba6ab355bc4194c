''' <summary>
''' Shows the current stock balance for the store code taken when the form is created. The data is
''' read and bound during Load.
''' </summary>
Public Class FormSaldo
    Dim _oAdo As New Conexao.ADOSeven.GenericSql
    Dim _oComando As New Conexao.GenericCommand
    Dim rpds As New Microsoft.Reporting.WinForms.ReportDataSource
    Dim oShowAlert As Auxiliares.FrmShowAlert
    Dim _dtSaldo As New DataTable
    ''' <summary>
    ''' Captured once when the form is constructed; later changes to ProPublicas.sCodLoja do not
    ''' reach this form.
    ''' </summary>
    Dim _sLoja As String = Almevik.ProPublicas.sCodLoja
    Dim rpParams As Microsoft.Reporting.WinForms.ReportParameter() = New Microsoft.Reporting.WinForms.ReportParameter(0) {}

    ''' <summary>
    ''' Returns an empty table, never Nothing, when the read fails or finds no rows, so the caller
    ''' can test Rows.Count directly.
    ''' </summary>
    Private Function AlimentaDatatable() As DataTable
        Dim _dtRetorno As DataTable
        Dim _dtEst As New DataTable

        Try
            _dtRetorno = New DataTable
            _oComando = New Conexao.GenericCommand : _oComando.Connection = Conexao.GenericCommand.GenericConnection

            _oComando.CommandText = Estoque_Controlado.ClassComandos.RelatEstoque()
            With _oComando.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", _sLoja)
            End With

            If _oAdo.GenericReadSql(_dtEst, _oComando, False) Then
                If _dtEst.Rows.Count > 0 Then
                    _dtRetorno = _dtEst
                End If
            End If
        Catch ex As Exception
            Throw New Exception($"{NameOf(AlimentaDatatable)} -{vbNewLine}{ex.Message}")
        End Try

        Return _dtRetorno
    End Function

    Private Sub FormSaldo_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            _oComando.Connection = Conexao.GenericCommand.GenericConnection

            oShowAlert = New Auxiliares.FrmShowAlert
            With oShowAlert
                .lblMSG.Text = "Gerando Relatório..."
                .Show() : .lblMSG.Refresh() : .Refresh()
            End With

            _dtSaldo = New DataTable
            _dtSaldo = AlimentaDatatable()

            If _dtSaldo.Rows.Count > 0 Then
                rpvSaldo.LocalReport.DataSources.Clear()

                ' The alert is closed before binding so it does not stay over the report.
                oShowAlert.BringToFront()
                oShowAlert.Dispose()

                rpvSaldo.Visible = True
                rpds.Name = "dsEstControl"
                rpds.Value = _dtSaldo
                rpvSaldo.LocalReport.DataSources.Clear()
                rpvSaldo.LocalReport.DataSources.Add(rpds)

                ' The company name comes from the first row only, which assumes every row carries
                ' the same DSC_LOJA.
                With _dtSaldo.Rows(0)
                    rpParams(0) = New Microsoft.Reporting.WinForms.ReportParameter("pEmpresa", .Item("DSC_LOJA").ToString, False)
                End With

                rpvSaldo.LocalReport.SetParameters(rpParams)
                rpvSaldo.RefreshReport()
            Else
                oShowAlert.Dispose()
                MessageBox.Show("Não Há Dados Para Gerar Relatório !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Closed as Close does a modal form on .NET: Mono refuses the Close while the list it came from is the active modal form.
                Me.DialogResult = DialogResult.Cancel
            End If

            rpvSaldo.RefreshReport()
        Catch ex As Exception
            Throw New Exception("FormSaldo_Load -" & vbNewLine & ex.Message)
        Finally
            If oShowAlert IsNot Nothing Then oShowAlert.Dispose()
        End Try
    End Sub
End Class
