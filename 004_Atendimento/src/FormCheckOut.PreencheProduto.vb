' Adds the product held in _drProd to the checkout item grid, at the quantity typed in QtdTextBox,
' and records it on the open budget. PreencheProduto validates the product and, on the first item,
' may ask for the customer's CPF. It then sends each lot either to ProdutoCartao or to ExisteProd
' plus PreencheProdutoGrid. ProdutoCartao is used when _sInfProd is "S" and the card item table
' _dtICartao has rows. It matches the product against those card rows, places the matched row in
' the grid and, when there is a reimbursement, merges a medicine entry into _strPbmAut. Both
' methods read _drProd and _drPrdPromo, which PreencheProduto always clears when it ends, so the
' product row must be loaded before each call.
Imports System.Drawing.Drawing2D
Imports Conexao.GenericCommand
Imports Auxiliares
Imports Almevik.ProPublicas
Imports Almevik
Imports Identificacao
Imports Conexao
Imports Integracao
Imports Quitacao
Imports ImpressoraFiscal.AbstractImpressoraFiscal
Imports Entregas
Imports Boleto
Imports PBM
Imports ClassPrint
Imports TorneRia

Partial Public Class FormCheckOut
    Inherits Form

    Private Sub PreencheProduto()
        Dim wQtd As Decimal = 0
        Dim dPreco As Decimal = 0
        Dim dPrecoReceitaF3 As Decimal = 0
        Dim dVlrSubTotalF3 As Decimal = 0
        Dim dPerDescontoF3 As Decimal = 0
        Dim iLinhas As Integer = 0
        Dim iLinhasF3 As Integer = 0
        Dim iRowIndex As Integer = 0
        Dim sQtdArr As String = String.Empty
        Dim sCodVendedor As String = String.Empty
        Dim strLote As New ClassEstrutura.TB_LOTE
        Dim dtlote As New DataTable
        Dim Existe As Boolean = False
        Dim bProdPreenchido As Boolean = False
        Dim bAtualizaOrcamento As Boolean = False
        Dim bTotaliza As Boolean = False

        ' Painting is resumed in the Finally block, so every exit, including each early Exit Sub
        ' inside the Try, restores the grid.
        clsDrawingControl.SuspendDrawing(ProdutoDataGridView)
        Try
            ' A quantity of zero or less skips all the work, but the Finally block still resets
            ' the inputs and clears the product fields.
            wQtd = objAUX.FormatDec(QtdTextBox.Text, iCasasQtd, True)
            If _drProd IsNot Nothing AndAlso wQtd > 0 Then
                ' The NCM length check runs only when _bEcf is False and the cashier's fiscal
                ' printer code is not "M". A trimmed classification shorter than 8 characters
                ' rejects the product.
                If Not _bEcf Then
                    If _drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper <> "M" Then
                        If _drProd("DSC_CLASSIFICACAO").ToString.Trim.Length < 8 Then
                            MessageBox.Show(Me, "NCM Inválido .".ToString & vbNewLine & "Verifique ,".ToString & vbNewLine & _drProd("DSC_PRODUTO").ToString.Trim, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            ProdutoTextBox.Focus()
                            ProdutoTextBox.SelectAll()
                            _drPrdPromo = Nothing
                            _drProd = Nothing
                            Exit Sub
                        End If
                    End If
                End If
                iLinhas = ProdutoDataGridView.Rows.Count
                ' The CPF prompt fires only before the first item, when no CPF row is held and the
                ' screen is not in F6 mode.
                If Not _bF6 AndAlso _bIdentificacaoCpf AndAlso iLinhas = 0 AndAlso _drCgCpf Is Nothing Then
                    IdentificaCPFButton_Click(New Object, New EventArgs)
                End If
                If Trim(drEmpresa("COD_RAMO").ToString.ToUpper) = "M" Then
                    ' This applies only for branch "M" and only when ExisteProdCartao returns
                    ' False. A False result from Duracao aborts the add. The same dtlote, sQtdArr
                    ' and price and discount variables passed to it are the ones used below when
                    ' filling the grid.
                    If ExisteProdCartao(_drProd("COD_PRODUTO").ToString, wQtd) = False Then
                        If Not FuncoesClass.Duracao(wQtd, dtlote, sQtdArr, dPreco, dPerDescontoF3, dPrecoReceitaF3, _drProd, _bReceitaIde, Me, oCliDataRow, True, _strVenda.sNRO_VENDA, False) Then
                            Exit Sub
                        End If
                    End If
                End If
                ' This is captured before any row is added, so IniciaTelaCheck runs only when this
                ' call adds the first item of the sale.
                bTotaliza = ProdutoDataGridView.Rows.Count = 0

                ' With a PBM authorization open, Existe records whether the product is among the
                ' card items. Only PBM "B" acts on it here, refusing a product outside the card
                ' list. Existe is overwritten below on the non-card path.
                If Not String.IsNullOrEmpty(_strPbmAut.sCodPbm) Then
                    If _sInfProd.Trim.ToUpper = "S" AndAlso _dtICartao.Rows.Count > 0 Then
                        Existe = VerificaProdCartao(False, _drProd("COD_PRODUTO").ToString, wQtd, 0, False, 0, "", "", "", "", "")
                    Else
                        Existe = False
                    End If
                    Select Case _strPbmAut.sCodPbm
                        Case "B"
                            If Not Existe Then
                                MessageBox.Show(Me, "Este PBM não Aceita Alteração na Venda !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Exit Sub
                            End If
                    End Select
                End If
                If dtlote IsNot Nothing AndAlso dtlote.Rows.Count > 0 Then
                    ' Each lot row is added on its own, with its QTD_PEDIDO replacing wQtd. For
                    ' example, lots of 2 and 3 give two fills, with 2 and then 3. The loop aborts
                    ' at the first lot that fails. iLinhasF3 is not reset between lots.
                    For iLote As Integer = 0 To dtlote.Rows.Count - 1
                        wQtd = dtlote.Rows(iLote).Item("QTD_PEDIDO")
                        strLote = New ClassEstrutura.TB_LOTE
                        With dtlote.Rows(iLote)
                            strLote.sDTA_FABRICACAO = .Item("DTA_FABRICACAO")
                            strLote.sDTA_VENCIMENTO = .Item("DTA_VENCIMENTO")
                            strLote.sNRO_LOTE = .Item("NRO_LOTE")
                            strLote.sNRO_MOVIMENTACAO = .Item("NRO_MOVIMENTACAO")
                            strLote.sDTA_MOVIMENTACAO = .Item("DTA_MOVIMENTACAO")
                        End With

                        If _sInfProd.ToUpper = "S" AndAlso _dtICartao.Rows.Count > 0 Then
                            ' bAtualizaOrcamento goes in as ProdutoCartao's ByRef bSoma. That
                            ' method sets it True only when the product matched no card row and
                            ' went through PreencheProdutoGrid, so the budget update below runs
                            ' only in that case.
                            bProdPreenchido = ProdutoCartao(strLote, sQtdArr, iLinhasF3, True, wQtd, bAtualizaOrcamento)
                        Else
                            ' When ExisteProd finds the product, the row index it reports is
                            ' passed on as iLinhasF3, together with Existe, to
                            ' PreencheProdutoGrid.
                            Existe = ExisteProd(strLote, wQtd, dVlrSubTotalF3, dPreco, sQtdArr, iRowIndex, False)
                            If Existe Then
                                iLinhasF3 = iRowIndex
                            End If
                            bProdPreenchido = PreencheProdutoGrid(wQtd, dPrecoReceitaF3, sQtdArr, dPreco, strLote, dVlrSubTotalF3, iLinhasF3, dPerDescontoF3, Existe)
                            bAtualizaOrcamento = True
                        End If
                        If Not bProdPreenchido Then
                            Exit Sub
                        End If
                    Next
                Else
                    ' Without lots, an empty lot record is used, with the movement fields left at
                    ' their defaults. The card path passes quantity 0, so ProdutoCartao reads
                    ' QtdTextBox itself.
                    strLote = New ClassEstrutura.TB_LOTE
                    strLote.sDTA_FABRICACAO = String.Empty
                    strLote.sDTA_VENCIMENTO = String.Empty
                    strLote.sNRO_LOTE = String.Empty
                    If _sInfProd.ToUpper = "S" AndAlso _dtICartao.Rows.Count > 0 Then
                        bProdPreenchido = ProdutoCartao(strLote, sQtdArr, iLinhasF3, True, 0, bAtualizaOrcamento)
                    Else
                        Existe = ExisteProd(strLote, wQtd, dVlrSubTotalF3, dPreco, sQtdArr, iRowIndex, False)
                        If Existe Then
                            iLinhasF3 = iRowIndex
                        End If
                        bProdPreenchido = PreencheProdutoGrid(wQtd, dPrecoReceitaF3, sQtdArr, dPreco, strLote, dVlrSubTotalF3, iLinhasF3, dPerDescontoF3, Existe)
                        bAtualizaOrcamento = True
                    End If
                End If
                If bProdPreenchido Then
                    ' The seller code is taken only when the grid holds exactly one row; otherwise
                    ' an empty code goes to AtualizaOrcamento.
                    If ProdutoDataGridView.Rows.Count = 1 Then
                        sCodVendedor = _drVendedor("COD_USUARIO_SISTEMA")
                    End If

                    If bAtualizaOrcamento Then
                        FuncoesClass.AtualizaOrcamento(ProdutoDataGridView, _strOrcamento, _strItensOrc, _strItensRec, _oComandoLocal, _strPbmAut, _strOrcPbm, 0, _sComanda, sCodVendedor, True)
                    End If
                    If bTotaliza Then
                        IniciaTelaCheck(False, False)
                    End If

                    ' This block runs only when the quantity box is still enabled. The box stays
                    ' enabled only if F4 is allowed and the cashier's FLG_DIGITA_QUANTIDADE is
                    ' "S"; otherwise it is locked and the F4 button is drawn as off.
                    If QtdTextBox.Enabled Then
                        If _bHabF4 AndAlso _drCaixa("FLG_DIGITA_QUANTIDADE").ToString = "S" Then
                            F4Button.ForeColor = Color.MediumBlue
                            F4Button.FlatStyle = FlatStyle.Popup
                            QtdTextBox.Enabled = True
                        Else
                            F4Button.ForeColor = Color.Black
                            F4Button.FlatStyle = FlatStyle.Standard
                            QtdTextBox.Enabled = False
                        End If
                    End If
                    ProdutoDataGridView.FirstDisplayedScrollingRowIndex = 0
                    ProdutoDataGridView.CurrentCell.Selected = False
                    ' Only ExisteProd and PreencheProdutoGrid on the non-card path receive
                    ' dVlrSubTotalF3. After a card-path add it is still 0, so the label shows
                    ' zero.
                    VlrSubTotalLabel.Text = objAUX.FormatDec(dVlrSubTotalF3, iCasasVlr, True)

                    VerificaGrid(False, False, False)
                    ProdutoTextBox.Text = String.Empty
                Else
                    VlrSubTotalLabel.Text = objAUX.FormatDec(0, iCasasVlr, True)
                End If

            End If
        Catch ex As Exception
            ' Exceptions from ProdutoCartao reach here wrapped with its step trail, and the
            ' Finally block still runs.
            MessageBox.Show(Me, ex.Message, "Erro PreencheProduto", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            clsDrawingControl.ResumeDrawing(ProdutoDataGridView)
            ' The inputs reset to quantity 1 and discount 0, and the product, promotion and
            ' _bVerificou state are cleared, so the next scan starts fresh.
            QtdTextBox.Text = objAUX.FormatDec(1, iCasasQtd, True)
            PerDescTextBox.Text = objAUX.FormatDec("0", 2, True)
            ProdutoTextBox.Focus()
            ProdutoTextBox.SelectAll()
            _drPrdPromo = Nothing
            _drProd = Nothing
            _bVerificou = False
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the item was placed in the grid. iSeq is ByVal, so sequence changes stay
    ''' local. dQtd is ByRef: a zero is replaced by the typed quantity and written back. bSoma is
    ''' reset to False and set True only on the non-card fallback.
    ''' </summary>
    Private Function ProdutoCartao(strLote As ClassEstrutura.TB_LOTE,
                                   sViaApli As String,
                                   iSeq As Integer,
                                   bImprime As Boolean,
                                   ByRef dQtd As Decimal,
                                   ByRef bSoma As Boolean) As Boolean

        Dim oComando As New GenericCommand
        Dim bMedValido As Boolean
        Dim bVerificado As Boolean
        Dim sLinhaDt() As DataRow = Nothing
        Dim dVlr As Decimal = 0
        Dim bQtdCaixaInt As Boolean
        Dim dQtdCaixa As Decimal = 0
        Dim dPerDesconto As Decimal = 0
        Dim dPrecoReceita As Decimal = 0
        Dim dVlrPrd As Decimal = 0
        Dim dTot As Decimal = 0
        Dim oDt As New DataTable
        Dim drAux As DataRow
        Dim drY() As DataRow
        Dim iLin As Integer
        Dim sCodProm As String = String.Empty
        Dim bPromTab As Boolean
        Dim iMaxLista As Integer = 0
        Dim iLinP As Integer
        Dim bNaGrade As Boolean
        Dim sMsg As String = String.Empty
        Dim sValidadeDtn As String = String.Empty
        Dim strMed As New PBM.ClassPBM.Medicamento
        Dim z As Integer

        Try
            bMedValido = False
            bVerificado = False
            sLinhaDt = Nothing
            drAux = Nothing
            bSoma = False
            ' With no product, or an empty card table, nothing happens and False is returned.
            If _drProd IsNot Nothing AndAlso _dtICartao IsNot Nothing AndAlso _dtICartao.Rows.Count > 0 Then
                If dQtd = 0 Then
                    dQtd = objAUX.FormatDec(QtdTextBox.Text, iCasasQtd, True)
                End If
                ' sMsg collects the name of each step reached and is added to the rethrown
                ' exception's message, to show how far the method got.
                sMsg = "Copy dticartao" & vbNewLine
                ' Rows are selected from a copy of _dtICartao, sorted by NRO_LOTE. The edits to
                ' drAux below therefore change the copy's row, not _dtICartao.
                sLinhaDt = _dtICartao.Copy.Select("COD_PRODUTO ='" & _drProd("COD_PRODUTO").ToString & "'", "NRO_LOTE")
                If sLinhaDt IsNot Nothing Then
                    ' Only a non-empty result whose first row has a non-null COD_PRODUTO counts as
                    ' found.
                    bVerificado = sLinhaDt.Length > 0 AndAlso Not sLinhaDt(0).Item("COD_PRODUTO") Is DBNull.Value
                Else
                    bVerificado = False
                End If
                If bVerificado Then
                    sMsg &= "VerificaCartao" & vbNewLine
                    ' Card rows are tried in lot order. The first one VerificaProdCartao accepts
                    ' becomes drAux, and its non-empty lot fields overwrite strLote. Both branches
                    ' below leave the loop, so at most one row is taken. If the last row is
                    ' rejected, bVerificado ends False.
                    For z = 0 To sLinhaDt.Length - 1
                        bVerificado = VerificaProdCartao(False, sLinhaDt(z)("COD_PRODUTO").ToString, dQtd, iLin, False, dVlr, sLinhaDt(z)("NRO_LOTE").ToString, sLinhaDt(z)("DTA_FABRICACAO").ToString, sLinhaDt(z)("DTA_VENCIMENTO").ToString, sLinhaDt(z)("NRO_MOVIMENTACAO").ToString, sLinhaDt(z)("DTA_MOVIMENTACAO").ToString)
                        If bVerificado Then
                            drAux = sLinhaDt(z)
                            If sLinhaDt(z)("NRO_LOTE").ToString <> String.Empty Then
                                strLote.sNRO_LOTE = sLinhaDt(z)("NRO_LOTE").ToString
                            End If
                            If sLinhaDt(z)("DTA_FABRICACAO").ToString <> String.Empty Then
                                strLote.sDTA_FABRICACAO = sLinhaDt(z)("DTA_FABRICACAO").ToString
                            End If
                            If sLinhaDt(z)("DTA_VENCIMENTO").ToString <> String.Empty Then
                                strLote.sDTA_VENCIMENTO = sLinhaDt(z)("DTA_VENCIMENTO").ToString
                            End If
                            If sLinhaDt(z)("NRO_MOVIMENTACAO").ToString <> String.Empty Then
                                strLote.sNRO_MOVIMENTACAO = sLinhaDt(z)("NRO_MOVIMENTACAO").ToString
                            End If
                            If sLinhaDt(z)("DTA_MOVIMENTACAO").ToString <> String.Empty Then
                                strLote.sDTA_MOVIMENTACAO = sLinhaDt(z)("DTA_MOVIMENTACAO").ToString
                            Else
                                Exit For
                            End If
                            Exit For
                        End If
                    Next
                    If bVerificado Then
                        ' iLin and dVlr start at 0 and are read as VerificaProdCartao leaves them.
                        ' When iLin is 0, the values are recomputed only if the quantity changed.
                        ' For example, VLR_ITEM 10 with discounts 1, 0.5 and 0 at dQtd 2 gives
                        ' VLR_LIQUIDO 17 and VLR_REEMBOLSO 2 × dVlr. Either way, iSeq becomes one
                        ' past the grid's row count.
                        If iLin = 0 Then
                            sMsg &= "Copy drprod(0)" & vbNewLine
                            If drAux("QTD_PEDIDO") <> dQtd Then
                                drAux("QTD_PEDIDO") = dQtd
                                drAux("VLR_LIQUIDO") = dQtd * (drAux("VLR_ITEM") - (drAux("VLR_DESC_1") + drAux("VLR_DESC_2") + drAux("VLR_DESC_3")))
                                drAux("VLR_REEMBOLSO") = dQtd * dVlr
                            End If
                            iSeq = ProdutoDataGridView.RowCount + 1
                        Else
                            sMsg &= "Drprod > dqtdAchou " & vbNewLine

                            If drAux IsNot Nothing Then
                                drAux("QTD_PEDIDO") = dQtd
                                drAux("VLR_LIQUIDO") = dQtd * (drAux("VLR_ITEM") - (drAux("VLR_DESC_1") + drAux("VLR_DESC_2") + drAux("VLR_DESC_3")))
                                drAux("VLR_reembolso") = dQtd * dVlr
                                iSeq = ProdutoDataGridView.RowCount + 1
                            Else
                                bVerificado = False
                            End If
                        End If
                    End If
                End If
                If bVerificado Then
                    sMsg &= "VerificaLote " & vbNewLine
                    ' Lot data is copied into drAux only when the lot number is non-blank and both
                    ' dates are set.
                    If strLote.sNRO_LOTE IsNot Nothing AndAlso strLote.sNRO_LOTE.Trim <> String.Empty Then
                        If strLote.sDTA_FABRICACAO IsNot Nothing AndAlso strLote.sDTA_VENCIMENTO IsNot Nothing Then
                            drAux("NRO_LOTE") = strLote.sNRO_LOTE
                            drAux("DTA_FABRICACAO") = strLote.sDTA_FABRICACAO
                            drAux("DTA_VENCIMENTO") = strLote.sDTA_VENCIMENTO
                        End If
                    End If
                    ' If ExisteProd finds the product already in the grid, PreencheProdutoGridF3
                    ' is called with row iLinP and a final True. Otherwise it is called with the
                    ' new sequence iSeq and False.
                    bNaGrade = ExisteProd(strLote, dQtd, dTot, dVlrPrd, sViaApli, iLinP, True)
                    If Not bNaGrade Then
                        bVerificado = PreencheProdutoGridF3(drAux, ProdutoDataGridView, bImprime, iSeq, False, True, False)
                    Else
                        bVerificado = PreencheProdutoGridF3(drAux, ProdutoDataGridView, bImprime, iLinP, False, True, True)
                    End If
                    bMedValido = bVerificado
                    ' A PBM medicine entry is built only when the row was placed and carries a
                    ' positive reimbursement.
                    If bVerificado AndAlso drAux("VLR_REEMBOLSO") > 0 Then

                        sMsg &= "VerificaQtdCaixa " & vbNewLine
                        ' Cells are read from the row updated at iLinP, or from the last grid row
                        ' when the item was appended at iSeq.
                        Dim drAux2 As DataGridViewRow = ProdutoDataGridView.Rows(If(bNaGrade, iLinP, ProdutoDataGridView.Rows.Count - 1))
                        strMed = New PBM.ClassPBM.Medicamento
                        strMed.sCodPrd = drAux2.Cells(2).Value.Trim
                        iLin = -1
                        If _strPbmAut.strItem IsNot Nothing Then
                            ' The entry is looked up with strMed.FindIndex. When an entry exists,
                            ' it replaces strMed, so its earlier requested amount keeps
                            ' accumulating.
                            iLin = _strPbmAut.strItem.FindIndex(AddressOf strMed.FindIndex)
                            If iLin >= 0 Then
                                strMed = _strPbmAut.strItem(iLin)
                            End If
                        End If
                        ' Cell 14 is the divisor here and at the prescribed-quantity fallback.
                        strMed.dVlrPrecoVendaLiq = drAux2.Cells(30).Value / drAux2.Cells(14).Value
                        ClassPBM.VerificaQtdCaixa(strMed.sCodPrd, dQtdCaixa, bQtdCaixaInt)
                        ' The prescribed amount is cell 71 when the box flag is off and cell 71 is
                        ' positive. Otherwise it is dQtdCaixa / cell 14, so 30 with cell 14 = 2
                        ' gives 15.
                        If Not bQtdCaixaInt AndAlso drAux2.Cells(71).Value > 0 Then
                            strMed.strItemPopular.dFqtPrescrita = drAux2.Cells(71).Value
                        Else
                            strMed.strItemPopular.dFqtPrescrita = dQtdCaixa / drAux2.Cells(14).Value
                        End If
                        ' The amount is added to whatever dFqtSolicitada already held for this
                        ' product. When bQtdCaixaInt is True only the new amount is divided by 20.
                        ' For example, a held value of 40, with cell 14 = 2 and dQtdCaixa = 10,
                        ' gives 60, or 41 when bQtdCaixaInt is True.
                        If bQtdCaixaInt Then
                            strMed.strItemPopular.dFqtSolicitada += drAux2.Cells(14).Value * dQtdCaixa / 20
                        Else
                            strMed.strItemPopular.dFqtSolicitada += drAux2.Cells(14).Value * dQtdCaixa
                        End If
                        strMed.strItemPopular.dFqtDevolvida = strMed.strItemPopular.dFqtSolicitada
                        strMed.strItemPopular.dFvlPrecoSubsidiado = drAux.Item("VLR_REEMBOLSO")
                        ' The list is created on first use. A found entry is replaced at iLin, and
                        ' a new one is appended.
                        If _strPbmAut.strItem Is Nothing Then
                            _strPbmAut.strItem = New List(Of ClassPBM.Medicamento)
                        End If
                        If iLin >= 0 Then
                            _strPbmAut.strItem(iLin) = strMed
                        Else
                            _strPbmAut.strItem.Add(strMed)
                        End If

                        sMsg &= "VerificaNSU " & vbNewLine
                        ' IndexOf guards tables without NRO_NSU. Authorization data is taken only
                        ' while sNsu is still empty, so the first card row with an NSU fixes it
                        ' and status becomes "C".
                        If drAux.Table.Columns.IndexOf("NRO_NSU") >= 0 AndAlso drAux("NRO_NSU").ToString <> String.Empty Then
                            If _strPbmAut.sNsu Is Nothing OrElse _strPbmAut.sNsu = String.Empty Then
                                _strPbmAut.sNsu = drAux("NRO_NSU").ToString
                                _strPbmAut.sNroAutorizacao = drAux("NRO_AUTORIZACAO").ToString
                                _strPbmAut.sStatus = "C"
                                If Not drAux("DTA_TRANSACAO") Is DBNull.Value Then
                                    _strPbmAut.sDtMov = _oData.DToST(drAux("DTA_TRANSACAO"), False)
                                Else
                                    _strPbmAut.sDtMov = String.Empty
                                End If
                                _strPbmAut.sDscOperadora = drAux("DSC_OPERADORA").ToString
                            End If
                        End If
                        ' The PBM total grows by this row's reimbursement on every successful
                        ' call.
                        _strPbmAut.dVlrPbm += drAux("VLR_REEMBOLSO")
                    End If
                Else
                    ' For an unmatched product, _bVerificou suppresses the messages. "S" only
                    ' informs and continues. "N" with a controlled product refuses and returns
                    ' False.
                    If Not _bVerificou Then
                        If _sProdutoPertenceOrcamento = "S" Then
                            MessageBox.Show(Me, "Produto " & _drProd("DSC_PRODUTO").ToString & ", não Pertence ao Orçamento !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            If _sProdutoPertenceOrcamento.ToUpper = "N" Then
                                If _drProd("FLAG_CONTROLE").ToString.ToUpper = "S" Then
                                    MessageBox.Show(Me, "Produto " & _drProd("DSC_PRODUTO").ToString & ", Controlado não Pertence ao Orçamento !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    ProdutoTextBox.Select()
                                    ProdutoTextBox.SelectAll()
                                    bMedValido = False
                                    Exit Function
                                End If
                            End If
                        End If
                    End If
                    ' bSoma tells PreencheProduto to update the budget, since this path bypasses
                    ' the card row.
                    VerificaSeqFis(iSeq)
                    bSoma = True
                    ' The promotion code comes from the first card row for the product, searched
                    ' in the live table. _drPrdPromo is set only when the promotion exists;
                    ' FLAG_TABELA "L" selects the table form.
                    drY = _dtICartao.Select("COD_PRODUTO = '" & _drProd("COD_PRODUTO") & "'")
                    If drY.Count > 0 Then
                        sCodProm = drY(0)("COD_PROMOCAO").ToString.Trim
                    End If
                    If sCodProm <> String.Empty Then
                        Dim drpromo As DataRow = FuncoesClass.PesquisaPromocao(sCodProm, _oComandoLocal)
                        If drpromo IsNot Nothing Then
                            bPromTab = (drpromo("FLAG_TABELA").ToString.ToUpper = "L")
                            _drPrdPromo = FuncoesClass.PromocaoProduto(_oComandoLocal, _drProd, sCodProm, bPromTab, Me, iMaxLista, String.Empty)
                        End If
                    End If
                    ' The fallback fill uses zeroed local price, prescription and discount values,
                    ' and its result is returned.
                    bMedValido = PreencheProdutoGrid(dQtd, dPrecoReceita, sViaApli, dVlrPrd, strLote, dTot, iSeq, dPerDesconto, False)
                End If
            End If
        Catch ex As Exception
            ' Errors are rethrown with the step trail so PreencheProduto's handler can show them.
            Throw New Exception("ProdutoCartao" & vbNewLine & sMsg & vbNewLine & ex.Message)
        End Try
        Return bMedValido
    End Function

End Class
