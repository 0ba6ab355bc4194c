' Fills a form with one cash register's state and closes it. PreencheDadosCaixa reads the current
' row in _drCaixa: who is operating it, when it opened, which payment methods and options are
' allowed, and its terminal. When asked, it also shows the amounts for sales, entries, exits and
' returns for each payment method, with balances and totals. If the row names a terminal, that
' terminal's row is fetched with PegaTerminal, kept in _drTerminal and passed to PreencheTerminal,
' which shows its devices and ports. The fields _drCaixa, _bFechado, iCasasVlr and drEmpresa must
' be set before filling starts, and each method reports its own errors in a message box instead of
' throwing.
Imports Almevik.ProPublicas
Imports Auxiliares.Publicas

Partial Public Class FormPosicao
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' bValores chooses whether the monetary part of the screen is refreshed. When it is False,
    ''' only the identification, flags and terminal are rewritten, and every amount label keeps
    ''' whatever text it already had.
    ''' </summary>
    Private Sub PreencheDadosCaixa(ByVal bValores As Boolean)

        ' These five accumulators stay at zero unless bValores is True. They are only written to
        ' the total labels inside that branch.
        Dim decVendaT, decEntradaT, decSaidaT, decDevolucaoT, decSaldoT As Decimal

        Try
            decVendaT = 0
            decEntradaT = 0
            decSaidaT = 0
            decDevolucaoT = 0
            decSaldoT = 0

            ' This clears the terminal from any earlier call. Without it, a register row with no
            ' terminal would leave the previous terminal's row in _drTerminal.
            _drTerminal = Nothing

            With _drCaixa
                ' Unlike the other fields, this value is assigned without ToString, so it relies
                ' on an implicit conversion of the column value to text.
                CaixaLabel.Text = .Item("COD_USUARIO_SISTEMA")
                DscCaixaLabel.Text = .Item("DSC_USUARIO_SISTEMA").ToString
                ' An open register (_bFechado False) shows its own opening date and time.
                ' Otherwise the date comes from DTA_FATURAMENTO in drEmpresa and the time is the
                ' current clock time, so the two labels then come from different sources.
                If _bFechado = False Then
                    DataAberturaLabel.Text = _oData.DToC(CDate(.Item("DTA_ABERTURA")))
                    HoraAberturaLabel.Text = _oData.DToHS(CDate(.Item("DTA_ABERTURA")))
                Else
                    DataAberturaLabel.Text = _oData.DToC(CDate(drEmpresa("DTA_FATURAMENTO")))
                    HoraAberturaLabel.Text = _oData.DToHS(Date.Now)
                End If
                ' Each flag column is checked only when it holds exactly "S". Any other value,
                ' including an empty or null column (whose ToString is empty), leaves the box
                ' unchecked.
                DinheiroCheckBox.Checked = (.Item("FLG_DINHEIRO").ToString = "S")
                ChequeCheckBox.Checked = (.Item("FLG_CHEQUE").ToString = "S")
                CartaoCheckBox.Checked = (.Item("FLG_CARTAO").ToString = "S")
                CartaoOnCheckBox.Checked = (.Item("FLG_CARTAO_ON").ToString = "S")
                ContaCorrenteCheckBox.Checked = (.Item("FLG_CONTA_CORRENTE").ToString = "S")
                OutrosCheckBox.Checked = (.Item("FLG_OUTROS").ToString = "S")
                TerminalTextBox.Text = .Item("COD_TERMINAL").ToString
                DscTerminalLabel.Text = .Item("DSC_TERMINAL").ToString
                ' The maximum discount is always shown with 2 decimal places, while the monetary
                ' amounts below use iCasasVlr places.
                DescontoMaxTextBox.Text = objAUX.FormatDec(.Item("PER_DESCONTO_MAXIMO"), 2, True)
                DescontoCheckBox.Checked = (.Item("FLG_DESCONTO").ToString = "S")
                VendedorCheckBox.Checked = (.Item("FLG_ALTERA_VENDEDOR").ToString = "S")
                ' Both radio buttons are set explicitly instead of relying on group behaviour, so
                ' the pair is consistent even if the buttons are not in the same container.
                If .Item("FLG_DIGITA_QUANTIDADE").ToString = "S" Then
                    SimQtdRadioButton.Checked = True
                    NaoQtdRadioButton.Checked = False
                Else
                    SimQtdRadioButton.Checked = False
                    NaoQtdRadioButton.Checked = True
                End If
                ' These print radio buttons are set for every register. Whether the user can see
                ' them is decided later by PreencheTerminal from the terminal's fiscal printer
                ' code.
                If .Item("FLG_IMPRIME").ToString = "S" Then
                    SimImpRadioButton.Checked = True
                    NaoImpRadioButton.Checked = False
                Else
                    SimImpRadioButton.Checked = False
                    NaoImpRadioButton.Checked = True
                End If

                ' The terminal lookup runs only when the register row names a terminal. When it
                ' does not, the device and port labels filled by PreencheTerminal keep their
                ' previous text; only DscTerminalLabel was refreshed above.
                If .Item("COD_TERMINAL").ToString <> String.Empty Then
                    ' The code is read back from the text box after trimming, so surrounding
                    ' spaces in COD_TERMINAL do not affect the lookup.
                    _drTerminal = PegaTerminal(Trim(TerminalTextBox.Text))
                    PreencheTerminal(_drTerminal)
                End If

                If bValores = True Then
                    VendaDinheiroLabel.Text = objAUX.FormatDec(.Item("VLR_DINHEIRO_VENDAS"), iCasasVlr, True)
                    VendaChequeLabel.Text = objAUX.FormatDec(.Item("VLR_CHEQUE_VENDAS"), iCasasVlr, True)
                    VendaCartaoLabel.Text = objAUX.FormatDec(.Item("VLR_CARTAO_VENDAS"), iCasasVlr, True)
                    VendaCartaoOnLabel.Text = objAUX.FormatDec(.Item("VLR_CARTAOON_VENDAS"), iCasasVlr, True)
                    VendaConvenioLabel.Text = objAUX.FormatDec(.Item("VLR_CONVENIO_VENDAS"), iCasasVlr, True)
                    VendaContaLabel.Text = objAUX.FormatDec(.Item("VLR_CORRENTE_VENDAS"), iCasasVlr, True)
                    VendaClienteLabel.Text = objAUX.FormatDec(.Item("VLR_CLIENTE_VENDAS"), iCasasVlr, True)
                    VendaOutrosLabel.Text = objAUX.FormatDec(.Item("VLR_OUTROS_VENDAS"), iCasasVlr, True)

                    ' Each group total is summed from the label text just formatted, not from the
                    ' raw column values. The total is therefore built from the same rounded
                    ' figures the user sees. Convert.ToDecimal parses with the current culture,
                    ' and a text it cannot parse throws into the catch below.
                    decVendaT = Convert.ToDecimal(VendaDinheiroLabel.Text) + _
                            Convert.ToDecimal(VendaChequeLabel.Text) + _
                            Convert.ToDecimal(VendaCartaoLabel.Text) + _
                            Convert.ToDecimal(VendaCartaoOnLabel.Text) + _
                            Convert.ToDecimal(VendaConvenioLabel.Text) + _
                            Convert.ToDecimal(VendaContaLabel.Text) + _
                            Convert.ToDecimal(VendaClienteLabel.Text) + _
                            Convert.ToDecimal(VendaOutrosLabel.Text)

                    ' Entries follow the same pattern as sales: the same eight payment methods,
                    ' each formatted to iCasasVlr places and then summed from the displayed text.
                    EntradaDinheiroLabel.Text = objAUX.FormatDec(.Item("VLR_DINHEIRO_ENTRADA"), iCasasVlr, True)
                    EntradaChequeLabel.Text = objAUX.FormatDec(.Item("VLR_CHEQUE_ENTRADA"), iCasasVlr, True)
                    EntradaCartaoLabel.Text = objAUX.FormatDec(.Item("VLR_CARTAO_ENTRADA"), iCasasVlr, True)
                    EntradaCartaoOnLabel.Text = objAUX.FormatDec(.Item("VLR_CARTAOON_ENTRADA"), iCasasVlr, True)
                    EntradaConvenioLabel.Text = objAUX.FormatDec(.Item("VLR_CONVENIO_ENTRADA"), iCasasVlr, True)
                    EntradaContaLabel.Text = objAUX.FormatDec(.Item("VLR_CORRENTE_ENTRADA"), iCasasVlr, True)
                    EntradaClienteLabel.Text = objAUX.FormatDec(.Item("VLR_CLIENTE_ENTRADA"), iCasasVlr, True)
                    EntradaOutrosLabel.Text = objAUX.FormatDec(.Item("VLR_OUTROS_ENTRADA"), iCasasVlr, True)

                    decEntradaT = Convert.ToDecimal(EntradaDinheiroLabel.Text) + _
                                Convert.ToDecimal(EntradaChequeLabel.Text) + _
                                Convert.ToDecimal(EntradaCartaoLabel.Text) + _
                                Convert.ToDecimal(EntradaCartaoOnLabel.Text) + _
                                Convert.ToDecimal(EntradaConvenioLabel.Text) + _
                                Convert.ToDecimal(EntradaContaLabel.Text) + _
                                Convert.ToDecimal(EntradaClienteLabel.Text) + _
                                Convert.ToDecimal(EntradaOutrosLabel.Text)

                    ' Exits use the same eight payment methods. They are added up here as positive
                    ' numbers and subtracted only when the balances are computed.
                    SaidaDinheiroLabel.Text = objAUX.FormatDec(.Item("VLR_DINHEIRO_SAIDA"), iCasasVlr, True)
                    SaidaChequeLabel.Text = objAUX.FormatDec(.Item("VLR_CHEQUE_SAIDA"), iCasasVlr, True)
                    SaidaCartaoLabel.Text = objAUX.FormatDec(.Item("VLR_CARTAO_SAIDA"), iCasasVlr, True)
                    SaidaCartaoOnLabel.Text = objAUX.FormatDec(.Item("VLR_CARTAOON_SAIDA"), iCasasVlr, True)
                    SaidaConvenioLabel.Text = objAUX.FormatDec(.Item("VLR_CONVENIO_SAIDA"), iCasasVlr, True)
                    SaidaContaLabel.Text = objAUX.FormatDec(.Item("VLR_CORRENTE_SAIDA"), iCasasVlr, True)
                    SaidaClienteLabel.Text = objAUX.FormatDec(.Item("VLR_CLIENTE_SAIDA"), iCasasVlr, True)
                    SaidaOutrosLabel.Text = objAUX.FormatDec(.Item("VLR_OUTROS_SAIDA"), iCasasVlr, True)

                    decSaidaT = Convert.ToDecimal(SaidaDinheiroLabel.Text) + _
                                Convert.ToDecimal(SaidaChequeLabel.Text) + _
                                Convert.ToDecimal(SaidaCartaoLabel.Text) + _
                                Convert.ToDecimal(SaidaCartaoOnLabel.Text) + _
                                Convert.ToDecimal(SaidaConvenioLabel.Text) + _
                                Convert.ToDecimal(SaidaContaLabel.Text) + _
                                Convert.ToDecimal(SaidaClienteLabel.Text) + _
                                Convert.ToDecimal(SaidaOutrosLabel.Text)

                    ' Returns are treated like exits. They are stored as positive values and
                    ' subtracted from the balance of each payment method.
                    DevolucaoDinheiroLabel.Text = objAUX.FormatDec(.Item("VLR_DINHEIRO_DEVOLUCAO"), iCasasVlr, True)
                    DevolucaoChequeLabel.Text = objAUX.FormatDec(.Item("VLR_CHEQUE_DEVOLUCAO"), iCasasVlr, True)
                    DevolucaoCartaoLabel.Text = objAUX.FormatDec(.Item("VLR_CARTAO_DEVOLUCAO"), iCasasVlr, True)
                    DevolucaoCartaoOnLabel.Text = objAUX.FormatDec(.Item("VLR_CARTAOON_DEVOLUCAO"), iCasasVlr, True)
                    DevolucaoConvenioLabel.Text = objAUX.FormatDec(.Item("VLR_CONVENIO_DEVOLUCAO"), iCasasVlr, True)
                    DevolucaoContaLabel.Text = objAUX.FormatDec(.Item("VLR_CORRENTE_DEVOLUCAO"), iCasasVlr, True)
                    DevolucaoClienteLabel.Text = objAUX.FormatDec(.Item("VLR_CLIENTE_DEVOLUCAO"), iCasasVlr, True)
                    DevolucaoOutrosLabel.Text = objAUX.FormatDec(.Item("VLR_OUTROS_DEVOLUCAO"), iCasasVlr, True)

                    decDevolucaoT = Convert.ToDecimal(DevolucaoDinheiroLabel.Text) + _
                                    Convert.ToDecimal(DevolucaoChequeLabel.Text) + _
                                    Convert.ToDecimal(DevolucaoCartaoLabel.Text) + _
                                    Convert.ToDecimal(DevolucaoCartaoOnLabel.Text) + _
                                    Convert.ToDecimal(DevolucaoConvenioLabel.Text) + _
                                    Convert.ToDecimal(DevolucaoContaLabel.Text) + _
                                    Convert.ToDecimal(DevolucaoClienteLabel.Text) + _
                                    Convert.ToDecimal(DevolucaoOutrosLabel.Text)

                    ' Each method's balance is sales plus entries minus exits minus returns, using
                    ' the displayed values. For example, 100.00 + 20.00 - 5.00 - 3.00 gives
                    ' 112.00.
                    SaldoDinheiroLabel.Text = objAUX.FormatDec((Convert.ToDecimal(VendaDinheiroLabel.Text) + _
                                                                Convert.ToDecimal(EntradaDinheiroLabel.Text) - _
                                                                Convert.ToDecimal(SaidaDinheiroLabel.Text) - _
                                                                Convert.ToDecimal(DevolucaoDinheiroLabel.Text)), _
                                                                iCasasVlr, True)

                    SaldoChequeLabel.Text = objAUX.FormatDec((Convert.ToDecimal(VendaChequeLabel.Text) + _
                                                                Convert.ToDecimal(EntradaChequeLabel.Text) - _
                                                                Convert.ToDecimal(SaidaChequeLabel.Text) - _
                                                                Convert.ToDecimal(DevolucaoChequeLabel.Text)), _
                                                                iCasasVlr, True)

                    SaldoCartaoLabel.Text = objAUX.FormatDec((Convert.ToDecimal(VendaCartaoLabel.Text) + _
                                                                Convert.ToDecimal(EntradaCartaoLabel.Text) - _
                                                                Convert.ToDecimal(SaidaCartaoLabel.Text) - _
                                                                Convert.ToDecimal(DevolucaoCartaoLabel.Text)), _
                                                                iCasasVlr, True)

                    SaldoCartaoOnLabel.Text = objAUX.FormatDec((Convert.ToDecimal(VendaCartaoOnLabel.Text) + _
                                                                Convert.ToDecimal(EntradaCartaoOnLabel.Text) - _
                                                                Convert.ToDecimal(SaidaCartaoOnLabel.Text) - _
                                                                Convert.ToDecimal(DevolucaoCartaoOnLabel.Text)), _
                                                                iCasasVlr, True)

                    SaldoConvenioLabel.Text = objAUX.FormatDec((Convert.ToDecimal(VendaConvenioLabel.Text) + _
                                                                Convert.ToDecimal(EntradaConvenioLabel.Text) - _
                                                                Convert.ToDecimal(SaidaConvenioLabel.Text) - _
                                                                Convert.ToDecimal(DevolucaoConvenioLabel.Text)), _
                                                                iCasasVlr, True)

                    SaldoContaLabel.Text = objAUX.FormatDec((Convert.ToDecimal(VendaContaLabel.Text) + _
                                                                Convert.ToDecimal(EntradaContaLabel.Text) - _
                                                                Convert.ToDecimal(SaidaContaLabel.Text) - _
                                                                Convert.ToDecimal(DevolucaoContaLabel.Text)), _
                                                                iCasasVlr, True)

                    SaldoClienteLabel.Text = objAUX.FormatDec((Convert.ToDecimal(VendaClienteLabel.Text) + _
                                                                Convert.ToDecimal(EntradaClienteLabel.Text) - _
                                                                Convert.ToDecimal(SaidaClienteLabel.Text) - _
                                                                Convert.ToDecimal(DevolucaoClienteLabel.Text)), _
                                                                iCasasVlr, True)

                    SaldoOutrosLabel.Text = objAUX.FormatDec((Convert.ToDecimal(VendaOutrosLabel.Text) + _
                                                                Convert.ToDecimal(EntradaOutrosLabel.Text) - _
                                                                Convert.ToDecimal(SaidaOutrosLabel.Text) - _
                                                                Convert.ToDecimal(DevolucaoOutrosLabel.Text)), _
                                                                iCasasVlr, True)

                    ' The overall balance is the sum of the eight method balances. This equals
                    ' VendaT + EntradaT - SaidaT - DevolucaoT, because each figure appears once in
                    ' exactly one method balance.
                    decSaldoT = Convert.ToDecimal(SaldoDinheiroLabel.Text) + _
                                Convert.ToDecimal(SaldoChequeLabel.Text) + _
                                Convert.ToDecimal(SaldoCartaoLabel.Text) + _
                                Convert.ToDecimal(SaldoCartaoOnLabel.Text) + _
                                Convert.ToDecimal(SaldoConvenioLabel.Text) + _
                                Convert.ToDecimal(SaldoContaLabel.Text) + _
                                Convert.ToDecimal(SaldoClienteLabel.Text) + _
                                Convert.ToDecimal(SaldoOutrosLabel.Text)

                    ' The totals are written only after every group is computed. If any parse
                    ' above throws, none of the total labels is updated.
                    VendaTotalLabel.Text = objAUX.FormatDec(decVendaT, iCasasVlr, True)
                    EntradaTotalLabel.Text = objAUX.FormatDec(decEntradaT, iCasasVlr, True)
                    SaidaTotalLabel.Text = objAUX.FormatDec(decSaidaT, iCasasVlr, True)
                    DevolucaoTotalLabel.Text = objAUX.FormatDec(decDevolucaoT, iCasasVlr, True)
                    SaldoTotalLabel.Text = objAUX.FormatDec(decSaldoT, iCasasVlr, True)
                End If
            End With

        Catch ex As Exception
            ' An error stops the fill partway through. Labels set before the failure keep their
            ' new text, and the rest keep their old text.
            MessageBox.Show(Me, ex.Message, "Erro PreencheDadosCaixa", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' This shows the devices attached to one terminal row. If drTerminal is Nothing, the first
    ''' .Item access throws and the catch reports it.
    ''' </summary>
    Private Sub PreencheTerminal(ByVal drTerminal As DataRow)
        ' This is the text shown wherever an optional device is absent. Absent ports are shown as
        ' "-" instead.
        Dim strNenhuma As String = "NENHUMA"

        Try
            With drTerminal
                DscTerminalLabel.Text = Trim(.Item("DSC_TERMINAL").ToString)
                ' The fiscal printer text is chosen in order. No printer description gives
                ' "NENHUMA". Printer code "0" together with a non-blank terminal type gives that
                ' type's description. Otherwise the printer description itself is used.
                If Trim(.Item("DSC_IMPRESSORAS_FISCAL").ToString) = String.Empty Then
                    ImpressoraLabel.Text = strNenhuma
                ElseIf (.Item("COD_IMPRESSORA_FISCAL").ToString = "0") AndAlso _
                       (Trim(.Item("FLG_TIPO_TERMINAL").ToString) <> String.Empty) Then
                    ImpressoraLabel.Text = Trim(.Item("DSC_TIPO_TERMINAL").ToString)
                Else
                    ImpressoraLabel.Text = Trim(.Item("DSC_IMPRESSORAS_FISCAL").ToString)
                End If
                ' IIf evaluates both branches before choosing one. That is harmless here because
                ' both branches only trim the same column.
                ImpressoraSLabel.Text = IIf(Trim(.Item("IDE_PORTA").ToString) = String.Empty, _
                                            "-", Trim(.Item("IDE_PORTA").ToString))
                GavetaLabel.Text = IIf(Trim(.Item("COD_GAVETA").ToString) = String.Empty, _
                                       strNenhuma, _
                                       Trim(.Item("COD_GAVETA").ToString))
                GavetaSLabel.Text = IIf(Trim(.Item("IDE_PORTA_GAVETA").ToString) = String.Empty, _
                                            "-", Trim(.Item("IDE_PORTA_GAVETA").ToString))
                ChequeLabel.Text = IIf(Trim(.Item("DSC_IMPRESSORAS_CHEQUE").ToString) = String.Empty, _
                                       strNenhuma, _
                                       Trim(.Item("DSC_IMPRESSORAS_CHEQUE").ToString))
                ChequeSLabel.Text = IIf(Trim(.Item("IDE_PORTA_CHEQUE").ToString) = String.Empty, _
                                            "-", Trim(.Item("IDE_PORTA_CHEQUE").ToString))
                BalancaLabel.Text = IIf(Trim(.Item("DSC_BALANCA").ToString) = String.Empty, _
                                        strNenhuma, _
                                        Trim(.Item("DSC_BALANCA").ToString))
                BalancaSLabel.Text = IIf(Trim(.Item("IDE_PORTA_BALANCA").ToString) = String.Empty, _
                                             "-", Trim(.Item("IDE_PORTA_BALANCA").ToString))

                ' Only printer code "M" shows the print yes/no option. For any other code the
                ' option is hidden, although its radio buttons were already set by
                ' PreencheDadosCaixa.
                If .Item("COD_IMPRESSORA_FISCAL").ToString = "M" Then
                    ImpressaoLabel.Visible = True
                    SimImpRadioButton.Visible = True
                    NaoImpRadioButton.Visible = True
                Else
                    ImpressaoLabel.Visible = False
                    SimImpRadioButton.Visible = False
                    NaoImpRadioButton.Visible = False
                End If

                ' Only an exact "N" shows "Não". Any other value, including an empty column, shows
                ' "Sim".
                If .Item("FLG_IDENTIFICACAO").ToString = "N" Then
                    IdentificaClienteLabel.Text = "Não"
                Else
                    IdentificaClienteLabel.Text = "Sim"
                End If
            End With

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreencheTerminal", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub Sair()

        Try
            ' The form is hidden before Close is called. It leaves the screen even if a closing
            ' handler cancels the close.
            Me.Hide()
            Me.Close()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
