' Adds the product held in _drProd to ProdutoDataGridView, as one row per lot or as a single row
' when there is no lot data, and then refreshes the budget. PreencheProduto reads the quantity,
' flips its sign in return mode and, for branch "M", gets lot and application data from
' FuncoesClass.Duracao. It then calls PreencheProdutoGrid once per lot. PreencheProdutoGrid works
' out the discount in order: table or promotional values first, then an optional loyalty discount
' from an external service. It either appends a new row or merges into a matching row, then calls
' FuncoesClass.AtualizaOrcamento. _drProd and _drPrdPromo are cleared after every attempt, so
' callers must set them again before the next call.
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Almevik.ClassEstrutura
Imports Almevik.ProPublicas
Imports Almevik.Desconto
Imports TorneRia.publica
Imports PBM.ClassPBM

Partial Public Class FormAtendimento
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Drawing of the grid is suspended for the whole operation. Because every exit, including the
    ''' early Exit Sub checks, runs inside Try, the Finally block always resumes drawing, returns
    ''' focus to the product box and clears _drProd and _drPrdPromo.
    ''' </summary>
    Private Sub PreencheProduto()
        Dim cQtd As Decimal = Nothing
        Dim dUnd As Decimal = Nothing
        Dim cVlr As Decimal = Nothing
        Dim dSubTotal As Decimal = Nothing
        Dim dQtdApli As Decimal = Nothing
        Dim strViaAplicacao As String = New String(String.Empty)
        Dim strAlerta As String = New String(String.Empty)

        Dim sDadosLote As New DataTable
        Dim strLote As New TB_LOTE
        Dim bPrimeiroItem As Boolean = False

        clsDrawingControl.SuspendDrawing(ProdutoDataGridView)
        Try
            ' strAlerta collects a step-by-step trail only when _bDebug is set, and it is written
            ' out only from the Catch block.
            If _bDebug Then
                strAlerta &= "Inicio PreencheProduto" & vbNewLine
            End If

            ' This is checked before any row is added, so after the add it still shows whether the
            ' grid was empty. That decides whether the comanda is saved and the budget screen is
            ' started below.
            bPrimeiroItem = (ProdutoDataGridView.RowCount = 0)

            cQtd = objAUX.FormatDec(QtdTextBox.Text, iCasasQtd, True)
            ' A missing product or a quantity that is zero or negative after formatting ends the
            ' call quietly. Finally still clears the product rows.
            If _drProd Is Nothing OrElse cQtd <= 0 Then Exit Sub
            If _bCalcTroca Then
                DesfazTroca(False)
            End If

            If _bDebug Then
                strAlerta &= "drProduto Tem Informação " & vbNewLine
            End If
            If Not _drProd Is Nothing Then
                Dim nGrid As Integer = ProdutoDataGridView.Rows.Count

                If _bDebug Then
                    strAlerta &= "Linha Do Grid " & nGrid & vbNewLine
                End If

                ' A disabled but visible TrocaButton means the item is being entered as a return,
                ' so the quantity becomes negative, e.g. 2 becomes -2.
                If Not TrocaButton.Enabled AndAlso TrocaButton.Visible Then cQtd = -cQtd

                ' Only branch code "M" goes through Duracao, which fills sDadosLote, the
                ' application route and the related quantities by reference. A False result
                ' cancels the add.
                If Trim(drEmpresa("COD_RAMO").ToString.ToUpper) = "M" Then
                    If Not FuncoesClass.Duracao(cQtd, sDadosLote, strViaAplicacao, cVlr, dQtdApli, dUnd, _drProd, _bReceitaIde, Me, oCliDataRow, False, _strOrcamento.sNRO_ORCAMENTO, False) Then Exit Sub
                End If

                If _bDebug Then
                    strAlerta &= "Ramo Verificado." & vbNewLine
                End If


                ' Each lot row supplies its own QTD_PEDIDO, which replaces the typed quantity, and
                ' each lot becomes a separate PreencheProdutoGrid call. If one lot fails, the lots
                ' after it are skipped.
                If Not sDadosLote Is Nothing AndAlso sDadosLote.Rows.Count > 0 Then
                    If _bDebug Then
                        strAlerta &= "Existe Lote" & vbNewLine
                    End If
                    For ctr As Integer = 0 To sDadosLote.Rows.Count - 1
                        cQtd = sDadosLote.Rows(ctr).Item("QTD_PEDIDO")
                        strLote = New TB_LOTE
                        With sDadosLote.Rows(ctr)
                            strLote.sDTA_FABRICACAO = .Item("DTA_FABRICACAO")
                            strLote.sDTA_VENCIMENTO = .Item("DTA_VENCIMENTO")
                            strLote.sNRO_LOTE = .Item("NRO_LOTE")
                            strLote.sNRO_MOVIMENTACAO = .Item("NRO_MOVIMENTACAO")
                            strLote.sDTA_MOVIMENTACAO = .Item("DTA_MOVIMENTACAO")
                        End With

                        If _bDebug Then
                            strAlerta &= "Preenche Lote " & ctr & vbNewLine
                        End If
                        ' The arguments bind by position: dUnd goes to dQtdReceita, cVlr to
                        ' dQtdApli by reference, dSubTotal receives dVlrFinal, and dQtdApli goes
                        ' to dQtdUtilDia.
                        If Not PreencheProdutoGrid(cQtd, dUnd, strViaAplicacao, cVlr, strLote, dSubTotal, dQtdApli) Then
                            Exit Sub
                        End If
                        ProdutoTextBox.Text = String.Empty
                    Next
                Else
                    If _bDebug Then
                        strAlerta &= "Não Existe Lote" & vbNewLine
                    End If
                    ' With no lot data, the lot fields are blank strings, so PreencheProdutoGrid
                    ' falls back to matching existing rows by product code only.
                    strLote = New TB_LOTE
                    strLote.sDTA_FABRICACAO = String.Empty
                    strLote.sDTA_VENCIMENTO = String.Empty
                    strLote.sNRO_LOTE = String.Empty


                    If _bDebug Then
                        strAlerta &= "Preenche Sem Lote " & vbNewLine
                    End If

                    If Not PreencheProdutoGrid(cQtd, dUnd, strViaAplicacao, cVlr, strLote, dSubTotal, dQtdApli) Then
                        Exit Sub
                    End If
                    ProdutoTextBox.Text = String.Empty
                End If
                If bPrimeiroItem Then
                    If _bDebug Then
                        strAlerta &= "Primeiro Item " & vbNewLine
                    End If
                    If _sComanda <> String.Empty Then
                        FuncoesClass.GravaComanda(Me, _oComandoLocal, _sComanda, _strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sDTA_ORCAMENTO)
                    End If
                    If _bDebug Then
                        strAlerta &= "Inicia Orcamento " & vbNewLine
                    End If
                    IniciaTelaOrcamento(False)
                End If

                If _bDebug Then
                    strAlerta &= "Seleciona Cell " & vbNewLine
                End If

                ' The grid is scrolled to its first row and the current cell is deselected. The
                ' final value of the last row processed is shown as the subtotal label.
                ProdutoDataGridView.FirstDisplayedScrollingRowIndex = 0
                ProdutoDataGridView.CurrentCell.Selected = False
                VlrSubTotalLabel.Text = objAUX.FormatDec(dSubTotal, iCasasVlr, True)

                If _bDebug Then
                    strAlerta &= "VerificaGrid " & vbNewLine
                End If

                ' The quantity mode is reapplied only while QtdTextBox is enabled. The F4 handler
                ' runs when F4 mode is on without typed quantity; otherwise the button style and
                ' QtdTextBox state follow _bDigitaQtd.
                If QtdTextBox.Enabled Then
                    If _bF4 AndAlso Not _bDigitaQtd Then
                        F4Button_Click(New Object, New EventArgs)
                    ElseIf _bDigitaQtd Then
                        F4Button.ForeColor = Color.MediumBlue
                        F4Button.FlatStyle = FlatStyle.Popup
                        QtdTextBox.Enabled = True
                    Else
                        F4Button.ForeColor = Color.Black
                        F4Button.FlatStyle = FlatStyle.Standard
                        QtdTextBox.Enabled = False
                    End If
                End If
                VerificaGrid(False, False, False)
            End If
        Catch ex As Exception
            ' Errors from PreencheProdutoGrid arrive here with its name prefixed. They are shown
            ' to the user instead of being propagated.
            MessageBox.Show(Me, ex.Message, "Erro PreencheProduto", MessageBoxButtons.OK, MessageBoxIcon.Error)
            If _bDebug Then
                FuncoesClass.GravaDebug(strAlerta, False)
            End If
        Finally
            clsDrawingControl.ResumeDrawing(ProdutoDataGridView)
            ProdutoTextBox.Focus()
            ProdutoTextBox.SelectAll()
            _drPrdPromo = Nothing
            _drProd = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns False only when DescontoMargem rejects the item. Other failures are rethrown. dQtd
    ''' and dVlrFinal are written back to the caller, and dVlrFinal holds the row's net value.
    ''' </summary>
    Private Function PreencheProdutoGrid(ByRef dQtd As Decimal, dQtdReceita As Decimal, ByVal sViaApli As String, ByRef dQtdApli As Decimal, ByVal strLote As TB_LOTE, ByRef dVlrFinal As Decimal, dQtdUtilDia As Decimal) As Boolean
        Dim dVlrTotal As Decimal = Nothing
        Dim cVlrSubTotal As Decimal = Nothing
        Dim dPercDesc As Decimal = Nothing
        Dim dPercDescApresenta As Decimal = Nothing
        Dim dVlrDesc As Decimal = Nothing
        Dim cVlr As Decimal = Nothing
        Dim dPercTabela As Decimal = Nothing
        Dim dPerDesc As Decimal = Nothing
        Dim dUND As Decimal = Nothing
        Dim sDescPromocional As String = New String(String.Empty)
        Dim bIdenPromocional As Boolean
        Dim bValorJaExistente As Boolean = False
        Dim iItem As Integer = Nothing
        Dim iNumItem As Integer = Nothing
        Dim cVlrPrecolab As Decimal = Nothing

        Dim sFidelidadeBrasil As String = New String(String.Empty)
        Dim dDesconto As Decimal
        Dim oResp As Decimal
        Dim sMsgDesc As String = New String(String.Empty)

        Try
            PreencheProdutoGrid = True
            ' The table discount percentage comes straight from PerDescTextBox. Text that is not
            ' numeric throws and ends up in the outer Catch.
            dPercTabela = Convert.ToDecimal(PerDescTextBox.Text)
            ' Fills dPercDesc, sDescPromocional and bIdenPromocional by reference. These decide
            ' below whether a promotional discount or a table discount applies.
            FuncoesClass.PreencheDescontoItem(dPercTabela, dPercDesc, sDescPromocional, _drProd, _drPrdPromo, dQtd, bIdenPromocional, _EnumTipoDesconto, oCliDataRow, _drVendedor)
            If Not FuncoesClass.DescontoMargem(Me, False, _oComandoLocal, NroVendaTextBox.Text.Trim, dPercTabela, _bDescCusto, _dDescMargem, _sDescLinha, _drProd) Then
                PreencheProdutoGrid = False
                Exit Function
            End If

            '----------------------- Aqui Pega o Desconto Fidelidade -------------------------------------------
            Try
                ' Any alert that is still open is closed before the new one is shown, and Finally
                ' closes the new one whatever the outcome.
                Call Auxiliar.FechaShow(_oMsg)
                _oMsg = New FrmShowAlert
                _oMsg.lblMSG.Text = "Verificando Desconto Fidelidade!"
                _oMsg.Show(Me)

                ' The external loyalty query runs only when the product column exists and is
                ' flagged "S", a client with a CPF/CNPJ is selected and _strFidel.sTipo is 3.
                If _drProd.Table.Columns.Contains("FLAG_FIDELIDADE") Then
                    If _drProd.Item("FLAG_FIDELIDADE") = "S" Then
                        If Not oCliDataRow Is Nothing Then
                            If oCliDataRow("CNPJ_CPF") <> String.Empty Then
                                If _strFidel.sTipo = 3 Then
                                    Dim strDescProd As New Integracao.ClassFranchisingBrasil.DadosDesconto
                                    strDescProd.strComunicacao.sApi = _strFidel.sUrl
                                    Dim objDesc As New Integracao.ClassFranchisingBrasil.DescProd
                                    ' The loyalty flag is 1 only when COD_EXTERNO is present and
                                    ' not blank; otherwise it is 0.
                                    If oCliDataRow("COD_EXTERNO") IsNot DBNull.Value Then
                                        If (oCliDataRow("COD_EXTERNO").ToString.Trim <> String.Empty) Then
                                            objDesc.ifidelidade = 1
                                        Else
                                            objDesc.ifidelidade = 0
                                        End If
                                    Else
                                        objDesc.ifidelidade = 0
                                    End If
                                    objDesc.sCpf = oCliDataRow("CNPJ_CPF")
                                    objDesc.sCartao = Convert.ToString(oCliDataRow("COD_EXTERNO"))
                                    objDesc.sEan = _drProd("COD_PRODUTO")
                                    objDesc.Dvenda = _drProd("VALOR_VENDA")
                                    objDesc.dDesconto = dPercTabela
                                    strDescProd.strProd = objDesc
                                    oResp = Integracao.ClassFranchisingBrasil.Desconto(strDescProd)
                                    ' A positive reply replaces every other discount. For example,
                                    ' 10% on a VALOR_VENDA of 25.00 gives dVlrDesc 2.50 per unit,
                                    ' and the table and promotional values are cleared.
                                    If oResp > 0 Then
                                        sFidelidadeBrasil = "*"
                                        cVlr = objAUX.FormatDec(_drProd("VALOR_VENDA"), iCasasVlr, True)
                                        sDescPromocional = String.Empty
                                        dDesconto = oResp
                                        dVlrDesc = (dDesconto * cVlr) / 100
                                        PercPromoLabel.Text = objAUX.FormatDec(dDesconto, 2, True) & "%"
                                        dPercTabela = Nothing
                                        dPercDesc = Nothing
                                        sMsgDesc = "Fidelidade SolleNix " & objAUX.FormatDec(oResp, 2, True) & "%"
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
                ' If the query fails, oResp stays at its default of zero, so the item continues
                ' with the table or promotional discount.
                MessageBox.Show(Me, "Não Foi Possivel Verificar Desconto Fidelidade!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                Call Auxiliar.FechaShow(_oMsg)
            End Try

            ' Without a loyalty discount, a promotional description with bIdenPromocional unset
            ' makes dPercTabela the percentage and dPercDesc the unit discount. Otherwise they
            ' feed the table-discount pair dPerDesc and dUND.
            If oResp <= 0 Then
                If Not bIdenPromocional AndAlso sDescPromocional <> String.Empty Then
                    sFidelidadeBrasil = "*"
                    dDesconto = dPercTabela
                    dVlrDesc = dPercDesc
                    PercPromoLabel.Text = objAUX.FormatDec(dDesconto, 2, True) & "%"
                Else
                    dPerDesc = dPercTabela
                    dUND = dPercDesc
                End If
            End If

            ' Looks for an existing row of the same product with a non-negative quantity in cell
            ' 14, so return rows are never merged. When a lot is given, lot number, expiry,
            ' manufacture date and movement number and date must also match.
            If ProdutoDataGridView.Rows.Count > 0 Then
                If Convert.ToString(strLote.sNRO_LOTE).Trim <> String.Empty Then
                    For iItem = 0 To ProdutoDataGridView.Rows.Count - 1 Step 1
                        With ProdutoDataGridView.Rows(iItem)
                            If .Cells(2).Value = _drProd("COD_PRODUTO") AndAlso
                                    (Convert.ToString(.Cells(74).Value).Trim = strLote.sNRO_LOTE) AndAlso
                                    (Convert.ToString(.Cells(75).Value).Trim = strLote.sDTA_VENCIMENTO) AndAlso
                                    (Convert.ToString(.Cells(76).Value).Trim = strLote.sDTA_FABRICACAO) AndAlso
                                    (.Cells(108).Value = strLote.sNRO_MOVIMENTACAO) AndAlso
                                    (.Cells(109).Value = strLote.sDTA_MOVIMENTACAO) AndAlso
                                    Convert.ToDecimal(.Cells(14).Value) >= 0 Then
                                bValorJaExistente = True
                                Exit For
                            End If
                        End With
                    Next
                Else
                    For iItem = 0 To ProdutoDataGridView.Rows.Count - 1 Step 1
                        With ProdutoDataGridView.Rows(iItem)
                            If .Cells(2).Value = _drProd("COD_PRODUTO") AndAlso Convert.ToDecimal(.Cells(14).Value) >= 0 Then
                                bValorJaExistente = True
                                Exit For
                            End If
                        End With
                    Next
                End If
            End If

            cVlrPrecolab = objAUX.FormatDec(_drProd("VALOR_VENDA"), iCasasVlr, True)
            iNumItem = 0
            ' The new item number is the highest value in cell 23 plus one, e.g. rows numbered 1,
            ' 3 and 2 give 4, so gaps left by removed rows are never reused.
            For i As Integer = 0 To ProdutoDataGridView.RowCount - 1 Step 1
                With ProdutoDataGridView.Rows(i)
                    'Busca o maior numero da linha gravada,
                    'para caso os itens sejam adicionados sem ordem,
                    'o numero do item, for conforme foram adicionados
                    If iNumItem < .Cells(23).Value Then iNumItem = .Cells(23).Value
                End With
            Next
            iNumItem += 1

            ' A new row is added when no match exists or when the company does not set
            ' FLG_SOMA_QUANTIDADE to "S". Otherwise the matched row at iItem is updated.
            If Not bValorJaExistente OrElse drEmpresa("FLG_SOMA_QUANTIDADE").ToString.ToUpper <> "S" Then
                ' AcertaValoresItem receives the unit price less dVlrDesc, the quantity and the
                ' total in nullable wrappers. The adjusted total and quantity are read back from
                ' them.
                Dim strArredonda As New Nullable(Of Decimal)(cVlrPrecolab - dVlrDesc)
                Dim strCusto As New Nullable(Of Decimal)(dQtd)
                Dim strVlrTotal As New Nullable(Of Decimal)(dVlrTotal)
                Dim strSubTotal As New Nullable(Of Decimal)()

                FuncoesClass.AcertaValoresItem(strArredonda, strCusto, strVlrTotal, strSubTotal, "S", Nothing)

                dVlrTotal = strVlrTotal
                dQtd = strCusto

                ' For example, dUND 0.50 and quantity 2 give a table discount of 1.00. A total of
                ' 20.00 then leaves dVlrFinal at 19.00, and the percentage shown is
                ' 1.00*100/(10.00*2), which is 5%.
                cVlrSubTotal = objAUX.Trunca(dUND * dQtd, 2)

                dVlrFinal = objAUX.FormatDec((dVlrTotal - cVlrSubTotal), 2, True)
                ' A zero net value is raised to 0.01 unless the sale type is "C" or "T".
                If dVlrFinal = 0 AndAlso _sVenda.ToUpper <> "C" And _sVenda.ToUpper <> "T" Then dVlrFinal = 0.01
                cVlrSubTotal += dVlrDesc * dQtd

                dPercDescApresenta = objAUX.FormatDec(((cVlrSubTotal * 100) / (cVlrPrecolab * dQtd)), 2, True)

                'PreencheGrid
                FuncoesClass.AlimentaGridItens(dQtd, dDesconto, dVlrDesc, dPerDesc, dUND, dVlrFinal, sFidelidadeBrasil, dVlrTotal, iNumItem, sDescPromocional, strLote, sViaApli, dQtdApli, dQtdUtilDia, dQtdReceita, dPercDescApresenta, cVlrSubTotal, _sVenda, _bReceitaIde, _drProd, _drPrdPromo, _dtReceita, ProdutoDataGridView, ItensLabel, VendedorTextBox.Text.Trim, False)
                ' The newly appended row is taken to be the last grid row when the discount
                ' message is stored.
                If sMsgDesc <> String.Empty Then ProdutoDataGridView.Rows(ProdutoDataGridView.RowCount - 1).Cells(100).Value = sMsgDesc
                iItem = 0
            Else
                With ProdutoDataGridView.Rows(iItem)
                    ' When merging, the existing quantity is added to the new one, e.g. 2 already
                    ' in the row plus 3 gives 5, and every money column of the row is recalculated
                    ' from that total.
                    If drEmpresa("FLG_SOMA_QUANTIDADE").ToString.ToUpper = "S" AndAlso Convert.ToString(.Cells(14).Value) <> String.Empty Then
                        dQtd += objAUX.FormatDec(.Cells(14).Value, iCasasQtd, True)
                    End If
                    ' A percentage discount already on the row is carried over when the new entry
                    ' has none. The cells are zeroed here and rewritten by the ElseIf branch below
                    ' unless a loyalty or promotional discount takes over.
                    If Not .Cells(24).Value Is Nothing AndAlso .Cells(24).Value > 0 AndAlso dPerDesc = 0 Then
                        dPerDesc = .Cells(24).Value
                        dUND = .Cells(27).Value
                        .Cells(24).Value = 0.0
                        .Cells(27).Value = 0.0
                    End If
                    dVlrTotal = Arredondar("V", dQtd * cVlrPrecolab, 1, "", "S"c)
                    dVlrTotal = objAUX.FormatDec(dVlrTotal, 2, _bTrunca)
                    .Cells(12).Value = objAUX.FormatDec(cVlrPrecolab, iCasasVlr, True)
                    .Cells(13).Value = .Cells(12).Value
                    .Cells(14).Value = objAUX.FormatDec(dQtd, iCasasQtd, True)
                    .Cells(19).Value = String.Empty
                    .Cells(21).Value = String.Empty
                    .Cells(20).Value = String.Empty
                    .Cells(22).Value = String.Empty
                    .Cells(15).Value = dVlrTotal
                    .Cells(8).Value = _drProd("QTA_ESTOQUE")
                    .Cells(17).Value = sDescPromocional
                    ' The net value has three cases: a per-unit dVlrDesc discount, a table dUND
                    ' discount, or no discount at all.
                    If dDesconto > 0 Then
                        .Cells(26).Value = objAUX.FormatDec(dDesconto, 2, True)
                        .Cells(29).Value = objAUX.FormatDec(dVlrDesc, iCasasVlr, True)
                        .Cells(13).Value = objAUX.FormatDec(cVlrPrecolab - dVlrDesc, iCasasVlr, True)
                        dVlrFinal = objAUX.FormatDec(.Cells(15).Value - (dVlrDesc * dQtd), iCasasVlr, True)
                    ElseIf dPerDesc > 0 Then
                        .Cells(24).Value = objAUX.FormatDec(dPerDesc, 2, True)
                        .Cells(27).Value = objAUX.FormatDec(dUND, iCasasVlr, True)
                        dVlrFinal = objAUX.FormatDec(.Cells(15).Value - (dUND * dQtd), 2, True)
                    Else
                        dVlrFinal = objAUX.FormatDec(.Cells(15).Value, 2, True)
                    End If
                    If dVlrFinal = 0 AndAlso .Cells(7).Value <> "C" And .Cells(7).Value <> "T" Then dVlrFinal = 0.01
                    .Cells(30).Value = dVlrFinal
                    .Cells(16).Value = sFidelidadeBrasil
                    ' The discount total is the sum of cells 27, 28 and 29 times the quantity,
                    ' e.g. (0.50+0+0)*4 = 2.00. On a price of 10.00 that is 2.00*100/40, or 5%. A
                    ' quantity of zero or less gives 0%.
                    .Cells(21).Value = objAUX.FormatDec(((.Cells(27).Value + .Cells(28).Value + .Cells(29).Value) * dQtd), iCasasVlr, True)
                    .Cells(22).Value = .Cells(21).Value
                    cVlrSubTotal = (.Cells(21).Value * 100)
                    If dQtd > 0 Then
                        cVlrSubTotal = cVlrSubTotal / (cVlrPrecolab * dQtd)
                    Else
                        cVlrSubTotal = 0
                    End If
                    .Cells(19).Value = objAUX.FormatDec(cVlrSubTotal, 2, True)
                    .Cells(20).Value = .Cells(19).Value

                    FuncoesClass.DisplayBlankIfZero(ProdutoDataGridView.Rows(iItem))

                    ' A row of type "C" has cell 6 cleared before it is marked "V", and the lot,
                    ' application route and quantities are then rewritten from this entry.
                    If .Cells(7).Value = "C" Then
                        .Cells(6).Value = String.Empty
                    End If

                    .Cells(7).Value = "V"
                    .Cells(74).Value = Convert.ToString(strLote.sNRO_LOTE).Trim
                    .Cells(76).Value = Convert.ToString(strLote.sDTA_FABRICACAO).Trim
                    .Cells(75).Value = Convert.ToString(strLote.sDTA_VENCIMENTO).Trim
                    .Cells(73).Value = sViaApli
                    .Cells(72).Value = dQtdApli
                    .Cells(71).Value = dQtdUtilDia
                    If sMsgDesc <> String.Empty Then .Cells(100).Value = sMsgDesc
                End With
            End If
            iItem = -1

            ' Saves the current grid state into the budget structures. This runs after both the
            ' append and the merge paths.
            FuncoesClass.AtualizaOrcamento(ProdutoDataGridView, _strOrcamento, _strItensOrc, _strItensRec, _oComandoLocal, _strPbmAut, _strOrcPbm, iItem, _sComanda, "", True)

        Catch ex As Exception
            ' Errors are wrapped with the method name so that PreencheProduto's message box shows
            ' where they came from.
            Throw New Exception("PreencheProdutoGrid - " & vbNewLine & ex.Message)
        End Try
    End Function

End Class
