' Payment-screen logic for the form: it rebuilds the in-memory payment table and entry boxes,
' recalculates discounts from the product grid, sums entered payments to confirm the sale, and
' computes a CRC-16 checksum string. The methods share form state: _dtPagamento holds entered
' payments, _strPgto carries the totals, and _dFalta is the amount still due. InicializaTela or
' InicializaPagto must run first, because they create _dtPagamento through EstruturaPagamento and
' set _dFalta from _strPgto.dLiquido. CalculaDesconto then lowers _dFalta by however much the net
' total changed. Confirma reads _dtPagamento and writes the final net, change and payment string
' back into _strPgto before calling Sair.
Imports System.Text
Imports Conexao
Imports Almevik
Imports Auxiliares
Imports Auxiliares.Publicas

Partial Public Class FormPagamentoPix
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the total received by adding VLR_PAGAMENTO over every row, e.g. rows of 10.00 and 5.50
    ''' give 15.50; with no rows it shows the outstanding _dFalta instead. A DBNull or non-numeric
    ''' value makes Convert.ToDecimal throw, which is rethrown with this method's name.
    ''' </summary>
    Private Sub AtualizaRecebido(dtPagto As DataTable)
        Dim dVlrPago As Decimal
        Try
            Dim dRow As DataRow
            If dtPagto.Rows.Count > 0 Then
                For iLoop As Integer = 0 To dtPagto.Rows.Count - 1
                    dRow = dtPagto.Rows(iLoop)

                    ' The column is untyped text (see EstruturaPagamento), so each value is parsed
                    ' here with the current culture.
                    dVlrPago = dVlrPago + Convert.ToDecimal(dRow("VLR_PAGAMENTO"))

                    dRow = Nothing
                Next
                RecebidoLabel.Text = objAUX.FormatDec(CStr(dVlrPago), 2, True)
            Else
                RecebidoLabel.Text = objAUX.FormatDec(CStr(_dFalta), 2, True)
            End If
        Catch ex As Exception
            Throw New Exception("Erro AtualizaRecebido" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Finalizes payment only when _dtPagamento has rows and their sum covers _strPgto.dLiquido;
    ''' otherwise it returns without a message and leaves the totals untouched. On success it
    ''' overwrites the net total with the amount received, stores the change and builds _sSqlPgto
    ''' before Sair.
    ''' </summary>
    Private Sub Confirma()
        Dim dSoma As Decimal = 0
        Dim dTroco As Decimal = 0
        Dim sRetorno As String
        Dim drAut As DataRow
        Dim bSaiu As Boolean

        Dim sSql As String = String.Empty
        Try
            ' Both are reset on every attempt so a cancelled earlier confirmation leaves no stale
            ' payment codes or card data behind.
            _strPgto.sPagto = String.Empty
            _dtDadosCartao = New DataTable

            If _dtPagamento.Rows.Count > 0 Then
                ' sSql is reused here as the prompt text: type 1 asks about a return, type 2 about
                ' a settlement, any other value about a payment.
                Select Case _strPgto.iTipoOpe
                    Case 1
                        sSql = "Confirma Devolução ?"
                    Case 2
                        sSql = "Confirma Quitação ?"
                    Case Else
                        sSql = "Confirma Pagamento ?"
                End Select
                '' Somar os Valores de Pagto no Resumo
                For iLoop As Integer = 0 To _dtPagamento.Rows.Count - 1
                    Dim oRow As DataRow = _dtPagamento.Rows(iLoop)

                    dSoma = dSoma + Convert.ToDecimal(oRow("VLR_PAGAMENTO"))
                    ' Builds a semicolon-separated list of payment codes in row order, e.g. codes
                    ' 1 and 5 give "1;5"; a repeated code is listed again.
                    If _strPgto.sPagto <> String.Empty Then
                        _strPgto.sPagto += ";"
                    End If
                    _strPgto.sPagto &= oRow("COD_MEIO_PAGAMENTO")

                    oRow = Nothing
                Next

                _sSqlPgto = String.Empty

                ' A shortfall falls through every branch, so the user stays on the screen with
                ' nothing saved.
                If dSoma >= _strPgto.dLiquido Then
                    If dSoma > _strPgto.dLiquido Then
                        ' A change value already in the label is kept; only a zero or blank label
                        ' is replaced by the computed overpayment. The label must hold a parseable
                        ' number here or Convert.ToDecimal throws.
                        If TrocoLabel.Text <> String.Empty Then
                            dTroco = Convert.ToDecimal(TrocoLabel.Text)
                        End If
                        If dTroco = 0 Then
                            ' dTroco is 0 in this branch, so this is just received minus net, e.g.
                            ' 50.00 received on 47.30 shows 2.70.
                            TrocoLabel.Text = objAUX.FormatDec(CStr(dSoma + dTroco - _strPgto.dLiquido), 2, True)
                            dTroco = Convert.ToDecimal(TrocoLabel.Text)
                        End If
                    Else
                        ' An exact payment needs no change, but the label is filled with 0 so the
                        ' CDec read further down cannot fail on blank text.
                        If TrocoLabel.Text.Trim = String.Empty Then
                            TrocoLabel.Text = objAUX.FormatDec("0", 2, True)
                        End If
                    End If

                    ' OrElse short-circuits: when FormCheckOut._lstTEFRET is set the confirmation
                    ' question is skipped entirely.
                    If FormCheckOut._lstTEFRET IsNot Nothing OrElse MessageBox.Show(Me, sSql, "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        ' Returns require function 344 for the cashier; if it is missing, a
                        ' supervisor override is offered. bSaiu stays False when the override is
                        ' declined or fails, and the payment is then abandoned without saving.
                        If _strPgto.iTipoOpe = 1 Then
                            If Not Permissao.Autoriza_Modulo_Funcao(344, _drCaixa("COD_USUARIO_SISTEMA"), ProPublicas.sCodLoja, _oComando.Connection, False, sRetorno) Then
                                If MessageBox.Show(Me, "Usuário Não Autorizado a Efetuar Devolução." & vbCrLf & "Autoriza?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                    bSaiu = FuncoesClass.Autoriza(344, True, _oComando, _strPgto.sNroVenda, _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, drAut, sRetorno)
                                End If

                                If Not bSaiu Then
                                    If Abandonar() Then
                                        InicializaTela()
                                    End If

                                    Exit Sub
                                End If
                            End If
                        End If

                        _sLog += " CONFIRMA PAGAMENTO" & vbCrLf

                        ' From here dLiquido means the amount actually received, which includes
                        ' any overpayment.
                        _strPgto.dLiquido = dSoma
                        _strPgto.dTroco = CDec(TrocoLabel.Text)
                        If _dtCartao.Rows.Count > 0 Then
                            _dtDadosCartao = _dtCartao.Copy
                        End If

                        If FormCheckOut._lstTEFRET IsNot Nothing Then
                            ' A new list is built from FormCheckOut._lstTEFRET, so later adds or
                            ' removes on that list do not change _lstTEFTIT (the elements
                            ' themselves are shared).
                            _lstTEFTIT = New List(Of clsTEF.clsRetornoComprovante)(FormCheckOut._lstTEFRET)
                        End If

                        _sSqlPgto = StringPagamento()

                        Sair()
                    Else
                        ' A "No" answer goes through Abandonar; the screen is reset only when it
                        ' returns True.
                        If Abandonar() Then
                            InicializaTela()
                        End If

                        Exit Sub
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro Confirma" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds gross, net and discount totals by running the sale discount routine over every grid
    ''' row with the customer and seller limits. It then moves _dFalta by the change in net.
    ''' dDescEcf is zeroed and passed to FuncoesClass.DescontoVda for every row.
    ''' </summary>
    Private Sub CalculaDesconto(ByRef dDescEcf As Decimal)
        Dim strDesconto As Almevik.Desconto.strRetorno
        Dim dPerDescProd, dPerLimitador, dVlrDesc, dPerDescMax As Decimal
        Dim dtRetorno As New DataTable

        Try
            dVlrDesc = 0
            dDescEcf = 0
            _strPgto.dVlrDesconto = 0
            _dRecal = 0

            ' The customer's DESCONTO column supplies the percentage; DBNull means no customer
            ' discount.
            If TorneRia.publica.oCliDataRow("DESCONTO") IsNot System.DBNull.Value Then
                _strPgto.dPerDesconto = CDec(TorneRia.publica.oCliDataRow("DESCONTO"))
            Else
                _strPgto.dPerDesconto = 0
            End If
            _strPgto.dLiquido = _strPgto.dBruto

            ' Without a seller, dPerDescProd stays 0 and dtRetorno stays empty, so no per-line
            ' limiter is looked up.
            If _drVendedor IsNot Nothing Then
                If _drVendedor("LIM_DESC_DIGITADO") IsNot DBNull.Value Then
                    dPerDescProd = CDec(_drVendedor("LIM_DESC_DIGITADO"))
                End If
                dtRetorno = FuncoesClass.DadosVendedor(Me, CStr(_drVendedor("COD_USUARIO_SISTEMA")), ProPublicas.sCodLoja)
            End If

            ' Snapshot of the total before recalculation, with rounding taken off and surcharge,
            ' freight and tax added. It is compared with the new net total below to find how much
            ' this pass changed.
            Dim dBruto As Decimal = _strPgto.dLiquido
            If _dArred > 0 Then
                dBruto -= _dArred
            End If
            dBruto += _strPgto.dVlrAcrescimo + _strPgto.dVlrFrete + _strPgto.dVlrImposto

            ' The three totals are zeroed and then rebuilt only from the grid rows in the loop
            ' below.
            _strPgto.dBruto = 0
            _strPgto.dLiquido = 0
            _strPgto.dVlrDesconto = 0
            For iLin As Integer = 0 To _ProdutoDataGridView.Rows.Count - 1
                dVlrDesc = 0
                Dim dRow() As DataRow = Nothing
                dPerLimitador = 0
                If _drVendedor IsNot Nothing Then
                    ' Looks up the seller's limit for this row's product line, read from grid
                    ' column 63, which is quoted into the filter text.
                    dRow = dtRetorno.Select("COD_LINHA_PRODUTO = '" & _ProdutoDataGridView.Rows(iLin).Cells(63).Value & "'")
                End If
                If dRow IsNot Nothing Then
                    If dRow.Length > 0 Then
                        ' Only the first matching row is used; with no match the limiter stays 0
                        ' for this row.
                        dPerLimitador = CDec(dRow(0)("PER_LIMITADOR"))
                    End If
                End If
                ' The cells 12, 14, 30 and 21 are read only after this call for the same row.
                FuncoesClass.DescontoVda(_strPgto.dPerDesconto, False, _ProdutoDataGridView.Rows(iLin), strDesconto, True, False, TorneRia.publica.oCliDataRow, dVlrDesc, dPerDescProd, dPerLimitador, _bEcf, dDescEcf, dPerDescMax)

                ' Row gross is cell 12 times cell 14, rounded to ProPublicas.iCasasVlr places,
                ' e.g. 3 × 4.99 adds 14.97.
                _strPgto.dBruto += objAUX.FormatDec(CStr(_ProdutoDataGridView.Rows(iLin).Cells(12).Value * _ProdutoDataGridView.Rows(iLin).Cells(14).Value), ProPublicas.iCasasVlr, True)
                _strPgto.dLiquido += objAUX.FormatDec(CStr(_ProdutoDataGridView.Rows(iLin).Cells(30).Value), ProPublicas.iCasasVlr, True)
                _strPgto.dVlrDesconto += objAUX.FormatDec(CStr(_ProdutoDataGridView.Rows(iLin).Cells(21).Value), ProPublicas.iCasasVlr, True)
                ' When dPerDescMax is positive, cell 14 times that amount is taken back out of the
                ' discount total.
                If dPerDescMax > 0 Then
                    _strPgto.dVlrDesconto -= _ProdutoDataGridView.Rows(iLin).Cells(14).Value * dPerDescMax
                End If
            Next
            ' A positive rounding amount is taken off the net and added to _dDescEcf.
            If _dArred > 0 Then
                _dDescEcf += _dArred
                _strPgto.dLiquido -= _dArred
            End If

            _strPgto.dLiquido += _strPgto.dVlrAcrescimo + _strPgto.dVlrFrete + _strPgto.dVlrImposto

            ' dBruto becomes old total minus new total, e.g. 100.00 before and 92.50 after leaves
            ' 7.50. That amount goes into _dRecal and is subtracted from _dFalta, so a _dFalta of
            ' 100.00 drops to 92.50.
            dBruto -= _strPgto.dLiquido
            _dRecal = dBruto
            _dFalta -= dBruto

            ' Debug lines build up in _sLog and are written in the Finally block, so the trace is
            ' saved even when the calculation throws.
            If _bDebug Then
                _sLog += "CalculaDesconto " & vbCrLf
                _sLog += "Valor Bruto " & _strPgto.dBruto & vbCrLf
                _sLog += "Percentual Desconto " & _strPgto.dPerDesconto & vbCrLf
                _sLog += "Valor Desconto " & _strPgto.dVlrDesconto & vbCrLf
                _sLog += "Valor Liquido " & _strPgto.dLiquido & vbCrLf
                _sLog += "Tipo Desconto Cliente " & TorneRia.publica.oCliDataRow("COD_LIMITADOR_DESCONTO").ToString & vbCrLf
                _sLog &= "Cliente " & TorneRia.publica.oCliDataRow("COD_CLIENTE") & vbCrLf
                If TorneRia.publica.oDepDepDataRow IsNot Nothing Then
                    _sLog &= "Dependente " & TorneRia.publica.oDepDepDataRow("COD_CONSUMIDOR") & vbCrLf
                ElseIf TorneRia.publica.oDepDataRow IsNot Nothing Then
                    _sLog &= "Dependente " & TorneRia.publica.oDepDataRow("COD_CONSUMIDOR") & vbCrLf
                End If
            End If
            LiquidoLabel.Text = objAUX.FormatDec(CStr(_strPgto.dLiquido), 2, True)
            ' The subtotal adds the rounding back, so it shows the value before rounding was
            ' applied.
            VlrSubTotalLabel.Text = objAUX.FormatDec(CStr(_strPgto.dLiquido + _dArred), 2, True)

        Catch ex As Exception
            Throw New Exception("Erro CalculaDesconto" & vbCrLf & ex.Message)
        Finally
            If _bDebug Then
                FuncoesClass.GravaDebug(_sLog, True)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Computes CRC-16 with polynomial 0x1021 and initial value 0xFFFF, processing each byte
    ''' most-significant bit first with no reflection and no final XOR (the CCITT-FALSE variant,
    ''' whose check value for "123456789" is 29B1). The result is four uppercase hex digits.
    ''' Characters outside ASCII are encoded as "?" before hashing.
    ''' </summary>
    Private Function CRC16(ByVal s As String) As String
        Dim crc As Integer = &HFFFF
        Dim polynomial As Integer = &H1021

        Dim bytes() As Byte = System.Text.Encoding.ASCII.GetBytes(s)

        For Each b As Byte In bytes
            For i As Integer = 0 To 7
                ' Bit 15 is tested before the shift; bits pushed above bit 15 never affect the
                ' lower 16 bits, so the single mask after the loop is enough.
                Dim bit As Boolean = ((b >> (7 - i)) And 1) = 1
                Dim c15 As Boolean = ((crc >> 15) And 1) = 1
                crc <<= 1
                If c15 Xor bit Then
                    crc = crc Xor polynomial
                End If
            Next
        Next

        crc = crc And &HFFFF
        Return crc.ToString("X4").PadLeft(4, "0"c)
    End Function

    ''' <summary>
    ''' Creates a fresh payment table every call. Columns are added without a type, so every value,
    ''' amounts included, is stored as String and must be parsed when read.
    ''' </summary>
    Private Sub EstruturaPagamento()
        _dtPagamento = New DataTable
        _dtPagamento.Rows.Clear()
        _dtPagamento.Columns.Clear()
        With _dtPagamento
            .Columns.Add("COD_MEIO_PAGAMENTO")
            .Columns.Add("VLR_PAGAMENTO")
            .Columns.Add("STS_PAGAMENTO")
            .Columns.Add("COD_RELACIONADO")
            .Columns.Add("FLG_RELACIONADO")
            .Columns.Add("VLR_TROCO")
            .Columns.Add("TEF_COD_TEF")
            .Columns.Add("TEF_NOME_PRODUTO")
            .Columns.Add("TEF_NRO_NSU")
            .Columns.Add("TEF_FINALIZACAO")
            .Columns.Add("TEF_NRO_AUTORIZACAO")
        End With
    End Sub

    ''' <summary>
    ''' Fully resets the payment screen. It clears card, check and PBM data, sets which entry boxes
    ''' are enabled and puts the whole outstanding amount into the first enabled box. Enablement is
    ''' decided in order: the cashier's flags first, then the operation type, then _strHabPagto when
    ''' _bAtendimento is set, which overrides all earlier choices.
    ''' </summary>
    Private Sub InicializaTela()
        Try
            _dtCartao = New DataTable
            _dtCheque = New DataTable
            _dtPbm = New DataTable
            _drCrediario = Nothing
            _bF9 = False

            EstruturaPagamento()
            PrazoTextBox.Text = "0"

            ' Returns (type 1) never allow online card; the check and card flags are only read for
            ' other operation types.
            If _strPgto.iTipoOpe = 1 Then
                CartaoOnTextBox.Enabled = False
            Else
                ' A cashier row without FLG_CHEQUE gets defaults: check and card on, online card
                ' off.
                If _drCaixa.Table.Columns.IndexOf("FLG_CHEQUE") >= 0 Then
                    ChequeTextBox.Enabled = _drCaixa("FLG_CHEQUE").ToString = "S"
                    CartaoTextBox.Enabled = _drCaixa("FLG_CARTAO").ToString = "S"
                    CartaoOnTextBox.Enabled = _drCaixa("FLG_CARTAO_ON").ToString = "S"
                Else
                    ChequeTextBox.Enabled = True
                    CartaoTextBox.Enabled = True
                    CartaoOnTextBox.Enabled = False
                End If
            End If

            ' Only FLG_DINHEIRO's presence is checked; the other three flag columns are assumed to
            ' exist whenever it does.
            If _drCaixa.Table.Columns.IndexOf("FLG_DINHEIRO") >= 0 Then
                DinheiroTextBox.Enabled = _drCaixa("FLG_DINHEIRO").ToString.ToUpper = "S"
                PrazoTextBox.Enabled = _drCaixa("FLG_CONTA_CORRENTE").ToString.ToUpper = "S"
                OutrosTextBox.Enabled = _drCaixa("FLG_OUTROS").ToString.ToUpper = "S"
                PixTextBox.Enabled = _drCaixa("FLG_PIX").ToString.ToUpper = "S"
            End If

            ' The amount due restarts from the full net total, discarding any earlier payments.
            _dFalta = _strPgto.dLiquido

            DinheiroTextBox.Select()
            DinheiroTextBox.Text = "0"
            FormatVal.Valor(Nothing, DinheiroTextBox, True, 2)
            ChequeTextBox.Text = "0"
            FormatVal.Valor(Nothing, ChequeTextBox, True, 2)
            CartaoTextBox.Text = "0"
            FormatVal.Valor(Nothing, CartaoTextBox, True, 2)
            CartaoOnTextBox.Text = "0"
            FormatVal.Valor(Nothing, CartaoOnTextBox, True, 2)
            PrazoTextBox.Text = "0"
            FormatVal.Valor(Nothing, PrazoTextBox, True, 2)
            OutrosTextBox.Text = "0"
            FormatVal.Valor(Nothing, OutrosTextBox, True, 2)
            PixTextBox.Text = "0"
            FormatVal.Valor(Nothing, PixTextBox, True, 2)
            TrocoLabel.Text = objAUX.FormatDec("0", 2, True)

            ' Settlements (type 2) cannot be paid on account, but this only narrows a box the
            ' cashier flags already enabled.
            If PrazoTextBox.Enabled Then
                PrazoTextBox.Enabled = Not (_strPgto.iTipoOpe = 2)
            End If

            If _bAtendimento Then
                With _strHabPagto
                    DinheiroTextBox.Enabled = .bDInheiro
                    ChequeTextBox.Enabled = .bCheque
                    CartaoTextBox.Enabled = .bCartao
                    CartaoOnTextBox.Enabled = .bCartaoOn
                    PrazoTextBox.Enabled = .bPrazo
                    OutrosTextBox.Enabled = .bOutros
                    PixTextBox.Enabled = .bPix
                    ' If the attendance settings enable no method at all, cash is forced on so at
                    ' least one box can take input.
                    If (Not .bDInheiro) AndAlso (Not .bCheque) AndAlso (Not .bCartao) AndAlso (Not .bCartaoOn) AndAlso (Not .bPrazo) AndAlso (Not .bOutros) AndAlso (Not .bPix) Then
                        DinheiroTextBox.Enabled = True
                        DinheiroTextBox.Select()
                    End If
                End With
            End If

            RecebidoLabel.Text = objAUX.FormatDec(CStr(_dFalta), 2, True)

            VerificaPbm()

            ' Boxes are tried in a fixed order (cash, check, card, online card, account, other,
            ' Pix); only the first enabled one is prefilled with the amount due and selected.
            If DinheiroTextBox.Enabled Then
                DinheiroTextBox.Text = objAUX.FormatDec(CStr(_dFalta), 2, True)
                DinheiroTextBox.Select()
                DinheiroTextBox.SelectAll()
            ElseIf ChequeTextBox.Enabled Then
                ChequeTextBox.Text = objAUX.FormatDec(CStr(_dFalta), 2, True)
                ChequeTextBox.Select()
                ChequeTextBox.SelectAll()
            ElseIf CartaoTextBox.Enabled Then
                CartaoTextBox.Text = objAUX.FormatDec(CStr(_dFalta), 2, True)
                CartaoTextBox.Select()
                CartaoTextBox.SelectAll()
            ElseIf CartaoOnTextBox.Enabled Then
                CartaoOnTextBox.Text = objAUX.FormatDec(CStr(_dFalta), 2, True)
                CartaoOnTextBox.Select()
                CartaoOnTextBox.SelectAll()
            ElseIf PrazoTextBox.Enabled Then
                PrazoTextBox.Text = objAUX.FormatDec(CStr(_dFalta), 2, True)
                PrazoTextBox.Select()
                PrazoTextBox.SelectAll()
            ElseIf OutrosTextBox.Enabled Then
                OutrosTextBox.Text = objAUX.FormatDec(CStr(_dFalta), 2, True)
                OutrosTextBox.Select()
                OutrosTextBox.SelectAll()
            ElseIf PixTextBox.Enabled Then
                PixTextBox.Text = objAUX.FormatDec(CStr(_dFalta), 2, True)
                PixTextBox.Select()
                PixTextBox.SelectAll()
            End If

            Me.Refresh()
        Catch ex As Exception
            Throw New Exception("InicializaTela - " & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears entered payments and puts the full outstanding amount back into the first enabled
    ''' box, like InicializaTela. It leaves box enablement, _bF9 and the form refresh untouched, so
    ''' the screen setup stays as it was.
    ''' </summary>
    Private Sub InicializaPagto()
        Try
            _dtCartao = New DataTable
            _dtCheque = New DataTable
            _dtPbm = New DataTable
            _drCrediario = Nothing
            EstruturaPagamento()

            DinheiroTextBox.Text = "0"
            FormatVal.Valor(Nothing, DinheiroTextBox, True, 2)
            ChequeTextBox.Text = "0"
            FormatVal.Valor(Nothing, ChequeTextBox, True, 2)
            CartaoTextBox.Text = "0"
            FormatVal.Valor(Nothing, CartaoTextBox, True, 2)
            CartaoOnTextBox.Text = "0"
            FormatVal.Valor(Nothing, CartaoOnTextBox, True, 2)
            PrazoTextBox.Text = "0"
            FormatVal.Valor(Nothing, PrazoTextBox, True, 2)
            OutrosTextBox.Text = "0"
            FormatVal.Valor(Nothing, OutrosTextBox, True, 2)
            PixTextBox.Text = "0"
            FormatVal.Valor(Nothing, PixTextBox, True, 2)
            TrocoLabel.Text = objAUX.FormatDec("0", 2, True)

            _dFalta = _strPgto.dLiquido

            RecebidoLabel.Text = objAUX.FormatDec(CStr(_dFalta), 2, True)

            VerificaPbm()

            If DinheiroTextBox.Enabled Then
                DinheiroTextBox.Text = objAUX.FormatDec(CStr(_dFalta), 2, True)
                DinheiroTextBox.Select()
                DinheiroTextBox.SelectAll()
            ElseIf ChequeTextBox.Enabled Then
                ChequeTextBox.Text = objAUX.FormatDec(CStr(_dFalta), 2, True)
                ChequeTextBox.Select()
                ChequeTextBox.SelectAll()
            ElseIf CartaoTextBox.Enabled Then
                CartaoTextBox.Text = objAUX.FormatDec(CStr(_dFalta), 2, True)
                CartaoTextBox.Select()
                CartaoTextBox.SelectAll()
            ElseIf CartaoOnTextBox.Enabled Then
                CartaoOnTextBox.Text = objAUX.FormatDec(CStr(_dFalta), 2, True)
                CartaoOnTextBox.Select()
                CartaoOnTextBox.SelectAll()
            ElseIf PrazoTextBox.Enabled Then
                PrazoTextBox.Text = objAUX.FormatDec(CStr(_dFalta), 2, True)
                PrazoTextBox.Select()
                PrazoTextBox.SelectAll()
            ElseIf OutrosTextBox.Enabled Then
                OutrosTextBox.Text = objAUX.FormatDec(CStr(_dFalta), 2, True)
                OutrosTextBox.Select()
                OutrosTextBox.SelectAll()
            ElseIf PixTextBox.Enabled Then
                PixTextBox.Text = objAUX.FormatDec(CStr(_dFalta), 2, True)
                PixTextBox.Select()
                PixTextBox.SelectAll()
            End If

        Catch ex As Exception
            Throw New Exception("Erro InicializaPagto" & vbCrLf & ex.Message)
        End Try
    End Sub

End Class
