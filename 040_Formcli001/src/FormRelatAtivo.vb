' Builds and shows a client listing in ReportViewer2 on form load, driven by public fields the
' caller sets before showing the form: cStatus, bPontos, sDataInicio, sDataFinal and arrConvenio.
' A non-empty arrConvenio switches to the convênio query and report; otherwise
' ComandoTxt.RelCli001 builds the SQL from the status, flag and dates. Each returned row is
' reformatted in place into fixed-width text columns. For status "A", an outstanding balance is
' computed per client through Juros.TotalCliente. The table and five report parameters are then
' bound to the chosen embedded rdlc, and a progress alert stays open until the work ends.
Imports Conexao
Imports Auxiliares
Imports System.Windows.Forms
Imports Conexao.GenericCommand
Imports Conexao.ADOSeven.GenericSql
Imports System.String
Imports Microsoft.Reporting.WinForms
Imports System.Data.SqlClient
Imports TorneRia.ComandoTxt
Imports Almevik.ProPublicas
Imports Auxiliares.Publicas
Imports TorneRia

Public Class FormRelatAtivo
    ''' <summary>
    ''' Report status code, compared upper-cased: "A", "B" or "E" choose the pTpCli caption, and
    ''' only "A" triggers balance calculation.
    ''' </summary>
    Public cStatus As Char
    Public dtTable As New DataTable
    Public sDep As String
    Public sDataInicio, sDataFinal As String
    Dim oShowAlert As New FrmShowAlert
    Dim ComandoTxt As New ComandoTxt
    Dim oComando As New GenericCommand
    Dim oAdo As New Conexao.ADOSeven.GenericSql
    Dim oData As New Auxiliares.Data
    Dim dbAux As New dbAux
    Public bPontos As Boolean
    Public bBloq As Boolean
    ''' <summary>
    ''' Convênio names; when it has any entries, the convênio query and report replace the
    ''' status-based ones.
    ''' </summary>
    Public arrConvenio As New ArrayList

    Private Sub FormRelatAtivo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dTaxa As Decimal = 0.0
        Dim dCarencia As Decimal = 0.0
        Dim dJurosCliente As Decimal = 0.0
        Dim dSaldo As Decimal = 0.0
        Dim dTotSaldo As Decimal = 0.0
        Dim sVlSaldo As String = String.Empty
        Dim sData As String = String.Empty
        Dim sNomeCliente As String = String.Empty

        Dim oJuros As New Juros
        Dim aPar(4) As ReportParameter
        Dim dsVlrAd As New Microsoft.Reporting.WinForms.ReportDataSource
        Dim sConvenio As String = String.Empty
        Dim bConvenio As Boolean = False
        Dim FormLoja As New Almevik.FormLoja

        Try
            oShowAlert = New FrmShowAlert
            oShowAlert.lblMSG.Text = "Gerando Relatório..."
            oShowAlert.Show()
            oShowAlert.lblMSG.Refresh()
            oShowAlert.Refresh()

            If arrConvenio.Count > 0 Then
                For i As Integer = 0 To arrConvenio.Count - 1
                    If sConvenio <> String.Empty Then
                        sConvenio = sConvenio & ","
                    End If
                    ' Each name has single quotes doubled and is wrapped in quotes, joined by
                    ' commas; entries A and O'B give " 'A', 'O''B'".
                    sConvenio = sConvenio & " '" & arrConvenio(i).ToString.Replace("'", "''") & "'"
                Next
                sDep = ComandoTxt.RelatDep(sConvenio)
                bConvenio = True
            Else
                sDep = ComandoTxt.RelCli001(cStatus, bPontos, sDataInicio, sDataFinal)
            End If

            dtTable = New DataTable

            oComando.Connection = GenericCommand.GenericConnection
            oComando.CommandText = sDep
            ' Fills dtTable with the query result; every later step edits these rows in place and
            ' then hands the same table to the report.
            oAdo.GenericReadSql(dtTable, oComando, "Cliente", Nothing, True)
            If dtTable.Rows.Count > 0 Then
                For i As Integer = 0 To dtTable.Rows.Count - 1
                    oShowAlert.lblMSG.Text = "Cliente " & i & " de " & dtTable.Rows.Count - 1
                    oShowAlert.lblMSG.Refresh()
                    oShowAlert.Refresh()

                    ' COD_CLIENTE is rewritten as padded text, which is why the later TotalCliente
                    ' calls trim it again.
                    dtTable.Rows(i).Item("COD_CLIENTE") = objSTR.PadR(dtTable.Rows(i).Item("COD_CLIENTE").ToString, 7, " "c)

                    dtTable.Rows(i).Item("NRO_DDD") = Microsoft.VisualBasic.Trim(dtTable.Rows(i).Item("NRO_DDD").ToString)
                    ' An empty DDD is left empty instead of being padded to three spaces.
                    If dtTable.Rows(i).Item("NRO_DDD").ToString <> String.Empty Then
                        dtTable.Rows(i).Item("NRO_DDD") = objSTR.PadL(dtTable.Rows(i).Item("NRO_DDD").ToString, 3, " "c)
                    End If

                    dtTable.Rows(i).Item("NRO_FONE") = objSTR.PadR(Microsoft.VisualBasic.Trim(dtTable.Rows(i).Item("NRO_FONE").ToString), 8, " "c)

                    dtTable.Rows(i).Item("NRO_FAX") = objSTR.PadR(Microsoft.VisualBasic.Trim(dtTable.Rows(i).Item("NRO_FAX").ToString), 10, " "c)

                    dtTable.Rows(i).Item("NRO_CELULAR") = objSTR.PadR(Microsoft.VisualBasic.Trim(dtTable.Rows(i).Item("NRO_CELULAR").ToString), 13, " "c)

                    dtTable.Rows(i).Item("VLR_VENDA") = objSTR.PadL(objAUX.FormatDec(dtTable.Rows(i).Item("VLR_VENDA").ToString, iCasasVlr, True), 9, " "c)


                    sVlSaldo = String.Empty

                    ' VENCIMENTO is filled only when DTA_VENCIMENTO has a value; otherwise sData
                    ' stays empty for the balance call.
                    If dtTable.Rows(i).Item("DTA_VENCIMENTO") IsNot System.DBNull.Value Then
                        sData = oData.DToST(dtTable.Rows(i).Item("DTA_VENCIMENTO"), False)
                        dtTable.Rows(i).Item("VENCIMENTO") = oData.DToC(dtTable.Rows(i).Item("DTA_VENCIMENTO"), True)
                    Else
                        sData = String.Empty
                    End If

                    If dtTable.Rows(i).Item("JUROS_DIA") IsNot System.DBNull.Value Then
                        dTaxa = dtTable.Rows(i).Item("JUROS_DIA")
                    Else
                        dTaxa = 0
                    End If

                    If dtTable.Rows(i).Item("DIAS_CARENCIA") IsNot System.DBNull.Value Then
                        dCarencia = dtTable.Rows(i).Item("DIAS_CARENCIA")
                    Else
                        ' A missing DIAS_CARENCIA becomes -1 rather than 0, so TotalCliente can
                        ' tell an absent grace period from zero days.
                        dCarencia = -1
                    End If

                    ' Balances are computed only for active-status reports and for clients whose
                    ' COD_TIPO_CLIENTE is not "1"; every other row ends with "0,00".
                    If cStatus.ToString.ToUpper = "A" Then
                        If dtTable.Rows(i).Item("COD_TIPO_CLIENTE").ToString <> "1" Then
                            If Not bConvenio Then
                                dSaldo = oJuros.TotalCliente(dtTable.Rows(i).Item("COD_CLIENTE").ToString.Trim, GenericCommand.GenericConnection, sData, oData.DToS(drEmpresa("DTA_FATURAMENTO")), dTaxa, dCarencia, "", sNomeCliente)
                            Else
                                ' In convênio mode the row's CLIENTE_CVN is the client whose
                                ' balance is computed, and COD_CLIENTE goes in as the extra
                                ' argument.
                                dSaldo = oJuros.TotalCliente(dtTable.Rows(i).Item("CLIENTE_CVN").ToString.Trim, GenericCommand.GenericConnection, sData, oData.DToS(drEmpresa("DTA_FATURAMENTO")), dTaxa, dCarencia, dtTable.Rows(i).Item("COD_CLIENTE").ToString.Trim, sNomeCliente)
                            End If
                            sVlSaldo = objAUX.FormatDec(dSaldo.ToString, 2, True)
                        End If
                    End If

                    ' Val parses only a dot as the decimal separator, so commas are swapped first.
                    dJurosCliente = dJurosCliente + Val(dtTable.Rows(i).Item("VLR_VENDA").ToString.Replace(",", "."))

                    If dtTable.Rows(i).Item("ENCARGOS") IsNot System.DBNull.Value Then
                        Dim dEncargos As Decimal = CDec(dtTable.Rows(i).Item("ENCARGOS"))
                    End If
                    ' An empty sVlSaldo adds zero here, so uncalculated rows do not change the
                    ' total.
                    dTotSaldo = dTotSaldo + Val(sVlSaldo.Replace(",", "."))

                    ' A computed, non-zero balance is reformatted and stored; an empty or zero
                    ' balance stores a padded "0,00" instead.
                    If sVlSaldo <> String.Empty AndAlso sVlSaldo <> "0,00" Then
                        sVlSaldo = objSTR.PadL(objAUX.FormatDec(sVlSaldo, iCasasVlr, True), 9, " "c)
                        dtTable.Rows(i).Item("VLR_SALDO") = sVlSaldo
                        sVlSaldo = String.Empty
                    Else
                        sVlSaldo = "0,00"
                        sVlSaldo = objSTR.PadL(sVlSaldo, 9, " "c)
                        dtTable.Rows(i).Item("VLR_SALDO") = sVlSaldo
                    End If

                Next
                ' Report choice is ordered: the convênio report overrides the thousands variant
                ' because it is assigned last.
                With ReportViewer2.LocalReport
                    'Aqui dizemos qual relatório usar
                    .ReportEmbeddedResource = "Formcli001.ReportAtivos.rdlc"
                    If bPontos Then
                        .ReportEmbeddedResource = "Formcli001.ReportAtivosMil.rdlc"
                    End If
                    If bConvenio Then
                        .ReportEmbeddedResource = "Formcli001.ReportConvenio.rdlc"
                    End If

                    .DataSources.Clear()

                    Select Case cStatus.ToString.ToUpper
                        Case "A"
                            aPar(0) = New ReportParameter("pTpCli", "Ativos", False)
                        Case "B"
                            aPar(0) = New ReportParameter("pTpCli", "Bloqueados", False)
                        Case "E"
                            aPar(0) = New ReportParameter("pTpCli", "Inativos", False)
                    End Select

                    aPar(1) = New ReportParameter("sDataIni", String.Empty, False)
                    aPar(2) = New ReportParameter("sDataFim", String.Empty, False)

                    aPar(3) = New ReportParameter("sLoja", drEmpresa("DSC_LOJA").ToString, False)
                    ' TotalCliente carries the number of rows listed, not a monetary sum.
                    aPar(4) = New ReportParameter("TotalCliente", dtTable.Rows.Count, False)

                    ' This name has to match the dataset name declared inside the rdlc, or the
                    ' report cannot find its data.
                    dsVlrAd.Name = "dsReportAtivos"

                    'Aqui informamos qual tipo de dados será visualizado
                    DataTableBindingSource.DataSource = dtTable
                    dsVlrAd.Value = DataTableBindingSource

                    .DataSources.Add(dsVlrAd)
                    .SetParameters(aPar)
                End With
                ReportViewer2.RefreshReport()
            Else
                ' With no rows, the user is told and the form closes without building a report.
                MessageBox.Show(" Não Há Relatório Para Esta Seleção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormRelatAtivo_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on success and on error, so the progress alert is dismissed either way.
            If oShowAlert.Validate Then oShowAlert.Close()
        End Try
        ReportViewer2.RefreshReport()
    End Sub
End Class
