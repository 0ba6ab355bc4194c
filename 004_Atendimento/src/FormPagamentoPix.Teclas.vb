' Keyboard handling and helper routines for a payment form that splits a sale's net amount across
' seven payment-method text boxes: money, PIX, other, term, card, online card and cheque. Arrow,
' Tab and Enter keys in any box are routed through the oTextBoxes2 list, which pairs each box with
' its current payment method. From there they reach ValidarPagamento, AtualizaCampo and
' VerificaFocus, and Delete is forwarded to Valor_KeyPress. The shared state is the remaining
' amount _dFalta, the registered payments in _dtPagamento, the net total _strPgto.dLiquido and the
' loaded client row oCliDataRow. The flags _bPopKeyAll and bValidandoPagamento stop the key
' handlers while they are set. VerificaTroco splits an overpayment into change, ZeraValores clears
' a cash-register totals record, and Escape or F9 on the form asks to abandon the payment.
Imports Acesso.Conexao
Imports Auxiliares
Imports Auxiliares.clsST.TipoRetorno
Imports Almevik
Imports Almevik.ApoBancoDeDados
Imports Almevik.ApoFilial
Imports Almevik.ApoOperacao
Imports Almevik.ApoPromocao
Imports Almevik.WS_DBA
Imports Almevik.MontaReceita
Imports PBM
Imports TorneRia
Imports TorneRia.DadosDoUsuario
Imports TorneRia.publica
Imports Identificacao
Imports Identificacao.clsIdentificacao
Imports Integracao
Imports Integracao.integraPDV
Imports ImpressoraFiscal
Imports ImpressoraFiscal.BemaMfD
Imports ClassSAT.Sat
Imports ClassNota
Imports clsTEF
Imports Quitacao
Imports Entregas
Imports Boleto
Imports System.Windows.Forms
Imports ZenreRa
Imports clsBarrasQrCode
Imports Administracao.Eventos
Imports GeraPaf
Imports GeraPaf.VersaoPAF
Imports PDVVUF
Imports ClassPrint
Imports clsBalanca
Imports System.Data
Imports System.Windows.Forms.DialogResult

Partial Public Class FormPagamentoPix
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Moves the still-unpaid amount into the next usable payment box after the one tied to iPgto.
    ''' The first enabled box in that method's fixed order gets the value, focus and full text
    ''' selection. Nothing happens when the remaining amount rounds to zero or less, when every
    ''' candidate box is disabled, or when iPgto is a method with no Case here, such as Convenio or
    ''' Crediario.
    ''' </summary>
    Private Sub VerificaFocusUp(ByVal iPgto As MeioPagamento)
        Dim dVlr As Decimal = 0
        Try
            ' _dFalta is rounded to two places by objAUX.FormatDec, and each Case below computes
            ' it the same way, so every branch compares and writes the same figure.
            dVlr = objAUX.FormatDec(_dFalta, 2, True)
            Select Case iPgto
                ' From the money box the order is PIX, other, term, online card, card, cheque; the
                ' money box itself is never a target here.
                Case MeioPagamento.Dinheiro
                    dVlr = objAUX.FormatDec(_dFalta, 2, True)
                    If dVlr > 0 Then
                        If PixTextBox.Enabled Then
                            ' Assigning the Decimal to Text converts it implicitly, so the box
                            ' shows the number in the current culture's format, for example with a
                            ' comma separator under a Portuguese culture.
                            PixTextBox.Text = dVlr
                            PixTextBox.Select()
                            ' Select gives the box focus and SelectAll highlights the whole value,
                            ' so the operator's next keystroke replaces the suggested amount
                            ' instead of appending to it.
                            PixTextBox.SelectAll()
                        ElseIf OutrosTextBox.Enabled Then
                            OutrosTextBox.Text = dVlr
                            OutrosTextBox.Select()
                            OutrosTextBox.SelectAll()
                        ElseIf PrazoTextBox.Enabled Then
                            PrazoTextBox.Text = dVlr
                            PrazoTextBox.Select()
                            PrazoTextBox.SelectAll()
                        ElseIf CartaoOnTextBox.Enabled Then
                            CartaoOnTextBox.Text = dVlr
                            CartaoOnTextBox.Select()
                            CartaoOnTextBox.SelectAll()
                        ElseIf CartaoTextBox.Enabled Then
                            CartaoTextBox.Text = dVlr
                            CartaoTextBox.Select()
                            CartaoTextBox.SelectAll()
                        ElseIf ChequeTextBox.Enabled Then
                            ChequeTextBox.Text = dVlr
                            ChequeTextBox.Select()
                            ChequeTextBox.SelectAll()
                        End If
                    End If

                ' From the card box the search starts at cheque and wraps through money, other,
                ' PIX, term and online card.
                Case MeioPagamento.Cartao
                    dVlr = objAUX.FormatDec(_dFalta, 2, True)
                    If dVlr > 0 Then
                        If ChequeTextBox.Enabled Then
                            ChequeTextBox.Text = dVlr
                            ChequeTextBox.Select()
                            ChequeTextBox.SelectAll()
                        ElseIf DinheiroTextBox.Enabled Then
                            DinheiroTextBox.Text = dVlr
                            DinheiroTextBox.Select()
                            DinheiroTextBox.SelectAll()
                        ElseIf OutrosTextBox.Enabled Then
                            OutrosTextBox.Text = dVlr
                            OutrosTextBox.Select()
                            OutrosTextBox.SelectAll()
                        ElseIf PixTextBox.Enabled Then
                            PixTextBox.Text = dVlr
                            PixTextBox.Select()
                            PixTextBox.SelectAll()
                        ElseIf PrazoTextBox.Enabled Then
                            PrazoTextBox.Text = dVlr
                            PrazoTextBox.Select()
                            PrazoTextBox.SelectAll()
                        ElseIf CartaoOnTextBox.Enabled Then
                            CartaoOnTextBox.Text = dVlr
                            CartaoOnTextBox.Select()
                            CartaoOnTextBox.SelectAll()
                        End If
                    End If

                ' From cheque the order is money, other, PIX, term, online card, card.
                Case MeioPagamento.Cheque
                    dVlr = objAUX.FormatDec(_dFalta, 2, True)
                    If dVlr > 0 Then
                        If DinheiroTextBox.Enabled Then
                            DinheiroTextBox.Text = dVlr
                            DinheiroTextBox.Select()
                            DinheiroTextBox.SelectAll()
                        ElseIf OutrosTextBox.Enabled Then
                            OutrosTextBox.Text = dVlr
                            OutrosTextBox.Select()
                            OutrosTextBox.SelectAll()
                        ElseIf PixTextBox.Enabled Then
                            PixTextBox.Text = dVlr
                            PixTextBox.Select()
                            PixTextBox.SelectAll()
                        ElseIf PrazoTextBox.Enabled Then
                            ' Focus is set before the text here, but SelectAll still runs last, so
                            ' the new value ends up fully selected just as in the other branches.
                            PrazoTextBox.Select()
                            PrazoTextBox.Text = dVlr
                            PrazoTextBox.SelectAll()
                        ElseIf CartaoOnTextBox.Enabled Then
                            CartaoOnTextBox.Text = dVlr
                            CartaoOnTextBox.Select()
                            CartaoOnTextBox.SelectAll()
                        ElseIf CartaoTextBox.Enabled Then
                            CartaoTextBox.Text = dVlr
                            CartaoTextBox.Select()
                            CartaoTextBox.SelectAll()
                        End If
                    End If

                ' TEF leaves out only CartaoOnTextBox, so that is the box this case treats as its
                ' own; the search starts at the card box.
                Case MeioPagamento.TEF
                    dVlr = objAUX.FormatDec(_dFalta, 2, True)
                    If dVlr > 0 Then
                        If CartaoTextBox.Enabled Then
                            CartaoTextBox.Text = dVlr
                            CartaoTextBox.Select()
                            CartaoTextBox.SelectAll()
                        ElseIf ChequeTextBox.Enabled Then
                            ChequeTextBox.Text = dVlr
                            ChequeTextBox.Select()
                            ChequeTextBox.SelectAll()
                        ElseIf DinheiroTextBox.Enabled Then
                            DinheiroTextBox.Text = dVlr
                            DinheiroTextBox.Select()
                            DinheiroTextBox.SelectAll()
                        ElseIf OutrosTextBox.Enabled Then
                            OutrosTextBox.Text = dVlr
                            OutrosTextBox.Select()
                            OutrosTextBox.SelectAll()
                        ElseIf PixTextBox.Enabled Then
                            PixTextBox.Text = dVlr
                            PixTextBox.Select()
                            PixTextBox.SelectAll()
                        ElseIf PrazoTextBox.Enabled Then
                            PrazoTextBox.Text = dVlr
                            PrazoTextBox.Select()
                            PrazoTextBox.SelectAll()
                        End If
                    End If

                ' From the term box the search starts at online card and ends at PIX.
                Case MeioPagamento.Prazo
                    dVlr = objAUX.FormatDec(_dFalta, 2, True)
                    If dVlr > 0 Then
                        If CartaoOnTextBox.Enabled Then
                            CartaoOnTextBox.Text = dVlr
                            CartaoOnTextBox.Select()
                            CartaoOnTextBox.SelectAll()
                        ElseIf CartaoTextBox.Enabled Then
                            CartaoTextBox.Text = dVlr
                            CartaoTextBox.Select()
                            CartaoTextBox.SelectAll()
                        ElseIf ChequeTextBox.Enabled Then
                            ChequeTextBox.Text = dVlr
                            ChequeTextBox.Select()
                            ChequeTextBox.SelectAll()
                        ElseIf DinheiroTextBox.Enabled Then
                            DinheiroTextBox.Text = dVlr
                            DinheiroTextBox.Select()
                            DinheiroTextBox.SelectAll()
                        ElseIf OutrosTextBox.Enabled Then
                            OutrosTextBox.Text = dVlr
                            OutrosTextBox.Select()
                            OutrosTextBox.SelectAll()
                        ElseIf PixTextBox.Enabled Then
                            PixTextBox.Text = dVlr
                            PixTextBox.Select()
                            PixTextBox.SelectAll()
                        End If
                    End If

                ' From other the search goes term, online card, card, cheque, money, and only then
                ' PIX.
                Case MeioPagamento.Outros
                    dVlr = objAUX.FormatDec(_dFalta, 2, True)
                    If dVlr > 0 Then
                        If PrazoTextBox.Enabled Then
                            PrazoTextBox.Text = dVlr
                            PrazoTextBox.Select()
                            PrazoTextBox.SelectAll()
                        ElseIf CartaoOnTextBox.Enabled Then
                            CartaoOnTextBox.Text = dVlr
                            CartaoOnTextBox.Select()
                            CartaoOnTextBox.SelectAll()
                        ElseIf CartaoTextBox.Enabled Then
                            CartaoTextBox.Text = dVlr
                            CartaoTextBox.Select()
                            CartaoTextBox.SelectAll()
                        ElseIf ChequeTextBox.Enabled Then
                            ChequeTextBox.Text = dVlr
                            ChequeTextBox.Select()
                            ChequeTextBox.SelectAll()
                        ElseIf DinheiroTextBox.Enabled Then
                            DinheiroTextBox.Text = dVlr
                            DinheiroTextBox.Select()
                            DinheiroTextBox.SelectAll()
                        ElseIf PixTextBox.Enabled Then
                            PixTextBox.Text = dVlr
                            PixTextBox.Select()
                            PixTextBox.SelectAll()
                        End If
                    End If

                ' From PIX the search goes other, term, online card, card, cheque and money last.
                Case MeioPagamento.PIX
                    dVlr = objAUX.FormatDec(_dFalta, 2, True)
                    If dVlr > 0 Then
                        If OutrosTextBox.Enabled Then
                            OutrosTextBox.Text = dVlr
                            OutrosTextBox.Select()
                            OutrosTextBox.SelectAll()
                        ElseIf PrazoTextBox.Enabled Then
                            PrazoTextBox.Text = dVlr
                            PrazoTextBox.Select()
                            PrazoTextBox.SelectAll()
                        ElseIf CartaoOnTextBox.Enabled Then
                            CartaoOnTextBox.Text = dVlr
                            CartaoOnTextBox.Select()
                            CartaoOnTextBox.SelectAll()
                        ElseIf CartaoTextBox.Enabled Then
                            CartaoTextBox.Text = dVlr
                            CartaoTextBox.Select()
                            CartaoTextBox.SelectAll()
                        ElseIf ChequeTextBox.Enabled Then
                            ChequeTextBox.Text = dVlr
                            ChequeTextBox.Select()
                            ChequeTextBox.SelectAll()
                        ElseIf DinheiroTextBox.Enabled Then
                            DinheiroTextBox.Text = dVlr
                            DinheiroTextBox.Select()
                            DinheiroTextBox.SelectAll()
                        End If
                    End If
            End Select
        Catch ex As Exception
            ' Any failure is replaced by a new exception whose message is just the method name,
            ' with no inner exception attached.
            Throw New Exception("VerificaFocusUp")
        End Try
    End Sub
    ''' <summary>
    ''' Checks whether a new payment dVlrPgt would push the paid total past the net amount. If it
    ''' would, dVlrTroco gets the excess and dVlrPgt is cut down to what was still owed. Example:
    ''' net 50, earlier rows 30, new payment 40 gives a total of 70, so dVlrTroco becomes 20 and
    ''' dVlrPgt becomes 20. When the total is at or under the net amount, neither argument is
    ''' written, so the caller must start dVlrTroco at its own default.
    ''' </summary>
    Private Sub VerificaTroco(ByRef dVlrPgt As Decimal, ByRef dVlrTroco As Decimal)
        Dim row As DataRow
        Dim dVlrTotal As Decimal
        Dim dVlrTotalSemTroco As Decimal
        Try
            ' Both sums start from the same earlier payment rows; only dVlrTotal later includes
            ' the new amount, so dVlrTotalSemTroco stays the amount already covered. A DBNull in
            ' VLR_PAGAMENTO makes Convert.ToDecimal throw, which surfaces through the Catch below.
            For i As Integer = 0 To _dtPagamento.Rows.Count - 1
                row = _dtPagamento.Rows(i)
                dVlrTotal = dVlrTotal + Convert.ToDecimal(row("VLR_PAGAMENTO"))
                dVlrTotalSemTroco = dVlrTotalSemTroco + Convert.ToDecimal(row("VLR_PAGAMENTO"))
                row = Nothing
            Next
            dVlrTotal = dVlrTotal + dVlrPgt
            If dVlrTotal > _strPgto.dLiquido Then
                dVlrTroco = dVlrTotal - _strPgto.dLiquido
                ' The payment becomes the gap between the net amount and the earlier rows; if
                ' those rows alone already reach the net amount, this comes out zero or negative.
                dVlrPgt = _strPgto.dLiquido - dVlrTotalSemTroco
            End If
        Catch ex As Exception
            Throw New Exception("Erro VerificaTroco" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets every listed sales, return and outflow field of the cash-register record to zero.
    ''' Fields not named below keep their values, and ByRef lets the assignments reach the caller's
    ''' variable even when the type is a structure.
    ''' </summary>
    Private Sub ZeraValores(ByRef strVlrCaixa As Almevik.ClassEstrutura.TB_DADOS_CAIXA)
        Try
            strVlrCaixa.dVLR_CARTAO_VENDAS = 0
            strVlrCaixa.dVLR_CARTAO_DEVOLUCAO = 0
            strVlrCaixa.dVLR_CARTAO_SAIDA = 0
            strVlrCaixa.dVLR_CHEQUE_VENDAS = 0
            strVlrCaixa.dVLR_CHEQUE_DEVOLUCAO = 0
            strVlrCaixa.dVLR_CHEQUE_SAIDA = 0
            strVlrCaixa.dVLR_CHEQUEON_VENDAS = 0
            strVlrCaixa.dVLR_CHEQUEON_DEVOLUCAO = 0
            strVlrCaixa.dVLR_CHEQUEON_SAIDA = 0
            strVlrCaixa.dVLR_CORRENTE_VENDAS = 0
            strVlrCaixa.dVLR_CORRENTE_DEVOLUCAO = 0
            strVlrCaixa.dVLR_CORRENTE_SAIDA = 0
            strVlrCaixa.dVLR_CONVENIO_VENDAS = 0
            strVlrCaixa.dVLR_CONVENIO_DEVOLUCAO = 0
            strVlrCaixa.dVLR_DINHEIRO_VENDAS = 0
            strVlrCaixa.dVLR_DINHEIRO_DEVOLUCAO = 0
            strVlrCaixa.dVLR_DINHEIRO_SAIDA = 0
            strVlrCaixa.dVLR_OUTROS_VENDAS = 0
            strVlrCaixa.dVLR_OUTROS_DEVOLUCAO = 0
            strVlrCaixa.dVLR_CLIENTE_VENDAS = 0
            strVlrCaixa.dVLR_CLIENTE_DEVOLUCAO = 0
            strVlrCaixa.dVLR_CARTAOON_VENDAS = 0
            strVlrCaixa.dVLR_CARTAOON_DEVOLUCAO = 0
            strVlrCaixa.dVLR_DINHEIRO_SAIDA = 0
            strVlrCaixa.dVLR_OUTROS_SAIDA = 0
            strVlrCaixa.dVLR_PIX_VENDAS = 0
            strVlrCaixa.dVLR_PIX_DEVOLUCAO = 0
            strVlrCaixa.dVLR_PIX_SAIDA = 0
        Catch ex As Exception
            Throw New Exception("Erro ZeraValores" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shared KeyDown handler for all seven payment boxes; each key group looks up the sender's
    ''' entry in oTextBoxes2 by reference, and does nothing when the sender is not registered (index
    ''' -1).
    ''' </summary>
    Private Sub Campos_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles OutrosTextBox.KeyDown, PrazoTextBox.KeyDown, CartaoOnTextBox.KeyDown, CartaoTextBox.KeyDown, ChequeTextBox.KeyDown, DinheiroTextBox.KeyDown, PixTextBox.KeyDown
        ' While a popup blocks keys or a payment is being validated, pending messages are
        ' processed and the key is left unhandled, so no navigation or validation starts again on
        ' top of the running one.
        If _bPopKeyAll OrElse bValidandoPagamento Then
            Application.DoEvents()
            Exit Sub
        End If
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    ' Enter hands the box and its list position to ValidarPagamento to register
                    ' the typed value.
                    Dim index As Integer = oTextBoxes2.FindIndex(Function(item)
                                                                     Return item.oText Is sender
                                                                 End Function)
                    If index > -1 Then
                        ValidarPagamento(sender, index)
                    End If
                Case Keys.Right, Keys.Down, Keys.Tab
                    Dim index As Integer = oTextBoxes2.FindIndex(Function(item)
                                                                     Return item.oText Is sender
                                                                 End Function)
                    If index > -1 Then
                        ' Before leaving the term box, its payment method is set from the loaded
                        ' client: Convenio for agreement clients, Crediario for store-credit
                        ' clients, and left unchanged for any other type or when no client is
                        ' loaded.
                        If oTextBoxes2(index).oText Is PrazoTextBox AndAlso Not oCliDataRow Is Nothing Then
                            If oCliDataRow("COD_TIPO_CLIENTE") = TipoCliente.Convenio Then
                                oTextBoxes2(index).sMeioPgto = MeioPagamento.Convenio
                            ElseIf oCliDataRow("COD_TIPO_CLIENTE") = TipoCliente.Crediario Then
                                oTextBoxes2(index).sMeioPgto = MeioPagamento.Crediario
                            End If
                        End If
                        ' The box's value is applied under its (possibly just changed) method
                        ' before focus moves; VerificaFocus then gets "D" for forward keys and "U"
                        ' for backward ones.
                        AtualizaCampo(sender, oTextBoxes2(index).sMeioPgto)
                        VerificaFocus(sender, "D", index)
                    End If
                Case Keys.Left, Keys.Up
                    Dim index As Integer = oTextBoxes2.FindIndex(Function(item)
                                                                     Return item.oText Is sender
                                                                 End Function)
                    If index > -1 Then
                        If oTextBoxes2(index).oText Is PrazoTextBox AndAlso Not oCliDataRow Is Nothing Then
                            If oCliDataRow("COD_TIPO_CLIENTE") = TipoCliente.Convenio Then
                                oTextBoxes2(index).sMeioPgto = MeioPagamento.Convenio
                            ElseIf oCliDataRow("COD_TIPO_CLIENTE") = TipoCliente.Crediario Then
                                oTextBoxes2(index).sMeioPgto = MeioPagamento.Crediario
                            End If
                        End If
                        AtualizaCampo(sender, oTextBoxes2(index).sMeioPgto)
                        ' Backward keys go through the same method update and field refresh,
                        ' passing "U" so VerificaFocus moves focus the other way.
                        VerificaFocus(sender, "U", index)
                    End If
                Case Keys.Delete
                    ' Delete is turned into a KeyPress carrying character 127 so that
                    ' Valor_KeyPress handles it along with the typed characters.
                    Valor_KeyPress(sender, New KeyPressEventArgs(ChrW(127)))
            End Select
            ' Handled is set for every key that got past the guard, including keys that matched no
            ' Case above.
            e.Handled = True
        Catch ex As Exception
            ' The caption names Enter_KeyDown although the error can come from any of the key
            ' branches.
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Form-level handler: KeyValue 27 is Escape and 120 is F9, and both request leaving the
    ''' payment screen.
    ''' </summary>
    Private Sub FormPagamento_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If (e.KeyValue = 27 OrElse e.KeyValue = 120) Then
                ' The pending payment SQL is cleared and the F9 flag is raised before Abandonar is
                ' asked, so both changes remain even when Abandonar returns False and the form
                ' stays open.
                _sSqlPgto = String.Empty
                _bF9 = True
                ' Sair runs only when Abandonar confirms the exit.
                If Abandonar() Then Sair()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPagamento_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


End Class
