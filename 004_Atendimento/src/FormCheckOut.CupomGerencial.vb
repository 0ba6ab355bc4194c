' Builds and prints a non-fiscal "gerencial" report on the checkout's fiscal printer for a return,
' a delivery, a credit sale, a debt settlement, a TEF receipt or any other supplied text. The text
' is assembled as 40-column lines joined by "\", drawing on the product grid, the form's total and
' discount fields, and the shared client and title state in TorneRia. For returns and settlements,
' the code checks the printer and cancels an open fiscal coupon before printing. It then sends the
' requested number of copies, retrying on failure. In PAF mode, each copy that yields a COO is
' recorded through FuncoesClass.GravaCupom.
Imports System.Data.SqlClient
Imports System.Math
Imports Almevik
Imports Auxiliares
Imports Conexao.Util
Imports ImpressoraFiscal
Imports Microsoft.Reporting.WinForms


Partial Public Class FormCheckOut
    Inherits Form

#Region "Emitir Cupom Devolução"

    ''' <summary>
    ''' sTipo chooses the layout: "D", "E", "P", the value of sQuitacao, "T", or anything else.
    ''' strDCupom receives the printer counters filled in by FechaRelatorio. dPrazo is the amount on
    ''' credit, sStr is the ready-made text used by "T" and the fallback case, and iVias is the
    ''' number of copies. The function returns True when the last copy sent in the last attempt
    ''' succeeded, or when a "P" report has no copies configured.
    ''' </summary>
    Private Function CupomGerencialEcf(sTipo As String, ByRef strDCupom As Fiscal.DadosCupom, Optional dPrazo As Decimal = 0, Optional sStr As String = "", Optional iVias As Int32 = 0) As Boolean

        Dim sCupom As String = String.Empty
        Dim sCupom2 As String = String.Empty
        Dim sTextoCup As String = String.Empty
        Dim sTIPO_OPER As String = String.Empty
        Dim sCANCELADO As String = String.Empty
        Dim sAcoes As String = String.Empty

        Dim dDescontoVenda As Decimal = 0
        Dim dTotalCompraProds As Decimal = 0
        Dim dTotalPago As Decimal = 0
        Dim dTotalMercad As Decimal = 0
        Dim dPerDescontoVenda As Decimal = 0
        Dim dValorDevolvido As Decimal = 0
        Dim dTotalDevolvidoDesc As Decimal = 0
        Dim dQtdDevolvida As Decimal = 0
        Dim dVlrDescPrm As Decimal = 0
        Dim dPerFatura As Decimal = 0
        Dim dPerDescPrm As Decimal = 0
        Dim s_VLR_DESC_CUPOM As Decimal = 0
        Dim bCupUnitario As Boolean = False
        Dim bOK As Boolean = False
        Dim dtTemplateCliente As New DataTable
        Dim dtTitulos As New DataTable
        Dim drTitulos() As DataRow
        Dim dVarState As New Object
        Dim oServer As Conexao.Util.Server = Nothing
        Dim dTotal As Decimal = 0

        Try
            ' The alert is shown modeless so the printing below runs behind it. The Finally block
            ' closes it on every path, including errors.
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Imprimindo Cupom Gerencial..."
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()
            Select Case sTipo
                Case "D" 'Devolucao
                    sTIPO_OPER = "DEVOLUCAO"
                    bCupUnitario = True

                    ' "\" marks a line break; the same separator is passed to
                    ' Fiscal.EnviaTextoRelatorio. Widths are padded so that each line adds up to
                    ' 40 characters.
                    sCupom = objSTR.PadC("******** DEVOLUCAO ********", 40, " ") & "\"
                    sCupom = sCupom & objSTR.PadR(String.Empty, 40, "-") & "\"
                    sCupom = sCupom & objSTR.PadR("Codigo", 15, " ") & objSTR.PadR("Descricao", 25, " ") & "\"
                    sCupom = sCupom & objSTR.PadR("V.Unitário", 15, " ") & objSTR.PadR("Qtde", 9, " ") & objSTR.PadL("Valor", 16, " ") & "\"
                    sCupom = sCupom & objSTR.PadR(String.Empty, 40, "-") & "\"

                    ' The loop lists only items being returned. It skips rows whose column 14
                    ' quantity is empty or not positive, and rows marked "C" in column 7.
                    For I As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                        Dim dr As DataGridViewRow = ProdutoDataGridView.Rows(I)
                        If Convert.ToString(dr.Cells(14).Value) = String.Empty Then Continue For
                        If dr.Cells(14).Value <= 0 Then Continue For
                        If dr.Cells(7).Value = "C" Then Continue For

                        dQtdDevolvida = dr.Cells(14).Value
                        ' Cells 27 and 28 are added as they are and cell 29 is multiplied by the
                        ' returned quantity. For example, 1 + 2 + 0.5 × 4 = 5. That result is
                        ' subtracted from price × quantity to give the net line value added to
                        ' dTotal.
                        dTotalDevolvidoDesc = dr.Cells(27).Value + dr.Cells(28).Value + dr.Cells(29).Value * dQtdDevolvida
                        dValorDevolvido = dr.Cells(12).Value * dQtdDevolvida - dTotalDevolvidoDesc
                        dTotal = dTotal + dValorDevolvido

                        sCupom = sCupom & objSTR.PadR(dr.Cells(2).Value, 14, " ") & " " & objSTR.PadR(dr.Cells(3).Value, 25, " ") & "\"
                        ' The unit value printed is the net line value divided by the quantity, so
                        ' it already includes the discounts. For example, 40 − 5 = 35 over 4 units
                        ' prints 8.75. Division is safe because quantities of zero or less were
                        ' skipped above.
                        sCupom = sCupom _
                            & objSTR.PadL(objAUX.FormatDec(dValorDevolvido / dQtdDevolvida, ProPublicas.iCasasVlr, True), 13, " ") _
                            & objSTR.PadC("x", 5, " ") _
                            & objSTR.PadR(objAUX.FormatDec(dr.Cells(14).Value, ProPublicas.iCasasQtd, True), 12, " ") _
                            & objSTR.PadL(objAUX.FormatDec(dValorDevolvido, ProPublicas.iCasasVlr, True), 10, " ") & "\"
                        dr = Nothing
                    Next
                    ' An empty box counts as zero; a non-numeric value throws and the Catch ends
                    ' the routine without printing.
                    dDescontoVenda = If(VlrDescCxTextBox.Text.Trim = String.Empty, 0D, Convert.ToDecimal(VlrDescCxTextBox.Text))
                    If dDescontoVenda > 0 Then
                        sCupom = sCupom & objSTR.PadR("Desconto Caixa", 27, ".") & "$" & objSTR.PadL(objAUX.FormatDec(dDescontoVenda, ProPublicas.iCasasVlr, True), 12, " ") & "\"
                    End If
                    ' Subtracts the cash discount from the amount in LiquidoLabel, relying on
                    ' implicit text-to-number conversion. For example, 95.00 − 5.00 prints 90.00.
                    sCupom = sCupom & objSTR.PadR("Valor da Devolucao", 27, ".") & "$" & objSTR.PadL(objAUX.FormatDec(LiquidoLabel.Text - dDescontoVenda, ProPublicas.iCasasVlr, True), 12, " ") & "\"
                    sCupom = sCupom & objSTR.PadR(String.Empty, 40, "-") & "\"
                    sCupom = sCupom & objSTR.PadC("******** DEVOLUCAO ********", 40, " ") & "\"
                    ' The credit block is added only when there is an amount on credit and a
                    ' client row is loaded.
                    If dPrazo > 0 AndAlso TorneRia.publica.oCliDataRow IsNot Nothing Then 'Se Tem Venda a Prazo
                        sCupom = sCupom & objSTR.PadC("******** A Prazo ********", 40, " ") & "\"
                        sCupom = sCupom & objSTR.PadR("A Devolver", 27, ".") & "$" & objSTR.PadL(objAUX.FormatDec(dPrazo, ProPublicas.iCasasVlr, True), 12, " ") & "\"
                        sCupom = sCupom & objSTR.PadR(String.Empty, 40, "-") & "\"
                    End If

                    'Mensagem Promocional
                    FuncoesClass.MontaMsgPromocional("C", "", String.Empty, "F")
                    FuncoesClass.MsgGeralPromocional("7", Nothing, Nothing, "S", "F")
                    FuncoesClass.MsgGeralPromocional("8", Nothing, Nothing, _sMsgEconomiaCupom & "|" & _dVlrDescTotalVenda.ToString, "F")
                    FuncoesClass.MsgGeralPromocional("1", _drCaixa, _drVendedor, _strOrcamento.sNRO_ORCAMENTO, "F")
                    FuncoesClass.MsgGeralPromocional("9", Nothing, Nothing, IIf(dPrazo > 0, "S", "N"), "F")

                    'Faz Concatenação da(s) mensagens promocionais que forem trazidas na array
                    For A As Int32 = 0 To FuncoesClass._aMsgPromocional.Length - 1
                        sCupom = sCupom & FuncoesClass._aMsgPromocional(A).sMensagem & "\"
                    Next A

                Case "E" 'Entrega
                    sTIPO_OPER = "ENTREGA"
                    ' The delivery layout comes ready-made; its LF breaks are converted to the "\"
                    ' separator.
                    sCupom = MontaLayOutEntrega.Replace(vbLf, "\")

                Case "P" 'Prazo
                    ' Items are listed one by one only when a client is loaded and not flagged for
                    ' a simplified ticket. Otherwise the Else branch only adds up the purchase
                    ' total without printing the items.
                    If TorneRia.publica.oCliDataRow IsNot Nothing AndAlso TorneRia.publica.oCliDataRow.Item("FLAG_TICKET_SIMPLIFICADO").ToString <> "S" Then
                        sTIPO_OPER = "PRAZO"
                        sCupom = objSTR.PadR(String.Empty, 40, "-") & "\"
                        sCupom = sCupom & objSTR.PadR("Codigo", 15, " ") & objSTR.PadR("Descricao", 25, " ") & "\"
                        sCupom = sCupom & objSTR.PadR("V.Unitário", 15, " ") & objSTR.PadR("Qtde", 9, " ") & objSTR.PadL("Valor", 16, " ") & "\"
                        sCupom = sCupom & objSTR.PadR(String.Empty, 40, "-") & "\"
                        For I As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                            Dim dr As DataGridViewRow = ProdutoDataGridView.Rows(I)
                            If Convert.ToString(dr.Cells(14).Value) = String.Empty Then Continue For
                            If dr.Cells(14).Value <= 0 Then Continue For
                            If dr.Cells(7).Value = "C" Then Continue For

                            dQtdDevolvida = dr.Cells(14).Value
                            dValorDevolvido = dr.Cells(12).Value * dQtdDevolvida
                            ' An empty, DBNull or blank column 30 counts as a payment percentage
                            ' of zero.
                            If dr.Cells(30).Value IsNot Nothing AndAlso dr.Cells(30).Value IsNot DBNull.Value AndAlso dr.Cells(30).Value.ToString.Trim <> String.Empty Then
                                dPerFatura = dr.Cells(30).Value
                            Else
                                dPerFatura = 0
                            End If
                            If dr.Cells(21).Value IsNot Nothing AndAlso dr.Cells(21).Value IsNot DBNull.Value AndAlso dr.Cells(21).Value.ToString.Trim <> String.Empty AndAlso dr.Cells(21).Value > 0 Then
                                dVlrDescPrm = dr.Cells(21).Value
                                ' The promotional discount percentage is 100 × discount / line
                                ' value, rounded to 2 places. For example, 3.00 off a 60.00 line
                                ' gives 5.00.
                                dPerDescPrm = objAUX.FormatDec(100 * dVlrDescPrm / dValorDevolvido, 2, True)
                            Else
                                dVlrDescPrm = 0
                                dPerDescPrm = 0
                            End If
                            sCupom = sCupom & objSTR.PadR(dr.Cells(2).Value, 14, " ") & " " & objSTR.PadR(dr.Cells(3).Value, 25, " ") & "\"
                            sCupom = sCupom _
                                & objSTR.PadL(objAUX.FormatDec(dr.Cells(12).Value, ProPublicas.iCasasVlr, True), 13, " ") _
                                & objSTR.PadC("x", 5, " ") _
                                & objSTR.PadR(objAUX.FormatDec(dr.Cells(14).Value, ProPublicas.iCasasQtd, True), 12, " ") _
                                & objSTR.PadL(objAUX.FormatDec(dValorDevolvido, ProPublicas.iCasasVlr, True), 10, " ") & "\"
                            ' The "Pagto" line with the percentage and the promotional discount is
                            ' printed only when both are positive.
                            If dPerFatura > 0 AndAlso dVlrDescPrm > 0 Then
                                sCupom = sCupom & "Pagto   " _
                                    & objSTR.PadL(objAUX.FormatDec(dPerFatura, ProPublicas.iCasasVlr, True), 11, " ") _
                                    & " D<" & objSTR.PadL(objAUX.FormatDec(dPerDescPrm, 2, True), 5, " ") _
                                    & ">" & objSTR.PadL(objAUX.FormatDec(dVlrDescPrm, ProPublicas.iCasasVlr, True), 12, " ") & "\"
                            End If
                            dTotalCompraProds = dTotalCompraProds + dValorDevolvido
                            dr = Nothing
                        Next
                    Else
                        For I As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                            Dim dr As DataGridViewRow = ProdutoDataGridView.Rows(I)
                            If Convert.ToString(dr.Cells(14).Value) = String.Empty Then Continue For
                            If dr.Cells(14).Value <= 0 Then Continue For
                            If dr.Cells(7).Value = "C" Then Continue For

                            dQtdDevolvida = dr.Cells(14).Value
                            dValorDevolvido = dr.Cells(12).Value * dQtdDevolvida
                            dTotalCompraProds = dTotalCompraProds + dValorDevolvido
                            dr = Nothing
                        Next
                    End If
                    ' The amount in LiquidoLabel is read into dDescontoVenda. The "Desconto" line
                    ' below is the purchase total minus that amount.
                    dDescontoVenda = CDec(LiquidoLabel.Text)
                    dTotalMercad = dTotalCompraProds - dDescontoVenda

                    ' When no row qualifies, dTotalCompraProds is zero and this Decimal division
                    ' throws. The Catch then reports the error and nothing is printed.
                    dPerDescontoVenda = dTotalMercad / dTotalCompraProds * 100
                    ' Worked example: purchase 200, LiquidoLabel 180, credit 100. Discount is 200
                    ' − 180 = 20, paid is 180 − 100 = 80, and "A Pagar" shows 100. The "Desconto"
                    ' and "Pago" lines appear only when positive.
                    dTotalPago = dDescontoVenda - dPrazo
                    dTotal = dTotalPago

                    sCupom = sCupom & objSTR.PadR("Compra   $", 25, ".") & objSTR.PadL(objAUX.FormatDec(dTotalCompraProds, ProPublicas.iCasasVlr, True), 15, " ") & "\"
                    If dTotalMercad > 0 Then sCupom = sCupom & objSTR.PadR("Desconto $", 25, ".") & objSTR.PadL(objAUX.FormatDec(dTotalMercad, ProPublicas.iCasasVlr, True), 15, " ") & "\"
                    If dTotalPago > 0 Then sCupom = sCupom & objSTR.PadR("Pago   $", 25, ".") & objSTR.PadL(objAUX.FormatDec(dTotalPago, ProPublicas.iCasasVlr, True), 15, " ") & "\"
                    sCupom = sCupom & objSTR.PadR("A Pagar  $", 25, ".") & objSTR.PadL(objAUX.FormatDec(dPrazo, ProPublicas.iCasasVlr, True), 15, " ") & "\"
                    sCupom = sCupom & objSTR.PadL(String.Empty, 40, "-") & "\"
                    sCupom = sCupom & objSTR.PadC("*** A Prazo ***", 40, " ") & "\"

                    'Mensagem Promocional
                    FuncoesClass.MontaMsgPromocional("C", "", String.Empty, "F")
                    FuncoesClass.MsgGeralPromocional("7", Nothing, Nothing, "S", "F")
                    FuncoesClass.MsgGeralPromocional("1", _drCaixa, _drVendedor, _strOrcamento.sNRO_ORCAMENTO, "F")
                    FuncoesClass.MsgGeralPromocional("9", Nothing, Nothing, "S", "F")
                    'Faz Concatenação da(s) mensagens promocionais que forem trazidas na array
                    For A As Int32 = 0 To FuncoesClass._aMsgPromocional.Length - 1
                        sCupom = sCupom & FuncoesClass._aMsgPromocional(A).sMensagem & "\"
                    Next A

                ' This case matches when sTipo equals the current value of sQuitacao, which also
                ' becomes the operation type that gets recorded.
                Case sQuitacao
                    sTIPO_OPER = sQuitacao
                    ' Reads the CUPOM QUITACAO flag from Online.INI in the current directory into
                    ' sAcoes. When the flag is "S", a breakdown of the settlement values is shown
                    ' before printing.
                    objINI.VarIni("CHECKOUT", "CUPOM QUITACAO", sAcoes, CurDir() & "\Online.INI", "R")

                    ' An empty cash-discount box is set to "0" so the formatting below and the
                    ' on-screen breakdown both get a number.
                    If VlrDescCxTextBox.Text = String.Empty Then
                        VlrDescCxTextBox.Text = "0"
                    End If
                    ' Remaining debt = debit + interest − (paid + title discount + cash discount −
                    ' surcharge). For example, 500 + 10 − (300 + 20 + 5 − 15) = 200, which prints
                    ' as "Debito Atual".
                    dTotalMercad = TorneRia.publica.oDadosCli.cliDebito + TorneRia.Publicas.oTitulo.ValorJuros - _
                                   (TorneRia.Publicas.oTitulo.valorPgt + TorneRia.Publicas.oTitulo.ValorDesconto + Convert.ToDecimal(objAUX.FormatDec(VlrDescCxTextBox.Text, 2, True)) _
                                   - TorneRia.Publicas.oTitulo.ValorAcrescimo)

                    If sAcoes.ToUpper = "S" Then
                        MessageBox.Show(Me, "Valor Pago " & TorneRia.Publicas.oTitulo.valorPgt.ToString & " + " & vbCrLf & _
                        "Valor Desconto " & TorneRia.Publicas.oTitulo.ValorDesconto.ToString & " + " & vbCrLf & _
                        "Valor Juros " & TorneRia.Publicas.oTitulo.ValorJuros.ToString & " + " & vbCrLf & _
                        "Valor Desc Caixa " & VlrDescCxTextBox.Text & " - " & vbCrLf & _
                        "Valor Acrescimo " & TorneRia.Publicas.oTitulo.ValorAcrescimo.ToString, _
                            "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    bCupUnitario = True

                    ' The header is the store's trade name from drEmpresa followed by a dashed
                    ' rule.
                    sCupom = objSTR.PadR(drEmpresa.Item("DSC_FANTASIA").ToString.Trim, 40, " ") & "\" & objSTR.PadR(String.Empty, 40, "-") & "\"
                    If TorneRia.publica.oCliDataRow IsNot Nothing AndAlso TorneRia.publica.oCliDataRow.Item("FLAG_TICKET_SIMPLIFICADO").ToString <> "S" Then
                        ' The sales items behind the title are printed only when both the server
                        ' data load and the title lookup return True. If either returns False,
                        ' only the header and the totals below are printed.
                        If ProPublicas.VerDadosInicial(Me, oServer, dVarState, False, False, Almevik.ProPublicas.sCodLoja, False, True, False, Auxiliar.TipoConexao.Servidor, False) Then
                            If ProPublicas.VerificaItensTitulo(dVarState, TorneRia.Publicas.oTitulo.nroTitulo, TorneRia.Publicas.oTitulo.codCliente, _
                                TorneRia.Publicas.oTitulo.dtaGeracao, dtTemplateCliente, dtTitulos) Then
                                For I As Integer = 0 To dtTitulos.Rows.Count - 1
                                    ' Items for each sale of the title are selected by movement
                                    ' number, store and date, which are built into the filter
                                    ' string and sorted by IDE_SEQFIS. Sales with no matching
                                    ' items print nothing.
                                    drTitulos = dtTemplateCliente.Select("NRO_MOVIMENTACAO = '" & dtTitulos.Rows(I)("NRO_VENDA") & "' AND " & _
                                                                         "COD_LOJA = '" & dtTitulos.Rows(I)("COD_LOJA") & "' AND " & _
                                                                         "DTA_MOVIMENTACAO = '" & _oData.DToS(dtTitulos.Rows(I)("DTA_HRA_VENDA")) & "'", "IDE_SEQFIS")
                                    If drTitulos.Length > 0 Then
                                        sCupom = sCupom & objSTR.PadR("Venda", 13, " ") & objSTR.PadR(_oData.DToC(dtTitulos.Rows(I)("DTA_HRA_VENDA")), 13, " ") & _
                                                          objSTR.PadR(objAUX.FormatDec(dtTitulos.Rows(I)("PER_FATURA"), 2, True) & "%", 14, " ") & "\"
                                        For a As Integer = 0 To drTitulos.Length - 1
                                            sCupom = sCupom & objSTR.PadR(drTitulos(a)("COD_PRODUTO"), 14, " ") & objSTR.PadR(drTitulos(a)("DSC_PRODUTO"), 26, " ") & "\"
                                            sCupom = sCupom & objSTR.PadR(objAUX.FormatDec(drTitulos(a)("VLR_ITEM"), ProPublicas.iCasasVlr, True), 14, " ") & objSTR.PadR(objAUX.FormatDec(drTitulos(a)("QTD_PEDIDO"), ProPublicas.iCasasQtd, True), 13, " ") & _
                                                                   objSTR.PadR(objAUX.FormatDec(drTitulos(a)("VLR_ITEM") * drTitulos(a)("QTD_PEDIDO"), ProPublicas.iCasasVlr, True), 13, " ") & "\"
                                            ' The net value and discount line is printed only for
                                            ' items with a positive total discount.
                                            If drTitulos(a)("VLR_DESC_TOTAL") > 0 Then
                                                sCupom = sCupom & "Liquido " & objSTR.PadR(objAUX.FormatDec(drTitulos(a)("VLR_LIQUIDO"), ProPublicas.iCasasVlr, True), 12, " ") & " Desc. " & _
                                                                  objSTR.PadR(objAUX.FormatDec(drTitulos(a)("VLR_DESC_TOTAL"), 2, True), 13, " ") & "\"
                                            End If
                                        Next a
                                    End If
                                Next
                            End If
                        End If

                    Else

                        ' For a simplified ticket or with no client loaded, the report shows a
                        ' single line: title number, due date and title total. The trailing "\\"
                        ' leaves a blank line.
                        sCupom = sCupom & objSTR.PadR("Titulo", 13, " ") & objSTR.PadR("Data", 13, " ") & objSTR.PadR("Valor", 14, " ") & "\" _
                                        & objSTR.PadR(TorneRia.Publicas.oTitulo.nroTitulo, 12, " ") & " " & objSTR.PadR(_oData.SToC(TorneRia.Publicas.oTitulo.dtaVenc), 12, " ") & " " & _
                                        objSTR.PadR(objAUX.FormatDec(TorneRia.Publicas.oTitulo.valorTotal, ProPublicas.iCasasVlr, True), 13, " ") & "\\"
                    End If
                    ' For a settlement, the amount recorded as the operation total is the amount
                    ' paid on the title.
                    dTotal = TorneRia.Publicas.oTitulo.valorPgt
                    ' The closing block shows previous debit, amount paid and remaining debt, then
                    ' the client code and trade name.
                    sCupom = sCupom _
                    & objSTR.PadR(String.Empty, 40, "-") & "\" _
                    & objSTR.PadR("Debito", 19, ".") & "$" & objSTR.PadL(objAUX.FormatDec(TorneRia.publica.oDadosCli.cliDebito, ProPublicas.iCasasVlr, True), 20, " ") & "\" _
                    & objSTR.PadR("Quitado", 19, ".") & "$" & objSTR.PadL(objAUX.FormatDec(TorneRia.Publicas.oTitulo.valorPgt, ProPublicas.iCasasVlr, True), 20, " ") & "\" _
                    & objSTR.PadR("Debito Atual", 19, ".") & "$" & objSTR.PadL(objAUX.FormatDec(dTotalMercad, ProPublicas.iCasasVlr, True), 20, " ") & "\\" _
                    & objSTR.PadR("Cliente " & TorneRia.publica.oCliDataRow.Item("COD_CLIENTE") & " - " & TorneRia.publica.oCliDataRow.Item("NOME_FANTASIA"), 40, " ")

                Case "T" 'string TEF
                    sTIPO_OPER = "TEF"
                    ' The TEF and fallback cases print sStr as given, with CRLF breaks converted
                    ' to "\".
                    sCupom = sStr.Replace(vbNewLine, "\")

                Case Else
                    sTIPO_OPER = "OUTROS"
                    sCupom = sStr.Replace(vbNewLine, "\")

            End Select
            ' Only returns and settlements check the printer first. If the printer does not
            ' respond, the text is cleared so nothing is sent and the function returns False. If a
            ' fiscal coupon is still open, it is cancelled first so the report can be printed.
            If bCupUnitario Then
                If Not Fiscal.VerificaImpressora(_drCaixa.Item("COD_IMPRESSORA_FISCAL").ToString.ToUpper) Then
                    MessageBox.Show(Me, "Impressora Não Responde", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    sCupom = String.Empty
                Else
                    If Not Fiscal.CupomFechado(_drCaixa.Item("COD_IMPRESSORA_FISCAL").ToString.ToUpper) Then
                        CancelaCupom(_drCaixa.Item("COD_IMPRESSORA_FISCAL").ToString.ToUpper, _strVenda.sNRO_VENDA, _strVenda.sDTA_HRA_VENDA, _strVenda.dVLR_VENDA)
                    End If

                End If
            End If
            If sCupom <> String.Empty Then
                ' A "P" report uses the copy count in _iVias instead of the argument. When that
                ' count is zero or less, bOK is set to True up front, so the loop never runs and
                ' nothing is printed. Other types print at least one copy.
                If sTipo = "P" Then
                    If _iVias > 0 Then
                        iVias = _iVias
                    Else
                        bOK = True
                    End If

                Else
                    If iVias <= 0 Then iVias = 1
                End If

                ' The whole set of copies is sent again while the last copy's send failed, until
                ' the operator answers No. Only the final copy's result ends up in bOK.
                Do Until bOK
                    For j As Int32 = 0 To iVias - 1
                        bOK = Fiscal.EnviaTextoRelatorio(_drCaixa.Item("COD_IMPRESSORA_FISCAL").ToString.ToUpper, sCupom, "\", _sTerminal, 48)

                        ' The report is closed after every copy, even when the send failed, and
                        ' strDCupom receives the printer counters used below.
                        Fiscal.FechaRelatorio(_drCaixa.Item("COD_IMPRESSORA_FISCAL").ToString.ToUpper, _sTerminal, strDCupom)
                        ' A copy is recorded only in PAF mode and only when the printer returned a
                        ' COO.
                        If ProPublicas._bPaf Then
                            If strDCupom.sCOO IsNot Nothing AndAlso strDCupom.sCOO <> String.Empty Then
                                ' For a return, the total goes into the discount column and is
                                ' marked as cancelled, then dTotal is zeroed. With 2 copies
                                ' totalling 90, the first copy records discount 90 and total 0;
                                ' the second records 0 and 0.
                                If sTipo = "D" Then
                                    sCANCELADO = "S"
                                    s_VLR_DESC_CUPOM = dTotal
                                    dTotal = 0
                                Else
                                    sCANCELADO = "N"
                                    s_VLR_DESC_CUPOM = 0
                                End If
                                ' The counters are converted with CInt, so a non-numeric counter
                                ' throws and ends the routine in the Catch.
                                FuncoesClass.GravaCupom(ProPublicas.sCodLoja, _drCaixa.Item("COD_TERMINAL").ToString, _strVenda.sDTA_HRA_VENDA, "RG", sTIPO_OPER, _strVenda.sNRO_VENDA, _strVenda.sDTA_HRA_VENDA, CInt(strDCupom.sCOO), CInt(strDCupom.sCCF), CInt(strDCupom.sCDC), CInt(strDCupom.sGRG), CInt(strDCupom.sGNF), sCANCELADO, s_VLR_DESC_CUPOM, dTotal)
                            End If
                        End If
                    Next j

                    If Not bOK Then
                        Fiscal.ExibirMensagemErro("")
                        If MessageBox.Show(Me, "Tenta Novamente?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.No Then Exit Do
                    End If
                Loop
            End If

        Catch ex As Exception
            ' Any error is shown with the type code in the caption. The function then returns
            ' whatever bOK held at that point.
            MessageBox.Show(Me, ex.Message, "Erro CupomGerencialEcf (" & sTipo & ")", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(_oMsg)
        End Try

        Return bOK

    End Function

#End Region

End Class
