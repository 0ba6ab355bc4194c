' Applies buy-N quantity promotions to the items in the checkout grid, and checks grid items
' against the rows loaded in _dtICartao, as part of FormCheckOut. VerificaPromoQtd reads each
' promotion-flagged grid line and looks up its promotion through _oComandoLocal and _oAdo. It
' groups quantities per product and promotion in a working DataTable, prices the discount through
' Rtdsc002, writes the per-unit discount back into the grid, and then adjusts the net, discount
' and final totals on screen. VerificaProdCartao compares grid quantities with the quantities in
' _dtICartao, either for the whole sale or for one product being added, optionally matching lot,
' dates and movement. Both methods share form state: grid columns (by index or by name), the total
' labels and the alert window _oMsg.
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Almevik.ProPublicas
Imports Almevik.Desconto
Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Computes the quantity-promotion discount for lines marked "Q" and spreads it over those
    ''' lines. Any failure is rethrown with the method name prefixed, and the Finally block closes
    ''' the alert on every path.
    ''' </summary>
    Private Sub VerificaPromoQtd()
        Dim sVLR_TOTAL, sCOD_PROMOCAO As String
        Dim dtDesc As New DataTable
        Dim dtQtd As New DataTable
        Dim iCompre, iQtdPedido As Integer
        Dim dVlrDesc, dVlrDescSemRest, dVlrAReduzir As Decimal
        Dim bRec As Boolean
        Try

            ' No quantity promotion is applied when the budget carries an exchange value, so the
            ' method returns before touching the grid or the totals.
            If _strOrcamento.dVLR_TROCA <> 0 Then
                Exit Sub
            End If

            ' Working table with one row per product and promotion pair. Its columns are untyped,
            ' so values are converted with Convert.ToDecimal when they are summed or compared.
            With dtQtd
                .Columns.Add("COD_PRODUTO")
                .Columns.Add("COD_PROMOCAO")
                .Columns.Add("QTD_COMPRE")
                .Columns.Add("QTD_PAGUE")
                .Columns.Add("NRO_DESCONTO")
                .Columns.Add("QTD_PEDIDO")
                .Columns.Add("VALOR_VENDA")
                .Columns.Add("VALOR_TOTAL")
            End With

            ' The alert is shown modeless over the form and refreshed so its text paints before
            ' the loop below keeps the UI thread busy.
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Verificando Itens Promoção Por Quantidade, Aguarde"
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            For i As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                With ProdutoDataGridView.Rows(i)
                    ' Only lines whose column 18 is "Q" and whose column 14 quantity is a positive
                    ' number take part. Column 17 gives the promotion code and column 2 the
                    ' product code, while column 12 feeds VALOR_VENDA and column 15 feeds
                    ' VALOR_TOTAL.
                    If Trim(.Cells(18).Value) = "Q" AndAlso IsNumeric(.Cells(14).Value) AndAlso .Cells(14).Value > 0 Then
                        sCOD_PROMOCAO = Trim(.Cells(17).Value)
                        If sCOD_PROMOCAO <> String.Empty Then
                            ' Parameters are cleared before being added because the same command
                            ' object is reused for every grid line.
                            _oComandoLocal.CommandText = ComandoClass.SelectPrdPromocao(sCOD_PROMOCAO, String.Empty)
                            _oComandoLocal.Parameters.Clear()
                            _oComandoLocal.Parameters.AddWithValue("@CODLOJA", sCodLoja)
                            _oComandoLocal.Parameters.AddWithValue("@CODPRODUTO", Trim(.Cells(2).Value))
                            dtDesc = New DataTable
                            If _oAdo.GenericReadSql(dtDesc, _oComandoLocal, "TB_PROMO_PRODUTO", Nothing, True) AndAlso dtDesc.Rows.Count > 0 Then
                                ' When the promotion row is flagged "Q", column 26 is reset to 0
                                ' before the check below, so an earlier value there does not by
                                ' itself make the line skip.
                                If dtDesc.Rows(0)("FLAG_TABELA").ToString.ToUpper = "Q" Then
                                    .Cells(26).Value = 0
                                End If
                                ' Under the promotional or promotion-search discount types, a line
                                ' that already holds a value in column 24, 25 or 26 keeps it and
                                ' is left out of the quantity promotion.
                                If (_EnumTipoDesconto = TipoDesconto.Promocional OrElse _
                                    _EnumTipoDesconto = TipoDesconto.Promo_Pesquisa) AndAlso _
                                    (.Cells(24).Value > 0 OrElse .Cells(25).Value > 0 OrElse .Cells(26).Value > 0) Then
                                    Continue For
                                End If
                                bRec = False
                                ' Merge step: if the pair is already in dtQtd, this line's
                                ' quantity and total are added to it, so split lines of one
                                ' product count together. Example: lines of 2 and 3 units give
                                ' QTD_PEDIDO 5.
                                If dtQtd.Rows.Count > 0 Then
                                    For iRow As Integer = 0 To dtQtd.Rows.Count - 1
                                        With dtQtd.Rows(iRow)
                                            If .Item("COD_PRODUTO") = dtDesc.Rows(0)("COD_PRODUTO") AndAlso .Item("COD_PROMOCAO") = dtDesc.Rows(0)("COD_PROMOCAO") Then
                                                .Item("QTD_PEDIDO") = Convert.ToDecimal(ProdutoDataGridView.Rows(i).Cells(14).Value) + Convert.ToDecimal(.Item("QTD_PEDIDO"))
                                                .Item("VALOR_TOTAL") = Convert.ToDecimal(ProdutoDataGridView.Rows(i).Cells(15).Value) + Convert.ToDecimal(.Item("VALOR_TOTAL"))
                                                bRec = True
                                            End If
                                        End With
                                    Next
                                End If
                                If Not bRec Then
                                    ' A single promotion row is used as returned. With several
                                    ' rows, the first one in query order whose QTD_COMPRE is at
                                    ' most the product's summed grid quantity is used. If no row
                                    ' qualifies, nothing is recorded for this line.
                                    If dtDesc.Rows.Count = 1 Then
                                        With dtDesc.Rows(0)
                                            dtQtd.Rows.Add(.Item("COD_PRODUTO"), .Item("COD_PROMOCAO"), .Item("QTD_COMPRE"), .Item("QTD_PAGUE"), .Item("NRO_DESCONTO"), ProdutoDataGridView.Rows(i).Cells(14).Value, ProdutoDataGridView.Rows(i).Cells(12).Value, ProdutoDataGridView.Rows(i).Cells(15).Value)
                                        End With
                                    Else
                                        iQtdPedido = 0
                                        For iRow As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                                            ' Sums the quantity of every grid line with the same
                                            ' product code, whatever its flag, this line included.
                                            If ProdutoDataGridView.Rows(i).Cells(2).Value = ProdutoDataGridView.Rows(iRow).Cells(2).Value Then
                                                iQtdPedido += ProdutoDataGridView.Rows(iRow).Cells(14).Value
                                            End If
                                        Next
                                        For iRow As Integer = 0 To dtDesc.Rows.Count - 1
                                            With dtDesc.Rows(iRow)
                                                If dtDesc.Rows(iRow)("QTD_COMPRE") <= iQtdPedido Then
                                                    dtQtd.Rows.Add(.Item("COD_PRODUTO"), .Item("COD_PROMOCAO"), .Item("QTD_COMPRE"), .Item("QTD_PAGUE"), .Item("NRO_DESCONTO"), ProdutoDataGridView.Rows(i).Cells(14).Value, ProdutoDataGridView.Rows(i).Cells(12).Value, ProdutoDataGridView.Rows(i).Cells(15).Value)
                                                    Exit For
                                                End If
                                            End With
                                        Next
                                    End If
                                End If
                            End If
                        End If
                        sCOD_PROMOCAO = String.Empty
                    End If
                End With
            Next

            If dtQtd.Rows.Count > 0 Then
                For iRow As Integer = 0 To dtQtd.Rows.Count - 1
                    With dtQtd.Rows(iRow)
                        ' Only pairs with a positive buy quantity that the ordered quantity
                        ' reaches earn a discount.
                        If Convert.ToDecimal(.Item("QTD_COMPRE")) > 0 AndAlso Convert.ToDecimal(.Item("QTD_COMPRE")) <= Convert.ToDecimal(.Item("QTD_PEDIDO")) Then
                            ' iCompre becomes the number of units covered by whole groups: the
                            ' ratio formatted to zero decimals, multiplied by QTD_COMPRE. Example:
                            ' 6 ordered with a buy of 3 gives 2, so iCompre = 6.
                            iCompre = objAUX.FormatDec((.Item("QTD_PEDIDO") / .Item("QTD_COMPRE")), 0, True)
                            iCompre *= .Item("QTD_COMPRE")

                            _strRetornoDesc = New strRetorno
                            ' Rtdsc002 fills _strRetornoDesc from the promotion's discount number
                            ' and unit price. dVlDesc3 is then used as the discount per covered
                            ' unit, and dVlrDesc accumulates it across all pairs.
                            Rtdsc002(0, 0, .Item("NRO_DESCONTO"), 0, 0, .Item("VALOR_VENDA"), _EnumTipoDesconto, .Item("QTD_PEDIDO"), 0, _strRetornoDesc)

                            dVlrDescSemRest = _strRetornoDesc.dVlDesc3
                            dVlrDesc += (iCompre * dVlrDescSemRest)

                            ' The alert is closed here and reopened inside the loop below only
                            ' when it is no longer visible.
                            FechaShow(_oMsg)

                            ' Spreads the iCompre covered units across matching grid lines in grid
                            ' order. Column 29 stores the per-unit discount and column 21 the
                            ' line's accumulated discount.
                            For iCont As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                                With ProdutoDataGridView.Rows(iCont)
                                    If .Cells(2).Value = dtQtd.Rows(iRow)("COD_PRODUTO") AndAlso .Cells(18).Value = "Q" AndAlso IsNumeric(.Cells(14).Value) AndAlso .Cells(14).Value > 0 Then
                                        ' Any per-unit discount from an earlier run is first taken
                                        ' out of column 21, so running the method again does not
                                        ' add the same discount twice.
                                        If .Cells(29).Value > 0 Then
                                            dVlrAReduzir = .Cells(29).Value * .Cells(14).Value
                                            .Cells(21).Value -= dVlrAReduzir
                                        End If

                                        ' A line smaller than the remaining covered units gets the
                                        ' full per-unit discount. The line that uses up the
                                        ' remainder gets the discount scaled to the units left.
                                        ' Example: iCompre 6, discount 2.00, lines of 4 and 5: the
                                        ' first gets 2.00 (iCompre 2, column 21 += 8.00), the
                                        ' second gets 2.00*2/5 = 0.80 (column 21 += 4.00), for a
                                        ' total of 12.00 = 6 * 2.00.
                                        If .Cells(14).Value < iCompre Then
                                            .Cells(29).Value = dVlrDescSemRest
                                            iCompre -= .Cells(14).Value
                                        Else
                                            .Cells(29).Value = dVlrDescSemRest * iCompre / Convert.ToDecimal(.Cells(14).Value)
                                            iCompre = 0
                                        End If

                                        ' Records the promotion's discount number on the line.
                                        .Cells(26).Value = dtQtd.Rows(iRow)("NRO_DESCONTO")

                                        If .Cells(21).Value.ToString = String.Empty Then
                                            .Cells(21).Value = 0
                                        End If
                                        .Cells(21).Value += (.Cells(29).Value * .Cells(14).Value)

                                        ' Stops once all covered units are assigned; later
                                        ' matching lines keep their current values.
                                        If iCompre = 0 Then Exit For

                                        If Not _oMsg.Visible Then
                                            _oMsg = New FrmShowAlert
                                            _oMsg.lblMSG.Text = "Recalculando Itens, Aguarde"
                                            _oMsg.Show(Me)
                                            _oMsg.lblMSG.Refresh()
                                            _oMsg.Refresh()
                                        End If
                                    End If
                                End With
                            Next
                            ' Resets the per-pair values for the next pair; dVlrDesc is not reset
                            ' because it holds the running total.
                            iCompre = 0
                            dVlrDescSemRest = 0
                        End If
                    End With
                Next

                ' The new cashier discount is the promotion discount plus the value already in
                ' VlrDescCxTextBox. Adding the old discount back to the net before subtracting the
                ' new total lowers the net by the promotion discount only. Example: net 100, old
                ' discount 5 and promotion 12 give a discount of 17 and a net of 88.
                If dVlrDesc > 0 Then
                    dVlrDesc += Convert.ToDecimal(VlrDescCxTextBox.Text)
                    LiquidoLabel.Text = (Convert.ToDecimal(LiquidoLabel.Text) + Convert.ToDecimal(VlrDescCxTextBox.Text)) - dVlrDesc
                    ' The net is floored at "0,01", a string with a comma decimal separator, so
                    ' the conversion depends on a culture that reads the comma as decimal.
                    If LiquidoLabel.Text <= 0 Then
                        LiquidoLabel.Text = "0,01"
                    End If
                    VlrDescCxTextBox.Text = objAUX.FormatDec(dVlrDesc, iCasasVlr, True)
                    LiquidoLabel.Text = objAUX.FormatDec(LiquidoLabel.Text, 2, True)
                    ' When TotalVlrDescLabel is empty it takes the new cashier discount; otherwise
                    ' dVlrDesc, which already includes the earlier cashier discount, is added to
                    ' it.
                    If TotalVlrDescLabel.Text = String.Empty Then
                        TotalVlrDescLabel.Text = VlrDescCxTextBox.Text
                    Else
                        TotalVlrDescLabel.Text = objAUX.FormatDec(Convert.ToDecimal(TotalVlrDescLabel.Text) + dVlrDesc, iCasasVlr, True)
                    End If
                    TotalFinalLabel.Text = LiquidoLabel.Text
                End If
            End If
        Catch ex As Exception
            ' Only the message text of the original exception is carried into the new one.
            Throw New Exception("Erro VerificaPromoQtd" & vbCrLf & ex.Message)
        Finally
            FechaShow(_oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when grid quantities agree with _dtICartao. bGeral checks the whole sale;
    ''' otherwise sCodProd with dQtd is checked, and bExiste tells whether the product is already in
    ''' the sale. A non-empty sNroLote narrows matching to lot, dates and movement. dQtdAchou counts
    ''' matching lines in one branch and units in another.
    ''' </summary>
    Private Function VerificaProdCartao(ByVal bGeral As Boolean, ByVal sCodProd As String, ByVal dQtd As Decimal, ByRef dQtdAchou As Integer, ByVal bExiste As Boolean, ByRef dReenbolso As Decimal, Optional ByVal sNroLote As String = "", Optional ByVal sDtFab As String = "", Optional ByVal sDtVenc As String = "", Optional ByVal sNroMov As String = "", Optional ByVal sDtMov As String = "") As Boolean
        Dim irc As Boolean
        Dim aRow As DataRow() = Nothing
        Dim sMsg As String = String.Empty
        Try
            irc = False
            dQtdAchou = 0
            ' With a missing or empty _dtICartao, nothing is checked: the result is False and
            ' dQtdAchou is 0.
            If Not _dtICartao Is Nothing AndAlso _dtICartao.Rows.Count > 0 Then
                If bGeral Then
                    ' Whole-sale branch: an empty grid leaves the result False.
                    If ProdutoDataGridView.RowCount > 0 AndAlso _dtICartao.Rows.Count > 0 Then
                        Dim dQtdCart As Decimal
                        For iRow As Integer = 0 To _dtICartao.Rows.Count - 1
                            dQtdCart = _dtICartao.Rows(iRow)("QTD_PEDIDO")
                            Dim bAchou As Boolean = False
                            Dim dQtdOrca As Decimal = 0
                            ' Rows with status "C" are not checked.
                            If _dtICartao.Rows(iRow)("STS_ITEM_ORCAMENTO").ToString <> "C" Then
                                For i As Integer = 0 To ProdutoDataGridView.RowCount - 1
                                    With ProdutoDataGridView.Rows(i)
                                        ' A grid line matches on product, lot, fabrication date
                                        ' and expiry date, compared with the row values as text.
                                        If .Cells("COD_PRODUTO").Value = _dtICartao.Rows(iRow)("COD_PRODUTO").ToString Then
                                            If .Cells("NRO_LOTE").Value = _dtICartao.Rows(iRow)("NRO_LOTE").ToString Then
                                                If .Cells("DTA_FABRICACAO").Value = _dtICartao.Rows(iRow)("DTA_FABRICACAO").ToString Then
                                                    If .Cells("DTA_VENCIMENTO").Value = _dtICartao.Rows(iRow)("DTA_VENCIMENTO").ToString Then
                                                        dQtdOrca += .Cells("QTD_PEDIDO").Value
                                                        ' dReenbolso is overwritten on every matched line
                                                        ' (reimbursement divided by that line's quantity),
                                                        ' so the last matched line decides the value
                                                        ' returned.
                                                        If _dtICartao.Rows(iRow)("VLR_REEMBOLSO") > 0 Then
                                                            dReenbolso = _dtICartao.Rows(iRow)("VLR_REEMBOLSO") / .Cells("QTD_PEDIDO").Value
                                                        Else
                                                            dReenbolso = 0
                                                        End If
                                                        ' Stops summing once the grid covers the quantity
                                                        ' listed in _dtICartao.
                                                        If dQtdOrca >= dQtdCart Then
                                                            bAchou = True
                                                            Exit For
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End With
                                Next
                                If Not bAchou Then
                                    ' The missing quantity is rounded up for the message. Example:
                                    ' 3 listed and 1.5 in the grid gives 2.
                                    dQtdOrca = Math.Ceiling(dQtdCart - dQtdOrca)
                                    sMsg &= "Produto " & _dtICartao.Rows(iRow)("DSC_PRODUTO").ToString & " (" & dQtdOrca & "), Não Foi Informado na Venda, Verifique !" & vbCrLf
                                End If
                            End If
                        Next
                        ' All shortages are reported in a single warning, and any shortage makes
                        ' the result False.
                        If sMsg <> String.Empty Then
                            MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Else
                            irc = True
                        End If
                    End If
                Else
                    If Not bExiste Then ' caso o produto nao exista no orcamento
                        If ProdutoDataGridView.RowCount > 0 Then
                            Dim dQtdOrig As Decimal = 0
                            Dim dQtdCart As Decimal = 0
                            Dim bAchou As Boolean = False
                            For i As Integer = 0 To ProdutoDataGridView.RowCount - 1
                                With ProdutoDataGridView.Rows(i)
                                    ' An empty sNroLote matches on product alone; otherwise every
                                    ' lot, date and movement field must also match.
                                    If sNroLote = String.Empty Then
                                        If sCodProd = .Cells("COD_PRODUTO").Value Then
                                            dQtdOrig += .Cells("QTD_PEDIDO").Value
                                            ' In this branch dQtdAchou counts matching lines, not
                                            ' units.
                                            dQtdAchou += 1
                                            bAchou = True
                                        End If
                                    Else
                                        If sCodProd = .Cells("COD_PRODUTO").Value AndAlso _
                                            sNroLote = .Cells("NRO_LOTE").Value AndAlso _
                                            .Cells("DTA_FABRICACAO").Value = sDtFab AndAlso _
                                            .Cells("DTA_VENCIMENTO").Value = sDtVenc AndAlso _
                                            .Cells("NRO_MOV_LOTE").Value = sNroMov AndAlso _
                                            .Cells("DTA_MOV_LOTE").Value = sDtMov Then
                                            dQtdOrig += .Cells("QTD_PEDIDO").Value
                                            dQtdAchou += 1
                                            bAchou = True
                                        End If
                                    End If
                                End With
                            Next
                            ' The same criteria select rows from _dtICartao. ISNULL lets a null
                            ' movement date match an empty sDtMov, and the grid's NRO_MOV_LOTE
                            ' corresponds to the table's NRO_MOVIMENTACAO.
                            If _dtICartao.Rows.Count > 0 Then
                                If sNroLote = String.Empty Then
                                    aRow = _dtICartao.Select("COD_PRODUTO = '" & sCodProd & "'")
                                Else
                                    aRow = _dtICartao.Select("COD_PRODUTO = '" & sCodProd & "' AND NRO_LOTE = '" & sNroLote & "' AND DTA_FABRICACAO = '" & sDtFab & "' AND DTA_VENCIMENTO = '" & sDtVenc & "' AND NRO_MOVIMENTACAO = '" & sNroMov & "' AND ISNULL(DTA_MOVIMENTACAO,'') = '" & sDtMov & "'")
                                End If
                            End If
                            If Not aRow Is Nothing AndAlso aRow.Length > 0 Then
                                For Each row As DataRow In aRow
                                    dQtdCart += row("QTD_PEDIDO")
                                Next
                            End If
                            ' Accepted when the grid quantity plus the requested quantity does not
                            ' exceed the listed quantity. Example: grid 2, dQtd 1 and listed 3
                            ' gives True; listed 2 gives False.
                            If dQtdOrig + dQtd <= dQtdCart Then
                                irc = True
                            End If
                        Else
                            ' With an empty grid the product is accepted without consulting
                            ' _dtICartao.
                            irc = True
                        End If
                    Else
                        ' Product already in the sale: dQtdAchou sums matching units, and because
                        ' it is an Integer parameter, fractional quantities are converted.
                        If ProdutoDataGridView.RowCount > 0 Then
                            Dim dQtdCart As Decimal = 0
                            For i As Integer = 0 To ProdutoDataGridView.RowCount - 1
                                With ProdutoDataGridView.Rows(i)
                                    If sNroLote = String.Empty Then
                                        If sCodProd = .Cells("COD_PRODUTO").Value Then
                                            irc = True
                                            dQtdAchou += .Cells("QTD_PEDIDO").Value
                                        End If
                                    Else
                                        If sCodProd = .Cells("COD_PRODUTO").Value AndAlso _
                                            sNroLote = .Cells("NRO_LOTE").Value AndAlso _
                                            sDtFab = .Cells("DTA_FABRICACAO").Value AndAlso _
                                            sDtVenc = .Cells("DTA_VENCIMENTO").Value AndAlso _
                                            .Cells("NRO_MOV_LOTE").Value = sNroMov AndAlso _
                                            .Cells("DTA_MOV_LOTE").Value = sDtMov Then
                                            irc = True
                                            dQtdAchou += .Cells("QTD_PEDIDO").Value
                                        End If
                                    End If
                                End With
                            Next
                            ' When the grid has matches, the listed total must be at least the
                            ' summed grid units.
                            If irc Then
                                aRow = Nothing
                                If _dtICartao.Rows.Count > 0 Then
                                    If sNroLote = String.Empty Then
                                        aRow = _dtICartao.Select("COD_PRODUTO = '" & sCodProd & "'")
                                    Else
                                        aRow = _dtICartao.Select("COD_PRODUTO = '" & sCodProd & "' AND NRO_LOTE = '" & sNroLote & "' AND DTA_FABRICACAO = '" & sDtFab & "' AND DTA_VENCIMENTO = '" & sDtVenc & "' AND NRO_MOVIMENTACAO = '" & sNroMov & "' AND ISNULL(DTA_MOVIMENTACAO,'') = '" & sDtMov & "'")
                                    End If
                                End If
                                If Not aRow Is Nothing AndAlso aRow.Length > 0 Then
                                    For Each Row As DataRow In aRow
                                        dQtdCart += Row("QTD_PEDIDO")
                                    Next
                                End If
                                If dQtdCart >= dQtdAchou Then
                                    irc = True
                                Else
                                    irc = False
                                End If
                            Else
                                ' When no grid line matches, the result is True only if _dtICartao
                                ' lists a matching row.
                                If (_dtICartao.Rows.Count > 0) Then
                                    If sNroLote = String.Empty Then
                                        aRow = _dtICartao.Select("COD_PRODUTO = '" & sCodProd & "'")
                                    Else
                                        aRow = _dtICartao.Select("COD_PRODUTO = '" & sCodProd & "' AND NRO_LOTE = '" & sNroLote & "' AND DTA_FABRICACAO = '" & sDtFab & "' AND DTA_VENCIMENTO = '" & sDtVenc & "' AND NRO_MOVIMENTACAO = '" & sNroMov & "' AND ISNULL(DTA_MOVIMENTACAO,'') = '" & sDtMov & "'")
                                    End If
                                    irc = (aRow.Length > 0)
                                Else
                                    irc = False
                                End If
                            End If
                        Else
                            ' With an empty grid, the same listing check decides the result.
                            If (_dtICartao.Rows.Count > 0) Then
                                If sNroLote = String.Empty Then
                                    aRow = _dtICartao.Select("COD_PRODUTO = '" & sCodProd & "'")
                                Else
                                    aRow = _dtICartao.Select("COD_PRODUTO = '" & sCodProd & "' AND NRO_LOTE = '" & sNroLote & "' AND DTA_FABRICACAO = '" & sDtFab & "' AND DTA_VENCIMENTO = '" & sDtVenc & "' AND NRO_MOVIMENTACAO = '" & sNroMov & "' AND ISNULL(DTA_MOVIMENTACAO,'') = '" & sDtMov & "'")
                                End If
                                irc = (aRow.Length > 0)
                            Else
                                irc = False
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' The error is rethrown with the method name prefixed; only the original message text
            ' is kept.
            Throw New Exception("VerificaProdCartao" & vbCrLf & ex.Message)
        End Try
        Return irc
    End Function
End Class
