' Builds the records a checkout sale is saved from. AlimentaStructVenda fills the sale header in
' the form field _strVenda and, when asked, a cash-out movement for change in _strCaixa.
' AlimentaStructItemVenda turns one row of the item grid into a new _strItensMov. The item routine
' reads the store code and status from _strVenda, so the header must be filled first for those
' values to be current. The cashier discount and the exchange credit are spread over the rows
' through the ByRef running totals dCxTot and dVlrTroca, which the caller carries between calls,
' and both functions show errors in a message box and return False instead of throwing.
Imports TorneRia
Imports Auxiliares.Publicas
Imports Conexao.Util
Imports Almevik.ProPublicas
Imports Almevik.ClassEstrutura
Imports Almevik.ClassEnumeracoes
Imports Almevik.ProPrinterNFCe
Imports NF = Almevik.ProPrinterNFCe

Imports ImpressoraFiscal.Fiscal

Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

    '' VARIAVEIS PRIVADAS DO OBJETO

    Private Function AlimentaStructItemVenda(icount As Integer,
                                              dgvAux As DataGridView,
                                              sEstado As String,
                                              sCnpf As String,
                                              bTroca As Boolean,
                                              ByRef dVlrTroca As Decimal,
                                              dPerTroca As Decimal,
                                              ByRef dCxTot As Decimal,
                                              bUltimo As Boolean) As Boolean
        ' Returns True only when every step completes. The filled item is left in the field
        ' _strItensMov, which each call replaces, so the caller must use it before the next row.
        ' bUltimo marks the row that takes any remaining cashier discount.
        Dim dtAux As New DataTable
        Dim bRet As Boolean
        Dim bAcumCred As Boolean
        Dim dRateioDescCaixa As Decimal = 0D
        Dim dQtdItens As Decimal = 0D
        Dim dQtdVezes As Decimal = 0D
        Dim dAcum As Decimal = 0D

        Try
            bRet = False

            ' A fresh structure per call means no field carries over from the previous row; only
            ' the ByRef totals do.
            _strItensMov = New TB_ITENS_MOVIMENTACAO

            With dgvAux.Rows(icount)
                If _strItensMov.sSTS_ITEM_MOVIMENTACAO Is Nothing Then _strItensMov.sSTS_ITEM_MOVIMENTACAO = _strVenda.sSTS_VENDA
                _strItensMov.sCOD_LOJA = _strVenda.sCOD_LOJA
                _strItensMov.sCOD_PRODUTO = Trim(.Cells(2).Value.ToString())
                _strItensMov.sDSC_PRODUTO = Trim(.Cells(3).Value.ToString())
                _strItensMov.sCOD_ADMINISTRADOR = _strItensOrc.sCOD_ADMINISTRADOR
                _strItensMov.sDSC_CLASSIFICACAO = Convert.ToString(.Cells(40).Value.ToString()).Trim
                _strItensMov.sNRO_MOVIMENTACAO = NroVendaTextBox.Text.Trim
                ' The operation flag follows the sale status: statuses C, D and T are entries (E),
                ' and any other status is an outgoing sale (S).
                If _strItensMov.sSTS_ITEM_MOVIMENTACAO = "C" OrElse _strItensMov.sSTS_ITEM_MOVIMENTACAO = "D" OrElse _strItensMov.sSTS_ITEM_MOVIMENTACAO = "T" Then
                    _strItensMov.sFLG_OPERACAO = "E"
                Else
                    _strItensMov.sFLG_OPERACAO = "S"
                End If
                _strItensMov.sSTS_ITEM_MOVIMENTACAO = _strVenda.sSTS_VENDA
                _strItensMov.sCOD_UNIDADE = Convert.ToString(.Cells(4).Value).Trim
                _strItensMov.sCOD_VENDEDOR = Convert.ToString(.Cells(31).Value).Trim
                _strItensMov.sCURVA_ABCQ = Convert.ToString(.Cells(64).Value).Trim
                _strItensMov.sCURVA_ABCV = Convert.ToString(.Cells(65).Value).Trim
                _strItensMov.sCURVA_RANKQ = Convert.ToString(.Cells(66).Value).Trim
                _strItensMov.sCURVA_RANKV = Convert.ToString(.Cells(67).Value).Trim

                _strItensMov.sIDE_MAQUINA = _sTerminal
                _strItensMov.sDSC_OPERACAO = "VENDA"

                _strItensMov.sFLG_CONTROLE = Convert.ToString(.Cells(60).Value).Trim
                _strItensMov.sFLG_KIT = Convert.ToString(.Cells(54).Value).Trim

                _strItensMov.sFLG_MOVIMENTACAO = "V"

                _strItensMov.sNRO_LOTE = Convert.ToString(.Cells(74).Value).Trim

                _strItensMov.dQTD_EMBALAGEM = Convert.ToDecimal(.Cells(9).Value)
                _strItensMov.dQTD_PEDIDO = Convert.ToDecimal(.Cells(14).Value)
                ' The gross value is unit price times quantity, e.g. 12.50 × 3 = 37.50; all
                ' discounts below are taken from this base.
                _strItensMov.dVLR_BASE = Convert.ToDecimal(.Cells(12).Value) * _strItensMov.dQTD_PEDIDO
                _strItensMov.dVLR_COMPRA = Convert.ToDecimal(.Cells(11).Value)
                _strItensMov.sCOD_PROMOCAO = Convert.ToString(.Cells(17).Value).Trim
                _strItensMov.sCOD_LINHA_PRODUTO = Convert.ToString(.Cells(63).Value).Trim
                _strItensMov.sCOD_ENDERECO_PRODUTO = Convert.ToString(.Cells(68).Value).Trim
                _strItensMov.sDSC_CEST = Trim(.Cells(53).Value.ToString())

                _strItensMov.sDTA_VENCIMENTO = .Cells(75).Value
                _strItensMov.sDTA_FABRICACAO = .Cells(76).Value

                _strItensMov.sDSC_TECNICO = .Cells(110).Value.ToString
                _strItensMov.dPER_REDUCAO = .Cells(111).Value
                _strItensMov.sDSC_OBSERVACAO_INTEGRACAO = .Cells(112).Value.ToString
                _strItensMov.sDSC_NFE_MENSAGEM = .Cells(113).Value.ToString

                _strItensMov.sNRO_CFOP_INTEGRACAO = .Cells(114).Value.ToString

                If bTroca = False Then

                    _strItensMov.iDIA_DURACAO = 0

                    ' Duration in days is computed only when column 71 holds a positive number;
                    ' otherwise it stays 0 and the duration date equals the billing date.
                    If objAUX.TestNumero(.Cells(71).Value) Then

                        If .Cells(71).Value > 0 Then

                            dQtdItens = CType(.Cells(71).Value, Decimal)

                            PBM.ClassPBM.VerificaQtdCaixa(_strItensMov.sCOD_PRODUTO, dQtdVezes, bAcumCred)

                            ' The per-unit amount from VerificaQtdCaixa is scaled by quantity and
                            ' divided by column 71, which is first divided by 20 when bAcumCred is
                            ' set; e.g. quantity 2, 30 per unit and column 71 of 30 give 60 / 30 =
                            ' 2 days.
                            dQtdVezes = _strItensMov.dQTD_PEDIDO * dQtdVezes

                            If bAcumCred Then dQtdItens = dQtdItens / 20

                            If dQtdItens = 0 Then dQtdItens = 1

                            _strItensMov.iDIA_DURACAO = objAUX.FormatDec(dQtdVezes / dQtdItens, 0, False)

                        End If

                    End If

                    ' The duration date is the company's billing date plus the computed days,
                    ' stored as a string by DToST.
                    _strItensMov.sDTA_DURACAO = _oData.DToST(DateAdd(DateInterval.Day, _strItensMov.iDIA_DURACAO, CType(drEmpresa("DTA_FATURAMENTO"), Date)), False)

                    _strItensMov.sFLG_TROCA = "N"
                    _strItensMov.sNRO_CRM = Convert.ToString(.Cells(77).Value).Trim
                    _strItensMov.dPER_DESC_1 = Convert.ToDecimal(.Cells(24).Value)
                    _strItensMov.dPER_DESC_2 = Convert.ToDecimal(.Cells(25).Value)
                    _strItensMov.dPER_DESC_3 = Convert.ToDecimal(.Cells(26).Value)
                    _strItensMov.dVLR_DESC_1 = Convert.ToDecimal(.Cells(27).Value)
                    _strItensMov.dVLR_DESC_2 = Convert.ToDecimal(.Cells(28).Value)
                    _strItensMov.dVLR_DESC_3 = Convert.ToDecimal(.Cells(29).Value)

                    _strItensMov.dVLR_ITEM = Convert.ToDecimal(.Cells(12).Value)
                    ' A zero package quantity is written back to the grid as 1 so the average unit
                    ' price can be divided; dQTD_EMBALAGEM was read earlier and keeps the 0.
                    If .Cells(9).Value = 0 Then .Cells(9).Value = 1
                    _strItensMov.dVLR_PMU = Convert.ToDecimal(.Cells(10).Value) / Convert.ToDecimal(.Cells(9).Value)

                    ' Item discounts are per unit, so their sum is multiplied by the quantity,
                    ' e.g. (1.00 + 0.50 + 0) × 4 = 6.00, rounded to iCasasVlr places.
                    dRateioDescCaixa = objAUX.FormatDec((_strItensMov.dVLR_DESC_1 + _strItensMov.dVLR_DESC_2 + _strItensMov.dVLR_DESC_3) * _strItensMov.dQTD_PEDIDO, iCasasVlr, True)

                    If _dVDescCaixa > 0 Then
                        dAcum = Convert.ToDecimal(LiquidoLabel.Text)
                        ' The cashier discount is spread by percentage: its share of the net total
                        ' on LiquidoLabel is applied to each item's base minus its item discounts.
                        ' A zero net total raises a division error, which the Catch turns into a
                        ' False return.
                        dAcum = objAUX.FormatDec((_dVDescCaixa * 100) / dAcum, 2, True)

                        dAcum = objAUX.FormatDec(((_strItensMov.dVLR_BASE - dRateioDescCaixa) * dAcum) / 100, 2, True)

                        ' Caps the item's share so the running total never passes _dVDescCaixa;
                        ' e.g. with 10.00 to spread, 9.50 already given and 0.70 computed, this
                        ' item gets 0.50.
                        If dCxTot + dAcum > _dVDescCaixa Then dAcum = dAcum - ((dCxTot + dAcum) - _dVDescCaixa)

                        _strItensMov.dVLR_DESC_CAIXA = dAcum

                        dCxTot += dAcum

                        If dCxTot > _dVDescCaixa Then
                            If dCxTot - dAcum < _dVDescCaixa Then
                                dCxTot = -dAcum
                                dAcum = _dVDescCaixa - dCxTot

                                _strItensMov.dVLR_DESC_CAIXA = dAcum

                                dCxTot += dAcum
                            End If
                        End If

                        ' Rounding can leave the total short, so the row flagged bUltimo takes the
                        ' remainder. E.g. 10.00 over a 300.00 sale is 3.33%; three items of 100.00
                        ' get 3.33 each, 9.99 in all, and the last item gets 3.34.
                        If bUltimo Then
                            If dCxTot < _dVDescCaixa Then
                                dAcum += _dVDescCaixa - dCxTot
                                dCxTot += _dVDescCaixa - dCxTot

                                _strItensMov.dVLR_DESC_CAIXA = dAcum
                            End If
                        End If

                    End If

                    ' The budget's exchange value is made positive so the test below works
                    ' whatever sign it was stored with.
                    If _strOrcamento.dVLR_TROCA < 0 Then _strOrcamento.dVLR_TROCA *= -1
                    If _strOrcamento.dVLR_TROCA > 0 Then
                        If .Cells(30).Value.ToString <> String.Empty Then
                            ' The item's exchange credit is stored as a negative value, dPerTroca
                            ' percent of column 30 to four places; e.g. 10% of 50.00 gives
                            ' -5.0000. The caller's dVlrTroca sums these across rows.
                            _strItensMov.dVLR_TROCA = -objAUX.FormatDec((dPerTroca * _
                                                                         .Cells(30).Value) _
                                                                        / 100, 4, False)
                        End If

                        dVlrTroca += _strItensMov.dVLR_TROCA
                    End If

                    ' Because the exchange credit is negative, negating it adds its size to the
                    ' item and cashier discounts.
                    _strItensMov.dVLR_DESC_TOTAL = dRateioDescCaixa +
                                                   _strItensMov.dVLR_DESC_CAIXA +
                                                   (-_strItensMov.dVLR_TROCA)

                    ' An empty column 30 gives the item a net value of 0.
                    If .Cells(30).Value.ToString = String.Empty Then
                        _strItensMov.dVLR_LIQUIDO = 0
                    Else
                        _strItensMov.dVLR_LIQUIDO = _strItensMov.dVLR_BASE - _strItensMov.dVLR_DESC_TOTAL
                    End If

                    ' Only the row at the grid's last index gets this adjustment against the
                    ' accumulated exchange total. It runs after the discount total and net value
                    ' were computed, so those keep the unadjusted amount.
                    If icount = dgvAux.Rows.Count - 1 Then _strItensMov.dVLR_TROCA -= dVlrTroca

                Else
                    ' For an exchange item only the flag is set; discounts, prices, net value and
                    ' duration keep the defaults of the new structure.
                    _strItensMov.sFLG_TROCA = "S"
                End If

                If _drCgCpf IsNot Nothing Then _strItensMov.sNRO_CGCPF = _drCgCpf.Item("CNPJ_CPF").ToString.Trim


                ' When OperacaoFiscal returns False, tax data comes from the grid columns instead.
                ' A return sale (D) on a terminal whose fiscal printer code is N is refused, and
                ' Exit Try leaves bRet False.
                If OperacaoFiscal(sEstado, sCnpf, _strItensMov) = False Then
                    If _sVenda = "D" AndAlso _drCaixa.Item("COD_IMPRESSORA_FISCAL").ToString.ToUpper = "N" Then
                        MessageBox.Show(Me, "Operação Fiscal de Devolução Não Cadastrada (" & _strItensMov.sCOD_PRODUTO & ").", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Try
                    End If
                    _strItensMov.sCOD_COFINS = Convert.ToString(.Cells(51).Value).Trim
                    _strItensMov.sCOD_MVA = Convert.ToString(.Cells(47).Value).Trim
                    _strItensMov.sCOD_ORIGEM = Convert.ToString(.Cells(46).Value).Trim
                    _strItensMov.sCOD_PIS = Convert.ToString(.Cells(49).Value).Trim
                    _strItensMov.sCOD_SITUACAO = Convert.ToString(.Cells(38).Value).Trim
                    _strItensMov.sCOD_TRIBUTACAO = Convert.ToString(.Cells(5).Value).Trim
                    ' The PIS and COFINS flags copy the entry/exit flag derived from the status.
                    _strItensMov.sFLG_COFINS = _strItensMov.sFLG_OPERACAO
                    _strItensMov.sFLG_PIS = _strItensMov.sFLG_OPERACAO
                    _strItensMov.sNRO_CFOP = Convert.ToString(.Cells(34).Value).Trim
                    _strItensMov.dPER_SITUACAO = Convert.ToDecimal(.Cells(39).Value)
                    ' The rate and IPI are set only when the cell holds a value; otherwise they
                    ' keep the structure's default.
                    If .Cells(37).Value IsNot DBNull.Value AndAlso .Cells(37).Value IsNot Nothing Then _strItensMov.dPER_TRIBUTACAO = Convert.ToDecimal(.Cells(37).Value)
                    If .Cells(36).Value IsNot DBNull.Value AndAlso .Cells(36).Value IsNot Nothing Then _strItensMov.dVLR_IPI = Convert.ToDecimal(.Cells(36).Value)

                    ' Tax code F puts the tax in the substitution field and T puts it in ICMS,
                    ' both as net × rate / 100, e.g. 200.00 × 18 / 100 = 36.00; any other code
                    ' leaves both at 0.
                    Select Case _strItensMov.sCOD_TRIBUTACAO
                        Case "F"
                            _strItensMov.dVLR_ICMS = 0
                            _strItensMov.dVLR_SUBSTITUICAO = objAUX.FormatDec((_strItensMov.dVLR_LIQUIDO * _strItensMov.dPER_TRIBUTACAO) / 100, iCasasVlr, True)
                        Case "T"
                            _strItensMov.dVLR_ICMS = objAUX.FormatDec((_strItensMov.dVLR_LIQUIDO * _strItensMov.dPER_TRIBUTACAO) / 100, iCasasVlr, True)
                            _strItensMov.dVLR_SUBSTITUICAO = 0
                        Case Else
                            _strItensMov.dVLR_ICMS = 0
                            _strItensMov.dVLR_SUBSTITUICAO = 0
                    End Select

                    _strItensMov.sDSC_CFOP = .Cells(35).Value.ToString()
                    _strItensMov.dPER_COFINS = Convert.ToDecimal(.Cells(52).Value)
                    _strItensMov.dPER_PIS = Convert.ToDecimal(.Cells(50).Value)
                End If

                ' These fields are read from the grid on both tax paths.
                _strItensMov.sIDE_SEQFIS = Convert.ToString(.Cells(23).Value).Trim

                _strItensMov.dVALOR_ICMS_RETIDA = Convert.ToDecimal(.Cells(117).Value)
                _strItensMov.dVALOR_ICMS_SUBSTITUTO = Convert.ToDecimal(.Cells(118).Value)
                _strItensMov.dVALOR_SUBSTITUICAO_RETIDA = Convert.ToDecimal(.Cells(116).Value)
            End With

            ' Reached only when no exception occurred and the return-sale check did not exit; a
            ' conversion error, missing cell or division by zero is shown and gives False.
            bRet = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AlimentaStructItemVenda",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            bRet = False
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Fills the sale header in _strVenda from the form, the budget _strOrcamento and the cashier
    ''' row. When change is positive and bSaidaTroco is set, it also builds a cash-out movement in
    ''' _strCaixa. Returns False if no sale date could be obtained or an exception occurs.
    ''' </summary>
    Private Function AlimentaStructVenda(sStatus As String, dTroco As Decimal,
                                          bSaidaTroco As Boolean) As Boolean
        Dim dtTmp As New DataTable
        Dim bRet As Boolean
        ' Starts empty and is filled by DataHora when the fiscal printer supplies the date and
        ' time.
        Dim sDtaHra As String = New String(String.Empty)

        Try
            ' Starts True; only a missing date or an exception turns it False.
            bRet = True

            With _strVenda
                .sNRO_VENDA = Trim(NroVendaTextBox.Text)
                .sCOD_LOJA = sCodLoja
                .sNRO_ORCAMENTO = _strOrcamento.sNRO_ORCAMENTO
                .sDTA_ORCAMENTO = _strOrcamento.sDTA_ORCAMENTO
                .sSTS_VENDA = sStatus
                .sCOD_CAIXA = _drCaixa.Item("COD_USUARIO_SISTEMA")
                .sFLG_COMISSAO = String.Empty
                .dPER_FATURA = 100
                .dPER_DSC_CAIXA = _dPDescCaixa
                ' The sale value is the net total shown on LiquidoLabel, the same figure the item
                ' routine uses to spread the cashier discount.
                .dVLR_VENDA = Convert.ToDecimal(LiquidoLabel.Text)
                .dVLR_TROCO = dTroco
                .sIDE_NOTA = String.Empty
                .sCOD_ENTREGADOR = Convert.ToString(_strOrcamento.sCOD_ENTREGADOR)

                ' The header's exchange value is the smaller of the budget's exchange value (made
                ' positive) and the amount in VlrDescCxTextBox; e.g. 50.00 against 30.00 stores
                ' 30.00.
                If _strOrcamento.dVLR_TROCA < 0 Then _strOrcamento.dVLR_TROCA *= -1
                If _strOrcamento.dVLR_TROCA > 0 Then
                    If Convert.ToDecimal(VlrDescCxTextBox.Text) < _strOrcamento.dVLR_TROCA Then
                        .dVLR_TROCA = objAUX.FormatDec(VlrDescCxTextBox.Text, iCasasVlr, True)
                    Else
                        .dVLR_TROCA = _strOrcamento.dVLR_TROCA
                    End If
                Else
                    .dVLR_TROCA = 0
                End If

                .sCOD_TERMINAL = _sTerminal

                ' The fiscal printer code decides the note flag and counters. Only N marks
                ' FLG_NOTA as S, and only codes other than M, N and 0 take COO and CCF from
                ' _strEstFiscal; the rest store 0.
                Select Case _drCaixa.Item("COD_IMPRESSORA_FISCAL").ToString.ToUpper.ToUpper
                    Case "M"    '' Manual
                        .sFLG_NOTA = "N"
                        .sCOO = "0"
                        .sCCF = "0"
                    Case "N"    '' Não emite cupom
                        .sFLG_NOTA = "S"
                        .sCOO = "0"
                        .sCCF = "0"
                    Case "0"    '' Emitir cupom a maquina
                        .sFLG_NOTA = "N"
                        .sCOO = "0"
                        .sCCF = "0"
                    Case Else   '' ECF ou PAF ou NFC-e
                        .sFLG_NOTA = "N"
                        .sCOO = _strEstFiscal.sCoo
                        .sCCF = _strEstFiscal.sCcf
                End Select

                .sFLG_TIPO = _drCaixa.Item("FLG_TIPO_TERMINAL").ToString.Trim.ToUpper

                If _bPaf AndAlso _bEcf Then
                    ' Se o PAF e a Impressora Fiscal estiverem Ativos
                    ' entra para pegar a data e hora da impressora fiscal.
                    If DataHora(_drCaixa.Item("COD_IMPRESSORA_FISCAL").ToString.ToUpper.ToUpper, sDtaHra) Then
                        .sDTA_HRA_VENDA = sDtaHra
                    Else
                        ' If the printer cannot supply the time, it falls back to the database
                        ' time from the local connection, the same source used when PAF or the
                        ' printer is off.
                        .sDTA_HRA_VENDA = _oData.DToST(PegaData(_oComandoLocal.Connection), False)
                    End If
                Else    '' Se PAF ou Impressora Desativados
                    .sDTA_HRA_VENDA = _oData.DToST(PegaData(_oComandoLocal.Connection), False)
                End If

                .dPER_SERVICO = _strOrcamento.dPER_SERVICO
                .dVLR_FRETE = _strOrcamento.dVLR_FRETE
                .dVLR_SERVICO = _strOrcamento.dVLR_SERVICO
                .sFLG_TIPO_SERVICO = _strOrcamento.sFLG_TIPO_ACRESCIMO
                .sCOD_TIPO_FRETE = _strOrcamento.sCOD_TIPO_FRETE

                .iNRO_DIAS_PRAZO = _strOrcamento.iNRO_DIAS_PRAZO
                .iNRO_DIAS_ENTREGA = _strOrcamento.iNRO_DIAS_ENTREGA
                '' Se não houver dados para gravar preenchidos
                If .sDTA_HRA_VENDA Is Nothing OrElse .sDTA_HRA_VENDA = String.Empty Then
                    ' Returning here leaves the header fields already set but skips the change
                    ' movement.
                    bRet = False
                    Exit Try
                End If

                '' Caso a venda gere troco, será gerada uma saída no caixa
                If dTroco > 0 Then
                    ' A change movement is built only when there is change and the caller asks for
                    ' it; otherwise _strCaixa is left as it was.
                    If bSaidaTroco Then

                        _strCaixa = New TB_CAIXA
                        With _strCaixa
                            .sCOD_LOJA = sCodLoja
                            .sCOD_CAIXA = _drCaixa.Item("COD_USUARIO_SISTEMA")
                            .sCOD_CLIENTE = String.Empty
                            ' The company's FLG_TROCO value O books change under payment means 5;
                            ' any other value books it as cash.
                            If drEmpresa.Item("FLG_TROCO").ToString = "O" Then
                                .sCOD_MEIO_PAGAMENTO = "5"     '' Outros
                                .sFLG_RELACIONADO = "OU"        '' Outros
                            Else
                                .sCOD_MEIO_PAGAMENTO = "1"     '' Dinheiro
                                .sFLG_RELACIONADO = "DN"        '' Dinheiro
                            End If
                            .sCOD_RELACIONADO = String.Empty
                            .sDSC_MOVCAIXA = "Troco Venda " & _strVenda.sNRO_VENDA
                            .sDTA_HRA_MOVCAIXA = _strVenda.sDTA_HRA_VENDA
                            .sDTA_HRA_VENDA = _strVenda.sDTA_HRA_VENDA
                            .sNRO_MOVCAIXA = _strVenda.sNRO_VENDA
                            ' Type S records the change as money leaving the till, tagged with the
                            ' sale's number and timestamp.
                            .sTIPO_MOVCAIXA = "S"
                            .dVLR_MOVCAIXA = dTroco
                        End With

                    End If
                End If

            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AlimentaStructVenda",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            bRet = False
        End Try
        Return bRet
    End Function

End Class
