' Handles keyboard, mouse and focus events of the product grid on the purchase form: typed keys
' are formatted into quantity and unit-price cells, row and per-store totals are recomputed when a
' cell is left, and the store grid follows the current row. Keys reach Multiloja_KeyPress, which
' rebuilds the cell text in a scratch TextBox using _bSel and _iPosicao as caret state. CellLeave,
' also reached through Leave, then normalises the value, recomputes totals and resets that state.
' In multi-store mode, per-store columns share a store-code suffix and totals run over
' _arrCodLoja; otherwise only columns 7 and 8 are edited.
Imports Almevik.ProPublicas
Imports Auxiliares.Publicas
Imports Auxiliares.FormatVal

Partial Public Class FormCpa002
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enter in column 8 moves down one row in that column and reloads the store grid, or stays put
    ''' on the last row. In column 7 it runs the F8 action while _sSelecao is empty, and otherwise
    ''' also moves down. e.Handled keeps the grid's own Enter handling from moving the cell again.
    ''' </summary>
    Private Sub ProdutosDataGridView_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles ProdutosDataGridView.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    Dim iRow As Integer = Me.ProdutosDataGridView.CurrentCell.RowIndex
                    Dim iColuna As Integer = Me.ProdutosDataGridView.CurrentCell.ColumnIndex
                    If Me.ProdutosDataGridView.CurrentCell.ColumnIndex = 8 Then
                        ' A next row exists only when iRow + 1 is at most Rows.Count - 1: with 5
                        ' rows, Enter on row 4 leaves the current cell where it is.
                        If iRow + 1 <= Me.ProdutosDataGridView.Rows.Count - 1 Then
                            Me.ProdutosDataGridView.CurrentCell = Me.ProdutosDataGridView.Rows(iRow + 1).Cells(8)
                            Me.ProdutosDataGridView.Rows(iRow + 1).Cells(8).Selected = True
                            Call Grid_Loja(False, False)
                        End If
                        e.Handled = True
                    ElseIf Me.ProdutosDataGridView.CurrentCell.ColumnIndex = 7 Then
                        If _sSelecao = String.Empty Then
                            Call Me.F8Button_Click(sender, New System.EventArgs())
                        Else
                            If iRow + 1 <= Me.ProdutosDataGridView.Rows.Count - 1 Then
                                Me.ProdutosDataGridView.CurrentCell = Me.ProdutosDataGridView.Rows(iRow + 1).Cells(7)
                                Me.ProdutosDataGridView.Rows(iRow + 1).Cells(7).Selected = True
                                Call Grid_Loja(False, False)
                            End If
                        End If
                        e.Handled = True
                    End If
                ' Selecting the button first moves focus off the grid, so its Leave handler
                ' commits the edited cell through CellLeave before the button's action runs. Focus
                ' then returns to the grid so editing can go on.
                Case Keys.F5, Keys.Space
                    Call Me.F5Button.Select()
                    Call Me.F5Button_Click(sender, New System.EventArgs())
                    Call Me.ProdutosDataGridView.Select()
                Case Keys.F6
                    Call Me.F6Button.Select()
                    Call Me.F6Button_Click(sender, New System.EventArgs())
                    Call Me.ProdutosDataGridView.Select()
                ' M only counts with a modifier held (Ctrl, Shift or Alt); a plain M falls through
                ' and is left to KeyPress.
                Case Keys.M
                    If Control.ModifierKeys <> Keys.None Then
                        Call Me.VerificaMinimo()
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutosDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Applies one typed character to the current cell when it is a Compra or Unitario column.
    ''' Enter instead calls ColunaVisivel. The value is copied into a throwaway TextBox with a
    ''' selection chosen from _bSel and _iPosicao, so FormatVal.Valor can insert or replace the
    ''' character as a real text box would; the result is then written back to the cell.
    ''' </summary>
    Private Sub Multiloja_KeyPress(e As KeyPressEventArgs)
        Dim iColuna As Integer = 0
        Dim iFatorMult As Integer = 0
        Dim newtb As New TextBox
        Dim sValor As String = String.Empty
        Dim sllo As String = String.Empty

        Try
            If e.KeyChar <> ChrW(Keys.Return) Then
                iColuna = ProdutosDataGridView.CurrentCell.ColumnIndex

                If Me.ProdutosDataGridView.Enabled AndAlso iColuna >= 0 AndAlso Me.ProdutosDataGridView.CurrentRow.Cells(iColuna).Selected Then
                    ' The match is a case-sensitive substring test. Stripping the two words leaves
                    ' the store suffix, for example "Compra12" gives "12", which then finds that
                    ' store's "EMBALAGEM12" cell.
                    If ProdutosDataGridView.Columns.Item(iColuna).Name.IndexOf("Compra") >= 0 OrElse ProdutosDataGridView.Columns.Item(iColuna).Name.IndexOf("Unitario") >= 0 Then
                        sllo = ProdutosDataGridView.Columns.Item(iColuna).Name
                        sllo = sllo.Replace("Compra", "").Replace("Unitario", "")

                        ' A row whose packaging for this store is zero or negative cannot be
                        ' edited; the message is shown and the cell keeps its value.
                        If ProdutosDataGridView.CurrentRow.Cells("EMBALAGEM" & sllo).Value <= 0 Then
                            MessageBox.Show(Me, "Embalagem Inválida Para Este Produto !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If

                        newtb.Text = ProdutosDataGridView.CurrentRow.Cells(iColuna).Value
                        ' Right after a cell is left, _bSel is True and _iPosicao is 0, so the
                        ' whole text is selected and the first digit replaces the old value. Later
                        ' keys go in at a caret instead.
                        If _bSel OrElse _iPosicao = 0 Then
                            If ProdutosDataGridView.CurrentRow.Cells(iColuna).Value IsNot Nothing Then
                                newtb.SelectionLength = ProdutosDataGridView.CurrentRow.Cells(iColuna).Value.ToString().Length
                            Else
                                newtb.SelectionLength = 0
                            End If
                        Else
                            newtb.SelectionLength = 0
                            ' Without a comma the caret goes to the end, so "12" plus "3" gives
                            ' "123". Once a comma is present, the tracked _iPosicao decides where
                            ' the next character lands.
                            If newtb.Text.IndexOf(",") < 0 Then
                                newtb.SelectionStart = newtb.Text.Length
                            Else
                                newtb.SelectionStart = _iPosicao
                            End If
                        End If
                        ' Unit prices use iCasasVlr decimals. Quantities use the factor
                        ' FormatarSugestao derives from the packaging and unit code, and a
                        ' negative factor is treated as 0 decimals.
                        If ProdutosDataGridView.Columns.Item(iColuna).Name.IndexOf("Unitario") >= 0 Then
                            Call Auxiliares.FormatVal.Valor(e, newtb, False, iCasasVlr)
                        Else
                            Dim oDados = New Almevik.ProPublicas.CalcSugestao With {
                                .dEmbalagem = ProdutosDataGridView.CurrentRow.Cells("EMBALAGEM" & sllo).Value,
                                .sCodUnidade = ProdutosDataGridView.CurrentRow.Cells("COD_UNIDADE").Value
                            }

                            iFatorMult = FormatarSugestao(oDados)

                            Call Auxiliares.FormatVal.Valor(e, newtb, False, If(iFatorMult < 0, 0, iFatorMult))
                        End If

                        ' The cell holds the formatted text. The late-bound comparison with 0
                        ' ticks SEL for any positive value, but a value cleared to zero does not
                        ' untick it.
                        ProdutosDataGridView.CurrentRow.Cells(iColuna).Value = newtb.Text
                        If ProdutosDataGridView.CurrentRow.Cells(iColuna).Value > 0 Then
                            ProdutosDataGridView.CurrentRow.Cells("SEL").Value = True
                        End If

                        ProdutosDataGridView.RefreshEdit()

                        ' From the second key on, characters are inserted rather than replacing
                        ' the whole value. Backspace moves the tracked position left and digits or
                        ' a comma move it right, never below 0. Other characters leave it
                        ' unchanged.
                        _bSel = False
                        If e.KeyChar = ChrW(Keys.Back) Then
                            _iPosicao -= 1
                        ElseIf Char.IsNumber(e.KeyChar) OrElse e.KeyChar = "," Then
                            _iPosicao += 1
                        End If
                        If _iPosicao < 0 Then
                            _iPosicao = 0
                        End If
                        ' Leaving here skips the code below, so an edited key is not marked
                        ' handled by this method.
                        Exit Sub
                    End If
                End If

                ' Outside the editable columns, any key on a selected cell is swallowed so the
                ' grid does nothing with it.
                If Me.ProdutosDataGridView.Enabled AndAlso Me.ProdutosDataGridView.CurrentRow.Cells(iColuna).Selected Then
                    e.Handled = True
                End If
            Else
                Call ColunaVisivel()
                e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Multiloja_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Commits the cell being left. Its formatted value is read, blank counts as "0", it is rounded
    ''' to the column's decimals, and the row's totals are rebuilt from it. At the end _bSel and
    ''' _iPosicao are reset so the next cell starts with its whole value selected. It reads only
    ''' CurrentCell, never its event arguments.
    ''' </summary>
    Private Sub ProdutosDataGridView_CellLeave(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ProdutosDataGridView.CellLeave
        Dim iLinha As Integer = 0
        Dim iColuna As Integer = 0
        Dim newtb As New TextBox
        Dim sNomeColuna As String = String.Empty
        Dim iFatorMult As Integer = 0

        Try
            If Me.ProdutosDataGridView.CurrentCell Is Nothing Then Exit Sub

            iLinha = ProdutosDataGridView.CurrentCell.RowIndex
            iColuna = ProdutosDataGridView.CurrentCell.ColumnIndex

            ' Multi-store branch: the suffix taken from the column name points at this store's
            ' packaging, unit price, quantity and total cells.
            If bMultiloja Then
                If Me.ProdutosDataGridView.Enabled AndAlso Me.ProdutosDataGridView.CurrentRow.Cells(iColuna).Selected Then
                    If Me.ProdutosDataGridView.CurrentRow.Cells(iColuna).Value IsNot Nothing Then
                        If ProdutosDataGridView.Columns.Item(iColuna).Name.IndexOf("Compra") >= 0 OrElse ProdutosDataGridView.Columns.Item(iColuna).Name.IndexOf("Unitario") >= 0 Then
                            sNomeColuna = ProdutosDataGridView.Columns.Item(iColuna).Name
                            sNomeColuna = sNomeColuna.Replace("Compra", "").Replace("Unitario", "")

                            newtb.Text = Me.ProdutosDataGridView.Rows(iLinha).Cells(iColuna).EditedFormattedValue
                            If Trim(newtb.Text) = String.Empty Then newtb.Text = "0"

                            If ProdutosDataGridView.Columns.Item(iColuna).Name.IndexOf("Unitario") >= 0 Then
                                Call Auxiliares.FormatVal.Valor(Nothing, newtb, True, iCasasVlr)

                                Me.ProdutosDataGridView.Rows(iLinha).Cells(iColuna).Value = Convert.ToDecimal(newtb.Text)
                            Else
                                Dim oDados = New Almevik.ProPublicas.CalcSugestao With {
                                    .dEmbalagem = Me.ProdutosDataGridView.Rows(iLinha).Cells("EMBALAGEM" & sNomeColuna).Value,
                                    .sCodUnidade = Me.ProdutosDataGridView.Rows(iLinha).Cells("COD_UNIDADE").Value
                                }

                                iFatorMult = FormatarSugestao(oDados)

                                Call Auxiliares.FormatVal.Valor(Nothing, newtb, True, If(iFatorMult < 0, 0, iFatorMult))

                                ' With no quantity decimals configured, the quantity is stored as
                                ' an Int32; otherwise it is stored as a Decimal.
                                If iCasasQtd > 0 Then
                                    Me.ProdutosDataGridView.Rows(iLinha).Cells(iColuna).Value = Convert.ToDecimal(newtb.Text)
                                Else
                                    Me.ProdutosDataGridView.Rows(iLinha).Cells(iColuna).Value = Convert.ToInt32(newtb.Text)
                                End If
                            End If

                            ' The store total is unit price times quantity, rounded to iCasasVlr.
                            ' For example, 2,50 × 4 gives 10,00 in "Total" plus the suffix.
                            newtb.Text = Me.ProdutosDataGridView.Rows(iLinha).Cells("UNITARIO" & sNomeColuna).Value * Me.ProdutosDataGridView.Rows(iLinha).Cells("COMPRA" & sNomeColuna).Value
                            Call Auxiliares.FormatVal.Valor(Nothing, newtb, True, iCasasVlr)
                            Me.ProdutosDataGridView.Rows(iLinha).Cells("Total" & sNomeColuna).Value = Convert.ToDecimal(newtb.Text)

                            ' Both row totals are zeroed and then rebuilt over every store code in
                            ' _arrCodLoja, so each listed store needs its COMPRA and UNITARIO
                            ' cells. For example, 3 at 2,00 and 5 at 1,50 give QTDTOTAL 8 and
                            ' VALORTOTAL 13,50.
                            Me.ProdutosDataGridView.Rows(iLinha).Cells("QTDTOTAL").Value = 0
                            Me.ProdutosDataGridView.Rows(iLinha).Cells("VALORTOTAL").Value = 0

                            For i As Integer = 0 To _arrCodLoja.Count - 1
                                Me.ProdutosDataGridView.Rows(iLinha).Cells("QTDTOTAL").Value += Me.ProdutosDataGridView.Rows(iLinha).Cells("COMPRA" & _arrCodLoja(i)).Value
                                Me.ProdutosDataGridView.Rows(iLinha).Cells("VALORTOTAL").Value += (Me.ProdutosDataGridView.Rows(iLinha).Cells("UNITARIO" & _arrCodLoja(i)).Value * Me.ProdutosDataGridView.Rows(iLinha).Cells("COMPRA" & _arrCodLoja(i)).Value)
                            Next

                            ' The summed quantity is rounded to iCasasQtd and stored as Decimal or
                            ' Int32, following the same rule as the quantity cell itself.
                            newtb.Text = Me.ProdutosDataGridView.Rows(iLinha).Cells("QTDTOTAL").Value
                            Call Auxiliares.FormatVal.Valor(Nothing, newtb, True, iCasasQtd)
                            If iCasasQtd > 0 Then
                                Me.ProdutosDataGridView.Rows(iLinha).Cells("QTDTOTAL").Value = Convert.ToDecimal(newtb.Text)
                            Else
                                Me.ProdutosDataGridView.Rows(iLinha).Cells("QTDTOTAL").Value = Convert.ToInt32(newtb.Text)
                            End If

                            newtb.Text = Me.ProdutosDataGridView.Rows(iLinha).Cells("VALORTOTAL").Value
                            Call Auxiliares.FormatVal.Valor(Nothing, newtb, True, iCasasVlr)
                            Me.ProdutosDataGridView.Rows(iLinha).Cells("VALORTOTAL").Value = Convert.ToDecimal(newtb.Text)

                            Me.ProdutosDataGridView.Refresh()
                        End If
                    End If
                End If
            Else
                ' Single-store branch: only column 7 (formatted with the packaging-derived factor)
                ' and column 8 (formatted with iCasasVlr) are committed.
                If Me.ProdutosDataGridView.Enabled AndAlso Me.ProdutosDataGridView.CurrentRow.Cells(ProdutosDataGridView.CurrentCell.ColumnIndex).Selected Then
                    If ProdutosDataGridView.CurrentCell.ColumnIndex = 7 OrElse ProdutosDataGridView.CurrentCell.ColumnIndex = 8 Then
                        newtb.Text = Me.ProdutosDataGridView.Rows(iLinha).Cells(iColuna).EditedFormattedValue
                        If Trim(newtb.Text) = String.Empty Then newtb.Text = "0"

                        If ProdutosDataGridView.CurrentCell.ColumnIndex = 7 Then
                            Dim oDados = New Almevik.ProPublicas.CalcSugestao With {
                                .dEmbalagem = Me.ProdutosDataGridView.Rows(iLinha).Cells("EMBALAGEM").Value,
                                .sCodUnidade = Me.ProdutosDataGridView.Rows(iLinha).Cells("COD_UNIDADE").Value
                            }

                            iFatorMult = FormatarSugestao(oDados)

                            Call Auxiliares.FormatVal.Valor(Nothing, newtb, True, If(iFatorMult < 0, 0, iFatorMult))
                            ' Column 7 keeps the formatted text, whereas column 8 is converted to
                            ' Decimal.
                            Me.ProdutosDataGridView.Rows(iLinha).Cells(iColuna).Value = newtb.Text
                        Else
                            Call Auxiliares.FormatVal.Valor(Nothing, newtb, True, iCasasVlr)
                            Me.ProdutosDataGridView.Rows(iLinha).Cells(iColuna).Value = Convert.ToDecimal(newtb.Text)
                        End If

                        ' The row total is UNITARIO × COMPRA, rounded to iCasasVlr and stored as
                        ' Decimal.
                        Me.ProdutosDataGridView.Rows(iLinha).Cells("TOTAL").Value = Me.ProdutosDataGridView.Rows(iLinha).Cells("UNITARIO").Value * Me.ProdutosDataGridView.Rows(iLinha).Cells("COMPRA").Value
                        newtb.Text = Me.ProdutosDataGridView.Rows(iLinha).Cells("TOTAL").Value
                        Call Auxiliares.FormatVal.Valor(Nothing, newtb, True, iCasasVlr)
                        Me.ProdutosDataGridView.Rows(iLinha).Cells("TOTAL").Value = Convert.ToDecimal(newtb.Text)

                        Me.ProdutosDataGridView.Refresh()
                    End If
                End If
            End If

            ' This runs even when no branch above committed anything, so every cell change
            ' restarts typing with the value selected.
            _bSel = True
            _iPosicao = 0

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutosDataGridView_CellLeave", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' Leaving the grid for another control (F12 pressed in the quantity cell) leaves its current cell, as on .NET;
    ' Mono's DataGridView raises no CellLeave then, and the row's total kept the suggested quantity.
    Private Sub ProdutosDataGridView_Leave(sender As Object, e As EventArgs) Handles ProdutosDataGridView.Leave
        ' The event arguments are passed as Nothing because CellLeave works only from CurrentCell.
        ProdutosDataGridView_CellLeave(ProdutosDataGridView, Nothing)
    End Sub

    ''' <summary>
    ''' A click on the SEL column runs Marcar(False). The _bClick flag stops a nested call from
    ''' starting Marcar again while the first call is still running.
    ''' </summary>
    Private Sub ProdutosDataGridView_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ProdutosDataGridView.CellMouseClick
        Try
            If e.ColumnIndex > -1 Then
                If Me.ProdutosDataGridView.Columns(e.ColumnIndex).Name.ToUpper = "SEL" Then
                    If Not _bClick Then
                        _bClick = True
                        Call Me.Marcar(False)
                        _bClick = False
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "ProdutosDataGridView_SelectionChanged", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' In multi-store mode, a Compra column rebuilds the store grid and clears the label. A
    ''' per-store Total column shows that store's total from VerTotal, and any other column clears
    ''' the label. In single-store mode it scrolls to keep the new row visible and reloads the store
    ''' grid when the row changes.
    ''' </summary>
    Private Sub ProdutosDataGridView_SelectionChanged(sender As Object, e As EventArgs) Handles ProdutosDataGridView.SelectionChanged
        Dim iColuna As Integer

        Dim sNomeColuna As String = String.Empty
        Dim total As Decimal = 0.0

        Try
            If Me.ProdutosDataGridView.CurrentCell Is Nothing Then Exit Sub

            If bMultiloja Then
                iColuna = ProdutosDataGridView.CurrentCell.ColumnIndex
                If iColuna >= 0 Then
                    If ProdutosDataGridView.Columns.Item(iColuna).Name.IndexOf("Compra") >= 0 Then
                        Call Grid_Multiloja()
                        LojaLabel.Text = String.Empty
                    ElseIf ProdutosDataGridView.Columns.Item(iColuna).Name.IndexOf("VALORTOTAL") < 0 AndAlso _
                            ProdutosDataGridView.Columns.Item(iColuna).Name.IndexOf("Total") >= 0 Then
                        sNomeColuna = ProdutosDataGridView.Columns.Item(iColuna).Name
                        sNomeColuna = sNomeColuna.Replace("Total", "")

                        ' total goes in as 0, and whatever it holds after VerTotal is what the
                        ' label shows, formatted with iCasasVlr.
                        Call VerTotal(sNomeColuna, total)

                        LojaLabel.Text = objAUX.FormatDec(total, iCasasVlr, True)

                    Else
                        LojaLabel.Text = String.Empty
                    End If
                End If
            Else
                Try
                    ' _iRow is the row of the last store-grid reload; scrolling is skipped while
                    ' it is still 0. Any error while scrolling is swallowed so the reload below
                    ' still happens.
                    If Me.ProdutosDataGridView.RowCount > 1 AndAlso _iRow > 0 AndAlso _iRow <> Me.ProdutosDataGridView.CurrentCell.RowIndex Then
                        Dim QuantRows As Integer = Me.ProdutosDataGridView.DisplayedRowCount(False)

                        If _iRow < Me.ProdutosDataGridView.CurrentCell.RowIndex Then
                            ' This compares the absolute row index with the number of displayed
                            ' rows. With 10 rows displayed, moving down onto row 9 gives 9 + 1 >=
                            ' 10, so the view scrolls one row.
                            If Me.ProdutosDataGridView.CurrentCell.RowIndex + 1 >= QuantRows Then
                                Me.ProdutosDataGridView.FirstDisplayedScrollingRowIndex += 1
                            End If
                        ElseIf ProdutosDataGridView.FirstDisplayedScrollingRowIndex > 0 AndAlso _iRow + 1 >= QuantRows Then
                            Me.ProdutosDataGridView.FirstDisplayedScrollingRowIndex -= 1
                        End If
                    End If
                Catch ex As Exception
                End Try

                ' Grid_Loja reloads only when the row really changed and _bProd is not set. _iRow
                ' is updated afterwards so the next change compares against this row. Mono raises
                ' SelectionChanged inside Rows.Add before the row's values are set: they are waited for.
                If Not _bProd AndAlso _iRow <> Me.ProdutosDataGridView.CurrentCell.RowIndex AndAlso Me.ProdutosDataGridView.CurrentRow.Cells("CODIGO").Value IsNot Nothing Then
                    Call Grid_Loja(False, False)
                    _iRow = Me.ProdutosDataGridView.CurrentCell.RowIndex
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "ProdutosDataGridView_SelectionChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' The grid is edited through KeyPress alone (EditProgrammatically, and nothing calls BeginEdit):
    ' Mono opens an editing box on a typed key all the same, which would take the keys after the first.
    Private Sub ProdutosDataGridView_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles ProdutosDataGridView.CellBeginEdit
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Highlights the product box and selects its whole text, so typing replaces the previous
    ''' search instead of appending to it.
    ''' </summary>
    Private Sub ProdutoTextBox_GotFocus(sender As Object, e As EventArgs) Handles ProdutoTextBox.GotFocus
        Try
            sender.BackColor = Color.CornflowerBlue
            Call sender.SelectAll()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoTextBox_GotFocus", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Restores the white background set aside on focus. It never cancels validation, so focus can
    ''' always leave the box.
    ''' </summary>
    Private Sub Produto_Validating(sender As Object, e As EventArgs) Handles ProdutoTextBox.Validating
        Try
            sender.BackColor = Color.White
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoTextBox_Validating", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
