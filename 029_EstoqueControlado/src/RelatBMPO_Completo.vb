' Builds a report form that, on load, lists per-product opening stock, entries, outputs and losses
' for a period and shows them in a report viewer. Load calls Periodo first to fill the period
' fields from strBMPO, then AlimentaDataTable, which runs one multi-table query and sums the
' movement tables for each product, then PsqLoja for the store header. strBMPO, _bEstoque and
' _sTecnica are public and are read during Load, so they must be set before the form loads. Each
' query method replaces the shared _oComando with a new command on the generic connection.
#Region "Imports..."

Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.ADOSeven.GenericSql
Imports Auxiliares
Imports Almevik
Imports Microsoft.VisualBasic

#End Region

Public Class RelatBMPO_Completo
    Private _oShowAlert As FrmShowAlert
    ''' <summary>
    ''' Store code is copied from ProPublicas.sCodLoja when the form is constructed, so a later
    ''' change there does not reach this form.
    ''' </summary>
    Private _sLoja As String = ProPublicas.sCodLoja
    Private _oAdo As New GenericSql
    Private _oComando As New GenericCommand
    Public strBMPO As EstruturaControlados.Relatorios

    ''' <summary>
    ''' _sPeriodoI and _sPeriodoF hold day/month/year text built by Periodo; _sPeriodo keeps only
    ''' the period letter, which is what the report receives as pPeriodo.
    ''' </summary>
    Private _sPeriodoF As New String(String.Empty)
    Private _sPeriodoI As New String(String.Empty)
    Private _sPeriodo As New String(String.Empty)

    ''' <summary>
    ''' Passed to the report as the sTecnico parameter.
    ''' </summary>
    Public _sTecnica As New String(String.Empty)
    ''' <summary>
    ''' Passed to the query builder as bEstoque when Load calls AlimentaDataTable.
    ''' </summary>
    Public _bEstoque As Boolean = New Boolean
    Private _oData As New Data

    ''' <summary>
    ''' Returns a table shaped by DesenhaDatatable with one row per row of result table 0, or an
    ''' empty table with no columns when the read fails or returns no tables.
    ''' </summary>
    Protected Function AlimentaDataTable(ByVal bEstoque As Boolean) As DataTable
        Dim dtMovimentacao As DataTable
        Try
            Dim dsMovimentacao As New DataSet
            dtMovimentacao = New DataTable
            Dim dtRetorno As New DataTable
            Dim sDtInicio As String
            Dim sDtFim As String
            Dim _oFormDat002 As New FormDat002
            Dim _bInv As Boolean = False

            _oComando = New GenericCommand
            _oComando.Connection = GenericCommand.GenericConnection

            ' sINV starts as "N"; when it comes back as "S" in any case, a date dialog is shown
            ' and its dates replace the period dates unless the dialog ends with _bF9 set.
            Dim sINV As String = "N"
            Publicas.objINI.VarIni("BMPO", "DATA", sINV, CurDir() & "\ONLINE.INI", "RW")
            If sINV.ToUpper() = "S" Then
                _oFormDat002.ShowDialog(Me)
                If _oFormDat002._bF9 Then
                    sDtInicio = _oData.CToS(_sPeriodoI)
                    sDtFim = _oData.CToS(_sPeriodoF)
                Else
                    sDtInicio = _oFormDat002.sDtInicio
                    sDtFim = _oFormDat002.sDtFinal
                End If
            Else
                sDtInicio = _oData.CToS(_sPeriodoI)
                sDtFim = _oData.CToS(_sPeriodoF)
            End If

            ' The result set is used as table 0 for the product list, table 1 for inventory
            ' opening stock, and tables 2 to 4 for acquisitions, outputs and losses, all matched
            ' by COD_PRODUTO.
            _oComando.CommandText = ClassComandos.RelatBMPOCompleto(_sLoja, sDtInicio, sDtFim, bEstoque)
            Dim dQtdInicial As Decimal
            Dim dAquis As Decimal
            Dim dSaidas As Decimal
            Dim dPerdas As Decimal
            Dim sCd_Produto As String

            If _oAdo.GenericReadSql(dsMovimentacao, _oComando, "Movimentacao") Then
                If dsMovimentacao.Tables.Count > 0 Then
                    dtRetorno = DesenhaDatatable()

                    For iMov As Integer = 0 To dsMovimentacao.Tables(0).Rows.Count - 1
                        Dim row As DataRow = dsMovimentacao.Tables(0).Rows(iMov)
                        ' Totals and the inventory flag are reset for each product so nothing
                        ' carries over from the previous row.
                        dAquis = 0
                        dQtdInicial = 0
                        dSaidas = 0
                        dPerdas = 0
                        _bInv = False

                        sCd_Produto = row.Item("COD_PRODUTO").ToString()

                        Dim findrow As DataRow() = Nothing
                        findrow = dsMovimentacao.Tables(1).Select("COD_PRODUTO='" & sCd_Produto & "'")

                        If findrow IsNot Nothing AndAlso findrow.Length > 0 Then
                            _bInv = True
                        End If

                        ' Opening stock comes from the first matching row of table 1 if one
                        ' exists. Otherwise it is QTD_ESTOQUE_INICIAL_INV, or QTD_ESTOQUE_INICIAL
                        ' when that is null; with no stock figure at all it stays 0. Only one row of
                        ' table 1 is used, unlike tables 2 to 4.
                        If _bInv Then
                            If Not findrow(0).Item("QTD_ESTOQUE_INICIAL") Is System.DBNull.Value Then dQtdInicial = findrow(0).Item("QTD_ESTOQUE_INICIAL")
                        Else
                            If Not row.Item("QTD_ESTOQUE_INICIAL_INV") Is System.DBNull.Value Then
                                dQtdInicial = row.Item("QTD_ESTOQUE_INICIAL_INV")
                            ElseIf Not row.Item("QTD_ESTOQUE_INICIAL") Is System.DBNull.Value Then
                                dQtdInicial = row.Item("QTD_ESTOQUE_INICIAL")
                            End If
                        End If

                        ' Every matching row is summed. For example, two acquisition rows of 10
                        ' and 5 give dAquis 15, and a product with no rows in a table keeps 0 for
                        ' that total.
                        findrow = dsMovimentacao.Tables(2).Select("COD_PRODUTO='" & sCd_Produto & "'")
                        If findrow IsNot Nothing AndAlso findrow.Length > 0 Then
                            For icount As Integer = 0 To findrow.Length - 1
                                dAquis += findrow(icount).Item("AQUISICAO")
                            Next
                        End If

                        findrow = dsMovimentacao.Tables(3).Select("COD_PRODUTO='" & sCd_Produto & "'")
                        If findrow IsNot Nothing AndAlso findrow.Length > 0 Then
                            For icount As Integer = 0 To findrow.Length - 1
                                dSaidas += findrow(icount).Item("SAIDA")
                            Next
                        End If

                        findrow = dsMovimentacao.Tables(4).Select("COD_PRODUTO='" & sCd_Produto & "'")
                        If findrow IsNot Nothing AndAlso findrow.Length > 0 Then
                            For icount As Integer = 0 To findrow.Length - 1
                                dPerdas += findrow(icount).Item("PERDA")
                            Next
                        End If

                        ' Values go in the column order set by DesenhaDatatable, so
                        ' DSC_APRESENTACAO fills the DSC_CONCENTRACAO column. Each FormatDec
                        ' result is text that the Decimal column has to accept as a number.
                        dtRetorno.Rows.Add(row.Item("COD_DCB").ToString(),
                                           row.Item("DSC_SUBSTANCIA").ToString(),
                                           row.Item("DSC_PRODUTO").ToString(),
                                           row.Item("DSC_APRESENTACAO").ToString(),
                                           Publicas.objAUX.FormatDec(CType(dQtdInicial, String), 0),
                                           Publicas.objAUX.FormatDec(CType(dAquis, String), 0),
                                           Publicas.objAUX.FormatDec(CType(dSaidas, String), 0),
                                           Publicas.objAUX.FormatDec(CType(dPerdas, String), 0),
                                           row.Item("DSC_TECNICO").ToString())
                    Next
                End If
            End If

            dtMovimentacao = dtRetorno

        Catch ex As Exception
            ' Errors are rethrown with the method name in front, so the message box in Load shows
            ' which step failed.
            Throw New Exception("AlimentaDataTable -" & vbNewLine & ex.Message)
        End Try

        Return dtMovimentacao
    End Function

    ''' <summary>
    ''' Creates the empty nine-column shape of the report data. The four quantity columns are
    ''' Decimal and the rest keep the default String type; the column order must match the Rows.Add
    ''' call in AlimentaDataTable.
    ''' </summary>
    Protected Function DesenhaDatatable() As DataTable
        Dim dtRetorno As DataTable

        Try
            dtRetorno = New DataTable
            With dtRetorno
                .Columns.Add("COD_DCB")
                .Columns.Add("DSC_SUBSTANCIA")
                .Columns.Add("DSC_PRODUTO")
                .Columns.Add("DSC_CONCENTRACAO")
                .Columns.Add("QTD_INICIAL", Type.GetType("System.Decimal"))
                .Columns.Add("QTD_ENTRADA", Type.GetType("System.Decimal"))
                .Columns.Add("QTD_SAIDA", Type.GetType("System.Decimal"))
                .Columns.Add("QTD_PERDA", Type.GetType("System.Decimal"))
                .Columns.Add("DSC_TECNICO")
            End With
        Catch ex As Exception
            Throw New Exception("DesenhaDatatable -" & vbNewLine & ex.Message)
        End Try

        Return dtRetorno
    End Function

    Private Sub RelatBMPO_Completo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dtLoja As DataTable
        ' Declares six elements, indexes 0 to 5, one for each report parameter set below.
        Dim _oReportParameters(5) As Microsoft.Reporting.WinForms.ReportParameter
        Dim _oReportDataSource As New Microsoft.Reporting.WinForms.ReportDataSource
        Dim bMostraGrid As Boolean = False

        Try
            _oShowAlert = New FrmShowAlert
            _oShowAlert.lblMSG.Text = "Gerando Relatório..."
            _oShowAlert.Show()
            _oShowAlert.lblMSG.Refresh()
            _oShowAlert.Refresh()

            ' Periodo must run before AlimentaDataTable, which reads the period fields it fills.
            Periodo()

            Dim dtDados As DataTable = AlimentaDataTable(_bEstoque)
            dtLoja = PsqLoja()
            ' When no store row is found, nothing is shown and no message appears. The progress
            ' notice is closed before the report is shown, and on every other path when Load ends.
            If dtLoja.Rows.Count <= 0 Then
                bMostraGrid = False
            Else
                If dtDados.Rows.Count <= 0 Then
                    bMostraGrid = False
                    MessageBox.Show("Não Há Dados Para Gerar Relatório !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' Exit Sub inside Try still runs the Finally block, which closes the progress
                    ' notice.
                    Exit Sub
                Else
                    bMostraGrid = True
                End If
            End If

            If bMostraGrid Then
                Me.rpvBMPOCplt.LocalReport.DataSources.Clear()

                _oShowAlert.BringToFront()
                ' Disposed, as Close does on .NET: Mono refuses the Close while this modal report is being shown.
                _oShowAlert.Dispose()

                Me.rpvBMPOCplt.Visible = True
                ' The data source name has to match the dataset name used in the report
                ' definition, or the report finds no data.
                _oReportDataSource.Name = "dsBMPO"
                _oReportDataSource.Value = dtDados

                Me.rpvBMPOCplt.Visible = True
                Me.rpvBMPOCplt.LocalReport.DataSources.Clear()
                Me.rpvBMPOCplt.LocalReport.DataSources.Add(_oReportDataSource)

                ' Only the first store row is used, and the parameter names must match those
                ' declared in the report.
                With dtLoja.Rows(0)
                    _oReportParameters(0) = New Microsoft.Reporting.WinForms.ReportParameter("pEmpresa", .Item("DSC_RAZAO_SOCIAL").ToString, False)
                    _oReportParameters(1) = New Microsoft.Reporting.WinForms.ReportParameter("pCNPJ", .Item("NRO_CNPJ").ToString, False)
                    _oReportParameters(2) = New Microsoft.Reporting.WinForms.ReportParameter("pLicenca", .Item("NRO_LICENCA").ToString, False)
                    _oReportParameters(3) = New Microsoft.Reporting.WinForms.ReportParameter("pAno", strBMPO.sAno, False)
                    _oReportParameters(4) = New Microsoft.Reporting.WinForms.ReportParameter("pPeriodo", _sPeriodo, False)
                    _oReportParameters(5) = New Microsoft.Reporting.WinForms.ReportParameter("sTecnico", _sTecnica, False)
                End With

                Me.rpvBMPOCplt.LocalReport.SetParameters(_oReportParameters)
                Me.rpvBMPOCplt.RefreshReport()
            End If
        Catch ex As Exception
            ' An error from any step is shown here with the step name prefixed by the method that
            ' failed, and no report is shown.
            MessageBox.Show(Me, ex.Message, "Erro RelatBMPO_Completo_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The IsDisposed check skips the notice when it was already disposed on the path that
            ' shows the report.
            If _oShowAlert IsNot Nothing AndAlso Not _oShowAlert.IsDisposed Then
                _oShowAlert.Close()
                _oShowAlert.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Maps the period letter to a date range within strBMPO.sAno: P, S, T and Q are the four
    ''' quarters in order, and A is the whole year. For example, "T" gives 01/07 to 30/09 of that
    ''' year. Any other letter leaves all three fields unchanged, so they stay empty on a fresh
    ''' form.
    ''' </summary>
    Protected Sub Periodo()
        Try
            Select Case strBMPO.sPeriodo
                Case "P"
                    _sPeriodoI = "01/01/" & strBMPO.sAno
                    _sPeriodoF = "31/03/" & strBMPO.sAno
                    _sPeriodo = "P"
                Case "S"
                    _sPeriodoI = "01/04/" & strBMPO.sAno
                    _sPeriodoF = "30/06/" & strBMPO.sAno
                    _sPeriodo = "S"
                Case "T"
                    _sPeriodoI = "01/07/" & strBMPO.sAno
                    _sPeriodoF = "30/09/" & strBMPO.sAno
                    _sPeriodo = "T"
                Case "Q"
                    _sPeriodoI = "01/10/" & strBMPO.sAno
                    _sPeriodoF = "31/12/" & strBMPO.sAno
                    _sPeriodo = "Q"
                Case "A"
                    _sPeriodoI = "01/01/" & strBMPO.sAno
                    _sPeriodoF = "31/12/" & strBMPO.sAno
                    _sPeriodo = "A"
            End Select
        Catch ex As Exception
            Throw New Exception("Periodo -" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the store row table, or a new empty table with no columns when the read fails or
    ''' finds no row; Load treats either case as nothing to show.
    ''' </summary>
    Private Function PsqLoja() As DataTable
        Dim dtRetorno As DataTable
        Try
            Dim dtLoja As New DataTable
            dtRetorno = New DataTable

            _oComando = New GenericCommand
            _oComando.Connection = GenericCommand.GenericConnection
            _oComando.CommandText = ClassComandos.PsqLoja(_sLoja)

            ' The False argument is passed through as given to the generic read.
            If _oAdo.GenericReadSql(dtLoja, _oComando, False) Then
                If dtLoja.Rows.Count > 0 Then
                    dtRetorno = dtLoja
                End If
            End If

        Catch ex As Exception
            Throw New Exception("PsqLoja -" & vbNewLine & ex.Message)
        End Try
        Return dtRetorno
    End Function

End Class
