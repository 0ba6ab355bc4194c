' Maintains the product grid of the sales/quote screen. VerificaGrid adds up the grid rows into
' the totals labels and, when called with bF12, blocks finalisation on invalid states.
' VerificaPromoQtd groups quantity-promotion rows by product, looks up their promotion tiers, and
' then either writes per-unit promotion discounts into the grid or subtracts the total promotion
' from LiquidoLabel. VoltaDescTot undoes a calculated exchange, runs every row through
' FuncoesClass.DescontoVda, recomputes the totals with VerificaGrid and applies the exchange
' again. The methods share the form fields _bTroca, _bCalcTroca, _strRetornoDesc and
' _strOrcamento.dVLR_TROCA. VerificaPromoQtd reads _bTroca, which VerificaGrid sets, and when
' bAtuGrid is False it subtracts from the number already in LiquidoLabel, so VerificaGrid should
' run before it.
Imports Conexao
Imports Almevik
Imports Almevik.ProProdutos
Imports TorneRia

Partial Public Class FormAtendimento
    Inherits System.Windows.Forms.Form

#Region "Verifica Grid"
    ''' <summary>
    ''' Walks every grid row once and builds the totals in locals, returning True unless a check
    ''' fails or an exception is caught. The labels are written only after the loop and the bF12
    ''' checks pass, so an early False leaves them as they were. bPermiteDesc is ByRef and is only
    ''' ever raised inside the loop; with bF12 the customer settings can then force it either way.
    ''' </summary>
    Private Function VerificaGrid(Optional ByVal bF12 As Boolean = False, Optional ByRef bPermiteDesc As Boolean = False, Optional ByVal bTroca As Boolean = False) As Boolean

        Dim dQtd          As Decimal = 0
        Dim dVlrTotal     As Decimal = 0
        ' Holds the sum of the row percentages, not their average: rows at 10% and 5% show 15,00
        ' in TotalPerDescLabel.
        Dim dPerDesc      As Decimal = 0
        Dim dVlrDesc      As Decimal = 0
        Dim dVlrLiq       As Decimal = 0
        Dim Intcont       As Integer
        Dim iRow          As Integer
        ' Once set, this stays True for every later row in the loop, which also turns off the
        ' controlled-product check for those rows.
        Dim bEncontrou    As Boolean = False
        Dim bNaoTroca     As Boolean = False
        Dim bProdutoSim   As Boolean = False

        ' Each failing branch sets False and leaves early, so True survives only a full pass.
        VerificaGrid = True

        Try

            Intcont = 0
            ' Reset on every call and set again only when a counted row has a negative quantity,
            ' so the flag always reflects the current grid.
            _bTroca = False

            If ProdutoDataGridView.Rows.Count > 0 Then

                ' An empty product cell in the first row returns False at once, with no message
                ' and no label update.
                If IsNothing(ProdutoDataGridView.Rows(0).Cells(CInt(Almevik.ProProdutos.TabOrcamento.Produto)).Value) Then
                    Return False
                End If

                If bF12 Then
                    If Not IsNothing(_dtF3) Then
                        If _dtF3.Rows.Count > 0 Then
                            ' The PBM comparison runs only when a PBM code and an authorisation
                            ' number are both present and _dtF3 holds rows. A change found there
                            ' forces the PBM transaction to be redone.
                            If Not String.IsNullOrEmpty(_strOrcamento.sCOD_PBM) Then
                                If Not String.IsNullOrEmpty(_strOrcamento.sNRO_AUTORIZACAO) Then
                                    If (New PBM.ClassPBM).AlterouDadosVenda(_strOrcamento.sCOD_PBM, _dtF3, ProdutoDataGridView) Then
                                        MessageBox.Show("Dados do Orçamento/Venda Alterados !" & vbCr & "Refaça a Transação do PBM", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        Return False
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                For i As Integer = 0 To ProdutoDataGridView.Rows.Count - 1

                    With ProdutoDataGridView.Rows(i)

                        ' bProdutoSim records that at least one row outside kit types "T" and "C"
                        ' has a positive quantity. It is used later to keep a zero net total at
                        ' 0.01.
                        If .Cells(CInt(Almevik.ProProdutos.TabOrcamento.Kit)).Value <> "T" AndAlso
                           .Cells(CInt(Almevik.ProProdutos.TabOrcamento.Kit)).Value <> "C" AndAlso
                           .Cells(CInt(Almevik.ProProdutos.TabOrcamento.Qtd)).Value > 0 Then
                            If Not bProdutoSim Then
                                bProdutoSim = True
                            End If
                        End If

                        ' In exchange mode only rows with an empty barcode are counted as items.
                        ' Rows that have a barcode fall into the Else branch below.
                        If bTroca Then
                            If Not .Cells(CInt(Almevik.ProProdutos.TabOrcamento.CodigoBarra)).Value.ToString.Trim = String.Empty Then
                                bNaoTroca = False
                            Else
                                bNaoTroca = True
                            End If
                        Else
                            bNaoTroca = True
                        End If

                        ' A counted row needs a non-empty, numeric quantity. Its VlrTotal and
                        ' VlrLquido always go into the totals, even when the quantity is zero or
                        ' negative.
                        If .Cells(CInt(Almevik.ProProdutos.TabOrcamento.Qtd)).Value.ToString.Trim <> String.Empty _
                                AndAlso Auxiliares.Publicas.objAUX.TestNumero(.Cells(CInt(Almevik.ProProdutos.TabOrcamento.Qtd)).Value) _
                                AndAlso bNaoTroca <> False Then

                            dVlrTotal = dVlrTotal + .Cells(CInt(Almevik.ProProdutos.TabOrcamento.VlrTotal)).Value
                            dVlrLiq = dVlrLiq + .Cells(CInt(Almevik.ProProdutos.TabOrcamento.VlrLquido)).Value

                            If .Cells(CInt(Almevik.ProProdutos.TabOrcamento.Qtd)).Value > 0 Then

                                ' The item count adds the quantity after FormatDec gives it zero
                                ' decimals, while dQtd keeps the exact quantity.
                                Intcont = Intcont + Convert.ToInt32(Auxiliares.Publicas.objAUX.FormatDec(CStr(.Cells(CInt(Almevik.ProProdutos.TabOrcamento.Qtd)).Value), 0, True))
                                dQtd = dQtd + .Cells(CInt(Almevik.ProProdutos.TabOrcamento.Qtd)).Value

                                If .Cells(CInt(Almevik.ProProdutos.TabOrcamento.PerDescT)).Value.ToString() <> String.Empty Then
                                    dPerDesc = dPerDesc + .Cells(CInt(Almevik.ProProdutos.TabOrcamento.PerDescT)).Value
                                End If

                                If .Cells(CInt(Almevik.ProProdutos.TabOrcamento.VlrDesc)).Value.ToString() <> String.Empty Then
                                    dVlrDesc = dVlrDesc + .Cells(CInt(Almevik.ProProdutos.TabOrcamento.VlrDesc)).Value
                                End If

                                ' One row whose product and group both allow discount is enough to
                                ' set bPermiteDesc for the whole sale.
                                If Not bPermiteDesc AndAlso .Cells(CInt(TabOrcamento.PermiteDesc)).Value <> "N" AndAlso .Cells(CInt(TabOrcamento.PermiteDescGrupo)).Value <> "N" Then
                                    bPermiteDesc = True
                                End If

                            Else

                                ' A negative quantity marks the sale as an exchange. With a single
                                ' row under F12 there is nothing to exchange against, so
                                ' finalisation stops.
                                If .Cells(CInt(Almevik.ProProdutos.TabOrcamento.Qtd)).Value < 0 Then

                                    _bTroca = True

                                    If ProdutoDataGridView.RowCount = 1 AndAlso bF12 Then
                                        MessageBox.Show(Me, "Para Finalizar a Troca, Selecione os Produtos a" & vbCrLf & "Serem Trocados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        VerificaGrid = False
                                        Exit Function
                                    End If

                                Else

                                    ' A zero-quantity row is treated as an unselected item.
                                    bEncontrou = True

                                End If

                            End If

                        Else

                            ' Rows left out above always lower the totals by the size of their
                            ' VlrTotal: 10 becomes -10, and -10 is added as -10. VlrLquido follows
                            ' the sign of VlrTotal, not its own sign.
                            bEncontrou = True
                            If .Cells(CInt(Almevik.ProProdutos.TabOrcamento.VlrTotal)).Value > 0 Then
                                dVlrTotal = dVlrTotal - .Cells(CInt(Almevik.ProProdutos.TabOrcamento.VlrTotal)).Value
                                dVlrLiq = dVlrLiq - .Cells(CInt(Almevik.ProProdutos.TabOrcamento.VlrLquido)).Value
                            Else
                                dVlrTotal = dVlrTotal + .Cells(CInt(Almevik.ProProdutos.TabOrcamento.VlrTotal)).Value
                                dVlrLiq = dVlrLiq + .Cells(CInt(Almevik.ProProdutos.TabOrcamento.VlrLquido)).Value
                            End If

                        End If

                        If bEncontrou Then
                            ' With a single row under F12, an unselected or excluded row means
                            ' there is nothing to finalise.
                            If ProdutoDataGridView.RowCount = 1 AndAlso bF12 Then
                                MessageBox.Show(Me, "Selecione os Produtos Antes de Finalizar o Orçamento .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                VerificaGrid = False
                                Exit Function
                            End If
                        End If

                        If bF12 Then
                            If Not bEncontrou Then
                                ' A controlled product needs a prescription code unless the seller
                                ' row allows controlled items without one.
                                If .Cells(CInt(Almevik.ProProdutos.TabOrcamento.Controlado)).Value = "S" Then
                                    If _drVendedor("FLG_CONTROLADOS_SEM_RECEITA").ToString.Trim <> "S" Then
                                        If Convert.ToString(.Cells(CInt(Almevik.ProProdutos.TabOrcamento.CodReceita)).Value).Trim = String.Empty Then
                                            MessageBox.Show(Me, "Produto " & .Cells(CInt(Almevik.ProProdutos.TabOrcamento.Descricao)).Value & " CONTROLADO, " & vbCrLf & "Sem Identificação de Cliente e/ou Receita !" & vbCrLf & "Verifique e Adicione o Produto a Receita (Clique em F5).", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                            VerificaGrid = False
                                            ' On a missing prescription the quote screen is closed
                                            ' and the F10 handler runs before the function leaves.
                                            Me.EncerraTelaOrcamento(False, True)
                                            Me.F10Button_Click(Me.F10Button, New System.EventArgs())
                                            Exit Function
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    End With
                Next

                If bF12 Then

                    ' A customer row with COD_LIMITADOR_DESCONTO "N" always removes discount
                    ' permission. _bSobrepoeDescCli is looked at only when that limit does not
                    ' apply.
                    If Not publica.oCliDataRow Is Nothing AndAlso publica.oCliDataRow("COD_LIMITADOR_DESCONTO").ToString.ToUpper.Trim = "N" Then
                        bPermiteDesc = False
                    Else
                        If _bSobrepoeDescCli Then
                            bPermiteDesc = True
                        End If
                    End If

                    ' No positive quantity at all blocks F12. The message depends on whether
                    ' exchange rows or unselected rows caused it, and focus goes back to product
                    ' entry.
                    If dQtd <= 0 Then
                        If _bTroca Then
                            MessageBox.Show(Me, "Para Finalizar a Troca, Selecione os Produtos a" & vbCrLf & "Serem Trocados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ElseIf bEncontrou Then
                            MessageBox.Show(Me, "Selecione os Produtos Antes de Finalizar o Orçamento .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        VerificaGrid = False
                        ProdutoTextBox.Select()
                        Exit Function
                    End If

                    ' A pending exchange value that has not yet been calculated is applied here
                    ' instead of the net-value check, so an exchange may finish with a net total
                    ' of zero or less.
                    If _bTroca AndAlso Not _bCalcTroca AndAlso _strOrcamento.dVLR_TROCA <> 0 Then
                        Troca(_strOrcamento.dVLR_TROCA)
                        VerificaGrid = True
                    Else
                        If dVlrLiq <= 0 Then
                            MessageBox.Show(Me, "Valor Total Inválido!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            VerificaGrid = False
                            ProdutoTextBox.Select()
                            Exit Function
                        End If

                    End If

                End If

                ItensLabel.Text = CStr(Intcont)

                ' The discount labels are filled only when some discount exists; otherwise they
                ' are cleared rather than showing zero.
                If dPerDesc > 0 OrElse dVlrDesc > 0 Then
                    TotalPerDescLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(CStr(dPerDesc), 2, True)
                    TotalVlrDescLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(CStr(dVlrDesc), ProPublicas.iCasasVlr, True)
                Else
                    TotalPerDescLabel.Text = String.Empty
                    TotalVlrDescLabel.Text = String.Empty
                End If

                ' A sale with a real item but a net total of exactly zero shows 0.01. Under F12
                ' this is reached only through the exchange path, because zero or less has already
                ' returned False.
                If dVlrLiq = 0 AndAlso bProdutoSim Then
                    dVlrLiq = 0.01
                End If

                TotalQtdLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(CStr(dQtd), ProPublicas.iCasasQtd, True)
                TotalVlrLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(CStr(dVlrTotal), 2, True)
                TotalFinalLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(CStr(dVlrLiq), 2, True)
                LiquidoLabel.Text = TotalFinalLabel.Text

                ' Needs a current row. Without one the exception goes to the Catch below and the
                ' function returns False after the total labels are already written.
                iRow = ProdutoDataGridView.CurrentRow.Index
                PercPromoLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(CStr(ProdutoDataGridView.Rows(iRow).Cells(CInt(Almevik.ProProdutos.TabOrcamento.PercPromo)).Value), 2, True)
                VlrSubTotalLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(CStr(ProdutoDataGridView.Rows(iRow).Cells(CInt(Almevik.ProProdutos.TabOrcamento.VlrLquido)).Value), 2, True)

                LiquidoLabel.Text = TotalFinalLabel.Text

            End If

        Catch ex As Exception
            ' Any failure while reading cells, including a non-numeric value in a late-bound
            ' comparison, is reported here and turns the result into False.
            MessageBox.Show(Me, ex.Message, "Erro VerificaGrid", MessageBoxButtons.OK, MessageBoxIcon.Error)
            VerificaGrid = False
        End Try

    End Function
#End Region

#Region "Verifica Promocao Por Quantidade"
    ''' <summary>
    ''' Quantity promotions run only for normal sales, never while an exchange value or exchange row
    ''' exists. The first pass merges qualifying grid rows into one row of dtAtualizar per product
    ''' and promotion. The second pass prices the discounted units and either writes them into the
    ''' grid (bAtuGrid) or lowers LiquidoLabel.
    ''' </summary>
    Private Sub VerificaPromoQtd(ByVal bAtuGrid As Boolean)

        Dim sSQL          As String = New String(String.Empty)
        Dim sCodGrupo     As String = New String(String.Empty)
        Dim dtOriginal    As New DataTable
        Dim dtAtualizar   As New DataTable
        Dim iQtd          As Integer
        Dim dDescval      As Decimal = 0
        Dim dVlrTotProm   As Decimal = 0
        Dim bAchou        As Boolean = False

        Try

            If _strOrcamento.dVLR_TROCA = 0 Then
                If Not _bTroca Then

                    ' Columns added by name only are String columns, so every value stored here is
                    ' read back through CDec, Convert.ToDecimal or late-bound arithmetic.
                    With dtAtualizar
                        .Columns.Add("COD_PRODUTO")
                        .Columns.Add("COD_PROMOCAO")
                        .Columns.Add("QTD_COMPRE")
                        .Columns.Add("QTD_PAGUE")
                        .Columns.Add("NRO_DESCONTO")
                        .Columns.Add("QTD_PEDIDO")
                        .Columns.Add("VALOR_VENDA")
                        .Columns.Add("VALOR_TOTAL")
                    End With

                    ' The wait popup is closed inside the second pass and again in Finally, so it
                    ' goes away on every exit path.
                    _oMsg = New Auxiliares.FrmShowAlert
                    _oMsg.lblMSG.Text = "Verificando Itens Promoção Por Quantidade, Aguarde"
                    _oMsg.Show(Me)
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()

                    For i As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                        With ProdutoDataGridView.Rows(i)

                            ' Only "Q" rows with a positive numeric quantity and no promotion
                            ' value yet are collected. Rows already priced by an earlier run are
                            ' skipped here but are still found by the redistribution loop below.
                            If Trim(CStr(.Cells(CInt(Almevik.ProProdutos.TabOrcamento.Promocao)).Value)) = "Q" _
                                    AndAlso IsNumeric(.Cells(CInt(Almevik.ProProdutos.TabOrcamento.Qtd)).Value) _
                                    AndAlso .Cells(CInt(Almevik.ProProdutos.TabOrcamento.Qtd)).Value > 0 _
                                    AndAlso .Cells(CInt(Almevik.ProProdutos.TabOrcamento.VlrPromo)).Value = 0 Then

                                sCodGrupo = Trim(CStr(.Cells(CInt(Almevik.ProProdutos.TabOrcamento.GrupoProduto)).Value))

                                If sCodGrupo <> String.Empty Then

                                    ' The promotion tiers come from the product's group, filtered
                                    ' by store and product code through the command parameters.
                                    _oComandoLocal.CommandText = ComandoClass.SelectPrdPromocao(sCodGrupo, String.Empty)
                                    _oComandoLocal.Parameters.Clear()

                                    _oComandoLocal.Parameters.AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                                    _oComandoLocal.Parameters.AddWithValue("@CODPRODUTO", Trim(CStr(.Cells(CInt(Almevik.ProProdutos.TabOrcamento.Produto)).Value)))
                                    dtOriginal = New DataTable

                                    If _oAdo.GenericReadSql(dtOriginal, _oComandoLocal, "TB_PROMO_PRODUTO", Nothing, True) Then

                                        If dtOriginal.Rows.Count > 0 Then

                                            ' Under Valor or Misto discount types, a row that
                                            ' already carries any promotion or value discount does
                                            ' not also get the quantity promotion.
                                            If (_EnumTipoDesconto = Desconto.TipoDesconto.Valor OrElse _EnumTipoDesconto = Desconto.TipoDesconto.Misto) AndAlso
                                                (.Cells(CInt(TabOrcamento.DescProm)).Value > 0 OrElse .Cells(CInt(TabOrcamento.DescVal)).Value > 0 OrElse .Cells(CInt(TabOrcamento.PercPromo)).Value > 0) Then
                                                Continue For
                                            End If

                                            bAchou = False

                                            ' A product repeated in several grid rows is merged by
                                            ' adding its quantity and total into the entry
                                            ' matching the first tier returned.
                                            If dtAtualizar.Rows.Count > 0 Then

                                                For Each nRow As DataRow In dtAtualizar.Rows
                                                    If nRow("COD_PRODUTO") = dtOriginal.Rows(0)("COD_PRODUTO") AndAlso nRow("COD_PROMOCAO") = dtOriginal.Rows(0)("COD_PROMOCAO") Then
                                                        nRow("QTD_PEDIDO") = Convert.ToDecimal(ProdutoDataGridView.Rows(i).Cells(TabOrcamento.Qtd).Value) + Convert.ToDecimal(nRow("QTD_PEDIDO"))
                                                        nRow("VALOR_TOTAL") = Convert.ToDecimal(ProdutoDataGridView.Rows(i).Cells(TabOrcamento.VlrTotal).Value) + Convert.ToDecimal(nRow("VALOR_TOTAL"))
                                                        bAchou = True
                                                    End If
                                                Next
                                            End If

                                            If Not bAchou Then

                                                If dtOriginal.Rows.Count = 1 Then
                                                    With dtOriginal.Rows(0)
                                                        dtAtualizar.Rows.Add(.Item("COD_PRODUTO"), .Item("COD_PROMOCAO"), .Item("QTD_COMPRE"), .Item("QTD_PAGUE"), .Item("NRO_DESCONTO"), ProdutoDataGridView.Rows(i).Cells(TabOrcamento.Qtd).Value, ProdutoDataGridView.Rows(i).Cells(TabOrcamento.Venda).Value, ProdutoDataGridView.Rows(i).Cells(TabOrcamento.VlrTotal).Value)
                                                    End With
                                                Else
                                                    ' With several tiers the choice uses the product's
                                                    ' quantity over the whole grid. The first tier, in
                                                    ' the order the query returns them, whose purchase
                                                    ' quantity fits is taken, and a quantity below every
                                                    ' tier adds nothing.
                                                    iQtd = 0

                                                    For iGrid As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                                                        If ProdutoDataGridView.Rows(i).Cells(TabOrcamento.Produto).Value = ProdutoDataGridView.Rows(iGrid).Cells(TabOrcamento.Produto).Value Then
                                                            iQtd = iQtd + ProdutoDataGridView.Rows(iGrid).Cells(TabOrcamento.Qtd).Value
                                                        End If
                                                    Next

                                                    For c As Integer = 0 To dtOriginal.Rows.Count - 1
                                                        If dtOriginal.Rows(c)("QTD_COMPRE") <= iQtd Then
                                                            With dtOriginal.Rows(c)
                                                                dtAtualizar.Rows.Add(.Item("COD_PRODUTO"), .Item("COD_PROMOCAO"), .Item("QTD_COMPRE"), .Item("QTD_PAGUE"), .Item("NRO_DESCONTO"), ProdutoDataGridView.Rows(i).Cells(TabOrcamento.Qtd).Value, ProdutoDataGridView.Rows(i).Cells(TabOrcamento.Venda).Value, ProdutoDataGridView.Rows(i).Cells(TabOrcamento.VlrTotal).Value)
                                                            End With
                                                            Exit For
                                                        End If
                                                    Next

                                                End If

                                            End If

                                        End If

                                    End If

                                End If

                                sCodGrupo = String.Empty

                            End If

                        End With
                    Next

                    If dtAtualizar.Rows.Count > 0 Then

                        For Each oRow As DataRow In dtAtualizar.Rows

                            ' Only entries whose merged quantity reaches the "buy" quantity get a
                            ' discount.
                            If CDec(oRow("QTD_COMPRE")) <= CDec(oRow("QTD_PEDIDO")) Then

                                ' Finds the units covered by whole promotion blocks. For example,
                                ' ordered 7 with blocks of 3 gives 7/3 = 2.33, shown as 2, so iQtd
                                ' becomes 6.
                                iQtd = Auxiliares.Publicas.objAUX.FormatDec(CStr(oRow("QTD_PEDIDO") / oRow("QTD_COMPRE")), 0, True)
                                iQtd = iQtd * oRow("QTD_COMPRE")

                                _strRetornoDesc = Nothing
                                ' The discount routine fills _strRetornoDesc from the promotion
                                ' percentage and the unit sale price. dVlDesc3 is then used as a
                                ' per-unit amount.
                                Desconto.Rtdsc002(0, 0, oRow("NRO_DESCONTO"), 0, 0, oRow("VALOR_VENDA"), _EnumTipoDesconto, oRow("QTD_PEDIDO"), 0, _strRetornoDesc)
                                dDescval = _strRetornoDesc.dVlDesc3

                                ' Adds up the promotion value across all products, and it is used
                                ' only when the grid is not being updated.
                                dVlrTotProm = dVlrTotProm + (iQtd * dDescval)
                                Auxiliares.Auxiliar.FechaShow(_oMsg)

                                If bAtuGrid Then

                                    Dim dVlrDescLinha As Decimal = 0

                                    ' Spreads the iQtd discounted units over this product's rows
                                    ' in grid order. With iQtd 6, a unit discount of 1.50 and rows
                                    ' of 4 and 5 units, the first row gets 1.50 per unit and the
                                    ' second 1.50×2/5 = 0.60 per unit, 3.00 in total.
                                    For iGrid As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                                        If ProdutoDataGridView.Rows(iGrid).Cells(TabOrcamento.Produto).Value = oRow("COD_PRODUTO") _
                                                AndAlso ProdutoDataGridView.Rows(iGrid).Cells(TabOrcamento.Promocao).Value = "Q" _
                                                AndAlso IsNumeric(ProdutoDataGridView.Rows(iGrid).Cells(TabOrcamento.Qtd).Value) _
                                                AndAlso ProdutoDataGridView.Rows(iGrid).Cells(TabOrcamento.Qtd).Value > 0 Then

                                            ' Takes back a promotion applied on an earlier call
                                            ' before applying the new one, so running this again
                                            ' does not stack discounts.
                                            If ProdutoDataGridView.Rows(iGrid).Cells(TabOrcamento.VlrPromo).Value > 0 Then
                                                dVlrDescLinha = ProdutoDataGridView.Rows(iGrid).Cells(TabOrcamento.VlrPromo).Value * ProdutoDataGridView.Rows(iGrid).Cells(TabOrcamento.Qtd).Value
                                                ProdutoDataGridView.Rows(iGrid).Cells(TabOrcamento.VlrDesc).Value -= dVlrDescLinha
                                                ProdutoDataGridView.Rows(iGrid).Cells(TabOrcamento.VlrLquido).Value += dVlrDescLinha
                                            End If

                                            If ProdutoDataGridView.Rows(iGrid).Cells(TabOrcamento.Qtd).Value < iQtd Then
                                                ProdutoDataGridView.Rows(iGrid).Cells(TabOrcamento.VlrPromo).Value = dDescval
                                                iQtd = iQtd - ProdutoDataGridView.Rows(iGrid).Cells(TabOrcamento.Qtd).Value
                                            Else
                                                ProdutoDataGridView.Rows(iGrid).Cells(TabOrcamento.VlrPromo).Value = dDescval * iQtd / ProdutoDataGridView.Rows(iGrid).Cells(TabOrcamento.Qtd).Value
                                                iQtd = 0
                                            End If

                                            ' The row shows the promotion percentage even when
                                            ' only part of its units are discounted.
                                            ProdutoDataGridView.Rows(iGrid).Cells(TabOrcamento.PercPromo).Value = oRow("NRO_DESCONTO")

                                            ' An empty discount cell is set to zero first so the
                                            ' += below works on a number.
                                            If ProdutoDataGridView.Rows(iGrid).Cells(TabOrcamento.VlrDesc).Value.ToString = String.Empty Then
                                                ProdutoDataGridView.Rows(iGrid).Cells(TabOrcamento.VlrDesc).Value = 0
                                            End If

                                            ProdutoDataGridView.Rows(iGrid).Cells(TabOrcamento.VlrDesc).Value += (ProdutoDataGridView.Rows(iGrid).Cells(TabOrcamento.VlrPromo).Value * ProdutoDataGridView.Rows(iGrid).Cells(TabOrcamento.Qtd).Value)
                                            ' Only the promotion part comes off the row's net
                                            ' value.
                                            ProdutoDataGridView.Rows(iGrid).Cells(TabOrcamento.VlrLquido).Value -= (ProdutoDataGridView.Rows(iGrid).Cells(TabOrcamento.VlrPromo).Value * ProdutoDataGridView.Rows(iGrid).Cells(TabOrcamento.Qtd).Value)

                                            ' Leaves once all discounted units are placed; later
                                            ' rows of the product keep whatever the undo step
                                            ' left.
                                            If iQtd = 0 Then Exit For

                                        End If

                                    Next

                                End If

                                ' Reset before the next product entry so values from one product
                                ' never carry into the next.
                                iQtd = 0
                                dDescval = 0

                            End If

                        Next

                        ' Without bAtuGrid the grid is untouched and only the net label is
                        ' lowered, with a floor of 0,01 written with a comma decimal separator.
                        ' With bAtuGrid the labels are not changed here.
                        If dVlrTotProm > 0 AndAlso Not bAtuGrid Then
                            LiquidoLabel.Text = CDbl(LiquidoLabel.Text) - dVlrTotProm
                            If CDbl(LiquidoLabel.Text) <= 0 Then
                                LiquidoLabel.Text = "0,01"
                            End If
                            LiquidoLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(LiquidoLabel.Text, 2, True)
                        End If

                    End If

                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaPromoQtd", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try

    End Sub
#End Region

#Region "Volta Desconto Total"
    ''' <summary>
    ''' Applies the total discount percentage again to each row. Unlike the other two routines, it
    ''' rethrows errors with a prefixed message, so callers must catch them.
    ''' </summary>
    Private Sub VoltaDescTot()

        Try
            ' An empty field is treated as zero so the CDec conversion below does not fail.
            If PerDescTotTextBox.Text = String.Empty Then PerDescTotTextBox.Text = "0,00"
            PerDescTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(PerDescTotTextBox.Text, 2, True)
            Dim dDesconto As Decimal = CDec(PerDescTotTextBox.Text)

            ' A calculated exchange is undone first so the rows are recalculated without it and
            ' the exchange can be applied again at the end.
            If _strOrcamento.dVLR_TROCA <> 0 Then
                If _bCalcTroca Then
                    DesfazTroca(False)
                End If
            End If

            ' With zero total discount the rows and totals are left alone and only the exchange
            ' step below runs.
            If dDesconto > 0 Then

                For i As Integer = 0 To ProdutoDataGridView.Rows.Count - 1

                    ' New locals on each pass, so no value from one row reaches the next row's
                    ' discount call.
                    Dim dPercAux As Decimal = 0
                    Dim bDiferen As Boolean = False

                    FuncoesClass.DescontoVda(dPercAux, bDiferen, ProdutoDataGridView.Rows(i), _strRetornoDesc, False, True, publica.oCliDataRow, 0, 0, 0, False, 0, 0)

                Next

                ' The per-item discount field is cleared once the total discount has been spread
                ' over the rows.
                PerDescTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec("0", 2, True)
                ' Called with its defaults (no F12 checks, no exchange filter), so it only
                ' recomputes the labels from the changed rows.
                VerificaGrid()

            End If

            ' Applies the exchange value again on top of the recalculated rows whenever one
            ' exists.
            If _strOrcamento.dVLR_TROCA <> 0 Then
                Troca(_strOrcamento.dVLR_TROCA)
            End If

        Catch ex As Exception
            Throw New Exception("Erro VoltaDescTot" & vbCrLf & ex.Message)
        End Try

    End Sub
#End Region

End Class
