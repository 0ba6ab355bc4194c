' Shows one customer's (and dependent's) product purchases in a read-only grid. On load, Desenhar
' builds the grid columns and then Carregar fills them, so the column names created in Desenhar
' must match the ones Carregar writes to. Carregar fills oProdTable through GetProdCliente, copies
' it row by row into the grid, and derives a discount total and percentage for each row. A
' progress alert stays open while rows load and is always closed afterwards.
Imports Auxiliares.Publicas
Imports TorneRia
Imports System.Windows.Forms.DataGridView
Public Class produtosForm
    Dim oProdTable As New DataTable
    ''' <summary>
    ''' Read by Carregar when the form loads, so the caller must set this and _sCodDependente before
    ''' showing the form.
    ''' </summary>
    Public _sCodCliente As String = String.Empty
    Public _sCodDependente As String = String.Empty
    Dim _oData As New Auxiliares.Data
    Dim _oFuncao As New SFuncoes
    Dim _oMsg As New Auxiliares.FrmShowAlert
    ''' <summary>
    ''' Any failure is rethrown with an "Erro Carregar" prefix, and the Load handler shows it in a
    ''' message box.
    ''' </summary>
    Private Sub Carregar()
        Try
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Selecionando Produtos"
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()
            Dim I As Integer
            Dim nQtde As Decimal = 0
            Dim nVlrUni As Decimal = 0
            Dim nVlrDesc As Decimal = 0
            Dim nPercDesc As Decimal = 0
            ' Clearing oProdTable first keeps rows from an earlier fill out of the grid.
            oProdTable.Clear()
            If TorneRia.Publicas.GetProdCliente(_sCodCliente, _sCodDependente, oProdTable) Then
                prodDataGridView.Rows.Add(oProdTable.Rows.Count)
                ' The Finally block calls CultureChange("V"), so this switch is undone even if a
                ' row fails.
                _oData.CultureChange("A")
                For I = 0 To oProdTable.Rows.Count - 1
                    _oMsg.lblMSG.Text = "Produto " & CStr(I + 1) : _oMsg.lblMSG.Refresh() : _oMsg.Refresh()
                    With prodDataGridView.Rows(I)
                        ' Each amount is read through GetValueDBNull with 0 as its fallback
                        ' argument.
                        nQtde = TorneRia.Publicas.GetValueDBNull(oProdTable.Rows(I)("QTD_PEDIDO"), 0)
                        nVlrUni = TorneRia.Publicas.GetValueDBNull(oProdTable.Rows(I)("VLR_ITEM"), 0)
                        ' The discount is the sum of four discount columns, e.g. 1.50 + 0.50 + 0 +
                        ' 0 = 2.00.
                        nVlrDesc = TorneRia.Publicas.GetValueDBNull(oProdTable.Rows(I)("VLR_DESC_CAIXA"), 0) + TorneRia.Publicas.GetValueDBNull(oProdTable.Rows(I)("VLR_DESC_1"), 0) + TorneRia.Publicas.GetValueDBNull(oProdTable.Rows(I)("VLR_DESC_2"), 0) + TorneRia.Publicas.GetValueDBNull(oProdTable.Rows(I)("VLR_DESC_3"), 0)
                        ' With a unit price of 20 and a discount of 2, the percentage is 2 × 100 /
                        ' 20 = 10.00.
                        If nVlrUni <> 0 Then
                            nPercDesc = Math.Round((nVlrDesc * 100) / nVlrUni, 2)
                        Else
                            ' With no unit price, one is rebuilt from the net value. Quantity 2,
                            ' net 18 and discount 1 give 18 / 2 + 1 = 10 and a percentage of
                            ' 10.00. This branch is skipped when quantity or net value is not
                            ' positive, so it never divides by zero.
                            If nQtde > 0 AndAlso oProdTable.Rows(I)("VLR_LIQUIDO") > 0 Then
                                nVlrUni = oProdTable.Rows(I)("VLR_LIQUIDO") / nQtde
                                nVlrUni = nVlrUni + nVlrDesc
                                nPercDesc = Math.Round((nVlrDesc * 100) / nVlrUni, 2)
                            End If
                        End If
                        .Cells("coluna1").Value = _oData.DToDT(oProdTable.Rows(I)("DTA_MOVIMENTACAO"))
                        .Cells("coluna2").Value = objSTR.PadR(oProdTable.Rows(I)("DSC_PRODUTO"), 30, " ")
                        ' Amounts are formatted to two decimals and left-padded to fixed widths of
                        ' 7, 9, 5, 6 and 9. Str leaves a leading space on non-negative numbers,
                        ' which Trim strips for the two discount columns.
                        .Cells("coluna3").Value = objSTR.PadL(objAUX.FormatDec(Str(nQtde), 2, True), 7, " ")
                        .Cells("coluna4").Value = objSTR.PadL(objAUX.FormatDec(Str(nVlrUni), 2, True), 9, " ")
                        .Cells("coluna6").Value = objSTR.PadL(objAUX.FormatDec(Str(nVlrDesc).Trim, 2, True), 5, " ")
                        .Cells("coluna7").Value = objSTR.PadL(objAUX.FormatDec(Str(nPercDesc).Trim, 2, True), 6, " ")
                        .Cells("coluna8").Value = objSTR.PadL(objAUX.FormatDec(oProdTable.Rows(I)("VLR_LIQUIDO"), 2, True), 9, " ")
                        ' Document number, seller code and item status are copied without
                        ' formatting.
                        .Cells("coluna9").Value = oProdTable.Rows(I)("NRO_MOVIMENTACAO")
                        .Cells("coluna10").Value = oProdTable.Rows(I)("COD_VENDEDOR")
                        .Cells("coluna11").Value = oProdTable.Rows(I)("STS_ITEM_MOVIMENTACAO")
                    End With
                Next
            End If
        Catch ex As Exception
            ' Keeps the original message after the prefix so the user still sees the underlying
            ' cause.
            Throw New Exception("Erro Carregar" & vbNewLine & ex.Message)
        Finally
            _oData.CultureChange("V")
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds every column from scratch on each call. The names coluna1 to coluna11 skip coluna5,
    ''' and Carregar uses the same names. Any exception here is swallowed, so the load goes on with
    ''' whatever columns were added.
    ''' </summary>
    Private Sub Desenhar()
        ' One bold 9-point Arial font is shared by every cell and header style.
        Dim renderFont As New Font("Arial", 9, FontStyle.Bold)
        Try
            Me.Text = "Compras"
            With Me.prodDataGridView
                .Columns.Clear()
                .Columns.Add("coluna1", "Data")
                .Columns("coluna1").Width = 85
                .Columns("coluna1").ValueType = Type.GetType("Date")
                .Columns("coluna1").DefaultCellStyle.Font = renderFont
                .Columns("coluna1").HeaderCell.Style.Font = renderFont
                .Columns.Add("coluna2", "Descrição")
                .Columns("coluna2").Width = 200
                .Columns("coluna2").DefaultCellStyle.Font = renderFont
                .Columns("coluna2").HeaderCell.Style.Font = renderFont
                .Columns.Add("coluna3", "Qtde")
                .Columns("coluna3").Width = 50
                .Columns("coluna3").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns("coluna3").DefaultCellStyle.Font = renderFont
                .Columns("coluna3").HeaderCell.Style.Font = renderFont
                .Columns.Add("coluna4", "Unitário")
                .Columns("coluna4").Width = 60
                .Columns("coluna4").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns("coluna4").DefaultCellStyle.Font = renderFont
                .Columns("coluna4").HeaderCell.Style.Font = renderFont
                .Columns.Add("coluna6", "Desc.")
                .Columns("coluna6").Width = 80
                .Columns("coluna6").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns("coluna6").DefaultCellStyle.Font = renderFont
                .Columns("coluna6").HeaderCell.Style.Font = renderFont
                .Columns.Add("coluna7", "Desc. %")
                .Columns("coluna7").Width = 80
                .Columns("coluna7").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns("coluna7").DefaultCellStyle.Font = renderFont
                .Columns("coluna7").HeaderCell.Style.Font = renderFont
                .Columns.Add("coluna8", "Liquido")
                .Columns("coluna8").Width = 80
                .Columns("coluna8").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns("coluna8").DefaultCellStyle.Font = renderFont
                .Columns("coluna8").HeaderCell.Style.Font = renderFont
                .Columns.Add("coluna9", "Número")
                .Columns("coluna9").Width = 65
                .Columns("coluna9").DefaultCellStyle.Font = renderFont
                .Columns("coluna9").HeaderCell.Style.Font = renderFont
                .Columns.Add("coluna10", "Vend.")
                .Columns("coluna10").Width = 50
                .Columns("coluna10").DefaultCellStyle.Font = renderFont
                .Columns("coluna10").HeaderCell.Style.Font = renderFont
                .Columns.Add("coluna11", "S")
                .Columns("coluna11").Width = 17
                .Columns("coluna11").DefaultCellStyle.Font = renderFont
                .Columns("coluna11").HeaderCell.Style.Font = renderFont
            End With
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Desenhar has to run first because Carregar fills cells by column name.
    ''' </summary>
    Private Sub produtosForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Desenhar()
            Carregar()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro produtosForm_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The timer turns itself off and calls WinTop000 with the form's handle once. If that call
    ''' throws, the timer is turned back on so the call is retried on the next tick.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            Timer1.Enabled = False
            objAUX.WinTop000(Me.Handle)
        Catch ex As Exception
            Timer1.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Pressing Escape closes the form.
    ''' </summary>
    Private Sub produtosForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyData
            Case Keys.Escape
                Me.Close()
        End Select
    End Sub
End Class
