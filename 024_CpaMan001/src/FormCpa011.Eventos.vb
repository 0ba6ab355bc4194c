' Handles keyboard and button events for a form with a product grid, a second item grid
' (ProdutoNotaDataGridView) and a tab control whose "Nota" tab changes what the function keys do.
' The Compra and Unitario cells are typed in place: KeyPress applies each keystroke through
' FormatVal.Valor, and CellLeave normalises the value and recomputes TOTAL. The two share
' _hasSelection and iPosicao, which CellLeave resets so the next keystroke replaces the whole
' value. F7 and F8 switch ProdutoNotaDataGridView's Enabled state, and VerificaMinimo only runs
' while that grid is enabled. VerificaMinimo saves the dialog's minimum stock and informed demand
' through SQL, then writes the new figures back into the grid.
Imports Almevik
Imports Auxiliares

Partial Public Class FormCpa011
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Opens the FormMin001 dialog for the current product row when the current column's name
    ''' passes the checks below. If the user changes minimum stock or informed demand, the new
    ''' values are saved with UpdateMinimo, logged through Registra_Ocor, and copied into the row.
    ''' Any exception is shown in a message box rather than thrown.
    ''' </summary>
    Private Sub VerificaMinimo()

        Dim sFiltro As String = String.Empty
        Dim oForm As Almevik.FormMin001 = New Almevik.FormMin001
        Dim bFoco As Boolean
        Dim iRow As Integer
        Dim iCompraC As Integer
        Dim iEstMinC As Integer
        Dim iDemInfC As Integer
        Dim iDemInfDiaC As Integer
        Dim iDiasC As Integer

        ' oCmd gets the shared generic connection and the UpdateMinimo text, and oSql runs it;
        ' only a successful run triggers the log entry and the grid update.
        Dim oCmd As New Conexao.GenericCommand
        Dim oSql As New Conexao.ADOSeven.GenericSql

        Try

            oCmd.Connection = Conexao.GenericCommand.GenericConnection
            If ProdutosDataGridView.RowCount > 0 Then
                ' The method acts only while ProdutoNotaDataGridView is enabled, which
                ' F8AlteraButton switches on and F7DadosButton switches off.
                If Not ProdutoNotaDataGridView.Enabled Then
                    Exit Sub
                End If
                With ProdutosDataGridView
                    bFoco = .Columns(.CurrentCell.ColumnIndex).Name.ToUpper.IndexOf("EstoqueMinimo") >= 0
                    If Not bFoco Then
                        bFoco = .Columns(.CurrentCell.ColumnIndex).Name.ToUpper.IndexOf("COMPRA") >= 0
                    End If

                    If bFoco Then
                        ' This is a local iRow, separate from the field that
                        ' ProdutosDataGridView_SelectionChanged uses to track the last row.
                        iRow = .CurrentRow.Index
                        With oForm._strSugestao
                            .sCodLoja = ProPublicas.sCodLoja
                            .sCodProd = ProdutosDataGridView.Rows(iRow).Cells("CODIGO").Value
                            .dPendente = ProdutosDataGridView.Rows(iRow).Cells("PENDENTE").Value
                            .dEstoque = ProdutosDataGridView.Rows(iRow).Cells("ESTOQUE").Value
                            .dEstMinAnt = ProdutosDataGridView.Rows(iRow).Cells("ESTOQUEMINIMO").Value
                            .dEmbalagem = ProdutosDataGridView.Rows(iRow).Cells("EMBALAGEM").Value
                            .dDemInfAnt = ProdutosDataGridView.Rows(iRow).Cells("DemandaInformada").Value
                            .dDemCalc = ProdutosDataGridView.Rows(iRow).Cells("DemandaCalculada").Value
                            .dCompra = ProdutosDataGridView.Rows(iRow).Cells("Compra").Value
                        End With
                        ' The dialog is modal. _strSugestao carries the row's current values in
                        ' and the edited values (dEstMin, dDemInf, dSugestao) back out.
                        oForm.ShowDialog()
                        If oForm._bSair Then
                            Exit Sub
                        End If
                        ' If neither value changed, nothing is written or logged, even when the
                        ' dialog returns normally.
                        If oForm._strSugestao.dEstMin = oForm._strSugestao.dEstMinAnt AndAlso oForm._strSugestao.dDemInf = oForm._strSugestao.dDemInfAnt Then
                            Exit Sub
                        End If
                        oCmd.CommandText = CommandManutencao.UpdateMinimo(oForm._strSugestao.dEstMin, oForm._strSugestao.dDemInf, oForm._strSugestao.sCodLoja, oForm._strSugestao.sCodProd)
                        If oSql.GenericExecSqlNonQuery(oCmd, True, False, True, True) Then
                            ' The log entry records each changed value as old and new, stamped
                            ' with the server date and the current user.
                            Conexao.Util.Registra_Ocor("Alterações efetuadas: Estoque Minimo de " & CStr(oForm._strSugestao.dEstMinAnt) & " Para " & CStr(oForm._strSugestao.dEstMin) & " Demanda Informada de " & CStr(oForm._strSugestao.dDemInfAnt) & " Para " & CStr(oForm._strSugestao.dDemInf) & " No Modulo de Pedido Automatico.", _oData.DToST(Conexao.Util.PegaData(), False), oForm._strSugestao.sCodLoja, "P", oForm._strSugestao.sCodProd, ProPublicas.sUser, Nothing)
                            iCompraC = .Columns("Compra").Index
                            iEstMinC = .Columns("EstoqueMinimo").Index
                            iDemInfC = .Columns("DemandaInformada").Index
                            iDemInfDiaC = .Columns("DemandaInformadadia").Index
                            iDiasC = .Columns("dias").Index

                            .Rows(iRow).Cells(iEstMinC).Value = Publicas.objAUX.FormatDec(oForm._strSugestao.dEstMin, ProPublicas.iCasasQtd, True)
                            ' DemandaInformada holds the daily demand multiplied by the row's
                            ' "dias" cell, while DemandaInformadadia keeps the daily figure. For
                            ' example, dDemInf 2.5 with dias 30 gives 75 here and 2.5 in the next
                            ' cell.
                            .Rows(iRow).Cells(iDemInfC).Value = Publicas.objAUX.FormatDec(oForm._strSugestao.dDemInf * .Rows(iRow).Cells(iDiasC).Value, ProPublicas.iCasasQtd, True)
                            .Rows(iRow).Cells(iDemInfDiaC).Value = Publicas.objAUX.FormatDec(oForm._strSugestao.dDemInf, ProPublicas.iCasasQtd, True)
                            .Rows(iRow).Cells(iCompraC).Value = Publicas.objAUX.FormatDec(oForm._strSugestao.dSugestao, ProPublicas.iCasasQtd, True)
                            ' CellLeave reads the grid's current cell, not the event arguments.
                            ' Calling it here applies the rounding and TOTAL recalculation to
                            ' whichever cell is current, and resets the typing state before the
                            ' selection moves to Compra.
                            ProdutosDataGridView_CellLeave(ProdutosDataGridView, New DataGridViewCellEventArgs(iCompraC, iRow))
                            .CurrentCell = .Rows(iRow).Cells(iCompraC)
                            .Rows(iRow).Cells(iCompraC).Selected = True
                            AtualizaGrid(False, False)
                        End If
                    End If
                End With
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaMinimo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when drProduto's COD_PRODUTO is not yet in the product grid, so an empty grid
    ''' gives True. A match, or any error after the message box is shown, gives False.
    ''' </summary>
    Private Function VerificaProd() As Boolean

        Dim iX As Integer

        Try
            VerificaProd = True

            For iX = 0 To ProdutosDataGridView.Rows.Count - 1
                If drProduto.Item("COD_PRODUTO") = ProdutosDataGridView.Rows(iX).Cells("CODIGO").Value Then
                    VerificaProd = False
                    Exit For
                End If
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerificaProd", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Moves the current cell to the "compra" cell of the first row whose CODIGO equals sCodProd
    ''' and returns True; with no match it returns False. Errors are thrown again with the method
    ''' name prefixed.
    ''' </summary>
    Private Function VerificaPosicao(ByVal sCodProd As String) As Boolean

        Dim iLin As Integer

        Try
            VerificaPosicao = False
            For iLin = 0 To ProdutosDataGridView.RowCount - 1
                If ProdutosDataGridView.Rows(iLin).Cells("CODIGO").Value = sCodProd Then
                    ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(iLin).Cells("compra")
                    ProdutosDataGridView.Rows(iLin).Cells("compra").Selected = True
                    Return True
                End If
            Next

        Catch ex As Exception
            Throw New Exception("Erro VerificaPosicao" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Edits the Compra or Unitario cell one keystroke at a time. The cell's text is copied into a
    ''' throwaway TextBox, FormatVal.Valor applies the key there, and the result is written back.
    ''' iPosicao tracks where the caret should be between keystrokes.
    ''' </summary>
    Private Sub FormCpa011_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        ' Despite its name and type, bFoco holds the current column index.
        Dim bFoco As Integer = Nothing
        Dim oTxbInt As New TextBox
        Dim sDado As String = String.Empty
        Try

            If ProdutosDataGridView.Enabled AndAlso ProdutosDataGridView.RowCount > 0 AndAlso ProdutosDataGridView.CurrentRow.Cells(ProdutosDataGridView.CurrentCell.ColumnIndex).Selected AndAlso (ProdutosDataGridView.CurrentCell.ColumnIndex = Colunas.Compra OrElse ProdutosDataGridView.CurrentCell.ColumnIndex = Colunas.Unitario) Then
                bFoco = ProdutosDataGridView.CurrentCell.ColumnIndex
                oTxbInt.Text = ProdutosDataGridView.CurrentRow.Cells(ProdutosDataGridView.CurrentCell.ColumnIndex).Value
                ' After CellLeave (_hasSelection True) or at position 0, the whole text is
                ' selected, so the first key replaces the value. Otherwise the caret goes to
                ' iPosicao and typing inserts there.
                If _hasSelection OrElse iPosicao = 0 Then
                    If ProdutosDataGridView.CurrentRow.Cells(bFoco).Value IsNot Nothing Then
                        oTxbInt.SelectionLength = ProdutosDataGridView.CurrentRow.Cells(bFoco).Value.ToString.Length
                    Else
                        oTxbInt.SelectionLength = 0
                    End If
                Else
                    oTxbInt.SelectionStart = iPosicao
                End If
                If ProdutosDataGridView.CurrentCell.ColumnIndex = Colunas.Compra Then
                    ' Quantities use ProPublicas.iCasasQtd decimal places and unit prices use
                    ' iCasasVlr.
                    Call FormatVal.Valor(e, oTxbInt, False, ProPublicas.iCasasQtd)
                Else
                    Call FormatVal.Valor(e, oTxbInt, False, ProPublicas.iCasasVlr)
                End If

                ProdutosDataGridView.CurrentRow.Cells(ProdutosDataGridView.CurrentCell.ColumnIndex).Value = oTxbInt.Text
                ProdutosDataGridView.RefreshEdit()
                _hasSelection = False
                ' Backspace (character 8) moves the tracked caret back one, and digits or commas
                ' move it forward. Other keys leave it alone, and the clamp below keeps it from
                ' going negative.
                If e.KeyChar = ChrW(8) Then
                    iPosicao -= 1
                Else
                    If Char.IsNumber(e.KeyChar) OrElse e.KeyChar = ","c Then
                        iPosicao += 1
                    End If
                End If
                If iPosicao < 0 Then
                    iPosicao = 0
                End If
            ElseIf ProdutosDataGridView.Enabled AndAlso ProdutosDataGridView.RowCount > 0 AndAlso ProdutosDataGridView.CurrentRow.Cells(ProdutosDataGridView.CurrentCell.ColumnIndex).Selected Then
                ' In any other selected cell the keystroke is swallowed, so only Compra and
                ' Unitario accept typed input.
                e.Handled = True
            End If
            ' Letters are upper-cased for every key that reaches this point, whatever the target.
            If Char.IsLetter(e.KeyChar) Then
                e.KeyChar = Char.ToUpper(e.KeyChar)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormCpa011_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Routes function keys by KeyValue (113=F2, 118=F7, 119=F8, 120=F9, 123=F12) to the buttons on
    ''' the "Nota" tab or to the general buttons on any other tab. The tab test here compares text
    ''' exactly, while the button handlers compare upper-cased text.
    ''' </summary>
    Private Sub FormCpa011_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Try

            If CpaTabControl.SelectedTab.Text = "Nota" Then
                Select Case e.KeyValue

                    Case 113
                        F2AlternaButton_Click(sender, New System.EventArgs)

                    Case 118
                        F7DadosButton_Click(sender, New System.EventArgs)

                    Case 119
                        F8AlteraButton_Click(sender, New System.EventArgs)

                    Case 120
                        F9SairButton_Click(sender, New System.EventArgs)

                    Case 123
                        F12ConfirmaButton_Click(sender, New System.EventArgs)

                End Select

            Else

                Select Case e.KeyValue

                    Case 113
                        F2Button_Click(sender, New System.EventArgs)

                    Case 118
                        F7Button_Click(sender, New System.EventArgs)

                    Case 119
                        F8Button_Click(sender, New System.EventArgs)

                    Case 120
                        F9Button_Click(sender, New System.EventArgs)

                    Case 123
                        F12Button_Click(sender, New System.EventArgs)

                End Select


            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormCpa011_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Function keys pressed inside the product grid: F5 and F6 call their buttons, Alt+F6 calls
    ''' Marca(True), and F8 on the "Nota" tab opens VerificaMinimo. F7 matches a case but does
    ''' nothing here.
    ''' </summary>
    Private Sub ProdutosDataGridView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ProdutosDataGridView.KeyDown

        Dim iLin As Integer = Nothing
        Dim iCol As Integer = Nothing

        Try

            Select Case e.KeyCode

                Case 116
                    F5Button_Click(sender, New System.EventArgs)

                Case 117
                    If Control.ModifierKeys = Keys.Alt Then
                        Marca(True)
                    Else
                        F6Button_Click(sender, New System.EventArgs)
                    End If

                Case 118

                Case 119
                    If CpaTabControl.SelectedTab.Text = "Nota" Then
                        VerificaMinimo()
                    End If

                ' Enter in Compra or Unitario moves to the same column on the next row and marks
                ' the key handled, so the grid's own Enter navigation does not also run. On the
                ' last row, or in other columns, nothing is done here.
                Case 13
                    iLin = ProdutosDataGridView.CurrentCell.RowIndex
                    iCol = ProdutosDataGridView.CurrentCell.ColumnIndex
                    If ProdutosDataGridView.CurrentCell.ColumnIndex = Colunas.Compra Then
                        If iLin + 1 <= ProdutosDataGridView.RowCount - 1 Then
                            ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(iLin + 1).Cells(Colunas.Compra)
                            ProdutosDataGridView.Rows(iLin + 1).Cells(Colunas.Compra).Selected = True
                            AtualizaGrid(False, False)
                            e.Handled = True
                        End If

                    ElseIf ProdutosDataGridView.CurrentCell.ColumnIndex = Colunas.Unitario Then
                        If iLin + 1 <= ProdutosDataGridView.RowCount - 1 Then
                            ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(iLin + 1).Cells(Colunas.Unitario)
                            ProdutosDataGridView.Rows(iLin + 1).Cells(Colunas.Unitario).Selected = True
                            AtualizaGrid(False, False)
                            e.Handled = True
                        End If
                    Else
                        Exit Sub
                    End If

            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ProdutosDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Enter in an editable ProdutoTextBox runs Produto(); other keys, and Enter while read-only,
    ''' do nothing.
    ''' </summary>
    Private Sub ProdutoTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ProdutoTextBox.KeyDown

        Dim oTabela As New DataTable
        Dim oForm As New Almevik.FormbrowsePrd
        Dim sFiltro As String


        Try

            Select Case e.KeyValue

                Case 13
                    If Not ProdutoTextBox.ReadOnly Then
                        Call Produto()
                    Else
                        Exit Sub
                    End If

            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ProdutoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            ' FechaShow(oMsg) runs in Finally, so it is called after every key press in the box,
            ' not only after Enter.
            Call Auxiliar.FechaShow(oMsg)
        End Try

    End Sub

    ''' <summary>
    ''' When a selected Compra or Unitario cell is left, the method reformats the typed text to the
    ''' configured decimals, stores it as Decimal, and recomputes TOTAL as UNITARIO × COMPRA rounded
    ''' to iCasasVlr. For example, 2.50 × 4 gives TOTAL 10.00. A non-numeric text makes
    ''' Convert.ToDecimal fail, and the error is shown in a message box.
    ''' </summary>
    Private Sub ProdutosDataGridView_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ProdutosDataGridView.CellLeave

        Dim iLin As Integer = Nothing
        Dim iCol As Integer = Nothing
        Dim oTextBusca As New TextBox
        Try

            If ProdutosDataGridView.Enabled Then
                If ProdutosDataGridView.CurrentCell.ColumnIndex = Colunas.Compra OrElse ProdutosDataGridView.CurrentCell.ColumnIndex = Colunas.Unitario Then
                    If ProdutosDataGridView.CurrentRow.Cells(ProdutosDataGridView.CurrentCell.ColumnIndex).Selected Then
                        iLin = ProdutosDataGridView.CurrentCell.RowIndex
                        iCol = ProdutosDataGridView.CurrentCell.ColumnIndex
                        ' EditedFormattedValue is read so that text still being edited is used
                        ' rather than the last committed value.
                        oTextBusca.Text = ProdutosDataGridView.Rows(iLin).Cells(iCol).EditedFormattedValue
                        If ProdutosDataGridView.CurrentCell.ColumnIndex = Colunas.Compra Then
                            Call FormatVal.Valor(Nothing, oTextBusca, True, ProPublicas.iCasasQtd)
                        Else
                            Call FormatVal.Valor(Nothing, oTextBusca, True, ProPublicas.iCasasVlr)
                        End If
                        ProdutosDataGridView.Rows(iLin).Cells(iCol).Value = Convert.ToDecimal(oTextBusca.Text)
                        ProdutosDataGridView.Rows(iLin).Cells("TOTAL").Value = ProdutosDataGridView.Rows(iLin).Cells("UNITARIO").Value * ProdutosDataGridView.Rows(iLin).Cells("COMPRA").Value
                        oTextBusca.Text = ProdutosDataGridView.Rows(iLin).Cells("TOTAL").Value
                        Call FormatVal.Valor(Nothing, oTextBusca, True, ProPublicas.iCasasVlr)
                        ProdutosDataGridView.Rows(iLin).Cells("TOTAL").Value = Convert.ToDecimal(oTextBusca.Text)
                        ProdutosDataGridView.Refresh()

                    End If
                End If

            End If
            ' These two run on every cell leave, even in other columns, so the next KeyPress
            ' starts by replacing the whole value.
            _hasSelection = True
            iPosicao = 0


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ProdutosDataGridView_CellLeave", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


    ''' <summary>
    ''' On a move to a different row, the method scrolls the grid by one row near the visible edge
    ''' and calls AtualizaGrid. The field iRow remembers the last row handled.
    ''' </summary>
    Private Sub ProdutosDataGridView_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProdutosDataGridView.SelectionChanged

        Dim iLast As Integer

        Try

            ' bProd suppresses this handler while it is set.
            If bProd Then
                Exit Sub
            End If
            If iRow = ProdutosDataGridView.CurrentCell.RowIndex Then
                Exit Sub
            End If
            ' Mono raises SelectionChanged inside Rows.Add before the row's values are set.
            If ProdutosDataGridView.CurrentRow.Cells("CODIGO").Value Is Nothing Then Exit Sub

            Try
                ' Scrolling only happens when moving away from a row after the first. For example,
                ' with 10 displayed rows, moving down to row 9 gives 9 + 1 >= 10, so the first
                ' displayed row moves down by one.
                If ProdutosDataGridView.RowCount > 1 Then
                    If iRow > 0 Then
                        iLast = ProdutosDataGridView.DisplayedRowCount(False)
                        If iRow < ProdutosDataGridView.CurrentCell.RowIndex Then
                            If ProdutosDataGridView.CurrentCell.RowIndex + 1 >= iLast Then
                                ProdutosDataGridView.FirstDisplayedScrollingRowIndex += 1
                            End If
                        Else
                            ' Moving up scrolls back one row only when the grid is already
                            ' scrolled and the previous row was at or past the displayed count.
                            If ProdutosDataGridView.FirstDisplayedScrollingRowIndex > 0 Then
                                If iRow + 1 >= iLast Then
                                    ProdutosDataGridView.FirstDisplayedScrollingRowIndex -= 1
                                End If
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception

            End Try

            AtualizaGrid(False, False)
            iRow = ProdutosDataGridView.CurrentCell.RowIndex

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ProdutosDataGridView_SelectionChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' On the "Nota" tab, this toggles the _f2Pressed flag, shown by red text when on and black
    ''' when off, and disables F2Button. The button is disabled and re-enabled around the work and
    ''' again in the error path, so it never stays disabled.
    ''' </summary>
    Private Sub F2AlternaButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F2AlternaButton.Click


        Dim oTabela As New DataTable

        Try
            If F2AlternaButton.Enabled Then

                If CpaTabControl.SelectedTab.Text.ToUpper = "NOTA" Then
                    F2Button.Select()
                    F2Button.Enabled = False
                    _f2Pressed = Not _f2Pressed
                    If Not ProdutoTextBox.ReadOnly Then
                        ProdutoTextBox.Select()
                    End If
                    If _f2Pressed Then
                        F2AlternaButton.ForeColor = Color.Red
                    Else
                        F2AlternaButton.ForeColor = Color.Black
                    End If
                    F2AlternaButton.Enabled = True

                End If

            End If

        Catch ex As Exception
            F2AlternaButton.Enabled = True
            MessageBox.Show(ex.Message, "Erro F2Button", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Needs at least one row in ProdutoNotaDataGridView and the "Nota" tab. It calls Habilita to
    ''' open the header fields (focusing CnpjTextBox) or the product fields (focusing
    ''' DscProdutoTextBox), depending on whether CnpjTextBox is enabled. It always leaves the item
    ''' grid disabled, which also blocks VerificaMinimo.
    ''' </summary>
    Private Sub F7DadosButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F7DadosButton.Click

        Try

            If F7DadosButton.Enabled AndAlso ProdutoNotaDataGridView.Rows.Count > 0 AndAlso CpaTabControl.SelectedTab.Text.ToUpper = "NOTA" Then
                F7DadosButton.Select()
                F7DadosButton.Enabled = False

                If Not CnpjTextBox.Enabled Then
                    Habilita(False, True)
                    CnpjTextBox.Select()
                Else
                    Call Habilita(True, True)
                    DscProdutoTextBox.Select()
                End If
                F7DadosButton.Enabled = True
                ProdutoNotaDataGridView.Enabled = False
            Else
                ' When the main action does not apply, the button only moves focus back to
                ' ProdutoTextBox if that box is editable.
                If F7DadosButton.Enabled AndAlso Not ProdutoTextBox.ReadOnly Then
                    ProdutoTextBox.Select()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F7DadosButtonClick", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Switches ProdutoNotaDataGridView between an edit mode and entry mode. The grid's current
    ''' Enabled state decides which way the switch goes.
    ''' </summary>
    Private Sub F8AlteraButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F8AlteraButton.Click

        Dim bLib As Boolean = False

        Try
            If F8AlteraButton.Enabled AndAlso ProdutoNotaDataGridView.Rows.Count > 0 AndAlso CpaTabControl.SelectedTab.Text.ToUpper = "NOTA" Then
                F8AlteraButton.Select()
                F8AlteraButton.Enabled = False
                bLib = Not ProdutoNotaDataGridView.Enabled

                If bLib Then

                    Habilita(False, False)

                    ' DoEvents lets pending UI messages finish after Habilita before the grid is
                    ' enabled and focused.
                    Application.DoEvents()
                    ProdutoNotaDataGridView.Enabled = bLib
                    ProdutoNotaDataGridView.Focus()
                    ProdutoNotaDataGridView.Select()
                    ' Row 0 exists here because the Count > 0 check above guards this branch.
                    ProdutoNotaDataGridView.Rows(0).Cells(Coluns.CODIGO).Selected = True
                Else
                    ' Returning to entry mode disables the grid, re-enables the entry fields,
                    ' clears the screen through Limpatela(False), and puts focus on the
                    ' description box.
                    Application.DoEvents()
                    ProdutoNotaDataGridView.Enabled = bLib
                    Call Habilita(True, False)
                    Limpatela(False)
                    DscProdutoTextBox.Select()
                    DscProdutoTextBox.SelectAll()
                End If
                F8AlteraButton.Enabled = True
            Else
                If F8AlteraButton.Enabled AndAlso DscProdutoTextBox.Enabled Then
                    DscProdutoTextBox.Select()
                    DscProdutoTextBox.SelectAll()
                End If
            End If
        Catch ex As Exception
            F8AlteraButton.Enabled = True
            MessageBox.Show(ex.Message, "Erro F8AlteraButton", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' On the "Nota" tab this sets _exitRequested and closes the form. When items exist it first
    ''' asks for confirmation, with No as the default.
    ''' </summary>
    Private Sub F9SairButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9SairButton.Click

        Try

            If F9SairButton.Enabled AndAlso CpaTabControl.SelectedTab.Text.ToUpper = "NOTA" Then
                F9SairButton.Focus()
                F9SairButton.Select()
                F9SairButton.Enabled = False
                _exitRequested = True
                If ProdutoNotaDataGridView.Rows.Count > 0 Then

                    If MessageBox.Show("Cancela Operação?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        Me.Close()
                        ' The sRestore file is deleted only after a confirmed cancel with items
                        ' present, not on the direct close when the item grid is empty.
                        If System.IO.File.Exists(sRestore) Then
                            System.IO.File.Delete(sRestore)
                        End If
                    End If

                Else
                    Me.Close()
                End If
                F9SairButton.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F9SairButton", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F9SairButton.Enabled = True
        End Try


    End Sub


End Class
