' Builds and prints a 40-column non-fiscal management receipt on the SAT printer for the checkout
' form. CupomGerencialSat builds the receipt as a string array. It starts with a company header
' from drEmpresa, then adds a body chosen by receipt type: return, future delivery, credit order,
' debt settlement or free TEF text. The body draws on the product grid, the total labels, the
' settlement title data and the promotional list in FuncoesClass. It then fills the printer fields
' from the cashier row, picks the copy count and sends the array to SAT.TextoLivre, reading
' SAT._bImprimiu after each call, while the shared _oMsg alert shows progress.
Imports System.Data.SqlClient
Imports Auxiliares
Imports TorneRia
Imports Almevik
Imports ClassNota
Imports ClassPrint
Imports Quitacao
Imports System.IO
Imports System.Data.OleDb
Imports clsBarrasQrCode
Imports ImpressoraFiscal
Imports ClassSAT
Imports Conexao.Util

Partial Public Class FormCheckOut

#Region "Rotinas Nota do Consumidor"

    ''' <summary>
    ''' sTipo picks the layout ("D", "E", "P", sQuitacao, "T", or anything else as free text),
    ''' dPrazo is the credit amount, sMsgTef is the text for the free-text types and iViasAux asks
    ''' for a copy count. Returns True once a copy is printed, or once the retry loop ends for the
    ''' types that retry.
    ''' </summary>
    Private Function CupomGerencialSat(sTipo As String, dPrazo As Decimal, sMsgTef As String, Optional iViasAux As Integer = 0) As Boolean

        Dim dVlr As Decimal = 0
        Dim dDsc As Decimal = 0
        Dim dTotal As Decimal = 0
        Dim dAux As Decimal = 0
        Dim dDscCx As Decimal = 0
        Dim dPago As Decimal = 0
        Dim dDebAtu As Decimal = 0
        Dim dTotDes As Decimal = 0
        Dim dQtd As Decimal = 0
        Dim sMsg() As String = Nothing
        Dim bImprimiu As Boolean = False
        Dim iVia As Integer = 0
        Dim iMaxLin As Integer = 0
        Dim iPos As Integer = 0

        Dim drItens() As DataRow
        Dim odtDados As New DataTable
        Dim odtItens As New DataTable
        Dim objeto As New Object
        Dim oAux As Server = Nothing
        Dim iIndice As Integer = 0
        Dim lstMsg As New List(Of String)

        Dim sMsgCpf As String = New String(CType(String.Empty, Char()))
        Dim sFormaPag As String = New String(CType(String.Empty, Char()))
        Dim sQtCupom As String = New String(CType(String.Empty, Char()))

        ' Starts as failure, so an exception before printing returns False through the Catch.
        CupomGerencialSat = False
        Try

            ' The caller's alert (the loyalty service's "Enviando Dados Fidelidade!") is closed, not left on the screen.
            Auxiliar.FechaShow(_oMsg)
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Gerando Cupom Gerencial..."
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' Default of one copy, raised later according to the receipt type and the cashier row.
            iVia = 1

            ' Line width in characters; every padded line below is built to this width.
            iMaxLin = 40

            ' Nine header slots (0 to 8); every layout except "E" appends after them.
            Array.Resize(sMsg, 9)

            sMsg(0) = objSTR.PadC(drEmpresa("DSC_RAZAO_SOCIAL").ToString.Trim, iMaxLin, " ")
            sMsg(1) = objSTR.PadC(drEmpresa("DSC_FANTASIA").ToString.Trim, iMaxLin, " ")
            ' sMsgCpf is used here as a scratch for the address line; later it holds the formatted
            ' access key.
            sMsgCpf = objSTR.PadC(drEmpresa("DSC_ENDERECO").ToString.Trim & ", " & drEmpresa("NRO_IMOVEL").ToString.Trim & " " & drEmpresa("DSC_COMPLEMENTO").ToString.Trim, iMaxLin, " ") & "|"
            sMsg(2) = objSTR.PadC(sMsgCpf, iMaxLin, " ")
            sMsg(3) = objSTR.PadC(drEmpresa("DSC_MUNICIPIO").ToString.Trim & "/" & drEmpresa("UF").ToString.Trim, iMaxLin, " ")
            sMsg(4) = objSTR.PadC("CNPJ:" & drEmpresa("NRO_CNPJ").ToString.Trim & " IE:" & drEmpresa("DSC_INSCRICAO_ESTADUAL").ToString.Trim, iMaxLin, " ")
            sMsg(5) = objSTR.PadC("-", iMaxLin, "-")
            sMsg(6) = objSTR.PadC("** NAO E DOCUMENTO FISCAL **", iMaxLin, " ")
            sMsg(7) = objSTR.PadL(_oData.DToCT(PegaData), iMaxLin, " ")
            ' Blank line that separates the header from the body.
            sMsg(8) = String.Empty

            Select Case sTipo
                Case "D"
                    'Devolução
                    Array.Resize(sMsg, sMsg.Length + 5)
                    sMsg(sMsg.Length - 5) = objSTR.PadC("******** DEVOLUCAO ********", iMaxLin, " ")
                    sMsg(sMsg.Length - 4) = objSTR.PadR("", iMaxLin, "-")
                    sMsg(sMsg.Length - 3) = objSTR.PadR("Codigo", 15, " ") & objSTR.PadR("Descricao", 25, " ")
                    sMsg(sMsg.Length - 2) = objSTR.PadR("V.Unitario", 13, " ") & "   " & objSTR.PadR("Qtde", 9, " ") & objSTR.PadL("Valor", 15, " ")
                    sMsg(sMsg.Length - 1) = objSTR.PadR("", iMaxLin, "-")

                    For i As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                        With ProdutoDataGridView.Rows.Item(i)
                            ' Only rows with a positive quantity in cell 14 and cell 7 not equal
                            ' to "C" are printed; every other row is skipped.
                            If Not Convert.ToString(.Cells(14).Value) = "" AndAlso Not .Cells(14).Value <= 0 AndAlso .Cells(7).Value <> "C" Then

                                Array.Resize(sMsg, sMsg.Count + 2)

                                dQtd = CDec(.Cells(14).Value)
                                ' Deduction is cells 27 and 28 plus cell 29 per unit. Example:
                                ' price 10, quantity 3, cells 1, 0.5 and 0.5 give 1 + 0.5 + 1.5 =
                                ' 3, so the line value is 27 and the unit column shows 27 / 3 = 9.
                                dDsc = CDec(.Cells(27).Value + .Cells(28).Value + (.Cells(29).Value * dQtd))
                                dVlr = CDec((.Cells(12).Value * dQtd) - dDsc)
                                dTotDes += dVlr

                                sMsg(sMsg.Count - 2) = objSTR.PadR(.Cells(2).Value, 15, " ") & objSTR.PadR(.Cells(3).Value, iMaxLin - 15, " ")
                                sMsg(sMsg.Count - 1) = objSTR.PadL(objAUX.FormatDec((dVlr / dQtd), ProPublicas.iCasasVlr), 13, " ") & " x " & objSTR.PadR(objAUX.FormatDec(.Cells(14).Value, ProPublicas.iCasasQtd), 9, " ") & objSTR.PadL(objAUX.FormatDec(dVlr, ProPublicas.iCasasVlr), 15, " ")
                            End If
                        End With
                    Next


                    ' An empty box counts as no cash discount.
                    dDscCx = If(VlrDescCxTextBox.Text = String.Empty, 0D, Convert.ToDecimal(VlrDescCxTextBox.Text))
                    ' The "Desconto Caixa" line appears only for a positive cash discount.
                    If dDscCx > 0 Then

                        Array.Resize(sMsg, sMsg.Count + 1)
                        sMsg(sMsg.Count - 1) = objSTR.PadR("Desconto Caixa", 27, ".") & "$" & objSTR.PadL(objAUX.FormatDec(dDscCx, ProPublicas.iCasasVlr), iMaxLin - 28, " ")

                    End If

                    Array.Resize(sMsg, sMsg.Count + 3)
                    ' The returned value is the net label minus the cash discount, e.g. 90 net
                    ' with 5 cash discount prints 85.
                    sMsg(sMsg.Count - 3) = objSTR.PadR("Valor da Devolucao", 27, ".") & "$" & objSTR.PadL(objAUX.FormatDec(CDbl(LiquidoLabel.Text) - dDscCx, ProPublicas.iCasasVlr), iMaxLin - 28, " ")
                    sMsg(sMsg.Count - 2) = objSTR.PadC(String.Empty, iMaxLin, "-")
                    sMsg(sMsg.Count - 1) = objSTR.PadC("******** DEVOLUCAO ********", iMaxLin, " ")

                    ' The credit block appears only when an amount is on credit and a customer row
                    ' is loaded; its three slots are filled from the bottom up.
                    If dPrazo > 0 AndAlso Not oCliDataRow Is Nothing Then

                        Array.Resize(sMsg, sMsg.Count + 3)
                        sMsg(sMsg.Count - 1) = objSTR.PadC("******** A Prazo ********", iMaxLin, " ")
                        sMsg(sMsg.Count - 2) = objSTR.PadR("Valor a Devolver", 27, ".") & "$" & objSTR.PadL(objAUX.FormatDec(dPrazo, ProPublicas.iCasasVlr), iMaxLin - 28, " ")
                        sMsg(sMsg.Count - 3) = objSTR.PadC(String.Empty, iMaxLin, "-")
                    End If

                    ' The promotional list is rebuilt and then extended by each
                    ' MsgGeralPromocional call; code "9" gets "S" or "N" depending on whether part
                    ' of the amount is on credit.
                    FuncoesClass.MontaMsgPromocional("C", "", String.Empty)
                    FuncoesClass.MsgGeralPromocional("6", Nothing, Nothing, "S|" & _sEnderecoDependente)
                    FuncoesClass.MsgGeralPromocional("1", _drCaixa, _drVendedor, _strOrcamento.sNRO_ORCAMENTO)
                    FuncoesClass.MsgGeralPromocional("9", Nothing, Nothing, IIf(dPrazo > 0, "S", "N"))

                    ' Every entry now in FuncoesClass._aMsgPromocional becomes one more receipt
                    ' line, in list order.
                    For iPos = 0 To FuncoesClass._aMsgPromocional.Length - 1
                        Array.Resize(sMsg, sMsg.Count + 1)
                        sMsg(sMsg.Count - 1) = FuncoesClass._aMsgPromocional(iPos).sMensagem
                    Next
                Case "E"


                    'Entrega Futura
                    sMsg = MontaLayOutEntrega.Split(vbLf)

                Case "P"

                    'Cupom Pedido
                    If Not oCliDataRow Is Nothing AndAlso oCliDataRow("FLAG_TICKET_SIMPLIFICADO").ToString <> "S" Then
                        Array.Resize(sMsg, sMsg.Length + 3)
                        sMsg(sMsg.Length - 3) = objSTR.PadR("Codigo", 15, " ") & objSTR.PadR("Descricao", 25, " ")
                        sMsg(sMsg.Length - 2) = objSTR.PadR("V.Unitário", 13, " ") & "   " & objSTR.PadR("Qtde", 9, " ") & objSTR.PadL("Valor", 15, " ")
                        sMsg(sMsg.Length - 1) = objSTR.PadC(String.Empty, iMaxLin, "-")
                        Dim dVlrDsc As Decimal = 0
                        Dim dPercDsc As Decimal = 0

                        For i As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                            With ProdutoDataGridView.Rows.Item(i)
                                ' Same row filter as the return layout: positive quantity and cell
                                ' 7 not "C".
                                If Not Convert.ToString(.Cells(14).Value) = "" AndAlso Not .Cells(14).Value <= 0 AndAlso .Cells(7).Value <> "C" Then

                                    Array.Resize(sMsg, sMsg.Count + 2)

                                    dQtd = CDec(.Cells(14).Value)
                                    ' Gross line value, price times quantity, with no deduction;
                                    ' it feeds both the line and the purchase total.
                                    dVlr = CDec(.Cells(12).Value * dQtd)
                                    ' Cell 30 counts only when it holds a non-blank value;
                                    ' Nothing, DBNull or blank count as zero.
                                    If Not .Cells(30).Value Is Nothing AndAlso Not .Cells(30).Value Is DBNull.Value AndAlso .Cells(30).Value.ToString.Trim <> String.Empty Then
                                        dVlrDsc = CDec(.Cells(30).Value)
                                    Else
                                        dVlrDsc = 0
                                    End If
                                    If Not .Cells(21).Value Is Nothing AndAlso Not .Cells(21).Value Is DBNull.Value AndAlso .Cells(21).Value.ToString.Trim <> String.Empty AndAlso .Cells(21).Value > 0 Then
                                        dDsc = CDec(.Cells(21).Value)
                                        ' The discount becomes a percentage of the gross line,
                                        ' rounded to 2 places. Example: 5 off a 50 line gives
                                        ' 10.00. A zero gross value makes this division throw, and
                                        ' the Catch then returns False.
                                        dPercDsc = CDec(objAUX.FormatDec((100 * dDsc) / dVlr, 2))
                                    Else
                                        dDsc = 0
                                        dPercDsc = CDec(objAUX.FormatDec((100 * dDsc) / dVlr, 2))
                                    End If

                                    sMsg(sMsg.Count - 2) = objSTR.PadR(.Cells(2).Value, 15, " ") & objSTR.PadR(.Cells(3).Value, iMaxLin - 15, " ")
                                    sMsg(sMsg.Count - 1) = objSTR.PadL(objAUX.FormatDec(.Cells(12).Value, ProPublicas.iCasasVlr), 13, " ") & " x " & objSTR.PadR(objAUX.FormatDec(.Cells(14).Value, ProPublicas.iCasasQtd), 9, " ") & objSTR.PadL(objAUX.FormatDec(dVlr, ProPublicas.iCasasVlr), 15, " ")
                                    ' The extra "Pagto" line with the cell 30 value, percentage
                                    ' and discount is printed only when both amounts are positive.
                                    If dVlrDsc > 0 AndAlso dDsc > 0 Then
                                        Array.Resize(sMsg, sMsg.Count + 2)
                                        sMsg(sMsg.Count - 1) = "Pagto   " & objSTR.PadL(objAUX.FormatDec(dVlrDsc, ProPublicas.iCasasVlr), 11, " ") & " D[" & objSTR.PadL(objAUX.FormatDec(dPercDsc, 2), 5, " ") & "]" & objSTR.PadL(objAUX.FormatDec(dDsc, ProPublicas.iCasasVlr), 12, " ")
                                    End If
                                    dTotal += dVlr
                                End If
                            End With
                        Next

                    Else
                        ' Simplified ticket or no customer: no item lines, only the gross total is
                        ' built.
                        For i As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                            With ProdutoDataGridView.Rows.Item(i)
                                If Not Convert.ToString(.Cells(14).Value) = "" AndAlso Not .Cells(14).Value <= 0 AndAlso .Cells(7).Value <> "C" Then


                                    dQtd = CDec(.Cells(14).Value)
                                    dVlr = CDec(.Cells(12).Value * dQtd)
                                    dTotal += dVlr

                                End If
                            End With
                        Next
                    End If

                    ' Discount is gross total minus the net label. Example: gross 100, net 90 and
                    ' credit 60 give a discount of 10, dAux of 10 percent, "Pago" of 30 and "A
                    ' Pagar" of 60. A zero gross total makes the percentage division throw.
                    dPago = CDec(LiquidoLabel.Text)
                    dDsc = dTotal - dPago

                    dAux = CDec((dDsc / dTotal) * 100)

                    ' The amount paid now is the net minus the credit part; the "Pago" line is
                    ' printed only when this is positive.
                    dDebAtu = CDec(dPago - dPrazo)

                    dTotDes = dDebAtu
                    Array.Resize(sMsg, sMsg.Count + 1)
                    sMsg(sMsg.Count - 1) = objSTR.PadR("Compra   $", 25, ".") & objSTR.PadL(objAUX.FormatDec(dTotal, ProPublicas.iCasasVlr), iMaxLin - 25, " ")
                    If dDsc > 0 Then
                        Array.Resize(sMsg, sMsg.Count + 1)
                        sMsg(sMsg.Count - 1) = objSTR.PadR("Desconto $", 25, ".") & objSTR.PadL(objAUX.FormatDec(dDsc, ProPublicas.iCasasVlr), iMaxLin - 25, " ")
                    End If
                    If dDebAtu > 0 Then
                        Array.Resize(sMsg, sMsg.Count + 1)
                        sMsg(sMsg.Count - 1) = objSTR.PadR("Pago   $", 25, ".") & objSTR.PadL(objAUX.FormatDec(dDebAtu, ProPublicas.iCasasVlr), iMaxLin - 25, " ")
                    End If

                    Array.Resize(sMsg, sMsg.Count + 3)
                    sMsg(sMsg.Count - 3) = objSTR.PadR("A Pagar  $", 25, ".") & objSTR.PadL(objAUX.FormatDec(dPrazo, ProPublicas.iCasasVlr), iMaxLin - 25, " ")
                    sMsg(sMsg.Count - 2) = objSTR.PadC(String.Empty, iMaxLin, "-")
                    sMsg(sMsg.Count - 1) = objSTR.PadC("*** A Prazo ***", iMaxLin, " ")

                    ' The access key has any "CFE" removed, compared in upper case, before
                    ' FormataChaveAcesso formats it for printing.
                    sMsgCpf = FormataChaveAcesso(_strCfec.sChAcesso.ToUpper.Replace("CFE", ""))

                    Array.Resize(sMsg, sMsg.Count + 3)
                    sMsg(sMsg.Count - 3) = objSTR.PadC("CHAVE DE ACESSO", iMaxLin, " ")
                    ' The key is split over two centred lines at the position objSTR.At returns
                    ' for a space with argument 6. When that position is not positive, the key is
                    ' cut into two fixed 22-character halves, which needs at least 44 characters.
                    iPos = objSTR.At(" ", sMsgCpf, 6)
                    If iPos > 0 Then
                        sMsg(sMsg.Count - 2) = objSTR.PadC(sMsgCpf.Substring(0, iPos).Trim, iMaxLin, " ")
                        sMsg(sMsg.Count - 1) = objSTR.PadC(sMsgCpf.Substring(iPos).Trim, iMaxLin, " ")
                    Else
                        sMsg(sMsg.Count - 2) = objSTR.PadC(sMsgCpf.Substring(0, 22), iMaxLin, " ")
                        sMsg(sMsg.Count - 1) = objSTR.PadC(sMsgCpf.Substring(22, 22), iMaxLin, " ")
                    End If

                    FuncoesClass.MontaMsgPromocional("C", "", String.Empty)
                    FuncoesClass.MsgGeralPromocional("6", Nothing, Nothing, "S|" & _sEnderecoDependente)
                    ' Unlike the return layout, code "8" adds the savings message with the total
                    ' sale discount, and code "9" is always "S".
                    FuncoesClass.MsgGeralPromocional("8", Nothing, Nothing, _sMsgEconomiaCupom & "|" & _dVlrDescTotalVenda.ToString)
                    FuncoesClass.MsgGeralPromocional("1", _drCaixa, _drVendedor, _strOrcamento.sNRO_ORCAMENTO)
                    FuncoesClass.MsgGeralPromocional("9", Nothing, Nothing, "S")

                    For iPos = 0 To FuncoesClass._aMsgPromocional.Length - 1
                        Array.Resize(sMsg, sMsg.Count + 1)
                        sMsg(sMsg.Count - 1) = FuncoesClass._aMsgPromocional(iPos).sMensagem
                    Next

                Case sQuitacao
                    'Cupom Quitação
                    sQtCupom = "1"
                    iViasAux = 0

                    ' "Qt Cupom QTC" in the "Geral" section of online.ini is read into sQtCupom in
                    ' "RW" mode, so the iViasAux passed in is replaced here.
                    objINI.VarIni("Geral", "Qt Cupom QTC", sQtCupom, System.IO.Path.Combine(CurDir(), "online.ini"), "RW")

                    ' A non-numeric or zero setting still gives one copy.
                    Integer.TryParse(sQtCupom, iViasAux)
                    If iViasAux < 1 Then
                        iViasAux = 1
                    End If
                    sQtCupom = ""
                    ' The "CUPOM QUITACAO" flag is read in "R" mode; when it is "S", a box showing
                    ' how the remaining debt is made up appears below.
                    objINI.VarIni("CHECKOUT", "CUPOM QUITACAO", sQtCupom, CurDir() & "\Online.INI", "R")

                    ' Ten slots are reserved: two for the title or item block and eight for the
                    ' debt footer, all addressed by offset from the end.
                    Array.Resize(sMsg, sMsg.Length + 10)

                    ' Writing "0" back into the text box lets the formula below parse it and
                    ' leaves the box showing zero.
                    If VlrDescCxTextBox.Text = String.Empty Then

                        VlrDescCxTextBox.Text = "0"

                    End If

                    ' Remaining debt is debit plus interest minus (paid + discount + cash discount
                    ' − surcharge). Example: 200 + 10 − (150 + 5 + 5 − 0) = 50.
                    dAux = oDadosCli.cliDebito + TorneRia.Publicas.oTitulo.ValorJuros - (TorneRia.Publicas.oTitulo.valorPgt + TorneRia.Publicas.oTitulo.ValorDesconto + Convert.ToDecimal(objAUX.FormatDec(VlrDescCxTextBox.Text, 2)) - TorneRia.Publicas.oTitulo.ValorAcrescimo)
                    If sQtCupom.ToUpper = "S" Then

                        MessageBox.Show(Me, "Valor Pago " & TorneRia.Publicas.oTitulo.valorPgt.ToString & " + " & vbCrLf & "Valor Desconto " & TorneRia.Publicas.oTitulo.ValorDesconto.ToString & " + " & vbCrLf & "Valor Juros " & TorneRia.Publicas.oTitulo.ValorJuros.ToString & " + " & vbCrLf & "Valor Desc Caixa " & VlrDescCxTextBox.Text & " - " & vbCrLf & "Valor Acrescimo " & TorneRia.Publicas.oTitulo.ValorAcrescimo.ToString, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If

                    If Not oCliDataRow Is Nothing AndAlso oCliDataRow("FLAG_TICKET_SIMPLIFICADO").ToString <> "S" Then

                        ' The detailed block needs both the server data load and the title item
                        ' lookup to succeed; if either fails, the two title slots stay unset.
                        If ProPublicas.VerDadosInicial(Me, oAux, objeto, False, False, ProPublicas.sCodLoja, False, True, False, Auxiliar.TipoConexao.Servidor, False) AndAlso ProPublicas.VerificaItensTitulo(objeto, TorneRia.Publicas.oTitulo.nroTitulo, TorneRia.Publicas.oTitulo.codCliente, TorneRia.Publicas.oTitulo.dtaGeracao, odtDados, odtItens) Then

                            For i As Integer = 0 To odtItens.Rows.Count - 1
                                ' Item rows of each sale are matched on sale number, store and
                                ' sale date, sorted by IDE_SEQFIS.
                                drItens = odtDados.Select("NRO_MOVIMENTACAO = '" & odtItens.Rows(i).Item("NRO_VENDA") & "' AND " & "COD_LOJA = '" & odtItens.Rows(i).Item("COD_LOJA") & "' AND " & "DTA_MOVIMENTACAO = '" & _oData.DToS(odtItens.Rows(i).Item("DTA_HRA_VENDA")) & "'", "IDE_SEQFIS")
                                If drItens.Length > 0 Then

                                    ' One heading line per sale with its date and the PER_FATURA
                                    ' percentage, then two lines per item, plus a "Liquido" line
                                    ' when the item has a discount.
                                    lstMsg.Add(objSTR.PadR("Venda", 13, " ") & objSTR.PadR(_oData.DToC(odtItens.Rows(i).Item("DTA_HRA_VENDA")), 13, " ") & objSTR.PadR(objAUX.FormatDec(odtItens.Rows(i).Item("PER_FATURA"), 2) & "%", 14, " "))

                                    For x As Integer = 0 To drItens.Length - 1

                                        lstMsg.Add(objSTR.PadR(drItens(x).Item("COD_PRODUTO"), 14, " ") & objSTR.PadR(drItens(x).Item("DSC_PRODUTO"), 26, " "))
                                        lstMsg.Add(objSTR.PadR(objAUX.FormatDec(drItens(x).Item("VLR_ITEM"), ProPublicas.iCasasVlr), 13, " ") & objSTR.PadR(objAUX.FormatDec(drItens(x).Item("QTD_PEDIDO"), ProPublicas.iCasasQtd), 13, " ") & objSTR.PadR(objAUX.FormatDec(drItens(x).Item("VLR_ITEM") * drItens(x).Item("QTD_PEDIDO"), ProPublicas.iCasasVlr), 14, " "))

                                        If drItens(x).Item("VLR_DESC_TOTAL") > 0 Then
                                            lstMsg.Add("Liquido " & objSTR.PadR(objAUX.FormatDec(drItens(x).Item("VLR_LIQUIDO"), ProPublicas.iCasasVlr), 12, " ") & " Desc. " & objSTR.PadR(objAUX.FormatDec(drItens(x).Item("VLR_DESC_TOTAL"), 2), 13, " "))
                                        End If
                                    Next
                                End If

                            Next

                            If lstMsg.Count > 0 Then
                                ' The list starts at the first reserved slot. Growing the array by
                                ' list size minus 2 keeps the eight footer slots at the end.
                                ' Example: with 19 slots and 5 list lines, the list fills 9 to 13
                                ' and the footer 14 to 21.
                                iIndice = sMsg.Count - 10
                                Array.Resize(sMsg, sMsg.Length + (lstMsg.Count - 2))
                                For j = 0 To lstMsg.Count - 1
                                    sMsg(iIndice + j) = lstMsg(j)
                                Next

                            End If

                        End If

                    Else
                        ' Without the detailed block, the two reserved slots get a header and one
                        ' line with title number, due date and total.
                        sMsg(sMsg.Count - 10) = objSTR.PadR("Titulo", 16, " ") & objSTR.PadR("Data", 11, " ") & objSTR.PadR("Valor", 13, " ")
                        sMsg(sMsg.Count - 9) = objSTR.PadR(TorneRia.Publicas.oTitulo.nroTitulo, 15, " ") & " " & objSTR.PadR(_oData.SToC(TorneRia.Publicas.oTitulo.dtaVenc), 10, " ") & " " & objSTR.PadR(objAUX.FormatDec(TorneRia.Publicas.oTitulo.valorTotal, ProPublicas.iCasasVlr), 13, " ")

                    End If

                    '----
                    'Debito
                    '----
                    sMsg(sMsg.Count - 8) = objSTR.PadR("", iMaxLin, "-")
                    ' The "Debito" line shows the customer's debit before this payment; "Quitado"
                    ' shows the amount paid; "Debito Atual" shows dAux from the formula above.
                    sMsg(sMsg.Count - 7) = objSTR.PadR("Debito", 23, ".") & "$" & objSTR.PadL(objAUX.FormatDec(oDadosCli.cliDebito, ProPublicas.iCasasVlr), iMaxLin - 24, " ")

                    '----
                    'Titulos a receber
                    '----
                    sMsg(sMsg.Count - 6) = objSTR.PadR("Quitado", 23, ".") & "$" & objSTR.PadL(objAUX.FormatDec(TorneRia.Publicas.oTitulo.valorPgt, ProPublicas.iCasasVlr), iMaxLin - 24, " ")
                    '----
                    'Debito Atual
                    '----
                    sMsg(sMsg.Count - 5) = objSTR.PadR("Debito Atual", 23, ".") & "$" & objSTR.PadL(objAUX.FormatDec(dAux, ProPublicas.iCasasVlr), iMaxLin - 24, " ")

                    sMsg(sMsg.Count - 4) = objSTR.PadR("", iMaxLin, " ")
                    ' The customer line reads oCliDataRow directly, with no Nothing check.
                    sMsg(sMsg.Count - 3) = objSTR.PadR("Cliente " & oCliDataRow("COD_CLIENTE") & " - " & oCliDataRow("NOME_FANTASIA"), iMaxLin, " ")
                    sMsg(sMsg.Count - 2) = objSTR.PadR("", iMaxLin, " ")
                    sMsg(sMsg.Count - 1) = objSTR.PadC("******** NAO E DOCUMENTO FISCAL ********", iMaxLin, " ")

                Case "T"

                    'Cupom TEF vai direto para o Ser.Impr.de cupom
                    For iPos = 1 To objSTR.Occurs(sMsgTef, vbCrLf) + 1
                        Array.Resize(sMsg, sMsg.Length + 1)
                        sMsg(sMsg.Length - 1) = objSTR.RetString(sMsgTef, vbCrLf, iPos)
                    Next

                Case Else

                    ' Any other type is printed the same way as "T": the free text split into
                    ' lines after the header.
                    For iPos = 1 To objSTR.Occurs(sMsgTef, vbCrLf) + 1
                        Array.Resize(sMsg, sMsg.Length + 1)
                        sMsg(sMsg.Length - 1) = objSTR.RetString(sMsgTef, vbCrLf, iPos)
                    Next
            End Select


            ' A closing date and time line, right-aligned, is added after every layout.
            If Not sMsg Is Nothing Then
                Array.Resize(sMsg, sMsg.Length + 1)
                sMsg(sMsg.Length - 1) = objSTR.PadL(_oData.DToCT(PegaData), iMaxLin, " ")
            End If

            Auxiliar.FechaShow(_oMsg)
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Imprimindo Cupom Gerencial"
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' Printer settings come from the cashier row; the port setting keeps only the first
            ' ";"-separated field of DSC_AUXILIAR, with the ";" put back.
            With _strImpressora
                _strImpressora = Nothing
                .sTerminal = _drCaixa("COD_TERMINAL").ToString.Trim
                .sPorta = _drCaixa("IDE_PORTA").ToString.Trim
                .sPortaCfg = objSTR.RetString(_drCaixa("DSC_AUXILIAR").ToString.Trim, ";", 1) & ";"
            End With

            ' "P" uses the form's _iVias. "T" uses the requested count, or QTD_VIAS_CUPOM when
            ' that is an integer above 1. The other types use the requested count only above 1.
            ' For settlement the count was already set from online.ini.
            If sTipo = "P" Then
                iVia = _iVias
            ElseIf sTipo = "T" Then
                If iViasAux > 0 Then
                    iVia = iViasAux
                Else
                    If objAUX.TestNumeroInt(_drCaixa("QTD_VIAS_CUPOM")) AndAlso _drCaixa("QTD_VIAS_CUPOM") > 1 Then
                        iVia = _drCaixa("QTD_VIAS_CUPOM")
                    End If
                End If
            Else
                If iViasAux > 1 Then
                    iVia = iViasAux
                End If
            End If

            Auxiliar.FechaShow(_oMsg)

            Select Case sTipo
                ' These types print the counted copies and stop at the first failed copy with a
                ' warning; the result is True if any earlier copy printed.
                Case "P", "T", sQuitacao
                    For i As Integer = 0 To iVia - 1

                        SAT.TextoLivre(Me, _strImpressora, sMsg)

                        If Not SAT._bImprimiu Then
                            MessageBox.Show(Me, "Impressão da Via " & i + 1 & ", Não Realizada", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit For
                        Else
                            CupomGerencialSat = True
                        End If
                    Next
                Case Else

                    ' The other types repeat the same print until it succeeds or the operator
                    ' answers No.
                    Do
                        SAT.TextoLivre(Me, _strImpressora, sMsg)

                        bImprimiu = SAT._bImprimiu
                        If Not bImprimiu Then
                            If MessageBox.Show(Me, "Impressão Não Realizada ." & vbCrLf & "Tenta Novamente ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then
                                bImprimiu = True
                            End If
                        End If

                    Loop While Not bImprimiu

                    ' Set to True even when the operator gave up after a failed print.
                    CupomGerencialSat = True
            End Select


        Catch ex As Exception
            MessageBox.Show(Me, "Erro CupomGerencialSat", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The error is logged with the billing date, store, code "K", sale number and user
            ' over the local connection, and the function returns False; the Finally closes the
            ' alert on every path.
            Registra_Ocor("Erro CupomGerencialSat" & vbCrLf & ex.Message, _oData.DToS(drEmpresa("DTA_FATURAMENTO")), ProPublicas.sCodLoja, "K", NroVendaTextBox.Text, ProPublicas.sUser, _oComandoLocal.Connection)
            CupomGerencialSat = False
        Finally
            Auxiliar.FechaShow(_oMsg)
        End Try
    End Function

#End Region
End Class
