' Builds a sales report for a chosen period. On load it shows a progress alert and opens a local
' and a remote database connection. It then asks for a date range, which defaults to the company's
' billing date. Local sales are read, and the sales that also appear in the remote data get
' FLG_SITUACAO set to "SIM". Each sale's payment type codes are joined into PAGAMENTO, and the
' sales table is bound to an embedded report with a title parameter. The alert is closed in
' Finally on every exit path.
Imports System.Data.SqlClient
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas
Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.Util
Imports Microsoft.Reporting.WinForms

Public Class FormImp001
    ''' <summary>
    ''' Filled by ClassFuncao.PegaDados together with _sWeb; the form reads neither afterwards.
    ''' </summary>
    Private _strDados() As Server
    Private _sWeb As New String(String.Empty)

    ''' <summary>
    ''' Reused for both local queries (sales and payments), so it keeps the local connection set
    ''' once before the sales read.
    ''' </summary>
    Private _oComando As New GenericCommand
    Private _oAdo As New GenericSql

    Private Sub FormImp001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            GeraRel()
            WindowState = FormWindowState.Maximized
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormImp001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub GeraRel()
        Dim iRet As Boolean

        Dim sInicio As New String(String.Empty)
        Dim sFinal As New String(String.Empty)
        Dim sTitulo As New String(String.Empty)

        Dim dtData As New Auxiliares.Data
        Dim dtVendas As New DataTable
        Dim dtVendaEscri As New DataTable
        Dim dtPagamento As New DataTable

        Dim rds As New ReportDataSource
        ' Declared with upper bound 0, giving exactly one slot, which holds the Titulo parameter.
        Dim rpa(0) As ReportParameter

        Dim bBase As Boolean

        Dim fDat002 As New Almevik.FormDat002

        ' oCon receives the local connection and oConR the remote one, each through
        ' VerDadosInicial.
        Dim oCon As New Object
        Dim oConR As New Object

        ' A separate command for the remote query, so _oComando stays bound to the local
        ' connection.
        Dim oComando As New GenericCommand
        Dim dRow() As DataRow = Nothing

        Dim clsServer As New Server

        Dim frm As New FrmShowAlert

        Try
            iRet = False

            ' The explicit Refresh calls repaint the alert while the UI thread stays busy with the
            ' work that follows.
            frm.lblMSG.Text = "Verificando Conexão"
            frm.Show(Me)
            frm.lblMSG.Refresh()
            frm.Refresh()

            ClassFuncao.PegaDados(_strDados, _sWeb, bBase)
            ' When bBase is True the method leaves without a message, but Finally still closes the
            ' alert.
            If bBase Then Exit Sub ' Base não Encontrada

            'Abrindo Conexão Com a Base de Dados
            iRet = VerDadosInicial(Me, clsServer, oCon, True, False, sCodLoja, True, False, False, TipoConexao.Local, False)
            If Not iRet Then
                ' Mensagem de Erro Já Dada no VerDadosInicial
                MessageBox.Show(Me, "Não Foi Possivel Conectar Na Base Loja !", "Atenção",
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            clsServer = Nothing

            iRet = VerDadosInicial(Me, clsServer, oConR, True, False, sCodLoja, True, False, False, TipoConexao.Remoto, False)
            If Not iRet Then
                ' Mensagem de Erro Já Dada no VerDadosInicial
                MessageBox.Show(Me, "Não Foi Possivel Conectar Na Base Remota !", "Atenção",
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Exit Sub
            End If

            If iRet Then
                ' Both dialog fields start at the billing date, so accepting them unchanged covers
                ' that single day.
                fDat002.InicioMaskedTextBox.Text = dtData.DToC(CDate(drEmpresa.Item("DTA_FATURAMENTO")))
                fDat002.FinalMaskedTextBox.Text = dtData.DToC(CDate(drEmpresa.Item("DTA_FATURAMENTO")))

                fDat002.ShowDialog(Me)
                ' When _bF9 is False, the dialog's dates are used. When it is True, the billing
                ' date is used for both ends. Times 00:00:00 and 23:59:59 make the range cover
                ' whole days; for one day, start and end share a date and differ only in time.
                If Not fDat002._bF9 Then
                    sInicio = CStr(fDat002.sDtInicio & " 00:00:00")
                    sFinal = CStr(fDat002.sDtFinal & " 23:59:59")

                Else
                    sInicio = CStr(dtData.DToS(CDate(drEmpresa.Item("DTA_FATURAMENTO")))) & " 00:00:00"
                    sFinal = CStr(dtData.DToS(CDate(drEmpresa.Item("DTA_FATURAMENTO")))) & " 23:59:59"

                End If

                frm.lblMSG.Text = "Verificando Vendas"
                frm.lblMSG.Refresh()
                frm.Refresh()

                With _oComando
                    .Connection = oCon
                    .CommandText = ClassCommand.Venda(sInicio, sFinal, sCodLoja)
                End With

                ' The report is built only if the read succeeds and returns rows; otherwise a
                ' message is shown and the form closes.
                If _oAdo.GenericReadSql(dtVendas, _oComando, "Venda", Nothing, True) AndAlso dtVendas.Rows.Count > 0 Then

                    With _oComando
                        .CommandText = ClassCommand.Pagamento(sInicio, sFinal, sCodLoja)
                    End With

                    ' The result is not checked; if the table comes back empty, the payment lookup
                    ' below is skipped.
                    _oAdo.GenericReadSql(dtPagamento, _oComando, "Venda", Nothing, True)

                    'Troquei de conexao para saber qual os Cupoms NÃO Fiscal
                    'e para Não Dar Cupom são dados no ESCRITORIO
                    With oComando
                        .Connection = oConR
                        .CommandText = ClassCommand.Venda(sInicio, sFinal, sCodLoja)
                    End With

                    'Se nenhuma linha foi adicionada do escritorio não Dar Cupom
                    'Dar todos os cupons
                    _oAdo.GenericReadSql(dtVendaEscri, oComando, "Venda", Nothing, True)

                    '01/06/2019 Incluido 
                    'Devemos Varrer os Cupoms para pegar o Tipo de Venda
                    For Each drV As DataRow In dtVendas.Rows

                        frm.lblMSG.Text = "Verificando Escritorio"
                        frm.lblMSG.Refresh()
                        frm.Refresh()

                        If dtVendaEscri.Rows.Count > 0 Then
                            ' A remote row counts as a match only when sale number, sale date-time
                            ' and store all agree; any one match is enough.
                            dRow = dtVendaEscri.Select("NRO_VENDA = '" & drV.Item("NRO_VENDA") & "'" &
                                                " AND DTA_HRA_VENDA = '" & drV.Item("DTA_HRA_VENDA") &
                                                "' AND COD_LOJA = '" & drV.Item("COD_LOJA") & "'")

                            If dRow.Length > 0 Then drV.Item("FLG_SITUACAO") = "SIM"
                        End If

                        If dtPagamento.Rows.Count > 0 Then
                            ' Payments link to a sale when NRO_PAGAMENTO equals NRO_VENDA and the
                            ' movement time equals the sale time.
                            dRow = dtPagamento.Select("NRO_PAGAMENTO = '" & drV.Item("NRO_VENDA") & "'" &
                                                " AND DTA_HRA_MOVIMENTACAO = '" & drV.Item("DTA_HRA_VENDA") &
                                                "' AND COD_LOJA = '" & drV.Item("COD_LOJA") & "'")

                            If dRow.Length > 0 Then
                                For I As Integer = 0 To dRow.Length - 1

                                    ' The separator goes in only after an existing value. If a
                                    ' sale starts with an empty PAGAMENTO and has payments with
                                    ' codes 1 and 3, it ends as "1/3".
                                    If drV.Item("PAGAMENTO").ToString() <> String.Empty Then
                                        drV.Item("PAGAMENTO") &= "/"
                                    End If

                                    drV.Item("PAGAMENTO") &= dRow(I).Item("COD_TIPO_PAGAMENTO")
                                Next
                            End If
                        End If

                    Next drV

                    sTitulo = "Relatório de Vendas " & dtData.SToC(sInicio) & " até " & dtData.SToC(sFinal)

                    rpa(0) = New ReportParameter("Titulo", sTitulo)

                    ' The binding source gets dtVendas further down. The ReportDataSource name
                    ' must match the dataset name in the report definition.
                    rds.Value = VendasBindingSource

                    VendasReportViewer.LocalReport.ReportEmbeddedResource = "VALNEVIK.Comparativo.rdlc"

                    rds.Name = "DataSet1"

                    VendasBindingSource.DataSource = dtVendas

                    VendasReportViewer.LocalReport.DataSources.Add(rds)

                    VendasReportViewer.LocalReport.SetParameters(rpa)

                    ' The alert is closed before rendering; Finally calls FechaShow again on every
                    ' path.
                    FechaShow(frm)

                    VendasReportViewer.RefreshReport()

                Else
                    MessageBox.Show(Me, "Não Existe Movimentação do Dia " & dtData.DToC(CDate(drEmpresa.Item("dta_faturamento"))) & ".",
                                    "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Me.Close()

                End If

            End If


        Catch ex As Exception
            ' Any failure, including from the data reads or report setup, is shown here instead of
            ' propagating to Load.
            MessageBox.Show(Me, ex.Message, "Erro GeraRel", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShow(frm)
        End Try
    End Sub

End Class
