' Runs the checkout's payment confirmation for a sale, a Devolução or a Quitação as one long
' method of the partial FormCheckOut class. It first prices the order from the product grid and
' opens FormPagamentoPix modally with those totals. From the dialog's result it builds the
' finalizing SQL and picks a path by ECF use and the caixa's COD_IMPRESSORA_FISCAL code: emit the
' nota, SAT or NFCe document, confirm PBM, finalize TEF and only then write the local base,
' cancelling the emitted document when a later step fails. After a successful write it prints
' management coupons, generates and e-mails crediário boletos, applies fidelidade and closes the
' checkout screen. It reads and changes many fields shared with the rest of the class, such as
' _strVenda, _strOrcamento, _sVenda, _bErro and oPublica's client rows.
Imports ImpressoraFiscal
Imports Conexao.ADOSeven
Imports ClassSAT
Imports ClassNota
Imports clsTEF
Imports Almevik.Enumerador
Imports ImpressoraFiscal.Ecf
Imports Integracao
Imports Conexao
Imports Auxiliares
Imports Quitacao
Imports Entregas
Imports Auxiliares.Auxiliar
Imports ClassPrint
Imports clsBalanca

Partial Public Class FormCheckOut

#Region " Finalização Vda"

    ''' <summary>
    ''' Returns True when the operation is finalized, or when the closing bFlgI branch finishes the
    ''' order, and False when the client check, PBM, fiscal emission or database write fails. bBack
    ''' is set from the payment form's _bF9 flag, so the caller can tell that the operator went back
    ''' instead of paying. Exceptions are written by GravaDebug and rethrown with their message. The
    ''' Finally block closes the alert windows and the sale-control log on every exit.
    ''' </summary>
    Private Function ConfirmaPagamento(ByRef bBack As Boolean) As Boolean

        ' Starts as True, so the early Return at the PBM step and caixa codes with no PBM handling
        ' keep success as the default. It is set back to False just before the finalizing SQL is
        ' built.
        Dim bRet As Boolean = True

        ' The modal payment screen. Its _strPgto, _strPbm and output tables carry every value into
        ' and out of the dialog.
        Dim frmPag As New FormPagamentoPix
        Dim dtPagamento As New DataTable
        Dim dtSqlBoleto As New DataTable
        Dim oComandoLocal As New GenericCommand
        Dim oComandoSql As New GenericCommand
        Dim sException As Exception = Nothing
        Dim sValorPago As String = Space(0)
        Dim sTrocoPago As String = Space(0)
        Dim sMsgErro As String = Space(0)
        Dim sMsgErroImp As String = String.Empty
        Dim sNroVendaPbm As String = Space(0)
        Dim sNumBoleto As String = Space(0)
        Dim sCodCartao As String = Space(0)
        Dim sDescContato As String = Space(0)
        Dim sDescMensagem As String = Space(0)
        Dim sCodFormaPgto As String = ""
        Dim sNome As String = ""
        Dim sGeraBoleto As String = Space(0)
        Dim sMsgErroSAT As String = Space(0)
        Dim sMsgNFCE As String = Space(0)
        Dim sMsgPaGo As String = String.Empty
        Dim sDocFiscal As String = Space(0)
        Dim sDocNroRef As String = Space(0)
        Dim sBcoBoleto As String = Space(0)
        Dim sSeqFisBoleto As String = Space(0)
        Dim sNomeArquivoNFe As String = Space(0)
        Dim DocComprovante As String = Space(0)
        Dim dtParcelasCheque As New DataTable
        Dim bFlgE As New Boolean
        Dim bFlgI As New Boolean
        Dim bFechaTEF As New Boolean
        Dim bOnlyTefCpf As Boolean
        Dim dTrocoCxCheque As Decimal = 0
        Dim dTrocoCxDinheiro As Decimal = 0
        Dim dTrocoCxOutros As Decimal = 0
        Dim dVlrLiquidoCupom As Decimal = 0
        Dim dTroco As Decimal = 0
        Dim dVlrPagamento As Decimal = 0
        Dim dVlrRecebido As Decimal = 0
        Dim dValorVenda As Decimal = 0
        Dim dVlrPago As Decimal = 0
        Dim dTrocoCxTIF As Decimal = 0
        Dim dTrocoCxCartao As Decimal = 0
        Dim dVlrImposto As Decimal = 0
        Dim dVlrDescontoItem As Decimal = 0
        Dim bImprimir As Boolean = False
        Dim dtPagami As List(Of Fiscal.Pagamento)
        Dim bSaidaTroco As Boolean = False
        Dim bConfirmaPBM As New Boolean
        Dim bEmitiu As New Boolean
        Dim oDadosCupom As New Fiscal.DadosCupom
        Dim oFrmShowAlert As New FrmShowAlert
        Dim dVlrCrediario As Decimal
        Dim dtCrediario As List(Of Nota.Fatura) = New List(Of Nota.Fatura)
        Dim oFormReferencia As New FormReferencia
        Dim clsNfce As New clsFormasPagamentoCFCFe
        Dim dttIN As List(Of Almevik.ClassEstrutura.TB_TITULO_VENDA)
        Dim oFrmMsgAguardando As FrmMsgAguardando
        Dim dNovoVlr As Decimal = 0
        Dim oFrimpEtq As New TorneRia.FormImpEtqNFeVolume
        Dim dtBuscaEtq As New DataTable
        Dim oEmail As New Almevik.FormEmail
        Dim sLstArqBoleto As List(Of String) = New List(Of String)
        Dim sTPAnexo As String = ""
        Dim sEmailDest As String = ""
        Dim sMsgEmail As String = ""
        Dim dtConsultaVenda As New DataTable
        Dim sDadoPagamento As String = String.Empty

        Try
            ' oVendas and lstArquivosNFe are form-level state. They are rebuilt on each call, so a
            ' previous call's totals and NFe file list are not carried into this one's
            ' attachments.
            oVendas = Nothing
            lstArquivosNFe = New List(Of String)

            Publicas.objLogERR.LogSimples(vbNewLine & "[Iniciar]")

            Publicas.objLogERR.LogSimples(">> ConfirmaPagamento")

            Dim bImprimePRAZO As Boolean = True
            Dim bFlgVerificaPrazo As Boolean = True
            Dim bCFeVincula As Boolean = True
            Dim sTituloVDA As String = Space(0) 'Quitação/Devolução/Venda

            ' The subtotal label is synced with the final total, because the label object itself
            ' is handed to the payment screen further down.
            Me.VlrSubTotalLabel.Text = Me.TotalFinalLabel.Text

            ' A fresh InfoPgto is created on each call, so no amount, troco or status from an
            ' earlier attempt reaches the dialog.
            frmPag._strPgto = New FormPagamentoPix.InfoPgto
            oVendas = New Vendas
            oVendas.Totais = New VendaTotal
            oVendas.CodLoja = sCodLoja

            ' _sVenda selects the operation: "D" gives Devolução with iTipoOpe 1, sQuitacao gives
            ' Quitação with iTipoOpe 2, and anything else gives a sale with iTipoOpe 3. iTipoOpe
            ' is the switch used through the rest of the method; for example, 2 skips fiscal
            ' emission and, on the bFlgI path, restarts the order screen.
            Select Case _sVenda

                Case "D"

                    sTituloVDA = "Devolução"
                    oVendas.TipoVenda = VendaTipoMovimentacao.Devolucao
                    oVendas.FinalidadeVenda = VendaFinalidadeVenda.Devolucao
                    frmPag._strPgto.iTipoOpe = 1
                    _bCpvVinculado = False

                ' Quitação is stored with TipoVenda Devolucao but FinalidadeVenda Quitacao.
                ' sQuitacao is compared again later, both to finalize TEF and to skip the print
                ' question for fidelizado clients.
                Case Is = sQuitacao 'Quitação

                    sTituloVDA = "Quitação"
                    oVendas.TipoVenda = VendaTipoMovimentacao.Devolucao
                    oVendas.FinalidadeVenda = VendaFinalidadeVenda.Quitacao
                    frmPag._strPgto.iTipoOpe = 2
                    _bCpvVinculado = False

                Case Else

                    sTituloVDA = "Venda"
                    oVendas.TipoVenda = VendaTipoMovimentacao.Venda
                    frmPag._strPgto.iTipoOpe = 3
                    ' Sales start with bImprimePRAZO False. This keeps an ECF sale on the
                    ' FinalizaPagamento path and skips the "Imprime Cupom" question afterwards.
                    ' Quantity promotions are re-evaluated on the grid before any totals below are
                    ' taken from it.
                    bImprimePRAZO = False
                    Call FuncoesClass.VerificaPromoQtd(_oComandoLocal, Me.ProdutoDataGridView)
                    Call VerificaPromoQtd()

            End Select

            Dim dVlrBase As Decimal = 0
            Dim dVlrOutDesp As Decimal = 0
            Dim dVlrPMC As Decimal = 0
            Dim dVlrPrazo As Decimal = 0
            Dim dVlrQuitaDev As Decimal = 0
            ' Net value taken from the LiquidoLabel text with iCasasVlr decimals. It becomes
            ' dBruto when the final total is blank, and it is the net part of the discount sent to
            ' the dialog.
            Dim dVlrLiq As Decimal = objAUX.FormatDec(Me.LiquidoLabel.Text, iCasasVlr)
            Dim dVlrImpostoBC As Decimal = 0
            Dim dVlrBaseST As Decimal = 0
            Dim dValorPMCDO As Decimal = 0
            Dim dVlrPMCST As Decimal = 0
            Dim dValorProdQtd As Decimal = 0
            Dim dVlrDescTot As Decimal = 0
            Dim sStatusAnterior As String = ""

            Dim bEnvioPorEmail As Boolean = False

            ' bFlgVerificaPrazo is True here, so on a caixa whose code is "N", a missing client
            ' opens the client lookup. If the lookup fails or the client has no CNPJ/CPF, Exit Try
            ' leaves with False, and the Finally block still runs.
            If bFlgVerificaPrazo And oPublica.oCliDataRow Is Nothing Then

                Select Case _drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper

                    Case "N"

                        Call MessageBox.Show(Me, "Terminal Nota Obrigatório Identificação de Cliente, Verifique !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        If Not Cliente() OrElse oPublica.oCliDataRow Is Nothing OrElse oPublica.oCliDataRow.Item("CNPJ_CPF").ToString.Trim = String.Empty Then
                            Call MessageBox.Show(Me, "Terminal Nota Obrigatório Identificação de Cliente, Verifique !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            bRet = False
                            Exit Try
                        End If

                End Select

            End If

            ' Everything up to the checkout reset runs only while bFlgI is False. bFlgI is also
            ' passed to GravaNfce in the NFCe branch, and at the end it chooses between closing
            ' the order and restoring the grid.
            If Not bFlgI Then

                ' A PBM code already authorized must be made effective before payment. The caixa
                ' codes not matched below skip this step and keep bRet True.
                If Not String.IsNullOrEmpty(_strPbmAut.sCodPbm) Then

                    If _bEcf Then

                        ' With an ECF, EfetivaPbm gets the open coupon's COO, and a failure
                        ' cancels that fiscal coupon with the order keys.
                        bRet = EfetivaPbm(_strEstFiscal.sCoo)

                        If Not bRet Then

                            ' CancelaCupom receives the label text as the coupon value, so a blank
                            ' label is replaced by "0,00" first.
                            If Me.LiquidoLabel.Text = "" Then Me.LiquidoLabel.Text = "0,00"
                            If Not CancelaCupom(_drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper, _strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sDTA_ORCAMENTO, Me.LiquidoLabel.Text) Then
                                Call MessageBox.Show(Me, "Não Foi Possível Cancelar Cupom Fiscal!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            End If

                        End If

                    ElseIf _drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper = "0" Then
                        ' On a "0" caixa, EfetivaPbm gets the sale number instead. A failure calls
                        ' GravaNfce with the preview flag True and no payment object.
                        bRet = EfetivaPbm(Me.NroVendaTextBox.Text)

                        Dim bImpPrevia As Boolean = True
                        Dim bVerificaPBM As Boolean

                        If Not bRet Then GravaNfce(sMsgErroSAT, bImpPrevia, Nothing, bVerificaPBM)

                    End If

                    ' Returning here still runs the Finally block, which closes the alert windows
                    ' and ends the sale-control log.
                    If Not bRet Then Return bRet

                End If

                ' The dialog receives references to this form's grid and to the caixa and seller
                ' rows. _dArred is filled from the cash-discount text box by implicit conversion,
                ' and it is subtracted from the service value further down.
                frmPag._ProdutoDataGridView = Me.ProdutoDataGridView
                frmPag._drCaixa = _drCaixa
                frmPag._drVendedor = _drVendedor
                frmPag._dDescEcf = _dDescEcf
                frmPag._dArred = Me.VlrDescCxTextBox.Text
                frmPag._bEcf = _bEcf
                frmPag._sOnline = _sOnline

                With frmPag._strPgto
                    ' Only an ECF has an open coupon number (COO) at this point; other terminals
                    ' pass an empty document number.
                    If _bEcf Then
                        .sDocFiscal = _strEstFiscal.sCoo
                    Else
                        .sDocFiscal = ""
                    End If
                    .dPerDesconto = 0
                    .dTroco = 0

                    ' Gross value: the net label when no final total is shown, otherwise the item
                    ' total minus the cash discount. For example, "150,00" and "10,00" give 140.
                    ' Freight, service and tax are added to it further down.
                    If Me.TotalFinalLabel.Text = String.Empty Then
                        .dBruto = dVlrLiq
                    Else
                        .dBruto = Decimal.Subtract(Me.TotalVlrLabel.Text, Me.VlrDescCxTextBox.Text)
                    End If

                    ' The percentage discount is copied only when its text box is not blank;
                    ' otherwise it stays at 0, set just above.
                    If Not PerDescTotTextBox.Text = String.Empty Then
                        .dPerDesconto = Me.PerDescTotTextBox.Text
                    End If

                    Dim dValorQtdParcial As Decimal = 0
                    Dim dVlrUnitario As Decimal = 0
                    Dim dQuantidade As Decimal = 0
                    Dim dVlrSubTotal As Decimal = 0

                    dValorProdQtd = 0

                    ' First pass over the grid. Rows whose column 7 is "C" are ignored. For each
                    ' other row, column 29 times column 14 (read below as the quantity) goes into
                    ' dValorPMCDO when column 18 is "Q", and into dValorProdQtd otherwise.
                    For Lin As Integer = 0 To Me.ProdutoDataGridView.RowCount - 1

                        With Me.ProdutoDataGridView.Rows(Lin)

                            If Not .Cells(7).Value = "C" Then

                                If Trim(.Cells(18).Value) = "Q" Then

                                    dValorPMCDO = dValorPMCDO + (.Cells(29).Value * .Cells(14).Value)

                                Else

                                    dValorProdQtd = dValorProdQtd + (.Cells(29).Value * .Cells(14).Value)

                                End If

                                ' A blank or DBNull column 21 is written back as 0, so
                                ' Convert.ToDecimal below and the second grid pass can read it as
                                ' a number.
                                If .Cells(21).Value Is DBNull.Value OrElse .Cells(21).Value.ToString = String.Empty Then
                                    .Cells(21).Value = 0
                                End If

                                dVlrUnitario = Convert.ToDecimal(.Cells(12).Value)
                                dQuantidade = Convert.ToDecimal(.Cells(14).Value)

                                ' The unit value goes through ProPublicas.Arredondar with the row
                                ' quantity before the column 21 amount is subtracted. FormatDec
                                ' then applies iCasasVlr decimals, with the company's
                                ' FLG_ARREDONDAMENTO flag as its third argument.
                                dVlrUnitario = ProPublicas.Arredondar("V", dVlrUnitario, dQuantidade, "", "S")

                                dVlrSubTotal = objAUX.FormatDec(CStr(dVlrUnitario - Convert.ToDecimal(.Cells(21).Value)), iCasasVlr, drEmpresa("FLG_ARREDONDAMENTO").ToString.ToUpper = "S")

                                ' dVlrDescTot accumulates the per-row values. Freight, service,
                                ' tax and PMCDO are added to it later, before it is compared with
                                ' dLiquido.
                                dVlrDescTot = dVlrDescTot + dVlrSubTotal

                            End If

                        End With

                    Next

                    ' dLiquido starts as the net label value. It is corrected after the extra
                    ' charges have been accumulated.
                    .dLiquido = dVlrLiq

                    .sStatus = String.Empty

                    .sNroVenda = Trim(Me.NroVendaTextBox.Text)

                    .bDescontoItem = _bDescontoItem

                    ' The final discount is copied only from a non-blank label; a blank label
                    ' leaves the value held by the new InfoPgto.
                    If Not Me.VlrDescTLabel.Text = String.Empty Then

                        .dVlrDescFinal = Me.VlrDescTLabel.Text

                    End If

                End With

                ' When a PBM authorization number exists, the PBM payment is started with the net
                ' value, and a refusal ends the method with False through Exit Try. On success,
                ' the PBM value, authorization, description and code are copied into
                ' frmPag._strPbm for the payment screen.
                If Not String.IsNullOrEmpty(_strPbmAut.sNroAutorizacao) Then

                    _strPbmAut.dValorVenda = frmPag._strPgto.dLiquido

                    If Not PBM.ClassPBM.IniciarPagamento(Me, _strPbmAut) Then

                        bRet = False
                        Exit Try

                    Else

                        With frmPag._strPbm

                            .dValorPbm = _strPbmAut.dVlrPbm
                            .sAutorizacao = _strPbmAut.sNroAutorizacao
                            .sDscPbm = _strPbmAut.sDscPbm
                            .sCodPBM = _strPbmAut.sCodPbm

                        End With

                    End If

                End If

                ' CPF requirement: when _dForcaCpf is positive and the net value exceeds it (for
                ' example, a limit of 1000 and a net of 1200), a client with CNPJ/CPF, or a
                ' CNPJ/CPF in _drCgCpf, is needed.
                If _dForcaCpf > 0 AndAlso frmPag._strPgto.dLiquido > _dForcaCpf Then

                    If oPublica.oCliDataRow Is Nothing OrElse oPublica.oCliDataRow.Item("CNPJ_CPF").ToString.Trim = String.Empty Then

                        If _drCgCpf Is Nothing OrElse _drCgCpf("CNPJ_CPF").ToString.Trim = String.Empty Then

                            Call MessageBox.Show(Me, "Por Favor Identifique um cliente ou CNPJ/CPF!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                            ' With the identify button enabled, only the warning is shown and the
                            ' flow continues. With it disabled, the client lookup is forced, and a
                            ' failure ends with False.
                            If Not IdentificaCPFButton.Enabled Then

                                If Not Cliente() OrElse oPublica.oCliDataRow Is Nothing OrElse oPublica.oCliDataRow("CNPJ_CPF").ToString.Trim = String.Empty Then

                                    Call MessageBox.Show(Me, "Valor de Venda Obrigatório Identificação de CNPJ/CPF, Verifique !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                    bRet = False
                                    bFlgI = False
                                    Exit Try

                                End If

                            End If

                        End If

                    End If

                End If

                Dim dVlrAcres As Decimal = 0D
                Dim dVlrMercadoria As Decimal
                Dim dVaBruto As Decimal = 0
                Dim dValorNota As Decimal = 0
                Dim iConta As Integer = 0D
                Dim dVlrRatNota As Decimal = 0

                'Adiciona Imposro / Valor de Desconto(PBM)
                If frmPag._strPgto.iTipoOpe = 3 AndAlso _drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper = "N" Then
                    ' For sales on a "N" caixa, NFevNF returns the nota value, and its excess over
                    ' the net becomes _strVenda.dVLR_IMPOSTO. For example, a nota of 110 with a
                    ' net of 100 gives a tax of 10, and both gross and net become 110.
                    ' dVlrRatNota, also passed to NFevNF, is tested below.
                    dValorNota = NFevNF(dVlrRatNota)

                    _strVenda.dVLR_IMPOSTO = dValorNota - frmPag._strPgto.dLiquido

                    frmPag._strPgto.dBruto = dValorNota
                    frmPag._strPgto.dLiquido = dValorNota
                    Me.LiquidoLabel.Text = objAUX.FormatDec(CStr(dValorNota), 2)

                    ' Paired with the VerificaGrid(False, …) calls after the dialog and on
                    ' failure; before the failure call, _strVenda.dVLR_IMPOSTO is set back to 0.
                    Call VerificaGrid(True, bFlgE)

                End If

                ' Freight joins the gross and the accumulated total when Nota.SomarFreteBC accepts
                ' the order's freight type, or when NFevNF left a positive dVlrRatNota.
                If Nota.SomarFreteBC(_strOrcamento.sCOD_TIPO_FRETE) OrElse dVlrRatNota > 0 Then

                    dVlrDescTot += _strOrcamento.dVLR_FRETE

                    frmPag._strPgto.dVlrFrete = _strOrcamento.dVLR_FRETE
                    frmPag._strPgto.dBruto += _strOrcamento.dVLR_FRETE

                End If

                ' The service value enters gross and acréscimo in full, but enters the accumulated
                ' total net of _dArred. For example, a service of 5 with _dArred 0.50 adds 4.50
                ' there.
                dVlrDescTot += (_strOrcamento.dVLR_SERVICO - frmPag._dArred)

                frmPag._strPgto.dVlrAcrescimo = _strOrcamento.dVLR_SERVICO
                frmPag._strPgto.dBruto += _strOrcamento.dVLR_SERVICO

                ' The tax from _strVenda is added to both the gross and the accumulated total, and
                ' it is shown to the dialog as dVlrImposto.
                frmPag._strPgto.dBruto += _strVenda.dVLR_IMPOSTO
                dVlrDescTot += _strVenda.dVLR_IMPOSTO

                frmPag._strPgto.dVlrImposto = _strVenda.dVLR_IMPOSTO

                dVlrDescTot += dValorPMCDO

                ' Only the difference between the accumulated total and dLiquido is applied, so a
                ' positive accumulated total becomes the new net. An accumulated 105 against a net
                ' of 100 gives +5, so the net becomes 105; an accumulated 90 gives -10, so the net
                ' becomes 90. A total of zero, or one equal to the net, leaves the net unchanged.
                If dVlrDescTot > 0 AndAlso dVlrDescTot <> frmPag._strPgto.dLiquido Then

                    dVlrDescTot = dVlrDescTot - frmPag._strPgto.dLiquido

                Else

                    dVlrDescTot = 0

                End If

                frmPag._strPgto.dLiquido += dVlrDescTot

                ' Discount offered to the dialog: gross plus PMCDO, minus the original net plus
                ' the non-"Q" quantity amount. For example, a gross of 120, PMCDO 0, net 100 and 0
                ' give 20.
                frmPag._strPgto.dVlrDesconto = (frmPag._strPgto.dBruto + dValorPMCDO) - (dVlrLiq + dValorProdQtd)

                ' Earlier payments, credit and crediário tables are given back to the dialog only
                ' when no tax was added. With tax, the dialog starts without them.
                If _strVenda.dVLR_IMPOSTO = 0 Then

                    frmPag._dtPagto = _dtPagto
                    frmPag._dtCred = _dtCred
                    frmPag.oCrediarioAuxiliar = _dtCrediarioAuxiliar

                End If


                ' The dialog receives this form's labels themselves, not their text, so anything
                ' it writes to them shows on the checkout.
                frmPag._sTerminal = _sTerminal

                frmPag.LiquidoLabel = Me.LiquidoLabel
                frmPag.VlrSubTotalLabel = Me.VlrSubTotalLabel

                ' Blocks until the operator pays or goes back; every result below is read from
                ' frmPag.
                frmPag.ShowDialog(Me)
                ' The payment screen may end by hiding itself (a partial crediário): Mono then leaves its owner disabled.
                Me.Enabled = True

                ' After going back, a recalculation (_bRecal) also drops the identified client and
                ' dependants.
                If frmPag._bF9 Then

                    'SETA VALOR DE IMPOSTO ZERADO PARA NÃO SER CONTADO 2X
                    _strVenda.dVLR_IMPOSTO = 0

                    'NECÁRIO VOLTAR O TOTAL DA VENDA ANTES INCLUIR O IMPOSTO
                    'CASO A VENDA NÃO POSSUIR O TOTAL DA VENDA FICARA COM O
                    'TOTAL ERRADO

                    If frmPag._bRecal Then
                        oPublica.oCliDataRow = Nothing
                        oPublica.oDepDataRow = Nothing
                        oPublica.oDepDepDataRow = Nothing
                    End If

                    Dim bAlteraPgto As Boolean = False

                    ' The question is asked only when the dialog returned a non-empty crediário
                    ' table. Answering No keeps both tables for the next attempt.
                    If Not (frmPag.oCrediarioAuxiliar Is Nothing OrElse frmPag.oCrediarioAuxiliar.Rows.Count <= 0) Then

                        bAlteraPgto = MessageBox.Show(Me, "Deseja Alterar a Forma de Pagamento ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes

                    End If

                    If bAlteraPgto Then

                        _dtCrediarioAuxiliar = New DataTable
                        _dtPagto = New DataTable

                    End If

                End If

                ' Second grid pass: _dVlrDescTotalVenda is rebuilt from zero as the sum of column
                ' 21 over rows not marked "C", with blanks written back as 0, and the cash
                ' discount is then added.
                _dVlrDescTotalVenda = 0

                For Lin As Integer = 0 To Me.ProdutoDataGridView.RowCount - 1

                    With Me.ProdutoDataGridView.Rows(Lin)

                        If Not .Cells(7).Value = "C" Then

                            If (.Cells(21).Value Is DBNull.Value) OrElse (.Cells(21).Value.ToString() = String.Empty) Then

                                .Cells(21).Value = 0

                            End If

                            _dVlrDescTotalVenda += .Cells(21).Value

                        End If

                    End With

                Next

                'Não somar desconto PreVenda
                _dVlrDescTotalVenda += Convert.ToDecimal(Me.VlrDescCxTextBox.Text)


                ' The alert is modeless and is refreshed explicitly, because the work that follows
                ' runs on the same thread before the window could otherwise repaint.
                oFrmShowAlert.lblMSG.Text = "Finalizando Venda"
                oFrmShowAlert.Show(Me)
                oFrmShowAlert.lblMSG.Refresh()
                oFrmShowAlert.Refresh()

                ' Results copied back from the dialog: bBack for the caller, the updated ECF
                ' discount, the titles passed to StringFinalizaVenda, and the change-exit flag.
                bBack = frmPag._bF9

                _dDescEcf = frmPag._dDescEcf

                dttIN = frmPag._strTitVda

                bSaidaTroco = frmPag._bSaidaTroco

                ' With an ECF, the PMCDO amount is also added to the coupon discount.
                If _bEcf Then

                    If dValorPMCDO > 0 Then _dDescEcf += dValorPMCDO

                End If

                Call VerificaGrid(False, False, frmPag._bRecal)

                ' An empty _sSqlPgto means the dialog produced no payment, and control goes to the
                ' Else near the end, which finalizes nothing.
                If frmPag._sSqlPgto <> String.Empty Then

                    'Begin Log
                    objLogERR.LogSimples(vbTab & ">> Pagamento: TipoOperacao => " & (frmPag._strPgto.iTipoOpe))
                    'End Log

                    If oPublica.oCliDataRow IsNot Nothing Then

                        ' Client data is loaded only when a client row exists, before the form is
                        ' shown again behind the alert.
                        Call DadosCliente()

                    End If

                    Call Me.Show()

                    ' On a "N" caixa with no identified client, the payment SQL is dropped.
                    ' StringFinalizaVenda then receives an empty payment part, and a Quitação
                    ' command starts with StringQuitacao alone.
                    If oPublica.oCliDataRow Is Nothing AndAlso _drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper = "N" Then
                        frmPag._sSqlPgto = String.Empty 'Select à Vista Aqui
                    End If

                    objLogERR.LogSimples(vbTab & ">> Conectar Base Local")

                    ' If the local base cannot be reached, _bFecha is set and Sair is called after
                    ' the warning.
                    If Not FuncoesClass.ConectarLocal(_oComandoLocal) Then

                        Call MessageBox.Show(Me, "Conexão Com a Base Local Fechada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        _bFecha = True

                        Call Sair()

                    End If

                    objLogERR.LogSimples(vbTab & "<< Conectar Base Local: True")

                    ' From here on, _sVenda holds the status returned by the dialog. The GravaNota
                    ' calls, the sQuitacao checks and the management coupons use this value.
                    _sVenda = frmPag._strPgto.sStatus

                    dtPagamento = frmPag._dtPagamento
                    ' Reset, so that only a successful write path below sets it back to True.
                    bRet = False
                    TotalLabel.Text = "Recebido"

                    ' Only the first card row's code is passed to StringFinalizaVenda.
                    If frmPag._dtDadosCartao.Rows.Count > 0 Then
                        sCodCartao = frmPag._dtDadosCartao.Rows(0).Item("COD_CARTAO").ToString.Trim
                    End If

                    ' The finalizing command shares the local connection, so every write below
                    ' goes to the same base that was just connected.
                    oComandoSql.Connection = _oComandoLocal.Connection

                    ' Quitação: the command is the dialog's payment SQL followed by
                    ' StringQuitacao, keyed by the title in TorneRia.Publicas.oTitulo. Appending
                    ' "" turns a Nothing field into an empty string before Trim.
                    If frmPag._strPgto.iTipoOpe = 2 Then

                        oComandoSql.CommandText = frmPag._sSqlPgto & StringQuitacao(dtPagamento, VlrDescCxTextBox.Text)

                        oVendas.NroVenda = Trim(TorneRia.Publicas.oTitulo.nroTitulo & "")
                        oVendas.DtaHraVenda = Trim(TorneRia.Publicas.oTitulo.dtaGeracao & "")
                        oVendas.NroOrcamento = ""
                        oVendas.DtaHraOrcamento = ""

                        ' For Quitação, the gross is the sum of every payment row's VLR_PAGAMENTO.
                        For Each drVda As DataRow In dtPagamento.Rows

                            oVendas.Totais.ValorVendaBruto += drVda.Item("VLR_PAGAMENTO")

                        Next

                        With oComandoSql.Parameters

                            .Clear()
                            .AddWithValue("@CODLOJA", sCodLoja)
                            .AddWithValue("@NROVENDA", TorneRia.Publicas.oTitulo.nroTitulo)
                            .AddWithValue("@DTAHRAVENDA", TorneRia.Publicas.oTitulo.dtaGeracao)

                        End With

                        ' When VerBancos holds, the SQL from VerificaVendaTitulo is appended to
                        ' the same command. It is built from the title number, the client and the
                        ' generation date, which is used for both date arguments.
                        If VerBancos() Then
                            oComandoSql.CommandText &= VerificaVendaTitulo(oComandoSql.Connection, "" & TorneRia.Publicas.oTitulo.nroTitulo, "" & TorneRia.Publicas.oTitulo.codCliente, TorneRia.Publicas.oTitulo.dtaGeracao, TorneRia.Publicas.oTitulo.dtaGeracao)
                        End If

                    Else

                        _sVenda = frmPag._strPgto.sStatus

                        ' Sale and Devolução: StringFinalizaVenda builds the whole finalizing SQL
                        ' from the troco, the payment SQL, the card code, the fiscal document, the
                        ' received amount, the titles and the change-exit flag.
                        oComandoSql.CommandText = StringFinalizaVenda(frmPag._strPgto.dTroco, frmPag._sSqlPgto, sCodCartao, sDocFiscal, sMsgErroSAT, dVlrRecebido, dttIN, bSaidaTroco, _sDespecial)

                        ' The sale, order and comanda keys are set on the log before anything is
                        ' written, so later log lines carry them.
                        objLogERR.NroVenda = _strVenda.sNRO_VENDA
                        objLogERR.NroOrcamento = _strVenda.sNRO_ORCAMENTO
                        objLogERR.Comanda = _sComanda

                        objLogERR.LogSistema(vbTab & "StringFinalizaVenda")

                        oVendas.NroVenda = _strVenda.sNRO_VENDA.Trim
                        oVendas.DtaHraVenda = _strVenda.sDTA_HRA_VENDA.Trim
                        oVendas.NroOrcamento = _strOrcamento.sNRO_ORCAMENTO.Trim
                        oVendas.DtaHraOrcamento = _strOrcamento.sDTA_ORCAMENTO.Trim
                        oVendas.Totais.ValorVendaTroco = frmPag._strPgto.dTroco

                        dVlrCrediario = 0

                        ' Adds Convenio, Crediario and ContaCorrente payments into dVlrCrediario.
                        ' Each Crediario row rebuilds dtCrediario from the dialog's crediário
                        ' titles with dValor 0, and after each of these rows the first fatura's
                        ' dValor is set to the running sum.
                        For iLinha As Integer = 0 To dtPagamento.Rows.Count - 1 Step 1 'Geração Crediario

                            With dtPagamento.Rows(iLinha)

                                Select Case .Item("COD_MEIO_PAGAMENTO")

                                    Case MeioPagamentoSeven.Convenio, MeioPagamentoSeven.Crediario, MeioPagamentoSeven.ContaCorrente

                                        dVlrCrediario += Convert.ToDecimal(.Item("VLR_PAGAMENTO"))

                                        If .Item("COD_MEIO_PAGAMENTO") = MeioPagamentoSeven.Crediario Then
                                            dtCrediario = New List(Of Nota.Fatura)

                                            For Each drTitCred As Almevik.ClassEstrutura.TB_TITULO_FINANCEIRO In frmPag._strTitCrediario
                                                dtCrediario.Add(New Nota.Fatura With {
                                               .dValor = 0,
                                               .dValorParc = drTitCred.dVLR_TITULO,
                                               .iNrDias = drTitCred.iNRO_PERIODO,
                                               .iParcela = drTitCred.iIDE_SEQFIS,
                                               .sDtaVenc = drTitCred.sDTA_VENCIMENTO})
                                            Next
                                        End If

                                        ' Crediario 70 followed by Convenio 30 sets the first
                                        ' fatura to 70, then to 100; the reverse order also ends
                                        ' at 100. The element is read out, changed and stored
                                        ' back, which also works if Nota.Fatura is a value type.
                                        If dVlrCrediario > 0 And dtCrediario IsNot Nothing And dtCrediario.Count > 0 Then
                                            Dim oFaturas As Nota.Fatura = dtCrediario(0)
                                            oFaturas.dValor = dVlrCrediario
                                            dtCrediario(0) = oFaturas
                                        End If

                                End Select

                            End With

                            ' ValorVendaBruto accumulates every payment row, not only the
                            ' crediário ones.
                            oVendas.Totais.ValorVendaBruto += dtPagamento.Rows(iLinha).Item("VLR_PAGAMENTO")

                        Next

                        ' Parameters for the finalizing SQL: sale and order keys, the store, the
                        ' seller text box, and every prescription parameter from _oParReceita.
                        With oComandoSql.Parameters

                            .Clear()
                            .AddWithValue("@NROVENDA", _strVenda.sNRO_VENDA)
                            .AddWithValue("@DTAHRAVENDA", _strVenda.sDTA_HRA_VENDA)
                            .AddWithValue("@NROORCAMENTO", _strOrcamento.sNRO_ORCAMENTO)
                            .AddWithValue("@DTAORCAMENTO", _strOrcamento.sDTA_ORCAMENTO)
                            .AddWithValue("@CODLOJA", _strVenda.sCOD_LOJA)
                            .AddWithValue("@CODUSUARIOSISTEMA", Trim(Me.VendedorTextBox.Text))
                            For iRec As Integer = 0 To _oParReceita.Count - 1 : .AddWithValue(_oParReceita.ItemName(iRec), _oParReceita(iRec)) : Next
                            ' Client and consumer are sent as DBNull when not identified. The
                            ' consumer comes from oDepDepDataRow first, then from oDepDataRow.
                            If Not oPublica.oCliDataRow Is Nothing Then
                                .AddWithValue("@CODCLIENTE", oPublica.oCliDataRow.Item("COD_CLIENTE"))
                            Else
                                .AddWithValue("@CODCLIENTE", DBNull.Value)
                            End If

                            If Not oPublica.oDepDepDataRow Is Nothing Then
                                .AddWithValue("@CODCONSUMIDOR", oPublica.oDepDepDataRow.Item("COD_CONSUMIDOR"))
                            Else
                                If Not oPublica.oDepDataRow Is Nothing Then
                                    .AddWithValue("@CODCONSUMIDOR", oPublica.oDepDataRow.Item("COD_CONSUMIDOR"))
                                Else
                                    .AddWithValue("@CODCONSUMIDOR", DBNull.Value)
                                End If

                            End If

                        End With

                        ' Writes a replayable script to the sale-control log: each parameter as a
                        ' varchar(max) declare with its value quoted, then the command text. Any
                        ' error while composing it is swallowed, so logging cannot stop the sale.
                        Try

                            If Not oComandoSql.Parameters Is Nothing AndAlso oComandoSql.Parameters.Count > 0 Then

                                sDadoPagamento &= "-- Declaracoes dos Parametros" & vbNewLine
                                For Lin As Integer = 0 To oComandoSql.Parameters.Count - 1

                                    ' DBNull values appear as empty quoted strings in the
                                    ' declares.
                                    sDadoPagamento &= "declare " & oComandoSql.Parameters.ItemName(Lin) & " varchar(max) = '" & oComandoSql.Parameters.ItemValue(Lin).ToString & "'" & vbNewLine

                                Next
                                sDadoPagamento &= vbNewLine

                            End If

                            sDadoPagamento &= "-- Comando (CONFIRMAPAGAMENTO)" & vbNewLine
                            sDadoPagamento &= oComandoSql.CommandText & vbNewLine

                            Call LogVendaControle("G", sDadoPagamento)


                        Catch ex As Exception

                        End Try

                    End If

                    ' An empty command means nothing was built, and the Else below sets bRet
                    ' False.
                    If oComandoSql.CommandText <> String.Empty Then

                        ' MontaPagamento fills clsNfce from the card data and the payment rows.
                        ' clsNfce is then passed to every emission, PBM and TEF call below.
                        Call MontaPagamento(clsNfce, frmPag._dtDadosCartao, dtPagamento, DocComprovante)


                        ' Non-ECF sales and Devolução choose the emission by
                        ' COD_IMPRESSORA_FISCAL; ECF operations and every Quitação go to the Else
                        ' branch.
                        If Not _bEcf AndAlso Not frmPag._strPgto.iTipoOpe = 2 Then
                            Select Case _drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper

                                Case "N" 'NFE

                                    ' The nota is issued first, with the crediário faturas, and
                                    ' the sale is written to the base only after it succeeds.
                                    If GravaNota(sMsgErroSAT, oComandoSql, sDocFiscal, _sVenda, clsNfce, frmPag._strPgto.dTroco, "", "", "", "", dtCrediario) Then

                                        bRet = GravarVendaBase(oComandoSql, sException)

                                        'ROTINA CRIADA PARA IMPRESSAO QUANDO O GRID E VERDE(COMANDA)
                                        Try

                                            ' Labels are printed only when _bEtiqueta is set and
                                            ' the order's label query returns rows; the first row
                                            ' feeds the label form. A label error is registered
                                            ' and shown, but it does not change bRet.
                                            If _bEtiqueta Then
                                                oComandoLocal.Connection = _oComandoLocal.Connection
                                                oComandoLocal.CommandText = ComandoClass.OrcamentosEtq(sCodLoja, _strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sDTA_ORCAMENTO)

                                                If _oAdo.GenericReadSql(dtBuscaEtq, oComandoLocal, "Etiqueta", Nothing, True) Then

                                                    If dtBuscaEtq.Rows.Count > 0 Then
                                                        oFrimpEtq._bCheckout = True
                                                        oFrimpEtq.odrInfo = dtBuscaEtq.Rows(0)
                                                        oFrimpEtq.ShowDialog(Me)
                                                    End If

                                                End If

                                            End If
                                        Catch ex As Exception
                                            Util.Registra_Ocor("Não Foi Gerar Etiqueta (" & _strVenda.sNRO_VENDA & ")" & vbNewLine & ex.Message, _oData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, "K", _strVenda.sNRO_VENDA, _drCaixa("COD_USUARIO_SISTEMA").ToString, _oComandoLocal.Connection)
                                            MessageBox.Show(Me, ex.Message, "Erro Etiqueta!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        End Try

                                    Else
                                        ' A nota failure leaves bRet False and registers an
                                        ' occurrence; errors from the registry itself are ignored.
                                        bRet = False
                                        Try
                                            Util.Registra_Ocor("Não Foi POssível Gravar Nota (" & _strVenda.sNRO_VENDA & ")", _oData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, "K", _strVenda.sNRO_VENDA, _drCaixa("COD_USUARIO_SISTEMA").ToString, _oComandoLocal.Connection)
                                        Catch
                                        End Try
                                    End If

                                Case "0"

                                    ' On a "0" caixa, a Devolução (iTipoOpe 1) is written with no
                                    ' fiscal document. Otherwise, FLG_TIPO_TERMINAL "S" selects
                                    ' SAT and any other value selects NFCe.
                                    If frmPag._strPgto.iTipoOpe = 1 Then

                                        bRet = GravarVendaBase(oComandoSql, sException)

                                    ElseIf _drCaixa("FLG_TIPO_TERMINAL").ToString.Trim.ToUpper = "S" Then

                                        ' DocComprovante and sException are cleared, so only
                                        ' failures of this attempt decide between cancelling and
                                        ' writing.
                                        DocComprovante = String.Empty

                                        sException = Nothing

                                        ' Order of steps: emit the SAT document, confirm PBM with
                                        ' its number, finalize TEF only if PBM succeeded, and
                                        ' write the base last. Any failure text in DocComprovante
                                        ' cancels the emitted document instead of writing the
                                        ' sale.
                                        If GravaSat(sMsgErroSAT, False, clsNfce, sDocFiscal, dVlrRecebido) Then

                                            Dim sNroVendaPgto As String = _strCfec.sNrNum

                                            If Not (ConfirmaPBM(sNroVendaPgto, oComandoSql.CommandText, clsNfce)) Then
                                                DocComprovante = "Erro ao Confirmar PBM !"
                                            ElseIf Not FinalizarTEF(dtPagami, clsNfce, bFechaTEF) Then
                                                DocComprovante = "Erro ao Finalizar TEF !"
                                            End If

                                            If DocComprovante <> "" Then
                                                ' bEmitiuFiscal becomes the negation of the cancel
                                                ' result, so it stays True when cancelling fails,
                                                ' and the failure block below tries again.
                                                If bEmitiuFiscal Then bEmitiuFiscal = Not SAT.CancelaCupomAtual(Me, "ConfirmaPagamento", _strImpressora, _strVendaCfe, _strCfec)
                                            Else
                                                ' bCFeVincula False is what Fim_TEF_VDA receives if
                                                ' the write then fails.
                                                bCFeVincula = False
                                                bRet = GravarVendaBase(oComandoSql, sException)

                                                If Not bRet Then
                                                    DocComprovante = "Erro ao Finalizar Gravação no Banco de Dados (" & sTituloVDA & ") !"
                                                End If
                                            End If

                                        Else
                                            ' When GravaSat fails, its message is shown,
                                            ' VerificaPbm(True) runs and an occurrence is
                                            ' registered; errors from the registry are ignored.
                                            If sMsgErroSAT <> String.Empty Then
                                                Call MessageBox.Show(Me, sMsgErroSAT, "Erro GravaSat!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If

                                            Call VerificaPbm(True)

                                            Try

                                                Util.Registra_Ocor("Não Foi POssível Gravar SAT (" & _strVenda.sNRO_VENDA & ")", _oData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, "K", _strVenda.sNRO_VENDA, _drCaixa("COD_USUARIO_SISTEMA").ToString, _oComandoLocal.Connection)

                                            Catch Ex As Exception
                                            End Try

                                        End If

                                        If Not bRet Then

                                            If bEmitiuFiscal Then bEmitiuFiscal = Not SAT.CancelaCupomAtual(Me, "ConfirmaPagamento", _strImpressora, _strVendaCfe, _strCfec)

                                            ' Fim_TEF_VDA receives the failure text, the
                                            ' vinculation flag and bFechaTEF. An exception
                                            ' captured by GravarVendaBase is then rethrown, so the
                                            ' outer Catch logs it with the SQL.
                                            Call Fim_TEF_VDA(DocComprovante, "Atenção (SAT)", bCFeVincula, bFechaTEF)

                                            If Not sException Is Nothing Then
                                                Throw New Exception(sException.Message, sException)
                                            End If

                                        End If

                                    Else

                                        DocComprovante = String.Empty
                                        sException = Nothing

                                        ' Same sequence as SAT, with the NFCe number. bFlgI is
                                        ' passed to GravaNfce and is read again after this block.
                                        If GravaNfce(sMsgErroSAT, False, clsNfce, bFlgI) Then

                                            Dim sNroVendaPgto As String = _strNfce.sNumNfce

                                            If Not (ConfirmaPBM(sNroVendaPgto, oComandoSql.CommandText, clsNfce)) Then
                                                DocComprovante = "Erro ao Confirmar PBM !"
                                            ElseIf Not FinalizarTEF(dtPagami, clsNfce, bFechaTEF) Then
                                                DocComprovante = "Erro ao Finalizar TEF !"
                                            End If

                                            If DocComprovante <> "" Then
                                                objLogERR.LogSimples(vbTab & "Cancelando NFCe: Mensagem - " & DocComprovante & " / Emitiu: " & bEmitiuFiscal.ToString)
                                                ' Nfce needs the form and the terminal code before
                                                ' CancelaCupomAtual. The first argument names the
                                                ' calling point: -01 here, -02 after a failed write.
                                                If bEmitiuFiscal Then
                                                    Nfce.oTela = Me
                                                    Nfce._sTerminal = _drCaixa("COD_TERMINAL").ToString.Trim
                                                    bEmitiuFiscal = Not Nfce.CancelaCupomAtual("ConfirmaPagamento-01", _strNfce, , _strVenda)
                                                End If

                                            Else
                                                bCFeVincula = False
                                                bRet = GravarVendaBase(oComandoSql, sException)

                                                If Not bRet Then
                                                    DocComprovante = "Erro ao Finalizar Gravação no Banco de Dados (" & sTituloVDA & ")!"
                                                End If
                                            End If

                                        Else

                                            If sMsgErroSAT <> String.Empty Then
                                                Call MessageBox.Show(Me, sMsgErroSAT, "Erro GravarNfce!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If

                                            Call VerificaPbm(True)

                                            Try

                                                Util.Registra_Ocor("Não Foi POssível Gravar NFCE (" & _strVenda.sNRO_VENDA & ")", _oData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, "K", _strVenda.sNRO_VENDA, _drCaixa("COD_USUARIO_SISTEMA").ToString, _oComandoLocal.Connection)

                                            Catch Ex As Exception
                                            End Try

                                        End If


                                        ' bRet is still False when the write failed or when PBM or
                                        ' TEF failed, and the NFCe is cancelled here if the first
                                        ' cancel did not succeed.
                                        If Not bRet Then

                                            If bEmitiuFiscal Then
                                                Nfce.oTela = Me
                                                Nfce._sTerminal = _drCaixa("COD_TERMINAL").ToString.Trim
                                                bEmitiuFiscal = Not Nfce.CancelaCupomAtual("ConfirmaPagamento-02", _strNfce, , _strVenda)
                                            End If

                                            Call Fim_TEF_VDA(DocComprovante, "Atenção (NFCe)", bCFeVincula, bFechaTEF)

                                            If Not sException Is Nothing Then
                                                Throw New Exception(sException.Message, sException)
                                            End If

                                        End If

                                    End If

                                Case "M"

                                    ' On a "M" caixa, the sale is written first. A ticket is built
                                    ' by AlimentaArquivoTicketE and printed only when FLG_IMPRIME
                                    ' is "S".
                                    bRet = GravarVendaBase(oComandoSql, sException)

                                    If bRet Then

                                        If _drCaixa("FLG_IMPRIME").ToString.ToUpper.Trim = "S" Then
                                            sDocNroRef = FuncoesClass.AlimentaArquivoTicketE(_strOrcamento, _strEntrega, Me.ProdutoDataGridView, _bEndDep, _drVendedor, 40, Me.TotalVlrLabel.Text, Me.LiquidoLabel.Text, False, frmPag._strPgto.dTroco)
                                            Call Imprimir(_strVenda.sNRO_VENDA, sDocNroRef)
                                        End If

                                    Else
                                        Try
                                            Util.Registra_Ocor("Não Foi POssível Gravar Homologação (" & _strVenda.sNRO_VENDA & ")", _oData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, "K", _strVenda.sNRO_VENDA, _drCaixa("COD_USUARIO_SISTEMA").ToString, _oComandoLocal.Connection)
                                        Catch Ex As Exception
                                        End Try
                                    End If

                            End Select
                        Else

                            ' At this point, bImprimePRAZO is True only for Devolução and
                            ' Quitação, so their command is executed directly. A Quitação also
                            ' finalizes TEF, and a TEF failure sets bRet False and closes TEF
                            ' through Fim_TEF_VDA.
                            If bImprimePRAZO Then

                                bRet = _oAdo.GenericExecSqlNonQuery(oComandoSql, False, False, True, True)

                                'QUITAÇÃO MERCANTIL

                                If _sVenda = sQuitacao Then

                                    If Not (FinalizarTEF(dtPagami, clsNfce, bFechaTEF)) Then
                                        DocComprovante = "Erro ao Finalizar TEF !"
                                        bRet = False
                                        Call Fim_TEF_VDA(DocComprovante, "Atenção", bCFeVincula, bFechaTEF)
                                    End If

                                End If

                            Else

                                DocComprovante = ""

                                ' ECF sales: FinalizaPagamento closes the fiscal payment, PBM is
                                ' confirmed with the COO, TEF is finalized, and only then is the
                                ' base written.
                                If FinalizaPagamento(_drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper, sDocFiscal, dtPagami, clsNfce) Then

                                    bCFeVincula = False

                                    Dim sNroVendaPgto As String = _strEstFiscal.sCoo

                                    If Not (ConfirmaPBM(sNroVendaPgto, oComandoSql.CommandText, clsNfce)) Then
                                        DocComprovante = "Erro ao Confirmar PBM !"
                                    ElseIf Not FinalizarTEF(dtPagami, clsNfce, bFechaTEF) Then
                                        DocComprovante = "Erro ao Finalizar TEF !"
                                    End If

                                    ' A PBM or TEF failure is shown and registered, and the ECF
                                    ' coupon is cancelled with the sale keys; bRet stays False.
                                    If DocComprovante <> "" Then

                                        Call MessageBox.Show(Me, DocComprovante, "Atenção (ECF)", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                                        Try
                                            Util.Registra_Ocor(DocComprovante & " (" & _strVenda.sNRO_VENDA & ")", _oData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, "K", _strVenda.sNRO_VENDA, _drCaixa("COD_USUARIO_SISTEMA").ToString, _oComandoLocal.Connection)
                                        Catch Ex As Exception
                                        End Try

                                        ' Cleared, so the Fim_TEF_VDA call below shows only the
                                        ' cancel error, if there is one.
                                        DocComprovante = ""
                                        If _bEcf AndAlso Not CancelaCupom(_drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper, _strVenda.sNRO_VENDA, _strVenda.sDTA_HRA_VENDA, _strVenda.dVLR_VENDA) Then
                                            DocComprovante = "Não Foi Possível Cancelar Cupom Fiscal!"
                                        End If

                                    Else
                                        bRet = GravarVendaBase(oComandoSql, sException)
                                        If bRet Then
                                            ' With a manual number in _sManual, a nota is also
                                            ' issued after the write, and UpdateIde is run for the
                                            ' sale with that number in a second write.
                                            If _sManual <> String.Empty Then
                                                bRet = GravaNota(sMsgErroSAT, oComandoSql, sDocFiscal, _sVenda, clsNfce, frmPag._strPgto.dTroco)
                                                If bRet Then
                                                    oComandoSql.CommandText = ComandoClass.UpdateIde(_strVenda.sNRO_VENDA, _sManual, _strVenda.sDTA_HRA_VENDA, sCodLoja)
                                                    oComandoSql.Connection = _oComandoLocal.Connection
                                                    bRet = GravarVendaBase(oComandoSql, sException)
                                                Else
                                                    Try
                                                        Util.Registra_Ocor("Não Foi POssível Gravar Nota Manual (" & _strVenda.sNRO_VENDA & ")", _oData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, "K", _strVenda.sNRO_VENDA, _drCaixa("COD_USUARIO_SISTEMA").ToString, _oComandoLocal.Connection)
                                                    Catch Ex As Exception
                                                    End Try
                                                End If
                                            End If

                                        Else
                                            Try
                                                Util.Registra_Ocor("Não Foi POssível Gravar Venda (" & _strVenda.sNRO_VENDA & ")", _oData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, "K", _strVenda.sNRO_VENDA, _drCaixa("COD_USUARIO_SISTEMA").ToString, _oComandoLocal.Connection)
                                            Catch Ex As Exception
                                            End Try
                                        End If

                                        If Not bRet Then
                                            DocComprovante = "Erro ao Finalizar Gravação no Banco de Dados (" & sTituloVDA & ") !"
                                        End If

                                    End If

                                    ' After a successful ECF write, a crediário amount prints a
                                    ' "P" management coupon with that amount.
                                    If bRet Then

                                        If dVlrCrediario > 0 Then
                                            Call CupomGerencialEcf("P", oDadosCupom, dVlrCrediario, "", 0)
                                        End If

                                        ' When the coupon returned a COO, the first payment row's
                                        ' meio picks the label; an empty payment table counts as
                                        ' PRAZO. With _bPaf, the coupon counters are stored by
                                        ' GravaCupom after CInt conversion.
                                        If oDadosCupom.sCOO IsNot Nothing AndAlso Not oDadosCupom.sCOO = String.Empty Then

                                            If dtPagamento.Rows.Count > 0 Then

                                                Select Case dtPagamento.Rows(0).Item("COD_MEIO_PAGAMENTO")

                                                    Case MeioPagamentoSeven.Dinheiro : sMsgPaGo = "DINHEIRO"
                                                    Case MeioPagamentoSeven.TEF, MeioPagamentoSeven.Cartao : sMsgPaGo = "CARTAO"
                                                    Case MeioPagamentoSeven.Cheque : sMsgPaGo = "CHEQUE"
                                                    Case MeioPagamentoSeven.Convenio, MeioPagamentoSeven.Crediario, MeioPagamentoSeven.ContaCorrente
                                                        sMsgPaGo = "PRAZO"
                                                    Case MeioPagamentoSeven.Outros : sMsgPaGo = "OUTROS"
                                                    Case MeioPagamentoSeven.Pix : sMsgPaGo = "PIX"

                                                End Select

                                            Else
                                                sMsgPaGo = "PRAZO"
                                            End If

                                            If _bPaf Then
                                                If oDadosCupom.sCOO IsNot Nothing AndAlso Not oDadosCupom.sCOO = String.Empty Then
                                                    Call FuncoesClass.GravaCupom(sCodLoja, _drCaixa("COD_TERMINAL").ToString, _strVenda.sDTA_HRA_VENDA, "RG", sMsgPaGo, _strVenda.sNRO_VENDA, _strVenda.sDTA_HRA_VENDA, CInt(oDadosCupom.sCOO), CInt(oDadosCupom.sCCF), CInt(oDadosCupom.sCDC), CInt(oDadosCupom.sGRG), CInt(oDadosCupom.sGNF), "N", 0, dVlrCrediario)
                                                End If
                                            End If

                                        End If

                                    End If

                                Else
                                    ' FinalizaPagamento failed: only VerificaPbm(True) runs, and
                                    ' bRet stays False.
                                    Call VerificaPbm(True)
                                End If

                                If Not bRet Then

                                    Call Fim_TEF_VDA(DocComprovante, "Atenção (ECF)", bCFeVincula, bFechaTEF)

                                End If

                            End If
                        End If

                        ' Closes the progress alert before the message boxes that follow.
                        Call FechaShow(oFrmShowAlert)

                    Else

                        bRet = False
                        bFlgI = False

                    End If


                    ' Result handling for the main path. A failure sets _bErro and shows the
                    ' SAT/NFCe message, if any; a success prints coupons, handles boletos and
                    ' fidelidade, and closes the checkout screen.
                    If Not bFlgI Then

                        Call Auxiliar.FechaShow(oFrmShowAlert)

                        If Not bRet Then

                            _bErro = True

                            Call MessageBox.Show(Me, "Erro ao Finalizar " & sTituloVDA & " !" & vbNewLine & sMsgErroSAT, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        Else

                            ' Coupon printing applies only to caixas other than "M" and "N". A
                            ' Quitação for a fidelizado client skips the question, and for sales
                            ' bImprimePRAZO is already False.
                            If _drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper <> "M" AndAlso _drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper <> "N" Then

                                If _sVenda = sQuitacao AndAlso Not oPublica.oCliDataRow Is Nothing AndAlso oPublica.oCliDataRow.Item("COD_TIPO_CLIENTE") = tipoClienteEnum.FIDELIZADO Then

                                    bImprimePRAZO = False

                                End If

                                If bImprimePRAZO Then
                                    bImprimePRAZO = MessageBox.Show(Me, "Imprime Cupom de " & sTituloVDA & " ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes
                                End If

                                ' The ECF coupon uses the status returned by the dialog and the
                                ' crediário amount; a COO it returns is recorded as in the ECF
                                ' write path.
                                If _bEcf Then

                                    If bImprimePRAZO Then

                                        Call CupomGerencialEcf(_sVenda, oDadosCupom, dVlrCrediario, "", 0)

                                    End If

                                    If oDadosCupom.sCOO IsNot Nothing AndAlso Not oDadosCupom.sCOO = String.Empty Then

                                        If dtPagamento.Rows.Count > 0 Then

                                            Select Case dtPagamento.Rows(0).Item("COD_MEIO_PAGAMENTO")

                                                Case MeioPagamentoSeven.Dinheiro : sMsgPaGo = "DINHEIRO"
                                                Case MeioPagamentoSeven.TEF, MeioPagamentoSeven.Cartao : sMsgPaGo = "CARTAO"
                                                Case MeioPagamentoSeven.Cheque : sMsgPaGo = "CHEQUE"
                                                Case MeioPagamentoSeven.Convenio, MeioPagamentoSeven.Crediario, MeioPagamentoSeven.ContaCorrente
                                                    sMsgPaGo = "PRAZO"
                                                Case MeioPagamentoSeven.Outros : sMsgPaGo = "OUTROS"
                                                Case MeioPagamentoSeven.Pix : sMsgPaGo = "PIX"

                                            End Select

                                        Else
                                            sMsgPaGo = "PRAZO"
                                        End If

                                        If _bPaf Then
                                            Call FuncoesClass.GravaCupom(sCodLoja, _drCaixa("COD_TERMINAL").ToString, _strVenda.sDTA_HRA_VENDA, "RG", sMsgPaGo, _strVenda.sNRO_VENDA, _strVenda.sDTA_HRA_VENDA, CInt(oDadosCupom.sCOO), CInt(oDadosCupom.sCCF), CInt(oDadosCupom.sCDC), CInt(oDadosCupom.sGRG), CInt(oDadosCupom.sGNF), "N", 0, dVlrCrediario)
                                        End If
                                    End If


                                    ' Delivery data, either an entregador code or a delivery name,
                                    ' adds an "E" management coupon.
                                    If (_strOrcamento.sCOD_ENTREGADOR IsNot Nothing AndAlso _strOrcamento.sCOD_ENTREGADOR.ToString.Trim <> String.Empty) OrElse
                                          (_strEntrega.sDSC_NOME IsNot Nothing AndAlso _strEntrega.sDSC_NOME.ToString.Trim <> String.Empty) Then

                                        CupomGerencialEcf("E", oDadosCupom, 0)

                                    End If

                                ElseIf _drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper = "0" Then

                                    ' Non-ECF "0" caixas print the same coupons through the SAT or
                                    ' NFCe variants, chosen by FLG_TIPO_TERMINAL as in the
                                    ' emission step.
                                    If _drCaixa("FLG_TIPO_TERMINAL").ToString.Trim.ToUpper = "S" Then

                                        If bImprimePRAZO Then
                                            Call CupomGerencialSat(_sVenda, dVlrCrediario, "", 0)
                                        End If

                                        If (_strOrcamento.sCOD_ENTREGADOR IsNot Nothing AndAlso _strOrcamento.sCOD_ENTREGADOR.ToString.Trim <> String.Empty) OrElse
                                          (_strEntrega.sDSC_NOME IsNot Nothing AndAlso _strEntrega.sDSC_NOME.ToString.Trim <> String.Empty) Then

                                            Call CupomGerencialSat("E", 0, "", 0)

                                        End If

                                    Else

                                        If bImprimePRAZO Then
                                            Call CupomGerencialNfce(_sVenda, dVlrCrediario, "", 0)
                                        End If

                                        If (_strOrcamento.sCOD_ENTREGADOR IsNot Nothing AndAlso _strOrcamento.sCOD_ENTREGADOR.ToString.Trim <> String.Empty) OrElse
                                          (_strEntrega.sDSC_NOME IsNot Nothing AndAlso _strEntrega.sDSC_NOME.ToString.Trim <> String.Empty) Then

                                            Call CupomGerencialNfce("E", 0, "", 0)

                                        End If
                                    End If

                                End If

                            End If

                            ' Errors while handling boletos are shown as "Erro VerificaBoleto" and
                            ' do not change bRet; this includes reading Rows(0) of an empty
                            ' payment table.
                            Try

                                If dtPagamento.Rows(0).Item("COD_MEIO_PAGAMENTO") = MeioPagamentoSeven.Crediario Then

                                    sGeraBoleto = String.Empty

                                    ' Boletos are handled only when the first payment row is
                                    ' Crediario, the operation succeeded, the sale status is set
                                    ' and is neither "C" nor "D", and the crediário amount is
                                    ' positive.
                                    If bRet AndAlso
                                       _strVenda.sSTS_VENDA IsNot Nothing AndAlso
                                       _strVenda.sSTS_VENDA <> "C" AndAlso
                                       _strVenda.sSTS_VENDA <> "D" Then

                                        If dVlrCrediario > 0 Then

                                            ' CHK is the attachment type for boletos alone; CHKA
                                            ' is used once NFe files are attached as well.
                                            Dim sTipoAnexoNFe = "CHK"

                                            ' With the dialog's boleto table, VerificaBoleto runs
                                            ' once per row. Each generated boleto's file is
                                            ' collected, and its title is flagged through
                                            ' UpdateTituloBol.
                                            If frmPag._dtBoleto.Rows.Count > 0 Then

                                                sLstArqBoleto = New List(Of String)

                                                For iNum As Integer = 0 To frmPag._dtBoleto.Rows.Count - 1

                                                    sNomeArquivoNFe = String.Empty

                                                    If VerificaBoleto(frmPag._dtBoleto.Rows(iNum).Item("VLR_TITULO"), frmPag._dtBoleto.Rows(iNum).Item("DTA_VENCIMENTO"), frmPag._dtBoleto.Rows(iNum).Item("QTD_PARCELA"), sGeraBoleto, frmPag._sNroBoleto, sBcoBoleto, sSeqFisBoleto, sNomeArquivoNFe) Then

                                                        sLstArqBoleto.Add(sNomeArquivoNFe)

                                                        oComandoSql.CommandText = ComandoClass.UpdateTituloBol(sSeqFisBoleto, frmPag._dtBoleto.Rows(iNum).Item("DTA_VENCIMENTO"), frmPag._dtBoleto.Rows(iNum).Item("VLR_TITULO"), "S")

                                                        Call _oAdo.GenericExecSqlNonQuery(oComandoSql, True, False, True, True)

                                                    End If

                                                    ' sGeraBoleto "N" stops generating the remaining
                                                    ' rows, and the check after the boleto block
                                                    ' registers the abandonment.
                                                    If sGeraBoleto = "N" Then Exit For

                                                Next

                                                Try

                                                    ' E-mail is offered only when files exist, a client
                                                    ' is identified, the company has address, password
                                                    ' and SMTP set, and the client's contact query
                                                    ' returns a non-blank NOME_CONTATO.
                                                    If sLstArqBoleto.Count > 0 AndAlso oPublica.oCliDataRow IsNot Nothing AndAlso
                                                    drEmpresa.Item("DSC_EMAIL").ToString <> String.Empty AndAlso
                                                    drEmpresa.Item("PWD_EMAIL").ToString <> String.Empty AndAlso
                                                    drEmpresa.Item("SMTP_EMAIL").ToString <> String.Empty Then

                                                        oComandoSql.Connection = _oComandoLocal.Connection
                                                        oComandoSql.CommandText = StringConexao.Contato(oPublica.oCliDataRow.Item("COD_CLIENTE").ToString)

                                                        If _oAdo.GenericReadSql(dtSqlBoleto, oComandoSql, "Email", Nothing, True) AndAlso dtSqlBoleto.Rows.Count > 0 Then

                                                            If dtSqlBoleto.Rows(0).Item("NOME_CONTATO").ToString.Trim <> String.Empty Then sDescContato = dtSqlBoleto.Rows(0).Item("NOME_CONTATO").ToString.Trim

                                                        Else

                                                            sDescContato = String.Empty

                                                        End If

                                                        If Not sDescContato = String.Empty Then

                                                            If MessageBox.Show(Me, "Envia Boleto por Email ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                                                                ' On a "N" caixa, the NFe files collected during
                                                                ' this call are appended to the boletos.
                                                                If _drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper = "N" Then 'NFE
                                                                    If Not lstArquivosNFe Is Nothing AndAlso lstArquivosNFe.Count > 0 Then
                                                                        sTipoAnexoNFe = "CHKA"
                                                                        sLstArqBoleto.AddRange(lstArquivosNFe)
                                                                    End If
                                                                End If

                                                                ' The message carries the sale number and its
                                                                ' formatted date and time. EnvioBoleto receives the
                                                                ' local connection, the file list, the client code,
                                                                ' the SSL setting, the attachment type and the
                                                                ' contact.
                                                                sDescMensagem = "Venda " & _strVenda.sNRO_VENDA & " " & _oData.SToC(_strVenda.sDTA_HRA_VENDA)
                                                                Call EnvioBoleto(Me, _oComandoLocal.Connection, sLstArqBoleto, oPublica.oCliDataRow.Item("COD_CLIENTE").ToString, sDescMensagem, _sSsl, sTipoAnexoNFe, sDescContato)

                                                            End If

                                                        End If

                                                    End If

                                                Catch ex As Exception
                                                    MessageBox.Show(Me, "Não Foi Possivel enviar Boleto !" & vbNewLine & ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                                                End Try

                                            Else
                                                ' Without a boleto table, a single boleto is
                                                ' generated for the whole dVlrCrediario, with no due
                                                ' date and 0 parcels, then flagged and e-mailed in
                                                ' the same way.
                                                sLstArqBoleto = New List(Of String)

                                                If VerificaBoleto(dVlrCrediario, "", 0, sGeraBoleto, frmPag._sNroBoleto, sBcoBoleto, sSeqFisBoleto, sNomeArquivoNFe) Then

                                                    sLstArqBoleto.Add(sNomeArquivoNFe)

                                                    oComandoSql.CommandText = ComandoClass.UpdateTituloBol(sSeqFisBoleto, sBcoBoleto, dVlrCrediario, "S")

                                                    Call _oAdo.GenericExecSqlNonQuery(oComandoSql, True, False, True, True)

                                                    Try
                                                        If sLstArqBoleto.Count > 0 AndAlso oPublica.oCliDataRow IsNot Nothing AndAlso
                                                        drEmpresa.Item("DSC_EMAIL").ToString <> String.Empty AndAlso
                                                        drEmpresa.Item("PWD_EMAIL").ToString <> String.Empty AndAlso
                                                        drEmpresa.Item("SMTP_EMAIL").ToString <> String.Empty Then

                                                            oComandoSql.Connection = _oComandoLocal.Connection
                                                            oComandoSql.CommandText = StringConexao.Contato(oPublica.oCliDataRow.Item("COD_CLIENTE").ToString)

                                                            If _oAdo.GenericReadSql(dtSqlBoleto, oComandoSql, "Email", Nothing, True) AndAlso dtSqlBoleto.Rows.Count > 0 Then

                                                                If dtSqlBoleto.Rows(0).Item("NOME_CONTATO").ToString.Trim <> String.Empty Then sDescContato = dtSqlBoleto.Rows(0).Item("NOME_CONTATO").ToString.Trim

                                                            Else

                                                                sDescContato = String.Empty

                                                            End If

                                                            If Not sDescContato = String.Empty Then

                                                                If MessageBox.Show(Me, "Envia Boleto por Email ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                                                                    If _drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper = "N" Then 'NFE
                                                                        If Not lstArquivosNFe Is Nothing AndAlso lstArquivosNFe.Count > 0 Then
                                                                            sTipoAnexoNFe = "CHKA"
                                                                            sLstArqBoleto.AddRange(lstArquivosNFe)
                                                                        End If
                                                                    End If

                                                                    sDescMensagem = "Venda " & _strVenda.sNRO_VENDA & " " & _oData.SToC(_strVenda.sDTA_HRA_VENDA)

                                                                    Call EnvioBoleto(Me, _oComandoLocal.Connection, sLstArqBoleto, oPublica.oCliDataRow.Item("COD_CLIENTE").ToString, sDescMensagem, _sSsl, sTipoAnexoNFe, sDescContato)

                                                                End If

                                                            End If

                                                        End If

                                                    Catch Ex As Exception
                                                        MessageBox.Show(Me, "Não Foi Possivel enviar Boleto !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                                    End Try

                                                End If
                                            End If

                                            ' An abandoned generation is registered with the bank
                                            ' data, token and sale. Otherwise, a token on the sale
                                            ' is saved with AtualizaToken and registered when the
                                            ' update succeeds.
                                            If sGeraBoleto = "N" Then

                                                Util.Registra_Ocor("Geração de Boleto Abandonado ! Banco: " & _strBoleto.sBanco &
                                                                    " Agencia: " & _strBoleto.sAgencia & " Conta: " & _strBoleto.sConta &
                                                                    " Token: " & _strVenda.sDSC_TOKEN & " Venda: " & _strVenda.sNRO_VENDA,
                                                               _oData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, "K", _strVenda.sNRO_VENDA,
                                                               _drCaixa("COD_USUARIO_SISTEMA").ToString, _oComandoLocal.Connection)

                                            Else

                                                If Not _strVenda.sDSC_TOKEN Is Nothing AndAlso _strVenda.sDSC_TOKEN <> String.Empty Then

                                                    oComandoSql.CommandText = ComandoClass.AtualizaToken(_strVenda.sNRO_VENDA, sCodLoja, _strVenda.sDTA_HRA_VENDA, _strVenda.sDSC_TOKEN)

                                                    If _oAdo.GenericExecSqlNonQuery(oComandoSql, True, False, True, True) Then

                                                        Util.Registra_Ocor("Geração de boleto token: " & _strBoleto.sToken & " Banco: " & _strBoleto.sBanco &
                                                                        " Agencia: " & _strBoleto.sAgencia & " conta: " & _strBoleto.sConta & " TOKEN Bol: " & _strVenda.sDSC_TOKEN &
                                                                        " Venda: " & _strVenda.sNRO_VENDA,
                                                                        _oData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, "K", _strVenda.sNRO_VENDA,
                                                                        _drCaixa("COD_USUARIO_SISTEMA").ToString, _oComandoLocal.Connection)

                                                    End If

                                                End If

                                            End If

                                        End If

                                    End If

                                End If

                            Catch ex As Exception
                                MessageBox.Show(Me, ex.Message, "Erro VerificaBoleto", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            End Try

                            'FIDELIDADE
                            If bRet AndAlso
                           _strVenda.sSTS_VENDA IsNot Nothing AndAlso
                           _sFidel.Trim <> String.Empty Then

                                ' Fidelidade needs success, a sale status, a non-blank _sFidel and
                                ' an identified client. Status "Q" applies it, and status "D"
                                ' applies it only when _sFidel equals 3.
                                If Not oPublica.oCliDataRow Is Nothing Then

                                    Try

                                        If _strVenda.sSTS_VENDA = "Q" Then

                                            Fidelidade(frmPag._strPgto.sPagto, _strVenda.sSTS_VENDA)

                                        ElseIf _sFidel = 3 AndAlso _strVenda.sSTS_VENDA = "D" Then

                                            Fidelidade(frmPag._strPgto.sPagto, _strVenda.sSTS_VENDA)

                                        End If

                                    Catch ex As Exception
                                        MessageBox.Show(Me, ex.Message, "Erro Fidelidade", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                    End Try

                                End If

                            End If

                            ' Closes the checkout screen after a successful finalization.
                            Call EncerraTelaCheck(True)

                        End If

                    End If
                Else 'Não tem Pagamento

                    'Não possui pagamento
                    'Encerra tela
                    'Procedimento para deixar o Checkout para efetuar a gravação do Pagamento.

                    bRet = False
                    bFlgI = False

                End If

            End If

            ' When bFlgI is True, the order is closed another way. A Quitação clears the screen
            ' and starts a new order; anything else forces bRet True, finalizes the order and
            ' restarts the checkout.
            If bFlgI Then

                'Fecha Tela de Processamento/Gravação
                Call Auxiliar.FechaShow(oFrmShowAlert)
                If frmPag._strPgto.iTipoOpe = 2 Then

                    Call LimpaTela1(True)
                    If IniciaOrcamento() Then
                        IniciaTelaCheck(True)
                    End If
                Else
                    'Fecha tela de Pagamento

                    bRet = True
                    Call FinalizaOrc(False)
                    Call EncerraTelaCheck(False)
                    Call IniciaTelaCheck(False, False)

                End If

            Else

                ' On failure, the added tax is cleared and the grid is restored, so a retry starts
                ' from the untaxed totals.
                If Not bRet Then

                    _strVenda.dVLR_IMPOSTO = 0

                    Call VerificaGrid(False, False, frmPag._bRecal)

                End If

            End If

        Catch ex As Exception

            ' _bErro is left unchanged for Quitação.
            If frmPag._strPgto.iTipoOpe <> 2 Then _bErro = Not bRet

            ' The debug text adds the SQL and the sale and order keys only when a command was
            ' built, and ends with the current bRet.
            Dim strMsg As String = Date.Now.ToString("dd/MM/yyyy HH:mm:ss") & " << ConfirmaPagamento" & vbNewLine & vbTab & "Exception: " & ex.ToString & vbNewLine & _
                                    If(oComandoSql.CommandText <> String.Empty, vbTab & "SqlComando: " & oComandoSql.CommandText & vbNewLine, "") & _
                                    If(oComandoSql.CommandText <> String.Empty, vbTab & "Venda: " & _strVenda.sNRO_VENDA & vbNewLine, "") & _
                                    If(oComandoSql.CommandText <> String.Empty, vbTab & "Data : " & _strVenda.sDTA_HRA_VENDA & vbNewLine, "") & _
                                    If(oComandoSql.CommandText <> String.Empty, vbTab & "Orc  : " & _strVenda.sNRO_ORCAMENTO & vbNewLine, "") & _
                                    If(oComandoSql.CommandText <> String.Empty, vbTab & "DtOrc: " & _strVenda.sDTA_ORCAMENTO & vbNewLine, "") & _
                                    "<< ConfirmaPagamento: " & If(bRet, "True", "False")

            FuncoesClass.GravaDebug(strMsg)

            ' The rethrown exception carries the original message text under an "Erro
            ' ConfirmaPagamento" header.
            Throw New Exception("Erro ConfirmaPagamento" & vbNewLine & ex.Message)

        Finally

            ' Runs on every exit, including Exit Try and the early Return. It closes both alert
            ' windows, ends the sale-control log with "D" and writes the closing log lines.
            Auxiliar.FechaShow(_oMsg)
            Auxiliar.FechaShow(oFrmShowAlert)

            Call LogVendaControle("D")

            With Publicas.objLogERR

                .LogSimples("<< ConfirmaPagamento: " & bRet.ToString)
                .LogSimples("[Fim]")

            End With

        End Try

        ' Reached after Exit Try as well; an exception does not reach this line, because the Catch
        ' rethrows.
        Return bRet

    End Function

#End Region

End Class
