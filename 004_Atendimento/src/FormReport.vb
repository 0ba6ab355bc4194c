' Builds and shows one of two ReportViewer reports when the form loads, chosen by _sTipo. For
' "TICKET" it reads the sale payments and cash movements of the store's billing date from the
' local database. It merges them into one table shaped by Desenhar, tags each sale with its
' sellers, sorts the rows, totals the signed values and adds a change row before binding the
' analytical report. For any other type it binds the caller-filled _dtReport to an estimate
' layout, listing installment due dates built from _dtCrediario. Callers must set the public
' fields before showing the form, because Load reads them once.
Imports System.IO
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports Microsoft.Reporting.WinForms
Imports Auxiliares
Imports Almevik
Imports Conexao

Public Class FormReport

    ''' <summary>
    ''' Payment means numbered 1 to 12; the ticket path compares the numeric payment code with 1 and
    ''' 5, which are Dinheiro and Outros here.
    ''' </summary>
    Public Enum MeioPagamento
        Dinheiro = 1
        Cheque = 2
        Cartao = 3
        Prazo = 4
        Outros = 5
        TEF = 6
        Cheque_Consulta = 7
        Normal = 8
        Conta_Corrente = 9
        Convenio = 10
        Crediario = 11
        PIX = 12
    End Enum

    ''' <summary>
    ''' Register filter for the ticket queries, also shown through the sCaixa report parameter.
    ''' </summary>
    Public _sCaixa As String = New String(String.Empty)
    ''' <summary>
    ''' Empty means all payment means (shown as "Todas"); otherwise it selects the TB_MEIOS_PAGTO
    ''' row whose COD_WEB and description feed the ticket queries and header.
    ''' </summary>
    Public _sMeioPgt As String = New String(String.Empty)
    ''' <summary>
    ''' Compared upper-cased: "TICKET" runs the cash movement report, while "ORÇAMENTO",
    ''' "ORÇAMENTO_1", "ORÇAMENTO_2" or any other value picks an estimate layout.
    ''' </summary>
    Public _sTipo As String = New String(String.Empty)
    ''' <summary>
    ''' Read as input by the ticket path and then overwritten with the computed change before the
    ''' TOT TROCO row is added.
    ''' </summary>
    Public _dTroco As Decimal

    ''' <summary>
    ''' Estimate rows bound as DataSet1; outside the ticket path it needs at least one row, since
    ''' row 0 supplies the estimate number and date.
    ''' </summary>
    Public _dtReport As New DataTable
    ''' <summary>
    ''' Only the first row is read; its NRO_PARCELA, NRO_INICIAL and QTD_PERIODO drive the list of
    ''' due dates.
    ''' </summary>
    Public _dtCrediario As New DataTable
    Public _bIMprime As Boolean
    Public _bTecnico As Boolean
    ''' <summary>
    ''' Copy count handed to the viewer's printer settings for estimate reports.
    ''' </summary>
    Public _iVias As Integer

    ''' <summary>
    ''' Adds the nine analytical columns in the order that every positional Rows.Add in Load relies
    ''' on, and names the table after the report data set. Columns added by name only are String, so
    ''' amounts and dates are kept as formatted text. On failure the ByRef argument is replaced by
    ''' an empty table, so the caller's variable ends up with no columns.
    ''' </summary>
    Private Sub Desenhar(ByRef dtAux As DataTable)
        Try
            With dtAux.Columns
                .Add("DSC_TIPO")
                .Add("COD_CLIENTE")
                .Add("DSC_CLIENTE")
                .Add("FLG_OPERACAO")
                .Add("NRO_VENDA")
                .Add("DSC_MOVIMENTACAO")
                .Add("VLR_MOVIMENTACAO")
                .Add("DTA_MOVIMENTACAO")
                .Add("COD_VENDEDOR")
            End With

            dtAux.TableName = "AnaliticoDataSet"
        Catch ex As Exception
            dtAux = New DataTable
        End Try
    End Sub

    Private Sub FormReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim dtMeioPGT As New DataTable
        Dim dtMovVenda As New DataTable
        Dim dtGeralAux As New DataTable
        Dim dtGeral As New DataTable
        Dim dtVendedor As New DataTable
        Dim drAux() As DataRow
        Dim drVen() As DataRow
        Dim obData As New Auxiliares.Data
        ' Seven slots, indexes 0 to 6, one for each parameter set in either path.
        Dim rptParam(6) As ReportParameter
        Dim sDscMoeda As String = New String(String.Empty)
        Dim sOperacao As String = New String(String.Empty)
        Dim sDocumento As String = New String(String.Empty)
        Dim sTipo As String = New String(String.Empty)
        Dim sMeioPgt As String = New String(String.Empty)
        Dim sEmpresa As String = New String(String.Empty)
        Dim sImg As String = New String(String.Empty)
        Dim sVendedor As String = New String(String.Empty)
        Dim sPrazo As String = New String(String.Empty)
        Dim rdAnalitico As ReportDataSource = New ReportDataSource
        Dim dTotMovCaixa As Decimal = 0
        Dim dtVencimento As Date
        ' Nothing yields 0; every merged row increments it, canceled ones included.
        Dim iNroMov As Integer = Nothing
        Dim FrmAux As FrmShowAlert = New FrmShowAlert
        Dim cmdLocal As GenericCommand = New GenericCommand
        Dim GENERICO As ADOSeven.GenericSql = New ADOSeven.GenericSql
        Dim pg As New PageSettings
        Dim pd As New PrintDocument


        Try

            WindowState = FormWindowState.Maximized
            StartPosition = FormStartPosition.CenterScreen

            If _sTipo.ToUpper = "TICKET" Then

                If ConectarLocal(cmdLocal) Then
                    FrmAux.lblMSG.Text = "Aguarde..."
                    FrmAux.Show(Me)
                    FrmAux.lblMSG.Refresh()
                    FrmAux.Refresh()

                    cmdLocal.CommandText = ComandoClass.MeioPgt(_sMeioPgt)
                    ' With no payment means row the load stops here; the Finally block still
                    ' closes the wait dialog, and the viewer is left empty.
                    If Not GENERICO.GenericReadSql(dtMeioPGT, cmdLocal, "TB_MEIOS_PAGTO") OrElse dtMeioPGT.Rows.Count = 0 Then
                        Exit Sub
                    End If

                    ' When all means are requested, sMeioPgt stays empty for the sales query.
                    If _sMeioPgt <> String.Empty Then
                        sMeioPgt = dtMeioPGT.Rows(0)("COD_WEB").ToString.Trim
                        sDscMoeda = dtMeioPGT.Rows(0)("DSC_MEIO_PAGTO").ToString.Trim
                    Else
                        sDscMoeda = "Todas"
                    End If

                    Desenhar(dtGeralAux)

                    cmdLocal.CommandText = ComandoClass.MovimentacaoVenda(sMeioPgt, _sMeioPgt, sCodLoja, _sCaixa,
                                                                          obData.DToS(drEmpresa("DTA_FATURAMENTO")))

                    If GENERICO.GenericReadSql(dtMovVenda, cmdLocal, "TB_VENDAS") AndAlso dtMovVenda.Rows.Count > 0 Then

                        For i As Integer = 0 To dtMovVenda.Rows.Count - 1

                            With dtMovVenda.Rows(i)

                                ' Status C (canceled) and D (return) are marked negative; any
                                ' other status counts as a sale.
                                Select Case .Item("STS_PAGAMENTO")
                                    Case "C"
                                        sTipo = "CANCELADO"
                                        sOperacao = "-"
                                    Case "D"
                                        sTipo = "DEVOLUCAO"
                                        sOperacao = "-"
                                    Case Else
                                        sTipo = "VENDA"
                                        sOperacao = "+"
                                End Select

                                ' Document text is "bank code-bank name - number", the number
                                ' alone without a bank, or empty when neither is present.
                                If .Item("COD_BANCO").ToString.Trim <> String.Empty Then
                                    sDocumento = .Item("COD_BANCO").ToString.Trim & "-" & .Item("DSC_BANCO").ToString.Trim
                                    If .Item("NRO_DOCUMENTO").ToString.Trim <> String.Empty Then
                                        sDocumento &= " - " & .Item("NRO_DOCUMENTO").ToString.Trim
                                    End If
                                Else
                                    If .Item("NRO_DOCUMENTO").ToString.Trim <> String.Empty Then
                                        sDocumento = .Item("NRO_DOCUMENTO").ToString.Trim
                                    End If
                                End If

                                ' Values follow Desenhar's column order; COD_VENDEDOR is left
                                ' empty and filled by the seller step below.
                                dtGeralAux.Rows.Add(sTipo, .Item("COD_CLIENTE").ToString.Trim, .Item("RAZAO_SOCIAL").ToString.Trim,
                                                sOperacao, .Item("NRO_VENDA").ToString.Trim, sDocumento,
                                                objAUX.FormatDec(.Item("VLR_PAGAMENTO"), iCasasVlr, True), obData.DToCT(.Item("DTA_HRA_MOVIMENTACAO")))

                                ' Cleared so that the next row without a bank or number does not
                                ' inherit this row's document text.
                                sDocumento = String.Empty

                            End With

                        Next
                    End If

                    ' The first wait dialog is closed and replaced by a new one with a different
                    ' message.
                    FechaShow(FrmAux)

                    FrmAux = New FrmShowAlert
                    FrmAux.lblMSG.Text = "Montando Relatório..."
                    FrmAux.Show(Me)
                    FrmAux.lblMSG.Refresh()
                    FrmAux.Refresh()
                    'Vendedor

                    If dtGeralAux.Rows.Count > 0 Then

                        cmdLocal.CommandText = ComandoClass.Vendedor(_sMeioPgt, sCodLoja, obData.DToS(drEmpresa("DTA_FATURAMENTO")))
                        If GENERICO.GenericReadSql(dtVendedor, cmdLocal, "TB_CAIXA") AndAlso dtVendedor.Rows.Count > 0 Then

                            For i As Integer = 0 To dtGeralAux.Rows.Count - 1

                                ' Matches seller rows on sale number and on the date turned back
                                ' by CToST from the DToCT text stored in the row.
                                drVen = dtVendedor.Select("NRO_MOVIMENTACAO = '" & dtGeralAux.Rows(i).Item("NRO_VENDA") _
                                                            & "' AND DTA_MOVIMENTACAO = '" & obData.CToST(dtGeralAux.Rows(i).Item("DTA_MOVIMENTACAO")) & "'")

                                If drVen.Length > 0 Then
                                    sVendedor = String.Empty
                                    For n As Integer = 0 To drVen.Length - 1
                                        ' Wrapping with commas compares whole codes: codes 12, 7,
                                        ' 12 build "12,7," and the second 12 is skipped because
                                        ' ",12,7," contains ",12,"; a code 1 would not match
                                        ' ",12,".
                                        If ("," & sVendedor).IndexOf("," & drVen(n).Item("COD_VENDEDOR") & ",") < 0 Then
                                            sVendedor &= drVen(n).Item("COD_VENDEDOR") & ","
                                        End If
                                    Next
                                    ' Drops the trailing comma, giving "12,7"; drVen is non-empty
                                    ' here, so at least one code and comma were added.
                                    sVendedor = sVendedor.Substring(0, sVendedor.Length - 1)

                                    dtGeralAux.Rows(i).Item("COD_VENDEDOR") = sVendedor
                                End If

                            Next

                        End If

                    End If


                    cmdLocal.CommandText = ComandoClass.MovimentacaoCaixa(_sMeioPgt, _sCaixa, sCodLoja, obData.DToS(drEmpresa("DTA_FATURAMENTO")))
                    If GENERICO.GenericReadSql(dtGeral, cmdLocal, "TB_CAIXA") AndAlso dtGeral.Rows.Count > 0 Then

                        For i As Integer = 0 To dtGeral.Rows.Count - 1

                            With dtGeral.Rows(i)

                                ' E adds and S subtracts, both labeled SANGRIA; Q uses its own
                                ' upper-cased description and adds.
                                Select Case .Item("TIPO_MOVCAIXA")
                                    Case "E"
                                        sTipo = "SANGRIA"
                                        sOperacao = "+"
                                    Case "S"
                                        sTipo = "SANGRIA"
                                        sOperacao = "-"
                                    Case "Q"
                                        sTipo = .Item("DSC_MOVCAIXA").ToString.ToUpper
                                        sOperacao = "+"
                                End Select

                                ' The document is the chart-of-accounts code and name when
                                ' present, otherwise the title number for Q entries or the
                                ' movement description.
                                If .Item("COD_PLANO_CONTAS").ToString.Trim <> String.Empty Then
                                    sDocumento = .Item("COD_PLANO_CONTAS").ToString.Trim & "-" & .Item("DSC_PLANO_CONTAS").ToString.Trim
                                Else
                                    If .Item("TIPO_MOVCAIXA") = "Q" Then
                                        sDocumento = "TÍTULO: " & .Item("NRO_MOVCAIXA").ToString.Trim
                                    Else
                                        sDocumento = .Item("DSC_MOVCAIXA").ToString.Trim
                                    End If
                                End If

                                ' These cash rows are added after the seller step, so their
                                ' COD_VENDEDOR stays empty and their sale number is blank.
                                dtGeralAux.Rows.Add(sTipo, .Item("COD_CLIENTE").ToString.Trim, .Item("RAZAO_SOCIAL").ToString.Trim, sOperacao, String.Empty, sDocumento,
                                                        objAUX.FormatDec(.Item("VLR_MOVCAIXA"), iCasasVlr, True), obData.DToCT(.Item("DTA_HRA_MOVCAIXA").ToString.Trim))
                            End With

                        Next
                    End If

                    If dtGeralAux.Rows.Count > 0 Then

                        ' A fresh table with the same layout receives the rows in sorted order.
                        dtGeral = New DataTable
                        Desenhar(dtGeral)

                        ' The column is String, so the ascending sort follows the text written by
                        ' DToCT.
                        drAux = dtGeralAux.Select(String.Empty, "DTA_MOVIMENTACAO ASC")

                        For i As Integer = 0 To drAux.Length - 1
                            dtGeral.ImportRow(drAux(i))
                            ' Canceled rows are still imported and counted, but they are left out
                            ' of the total; returns and S withdrawals subtract.
                            If drAux(i).Item("DSC_TIPO") <> "CANCELADO" Then
                                If drAux(i).Item("FLG_OPERACAO") = "-" Then
                                    dTotMovCaixa -= drAux(i).Item("VLR_MOVIMENTACAO")
                                Else
                                    dTotMovCaixa += drAux(i).Item("VLR_MOVIMENTACAO")
                                End If
                            End If
                            iNroMov += 1
                        Next

                        ' A positive input is replaced by total minus input: for a total of 200
                        ' and an input of 50, the change becomes 150. Otherwise, for cash (1) or
                        ' other (5), a change below the total is raised to the total, e.g. 0
                        ' becomes 80 for a total of 80.
                        If _dTroco > 0 Then
                            _dTroco = dTotMovCaixa - _dTroco
                        Else
                            If _sMeioPgt <> String.Empty AndAlso (CDbl(_sMeioPgt) = 1 OrElse CDbl(_sMeioPgt) = 5) Then
                                If _dTroco < dTotMovCaixa Then
                                    _dTroco = dTotMovCaixa
                                End If
                            End If
                        End If

                        ' The change is printed as its own negative row and taken off the total:
                        ' 200 - 150 leaves 50, and 80 - 80 leaves 0.
                        If _dTroco > 0 Then
                            dtGeral.Rows.Add("TOT TROCO", String.Empty, String.Empty, "-", String.Empty, String.Empty, objAUX.FormatDec(_dTroco, iCasasVlr, True), obData.DToC(drEmpresa("DTA_FATURAMENTO")))
                            dTotMovCaixa -= _dTroco
                        End If

                        FechaShow(FrmAux)

                        ' Parameter names must match those declared in the embedded
                        ' AnaliticoReport definition.
                        rptParam(0) = New ReportParameter("sDscLoja", drEmpresa("DSC_FANTASIA").ToString)
                        rptParam(1) = New ReportParameter("sDataGer", obData.DToCT(Date.Now))
                        rptParam(2) = New ReportParameter("sDataPos", obData.DToC(drEmpresa("DTA_FATURAMENTO")))
                        rptParam(3) = New ReportParameter("sDscMoeda", sDscMoeda)
                        rptParam(4) = New ReportParameter("sCaixa", _sCaixa)
                        rptParam(5) = New ReportParameter("sNumMov", CStr(iNroMov))
                        rptParam(6) = New ReportParameter("sVlrTotal", objAUX.FormatDec(dTotMovCaixa, iCasasVlr, True))

                        With Me.AnaliticoReportViewer.LocalReport
                            .DataSources.Clear()
                            ' The data source name AnaliticoDataSet must match the data set named
                            ' in this report.
                            .ReportEmbeddedResource = "Atendimento.AnaliticoReport.rdlc"
                            Me.AnaliticoBindingSource.DataSource = dtGeral
                            rdAnalitico.Name = "AnaliticoDataSet"
                            rdAnalitico.Value = Me.AnaliticoBindingSource
                            .SetParameters(rptParam)
                            .DataSources.Add(rdAnalitico)
                        End With

                        Me.AnaliticoReportViewer.RefreshReport()

                    Else
                        ' No sales or cash rows were found, so the form closes after the notice.
                        FechaShow(FrmAux)
                        MessageBox.Show(Me, "Não Há Movimentação .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.Close()
                    End If
                Else
                    MessageBox.Show(Me, "Não Foi Possível Conectar em Base Local .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Me.Close()
                End If

            Else

                ' The logo path is built from the current directory; EnableExternalImages below
                ' lets the report load a file image by path.
                sImg = CurDir() & "\LogoLoja.jpg"

                Array.Resize(rptParam, 7)
                rptParam(0) = New ReportParameter("NroOrcamento", _dtReport.Rows(0).Item("NRO_ORCAMENTO").ToString)
                rptParam(1) = New ReportParameter("DtaOrcamento", obData.DToCT(_dtReport.Rows(0).Item("DTA_ORCAMENTO")))

                If _dtCrediario.Rows.Count > 0 Then
                    ' One due date per installment: with 3 installments, NRO_INICIAL 30 and
                    ' QTD_PERIODO 30, the dates are the billing date plus 30, 60 and 90 days.
                    For i As Integer = 0 To _dtCrediario.Rows(0).Item("NRO_PARCELA") - 1
                        If sPrazo <> String.Empty Then
                            sPrazo += ", "
                        End If

                        ' Each iteration starts again from the billing date, so the offsets do not
                        ' accumulate across iterations.
                        dtVencimento = drEmpresa("DTA_FATURAMENTO")

                        dtVencimento = dtVencimento.AddDays(_dtCrediario.Rows(0).Item("NRO_INICIAL"))

                        If i > 0 Then
                            ' For i = 2 this adds 60 on top of the initial 30, giving 90.
                            dtVencimento = dtVencimento.AddDays(_dtCrediario.Rows(0).Item("QTD_PERIODO") * i)
                        End If

                        sPrazo += obData.DToC(dtVencimento)
                    Next
                    rptParam(2) = New ReportParameter("PrazoPagto", sPrazo)
                Else
                    rptParam(2) = New ReportParameter("PrazoPagto", String.Empty)
                End If

                rptParam(3) = New ReportParameter("iCasasVlr", iCasasVlr)
                rptParam(4) = New ReportParameter("iCasasQtd", iCasasQtd)
                rptParam(5) = New ReportParameter("bTecnico", _bTecnico)
                rptParam(6) = New ReportParameter("sImg", sImg)

                With Me.AnaliticoReportViewer.LocalReport

                    .DataSources.Clear()
                    .EnableExternalImages = True

                    ' "ORÇAMENTO_2" loads ReportOrcamento3, and any unlisted type falls back to
                    ' ReportOrcamento4.
                    If _sTipo.ToUpper = "ORÇAMENTO" Then
                        .ReportEmbeddedResource = "Atendimento.ReportOrcamento.rdlc"
                    ElseIf _sTipo.ToUpper = "ORÇAMENTO_1" Then
                        .ReportEmbeddedResource = "Atendimento.ReportOrcamento1.rdlc"
                    ElseIf _sTipo.ToUpper = "ORÇAMENTO_2" Then
                        .ReportEmbeddedResource = "Atendimento.ReportOrcamento3.rdlc"
                    Else
                        .ReportEmbeddedResource = "Atendimento.ReportOrcamento4.rdlc"
                    End If

                    Me.AnaliticoBindingSource.DataSource = _dtReport
                    rdAnalitico.Name = "DataSet1"
                    rdAnalitico.Value = Me.AnaliticoBindingSource
                    .SetParameters(rptParam)
                    .DataSources.Add(rdAnalitico)
                End With

                ' The copy count applies when printing from the viewer; a zero or unset _iVias is
                ' passed through as is.
                Me.AnaliticoReportViewer.PrinterSettings.Copies = _iVias
                Me.AnaliticoReportViewer.RefreshReport()

            End If

        Catch ex As Exception
            ' Any error is shown in a message box; the Finally block closes the wait dialog on
            ' every exit path, including the early Exit Sub.
            MessageBox.Show(Me, ex.Message, "Erro FormReport_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShow(FrmAux)
        End Try

    End Sub

    ''' <summary>
    ''' Streams holds one rendered page image per stream, and StreamAtual indexes the next page to
    ''' draw; nothing here resets it between print runs.
    ''' </summary>
    Dim Streams As New List(Of Stream)
    Dim StreamAtual As Integer

    Private Sub Pd_PrintPage(sender As Object, e As PrintPageEventArgs)

        ' StreamAtual must be below Streams.Count, or indexing throws before the Try block is
        ' reached.
        Dim srmStream As Stream = Streams(StreamAtual)

        Try

            ' Rewinds the stream because rendering or an earlier read may have left its position
            ' at the end.
            srmStream.Seek(0, SeekOrigin.Begin)
            Using MetaFiles As New Metafile(srmStream)
                ' The metafile is stretched to the full page bounds, ignoring margins.
                e.Graphics.DrawImage(MetaFiles, e.PageBounds)
            End Using
            StreamAtual += 1
            ' Requests another page until every stream has been drawn; with 3 streams the third
            ' call sets it to False.
            e.HasMorePages = StreamAtual < Streams.Count
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Pd_PrintPage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


End Class
