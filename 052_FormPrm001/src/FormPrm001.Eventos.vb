' Event handlers for a product promotion form: keys typed in ProdutoDataGridView are applied
' through a scratch TextBox and Valor, leaving a cell checks and formats its value, sets CHK and
' calls Valida and PreencheTela, and the other fields get focus colours, date checks and a
' discount pushed to every row. KeyPress and the CellLeave/Leave handler share _bSel, _bTrocou,
' _iPosicao and _sValor. Leaving a cell sets _bSel and _bTrocou, zeroes _iPosicao and clears
' _sValor. The next cell's first key then selects the whole old text so that typing replaces it,
' and on the quantity path it also records the old text in _sValor. Later keys place the caret
' from _iPosicao, which digits and commas count up and backspace counts down.
' QtdRadionButton_Leave warns when a quantity promotion table already exists and puts back the
' radio that matches the loaded promotion.
Imports Auxiliares
Imports Auxiliares.FormatVal
Imports Almevik

Partial Public Class FormPrm001
    Inherits System.Windows.Forms.Form

#Region " Campos Tela "

    Private Sub ProdutoDataGridView_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ProdutoDataGridView.KeyPress

        Dim iCol As Integer = -1
        ' The grid never gets an editing control, so a new TextBox is built for each key to carry
        ' the cell text, caret and selection into Valor; its final Text is copied back to the
        ' cell.
        Dim msk As TextBox = New TextBox()
        Dim sVal As String = String.Empty

        Try
            ' Mono raises KeyPress for the Enter that has just moved the grid to the next row: no typed value, and it
            ' would use up the new cell's first-key state (_bSel, _bTrocou) that CellLeave has just set.
            If e.KeyChar = ChrW(Keys.Enter) Then Exit Sub
            iCol = ProdutoDataGridView.CurrentCell.ColumnIndex
            ' Routing: quantity mode always takes the quantity path, and so does any column other
            ' than the discount or final price ones. Outside Linha mode, Desconto and Final_visual
            ' take the price path. In Linha mode, only ColunasLinha.Desconto does.
            If QtdRadionButton.Checked Then
                GoTo TRATAMENTO_QTD
            End If

            If (Not LinhaRadioButton.Checked) AndAlso (iCol = Colunas.Desconto OrElse iCol = Colunas.Final_visual) Then
                GoTo TRATAMENTO_PRECO
            End If

            If LinhaRadioButton.Checked AndAlso iCol = ColunasLinha.Desconto Then
                GoTo TRATAMENTO_PRECO
            End If

            GoTo TRATAMENTO_QTD

TRATAMENTO_PRECO:

            '*** Trata Campo Preço
            If PrecoFinalRadioButton.Checked AndAlso iCol = Colunas.Final_visual Then

                ' Reached only with PrecoFinalRadioButton checked in the Final_visual column; with
                ' Indice selected, msk stays empty and the key changes nothing.
                msk.Text = CType((ProdutoDataGridView.Rows(ProdutoDataGridView.CurrentRow.Index).Cells(iCol).Value), String)

                ' Verifica Valação Pela Dir.
                If _bTrocou Then
                    ' Here the select-all runs before the _bSel/caret setup below, so in the
                    ' non-_bSel case that setup replaces it with a caret position; the discount
                    ' branch runs it after instead.
                    msk.SelectAll()
                    _bTrocou = False
                End If

                ' First key in this cell: SelectionStart is still 0 on the new box, so the
                ' selection spans the whole old value and the typed key replaces it rather than
                ' adding to it.
                If _bSel Then
                    If ProdutoDataGridView.CurrentRow.Cells(iCol).Value IsNot Nothing Then
                        msk.SelectionLength = ProdutoDataGridView.CurrentRow.Cells(iCol).Value.ToString.Length
                    Else
                        msk.SelectionLength = 0
                    End If

                    _bSel = False
                Else
                    ' Later keys: with no comma yet the caret goes to the end of the text; once a
                    ' comma exists it goes to the position counted in _iPosicao.
                    msk.SelectionLength = 0
                    If msk.Text.IndexOf(",") < 0 Then
                        msk.SelectionStart = msk.Text.Length
                    Else
                        msk.SelectionStart = _iPosicao
                    End If
                End If

                ' Valor receives the key event, the box and the decimal count for values; its
                ' result is whatever msk.Text holds afterwards.
                Valor(e, msk, False, ProPublicas.iCasasVlr)

                ' _iPosicao follows the caret by counting keys, not by reading it back. Example:
                ' after a cell leave it is 0; "5" makes it 1, "," makes it 2, and a backspace
                ' makes it 1 again. Other keys leave it unchanged.
                If e.KeyChar = Chr(8) Then
                    _iPosicao -= 1
                ElseIf Char.IsNumber(e.KeyChar) OrElse e.KeyChar = Chr(44) Then
                    _iPosicao += 1
                End If

                ' Keeps the caret index valid when backspaces outnumber the keys typed since the
                ' cell was entered.
                If _iPosicao < 0 Then
                    _iPosicao = 0
                End If
            ElseIf DescontoRadioButton.Checked AndAlso
                (((Not LinhaRadioButton.Checked) AndAlso iCol = Colunas.Desconto) OrElse (LinhaRadioButton.Checked AndAlso iCol = ColunasLinha.Desconto)) Then

                ' Discount column, in either column layout: same steps as the final price branch,
                ' except that _bTrocou's select-all comes last here.
                msk.Text = CType((ProdutoDataGridView.Rows(ProdutoDataGridView.CurrentRow.Index).Cells(iCol).Value), String)

                ' Verifica Valação Pela Dir.
                If _bSel Then
                    If ProdutoDataGridView.CurrentRow.Cells(iCol).Value IsNot Nothing Then
                        msk.SelectionLength = ProdutoDataGridView.CurrentRow.Cells(iCol).Value.ToString.Length
                    Else
                        msk.SelectionLength = 0
                    End If

                    _bSel = False
                Else
                    msk.SelectionLength = 0
                    If msk.Text.IndexOf(",") < 0 Then
                        msk.SelectionStart = msk.Text.Length
                    Else
                        msk.SelectionStart = _iPosicao
                    End If
                End If

                ' Running after the caret setup, this select-all wins, so right after a cell
                ' change the whole text is selected whatever _bSel says.
                If _bTrocou Then
                    msk.SelectAll()
                    _bTrocou = False
                End If

                Valor(e, msk, False, ProPublicas.iCasasVlr)

                If e.KeyChar = Chr(8) Then
                    _iPosicao -= 1
                ElseIf Char.IsNumber(e.KeyChar) OrElse e.KeyChar = Chr(44) Then
                    _iPosicao += 1
                End If

                If _iPosicao < 0 Then
                    _iPosicao = 0
                End If

            End If

            ' An empty result is never written, so the cell keeps its old value when nothing is
            ' left in the box.
            If msk.Text = String.Empty Then
                GoTo SAI
            End If

            '*** Remove máscara se algo foi digitado
            ProdutoDataGridView.Rows(ProdutoDataGridView.CurrentRow.Index).Cells(iCol).Value = msk.Text

            GoTo SAI

TRATAMENTO_QTD:

            '*** Verifica Se Grid Mexe
            If (Not QtdRadionButton.Checked OrElse iCol <> Colunas.Compre) AndAlso
                iCol <> Colunas.Pague AndAlso
                iCol <> Colunas.Final_visual AndAlso
                iCol <> Colunas.Desconto Then
                ' Keys are swallowed except in Pague, Final_visual and Desconto, and in Compre
                ' only while QtdRadionButton is checked.
                e.Handled = True
                GoTo SAI
            End If

            msk.Text = CType((ProdutoDataGridView.Rows(ProdutoDataGridView.CurrentRow.Index).Cells(iCol).Value), String)

            ' Verifica Valação Pela Dir.
            If _bTrocou Then
                msk.SelectAll()
                _bTrocou = False
            End If
            If _bSel Then
                ' The text before the first key is kept so that the cell-leave handler can tell
                ' whether the value really changed before it calls Valida.
                _sValor = ProdutoDataGridView.CurrentRow.Cells(iCol).Value
                If ProdutoDataGridView.CurrentRow.Cells(iCol).Value IsNot Nothing Then
                    msk.SelectionLength = ProdutoDataGridView.CurrentRow.Cells(iCol).Value.ToString.Length
                Else
                    msk.SelectionLength = 0
                End If

                _bSel = False
            Else
                msk.SelectionLength = 0
                If msk.Text.IndexOf(",") < 0 Then
                    msk.SelectionStart = msk.Text.Length
                Else
                    msk.SelectionStart = _iPosicao
                End If
            End If

            ' The decimal count depends on the column: the quantity count for Compre and Pague,
            ' the value count for the final price, and 2 for the discount.
            If iCol = Colunas.Compre OrElse iCol = Colunas.Pague Then
                Valor(e, msk, False, ProPublicas.iCasasQtd)
            ElseIf iCol = Colunas.Final_visual Then
                Valor(e, msk, False, ProPublicas.iCasasVlr)
            ElseIf iCol = Colunas.Desconto Then
                Valor(e, msk, False, 2)
            End If

            If e.KeyChar = Chr(8) Then
                _iPosicao -= 1
            ElseIf Char.IsNumber(e.KeyChar) OrElse e.KeyChar = Chr(44) Then
                _iPosicao += 1
            End If

            If _iPosicao < 0 Then
                _iPosicao = 0
            End If

            If msk.Text = String.Empty Then
                GoTo SAI
            End If

            '*** Remove máscara se algo foi digitado
            ProdutoDataGridView.Rows(ProdutoDataGridView.CurrentRow.Index).Cells(iCol).Value = msk.Text

            GoTo SAI

SAI:
        Catch ex As Exception
            ' Any exception is shown to the user and the key is left as Valor handled it; nothing
            ' is rethrown.
            MessageBox.Show(ex.Message, "Erro ProdutoDataGridView_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ' The grid is edited through KeyPress alone (EditProgrammatically, and nothing calls BeginEdit):
    ' Mono opens an editing box on a typed key all the same, which would take the keys after the first.
    Private Sub ProdutoDataGridView_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles ProdutoDataGridView.CellBeginEdit
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Paints the listed box CornflowerBlue on focus. Campos_Validating paints it White again as
    ''' focus leaves. Both set BackColor on sender through late binding.
    ''' </summary>
    Private Sub Campos_GotFocus(sender As Object, e As System.EventArgs) Handles PercTextBox.GotFocus, DescricaoTextBox.GotFocus, InicioMaskedTextBox.GotFocus, FinalMaskedTextBox.GotFocus, Tabela1TextBox.GotFocus, Tabela2TextBox.GotFocus
        Try
            sender.BackColor = Color.CornflowerBlue
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_GotFocus", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Never cancels validation, so focus always moves on; it only resets the colour.
    ''' </summary>
    Private Sub Campos_Validating(sender As Object, e As System.EventArgs) Handles PercTextBox.Validating, DescricaoTextBox.Validating, InicioMaskedTextBox.Validating, FinalMaskedTextBox.Validating, Tabela1TextBox.Validating, Tabela2TextBox.Validating
        Try
            sender.BackColor = Color.White
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_Validating", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Several of these controls also raise Campos_GotFocus, and both handlers run for them. The
    ''' date boxes select their whole text, and every listed control calls VerificaCampo on focus.
    ''' </summary>
    Private Sub MaskedTextBox_GotFocus(sender As System.Object, e As System.EventArgs) Handles MultilojaRadioButton.GotFocus, LojaRadioButton.GotFocus, InicioMaskedTextBox.GotFocus, FinalMaskedTextBox.GotFocus, NaoRadioButton.GotFocus, SimRadioButton.GotFocus, PercTextBox.GotFocus, IndiceRadioButton.GotFocus, DescontoRadioButton.GotFocus, PrecoFinalRadioButton.GotFocus, DescricaoTextBox.GotFocus
        Try

            If sender.name = "InicioMaskedTextBox" OrElse sender.name = "FinalMaskedTextBox" Then
                sender.SelectAll()
            ElseIf sender.name = "PercTextBox" Then
            End If

            VerificaCampo()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro MaskedTextBox_GotFocus", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub MaskedTextBox_Validated(sender As System.Object, e As System.EventArgs) Handles InicioMaskedTextBox.Validated, FinalMaskedTextBox.Validated
        Try

            ' Slashes are stripped and the rest trimmed, so a box that holds only its slashes and
            ' blanks counts as empty and skips the date check.
            If Trim(sender.Text.Replace("/", "")) <> String.Empty Then
                If Not objDATA.ValidaData(sender.Text) Then
                    MessageBox.Show("Data Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    ' Select is posted with BeginInvoke so that it runs after the focus change
                    ' that raised Validated has finished. A direct call inside the handler would
                    ' race with that change.
                    BeginInvoke(New MethodInvoker(AddressOf sender.Select))
                End If
            End If

            ' The range check runs only when the end date is left, and only when both boxes hold
            ' something; it warns but leaves focus where it went.
            If sender.name = "FinalMaskedTextBox" Then
                If Trim(InicioMaskedTextBox.Text.Replace("/", "")) <> String.Empty AndAlso
                    Trim(FinalMaskedTextBox.Text.Replace("/", "")) <> String.Empty Then
                    If objDATA.CToD(InicioMaskedTextBox.Text) > objDATA.CToD(FinalMaskedTextBox.Text) Then
                        MessageBox.Show(Me, "Data Final Menor Que Data Inicial !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro MaskedTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub ProdutoDataGridView_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProdutoDataGridView.Sorted
        Dim iLinha As Integer = -1

        Try
            iLinha = ProdutoDataGridView.CurrentRow.Index

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Checks and formats the percentage, then, after a Yes, applies it as the discount of every
    ''' grid row and recomputes each final price.
    ''' </summary>
    Private Sub PercTextBox_Validated(sender As Object, e As System.EventArgs) Handles PercTextBox.Validated
        Dim dIndice As Decimal = 0
        Dim dValor As Decimal = 0

        Try

            ' Val reads only a dot as the decimal separator, so the comma is swapped first: "12,5"
            ' gives 12.5. With _bRenvotra on, a value below the loaded promotion's PER_INDICE is
            ' refused and the stored one is put back.
            If _bRenvotra AndAlso
                (_drPromo IsNot Nothing AndAlso Convert.ToDecimal(_drPromo.Item("PER_INDICE")) > Val(PercTextBox.Text.Replace(",", "."))) Then
                MessageBox.Show(Me, "Informe Desconto Maior ou Igual ao Anterior !", "Informação", MessageBoxButtons.OK, MessageBoxIcon.Information)
                PercTextBox.Text = objAUX.FormatDec(CType(_drPromo.Item("PER_INDICE"), String), 2, True)
            End If

            ' Valor is called without a key event and with True, on the whole box text, using 2
            ' decimals.
            Valor(Nothing, PercTextBox, True, 2)

            dIndice = Val(PercTextBox.Text.Replace(",", "."))

            ' AndAlso short-circuits, so the Yes/No question (default No) appears only when the
            ' text differs from the last applied _sPerInd, Indice mode is on and the value is not
            ' negative.
            If _sPerInd <> PercTextBox.Text AndAlso IndiceRadioButton.Checked AndAlso dIndice >= 0 AndAlso
                MessageBox.Show(Me, "Confirma Alteração de Desconto para " & objAUX.FormatDec(dIndice.ToString(), 2, True) & "% de TODOS Produtos Marcados ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

                ' Every row is rewritten, whatever its current Sel value.
                For iPos As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                    With ProdutoDataGridView.Rows(iPos)
                        dValor = 0
                        .Cells(Colunas.Desconto).Value = Convert.ToDecimal(objAUX.FormatDec(dIndice.ToString(), 2, True))
                        ' Final = venda minus dIndice percent of venda; with venda 50 and 10%, 50
                        ' - 5 = 45. The same value goes to both Final_visual and Final.
                        dValor = CType(.Cells(Colunas.venda).Value - ((.Cells(Colunas.venda).Value * dIndice) / 100), Decimal)
                        .Cells(Colunas.Final_visual).Value = Convert.ToDecimal(objAUX.FormatDec(dValor.ToString(), 2, True))
                        .Cells(Colunas.Final).Value = Convert.ToDecimal(objAUX.FormatDec(dValor.ToString(), 2, True))
                        ' Sel is set only when the price actually drops, so 0% clears it on every
                        ' row.
                        .Cells(Colunas.Sel).Value = dValor < .Cells(Colunas.venda).Value
                    End With
                Next

                ' Recorded only after a Yes, so a No asks again at the next validation, and a
                ' repeat with the same text does not ask.
                _sPerInd = PercTextBox.Text

                ProdutoDataGridView.Refresh()
                ' Repaints the rewritten rows at once, before control returns to the focus change.
                Application.DoEvents()

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro PercTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ' Runs as the current cell or the grid is left, where .NET raises CellValidated. Mono raises CellValidated only when
    ' an edit is committed, which this grid never has: as the current cell moves (by Enter, a click or code) it raises
    ' CellLeave, and as the focus goes (F12 and F4 select their buttons) only Leave.
    Private Sub ProdutoDataGridView_CellValidated(sender As Object, e As System.EventArgs) Handles ProdutoDataGridView.CellLeave, ProdutoDataGridView.Leave
        Dim _iLinha As Integer = -1
        Dim _iColuna As Integer = -1
        Dim msk As TextBox = New TextBox()

        Try
            ' A disabled or empty grid is left alone, and then the shared first-key state is not
            ' reset either.
            If ProdutoDataGridView.Enabled AndAlso ProdutoDataGridView.Rows.Count > 0 Then

                _iLinha = ProdutoDataGridView.CurrentRow.Index
                _iColuna = ProdutoDataGridView.CurrentCell.ColumnIndex
                ' Tells the next KeyPress to select the whole text of the cell it lands in.
                _bTrocou = True

                ' Linha mode checks only its discount column and formats it; PreencheTela is not
                ' called here.
                If LinhaRadioButton.Checked Then
                    If _iColuna = ColunasLinha.Desconto Then

                        ' Discounts are capped at 99.99. The cap itself leaves CHK as it was, 0
                        ' makes CHK follow EcommCheckBox, and any other value marks the row.
                        If ProdutoDataGridView.Rows(_iLinha).Cells(_iColuna).Value > 99.99 Then
                            ProdutoDataGridView.Rows(_iLinha).Cells(_iColuna).Value = 99.99
                        ElseIf ProdutoDataGridView.Rows(_iLinha).Cells(_iColuna).Value = 0 Then
                            ProdutoDataGridView.Rows(_iLinha).Cells("CHK").Value = EcommCheckBox.Checked
                        Else
                            ProdutoDataGridView.Rows(_iLinha).Cells("CHK").Value = True
                        End If

                        msk.Text = CType((ProdutoDataGridView.Rows(_iLinha).Cells(_iColuna).Value), String)
                        Valor(Nothing, msk, True, 2)
                        ' The value goes back as text here, whereas the other paths store a
                        ' Decimal.
                        ProdutoDataGridView.Rows(_iLinha).Cells(_iColuna).Value = msk.Text
                    End If
                Else
                    If _iColuna = Colunas.Desconto OrElse _iColuna = Colunas.Final_visual Then

                        If Not QtdRadionButton.Checked Then

                            msk.Text = CType((ProdutoDataGridView.Rows(_iLinha).Cells(_iColuna).Value), String)

                            ' With _bRenvotra, a row loaded from _dtProduto may not get a lower
                            ' discount or a higher final price than it was loaded with. Grid row
                            ' _iLinha is matched to table row _iLinha, and rows past the table's
                            ' end are not checked.
                            If _bRenvotra AndAlso _dtProduto.Rows.Count > 0 Then

                                If _iColuna = Colunas.Desconto AndAlso _iLinha < _dtProduto.Rows.Count AndAlso ProdutoDataGridView.Rows(_iLinha).Cells(_iColuna).Value < _dtProduto.Rows(_iLinha).Item("NRO_DESCONTO") Then
                                    MessageBox.Show(Me, "Informe Desconto Maior ou Igual ao Anterior !", "Informação", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    msk.Text = CType((_dtProduto.Rows(_iLinha).Item("NRO_DESCONTO")), String)
                                ElseIf _iColuna = Colunas.Final_visual AndAlso _iLinha < _dtProduto.Rows.Count AndAlso ProdutoDataGridView.Rows(_iLinha).Cells(_iColuna).Value > _dtProduto.Rows(_iLinha).Item("VLR_FINAL") Then
                                    MessageBox.Show(Me, "Informe Valor Menor ou Igual ao Anterior !", "Informação", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    msk.Text = CType((_dtProduto.Rows(_iLinha).Item("VLR_FINAL")), String)
                                End If
                            End If

                            ' Formatted with the value decimal count and stored as a Decimal,
                            ' which needs msk.Text to parse under the current culture.
                            Valor(Nothing, msk, True, ProPublicas.iCasasVlr)

                            ProdutoDataGridView.Rows(_iLinha).Cells(_iColuna).Value = Convert.ToDecimal(msk.Text)

                            If _iColuna = Colunas.Final_visual Then
                                If Convert.ToDecimal(msk.Text) = 0 Then
                                    ' A final price of zero is raised to 0,01 with a comma
                                    ' separator; Final is set from the result only in this column.
                                    msk.Text = "0,01"
                                    Valor(Nothing, msk, True, 2)
                                    ProdutoDataGridView.Rows(_iLinha).Cells(_iColuna).Value = Convert.ToDecimal(msk.Text)
                                End If

                                ProdutoDataGridView.Rows(_iLinha).Cells(Colunas.Final).Value = Convert.ToDecimal(msk.Text)
                            End If

                            ' In this path Valida runs on every leave of these columns, changed or
                            ' not.
                            Valida()

                            ' CHK rule shared by the paths below: a discount over 99.99 is capped
                            ' and marks the row; a zero discount or zero final price makes CHK
                            ' follow EcommCheckBox; anything else marks the row.
                            If ProdutoDataGridView.Rows(_iLinha).Cells(Colunas.Desconto).Value > 99.99 Then
                                ProdutoDataGridView.Rows(_iLinha).Cells(Colunas.Desconto).Value = 99.99
                                ProdutoDataGridView.Rows(_iLinha).Cells("CHK").Value = True
                            ElseIf ProdutoDataGridView.Rows(_iLinha).Cells(Colunas.Desconto).Value = 0 OrElse ProdutoDataGridView.Rows(_iLinha).Cells(Colunas.Final_visual).Value = 0 Then
                                ProdutoDataGridView.Rows(_iLinha).Cells("CHK").Value = EcommCheckBox.Checked
                            Else
                                ProdutoDataGridView.Rows(_iLinha).Cells("CHK").Value = True
                            End If
                        Else

                            ' Quantity mode: the discount or final price is formatted with 2
                            ' decimals, whatever the value decimal count is.
                            msk.Text = CType((ProdutoDataGridView.Rows(_iLinha).Cells(_iColuna).Value), String)
                            Valor(Nothing, msk, True, 2)
                            ProdutoDataGridView.Rows(_iLinha).Cells(_iColuna).Value = Convert.ToDecimal(msk.Text)

                            If _iColuna = Colunas.Final_visual Then
                                ' In quantity mode the final price is a total for Compre units, so
                                ' Final holds the per-unit price: 30 for 3 units gives 10. A zero
                                ' or non-numeric Compre leaves Final unchanged.
                                If IsNumeric(ProdutoDataGridView.Rows(_iLinha).Cells(Colunas.Compre).Value) AndAlso ProdutoDataGridView.Rows(_iLinha).Cells(Colunas.Compre).Value <> 0 Then
                                    ProdutoDataGridView.Rows(_iLinha).Cells(Colunas.Final).Value = Convert.ToDecimal(msk.Text) / ProdutoDataGridView.Rows(_iLinha).Cells(Colunas.Compre).Value
                                End If
                            End If

                            ' _sValor is set only by a first key on the quantity path, so Valida
                            ' runs only when a key was typed here and the formatted text differs
                            ' from the old one.
                            If _sValor <> String.Empty Then
                                If _sValor <> msk.Text Then
                                    Valida()
                                    _sValor = String.Empty
                                End If
                            End If

                            If ProdutoDataGridView.Rows(_iLinha).Cells(Colunas.Desconto).Value > 99.99 Then
                                ProdutoDataGridView.Rows(_iLinha).Cells(Colunas.Desconto).Value = 99.99
                                ProdutoDataGridView.Rows(_iLinha).Cells("CHK").Value = True
                            ElseIf ProdutoDataGridView.Rows(_iLinha).Cells(Colunas.Desconto).Value = 0 OrElse ProdutoDataGridView.Rows(_iLinha).Cells(Colunas.Final_visual).Value = 0 Then
                                ProdutoDataGridView.Rows(_iLinha).Cells("CHK").Value = EcommCheckBox.Checked
                            Else
                                ProdutoDataGridView.Rows(_iLinha).Cells("CHK").Value = True
                            End If

                        End If
                    ElseIf _iColuna = Colunas.Compre OrElse _iColuna = Colunas.Pague Then
                        ' Compre and Pague are compared as raw cell text, since this path does not
                        ' reformat them.
                        If _sValor <> String.Empty Then
                            If _sValor <> ProdutoDataGridView.Rows(_iLinha).Cells(_iColuna).Value.ToString Then
                                Valida()
                                _sValor = String.Empty
                            End If
                        End If

                        If ProdutoDataGridView.Rows(_iLinha).Cells(Colunas.Desconto).Value > 99.99 Then
                            ProdutoDataGridView.Rows(_iLinha).Cells(Colunas.Desconto).Value = 99.99
                            ProdutoDataGridView.Rows(_iLinha).Cells("CHK").Value = True
                        ElseIf ProdutoDataGridView.Rows(_iLinha).Cells(Colunas.Desconto).Value = 0 OrElse ProdutoDataGridView.Rows(_iLinha).Cells(Colunas.Final_visual).Value = 0 Then
                            ProdutoDataGridView.Rows(_iLinha).Cells("CHK").Value = EcommCheckBox.Checked
                        Else
                            ProdutoDataGridView.Rows(_iLinha).Cells("CHK").Value = True
                        End If

                    End If

                    ' Outside Linha mode the screen is refilled after any leave, including from
                    ' columns not handled above.
                    PreencheTela()
                End If

                ' Resets the first-key state for the cell that gets the current position next.
                _bSel = True
                _iPosicao = 0
                _sValor = String.Empty
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_CellValidated", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Refills the screen on every selection change, including the ones caused by moving between
    ''' cells while editing.
    ''' </summary>
    Private Sub ProdutoDataGridView_SelectionChanged(sender As Object, e As System.EventArgs) Handles ProdutoDataGridView.SelectionChanged
        Try
            PreencheTela()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_SelectionChanged", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

#End Region

#Region " Radio "

    ''' <summary>
    ''' On leaving the quantity radio while it is checked, warns when quantity promotions already
    ''' exist and this is not the loaded promotion. It then puts back the type radio that matches
    ''' the loaded promotion.
    ''' </summary>
    Private Sub QtdRadionButton_Leave(sender As Object, e As System.EventArgs) Handles QtdRadionButton.Leave
        Dim objCon As Control = Nothing
        Dim sMsg As String = New String("")
        Dim bNovo As Boolean = False

        Try

            ' ActiveControl is read while this handler runs; the code treats it as the control
            ' that focus went to.
            objCon = ActiveControl

            If Not _drPromo Is Nothing Then
                ' The promotion counts as new when none is loaded or its COD_PROMOCAO differs from
                ' the trimmed Tabela1TextBox text.
                bNovo = _drPromo.Item("COD_PROMOCAO") <> Tabela1TextBox.Text.Trim
            Else
                bNovo = True
            End If

            ' Moving to one of the other type radios counts as choosing a type, so bNovo is
            ' cleared and no warning is shown.
            If objCon IsNot NormalRadioButton AndAlso objCon IsNot PrecoFixoRadioButton AndAlso objCon IsNot CompraRadioButton AndAlso objCon IsNot LinhaRadioButton Then
                objCon = Nothing
            Else
                bNovo = False
            End If

            If QtdRadionButton.Checked Then
                If _iQtdPromo > 0 Then
                    If bNovo Then

                        ' Lists each quantity promotion, one per line, marking those whose
                        ' STATUS_PROMOCAO is not "A".
                        For iPos As Integer = 0 To _dtQtd.Rows.Count - 1
                            sMsg &= _dtQtd.Rows(iPos).Item("DSC_PROMOCAO").ToString
                            If _dtQtd.Rows(iPos).Item("STATUS_PROMOCAO").ToString <> "A" Then
                                sMsg &= " (EXCLUÍDA)"
                            End If

                            sMsg &= vbNewLine
                        Next

                        MessageBox.Show(Me, "Já Existe Tabela de Promoção de Quantidade !" & vbNewLine & sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        ' The radio is taken from flag_tabela: F gives PrecoFixo, M gives Compra,
                        ' Q keeps Qtd, L changes nothing, and any other flag, or no loaded
                        ' promotion, gives Normal.
                        If objCon Is Nothing Then
                            If _drPromo IsNot Nothing Then
                                If _drPromo.Item("flag_tabela").ToString = "F" Then
                                    PrecoFixoRadioButton.Checked = True
                                ElseIf _drPromo.Item("flag_tabela").ToString = "M" Then
                                    CompraRadioButton.Checked = True
                                ElseIf _drPromo.Item("flag_tabela").ToString = "L" Then
                                ElseIf _drPromo.Item("flag_tabela").ToString = "Q" Then
                                    QtdRadionButton.Checked = True
                                Else
                                    NormalRadioButton.Checked = True
                                End If
                            Else
                                NormalRadioButton.Checked = True
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro QtdRadionButton_Leave", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

#End Region

End Class
