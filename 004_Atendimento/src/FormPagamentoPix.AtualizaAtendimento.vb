' Reconciles the payment rows in _dtPagto against the net amount _strPgto.dLiquido and replays
' them onto the payment screen. When a positive PBM value is present it skips all of that and goes
' straight to Confirma. Otherwise it trims an excess from the leading rows or adds a shortfall to
' the first row. Then, row by row, it fills the per-method detail tables _dtCheque and _dtCartao,
' the summary table _dtPagamento and the matching text boxes, calling AtualizaCampo for each
' filled box. Finally it settles the form field _dFalta: it confirms when nothing is owed,
' otherwise it places the remainder in an empty box for the user or adds it to a method already in
' use and confirms. Errors during reconciliation reset the screen and are logged, while other
' errors are shown in a message box.
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Windows
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas
Imports Conexao.Util


Partial Public Class FormPagamentoPix
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and works only on form state: it reads _strPbm, _strPgto and _dtPagto,
    ''' and writes _dtPagto, _dtCheque, _dtCartao, _dtPagamento, oFatura, _dFalta and the payment
    ''' text boxes.
    ''' </summary>
    Private Sub AtualizarFPAtendimento()

        ' sVetor collects, as a ";"-separated list, the indices of _dtPagto rows fully used up
        ' while trimming an excess. dTroco holds the change to display. The local dFalta is
        ' separate from the form field _dFalta tested further down.
        Dim sVetor As String = String.Empty, oCampo As Object, dTroco As Decimal = 0
        Dim dFalta As Decimal = 0, dTotalPgto As Decimal = 0, iAux As Integer
        Dim drLinha As DataRow

        Try
            ' With a positive numeric PBM value the rows are neither reconciled nor displayed, and
            ' Confirma runs directly. Any exception it raises reaches the outer Catch, not the
            ' logging one.
            If objAUX.TestNumero(_strPbm.dValorPbm) AndAlso _strPbm.dValorPbm > 0 Then
                Confirma()
            Else
                Try
                    dTroco = 0
                    dTotalPgto = 0
                    ' When _dtPagto has no rows nothing at all happens: no Confirma, no reset and
                    ' no log.
                    If _dtPagto.Rows.Count > 0 Then
                        For aux As Integer = 0 To _dtPagto.Rows.Count - 1
                            dTotalPgto += _dtPagto.Rows(aux)("VLR_PAGAMENTO")
                            ' Change is not summed; the last row with a positive VLR_TROCO wins.
                            ' For example, rows with change 0, 5 and 3 leave dTroco at 3.
                            If _dtPagto.Rows(aux)("VLR_TROCO") > 0 Then dTroco = _dtPagto.Rows(aux)("VLR_TROCO")
                        Next aux
                        ' When the rows already add up exactly to the net amount, no adjustment is
                        ' made and no row is removed.
                        If dTotalPgto <> _strPgto.dLiquido Then
                            If dTotalPgto > _strPgto.dLiquido Then
                                ' Excess case: the surplus is taken from the rows in order. With
                                ' net 100 and rows 5 and 120, the total is 125 and the excess is
                                ' 25. Row 0 (5) cannot absorb it, so the excess drops to 20 and
                                ' index 0 is recorded. Row 1 (120) becomes 100 and the walk stops.
                                dFalta = dTotalPgto - _strPgto.dLiquido
                                For iIndice As Integer = 0 To _dtPagto.Rows.Count - 1
                                    With _dtPagto.Rows(iIndice)
                                        ' A row equal to the remaining excess does not pass this
                                        ' test, so it is recorded for removal and the excess
                                        ' reaches zero. The next row then has zero subtracted and
                                        ' ends the walk.
                                        If .Item("VLR_PAGAMENTO") > dFalta Then
                                            .Item("VLR_PAGAMENTO") = .Item("VLR_PAGAMENTO") - dFalta
                                            Exit For
                                        Else
                                            dFalta -= .Item("VLR_PAGAMENTO")
                                            sVetor &= iIndice & ";"
                                        End If
                                    End With
                                Next iIndice
                            Else
                                ' Shortfall case: the whole missing amount goes to the first row.
                                ' With net 100 and rows 60 and 30, row 0 becomes 70.
                                dFalta = _strPgto.dLiquido - dTotalPgto
                                With _dtPagto.Rows(0)
                                    .Item("VLR_PAGAMENTO") = .Item("VLR_PAGAMENTO") + dFalta
                                End With
                            End If
                            ' Recorded indices are ascending, so they are removed from the last to
                            ' the first. Each removal then leaves the lower indices still pointing
                            ' at the rows they were recorded for. Going upward would shift later
                            ' rows into removed positions.
                            For i As Integer = objSTR.Occurs(sVetor, ";") - 1 To 0 Step -1
                                iAux = objSTR.RetString(sVetor, ";", i + 1)
                                _dtPagto.Rows.RemoveAt(iAux)
                            Next i
                        End If
                        ' Runs after trimming and removal, so AtualizaRecebido sees the adjusted
                        ' amounts rather than the original ones.
                        AtualizaRecebido(_dtPagto)
                        ' Checked again because removing used-up rows may have emptied the table.
                        If _dtPagto.Rows.Count > 0 Then
                            For i As Integer = 0 To _dtPagto.Rows.Count - 1
                                ' Reset for every row so that a method which sets no box (card
                                ' online, PIX, unknown codes) does not rerun AtualizaCampo on the
                                ' previous row's box.
                                oCampo = Nothing
                                drLinha = _dtPagto.Rows(i)
                                ' Codes are matched as strings. A code not listed below is skipped
                                ' with no box, no table row and no AtualizaCampo call.
                                Select Case drLinha("COD_MEIO_PAGAMENTO")
                                    Case "2"
                                        ' The cheque schema is created only the first time, while
                                        ' the table has no columns. Later calls add rows to the
                                        ' existing columns.
                                        If _dtCheque.Columns.Count = 0 Then
                                            With _dtCheque
                                                .Columns.Add("QTD_CHEQUES")
                                                .Columns.Add("NRO_CPFCNPJ")
                                                .Columns.Add("COD_BANCO")
                                                .Columns.Add("NRO_AGENCIA")
                                                .Columns.Add("NRO_CHEQUE")
                                                .Columns.Add("VLR_CHEQUE")
                                                .Columns.Add("DTA_CHEQUE")
                                                .Columns.Add("COD_CLIENTE")
                                            End With
                                        End If
                                        ' Values map to the columns by position: COD_RELACIONADO
                                        ' fills COD_BANCO, NRO_RELACIONADO fills NRO_AGENCIA,
                                        ' NRO_AUTORIZACAO fills NRO_CHEQUE and DTA_RELACIONADO
                                        ' fills DTA_CHEQUE.
                                        _dtCheque.Rows.Add(drLinha("QTD_PARCELA"), drLinha("NRO_CPFCNPJ"), drLinha("COD_RELACIONADO"), drLinha("NRO_RELACIONADO"), drLinha("NRO_AUTORIZACAO"), drLinha("VLR_PAGAMENTO"), drLinha("DTA_RELACIONADO"), drLinha("COD_CLIENTE"))
                                        ChequeTextBox.Enabled = True
                                        ' The box shows the amount tendered, which is payment plus
                                        ' change, rounded to 2 decimals. For example, payment 95
                                        ' with change 5 shows 100.00.
                                        ChequeTextBox.Text = objAUX.FormatDec(drLinha("VLR_PAGAMENTO") + drLinha("VLR_TROCO"), 2, True)
                                        ' Eleven positional values: method code, tendered amount,
                                        ' status, two blanks, change, then five blanks. The order
                                        ' must match the columns of _dtPagamento. GetHashCode on
                                        ' an Int32-based enum value returns its numeric value,
                                        ' which serves as the stored code.
                                        _dtPagamento.Rows.Add(MeioPagamento.Cheque.GetHashCode, objAUX.FormatDec(drLinha("VLR_PAGAMENTO") + drLinha("VLR_TROCO"), iCasasVlr, True), drLinha("STS_PAGAMENTO"), String.Empty, String.Empty, objAUX.FormatDec(drLinha("VLR_TROCO"), iCasasVlr, True), String.Empty, String.Empty, String.Empty, String.Empty, String.Empty)
                                        oCampo = ChequeTextBox
                                    Case "3"
                                        If _dtCartao.Columns.Count = 0 Then
                                            With _dtCartao
                                                .Columns.Add("COD_CARTAO")
                                                .Columns.Add("DSC_CARTAO")
                                                .Columns.Add("NRO_CARTAO")
                                                .Columns.Add("QTD_PARCELA")
                                                .Columns.Add("DTA_CARTAO")
                                                .Columns.Add("NRO_AUTORIZA")
                                                .Columns.Add("VLR_CARTAO")
                                                .Columns.Add("VLR_DESCONTO")
                                                .Columns.Add("NRO_DIAPRC")
                                                .Columns.Add("IDE_TRANSACAO")
                                                .Columns.Add("NRO_CGCPF")
                                            End With
                                        End If
                                        ' Positional mapping onto the eleven card columns.
                                        ' NRO_DIAPARC fills NRO_DIAPRC, and IDE_TRANSACAO and
                                        ' NRO_CGCPF are left empty.
                                        _dtCartao.Rows.Add(drLinha("COD_RELACIONADO"), drLinha("DSC_RELACIONADO"), drLinha("NRO_RELACIONADO"), drLinha("QTD_PARCELA"), drLinha("DTA_RELACIONADO"), drLinha("NRO_AUTORIZACAO"), drLinha("VLR_PAGAMENTO"), drLinha("VLR_DESCONTO"), drLinha("NRO_DIAPARC"), String.Empty, String.Empty)
                                        CartaoTextBox.Enabled = True
                                        CartaoTextBox.Text = objAUX.FormatDec(drLinha("VLR_PAGAMENTO") + drLinha("VLR_TROCO"), 2, True)
                                        ' Unlike the other methods, the card summary row gets the
                                        ' fixed status "Q" instead of the row's STS_PAGAMENTO.
                                        _dtPagamento.Rows.Add(MeioPagamento.Cartao.GetHashCode, objAUX.FormatDec(drLinha("VLR_PAGAMENTO") + drLinha("VLR_TROCO"), iCasasVlr, True), "Q", String.Empty, String.Empty, objAUX.FormatDec(drLinha("VLR_TROCO"), iCasasVlr, True), String.Empty, String.Empty, String.Empty, String.Empty, String.Empty)
                                        oCampo = CartaoTextBox
                                    ' Card online only fills its box, with the payment alone and
                                    ' iCasasVlr decimals. It adds no detail or summary row, and
                                    ' oCampo stays Nothing, so AtualizaCampo is skipped. The box
                                    ' is processed after the loop through a simulated Enter key.
                                    Case "6"
                                        CartaoOnTextBox.Enabled = True
                                        CartaoOnTextBox.Text = objAUX.FormatDec(drLinha("VLR_PAGAMENTO"), iCasasVlr, True)
                                        oCampo = Nothing
                                    Case "1"
                                        DinheiroTextBox.Enabled = True
                                        DinheiroTextBox.Text = objAUX.FormatDec(drLinha("VLR_PAGAMENTO") + drLinha("VLR_TROCO"), 2, True)
                                        _dtPagamento.Rows.Add(MeioPagamento.Dinheiro.GetHashCode, objAUX.FormatDec(drLinha("VLR_PAGAMENTO") + drLinha("VLR_TROCO"), iCasasVlr, True), drLinha("STS_PAGAMENTO"), String.Empty, String.Empty, objAUX.FormatDec(drLinha("VLR_TROCO"), iCasasVlr, True), String.Empty, String.Empty, String.Empty, String.Empty, String.Empty)
                                        oCampo = DinheiroTextBox
                                    ' Four codes share the Prazo box, and the summary row keeps
                                    ' the original code (see the Rows.Add below). This is why the
                                    ' top-up further down matches these four strings.
                                    Case "4", "9", "10", "11"
                                        PrazoTextBox.Enabled = True
                                        ' Cleared for each deferred-payment row, so oFatura holds
                                        ' a value only when this row's installment dialog was
                                        ' confirmed.
                                        oFatura = Nothing
                                        PrazoTextBox.Text = objAUX.FormatDec(drLinha("VLR_PAGAMENTO") + drLinha("VLR_TROCO"), 2, True)
                                        ' The installment dialog opens only for the crediario code
                                        ' and only when _dtCred has at least one row. Only the
                                        ' first _dtCred row is used to build the plan.
                                        If drLinha("COD_MEIO_PAGAMENTO") = MeioPagamento.Crediario AndAlso Not _dtCred Is Nothing AndAlso _dtCred.Rows.Count > 0 Then
                                            Dim frmFat As New FormFatura
                                            frmFat.oFatura = New FaturaCrediario With {
                                                .DataReferencia = objDATA.DToS(drEmpresa("DTA_FATURAMENTO")),
                                                .IntervaloDias = _dtCred.Rows(0)("QTD_PERIODO"),
                                                .PrazoInicialDias = _dtCred.Rows(0)("NRO_INICIAL"),
                                                .QuantidadeParcelas = _dtCred.Rows(0)("NRO_PARCELA"),
                                                .ValorTituloTotal = objAUX.FormatDec(_dtCred.Rows(0)("VLR_FINAL"), 2, True),
                                                .ListaFaturas = Nothing
                                            }
                                            ' The dialog is modal and owned by this form. Any
                                            ' result other than OK leaves oFatura as Nothing.
                                            If frmFat.ShowDialog(Me) = DialogResult.OK Then
                                                oFatura = frmFat.oFatura
                                            End If
                                        End If
                                        ' Stores the row's own code, not one enum value, so each
                                        ' of the four deferred codes stays distinguishable in
                                        ' _dtPagamento.
                                        _dtPagamento.Rows.Add(drLinha("COD_MEIO_PAGAMENTO"), objAUX.FormatDec(drLinha("VLR_PAGAMENTO") + drLinha("VLR_TROCO"), iCasasVlr, True), drLinha("STS_PAGAMENTO"), String.Empty, String.Empty, objAUX.FormatDec(drLinha("VLR_TROCO"), iCasasVlr, True), String.Empty, String.Empty, String.Empty, String.Empty, String.Empty)
                                        oCampo = PrazoTextBox
                                    Case "5"
                                        OutrosTextBox.Enabled = True
                                        OutrosTextBox.Text = objAUX.FormatDec(drLinha("VLR_PAGAMENTO") + drLinha("VLR_TROCO"), 2, True)
                                        _dtPagamento.Rows.Add(MeioPagamento.Outros.GetHashCode, objAUX.FormatDec(drLinha("VLR_PAGAMENTO") + drLinha("VLR_TROCO"), iCasasVlr, True), drLinha("STS_PAGAMENTO"), String.Empty, String.Empty, objAUX.FormatDec(drLinha("VLR_TROCO"), iCasasVlr, True), String.Empty, String.Empty, String.Empty, String.Empty, String.Empty)
                                        oCampo = OutrosTextBox
                                    Case "12"
                                        ' PIX is recorded only when PixPayLoad returns True for
                                        ' the payment amount, formatted without change to 2
                                        ' decimals. Otherwise this row leaves no trace on the
                                        ' screen or in _dtPagamento. oCampo stays Nothing in both
                                        ' cases.
                                        If PixPayLoad(objAUX.FormatDec(drLinha("VLR_PAGAMENTO"), 2, True).ToString) = True Then
                                            PixTextBox.Enabled = True
                                            PixTextBox.Text = objAUX.FormatDec(drLinha("VLR_PAGAMENTO") + drLinha("VLR_TROCO"), 2, True)
                                            _dtPagamento.Rows.Add(MeioPagamento.PIX.GetHashCode, objAUX.FormatDec(drLinha("VLR_PAGAMENTO") + drLinha("VLR_TROCO"), iCasasVlr, True), drLinha("STS_PAGAMENTO"), String.Empty, String.Empty, objAUX.FormatDec(drLinha("VLR_TROCO"), iCasasVlr, True), String.Empty, String.Empty, String.Empty, String.Empty, String.Empty)
                                        End If
                                End Select
                                ' AtualizaCampo receives the box just filled together with the
                                ' row's own method code.
                                If Not oCampo Is Nothing Then AtualizaCampo(oCampo, drLinha("COD_MEIO_PAGAMENTO"))
                            Next i

                            ' An empty card-online box short-circuits before the conversion.
                            ' Otherwise Enter is simulated on it only after every row has been
                            ' loaded, with _bPopKeyAll lowered just for that call and raised again
                            ' afterwards.
                            If CartaoOnTextBox.Text <> String.Empty AndAlso Convert.ToDecimal(CartaoOnTextBox.Text) > 0 Then
                                _bPopKeyAll = False
                                Campos_KeyDown(CartaoOnTextBox, New KeyEventArgs(Keys.Enter))
                                _bPopKeyAll = True
                            End If

                            ' The label is written only for positive change, so a zero dTroco
                            ' leaves whatever text it already had.
                            If dTroco > 0 Then TrocoLabel.Text = objAUX.FormatDec(dTroco, 2, True)

                            ' From here the form field _dFalta decides the outcome. Its value is
                            ' set outside this method, and the local dFalta used above plays no
                            ' part. Zero or less means fully paid, so the sale is confirmed.
                            If _dFalta <= 0 Then
                                Confirma()
                            Else
                                If _dFalta > 0 Then
                                    ' First choice: the first enabled box still at zero, in the
                                    ' order cash, cheque, card, deferred, others, PIX, receives
                                    ' the remainder and the focus, and nothing is confirmed. For
                                    ' example, with _dFalta 20 and an empty enabled cash box, cash
                                    ' shows 20.00 selected. An empty or non-numeric box makes
                                    ' Convert.ToDecimal throw, which lands in the inner Catch.
                                    If Convert.ToDecimal(DinheiroTextBox.Text) = 0 AndAlso DinheiroTextBox.Enabled Then
                                        DinheiroTextBox.Text = objAUX.FormatDec(_dFalta, 2, True)
                                        DinheiroTextBox.SelectAll()
                                        DinheiroTextBox.Select()
                                    Else
                                        If Convert.ToDecimal(ChequeTextBox.Text) = 0 AndAlso ChequeTextBox.Enabled Then
                                            ChequeTextBox.Text = objAUX.FormatDec(_dFalta, 2, True)
                                            ChequeTextBox.SelectAll()
                                            ChequeTextBox.Select()
                                        Else
                                            If Convert.ToDecimal(CartaoTextBox.Text) = 0 AndAlso CartaoTextBox.Enabled Then
                                                CartaoTextBox.Text = objAUX.FormatDec(_dFalta, 2, True)
                                                CartaoTextBox.SelectAll()
                                                CartaoTextBox.Select()
                                            Else
                                                If convert.ToDecimal(PrazoTextBox.text) = 0 AndAlso PrazoTextBox.Enabled Then
                                                    PrazoTextBox.Text = objAUX.FormatDec(_dFalta, 2, True)
                                                    PrazoTextBox.SelectAll()
                                                    PrazoTextBox.Select()
                                                Else
                                                    If Convert.ToDecimal(OutrosTextBox.Text) = 0 AndAlso OutrosTextBox.Enabled Then
                                                        OutrosTextBox.Text = objAUX.FormatDec(_dFalta, 2, True)
                                                        OutrosTextBox.SelectAll()
                                                        OutrosTextBox.Select()
                                                    Else
                                                        If Convert.ToDecimal(PixTextBox.Text) = 0 AndAlso PixTextBox.Enabled Then
                                                            PixTextBox.Text = objAUX.FormatDec(_dFalta, 2, True)
                                                            PixTextBox.SelectAll()
                                                            PixTextBox.Select()
                                                        Else
                                                            ' Reached when no enabled box is at zero. The
                                                            ' remainder is then added to the first enabled
                                                            ' method in the same order, and lDefault records
                                                            ' that a top-up happened.
                                                            Dim lDefault = False
                                                            If DinheiroTextBox.Enabled Then
                                                                ' AtualizaCampo runs before the amount is added,
                                                                ' with the box still holding its old value.
                                                                AtualizaCampo(DinheiroTextBox, MeioPagamento.Dinheiro.GetHashCode)
                                                                ' For example, cash at 50 with _dFalta 15 becomes
                                                                ' 65.00.
                                                                DinheiroTextBox.Text = objAUX.FormatDec(Convert.ToDecimal(DinheiroTextBox.Text) + _dFalta, 2, True)
                                                                For i As Integer = 0 To _dtPagamento.Rows.Count - 1
                                                                    With _dtPagamento.Rows(i)
                                                                        ' Each summary row carrying the cash code gets
                                                                        ' _dFalta added to VLR_PAGAMENTO.
                                                                        If .Item("COD_MEIO_PAGAMENTO") = MeioPagamento.Dinheiro.GetHashCode Then
                                                                            .Item("VLR_PAGAMENTO") = .Item("VLR_PAGAMENTO") + _dFalta
                                                                        End If
                                                                    End With
                                                                Next
                                                                DinheiroTextBox.SelectAll()
                                                                DinheiroTextBox.Select()
                                                                _dFalta = 0
                                                                lDefault = True
                                                            Else
                                                                ' Cheque qualifies only with at least one detail
                                                                ' row, because the first _dtCheque row receives the
                                                                ' extra amount in VLR_CHEQUE.
                                                                If ChequeTextBox.Enabled AndAlso _dtCheque.Rows.Count > 0 Then
                                                                    AtualizaCampo(ChequeTextBox, MeioPagamento.Cheque.GetHashCode)
                                                                    ChequeTextBox.Text = objAUX.FormatDec(Convert.ToDecimal(ChequeTextBox.Text) + _dFalta, 2, True)
                                                                    _dtCheque.Rows(0)("VLR_CHEQUE") = _dtCheque.Rows(0)("VLR_CHEQUE") + _dFalta
                                                                    For i As Integer = 0 To _dtPagamento.Rows.Count - 1
                                                                        With _dtPagamento.Rows(i)
                                                                            If .Item("COD_MEIO_PAGAMENTO") = MeioPagamento.Cheque.GetHashCode Then
                                                                                .Item("VLR_PAGAMENTO") = .Item("VLR_PAGAMENTO") + _dFalta
                                                                            End If
                                                                        End With
                                                                    Next
                                                                    ChequeTextBox.SelectAll()
                                                                    ChequeTextBox.Select()
                                                                    _dFalta = 0
                                                                    lDefault = True
                                                                Else
                                                                    ' Card likewise needs a detail row, and only the
                                                                    ' first _dtCartao row's VLR_CARTAO is increased.
                                                                    If CartaoTextBox.Enabled AndAlso _dtCartao.Rows.Count > 0 Then
                                                                        AtualizaCampo(CartaoTextBox, MeioPagamento.Cartao.GetHashCode)
                                                                        CartaoTextBox.Text = objAUX.FormatDec(Convert.ToDecimal(CartaoTextBox.Text) + _dFalta, 2, True)
                                                                        _dtCartao.Rows(0)("VLR_CARTAO") = _dtCartao.Rows(0)("VLR_CARTAO") + _dFalta
                                                                        For i As Integer = 0 To _dtPagamento.Rows.Count - 1
                                                                            With _dtPagamento.Rows(i)
                                                                                If .Item("COD_MEIO_PAGAMENTO") = MeioPagamento.Cartao.GetHashCode Then
                                                                                    .Item("VLR_PAGAMENTO") = .Item("VLR_PAGAMENTO") + _dFalta
                                                                                End If
                                                                            End With
                                                                        Next
                                                                        CartaoTextBox.SelectAll()
                                                                        CartaoTextBox.Select()
                                                                        _dFalta = 0
                                                                        lDefault = True
                                                                    Else
                                                                        If PrazoTextBox.Enabled Then
                                                                            ' AtualizaCampo is given the Prazo enum code here,
                                                                            ' even though the summary rows may hold any of the
                                                                            ' four deferred codes.
                                                                            AtualizaCampo(PrazoTextBox, MeioPagamento.Prazo.GetHashCode)
                                                                            PrazoTextBox.Text = objAUX.FormatDec(Convert.ToDecimal(PrazoTextBox.Text) + _dFalta, 2, True)
                                                                            For i As Integer = 0 To _dtPagamento.Rows.Count - 1
                                                                                With _dtPagamento.Rows(i)
                                                                                    ' Matches the four deferred codes as strings, since
                                                                                    ' their summary rows keep the original code rather
                                                                                    ' than one enum value.
                                                                                    If .Item("COD_MEIO_PAGAMENTO") = "4" OrElse .Item("COD_MEIO_PAGAMENTO") = "9" OrElse .Item("COD_MEIO_PAGAMENTO") = "10" OrElse .Item("COD_MEIO_PAGAMENTO") = "11" Then
                                                                                        .Item("VLR_PAGAMENTO") = .Item("VLR_PAGAMENTO") + _dFalta
                                                                                    End If
                                                                                End With
                                                                            Next
                                                                            PrazoTextBox.SelectAll()
                                                                            PrazoTextBox.Select()
                                                                            _dFalta = 0
                                                                            lDefault = True
                                                                        Else
                                                                            If OutrosTextBox.Enabled Then
                                                                                ' Others is tried only after cash, cheque, card and
                                                                                ' deferred were all ineligible.
                                                                                AtualizaCampo(OutrosTextBox, MeioPagamento.Outros.GetHashCode)
                                                                                OutrosTextBox.Text = objAUX.FormatDec(Convert.ToDecimal(OutrosTextBox.Text) + _dFalta, 2, True)
                                                                                For i As Integer = 0 To _dtPagamento.Rows.Count - 1
                                                                                    With _dtPagamento.Rows(i)
                                                                                        If .Item("COD_MEIO_PAGAMENTO") = MeioPagamento.Outros.GetHashCode Then
                                                                                            .Item("VLR_PAGAMENTO") = .Item("VLR_PAGAMENTO") + _dFalta
                                                                                        End If
                                                                                    End With
                                                                                Next
                                                                                OutrosTextBox.SelectAll()
                                                                                OutrosTextBox.Select()
                                                                                _dFalta = 0
                                                                                lDefault = True
                                                                            Else
                                                                                If PixTextBox.Enabled Then
                                                                                    ' PIX is the last candidate. It needs only an
                                                                                    ' enabled box, with no detail table.
                                                                                    AtualizaCampo(PixTextBox, MeioPagamento.PIX.GetHashCode)
                                                                                    PixTextBox.Text = objAUX.FormatDec(Convert.ToDecimal(PixTextBox.Text) + _dFalta, 2, True)
                                                                                    For i As Integer = 0 To _dtPagamento.Rows.Count - 1
                                                                                        With _dtPagamento.Rows(i)
                                                                                            If .Item("COD_MEIO_PAGAMENTO") = MeioPagamento.PIX.GetHashCode Then
                                                                                                .Item("VLR_PAGAMENTO") = .Item("VLR_PAGAMENTO") + _dFalta
                                                                                            End If
                                                                                        End With
                                                                                    Next
                                                                                    PixTextBox.SelectAll()
                                                                                    PixTextBox.Select()
                                                                                    _dFalta = 0
                                                                                    lDefault = True
                                                                                Else
                                                                                    ' No enabled method can take the remainder, so the
                                                                                    ' screen is reset. lDefault stays False and nothing
                                                                                    ' is confirmed.
                                                                                    InicializaTela()
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                            ' Confirms only after a top-up has zeroed _dFalta.
                                                            ' The reset path above skips it.
                                                            If lDefault = True Then Confirma()
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    If _dFalta < 0 Then
                                        InicializaTela()
                                    End If
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ' Any failure during reconciliation or display resets the screen and then logs
                    ' the message with the billing date, store code, the "K" type, the sale number
                    ' and the cashier's user code.
                    InicializaTela()
                    Registra_Ocor("Pagamento Atendimento " & vbCrLf & ex.Message, _oData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, "K", _strPgto.sNroVenda, _drCaixa("COD_USUARIO_SISTEMA"), Nothing)
                End Try
            End If

        Catch ex As Exception
            ' Reached by errors from the PBM-branch Confirma or from inside the inner Catch
            ' itself. The message is prefixed with the method name and shown over this form.
            System.Windows.Forms.MessageBox.Show(Me, "AtualizarFPAtendimento: " & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
End Class
