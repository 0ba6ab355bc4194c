' Recalculates the price and discount columns of a product grid row after its quantity or discount
' percentage is edited, and normalizes what is typed into the quantity, value and discount text
' boxes. The cell handler does nothing unless _bF6 is True, and it branches on column 7. Rows
' whose column 7 is not "T" are repriced when column 14 or column 20 is edited. Rows marked "T"
' get only a quantity branch, which forces the quantity negative. The discount path undoes any
' trade value held in _strOrcamento.dVLR_TROCA first and applies it again afterwards, and every
' full recalculation ends with VerificaGrid(False, False, False).
Imports Conexao.ConexaoBanco
Imports System.Data.SqlClient
Imports TorneRia
Imports Almevik
Imports Conexao
Imports Auxiliares
Imports Quitacao
Imports MsgBox
Imports System.Object
Imports Assistência_Técnica

Partial Public Class FormAtendimento
    Inherits System.Windows.Forms.Form


#Region "Variaveis"

#End Region

    ''' <summary>
    ''' Reads the row and column from ProdutoDataGridView.CurrentCell rather than from e. Any
    ''' exception is shown in a message box, and cells already written before the failure keep their
    ''' new values.
    ''' </summary>
    Private Sub ProdutoDataGridView_CellValidated(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ProdutoDataGridView.CellValidated

        Dim indiceLinha As Integer = -1
        Dim indiceColuna As Integer = -1
        Dim dDescDigitado As Decimal = 0
        Dim dQtd As Decimal = 0
        Dim dVlrBruto As Decimal = 0
        Dim dVlrDesc As Decimal = 0
        Dim dVlrLiq As Decimal = 0
        Dim dVlrRepasPag As Decimal = 0
        Dim dPerAcre As Decimal = 0
        Dim dPerDesc As Decimal = 0
        Dim dPercDesc As Decimal = 0
        Dim oMsg As New SMessages
        Dim bRetorno As Boolean = False
        Dim dttem As New DataTable
        Dim drVend As DataRow()
        Dim dtmaster As New DataTable
        Try
            ' The whole handler is skipped unless _bF6 is True.
            If Not _bF6 Then
                Exit Sub
            End If
            indiceLinha = ProdutoDataGridView.CurrentCell.RowIndex
            indiceColuna = ProdutoDataGridView.CurrentCell.ColumnIndex
            With ProdutoDataGridView.Rows(indiceLinha)
                ' This branch needs the grid enabled, the current cell selected and column 7 not
                ' equal to "T". Rows marked "T" fall to the ElseIf below, which handles only
                ' column 14.
                If ProdutoDataGridView.Enabled AndAlso ProdutoDataGridView.CurrentRow.Cells(indiceColuna).Selected AndAlso
                .Cells(7).Value <> "T" Then
                    Select Case indiceColuna
                        Case 14
                            ' Only a cell still in edit mode is recalculated, so values the code
                            ' writes after editing has ended do not trigger repricing again.
                            If Not .Cells(indiceColuna).IsInEditMode Then
                                Exit Sub
                            End If
                            'Verifica a qtde
                            If Not IsNumeric(.Cells(indiceColuna).Value) OrElse .Cells(indiceColuna).Value < 0 Then
                                ' A non-numeric or negative quantity becomes 1, and one above
                                ' _dQtdConfig is capped: with a cap of 100, 500 becomes 100. Zero
                                ' is let through and reaches the zero-quantity branch below.
                                .Cells(indiceColuna).Value = 1
                            ElseIf Convert.ToDecimal(.Cells(indiceColuna).Value) > _dQtdConfig Then
                                .Cells(indiceColuna).Value = _dQtdConfig
                            End If
                            ' The stock check runs only when _bSemEstoque is set or column 60 is
                            ' "S". _bAutori is reset before being passed in, and a failed check
                            ' puts the quantity back to 1.
                            If _bSemEstoque OrElse .Cells(60).Value = "S" Then
                                _bAutori = False
                                If Not FuncoesClass.VerificaEstoque(CDec(.Cells(indiceColuna).Value), ProPublicas.sUser, NroVendaTextBox.Text.Trim, CDec(.Cells(8).Value),
                                            CStr(.Cells(60).Value), CStr(.Cells(2).Value), CStr(.Cells(3).Value), _oComandoLocal, False, _bSemEstPsi, _bAutori) Then
                                    .Cells(indiceColuna).Value = 1
                                End If
                            End If
                            dQtd = Convert.ToDecimal(.Cells(indiceColuna).Value)
                            dVlrBruto = CDec(.Cells(12).Value)
                            dVlrRepasPag = 0
                            'Verifica se tem repasse.
                            If Not .Cells(17).Value Is Nothing AndAlso .Cells(17).Value <> String.Empty Then
                                'Calcular o valor do repasse do pagamento do produto.
                                If Not .Cells(29).Value Is Nothing AndAlso .Cells(29).Value > 0 Then
                                    dVlrRepasPag = CDec(.Cells(29).Value)
                                End If
                            End If
                            ' dVlrLiq, passed into this call, is the value later written to
                            ' columns 15 and 30.
                            FuncoesClass.AcertaValoresItem(dVlrBruto - dVlrRepasPag, dQtd, dVlrLiq, Nothing, Nothing, Nothing)
                            If dQtd > 0 Then
                                _strRetornoDesc = New Almevik.Desconto.strRetorno
                                ' Rtdsc002 gets columns 24 to 26, the gross price, the discount
                                ' type and the quantity. Its result fills columns 27 to 29 and
                                ' dVlrDesc. Each of columns 24, 25 and 26 is zeroed when its
                                ' paired column 27, 28 or 29 comes back as 0.
                                Desconto.Rtdsc002(.Cells(24).Value, .Cells(25).Value, .Cells(26).Value, 0, 0, dVlrBruto, CStr(_EnumTipoDesconto), dQtd, 0, _strRetornoDesc)
                                dVlrDesc = _strRetornoDesc.dVlDescTotal
                                .Cells(27).Value = _strRetornoDesc.dVlDesc1
                                .Cells(28).Value = _strRetornoDesc.dVlDesc2
                                .Cells(29).Value = _strRetornoDesc.dVlDesc3
                                If .Cells(27).Value = 0 Then
                                    .Cells(24).Value = 0
                                End If
                                If .Cells(28).Value = 0 Then
                                    .Cells(25).Value = 0
                                End If
                                If .Cells(29).Value = 0 Then
                                    .Cells(26).Value = 0
                                End If
                            Else
                                ' A zero quantity clears all three percentage and amount pairs, so
                                ' the totals below come out as zero.
                                .Cells(24).Value = 0.0
                                .Cells(27).Value = 0.0
                                .Cells(25).Value = 0.0
                                .Cells(28).Value = 0.0
                                .Cells(26).Value = 0.0
                                .Cells(29).Value = 0.0
                            End If
                            ' Column 21 is (27+28+29) times the quantity and column 22 is (27+28)
                            ' times the quantity, both rounded to iCasasVlr decimals.
                            .Cells(21).Value = objAUX.FormatDec((.Cells(27).Value + .Cells(28).Value + .Cells(29).Value) * dQtd, Almevik.ProPublicas.iCasasVlr, True)
                            .Cells(22).Value = objAUX.FormatDec((.Cells(27).Value + .Cells(28).Value) * dQtd, Almevik.ProPublicas.iCasasVlr, True)
                            ' Column 19 is column 21 as a percentage of gross times quantity. For
                            ' example, column 21 at 6 with gross 10 and quantity 3 gives 600/30 =
                            ' 20.
                            dPerAcre = .Cells(21).Value * 100
                            If dQtd > 0 Then
                                dPerAcre = (dPerAcre / (dVlrBruto * dQtd))
                            Else
                                dPerAcre = 0
                            End If
                            .Cells(19).Value = objAUX.FormatDec(dPerAcre, 2, True)
                            ' Column 20 leaves column 29 out of both the amount and the base.
                            ' Column 22 at 3, gross 10, column 29 at 1 and quantity 3 give 300/27
                            ' ≈ 11.11.
                            dPerDesc = .Cells(22).Value * 100
                            If dQtd > 0 Then
                                dPerDesc = (dPerDesc / ((dVlrBruto - .Cells(29).Value) * dQtd))
                            Else
                                dPerDesc = 0
                            End If
                            .Cells(20).Value = objAUX.FormatDec(dPerDesc, 2, True)
                            ' DisplayBlankIfZero runs before columns 14, 15 and 30 are rewritten,
                            ' so those three always show formatted numbers.
                            FuncoesClass.DisplayBlankIfZero(ProdutoDataGridView.Rows(indiceLinha))
                            .Cells(14).Value = objAUX.FormatDec(dQtd, Almevik.ProPublicas.iCasasQtd, True)
                            .Cells(15).Value = objAUX.FormatDec(dVlrLiq, Almevik.ProPublicas.iCasasVlr, True)
                            ' Column 30 is the net value plus the per-unit amount that was
                            ' removed, times the quantity, minus the total discount from Rtdsc002.
                            .Cells(30).Value = objAUX.FormatDec(dVlrLiq + (dVlrRepasPag * dQtd) - dVlrDesc, 2, True)
                            VerificaGrid(False, False, False)
                        Case 20
                            ' A discount edit is ignored while the quantity in column 14 is zero,
                            ' which also keeps the percentage divisions in DescontoVda away from a
                            ' zero base.
                            If Not .Cells(indiceColuna).IsInEditMode OrElse .Cells(14).Value = 0 Then
                                Exit Sub
                            End If
                            'Verifica o Valor percentual de desconto
                            If Not IsNumeric(.Cells(indiceColuna).Value) OrElse .Cells(indiceColuna).Value < 0 Then
                                .Cells(indiceColuna).Value = 0
                            ElseIf .Cells(indiceColuna).Value >= 100 Then
                                MessageBox.Show(Me, "Desconto Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                .Cells(indiceColuna).Value = 0.0
                            End If
                            ' An applied trade value is undone first, so that the Troca call
                            ' further down spreads it over the new discounted values.
                            If _strOrcamento.dVLR_TROCA <> 0 AndAlso _bCalcTroca Then
                                DesfazTroca(False)
                            End If
                            dDescDigitado = Convert.ToDecimal(.Cells(indiceColuna).Value)
                            ' When column 26 is positive, any typed discount is refused. The trade
                            ' value is applied again and the handler exits without calling
                            ' VerificaGrid.
                            If dDescDigitado > 0 AndAlso .Cells(26).Value > 0 Then
                                MessageBox.Show(Me, "Produto em Promoção, Desconto Não Permitido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                .Cells(indiceColuna).Value = objAUX.FormatDec(0, 2, True)
                                If _strOrcamento.dVLR_TROCA <> 0 AndAlso Not _bCalcTroca Then
                                    Troca(_strOrcamento.dVLR_TROCA)
                                End If
                                Exit Sub
                            End If
                            ' Column 24 and column 27 are cleared so that DescontoVda starts from
                            ' no first-level discount.
                            .Cells(24).Value = 0.0
                            .Cells(27).Value = 0.0
                            ' The seller's rows for the current store are filtered by the row's
                            ' column 63. PER_LIMITADOR of the first match becomes dDescLimite, and
                            ' it stays 0 when nothing matches.
                            Dim dtVend As DataTable = FuncoesClass.DadosVendedor(Me, CStr(_drVendedor("COD_USUARIO_SISTEMA")), ProPublicas.sCodLoja)
                            _dDescEcf = 0
                            drVend = Nothing
                            Dim dDescLimite As Decimal = 0
                            'Valida no Select se existe resultados e apenas usa a primeira linha, pois a busca já é feita pela linha e não existe duas linhas do mesmo codigo de linha
                            drVend = dtVend.Select("COD_LINHA_PRODUTO = '" & .Cells(63).Value & "'")
                            If (Not drVend Is Nothing) AndAlso (drVend.Length > 0) Then
                                dDescLimite = drVend(0)("PER_LIMITADOR")
                            End If

                            'Adicionando dados na Datable
                            FuncoesClass.MontaDtProd(dtmaster)
                            dtmaster.Rows.Add(.Cells(2).Value, .Cells(3).Value, .Cells(58).Value, .Cells(59).Value, .Cells(55).Value, .Cells(56).Value)
                            Dim oRow As DataRow
                            oRow = dtmaster.Rows(0)
                            'Valida Alçada Maxima de desconto
                            bRetorno = FuncoesClass.PermiteDesconto(Me, oRow, _drVendedor, publica.oCliDataRow, _oComandoLocal, NroVendaTextBox.Text.Trim, False, String.Empty, dDescDigitado, dDescLimite, True)
                            If bRetorno AndAlso dDescDigitado > 0 Then
                                'Valida Margem de Lucro
                                bRetorno = FuncoesClass.DescontoMargem(Me, False, _oComandoLocal, NroVendaTextBox.Text.Trim, dDescDigitado, _bDescCusto, _dDescMargem, _sDescLinha, ProdutoDataGridView.Rows(indiceLinha))
                            End If
                            If bRetorno Then
                                FuncoesClass.DescontoVda(dDescDigitado, True, ProdutoDataGridView.Rows(indiceLinha), _strRetornoDesc, False, True, publica.oCliDataRow, Nothing, dPercDesc, dDescLimite, False, Nothing, Nothing)
                            Else
                                ' A refused discount only resets column 20 to 0. DescontoVda is
                                ' not called, so the columns cleared above stay cleared.
                                .Cells(indiceColuna).Value = objAUX.FormatDec("0", 2, True)
                            End If
                            'Existe troca, calcula o item como desconto
                            If _strOrcamento.dVLR_TROCA <> 0 AndAlso Not _bCalcTroca Then
                                Troca(_strOrcamento.dVLR_TROCA)
                            End If

                            VerificaGrid(False, False, False)

                    End Select
                ElseIf ProdutoDataGridView.Enabled AndAlso ProdutoDataGridView.CurrentRow.Cells(indiceColuna).Selected AndAlso
                    .Cells(7).Value = "T" AndAlso
                    indiceColuna = 14 AndAlso .Cells(indiceColuna).IsInEditMode Then
                    ' The quantity is forced negative. A non-numeric value becomes -1 and 5
                    ' becomes -5. Its size is then capped, so -500 with a cap of 100 becomes -100.
                    ' Zero stays 0.
                    If Not IsNumeric(.Cells(indiceColuna).Value) Then
                        .Cells(indiceColuna).Value = -1
                    ElseIf .Cells(indiceColuna).Value > 0 Then
                        .Cells(indiceColuna).Value = .Cells(indiceColuna).Value * (-1)
                    End If
                    If Convert.ToDecimal(.Cells(indiceColuna).Value) * -1 > _dQtdConfig Then
                        .Cells(indiceColuna).Value = _dQtdConfig * -1
                    End If
                    dQtd = Convert.ToDecimal(.Cells(indiceColuna).Value)
                    If dQtd > 0 Then
                        dQtd = dQtd * -1
                    End If
                    dVlrBruto = CDec(.Cells(12).Value)
                    dVlrRepasPag = 0
                    'Verifica se tem repasse.
                    If Not .Cells(17).Value Is Nothing AndAlso .Cells(17).Value <> String.Empty Then
                        'Calcular o valor do repasse do pagamento do produto.
                        If Not .Cells(29).Value Is Nothing AndAlso .Cells(29).Value > 0 Then
                            dVlrRepasPag = CDec(.Cells(29).Value)
                        End If
                    End If
                    FuncoesClass.AcertaValoresItem(dVlrBruto - dVlrRepasPag, dQtd, dVlrLiq, Nothing, Nothing, Nothing)
                    ' Rtdsc002 is not called here. Column 21 reuses the existing columns 27 to 29
                    ' times the positive size of the quantity, and dVlrDesc is its negation.
                    .Cells(21).Value = objAUX.FormatDec((.Cells(27).Value + .Cells(28).Value + .Cells(29).Value) * (dQtd * -1), Almevik.ProPublicas.iCasasVlr, True)
                    dPerAcre = .Cells(21).Value * 100
                    dVlrDesc = .Cells(21).Value * -1
                    If dQtd <> 0 Then
                        dPerAcre = (dPerAcre / (dVlrBruto * (dQtd * -1)))
                    Else
                        dPerAcre = 0
                    End If
                    ' Columns 22 and 20 copy columns 21 and 19, so both amount columns and both
                    ' percentage columns match on these rows.
                    .Cells(22).Value = .Cells(21).Value
                    .Cells(19).Value = objAUX.FormatDec(dPerAcre, 2, True)
                    .Cells(20).Value = .Cells(19).Value
                    FuncoesClass.DisplayBlankIfZero(ProdutoDataGridView.Rows(indiceLinha))
                    .Cells(14).Value = objAUX.FormatDec(dQtd, Almevik.ProPublicas.iCasasQtd, True)
                    .Cells(15).Value = objAUX.FormatDec(dVlrLiq, Almevik.ProPublicas.iCasasVlr, True)
                    ' Since dVlrDesc is minus column 21, column 30 comes out as the net value plus
                    ' column 21.
                    .Cells(30).Value = objAUX.FormatDec(dVlrLiq - dVlrDesc, 2, True)
                    VerificaGrid(False, False, False)
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "ErroProdutoDataGridView_CellValidated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Dispatches on the sender's Name in upper case. Each case handles one of the four text boxes
    ''' that share this Validated handler.
    ''' </summary>
    Private Sub ValidaCasas_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QtdTextBox.Validated, ValorTextBox.Validated, PerDescTotTextBox.Validated, PerDescTextBox.Validated

        Try
            Select Case sender.name.ToString.ToUpper
                Case "QTDTEXTBOX"
                    'Quantidade
                    If Not _drProd Is Nothing Then

                        ' The quantity is checked only when _drProd is set. Zero, negative or
                        ' non-numeric input becomes 1, and Exit Select skips the final formatting.
                        ' Input above _dQtdConfig is capped. BeginInvoke posts Select so that
                        ' focus returns after the Validated event has finished.
                        If Not IsNumeric(QtdTextBox.Text) OrElse Convert.ToDecimal(QtdTextBox.Text) <= 0 Then
                            QtdTextBox.Text = objAUX.FormatDec(1, Almevik.ProPublicas.iCasasQtd, True)
                            BeginInvoke(New MethodInvoker(AddressOf QtdTextBox.Select))
                            Exit Select
                        ElseIf Convert.ToDecimal(QtdTextBox.Text) > _dQtdConfig Then
                            QtdTextBox.Text = objAUX.FormatDec(_dQtdConfig, Almevik.ProPublicas.iCasasQtd, True)
                            BeginInvoke(New MethodInvoker(AddressOf QtdTextBox.Select))
                            QtdTextBox.SelectAll()
                        End If
                        ' Valid quantities are rewritten with iCasasQtd decimal places.
                        QtdTextBox.Text = objAUX.FormatDec(QtdTextBox.Text, Almevik.ProPublicas.iCasasQtd, True)

                    End If
                Case "PERDESCTEXTBOX"
                    'Percentual de Desconto
                    If PerDescTextBox.Text <> String.Empty _
                    AndAlso IsNumeric(PerDescTextBox.Text) _
                    AndAlso Convert.ToDecimal(PerDescTextBox.Text) >= 0 Then
                        Exit Sub
                    End If
                    PerDescTextBox.Text = objAUX.FormatDec(0, 2, True)
                    BeginInvoke(New MethodInvoker(AddressOf PerDescTextBox.Select))
                Case "PERDESCTOTTEXTBOX"
                    ' A disabled total-discount box is left untouched.
                    If PerDescTotTextBox.Enabled = False Then
                        Exit Sub
                    End If
                    'total
                    If _strOrcamento.dPER_DESCONTO > 0 Then
                        For i As Integer = 0 To ProdutoDataGridView.RowCount - 1
                            With ProdutoDataGridView.Rows(i)
                                If .Cells(25).Value > 0 Then
                                    PerDescTotTextBox.Text = objAUX.FormatDec(.Cells(25).Value, 2, True)
                                    PerDescTotTextBox.Select()
                                    PerDescTotTextBox.SelectAll()
                                    Exit For
                                End If
                            End With
                        Next i


                    Else
                        PerDescTotTextBox.Select()
                    End If
                Case "VALORTEXTBOX"
                    ' The value text box is handled entirely by Valor().
                    Valor()

            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ValidaCasas_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Entering an enabled grid with no rows sends focus to ProdutoTextBox, so the first product
    ''' gets typed there.
    ''' </summary>
    Private Sub ProdutoDataGridView_GotFocus(sender As Object, e As System.EventArgs) Handles ProdutoDataGridView.GotFocus

        Try

            If ProdutoDataGridView.Enabled AndAlso ProdutoDataGridView.RowCount = 0 Then
                ProdutoTextBox.Focus()
                ProdutoTextBox.Select()
                Exit Sub
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_GotFocus", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
