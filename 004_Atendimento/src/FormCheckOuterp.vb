' Builds and prints a non-fiscal management receipt through the NFC-e printer, as part of the
' checkout form. A fixed company header comes first, then a body chosen by the receipt type:
' cancellation, return, delivery, order, receivable settlement, or text passed in by the caller.
' Lines are padded to 40 columns and joined with "|", which acts as the line break in the text
' handed to ImpressoraFiscal.Nfce.TextoLivre, so "||" gives a blank line. Amounts come from the
' product grid, the net total label, the cashier discount box and the shared client and title
' objects. The number of copies depends on the type, the caller, the cashier row or an INI file.
Imports System.Drawing.Printing
Imports _oData = Conexao.Util
Imports _oComandoLocal = Conexao.Conexao
Imports Entregas
Imports Auxiliares
Imports AlmeVik
Imports Boleto
Imports ClassNota
Imports TorneRia
Imports _oForm = Atendimento.FormCheckOut
Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' sTipo picks the body layout, dPrazo is the amount left on account, sMsgTef is the body for
    ''' type "T" and for any unmatched type, and iViasAux can override the copy count. Returns True
    ''' only when the last TextoLivre call succeeded.
    ''' </summary>
    Private Function CupomGerencialNfce(sTipo As String, dPrazo As Decimal, sMsgTef As String, Optional iViasAux As Integer = 0) As Boolean
        Dim sMsg As New String("")
        Dim sMsgErro As New String("")
        Dim sMontaNFCE As New String("")
        Dim sChaveAcesso As New String("")
        Dim nVlrDesc As Decimal = 0
        Dim nVlrDescPerc As Decimal = 0
        Dim nVlrLiq As Decimal = 0
        Dim nVlrFina As Decimal = 0
        Dim nVlrDescCx As Decimal = 0
        Dim nVlrTot As Decimal = 0
        Dim nVlrPgtoCx As Decimal = 0
        Dim nVlrResto As Decimal = 0
        Dim nVlrDevolvido As Decimal = 0
        Dim iVias As Integer = 1
        Dim sCupomQtc = New String("")

        Dim drName() As DataRow
        Dim dtTitulo As New DataTable
        Dim dtVendas As New DataTable

        Dim xObj As New Object
        Dim xConex As Conexao.Util.Server
        Dim sCodCliente As New List(Of String)
        Dim Total As Decimal = 0

        ' Starts as False, so any path that never reaches the printer (an empty message, a failed
        ' printer check or an exception) reports failure.
        CupomGerencialNfce = False

        Try
            ' Entry log line, paired with the exit log in the Finally block.
            objLogERR.LogSimples($">> {NameOf(CupomGerencialNfce)}: Tipo - {sTipo}")

            ' The alert is refreshed right away so it is drawn before the printing work blocks the
            ' UI thread. It is closed in the Finally block on every path, including the early
            ' Return.
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Imprimindo Cupom Gerencial..."
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            Dim iPosCarac As Integer = -1
            ' Receipt width in characters. Label and amount pairs are sized to add up to it, for
            ' example 27 dots + "$" + 12 digits = 40, or 25 + 15 = 40.
            Dim iTamCol As Integer = 40

            ' Montando string limitada ao tamanho maximo (coluna)
            sMsg = objSTR.PadC(drEmpresa("DSC_RAZAO_SOCIAL").ToString.Trim, iTamCol, " ") & "|"
            sMsg = sMsg & objSTR.PadC(drEmpresa("DSC_FANTASIA").ToString.Trim, iTamCol, " ") & "|"
            sMsg = sMsg & objSTR.PadC(drEmpresa("DSC_ENDERECO").ToString.Trim & ", " & drEmpresa("NRO_IMOVEL").ToString.Trim & " " & drEmpresa("DSC_COMPLEMENTO").ToString.Trim, iTamCol, " ") & "|"
            sMsg = sMsg & objSTR.PadC(drEmpresa("DSC_MUNICIPIO").ToString.Trim & "/" & drEmpresa("UF").ToString.Trim, iTamCol, " ") & "|"
            sMsg = sMsg & objSTR.PadC("CNPJ:" & drEmpresa("NRO_CNPJ").ToString.Trim & " IE:" & drEmpresa("DSC_INSCRICAO_ESTADUAL").ToString.Trim, iTamCol, " ") & "|"
            sMsg = sMsg & objSTR.PadC("-", iTamCol, "-") & "|"
            ' The header ends with a blank line before the type-specific title.
            sMsg = sMsg & objSTR.PadC("** NAO E DOCUMENTO FISCAL **", iTamCol, " ") & "|" & "|"
            ' Titulo: mensagem sobre o cabecalho
            Select Case sTipo
                ' The cancellation body shows the sale number, the sale value and the formatted
                ' access key.
                Case "C" ' Cancelamento
                    sChaveAcesso = FormataChaveAcesso(_strNfce.sChaveAcesso)
                    sMsg = sMsg & objSTR.PadC("******** CANCELAMENTO ********", iTamCol, " ") & "||" & _
                            "Venda...: " & _strVenda.sNRO_VENDA & "|" & _
                            "Valor...: " & objAUX.FormatDec(_strVenda.dVLR_VENDA, 2) & "||"
                    sMsg = sMsg & objSTR.PadC("CHAVE DE ACESSO", iTamCol, " ") & "|"
                    ' The formatted key is split over two centered lines: at the position At
                    ' returns when it is positive, otherwise into two fixed 22-character halves.
                    iPosCarac = objSTR.At(" ", sChaveAcesso, 6)
                    If iPosCarac > 0 Then
                        sMsg = sMsg & objSTR.PadC(sChaveAcesso.Substring(0, iPosCarac).Trim, iTamCol, " ") & "|" & objSTR.PadC(sChaveAcesso.Substring(iPosCarac).Trim, iTamCol, " ") & "|"
                    Else
                        sMsg = sMsg & objSTR.PadC(sChaveAcesso.Substring(0, 22), iTamCol, " ") & "|" & objSTR.PadC(sChaveAcesso.Substring(22, 22), iTamCol, " ") & "|"
                    End If
                    sMsg = sMsg & "|"

                ' The return body lists the returned items at net value, then the refund total and
                ' an optional on-account block.
                Case "D" ' devolucao
                    sMsg = sMsg & objSTR.PadC("******** DEVOLUCAO ********", iTamCol, " ") & "||" & _
                           objSTR.PadR(String.Empty, iTamCol, "-") & "|" & _
                           objSTR.PadR("Codigo", 15, " ") & objSTR.PadR("Descricao", 25, " ") & "|" & _
                           objSTR.PadR("V.Unitario", 13, " ") & "   " & objSTR.PadR("Qtde", 9, " ") & objSTR.PadL("Valor", 15, " ") & "|" & objSTR.PadR(String.Empty, iTamCol, "-") & "|"
                    For i = 0 To ProdutoDataGridView.Rows.Count - 1
                        Dim row = ProdutoDataGridView.Rows(i)
                        ' Skips rows whose column 14 quantity is blank or not positive, and rows
                        ' whose column 7 is "C". Because of this check, the division by the
                        ' quantity below never sees zero.
                        If Convert.ToString(row.Cells(14).Value) <> String.Empty AndAlso _
                           Not row.Cells(14).Value <= 0 AndAlso Not row.Cells(7).Value = "C" Then
                            Dim vl_bruto As Decimal = 0.00
                            Dim vl_desc As Decimal = 0.00
                            Dim vl_liq As Decimal = 0.00
                            Dim vl_unit As Decimal = 0.00

                            nVlrResto = row.Cells(14).Value
                            ' The item discount is the two flat amounts in columns 27 and 28 plus
                            ' the per-unit amount in column 29 times the quantity. Example: 1 +
                            ' 0.5 + 0.2 × 3 = 2.1; at a unit price of 10 the gross is 30, the net
                            ' is 27.9 and the printed unit is 9.30.
                            vl_desc = (row.Cells(27).Value + row.Cells(28).Value + (row.Cells(29).Value * nVlrResto))
                            vl_bruto = row.Cells(12).Value * nVlrResto
                            vl_liq = vl_bruto - vl_desc
                            ' Running sum of net returned value. The refund line further down uses
                            ' LiquidoLabel instead of this sum.
                            nVlrDevolvido = nVlrDevolvido + vl_liq
                            sMsg = sMsg & objSTR.PadR(row.Cells(2).Value, 15, " ") & objSTR.PadR(row.Cells(3).Value, iTamCol - 15, " ") & "|" & _
                                   objSTR.PadL(objAUX.FormatDec(vl_liq / nVlrResto, ProPublicas.iCasasVlr), 13, " ") & " x " & _
                                   objSTR.PadR(objAUX.FormatDec(row.Cells(14).Value, ProPublicas.iCasasQtd), 9, " ") & _
                                   objSTR.PadL(objAUX.FormatDec(vl_liq, ProPublicas.iCasasVlr), 15, " ") & "|"
                        End If
                    Next
                    ' Closing rule under the item list, followed by a blank line.
                    sMsg = sMsg & objSTR.PadR(String.Empty, iTamCol, "-") & "||"
                    ' Inclusao do valor da devolucao na NF de devolucao
                    Dim vl_dev As Decimal = 0.00
                    ' An empty box counts as zero.
                    If VlrDescCxTextBox.Text.Trim <> String.Empty Then vl_dev = VlrDescCxTextBox.Text
                    ' The cashier discount line is printed only when that discount is positive.
                    If vl_dev > 0 Then
                        sMsg = sMsg & objSTR.PadR("Desconto Caixa", 27, ".") & "$" & objSTR.PadL(objAUX.FormatDec(vl_dev, ProPublicas.iCasasVlr), iTamCol - 28, " ") & "|"
                    End If
                    ' Refund = net total label minus cashier discount. Example: 150.00 net with
                    ' 10.00 cashier discount prints 140.00.
                    sMsg = sMsg & objSTR.PadR("Valor da Devolucao", 27, ".") & "$" & objSTR.PadL(objAUX.FormatDec(CDbl(LiquidoLabel.Text) - vl_dev, ProPublicas.iCasasVlr), iTamCol - 28, " ") & "||"
                    ' Mensagem de devolucao
                    sMsg = sMsg & objSTR.PadC(String.Empty, iTamCol, "-") & "||"
                    sMsg = sMsg & objSTR.PadC("******** DEVOLUCAO ********", iTamCol, " ") & "||"
                    ' The on-account block needs both a positive dPrazo and a loaded client row.
                    If dPrazo > 0 AndAlso TorneRia.publica.oCliDataRow IsNot Nothing Then
                        sMsg = sMsg & objSTR.PadC("******** A Prazo ********", iTamCol, " ") & "|"
                        sMsg = sMsg & objSTR.PadR("A Devolver", 27, ".") & "$" & objSTR.PadL(objAUX.FormatDec(dPrazo, ProPublicas.iCasasVlr), iTamCol - 28, " ") & "||"
                        sMsg = sMsg & objSTR.PadC(String.Empty, iTamCol, "-") & "||"
                    End If

                    ' The promotional and footer message calls run before the loop below, which
                    ' appends every entry of _aMsgPromocional as its own line. Option "9" gets "S"
                    ' only when part of the return is on account.
                    FuncoesClass.MontaMsgPromocional("C", "", String.Empty, "F")
                    FuncoesClass.MsgGeralPromocional("6", Nothing, Nothing, "S" & "|" & _sEnderecoDependente, "F")
                    FuncoesClass.MsgGeralPromocional("1", _drCaixa, _drVendedor, _strOrcamento.sNRO_ORCAMENTO, "F")
                    FuncoesClass.MsgGeralPromocional("9", Nothing, Nothing, IIf(dPrazo > 0, "S", "N"), "F")
                    For i As Integer = 0 To FuncoesClass._aMsgPromocional.Length - 1
                        sMsg = sMsg & FuncoesClass._aMsgPromocional(i).sMensagem & "|"
                    Next
                ' The delivery case replaces sMsg entirely, dropping the company header, and turns
                ' each line feed of the delivery layout into the "|" separator.
                Case "E"
                    ' mensagem para nota de entrega
                    sMsg = MontaLayOutEntrega().Replace(Chr(10), "|")
                ' The order body shows items, or only totals for simplified tickets, then the
                ' payment summary, the access key and the footer messages.
                Case "P" ' pedido
                    ' Items are itemised only when a client is loaded and its simplified-ticket
                    ' flag is not "S". With no client, or with the flag set, only the gross total
                    ' is accumulated.
                    If Not TorneRia.publica.oCliDataRow Is Nothing AndAlso Not TorneRia.publica.oCliDataRow.Item("FLAG_TICKET_SIMPLIFICADO").ToString = "S" Then
                        sMsg = sMsg & objSTR.PadR(String.Empty, iTamCol, "-") & "|" & _
                               objSTR.PadR("Codigo", 15, " ") & objSTR.PadR("Descricao", 25, " ") & "|" & _
                               objSTR.PadR("V.Unitario", 13, " ") & "   " & objSTR.PadR("Qtde", 9, " ") & objSTR.PadL("Valor", 15, " ") & "|" & objSTR.PadR(String.Empty, iTamCol, "-") & "|"

                        For i = 0 To ProdutoDataGridView.Rows.Count - 1
                            Dim row = ProdutoDataGridView.Rows(i)
                            If Convert.ToString(row.Cells(14).Value) <> String.Empty AndAlso _
                               Not row.Cells(14).Value <= 0 AndAlso Not row.Cells(7).Value = "C" Then
                                nVlrResto = row.Cells(14).Value
                                ' Gross line value = unit price (column 12) × quantity (column
                                ' 14).
                                nVlrTot = row.Cells(12).Value * nVlrResto

                                Dim nTotalSemDescItem As Decimal
                                Dim dVlrDesc As Decimal
                                Dim dPerDesc As Decimal

                                ' Column 30 holds the item total before its discount. A null,
                                ' DBNull or blank cell counts as 0, which later suppresses the
                                ' discount line.
                                If row.Cells(30).Value IsNot Nothing AndAlso row.Cells(30).Value IsNot DBNull.Value AndAlso row.Cells(30).Value.ToString.Trim <> String.Empty Then
                                    nTotalSemDescItem = CDec(row.Cells(30).Value)
                                Else
                                    nTotalSemDescItem = 0.0
                                End If

                                ' Column 21 is the item discount amount, used only when it is
                                ' present and positive.
                                If row.Cells(21).Value IsNot Nothing AndAlso row.Cells(21).Value IsNot DBNull.Value AndAlso row.Cells(21).Value.ToString.Trim <> String.Empty AndAlso row.Cells(21).Value > 0 Then
                                    dVlrDesc = CDec(row.Cells(21).Value)
                                    If nTotalSemDescItem <> 0 Then
                                        ' Percentage rounded to 2 places. Example: a discount of 5
                                        ' on 50 gives 10.00. A zero base gives 0 instead of
                                        ' dividing.
                                        dPerDesc = objAUX.FormatDec(100 * (dVlrDesc / nTotalSemDescItem), 2)
                                    Else
                                        dPerDesc = 0.0
                                    End If
                                Else
                                    dVlrDesc = 0.0
                                    dPerDesc = 0.0
                                End If

                                sMsg = sMsg & objSTR.PadR(row.Cells(2).Value, 15, " ") & objSTR.PadR(row.Cells(3).Value, iTamCol - 15, " ") & "|" &
                                       objSTR.PadL(objAUX.FormatDec(row.Cells(12).Value, ProPublicas.iCasasVlr), 13, " ") & " x " & _
                                       objSTR.PadR(objAUX.FormatDec(row.Cells(14).Value, ProPublicas.iCasasQtd), 9, " ") & _
                                       objSTR.PadL(objAUX.FormatDec(nVlrTot, ProPublicas.iCasasVlr), 15, " ") & "|"


                                ' The "Pagto" line with the percentage and amount appears only
                                ' when both the pre-discount total and the discount are positive.
                                If nTotalSemDescItem > 0 AndAlso dVlrDesc > 0 Then
                                    sMsg = sMsg & "Pagto   " & objSTR.PadL(objAUX.FormatDec(nTotalSemDescItem, ProPublicas.iCasasVlr), 11, " ") & " D[" & objSTR.PadL(objAUX.FormatDec(dPerDesc, 2), 5, " ") & "]" & objSTR.PadL(objAUX.FormatDec(dVlrDesc, ProPublicas.iCasasVlr), 12, " ") & "|"
                                End If


                                ' nVlrPgtoCx ends as the gross sum of every kept row. The summary
                                ' compares it with the net label.
                                nVlrPgtoCx = nVlrPgtoCx + nVlrTot
                            End If
                        Next
                    Else
                        ' Simplified path: same row filter and gross sum as above, with nothing
                        ' printed per item.
                        For i = 0 To ProdutoDataGridView.Rows.Count - 1
                            Dim row = ProdutoDataGridView.Rows(i)
                            If Convert.ToString(row.Cells(14).Value) <> String.Empty AndAlso _
                               Not row.Cells(14).Value <= 0 AndAlso Not row.Cells(7).Value = "C" Then
                                nVlrResto = row.Cells(14).Value
                                nVlrTot = row.Cells(12).Value * nVlrResto
                                nVlrPgtoCx = nVlrPgtoCx + nVlrTot
                            End If
                        Next
                    End If

                    sMsg = sMsg & objSTR.PadR(String.Empty, iTamCol, "-") & "||"

                    ' Discount = gross sum − net label, and paid now = net − dPrazo. Example:
                    ' gross 120, net 100, dPrazo 30 gives Desconto 20, Pago 70 and A Pagar 30.
                    nVlrLiq = CDec(LiquidoLabel.Text)
                    nVlrDesc = CDec(nVlrPgtoCx) - CDec(nVlrLiq)
                    nVlrDescPerc = (nVlrDesc / nVlrPgtoCx) * 100
                    nVlrFina = nVlrLiq - dPrazo
                    Total = nVlrFina
                    sMsg = sMsg & objSTR.PadR("Compra   $", 25, ".") & objSTR.PadL(objAUX.FormatDec(nVlrPgtoCx, ProPublicas.iCasasVlr), iTamCol - 25, " ") & "|"
                    ' The Desconto and Pago lines are printed only when positive. The A Pagar line
                    ' and the "A Prazo" banner are always printed for orders.
                    If nVlrDesc > 0 Then
                        sMsg = sMsg & objSTR.PadR("Desconto $", 25, ".") & objSTR.PadL(objAUX.FormatDec(nVlrDesc, ProPublicas.iCasasVlr), iTamCol - 25, " ") & "|"
                    End If
                    If nVlrFina > 0 Then
                        sMsg = sMsg & objSTR.PadR("Pago   $", 25, ".") & objSTR.PadL(objAUX.FormatDec(nVlrFina, ProPublicas.iCasasVlr), iTamCol - 25, " ") & "|"
                    End If
                    sMsg = sMsg & objSTR.PadR("A Pagar  $", 25, ".") & objSTR.PadL(objAUX.FormatDec(dPrazo, ProPublicas.iCasasVlr), iTamCol - 25, " ") & "||" & objSTR.PadC("*** A Prazo ***", iTamCol, " ") & "|"


                    ' Imprimir chave de acesso tambem no pedido
                    sChaveAcesso = FormataChaveAcesso(_strNfce.sChaveAcesso)
                    ' The access key is printed on the order the same way as on the cancellation:
                    ' two centered lines.
                    sMsg = sMsg & objSTR.PadC("CHAVE DE ACESSO", iTamCol, " ") & "|"
                    iPosCarac = objSTR.At(" ", sChaveAcesso, 6)
                    If iPosCarac > 0 Then
                        sMsg = sMsg & objSTR.PadC(sChaveAcesso.Substring(0, iPosCarac).Trim, iTamCol, " ") & "|" & objSTR.PadC(sChaveAcesso.Substring(iPosCarac).Trim, iTamCol, " ") & "|"
                    Else
                        sMsg = sMsg & objSTR.PadC(sChaveAcesso.Substring(0, 22), iTamCol, " ") & "|" & objSTR.PadC(sChaveAcesso.Substring(22, 22), iTamCol, " ") & "|"
                    End If


                    ' Monta mensagem
                    FuncoesClass.MontaMsgPromocional("C", "", String.Empty, "F")
                    FuncoesClass.MsgGeralPromocional("6", Nothing, Nothing, "S" & "|" & _sEnderecoDependente, "F")
                    FuncoesClass.MsgGeralPromocional("8", Nothing, Nothing, _sMsgEconomiaCupom & "|" & _dVlrDescTotalVenda.ToString, "F")
                    FuncoesClass.MsgGeralPromocional("1", _drCaixa, _drVendedor, _strOrcamento.sNRO_ORCAMENTO, "F")
                    FuncoesClass.MsgGeralPromocional("9", Nothing, Nothing, "S", "F")
                    For i As Integer = 0 To FuncoesClass._aMsgPromocional.Length - 1
                        sMsg = sMsg & FuncoesClass._aMsgPromocional(i).sMensagem & "|"
                    Next
                ' sQuitacao is compared at run time, after the literal cases. The settlement body
                ' shows the settled title items, or a one-line title summary, then the debt totals
                ' and the client.
                Case sQuitacao ' Recebimento
                    sCupomQtc = "1"
                    ' The caller's iViasAux is discarded. The copy count is taken from "Qt Cupom
                    ' QTC" in online.ini, with "1" preloaded into the variable passed to VarIni.
                    iViasAux = 0
                    objINI.VarIni("Geral", "Qt Cupom QTC", sCupomQtc, IO.Path.Combine(CurDir(), "online.ini"), "RW")
                    ' TryParse leaves 0 on non-numeric text, and the check below raises anything
                    ' under 1 to 1.
                    Integer.TryParse(sCupomQtc, iViasAux)
                    If iViasAux < 1 Then
                        iViasAux = 1
                    End If
                    sCupomQtc = ""
                    ' When the "CUPOM QUITACAO" key reads "S", the parts of the settlement
                    ' calculation are shown in a message box before printing.
                    objINI.VarIni("CHECKOUT", "CUPOM QUITACAO", sCupomQtc, CurDir() & "\Online.INI", "R")
                    ' An empty cashier discount box is set to "0" on screen so the conversion in
                    ' the next line gets a number.
                    If VlrDescCxTextBox.Text = String.Empty Then VlrDescCxTextBox.Text = "0"
                    ' Current debt = debt + interest − (paid + discount + cashier discount −
                    ' surcharge). Example: 100 + 5 − (60 + 10 + 2 − 3) = 36.
                    Dim nvlrimpresso As Decimal = TorneRia.publica.oDadosCli.cliDebito + oTitulo.ValorJuros - (oTitulo.valorPgt + oTitulo.ValorDesconto + CDec(objAUX.FormatDec(VlrDescCxTextBox.Text, 2)) - oTitulo.ValorAcrescimo)
                    If sCupomQtc.ToUpper = "S" Then
                        MessageBox.Show(Me, "Valor Pago " & oTitulo.valorPgt.ToString & " + " & vbCrLf & "Valor Desconto " & oTitulo.ValorDesconto.ToString & " + " & vbCrLf & "Valor Juros " & oTitulo.ValorJuros.ToString & " + " & vbCrLf & "Valor Desc Caixa " & VlrDescCxTextBox.Text & " - " & vbCrLf & "Valor Acrescimo " & oTitulo.ValorAcrescimo.ToString, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    sMsg = sMsg & objSTR.PadR(drEmpresa("DSC_FANTASIA").ToString.Trim, iTamCol, " ") & "|" & _
                            objSTR.PadR(String.Empty, iTamCol, "-") & "|"

                    ' Imprimindo as baixas quitadas
                    ' -----------------------------

                    If Not TorneRia.publica.oCliDataRow Is Nothing AndAlso Not TorneRia.publica.oCliDataRow.Item("FLAG_TICKET_SIMPLIFICADO").ToString = "S" Then
                        ' Item detail needs both the server data load and the title item lookup to
                        ' succeed. If either fails, the body goes straight to the totals.
                        If ProPublicas.VerDadosInicial(Me, xConex, xObj, False, False, ProPublicas.sCodLoja, False, True, False, Auxiliar.TipoConexao.Servidor, False) AndAlso ProPublicas.VerificaItensTitulo(xObj,
                                        TorneRia.Publicas.oTitulo.nroTitulo,
                                        TorneRia.Publicas.oTitulo.codCliente,
                                        TorneRia.Publicas.oTitulo.dtaGeracao,
                                        dtTitulo, dtVendas) Then
                            For i As Integer = 0 To dtVendas.Rows.Count - 1
                                ' For each sale of the title, picks the title rows with the same
                                ' movement number, store and date (as DToS text), ordered by
                                ' IDE_SEQFIS.
                                drName = dtTitulo.Select("NRO_MOVIMENTACAO = '" & dtVendas.Rows(i)("NRO_VENDA") & "' AND " & _
                                                             "COD_LOJA = '" & dtVendas.Rows(i)("COD_LOJA") & "' AND " & _
                                                             "DTA_MOVIMENTACAO = '" & _oData.DToS(CDate(dtVendas.Rows(i)("DTA_HRA_VENDA"))) & "'", "IDE_SEQFIS")
                                ' So imprime se existir baixas
                                If drName.Length > 0 Then
                                    ' The sale header shows the sale date and its PER_FATURA
                                    ' percentage.
                                    sMsg = sMsg & objSTR.PadR("Venda", 13, " ") & _
                                          objSTR.PadR(_oData.DToC(CDate(dtVendas.Rows(i)("DTA_HRA_VENDA"))), 13, " ") & _
                                          objSTR.PadR(objAUX.FormatDec(dtVendas.Rows(i)("PER_FATURA"), 2) & "%", 14, " ") & "|"

                                    For v As Integer = 0 To drName.Length - 1
                                        sMsg = sMsg & objSTR.PadR(drName(v)("COD_PRODUTO"), 14, " ") & _
                                            objSTR.PadR(drName(v)("DSC_PRODUTO"), 26, " ") & "|"
                                        ' Each item takes two lines: code and description, then
                                        ' unit value, quantity and their product.
                                        sMsg = sMsg & objSTR.PadR(objAUX.FormatDec(drName(v)("VLR_ITEM"), ProPublicas.iCasasVlr), 13, " ") & _
                                            objSTR.PadR(objAUX.FormatDec(drName(v)("QTD_PEDIDO"), ProPublicas.iCasasQtd), 13, " ") & _
                                            objSTR.PadR(objAUX.FormatDec(drName(v)("VLR_ITEM") * drName(v)("QTD_PEDIDO"), ProPublicas.iCasasVlr), 14, " ") & "|"
                                        ' A third "Liquido"/"Desc." line is added only for items
                                        ' with a positive total discount.
                                        If drName(v)("VLR_DESC_TOTAL") > 0 Then
                                            sMsg = sMsg & "Liquido " & _
                                                    objSTR.PadR(objAUX.FormatDec(drName(v)("VLR_LIQUIDO"), ProPublicas.iCasasVlr), 12, " ") & " Desc. " & _
                                                    objSTR.PadR(objAUX.FormatDec(drName(v)("VLR_DESC_TOTAL"), 2), 13, " ") & "|"
                                        End If
                                    Next
                                End If
                            Next
                            sMsg = sMsg & "|"
                        End If
                    Else


                        ' The simplified settlement prints a single row with the title number, due
                        ' date and total value.
                        sMsg = sMsg & objSTR.PadR("Titulo", 16, " ") & _
                                        objSTR.PadR("Data", 11, " ") & _
                                        objSTR.PadR("Valor", 13, " ") & "|" & _
                                        objSTR.PadR(TorneRia.Publicas.oTitulo.nroTitulo, 15, " ") & " " & _
                                        objSTR.PadR(_oData.SToC(TorneRia.Publicas.oTitulo.dtaVenc), 10, " ") & " " & _
                                        objSTR.PadR(objAUX.FormatDec(TorneRia.Publicas.oTitulo.valorTotal, ProPublicas.iCasasVlr), 13, " ") & "||"

                    End If

                    ' The footer shows the debt before payment, the amount paid, the recalculated
                    ' current debt, the client and the non-fiscal notice.
                    sMsg = sMsg & objSTR.PadR(String.Empty, iTamCol, "-") & "|" & _
                            objSTR.PadR("Debito", 23, ".") & "$" & objSTR.PadL(objAUX.FormatDec(TorneRia.publica.oDadosCli.cliDebito, ProPublicas.iCasasVlr), iTamCol - 24, " ") & "|" & _
                            objSTR.PadR("Quitado", 23, ".") & "$" & objSTR.PadL(objAUX.FormatDec(TorneRia.Publicas.oTitulo.valorPgt, ProPublicas.iCasasVlr), iTamCol - 24, " ") & "|" & _
                            objSTR.PadR("Debito Atual", 23, ".") & "$" & objSTR.PadL(objAUX.FormatDec(nvlrimpresso, ProPublicas.iCasasVlr), iTamCol - 24, " ") & "||" & _
                            objSTR.PadR("Cliente " & TorneRia.publica.oCliDataRow.Item("COD_CLIENTE") & " - " & TorneRia.publica.oCliDataRow.Item("NOME_FANTASIA"), iTamCol, " ") & "||" & _
                            objSTR.PadC("******** NAO E DOCUMENTO FISCAL ********", iTamCol, " ") & "|"

                ' The caller's text is appended as given, followed by a separator.
                Case "T"
                    sMsg = sMsg & sMsgTef & "|"
                Case Else
                    ' Any other type takes the caller's text with each CRLF converted into the "|"
                    ' separator.
                    sMsg = sMsg & sMsgTef.Replace(Chr(13) & Chr(10), "|")
            End Select

            ' The print date and time are appended right-aligned. The check matters mainly for the
            ' delivery case, where sMsg comes only from the delivery layout.
            If Not String.IsNullOrEmpty(sMsg) Then
                sMsg = sMsg & objSTR.PadL(_oData.DToCT(Conexao.Util.PegaData), iTamCol, " ") & "|"
            End If

            ' Orders use the form's _iVias. "T" uses iViasAux when it is positive, otherwise
            ' QTD_VIAS_CUPOM when that is numeric and above 1. Other types use iViasAux only when
            ' it is above 1. All fall back to 1; for example, "T" with iViasAux 0 and
            ' QTD_VIAS_CUPOM 3 prints 3 copies.
            If sTipo = "P" Then
                iVias = _iVias
            ElseIf sTipo = "T" Then
                If iViasAux > 0 Then
                    iVias = iViasAux
                ElseIf objAUX.TestNumeroInt(_drCaixa("QTD_VIAS_CUPOM")) AndAlso _drCaixa("QTD_VIAS_CUPOM") > 1 Then
                    iVias = _drCaixa("QTD_VIAS_CUPOM")
                End If
            Else
                If iViasAux > 1 Then
                    iVias = iViasAux
                End If
            End If

            ' Imprimindo o cupom gerencial
            ' ----------------------------

            ' Variaveis de impressora
            ImpressoraFiscal.Nfce.oTela = Me
            ImpressoraFiscal.Nfce._sTerminal = _drCaixa("COD_TERMINAL").ToString.Trim
            ImpressoraFiscal.Nfce._sNumSerie = _drCaixa("NRO_SERIE").ToString.Trim

            ' Verifica as Impressora
            objLogERR.LogSimples($"{vbTab}>> VerificaImpressora")
            ' When the printer check fails, the error is shown and the function returns False; the
            ' Finally block still closes the alert.
            If Not ImpressoraFiscal.Nfce.VerificaImpressora(sMsgErro, False) Then
                MessageBox.Show(Me, sMsgErro, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
            objLogERR.LogSimples($"{vbTab}<< VerificaImpressora")

            sMsgErro = String.Empty
            ' Nothing is sent for an empty message, so the result stays False.
            If sMsg <> String.Empty Then
                objLogERR.LogSimples($"{vbTab}>> Nfce.TextoLivre")
                Select Case sTipo
                    Case "P", "T", sQuitacao
                        ' Copies are printed one by one, and the loop stops at the first failure
                        ' so the result reflects that copy.
                        For x As Integer = 0 To iVias - 1
                            CupomGerencialNfce = ImpressoraFiscal.Nfce.TextoLivre(sMsg, sMsgErro, _drCaixa("IDE_PORTA").ToString)
                            If Not CupomGerencialNfce Then Exit For
                        Next
                    Case Else
                        ' Cancellation, return, delivery and unmatched types print exactly one
                        ' copy.
                        CupomGerencialNfce = ImpressoraFiscal.Nfce.TextoLivre(sMsg, sMsgErro, _drCaixa("IDE_PORTA").ToString)
                End Select
                objLogERR.LogSimples($"{vbTab}<< Nfce.TextoLivre")
            End If

            ' A message returned by the printer is shown as information, and the result already
            ' set by TextoLivre is kept.
            If sMsgErro <> String.Empty Then
                MessageBox.Show(Me, sMsgErro, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ' Any exception is shown, recorded as an occurrence of type "K" against the billing
            ' date, store, sale number and user, and the function returns False.
            MessageBox.Show(Me, ex.Message, $"Erro {NameOf(CupomGerencialNfce)}", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Conexao.Util.Registra_Ocor($"Erro {NameOf(CupomGerencialNfce)}{vbCrLf}{ex.Message}", _oData.DToS(drEmpresa("DTA_FATURAMENTO")), ProPublicas.sCodLoja, "K", NroVendaTextBox.Text, ProPublicas.sUser, _oComandoLocal.Connection)
            CupomGerencialNfce = False
        Finally
            ' Runs on every exit path, so the alert never stays open and the exit log always
            ' records the final result.
            Auxiliar.FechaShow(_oMsg)
            objLogERR.LogSimples($"<< {NameOf(CupomGerencialNfce)}: {CupomGerencialNfce.ToString}")
        End Try
    End Function
End Class
