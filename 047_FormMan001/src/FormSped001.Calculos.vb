' Partial form logic that turns the invoice item grid and the invoice total text boxes into
' computed values, SQL update text and the item detail panel. CarregaProduto loads a selected
' invoice's items from the search form, trying up to three queries. While the user edits, Calcula
' recomputes the current row and can refresh the detail panel through AtualizaGridNota.
' CalcLiquido, CalculaBaseICMS and CarregaValores total the header text boxes and grid rows into
' displayed totals, ByRef sums and the _strNota structure. AtuProd appends one row's update
' statement to the shared _oComando.CommandText, so the caller must reset and later execute that
' command.
Imports Auxiliares
Imports Auxiliares.Publicas

Partial Public Class FormSped001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the grid row at index iSel in the detail controls below the grid. The tax code from
    ''' GetCodTab decides which controls get filled: "T" fills base, ICMS and IPI, "F" fills base
    ''' and substitution, and "I" puts the net value in the exempt box.
    ''' </summary>
    Private Sub AtualizaGridNota(iSel As Integer)
        Dim sTipo As String = String.Empty
        Try
            ' Runs first, so any control the tax code does not fill keeps whatever LimpaInfo
            ' leaves there rather than the previous row's value.
            LimpaInfo()

            If ProdutoNotaDataGridView.Rows.Count < 0 Then Return

            ' The TRIBUTADO cell holds a key that GetCodTab looks up in the TRIBUTACAO table to
            ' get the one-letter tax code tested below; no upper-casing is done here, unlike
            ' CalculaBaseICMS.
            sTipo = Almevik.ProPublicas.GetCodTab(ProdutoNotaDataGridView.Rows(iSel).Cells("TRIBUTADO").Value, "TRIBUTACAO", "", Nothing)

            With ProdutoNotaDataGridView.Rows(iSel)
                If sTipo = "T" Then
                    BaseTextBox.Text = .Cells("LIQUIDO").Value
                    PercTextBox.Text = objAUX.FormatDec(.Cells("ICMS").Value, Almevik.ProPublicas.iCasasVlr, True)
                    IPITextBox.Text = objAUX.FormatDec(.Cells("IPI").Value, Almevik.ProPublicas.iCasasVlr, True)
                ElseIf sTipo = "F" Then
                    BaseTextBox.Text = .Cells("LIQUIDO").Value
                    SubstituicaoTextBox.Text = objAUX.FormatDec(.Cells("SUBSTITUICAO").Value, Almevik.ProPublicas.iCasasVlr, True)
                ElseIf sTipo = "I" Then
                    IsentoTextBox.Text = .Cells("LIQUIDO").Value
                End If
                PercLabel.Text = objAUX.FormatDec(.Cells("TRIBUTACAO").Value, 2, True) & "%"

                ' Quantities use the quantity decimal places (iCasasQtd), while money values above
                ' use iCasasVlr.
                If .Cells("RECEBIDO").Value IsNot Nothing Then _
                    RecebidoTextBox.Text = objAUX.FormatDec(.Cells("RECEBIDO").Value, Almevik.ProPublicas.iCasasQtd, True)


                If .Cells("ESTOQUE").Value IsNot Nothing Then _
                    EstLabel.Text = objAUX.FormatDec(.Cells("ESTOQUE").Value.ToString, Almevik.ProPublicas.iCasasQtd, True)

                If .Cells("EMBALAGEM").Value IsNot Nothing Then _
                    EmbLabel.Text = objAUX.FormatDec(.Cells("EMBALAGEM").Value, Almevik.ProPublicas.iCasasQtd, True)

                If .Cells("DESCRICAO").Value IsNot Nothing Then DscProdutoTextBox.Text = .Cells("DESCRICAO").Value

                ' These two labels take the raw cell values without formatting, unlike the text
                ' boxes above.
                QtdProdLabel.Text = .Cells("RECEBIDO").Value
                VlrProdLabel.Text = .Cells("LIQUIDO").Value
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AtualizaGrid ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Fills _strProd from grid row iCount via PreencheStruct, then appends that item's update
    ''' statement to the command text without clearing it, so several calls build one batch.
    ''' </summary>
    Private Sub AtuProd(iCount As Integer)
        Try

            Call PreencheStruct(iCount, "")

            With _strProd

                ' For operation type "T" the movement type sent is "N"; every other type passes
                ' _sTipoOper through.
                If _sTipoOper = "T" Then
                    _oComando.CommandText &= CommandSped.UpDateItensMov(.sCodProd, .dPerDesc, .dPertri, .dVlrBase, .dVlrIcms, .dVlrIpi, .dVlrItem, .dVlrLiq, .dVlrSubs, .iSeq, .sCodTrib, .sNroCfop, "N", .sCodSit)
                Else
                    _oComando.CommandText &= CommandSped.UpDateItensMov(.sCodProd, .dPerDesc, .dPertri, .dVlrBase, .dVlrIcms, .dVlrIpi, .dVlrItem, .dVlrLiq, .dVlrSubs, .iSeq, .sCodTrib, .sNroCfop, _sTipoOper, .sCodSit)
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AtuProd", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the current grid row after an edit, choosing the work by the column of the
    ''' current cell.
    ''' </summary>
    Private Sub Calcula()
        Dim tbTemp As New TextBox
        Dim iLin As Integer = -1
        Dim dLiq As Decimal
        Dim sTipo As String = String.Empty
        Dim dPerc As Decimal

        Try

            iLin = ProdutoNotaDataGridView.CurrentCell.RowIndex

            dLiq = 0

            ' Any column other than LIQUIDO, ICMS, IPI or TRIBUTACAO lands here; only quantity,
            ' discount or unit price edits with _bCalc set trigger a recompute.
            If ProdutoNotaDataGridView.CurrentCell.ColumnIndex <> Coluns.LIQUIDO AndAlso
               ProdutoNotaDataGridView.CurrentCell.ColumnIndex <> Coluns.ICMS AndAlso
               ProdutoNotaDataGridView.CurrentCell.ColumnIndex <> Coluns.IPI AndAlso
               ProdutoNotaDataGridView.CurrentCell.ColumnIndex <> Coluns.TRIBUTACAO Then

                dLiq = ProdutoNotaDataGridView.CurrentRow.Cells("LIQUIDO").Value

                If (ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.RECEBIDO OrElse
                    ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.DESCONTO OrElse
                    ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.UNITARIO) AndAlso
                    _bCalc Then

                    ' Net is quantity times unit price less the percentage discount, rounded to
                    ' iCasasVlr places. For example, 10 × 5.00 = 50.00, and a DESCONTO of 10 gives
                    ' 50.00 − 5.00 = 45.00.
                    dLiq = (ProdutoNotaDataGridView.Rows(iLin).Cells("RECEBIDO").Value *
                    ProdutoNotaDataGridView.Rows(iLin).Cells("UNITARIO").Value)

                    If ProdutoNotaDataGridView.Rows(iLin).Cells("DESCONTO").Value > 0 Then
                        dLiq -= (dLiq * ProdutoNotaDataGridView.Rows(iLin).Cells("DESCONTO").Value) / 100
                        ProdutoNotaDataGridView.Rows(iLin).Cells("LIQUIDO").Value = Convert.ToDecimal(objAUX.FormatDec(dLiq, Almevik.ProPublicas.iCasasVlr, True))
                    Else
                        ProdutoNotaDataGridView.Rows(iLin).Cells("LIQUIDO").Value = Convert.ToDecimal(objAUX.FormatDec(dLiq, Almevik.ProPublicas.iCasasVlr, True))
                    End If
                    dLiq = 0
                    ' Clearing _bMudou here skips the detail-panel refresh at the end of the
                    ' method after a recompute.
                    _bCalc = False
                    _bMudou = False
                End If

            ElseIf ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.TRIBUTACAO Then 'Imposto

                ' Editing the tax rate recomputes ICMS, except for tax codes "F" and "I", whose
                ' ICMS is left as it was.
                sTipo = Almevik.ProPublicas.GetCodTab(ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("TRIBUTADO").Value, "TRIBUTACAO", "", Nothing)

                If sTipo <> "F" AndAlso sTipo <> "I" Then

                    ' ICMS is net × rate / 100. The temporary TextBox exists only so
                    ' FormatVal.Valor can format the value before it goes back into the cell.
                    tbTemp.Text = objAUX.FormatDec((ProdutoNotaDataGridView.CurrentRow.Cells("LIQUIDO").Value *
                        ProdutoNotaDataGridView.Rows(iLin).Cells("TRIBUTACAO").Value) / 100, Almevik.ProPublicas.iCasasVlr, True)

                    ' A positive PERREDUCAO lowers the ICMS by that percentage. For example, net
                    ' 200 at rate 18 gives 36.00, and a reduction of 50 gives 36.00 − 18.00 =
                    ' 18.00, formatted to 4 places first.
                    If ProdutoNotaDataGridView.CurrentRow.Cells("PERREDUCAO").Value <> "" AndAlso
                        ProdutoNotaDataGridView.CurrentRow.Cells("PERREDUCAO").Value > 0 Then

                        dPerc = Convert.ToDecimal(tbTemp.Text)
                        dPerc = (ProdutoNotaDataGridView.CurrentRow.Cells("PERREDUCAO").Value *
                                dPerc) / 100
                        dPerc = Convert.ToDecimal(tbTemp.Text) - dPerc
                        tbTemp.Text = objAUX.FormatDec(dPerc, 4, True)

                    End If

                    FormatVal.Valor(Nothing, tbTemp, True, Almevik.ProPublicas.iCasasVlr)

                    ProdutoNotaDataGridView.Rows(iLin).Cells("ICMS").Value = Convert.ToDecimal(tbTemp.Text)

                End If

                _bMudou = False

            ElseIf ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.LIQUIDO AndAlso _liquidAdjusted Then
                dLiq = _auxLiquid
                _liquidAdjusted = False
            End If

            ' Reached with _bMudou still set only when no branch above cleared it. In that case
            ' the detail panel is refreshed for the current row, but only if the grid is enabled.
            If _bMudou Then
                iLin = -1
                iLin = ProdutoNotaDataGridView.CurrentCell.RowIndex

                If ProdutoNotaDataGridView.Enabled Then AtualizaGridNota(iLin)
                _bMudou = False
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Calcula", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Computes two figures from the header boxes. The net amount is gross − item discount −
    ''' pass-through, written to VlrLiquidoTextBox. The total is that net − general discount +
    ''' substitution + substituted + other + IPI + freight, written to VlrTotalLabel.
    ''' </summary>
    Private Sub CalcLiquido()
        Dim dLiquido As Decimal
        dLiquido = 0

        Try

            ' Each box holds text such as "1.234,56"; dropping the dots and turning the comma into
            ' a point gives "1234.56", which Val reads with a point as the decimal separator. For
            ' example, gross 1.000,00 − discount 50,00 − pass-through 0 gives a net of 950,00.
            dLiquido = Val(VlrBrutoTextBox.Text.Replace(".", "").Replace(",", "."))
            dLiquido -= Val(VlrDescTextBox.Text.Replace(".", "").Replace(",", "."))
            dLiquido -= Val(VlrRepasseTextBox.Text.Replace(".", "").Replace(",", "."))

            VlrLiquidoTextBox.Text = objAUX.FormatDec(dLiquido, Almevik.ProPublicas.iCasasVlr, True)

            FormatVal.Valor(Nothing, VlrLiquidoTextBox, True, Almevik.ProPublicas.iCasasVlr)

            ' Continues from the unrounded net computed above rather than re-reading
            ' VlrLiquidoTextBox.
            dLiquido -= Val(DescGeralTextBox.Text.Replace(".", "").Replace(",", "."))
            dLiquido += Val(VlrSubsTextBox.Text.Replace(".", "").Replace(",", "."))
            dLiquido += Val(SubstituidoTextBox.Text.Replace(".", "").Replace(",", "."))
            dLiquido += Val(VlrOutrosTextBox.Text.Replace(".", "").Replace(",", "."))
            dLiquido += Val(VlrIPITextBox.Text.Replace(".", "").Replace(",", "."))
            dLiquido += Val(FreteNotaTextBox.Text.Replace(".", "").Replace(",", "."))

            VlrTotalLabel.Text = objAUX.FormatDec(dLiquido, Almevik.ProPublicas.iCasasVlr, True)

            FormatVal.Valor(Nothing, VlrTotalLabel.Text, 15, Almevik.ProPublicas.iCasasVlr)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CalcLiquido", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns three sums over every grid row through the ByRef arguments: total ICMS over all
    ''' rows, taxable base over rows whose code is neither "F" nor "I", and exempt amount over "I"
    ''' rows. "F" rows add only their ICMS.
    ''' </summary>
    Private Sub CalculaBaseICMS(ByRef dBase As Decimal,
                                ByRef dIcms As Decimal,
                                ByRef dIsento As Decimal)

        Dim sTipo As String = String.Empty

        Try

            ' The outputs are zeroed first so that nothing the caller passes in is added to. An
            ' exception part way leaves the partial sums in place.
            dBase = 0
            dIcms = 0
            dIsento = 0

            For iAux As Integer = 0 To ProdutoNotaDataGridView.Rows.Count - 1

                dIcms += Convert.ToDecimal(ProdutoNotaDataGridView.Rows(iAux).Cells("ICMS").Value)

                sTipo = Almevik.ProPublicas.GetCodTab(ProdutoNotaDataGridView.Rows(iAux).Cells("TRIBUTADO").Value, "TRIBUTACAO", "", Nothing)
                sTipo = sTipo.ToUpper

                If sTipo <> "F" AndAlso
                   sTipo <> "I" Then

                    dBase += Convert.ToDecimal(ProdutoNotaDataGridView.Rows(iAux).Cells("LIQUIDO").Value)

                End If

                If sTipo = "I" Then dIsento += Convert.ToDecimal(ProdutoNotaDataGridView.Rows(iAux).Cells("LIQUIDO").Value)

            Next
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CalculaBaseICMS", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the invoice picked in the search form, draws and fills its header, then reads its
    ''' items into _dtNotaProd and shows them with PreencheProdutoNota.
    ''' </summary>
    Private Sub CarregaProduto()
        Dim sAux As String = String.Empty

        Try

            _drNota = _frmPesquisa.drNota

            _relatedCode = _drNota("COD_RELACIONA").ToString

            Desenhar()
            PreencheNota(_drNota)

            _dtNotaProd = New DataTable

            ' Types "R" and "T" also bind the invoice IDE_NOTA, while "V" binds only store, number
            ' and dates. For any other type the parameter collection is left as it was.
            Select Case _sTipoOper
                Case "R", "T"
                    With _oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODLOJA", _sCodLoja)
                        .AddWithValue("@IDENOTA", _drNota("IDE_NOTA").ToString.Trim)
                        .AddWithValue("@NRONOTA", _drNota("NRO_NOTA").ToString.Trim)
                        .AddWithValue("@DTAHRANOTA", _oData.DToST(_drNota("DTA_HRA_NOTA").ToString.Trim, False))
                        .AddWithValue("@DTAEMISSAO", _oData.DToST(_drNota("DTA_EMISSAO").ToString.Trim, False))
                    End With
                Case "V"
                    With _oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODLOJA", _sCodLoja)
                        .AddWithValue("@NRONOTA", _drNota("NRO_NOTA").ToString.Trim)
                        .AddWithValue("@DTAHRANOTA", _oData.DToST(_drNota("DTA_HRA_NOTA").ToString.Trim, False))
                        .AddWithValue("@DTAEMISSAO", _oData.DToST(_drNota("DTA_EMISSAO").ToString.Trim, False))
                    End With
            End Select

            ' As in AtuProd, type "T" queries with "N" as the movement type.
            If _sTipoOper = "T" Then
                _oComando.CommandText = CommandSped.SelectProdutoNota(_sTipoOper, _relatedCode, "N", _sTipoRel)
            Else
                _oComando.CommandText = CommandSped.SelectProdutoNota(_sTipoOper, _relatedCode, _sTipoOper, _sTipoRel)
            End If

            If _adoSql.GenericReadSql(_dtNotaProd, _oComando, "Nota Produto", Nothing, True) AndAlso
                _dtNotaProd.Rows.Count > 0 Then

                Call PreencheProdutoNota()

            Else
                'Confere se tem entrada com o mesmo relaciona de saida para notas cupom
                _oComando.CommandText = CommandSped.SelectProdutoNota(_sTipoOper, _relatedCode, "N", _sTipoRel)

                If _adoSql.GenericReadSql(_dtNotaProd, _oComando, "Nota Produto", Nothing, True) AndAlso
                   _dtNotaProd.Rows.Count > 0 Then
                    Call PreencheProdutoNota()
                    _sTipoOper = "N"
                Else
                    'Confere se tem saida com o mesmo relaciona de saida para notas cupom
                    If _frmPesquisa.sTipoRel = "C" Then
                        _oComando.CommandText = CommandSped.SelectProdutoNota1(_sTipoOper, _relatedCode, "N", _sTipoRel)

                        If _adoSql.GenericReadSql(_dtNotaProd, _oComando, "Nota Produto", Nothing, True) AndAlso
                           _dtNotaProd.Rows.Count > 0 Then
                            Call PreencheProdutoNota()
                            _sTipoOper = "N"
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CarregaProduto", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Copies every header text box into _strNota as numbers, using the same dot and comma
    ''' conversion as CalcLiquido, then derives three percentages and the bDados flag.
    ''' </summary>
    Private Sub CarregaValores()
        Try

            _strNota.dBruto = Val(VlrBrutoTextBox.Text.Replace(".", "").Replace(",", "."))
            _strNota.dDescPro = Val(VlrDescTextBox.Text.Replace(".", "").Replace(",", "."))
            _strNota.dRepasse = Val(VlrRepasseTextBox.Text.Replace(".", "").Replace(",", "."))
            _strNota.dLiquido = Val(VlrLiquidoTextBox.Text.Replace(".", "").Replace(",", "."))
            _strNota.dDescGeral = Val(DescGeralTextBox.Text.Replace(".", "").Replace(",", "."))
            _strNota.dSubstituicao = Val(VlrSubsTextBox.Text.Replace(".", "").Replace(",", "."))
            _strNota.dSubstituido = Val(SubstituidoTextBox.Text.Replace(".", "").Replace(",", "."))
            _strNota.dOutros = Val(VlrOutrosTextBox.Text.Replace(".", "").Replace(",", "."))
            _strNota.IpiAmount = Val(VlrIPITextBox.Text.Replace(".", "").Replace(",", "."))
            _strNota.dFrete = Val(FreteNotaTextBox.Text.Replace(".", "").Replace(",", "."))
            _strNota.dBaseIcms = Val(RetidoTextBox.Text.Replace(".", "").Replace(",", "."))
            _strNota.dTotal = Val(VlrTotalLabel.Text.Replace(".", "").Replace(",", "."))

            ' The general discount percent is discount × 100 / gross, rounded to 2 places. For
            ' example, 50 against 1000 gives 5.00.
            If Val(VlrDescTextBox.Text.Replace(".", "").Replace(",", ".")) > 0 Then
                _strNota.dPercGeral = Val(VlrDescTextBox.Text.Replace(".", "").Replace(",", "."))
                _strNota.dPercGeral = objAUX.FormatDec((_strNota.dPercGeral * 100) /
                                    _strNota.dBruto, 2, True)
            Else
                _strNota.dPercGeral = 0
            End If

            ' The substitution percent is taken against the net amount, and the percentage in the
            ' next block is taken against the total label.
            If Val(VlrSubsTextBox.Text.Replace(".", "").Replace(",", ".")) > 0 Then
                _strNota.dPerSubs = Val(VlrLiquidoTextBox.Text.Replace(".", "").Replace(",", "."))
                _strNota.dPerSubs = objAUX.FormatDec((Val(VlrSubsTextBox.Text.Replace(".", "").Replace(",", ".")) * 100) /
                                _strNota.dPerSubs, 2, True)
            Else
                _strNota.dPerSubs = 0
            End If

            If Val(VlrRepasseTextBox.Text.Replace(".", "").Replace(",", ".")) > 0 Then
                _strNota.dPerRepasse = Val(VlrTotalLabel.Text.Replace(".", "").Replace(",", "."))
                _strNota.dPerRepasse = objAUX.FormatDec((Val(VlrRepasseTextBox.Text.Replace(".", "").Replace(",", ".")) * 100) /
                                    _strNota.dPerRepasse, 2, True)
            Else
                _strNota.dPerRepasse = 0
            End If

            With _strNota
                ' bDados is set when any listed amount is nonzero; dSubstituido, dBaseIcms and
                ' dTotal do not count toward it.
                _strNota.bDados = (.dBruto <> 0 OrElse
                                   .dDescPro <> 0 OrElse
                                   .dRepasse <> 0 OrElse
                                   .dLiquido <> 0 OrElse
                                   .dDescGeral <> 0 OrElse
                                   .dSubstituicao <> 0 OrElse
                                   .dOutros <> 0 OrElse
                                   .IpiAmount <> 0 OrElse
                                   .dLiquido <> 0 OrElse
                                   .dFrete <> 0)

            End With

            ' A positive "other" amount is written back to its box in the standard value format.
            If _strNota.dOutros > 0 Then
                VlrOutrosTextBox.Text = objAUX.FormatDec(_strNota.dOutros, Almevik.ProPublicas.iCasasVlr, True)
                FormatVal.Valor(Nothing, OutrosTextBox, True, Almevik.ProPublicas.iCasasVlr)
            End If

            If _strNota.dSubstituicao > 0 AndAlso
                Val(VlrSubsTextBox.Text.Replace(".", "").Replace(",", ".")) = 0 Then
                VlrSubsTextBox.Text = objAUX.FormatDec(_strNota.dSubstituicao, Almevik.ProPublicas.iCasasVlr, True)
                FormatVal.Valor(Nothing, SubstituicaoTextBox, True, Almevik.ProPublicas.iCasasVlr)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CarregarValores", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
