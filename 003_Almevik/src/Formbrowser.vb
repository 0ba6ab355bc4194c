' Shows a caller-filled DataTable in a grid as a modal pick list, with layout, key columns,
' buttons and rules chosen by the code in _sTipo. The caller sets the public fields before showing
' the form. Load binds a copy of _objData, hides every column, then unhides, labels and orders the
' ones for that type, adds a "Sel" checkbox column where rows can be marked, and sizes the form to
' the visible columns. F5/Space toggles the current row, F6 toggles every row, and F12 or Enter
' copies the marked rows (or the current row) from _objData into _dtSel, shaped by
' DesenhaDataTable, and closes with OK. Escape/F9 closes with Cancel and sets _bEsc. Grid rows are
' mapped back to _objData by their position in the bound copy, so the two tables must keep the
' same row order.
Imports System.Data.SqlClient
Imports Conexao
Imports System.Windows.Forms
Imports Auxiliares

''' <summary>
''' Modal list form. Callers read the outcome from DialogResult, _dtSel, _bF12 and _bEsc, and
''' BrowseTableRow gives a single-row lookup by key.
''' </summary>
Public Class Formbrowser
    ''' <summary>
    ''' Index into _objData of the found row, or -1 for none. BrowseTableRow only searches when this
    ''' is already 0 or more and then overwrites it with the match. Every cancel path resets it to
    ''' -1.
    ''' </summary>
    Dim _iCurrenRow As Integer = -1
    ''' <summary>
    ''' Helper whose CultureChange is called with "A" at the start of Load and with "V" in the
    ''' Finally of BrowseTableRow.
    ''' </summary>
    Dim _oData As New Data
    ''' <summary>
    ''' Key column list set by Load for each type. It is either one column name, such as
    ''' "COD_BANCO", or semicolon-separated names with a trailing ";", such as
    ''' "IDE_SEQFIS;COD_PRODUTO;". BrowseTableRow reads its parts by position, so the order here
    ''' must match the order of the values in _sCodBrown.
    ''' </summary>
    Dim _sCampo As String = String.Empty
    ''' <summary>
    ''' Key values looked up by BrowseTableRow, in the same semicolon layout as _sCampo. Part 1 is
    ''' compared with the first column named in _sCampo, part 2 with the second, and so on.
    ''' </summary>
    Dim _sCodBrown As String = String.Empty

    ''' <summary>
    ''' Source rows supplied by the caller. The grid is bound to a Copy, so marks and sorting happen
    ''' on the copy, and F12 imports from this table using the row's index in the copy. Rows must
    ''' not be added, removed or reordered here while the form is open.
    ''' </summary>
    Public _objData As New System.Data.DataTable
    ''' <summary>
    ''' Result of F12. It is rebuilt with the type's columns on each F12, gets one imported row per
    ''' accepted selection, and is replaced by an empty column-less table whenever F12 rejects the
    ''' selection.
    ''' </summary>
    Public _dtSel As New System.Data.DataTable
    ''' <summary>
    ''' Browse type code. It picks the result columns in DesenhaDataTable, the visible layout and
    ''' key in Load, the toggle and confirmation rules in F5, F9 and F12, and which keys the KeyDown
    ''' handlers act on.
    ''' </summary>
    Public _sTipo As String = ""
    Public _sTitulo As String = ""
    ''' <summary>
    ''' Caller name. It is only tested in F12 for type O: if it contains "checkout" in any letter
    ''' case, budget numbers with an authorization are not collected and the multi-budget PBM
    ''' refusal does not apply.
    ''' </summary>
    Public _sQuemChamou As String = ""
    Public _bNotEcf As Boolean
    ''' <summary>
    ''' Set to True only when F12 accepts the selection and closes the form with OK.
    ''' </summary>
    Public _bF12 As Boolean
    ''' <summary>
    ''' Set to True when F9/Escape closes the form with Cancel.
    ''' </summary>
    Public _bEsc As Boolean
    ''' <summary>
    ''' In types O and O1, True shows the NRO_AUTORIZACAO column, hides the Sel checkbox and narrows
    ''' several columns. False shows the selection labels and buttons instead.
    ''' </summary>
    Public _bPbm As Boolean
    ''' <summary>
    ''' For type Y, Shown copies this value into every row's Sel cell, so the caller decides whether
    ''' the list opens all marked or all clear.
    ''' </summary>
    Public _bF6 As Boolean

    ''' <summary>
    ''' Sends a click on checkbox content through F5Button_Click, so the mouse uses the same toggle,
    ''' running-total and move-to-next-row logic as the keyboard. CellBeginEdit cancels every edit,
    ''' so the grid would never change the checkbox itself. The test accepts the column either by
    ''' column type or by cell type.
    ''' </summary>
    Private Sub DataGrid_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid.CellContentClick
        Try
            If DataGrid.Columns(e.ColumnIndex).CellType = GetType(DataGridViewCheckBoxColumn) _
            OrElse DataGrid.Columns(e.ColumnIndex).CellType = GetType(DataGridViewCheckBoxCell) Then
                ' F5Button_Click works on DataGrid.CurrentCell, which the click has made the
                ' clicked cell, so the row that was clicked is the one toggled.
                F5Button_Click(sender, New System.EventArgs)
            End If
        Catch ex As Exception
            ' Errors are shown in a message box titled with the handler's name and are not
            ' rethrown, so the form stays open. The other handlers follow the same pattern.
            MessageBox.Show(Me, ex.Message, "Erro DataGrid_CellContentClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the Sel mark of the current row, keeping the running total up to date for type T,
    ''' and then moves the current cell down one row. Pressing F5 or Space repeatedly therefore
    ''' walks down the list marking or unmarking rows one by one.
    ''' </summary>
    Private Sub F5Button_Click(sender As Object, e As System.EventArgs) Handles F5Button.Click
        Dim bValor As Boolean = False
        Dim dTotal As Decimal = 0
        Dim iRow As Integer = -1
        Try
            ' When the grid has no rows, CurrentCell is Nothing, so this line throws and the Catch
            ' shows the error box without changing anything.
            iRow = DataGrid.CurrentCell.RowIndex
            Select Case _sTipo
                ' Types P, O and Y just flip the mark. O1 has a hidden Sel column and does not
                ' show the F5 button, so it does not come here through the button.
                Case "P", "O", "Y"
                    DataGrid.Rows(iRow).Cells("sel").Value = Not (DataGrid.Rows(iRow).Cells("sel").Value)
                ' Type T keeps TotalLabel as a running sum of VLR_LIQUIDO over the marked rows,
                ' updated by the difference for this one row rather than recomputed.
                Case "T"
                    If DataGrid.Rows.Count > 0 Then
                        bValor = Not (DataGrid.Rows(iRow).Cells("sel").Value)
                        ' The current label text is parsed back to a number with the current
                        ' culture, so TotalLabel must always hold text that Convert.ToDecimal
                        ' accepts. Example: label 10.00, unmarked row with VLR_LIQUIDO 4.50
                        ' becomes marked, giving 14.50; unmarking it again gives 10.00.
                        dTotal = Convert.ToDecimal(TotalLabel.Text)
                        'informações digitadas
                        If bValor = False AndAlso DataGrid.Rows(iRow).Cells("VLR_LIQUIDO").Value > 0 Then
                            dTotal = dTotal - DataGrid.Rows(iRow).Cells("VLR_LIQUIDO").Value
                            TotalLabel.Text = objAUX.FormatDec(dTotal, iCasasVlr, True)
                        ElseIf bValor = True AndAlso DataGrid.Rows(iRow).Cells("VLR_LIQUIDO").Value > 0 Then
                            dTotal = dTotal + DataGrid.Rows(iRow).Cells("VLR_LIQUIDO").Value
                            TotalLabel.Text = objAUX.FormatDec(dTotal, iCasasVlr, True)
                        End If
                        ' The mark is written after the total so that bValor, the new state,
                        ' decides whether to add or subtract.
                        DataGrid.Rows(iRow).Cells("sel").Value = bValor
                    End If
            End Select

            ' On the last row there is no next row, so the current cell stays where it is.
            If iRow < (DataGrid.Rows.Count - 1) Then
                DataGrid.Rows(iRow + 1).Selected = True
                ' Setting CurrentCell to a hidden cell throws, so the loop looks for the first
                ' visible cell of the next row, in collection order rather than display order.
                For i As Integer = 0 To DataGrid.Columns.Count - 1
                    If DataGrid.Rows(iRow + 1).Cells(i).Visible Then
                        DataGrid.CurrentCell = DataGrid.Rows(iRow + 1).Cells(i)
                        Exit For
                    End If
                Next
            End If
            DataGrid.Refresh()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Marks every row or clears every row. The new state is the opposite of the first row's mark,
    ''' so a mixed list becomes all marked when row 0 is clear, and all clear otherwise.
    ''' </summary>
    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click
        Dim bStatus As Boolean = False
        Try
            ' Column lookup by name is case-insensitive, so "SEL" finds the "Sel" column. A cell
            ' that has never been set compares equal to False, so the first press on a fresh list
            ' marks everything. An empty grid throws at Rows(0) and ends in the error box.
            If DataGrid.Rows(0).Cells("SEL").Value = False Then bStatus = True
            For iPos As Integer = 0 To DataGrid.Rows.Count - 1
                DataGrid.Rows(iPos).Cells("SEL").Value = bStatus
            Next
            ' TotalLabel is visible only for types T and Y. After a mass toggle the total is
            ' rebuilt from scratch by AtualizaValores instead of being adjusted row by row.
            If TotalLabel.Visible Then AtualizaValores()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Cancels the browse. For O and O1 it closes at once. For P and T it asks for confirmation if
    ''' anything is marked. Other types close without asking.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As System.EventArgs) Handles F9Button.Click
        Dim bValor As Boolean = False
        Dim sAbandona As String = String.Empty

        Try
            Select Case _sTipo
                Case "P"
                    sAbandona = "Abandona Seleção de Itens ?"
                Case "T"
                    sAbandona = "Abandona Seleção de Itens de Troca ?"
                Case "O", "O1"
                    ' O and O1 skip the marked-row check and the visibility test below, so Escape
                    ' always closes these lists.
                    _iCurrenRow = -1
                    DialogResult = Windows.Forms.DialogResult.Cancel
                    _bEsc = True
                    Exit Sub
            End Select
            ' A key press passes Nothing for e, so Escape/F9 cancels even when the F9 button is
            ' hidden. A real button click can only come from a visible button.
            If F9Button.Visible OrElse IsNothing(e) = True Then
                F9Button.Enabled = True

                If DataGrid.Columns.Contains("Sel") Then
                    For iPos As Integer = 0 To DataGrid.Rows.Count - 1
                        ' CBool of an unset cell is False, so rows never touched do not count as
                        ' marked.
                        If CBool(DataGrid.Rows(iPos).Cells("Sel").Value) = True Then
                            bValor = True
                            Exit For
                        End If
                    Next
                End If
                If bValor Then
                    ' sAbandona is only filled for P and T, so the other types reach the cancel
                    ' below without a question.
                    If sAbandona <> String.Empty Then
                        ' Button2 (No) is the default, so pressing Enter at this question keeps
                        ' the form open. Answering No leaves DialogResult unset and the marks
                        ' intact.
                        If MessageBox.Show(Me, sAbandona, "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then Exit Sub
                    End If
                End If

                ' Setting DialogResult on a modally shown form closes it, so these three lines are
                ' the actual cancel.
                _iCurrenRow = -1
                DialogResult = Windows.Forms.DialogResult.Cancel
                _bEsc = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Re-enables the button whichever way the handler exits, including after an early Exit
            ' Sub or an error.
            If F9Button.Enabled = False Then F9Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Accepts the selection. It builds _dtSel from the marked rows, or from the current row when
    ''' Enter was pressed with nothing marked. It then applies the type-specific refusals and the
    ''' confirmation question, and only then sets _bF12 and closes with OK. Every refusal leaves the
    ''' form open.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As System.EventArgs) Handles F12Button.Click
        Dim sPergunta As String = ""
        Dim sBrown As String = ""
        Dim sChaveCompara As String = ""
        Dim sPbm As String = ""
        Dim iCont As Integer = 0
        Dim iRow As Integer = 0
        Dim iPosi As Integer = 0
        Dim bFlgCheck As Boolean = False

        Try
            ' The button is disabled while the handler runs and re-enabled in Finally. The message
            ' boxes below process input, so this stops a second Enter or F12 from starting a
            ' nested run.
            If F12Button.Enabled = True Then
                F12Button.Enabled = False
                ' Only values whose column names exist in this table are kept by ImportRow. A
                ' field a caller needs back must therefore be listed in DesenhaDataTable for the
                ' type, not only present in _objData.
                _dtSel = DesenhaDataTable()

                ' Used for the Enter fallback when nothing is marked. With an empty grid
                ' CurrentCell is Nothing, so this line throws and the error box is shown.
                iRow = DataGrid.CurrentCell.RowIndex

                ' sPergunta is the confirmation asked before closing; it stays empty for O and for
                ' unlisted types, so those close without a question. sBrown names the items in the
                ' "none selected" messages and stays empty for unlisted types.
                Select Case _sTipo
                    Case "P"
                        sPergunta = "Confirma Seleção de Produtos para Receita Identificada ?"
                        sBrown = "Produtos"
                    Case "T"
                        sPergunta = "Confirma Itens para Troca ?"
                        sBrown = "Produtos"
                    Case "O"
                        sBrown = "Orçamentos"
                    Case "Y"
                        sPergunta = "Confirma Seleção de Movimentação para Nota ?"
                        sBrown = "Movimentação"
                End Select

                sChaveCompara = String.Empty
                sPbm = String.Empty
                iCont = 0

                ' Types without a Sel column (A, B, C, D, and so on) skip this loop, so for them
                ' only the Enter fallback below can select a row.
                If DataGrid.Columns.Contains("Sel") Then
                    For iPos As Integer = 0 To DataGrid.Rows.Count - 1
                        With DataGrid.Rows.Item(iPos)
                            If CBool(.Cells("Sel").Value) = True Then
                                ' For type O, each marked budget with a non-blank NRO_AUTORIZACAO
                                ' is collected. DBNull cells give "" through ToString and so are
                                ' treated as blank.
                                If _sTipo = "O" AndAlso Not String.IsNullOrEmpty(.Cells("NRO_AUTORIZACAO").Value.ToString()) Then
                                    If sPbm <> String.Empty Then
                                        sPbm = sPbm & ";"
                                    End If
                                    sPbm = sPbm & DataGrid.Rows.Item(iPos).Cells("COD_PBM").Value.ToString()
                                    ' Outside a checkout caller the budget numbers are joined with
                                    ' ", ". Example: marked budgets 101 and 102 both with
                                    ' authorizations give sChaveCompara "101, 102", which is later
                                    ' shown in the refusal message.
                                    If _sQuemChamou.ToLower.IndexOf("checkout") < 0 Then
                                        sChaveCompara &= IIf(sChaveCompara <> "", ", ", "") & DataGrid.Rows.Item(iPos).Cells("NRO_ORCAMENTO").Value.ToString()
                                    End If
                                End If
                                ' Finds the row's position in the bound copy through
                                ' DataBoundItem, which stays correct when the grid is sorted (type
                                ' Y allows sorting). IndexOf gives -1 for a row not in the table,
                                ' such as the grid's new-row placeholder, and that row is skipped.
                                iPosi = (DirectCast(DataGrid.DataSource, DataTable).Rows.IndexOf(DirectCast(DataGrid.Rows.Item(iPos).DataBoundItem, DataRowView).Row))
                                If iPosi > -1 Then
                                    iCont = iCont + 1
                                    ' The copy and _objData share row order, so the same index
                                    ' selects the original row. Its values go into _dtSel,
                                    ' converted to any typed columns there.
                                    _dtSel.ImportRow(_objData.Rows(iPosi))
                                End If
                            End If
                        End With
                    Next
                End If


                'NÃO Houve valores marcados...
                If iCont < 1 AndAlso IsNothing(e) = True Then
                    ' Only the keyboard path (e is Nothing) falls back to the current row, which
                    ' makes Enter pick the highlighted row in single-choice lists. Clicking the
                    ' F12 button or pressing the F12 key with nothing marked skips this and
                    ' reaches the "none selected" handling below.
                    If iRow > -1 Then
                        iPosi = (DirectCast(DataGrid.DataSource, DataTable).Rows.IndexOf(DirectCast(DataGrid.Rows.Item(iRow).DataBoundItem, DataRowView).Row))
                        If iPosi > -1 Then
                            iCont = 1
                            _dtSel.ImportRow(_objData.Rows(iPosi))
                        End If
                    Else
                        _dtSel = New DataTable
                        ' -999 means the refusal has already been reported, and it stops the final
                        ' block from showing a second message.
                        iCont = -999
                        DataGrid.Select()
                        MessageBox.Show(Me, "Não há " & sBrown & " Selecionados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If

                'Há marcas de Impressos.
                If iCont > 1 AndAlso _sTipo = "O" Then
                    ' With two or more budgets selected, a non-empty sChaveCompara means at least
                    ' one of them carries an authorization, and joining them is refused with
                    ' _dtSel emptied. For checkout callers sChaveCompara stays empty, so this
                    ' refusal does not apply to them.
                    If Not bFlgCheck AndAlso Not String.IsNullOrEmpty(sChaveCompara) Then
                        _dtSel = New DataTable
                        iCont = -999
                        MessageBox.Show(Me, "Orçamento(s) " & sChaveCompara & " Possui(em) PBM(s) Identificado(s), " & vbCr & "Não Permitido Junção de Vendas !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        DataGrid.Select()
                        Exit Sub
                    End If
                    ' Joining several budgets is also refused when the company row's COD_RAMO is
                    ' "R" (any letter case), whatever the budgets contain.
                    If Publicas.drEmpresa("COD_RAMO").ToString().ToUpper() = "R" Then
                        _dtSel = New DataTable
                        iCont = -999
                        MessageBox.Show(Me, "Ramo de Atividade não Permite Junção de Vendas !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        DataGrid.Select()
                        Exit Sub
                    End If
                End If

                'Houve valores marcados...
                If iCont > 0 AndAlso _sTipo = "C" _
                AndAlso _dtSel.Columns.IndexOf("COD_PBM") >= 0 AndAlso _dtSel.Rows(0).Item("COD_PBM").ToString() = "T" Then
                    ' For type C, the only selected row (taken from the Enter fallback, since C
                    ' has no Sel column) is refused when its COD_PBM is "T". The column check
                    ' first keeps Item("COD_PBM") from throwing if the result table lacked that
                    ' column.
                    _dtSel = New DataTable
                    iCont = -999

                    MessageBox.Show(Me, "Não é Possivel Alterar Unidades de Produtos !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    DataGrid.Select()
                    Exit Sub
                End If

                ' Final decision. With rows selected, types other than O may ask sPergunta. With
                ' nothing selected, P still closes with OK and an empty _dtSel, while other types
                ' show "none selected" (unless -999 was set) and stay open.
                If _dtSel.Rows.Count > 0 Then
                    If _sTipo <> "O" AndAlso sPergunta <> String.Empty Then
                        ' Answering No, the default, returns with the form open. Finally then
                        ' re-enables the F12 button so the user can adjust the marks and try
                        ' again.
                        If MessageBox.Show(Me, sPergunta, "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then Exit Sub
                    End If
                ElseIf _sTipo <> "P" Then
                    If iCont <> -999 Then
                        MessageBox.Show(Me, "Não Há " & sBrown & " Selecionados!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    Exit Sub
                End If

                ' Reached with rows in _dtSel, or with none for type P. Setting DialogResult
                ' closes the modal form.
                _bF12 = True
                DialogResult = Windows.Forms.DialogResult.OK
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If F12Button.Enabled = False Then F12Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes TotalLabel after F6. Since F6 gives every row the same mark, row 0 stands for all
    ''' rows: when it is marked, VLR_LIQUIDO is summed over every row; otherwise the total is zero.
    ''' Example: rows 4.50, 10.00 and 0.00 all marked give 14.50.
    ''' </summary>
    Private Sub AtualizaValores()
        Dim dTotal As Decimal = 0
        Try
            ' When the grid has no VLR_LIQUIDO column, as in type Y, the Else branch runs and the
            ' label shows a formatted zero. Unlike F5, this sum also counts zero and negative
            ' values.
            If CBool(DataGrid.Rows(0).Cells("sel").Value) AndAlso DataGrid.Columns.Contains("VLR_LIQUIDO") Then
                'informações digitadas
                For iLoop As Integer = 0 To DataGrid.Rows.Count - 1
                    dTotal += DataGrid.Rows(iLoop).Cells("VLR_LIQUIDO").Value
                Next
                TotalLabel.Text = objAUX.FormatDec(dTotal, iCasasVlr, True)
            Else
                TotalLabel.Text = objAUX.FormatDec(0, iCasasVlr, True)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AtualizaValores", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the _objData row whose key columns, named in _sCampo, equal the parts of
    ''' _sCodBrown, and returns it, or Nothing when there is no match. It only searches when
    ''' _iCurrenRow is already 0 or more on entry. It walks the grid's row count but reads _objData,
    ''' so both must hold the same rows.
    ''' </summary>
    Public Function BrowseTableRow() As DataRow
        Dim oFont As New Font(DataGrid.Font, FontStyle.Bold)

        Try
            If _iCurrenRow >= 0 Then
                Dim iPos As Integer
                Dim iParam As Integer

                ' The number of ";" in the key, as reported by objSTR.Occurs, picks how many key
                ' parts are compared: 0 compares the whole _sCampo column with the whole key, 2
                ' compares two columns and 3 compares three. Any other count matches no Case, so
                ' nothing is found.
                iParam = objSTR.Occurs(_sCodBrown, ";")
                ' Cleared first so that a key with no match yields Nothing.
                _iCurrenRow = -1
                For iPos = 0 To (DataGrid.RowCount - 1)
                    Select Case iParam
                        Case 0
                            ' Single-column match. The cell is compared as an Object with the key
                            ' string, whereas the multi-column cases compare ToString forms.
                            If _objData.Rows(iPos).Item(_sCampo) = _sCodBrown Then
                                _iCurrenRow = iPos
                                Exit For
                            End If
                        Case 2
                            ' Both parts must match; the first matching row in table order wins.
                            ' Example: _sCampo "IDE_SEQFIS;COD_PRODUTO;" pairs IDE_SEQFIS with
                            ' part 1 of _sCodBrown and COD_PRODUTO with part 2.
                            If _objData.Rows(iPos).Item(objSTR.RetString(_sCampo, ";", 1)).ToString = objSTR.RetString(_sCodBrown, ";", 1) AndAlso _objData.Rows(iPos).Item(objSTR.RetString(_sCampo, ";", 2)).ToString = objSTR.RetString(_sCodBrown, ";", 2) Then
                                _iCurrenRow = iPos
                                Exit For
                            End If
                        Case 3
                            ' Three-part keys, such as "COD_LOJA;DTA_HRA_VENDA;NRO_VENDA;" for
                            ' type G, need all three columns to match.
                            If _objData.Rows(iPos).Item(objSTR.RetString(_sCampo, ";", 1)).ToString = objSTR.RetString(_sCodBrown, ";", 1) AndAlso _objData.Rows(iPos).Item(objSTR.RetString(_sCampo, ";", 2)).ToString = objSTR.RetString(_sCodBrown, ";", 2) AndAlso _objData.Rows(iPos).Item(objSTR.RetString(_sCampo, ";", 3)).ToString = objSTR.RetString(_sCodBrown, ";", 3) Then
                                _iCurrenRow = iPos
                                Exit For
                            End If
                    End Select
                Next
            End If

            If _iCurrenRow >= 0 Then
                Return _objData.Rows(_iCurrenRow)
            Else
                Return Nothing
            End If

        Catch ex As Exception
            ' Errors are passed to the caller instead of being shown, since this method is called
            ' from outside the form.
            Throw ex
        Finally
            ' Runs on every exit, whether a row is returned, Nothing is returned or an error is
            ' thrown.
            _oData.CultureChange("V")
            oFont.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Cancels every cell edit, so the grid is read-only even for the Sel checkbox. Marks change
    ''' only through code: F5, F6, the content-click handler and Shown.
    ''' </summary>
    Private Sub DataGrid_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGrid.CellBeginEdit
        Try
            e.Cancel = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DataGrid_CellBeginEdit", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the empty result table for the current type; F12 fills it by ImportRow. Columns added
    ''' without a type are String, so imported values arrive as text except in the DateTime,
    ''' Decimal, Int32 and Int64 columns given here. A type with no Case gets a table with no
    ''' columns, into which ImportRow copies no values.
    ''' </summary>
    Private Function DesenhaDataTable() As DataTable
        Dim oDataTable As DataTable
        Dim oDtCol As DataColumnCollection

        Try
            oDataTable = New DataTable
            oDtCol = oDataTable.Columns

            Select Case _sTipo
                Case "A"          'USUÁRIO
                    oDtCol.Add("COD_USUARIO_SISTEMA")
                    oDtCol.Add("DSC_USUARIO_SISTEMA")

                Case "B"          'BANCOS
                    oDtCol.Add("COD_BANCO")
                    oDtCol.Add("DSC_BANCO")
                ' Type C keeps COD_PBM so that F12 can refuse a selection whose COD_PBM is "T".
                Case "C"          'ITENS ORC./VENDA
                    oDtCol.Add("IDE_SEQFIS")
                    oDtCol.Add("COD_PRODUTO")
                    oDtCol.Add("DSC_PRODUTO")
                    oDtCol.Add("QTD_PEDIDO")
                    oDtCol.Add("VALOR_VENDA")
                    oDtCol.Add("VLR_TOTAL_FINAL")
                    oDtCol.Add("COD_PBM")

                Case "D"          'PRODUTO
                    oDtCol.Add("COD_PRODUTO")
                    oDtCol.Add("DSC_PRODUTO")
                Case "E"          'ENDEREÇOS
                    oDtCol.Add("COD_CLIENTE")
                    oDtCol.Add("COD_TIPO_ENDERECO")
                    oDtCol.Add("COD_LOJA")
                    oDtCol.Add("NOME_LOGRADOURO")
                    oDtCol.Add("MUNICIPIO")
                    oDtCol.Add("BAIRRO")
                    oDtCol.Add("NRO_CEP")
                    oDtCol.Add("NRO_FONE")
                    oDtCol.Add("NRO_IMOVEL")
                    oDtCol.Add("COMPL_LOGR")
                ' Type F has many typed columns. The matching values in _objData must convert to
                ' DateTime, Decimal or Int32, or ImportRow raises an error that F12 shows in its
                ' message box.
                Case "F"  'ORÇAMENTO DEVOLUÇÃO e VENDA
                    oDtCol.Add("NRO_CARTAO")
                    oDtCol.Add("NOME_FANTASIA")
                    oDtCol.Add("COD_CLIENTE")
                    oDtCol.Add("COD_CONSUMIDOR")
                    oDtCol.Add("DTA_ORCAMENTO", Type.GetType("System.DateTime"))
                    oDtCol.Add("NRO_ORCAMENTO")
                    oDtCol.Add("VLR_ORCAMENTO", Type.GetType("System.Decimal"))
                    oDtCol.Add("TEMPO")
                    oDtCol.Add("COD_VENDEDOR")
                    oDtCol.Add("DSC_USUARIO_SISTEMA")
                    oDtCol.Add("VLR_TROCA", Type.GetType("System.Decimal"))

                    oDtCol.Add("STS_ORCAMENTO")
                    oDtCol.Add("COD_TIPO_DESCONTO")
                    oDtCol.Add("DSC_OBSERVACAO")
                    oDtCol.Add("COD_ENTREGADOR")
                    oDtCol.Add("PER_DESCONTO", Type.GetType("System.Decimal"))
                    oDtCol.Add("COD_PBM")
                    oDtCol.Add("NRO_AUTORIZACAO")
                    oDtCol.Add("NRO_CARTAO_PBM")
                    oDtCol.Add("ITENS")
                    oDtCol.Add("FLG_FIDELIDADE")
                    oDtCol.Add("FLG_PROGRAMA")
                    oDtCol.Add("FLG_SENHA")
                    oDtCol.Add("QTD_PONTOS", Type.GetType("System.Decimal"))
                    oDtCol.Add("COD_CONVENIO")
                    oDtCol.Add("FLG_EXPEDICAO")
                    oDtCol.Add("VLR_FRETE")
                    oDtCol.Add("PER_SERVICO", Type.GetType("System.Decimal"))
                    oDtCol.Add("VLR_SERVICO", Type.GetType("System.Decimal"))
                    oDtCol.Add("FLG_TIPO_SERVICO")
                    oDtCol.Add("COD_TIPO_FRETE")
                    oDtCol.Add("DSC_TIPO_FRETE")
                    oDtCol.Add("NRO_DIAS_PRAZO", Type.GetType("System.Int32"))
                    oDtCol.Add("NRO_DIAS_ENTREGA", Type.GetType("System.Int32"))

                Case "G"          'MOVIMENTAÇÕES / CANCELAMENTO ECF e NF
                    oDtCol.Add("COD_LOJA")
                    oDtCol.Add("DTA_HRA_VENDA")
                    oDtCol.Add("NRO_VENDA")
                    oDtCol.Add("NRO_CONTROLE")
                    oDtCol.Add("DATA")
                    oDtCol.Add("HORAS")
                    oDtCol.Add("KEY_ACESSO")
                    oDtCol.Add("NRO_CNPJ")
                    oDtCol.Add("NRO_PROTOCOLO")
                    oDtCol.Add("NRO_SERIE")
                    oDtCol.Add("STS_CFEC")

                Case "H"          'OCORRENCIAS DE CLIENTES
                    oDtCol.Add("DTA_OCORRENCIA")
                    oDtCol.Add("DATA")
                    oDtCol.Add("DSC_OCORRENCIA")
                    oDtCol.Add("COD_USUARIO")
                Case "L"          'LOTES DE PRODUTOS
                    oDtCol.Add("COD_PRODUTO")
                    oDtCol.Add("NRO_MOVIMENTACAO")
                    oDtCol.Add("DTA_MOVIMENTACAO", Type.GetType("System.DateTime"))
                    oDtCol.Add("COD_LOJA")
                    oDtCol.Add("NRO_LOTE")
                    oDtCol.Add("QTA_LOTE")
                    oDtCol.Add("DTA_FABRICACAO", Type.GetType("System.DateTime"))
                    oDtCol.Add("DTA_VENCIMENTO", Type.GetType("System.DateTime"))
                Case "M"          'Promoções
                    oDtCol.Add("COD_PROMOCAO")
                    oDtCol.Add("DSC_PROMOCAO")
                    oDtCol.Add("VLR_FINAL")
                    oDtCol.Add("VALOR_PROMO")
                    oDtCol.Add("COD_PRODUTO")
                    oDtCol.Add("VALOR_CADASTRO")
                    oDtCol.Add("NRO_DESCONTO")
                    oDtCol.Add("STATUS_PRODUTO")
                    oDtCol.Add("FLAG_TABELA")

                ' "NCE" shares the "N" columns and adds the two protocol columns below.
                Case "N", "NCE"               'NOTAS FISCAIS
                    oDtCol.Add("COD_LOJA")
                    oDtCol.Add("COD_RELACIONA")
                    oDtCol.Add("FLAG_RELACIONA")
                    oDtCol.Add("FLAG_SITUACAO")
                    oDtCol.Add("IDE_NOTA")
                    oDtCol.Add("NRO_SERIE")
                    oDtCol.Add("NRO_NOTA")
                    oDtCol.Add("NRO_CNPJ")
                    oDtCol.Add("VLR_LIQUIDO")
                    oDtCol.Add("DTA_HRA_NOTA")
                    oDtCol.Add("DATA")
                    oDtCol.Add("HORAS")
                    If _sTipo = "NCE" Then
                        oDtCol.Add("NRO_PROTOCOLO")
                        oDtCol.Add("NRO_PROTOCOLO_COMPROVANTE")
                    End If

                ' Type O carries NRO_ORCAMENTO, COD_PBM and NRO_AUTORIZACAO, among many others;
                ' F12 reads the same names from the grid when it checks for a multi-budget PBM
                ' join.
                Case "O"          'ORÇAMENTOS
                    oDtCol.Add("STS_ORCAMENTO")
                    oDtCol.Add("NRO_ORCAMENTO")
                    oDtCol.Add("COD_CLIENTE")
                    oDtCol.Add("COD_CONSUMIDOR")
                    oDtCol.Add("NOME_FANTASIA")
                    oDtCol.Add("COD_VENDEDOR")
                    oDtCol.Add("DSC_USUARIO_SISTEMA")
                    oDtCol.Add("DTA_ORCAMENTO", Type.GetType("System.DateTime"))
                    oDtCol.Add("HORAS")
                    oDtCol.Add("VLR_VENDA")
                    oDtCol.Add("VLR_TROCA")
                    oDtCol.Add("COD_TIPO_DESCONTO")
                    oDtCol.Add("DSC_REFERENCIA")
                    oDtCol.Add("DSC_OBSERVACAO")
                    oDtCol.Add("DSC_VEICULO")
                    oDtCol.Add("COD_ENTREGADOR")
                    oDtCol.Add("PER_DESCONTO")
                    oDtCol.Add("COD_PBM")
                    oDtCol.Add("NRO_AUTORIZACAO")
                    oDtCol.Add("COD_LOJA")
                    oDtCol.Add("NRO_CARTAO_PBM")
                    oDtCol.Add("FLG_FIDELIDADE")
                    oDtCol.Add("FLG_PROGRAMA")
                    oDtCol.Add("FLG_SENHA")
                    oDtCol.Add("QTD_PONTOS", Type.GetType("System.Decimal"))
                    oDtCol.Add("COD_CONVENIO")
                    oDtCol.Add("FLG_EXPEDICAO")
                    oDtCol.Add("NOME_CONSUMIDOR")
                    oDtCol.Add("VLR_FRETE")
                    oDtCol.Add("NRO_ECOMMERCE")
                    oDtCol.Add("IDE_PEDIDO")
                    oDtCol.Add("DSC_TRANSPORTADORA")
                    oDtCol.Add("PER_SERVICO", Type.GetType("System.Decimal"))
                    oDtCol.Add("VLR_SERVICO", Type.GetType("System.Decimal"))
                    oDtCol.Add("FLG_TIPO_SERVICO")
                    oDtCol.Add("COD_TIPO_FRETE")
                    oDtCol.Add("DSC_TIPO_FRETE")
                    oDtCol.Add("NRO_DIAS_PRAZO", Type.GetType("System.Int32"))
                    oDtCol.Add("NRO_DIAS_ENTREGA", Type.GetType("System.Int32"))
                    oDtCol.Add("FLG_IMPRESSAO")
                    ' Transport volume fields are typed here, Int64 for the quantity and Decimal
                    ' for the weights, so they reach the caller as numbers.
                    oDtCol.Add("TRA_QVOL", Type.GetType("System.Int64"))
                    oDtCol.Add("TRA_NVOL", Type.GetType("System.String"))
                    oDtCol.Add("TRA_PESOL", Type.GetType("System.Decimal"))
                    oDtCol.Add("TRA_PESOB", Type.GetType("System.Decimal"))
                    oDtCol.Add("FLG_BAIXA_ESTOQUE")
                    oDtCol.Add("DSC_NFE_MENSAGEM")
                    oDtCol.Add("COD_ATENDENTE")

                ' O1 repeats the O list without NRO_ECOMMERCE, IDE_PEDIDO, DSC_TRANSPORTADORA, the
                ' service and freight-type columns, the delivery terms and COD_ATENDENTE.
                Case "O1"          'ORÇAMENTOS
                    oDtCol.Add("STS_ORCAMENTO")
                    oDtCol.Add("NRO_ORCAMENTO")
                    oDtCol.Add("COD_CLIENTE")
                    oDtCol.Add("COD_CONSUMIDOR")
                    oDtCol.Add("NOME_FANTASIA")
                    oDtCol.Add("COD_VENDEDOR")
                    oDtCol.Add("DSC_USUARIO_SISTEMA")
                    oDtCol.Add("DTA_ORCAMENTO", Type.GetType("System.DateTime"))
                    oDtCol.Add("HORAS")
                    oDtCol.Add("VLR_VENDA")
                    oDtCol.Add("VLR_TROCA")
                    oDtCol.Add("COD_TIPO_DESCONTO")
                    oDtCol.Add("DSC_REFERENCIA")
                    oDtCol.Add("DSC_OBSERVACAO")
                    oDtCol.Add("DSC_VEICULO")
                    oDtCol.Add("COD_ENTREGADOR")
                    oDtCol.Add("PER_DESCONTO")
                    oDtCol.Add("COD_PBM")
                    oDtCol.Add("NRO_AUTORIZACAO")
                    oDtCol.Add("COD_LOJA")
                    oDtCol.Add("NRO_CARTAO_PBM")
                    oDtCol.Add("FLG_FIDELIDADE")
                    oDtCol.Add("FLG_PROGRAMA")
                    oDtCol.Add("FLG_SENHA")
                    oDtCol.Add("QTD_PONTOS", Type.GetType("System.Decimal"))
                    oDtCol.Add("COD_CONVENIO")
                    oDtCol.Add("FLG_EXPEDICAO")
                    oDtCol.Add("NOME_CONSUMIDOR")
                    oDtCol.Add("FLG_IMPRESSAO")
                    oDtCol.Add("TRA_QVOL", Type.GetType("System.Int64"))
                    oDtCol.Add("TRA_NVOL", Type.GetType("System.String"))
                    oDtCol.Add("TRA_PESOL", Type.GetType("System.Decimal"))
                    oDtCol.Add("TRA_PESOB", Type.GetType("System.Decimal"))
                    oDtCol.Add("FLG_BAIXA_ESTOQUE")
                    oDtCol.Add("DSC_NFE_MENSAGEM")

                ' Type P returns IDE_RECEITA, the column Shown uses to pre-mark rows.
                Case "P"          'Recietuario
                    oDtCol.Add("COD_PRODUTO")
                    oDtCol.Add("DSC_PRODUTO")
                    oDtCol.Add("QTD_PRODUTO")
                    oDtCol.Add("IDE_SEQFIS")
                    oDtCol.Add("IDE_RECEITA")
                    oDtCol.Add("FLG_CONTROLE")

                Case "S"
                    oDtCol.Add("DSC_PLANO_CONTAS")
                    oDtCol.Add("COD_PLANO_CONTAS")
                    oDtCol.Add("DSC_COMPLEMENTO")
                    oDtCol.Add("DSC_AUXILIAR")
                    oDtCol.Add("COD_CENTRO_CUSTO")
                    oDtCol.Add("FLG_AUTENTICAR")
                    oDtCol.Add("COD_BANCO")
                    oDtCol.Add("NRO_AGENCIA")
                    oDtCol.Add("NRO_CONTA")
                    oDtCol.Add("COD_TIPO_PLANO_CONTAS")

                ' Type T returns VLR_LIQUIDO, the value F5 sums into TotalLabel, together with the
                ' full item and tax detail of each marked row.
                Case "T"
                    oDtCol.Add("DTA_MOVIMENTACAO", Type.GetType("System.DateTime"))
                    oDtCol.Add("DATA")
                    oDtCol.Add("NRO_MOVIMENTACAO")
                    oDtCol.Add("COD_CLIENTE")
                    oDtCol.Add("NOME_FANTASIA")
                    oDtCol.Add("CNPJ_CPF")
                    oDtCol.Add("UF")
                    oDtCol.Add("COD_PRODUTO")
                    oDtCol.Add("DSC_PRODUTO")
                    oDtCol.Add("COD_TIPO_PRODUTO")
                    oDtCol.Add("FLAG_KIT")
                    oDtCol.Add("COD_UNIDADE")
                    oDtCol.Add("COD_LINHA_PRODUTO")
                    oDtCol.Add("COD_ENDERECO_PRODUTO")
                    oDtCol.Add("QTD_PEDIDO")
                    oDtCol.Add("VALOR_VENDA")
                    oDtCol.Add("STS_ITEM_MOVIMENTACAO")
                    oDtCol.Add("VLR_DESC_TOTAL")
                    oDtCol.Add("PER_DESC_TOTAL")
                    oDtCol.Add("VLR_LIQUIDO")
                    oDtCol.Add("PER_DESC_1")
                    oDtCol.Add("PER_DESC_2")
                    oDtCol.Add("PER_DESC_3")
                    oDtCol.Add("VLR_DESC_1")
                    oDtCol.Add("VLR_DESC_2")
                    oDtCol.Add("VLR_DESC_3")
                    oDtCol.Add("COD_VENDEDOR")
                    oDtCol.Add("COD_CFOP")
                    oDtCol.Add("DSC_CLASSIFICACAO")
                    oDtCol.Add("COD_CONSUMIDOR")
                    oDtCol.Add("COD_ORIGEM")
                    oDtCol.Add("COD_MVA")
                    oDtCol.Add("COD_PIS")
                    oDtCol.Add("FLG_PIS")
                    oDtCol.Add("PER_PIS")
                    oDtCol.Add("COD_COFINS")
                    oDtCol.Add("FLG_COFINS")
                    oDtCol.Add("PER_COFINS")
                    oDtCol.Add("COD_SITUACAO")
                    oDtCol.Add("PER_SITUACAO")
                    oDtCol.Add("COD_TRIBUTACAO")
                    oDtCol.Add("PER_TRIBUTACAO")
                    oDtCol.Add("VLR_IPI")
                    oDtCol.Add("VALOR_PMU")
                    oDtCol.Add("QTA_ESTOQUE")
                    oDtCol.Add("QTA_EMBALAGEM")
                    oDtCol.Add("VALOR_COMPRA")
                    oDtCol.Add("FLAG_CONTROLE")
                    oDtCol.Add("CURVA_ABCQ")
                    oDtCol.Add("CURVA_ABCV")
                    oDtCol.Add("CURVA_RANKQ")
                    oDtCol.Add("CURVA_RANKV")
                    oDtCol.Add("PER_MARGEM")
                    oDtCol.Add("NRO_LOTE")
                    oDtCol.Add("COD_LOJA")
                    oDtCol.Add("DSC_TECNICO")
                    oDtCol.Add("FLG_TROCA_FEITA")

                Case "V"
                    oDtCol.Add("DTA_HRA_VENDA", Type.GetType("System.DateTime"))
                    oDtCol.Add("NRO_VENDA")
                    oDtCol.Add("VLR_VENDA")
                    oDtCol.Add("NRO_NOTA")
                    oDtCol.Add("KEY_VALIDACAO")
                    oDtCol.Add("IDE_NOTA")
                    oDtCol.Add("COD_LOJA")
                    oDtCol.Add("COO")

                Case "Y"
                    oDtCol.Add("NRO_MOVIMENTACAO")
                    oDtCol.Add("DTA_MOVIMENTACAO", Type.GetType("System.DateTime"))
                    oDtCol.Add("DSC_MOVIMENTACAO")
                    oDtCol.Add("VLR_OPERACAO", Type.GetType("System.Decimal"))
                    oDtCol.Add("FLG_OPERACAO")

            End Select

            oDtCol = Nothing

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DesenhaDataTable", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' On failure the caller still gets a table, one with no columns, so a later ImportRow
            ' copies no values instead of failing on Nothing.
            oDataTable = New DataTable
        End Try
        Return oDataTable
    End Function

    ''' <summary>
    ''' Lays out the grid for _sTipo. It binds a copy of _objData, hides everything, shows and
    ''' labels the type's columns, sets _sCampo, adds the Sel column for selectable types, and
    ''' finally sizes and centres the form around the visible columns. Any column name missing from
    ''' _objData raises an error here, which ends the layout at that point and shows the error box.
    ''' </summary>
    Private Sub Formbrowse_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim oFont As New Font(DataGrid.Font, FontStyle.Bold)
        Dim eAnchor As AnchorStyles

        Dim dtColumn As DataGridViewCheckBoxColumn = New DataGridViewCheckBoxColumn()
        Dim iScroll As Integer
        Dim dColWidth As Decimal
        Dim tamanhoDeTodasColunas As Integer

        Try
            _oData.CultureChange("A")
            Me.Text = _sTitulo

            ' The anchor is saved and set to Top|Left while the form width changes, so the grid
            ' does not stretch with the form and lose the width computed below. It is restored
            ' afterwards.
            eAnchor = DataGrid.Anchor

            DataGrid.Font = oFont
            ' Clearing first drops any columns left from the designer. Binding the copy then
            ' creates one column per DataTable column with the same name, which is what the name
            ' lookups below rely on.
            DataGrid.Columns.Clear()
            DataGrid.DataSource = _objData.Copy

            ' Every bound column starts hidden, so only columns unhidden in the type's Case
            ' appear. Sorting by header click stays possible only for type Y; F12 maps rows
            ' through DataBoundItem, so a sorted view still returns the right rows.
            For iPos As Integer = 1 To DataGrid.Columns.Count
                DataGrid.Columns(iPos - 1).Visible = False

                If _sTipo <> "Y" Then   'Identificação da Movimentação
                    DataGrid.Columns(iPos - 1).SortMode = DataGridViewColumnSortMode.NotSortable
                End If

            Next

            Select Case _sTipo
                Case "A"          'USUÁRIO
                    DataGrid.Height = 269
                    _sCampo = "COD_USUARIO_SISTEMA"
                    DataGrid.Columns("COD_USUARIO_SISTEMA").HeaderText = "Código"
                    DataGrid.Columns("COD_USUARIO_SISTEMA").Width = 150
                    DataGrid.Columns("COD_USUARIO_SISTEMA").Visible = True
                    DataGrid.Columns("COD_USUARIO_SISTEMA").DisplayIndex = 0
                    DataGrid.Columns("DSC_USUARIO_SISTEMA").HeaderText = "Nome"
                    DataGrid.Columns("DSC_USUARIO_SISTEMA").Width = 440
                    DataGrid.Columns("DSC_USUARIO_SISTEMA").Visible = True
                    DataGrid.Columns("DSC_USUARIO_SISTEMA").DisplayIndex = 1
                    DataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                    ' Type A disables the grid, so the user cannot move the current row or trigger
                    ' the grid's KeyDown; only the form-level keys act.
                    DataGrid.Enabled = False

                Case "B"          'BANCOS
                    DataGrid.Height = 269

                    _sCampo = "COD_BANCO"
                    DataGrid.Columns("COD_BANCO").HeaderText = "Código"
                    DataGrid.Columns("COD_BANCO").Width = 100
                    DataGrid.Columns("COD_BANCO").Visible = True
                    DataGrid.Columns("COD_BANCO").DisplayIndex = 0
                    DataGrid.Columns("DSC_BANCO").HeaderText = "Descrição"
                    DataGrid.Columns("DSC_BANCO").Width = 490
                    DataGrid.Columns("DSC_BANCO").Visible = True
                    DataGrid.Columns("DSC_BANCO").DisplayIndex = 1
                    DataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect

                Case "C"          'ITENS ORC./VENDA
                    DataGrid.Height = 269
                    ' The key has two parts, which selects the two-column case of BrowseTableRow.
                    ' NRO_SEQ is shown but is not among the C result columns, so it does not reach
                    ' _dtSel.
                    _sCampo = "IDE_SEQFIS;COD_PRODUTO;"
                    DataGrid.Columns("IDE_SEQFIS").Visible = False
                    DataGrid.Columns("NRO_SEQ").Visible = True
                    DataGrid.Columns("NRO_SEQ").HeaderText = "SEQ"
                    DataGrid.Columns("NRO_SEQ").Width = 50
                    DataGrid.Columns("NRO_SEQ").DisplayIndex = 0

                    DataGrid.Columns("COD_PRODUTO").HeaderText = "Código"
                    DataGrid.Columns("COD_PRODUTO").Width = 100
                    DataGrid.Columns("COD_PRODUTO").Visible = True
                    DataGrid.Columns("COD_PRODUTO").DisplayIndex = 1

                    DataGrid.Columns("DSC_PRODUTO").Visible = True
                    DataGrid.Columns("DSC_PRODUTO").HeaderText = "Descrição"
                    DataGrid.Columns("DSC_PRODUTO").Width = 240
                    DataGrid.Columns("DSC_PRODUTO").DisplayIndex = 2

                    DataGrid.Columns("QTD_PEDIDO").Visible = True
                    DataGrid.Columns("QTD_PEDIDO").HeaderText = "Qtde."
                    DataGrid.Columns("QTD_PEDIDO").Width = 80
                    DataGrid.Columns("QTD_PEDIDO").DisplayIndex = 3
                    DataGrid.Columns("QTD_PEDIDO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("QTD_PEDIDO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    DataGrid.Columns("VALOR_VENDA").Visible = True
                    DataGrid.Columns("VALOR_VENDA").HeaderText = "Valor Unitário"
                    DataGrid.Columns("VALOR_VENDA").DisplayIndex = 4
                    DataGrid.Columns("VALOR_VENDA").Width = 100
                    DataGrid.Columns("VALOR_VENDA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("VALOR_VENDA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    DataGrid.Columns("VLR_TOTAL_FINAL").Visible = True
                    DataGrid.Columns("VLR_TOTAL_FINAL").HeaderText = "Valor Total"
                    DataGrid.Columns("VLR_TOTAL_FINAL").Width = 86
                    DataGrid.Columns("VLR_TOTAL_FINAL").DisplayIndex = 5
                    DataGrid.Columns("VLR_TOTAL_FINAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("VLR_TOTAL_FINAL").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    DataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect

                    ' COD_PBM stays hidden but present, because F12 reads it from the result row
                    ' for the "T" refusal.
                    DataGrid.Columns("COD_PBM").Visible = False
                    DataGrid.Columns("COD_PBM").HeaderText = "PBM"
                    DataGrid.Columns("COD_PBM").DisplayIndex = 6

                Case "D"          'PRODUTO
                    DataGrid.Height = 269
                    _sCampo = "COD_PRODUTO"
                    DataGrid.Columns("COD_PRODUTO").HeaderText = "Código"
                    DataGrid.Columns("COD_PRODUTO").Width = 100
                    DataGrid.Columns("COD_PRODUTO").Visible = True
                    DataGrid.Columns("COD_PRODUTO").DisplayIndex = 0
                    DataGrid.Columns("DSC_PRODUTO").HeaderText = "Descrição"
                    DataGrid.Columns("DSC_PRODUTO").Width = 490
                    DataGrid.Columns("DSC_PRODUTO").Visible = True
                    DataGrid.Columns("DSC_PRODUTO").DisplayIndex = 1
                    DataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect

                Case "E"          'ENDEREÇOS
                    DataGrid.Height = 269
                    _sCampo = "COD_CLIENTE;COD_TIPO_ENDERECO;"
                    DataGrid.Columns("COD_CLIENTE").Visible = False
                    DataGrid.Columns("COD_TIPO_ENDERECO").Visible = False
                    DataGrid.Columns("COD_LOJA").Visible = False
                    DataGrid.Columns("NOME_LOGRADOURO").HeaderText = "Endereço"
                    DataGrid.Columns("NOME_LOGRADOURO").Width = 260
                    DataGrid.Columns("NOME_LOGRADOURO").Visible = True
                    DataGrid.Columns("NOME_LOGRADOURO").DisplayIndex = 0
                    DataGrid.Columns("MUNICIPIO").Visible = True
                    DataGrid.Columns("MUNICIPIO").HeaderText = "Cidade"
                    DataGrid.Columns("MUNICIPIO").Width = 90
                    DataGrid.Columns("MUNICIPIO").DisplayIndex = 1
                    DataGrid.Columns("BAIRRO").Visible = True
                    DataGrid.Columns("BAIRRO").HeaderText = "Bairro"
                    DataGrid.Columns("BAIRRO").Width = 80
                    DataGrid.Columns("BAIRRO").DisplayIndex = 2
                    DataGrid.Columns("NRO_CEP").Visible = True
                    DataGrid.Columns("NRO_CEP").HeaderText = "CEP"
                    DataGrid.Columns("NRO_CEP").DisplayIndex = 3
                    DataGrid.Columns("NRO_CEP").Width = 86
                    DataGrid.Columns("NRO_FONE").Visible = True
                    DataGrid.Columns("NRO_FONE").HeaderText = "Telefone"
                    DataGrid.Columns("NRO_FONE").Width = 86
                    DataGrid.Columns("NRO_FONE").DisplayIndex = 4
                    DataGrid.Columns("NRO_IMOVEL").Visible = False
                    DataGrid.Columns("COMPL_LOGR").Visible = False
                Case "F"  'ORÇAMENTO DEVOLUÇÃO e VENDA
                    DataGrid.Height = 269
                    ' Type F looks rows up by NRO_CARTAO alone. It also hides DSC_REFERENCIA and
                    ' DSC_VEICULO, so _objData must contain them, although they are not result
                    ' columns for F.
                    _sCampo = "NRO_CARTAO"
                    DataGrid.Columns("NRO_CARTAO").Visible = True
                    DataGrid.Columns("NRO_CARTAO").HeaderText = "Cartão"
                    DataGrid.Columns("NRO_CARTAO").Width = 100
                    DataGrid.Columns("NRO_CARTAO").DisplayIndex = 0
                    DataGrid.Columns("NRO_CARTAO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("NRO_CARTAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                    DataGrid.Columns("NOME_FANTASIA").Visible = True
                    DataGrid.Columns("NOME_FANTASIA").HeaderText = "Cliente"
                    DataGrid.Columns("NOME_FANTASIA").Width = 180
                    DataGrid.Columns("NOME_FANTASIA").DisplayIndex = 1
                    DataGrid.Columns("NOME_FANTASIA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter

                    DataGrid.Columns("COD_CLIENTE").Visible = False
                    DataGrid.Columns("COD_CONSUMIDOR").Visible = False
                    DataGrid.Columns("DTA_ORCAMENTO").Visible = False

                    DataGrid.Columns("NRO_ORCAMENTO").Width = 80
                    DataGrid.Columns("NRO_ORCAMENTO").Visible = True
                    DataGrid.Columns("NRO_ORCAMENTO").HeaderText = "Orçamento"
                    DataGrid.Columns("NRO_ORCAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("NRO_ORCAMENTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                    DataGrid.Columns("VLR_ORCAMENTO").Visible = True
                    DataGrid.Columns("VLR_ORCAMENTO").HeaderText = "Valor"
                    DataGrid.Columns("VLR_ORCAMENTO").Width = 90
                    DataGrid.Columns("VLR_ORCAMENTO").DisplayIndex = 2
                    DataGrid.Columns("VLR_ORCAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("VLR_ORCAMENTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    DataGrid.Columns("TEMPO").Visible = True
                    DataGrid.Columns("TEMPO").HeaderText = "Data"
                    DataGrid.Columns("TEMPO").Width = 150
                    DataGrid.Columns("TEMPO").DisplayIndex = 3
                    DataGrid.Columns("TEMPO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("TEMPO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter


                    DataGrid.Columns("COD_VENDEDOR").Visible = False
                    DataGrid.Columns("DSC_USUARIO_SISTEMA").Visible = False
                    DataGrid.Columns("VLR_TROCA").Visible = False
                    DataGrid.Columns("STS_ORCAMENTO").Visible = False
                    DataGrid.Columns("COD_TIPO_DESCONTO").Visible = False
                    DataGrid.Columns("DSC_REFERENCIA").Visible = False
                    DataGrid.Columns("DSC_OBSERVACAO").Visible = False
                    DataGrid.Columns("DSC_VEICULO").Visible = False
                    DataGrid.Columns("COD_ENTREGADOR").Visible = False
                    DataGrid.Columns("PER_DESCONTO").Visible = False
                    DataGrid.Columns("COD_PBM").Visible = False
                    DataGrid.Columns("NRO_AUTORIZACAO").Visible = False
                    DataGrid.Columns("NRO_CARTAO_PBM").Visible = False
                    DataGrid.Columns("FLG_FIDELIDADE").Visible = False
                    DataGrid.Columns("FLG_PROGRAMA").Visible = False
                    DataGrid.Columns("FLG_SENHA").Visible = False
                    DataGrid.Columns("QTD_PONTOS").Visible = False
                    DataGrid.Columns("COD_CONVENIO").Visible = False
                    DataGrid.Columns("FLG_EXPEDICAO").Visible = False

                    ' Essa parte do código abaixo adiciona cor à linha.
                    For i As Integer = 0 To DataGrid.Rows.Count - 1
                        ' Rows whose FLG_EXPEDICAO is "C" (any letter case) are painted aqua, and
                        ' their selection colours are changed so the highlight stays readable. A
                        ' DBNull value gives "" and leaves the row unpainted.
                        If DataGrid.Rows.Item(i).Cells("FLG_EXPEDICAO").Value.ToString().ToUpper = "C" Then
                            DataGrid.Rows.Item(i).DefaultCellStyle.BackColor = Color.Aqua
                            DataGrid.Rows.Item(i).DefaultCellStyle.SelectionForeColor = Color.Black
                            DataGrid.Rows.Item(i).DefaultCellStyle.SelectionBackColor = Color.LightGray
                        End If
                    Next
                    DataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect

                Case "G"          'MOVIMENTAÇÕES / CANCELAMENTO ECF
                    DataGrid.Height = 269
                    ' Three-part key, so BrowseTableRow compares store, sale date-time and sale
                    ' number together.
                    _sCampo = "COD_LOJA;DTA_HRA_VENDA;NRO_VENDA;"
                    DataGrid.Columns("COD_LOJA").Visible = False
                    DataGrid.Columns("DTA_HRA_VENDA").Visible = False

                    DataGrid.Columns("NRO_VENDA").HeaderText = "Venda"
                    DataGrid.Columns("NRO_VENDA").Width = 75
                    DataGrid.Columns("NRO_VENDA").Visible = True
                    DataGrid.Columns("NRO_VENDA").DisplayIndex = 0
                    DataGrid.Columns("NRO_VENDA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("NRO_VENDA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                    DataGrid.Columns("NRO_CONTROLE").HeaderText = "Controle"
                    DataGrid.Columns("NRO_CONTROLE").Width = 75
                    DataGrid.Columns("NRO_CONTROLE").Visible = True
                    DataGrid.Columns("NRO_CONTROLE").DisplayIndex = 1
                    DataGrid.Columns("NRO_CONTROLE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("NRO_CONTROLE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter


                    DataGrid.Columns("DATA").HeaderText = "Data"
                    DataGrid.Columns("DATA").Width = 75
                    DataGrid.Columns("DATA").Visible = True
                    DataGrid.Columns("DATA").DisplayIndex = 2
                    DataGrid.Columns("DATA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("DATA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter


                    DataGrid.Columns("HORAS").HeaderText = "Hora"
                    DataGrid.Columns("HORAS").Width = 75
                    DataGrid.Columns("HORAS").Visible = True
                    DataGrid.Columns("HORAS").DisplayIndex = 3
                    DataGrid.Columns("HORAS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("HORAS").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                    DataGrid.Columns("KEY_ACESSO").HeaderText = "Chave Acesso"
                    DataGrid.Columns("KEY_ACESSO").Width = 200
                    DataGrid.Columns("KEY_ACESSO").Visible = True
                    DataGrid.Columns("KEY_ACESSO").DisplayIndex = 4
                    DataGrid.Columns("KEY_ACESSO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("KEY_ACESSO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                    DataGrid.Columns("NRO_CNPJ").HeaderText = "Cpf\Cnpj"
                    DataGrid.Columns("NRO_CNPJ").Width = 100
                    DataGrid.Columns("NRO_CNPJ").Visible = True
                    DataGrid.Columns("NRO_CNPJ").DisplayIndex = 5
                    DataGrid.Columns("NRO_CNPJ").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("NRO_CNPJ").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                    DataGrid.Columns("NRO_PROTOCOLO").Visible = False
                    DataGrid.Columns("NRO_SERIE").Visible = False
                    DataGrid.Columns("STS_CFEC").Visible = False
                Case "H"          'OCORRENCIAS DE CLIENTES
                    DataGrid.Height = 269
                    ' Type H sets no key, so _sCampo stays empty; the duplicate date is kept
                    ' hidden, and DATA is shown instead.
                    DataGrid.Columns("DTA_OCORRENCIA").HeaderText = "DATA"
                    DataGrid.Columns("DTA_OCORRENCIA").Visible = False
                    DataGrid.Columns("DTA_OCORRENCIA").Width = 80
                    DataGrid.Columns("DTA_OCORRENCIA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    DataGrid.Columns("DATA").HeaderText = "DATA"
                    DataGrid.Columns("DATA").Visible = True
                    DataGrid.Columns("DATA").Width = 80
                    DataGrid.Columns("DATA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    DataGrid.Columns("DSC_OCORRENCIA").HeaderText = "DESCRIÇÃO"
                    DataGrid.Columns("DSC_OCORRENCIA").Visible = True
                    DataGrid.Columns("DSC_OCORRENCIA").Width = 470
                    DataGrid.Columns("DSC_OCORRENCIA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    DataGrid.Columns("COD_USUARIO").HeaderText = "USUÁRIO"
                    DataGrid.Columns("COD_USUARIO").Visible = True
                    DataGrid.Columns("COD_USUARIO").Width = 80
                    DataGrid.Columns("COD_USUARIO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case "L"          'LOTES DE PRODUTOS
                    DataGrid.Height = 269
                    DataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                    ' Lots are keyed by movement number, movement date and lot number, all hidden
                    ' except the lot itself.
                    _sCampo = "NRO_MOVIMENTACAO;DTA_MOVIMENTACAO;NRO_LOTE;"
                    DataGrid.Columns("COD_PRODUTO").Visible = False
                    DataGrid.Columns("NRO_MOVIMENTACAO").Visible = False
                    DataGrid.Columns("DTA_MOVIMENTACAO").Visible = False
                    DataGrid.Columns("COD_LOJA").Visible = False
                    DataGrid.Columns("NRO_LOTE").HeaderText = "Lote"
                    DataGrid.Columns("NRO_LOTE").Width = 80
                    DataGrid.Columns("NRO_LOTE").Visible = True
                    DataGrid.Columns("NRO_LOTE").DisplayIndex = 0
                    DataGrid.Columns("QTA_LOTE").Visible = True
                    DataGrid.Columns("QTA_LOTE").HeaderText = "Qtde"
                    DataGrid.Columns("QTA_LOTE").Width = 60
                    DataGrid.Columns("QTA_LOTE").DisplayIndex = 1
                    DataGrid.Columns("DTA_FABRICACAO").Visible = True
                    DataGrid.Columns("DTA_FABRICACAO").HeaderText = "Dta Fab"
                    DataGrid.Columns("DTA_FABRICACAO").Width = 80
                    DataGrid.Columns("DTA_FABRICACAO").DisplayIndex = 2
                    DataGrid.Columns("DTA_VENCIMENTO").Visible = True
                    DataGrid.Columns("DTA_VENCIMENTO").HeaderText = "Dta Venc"
                    DataGrid.Columns("DTA_VENCIMENTO").DisplayIndex = 3
                    DataGrid.Columns("DTA_VENCIMENTO").Width = 80

                Case "M"          'Promoções
                    DataGrid.Height = 269
                    _sCampo = "COD_PROMOCAO"
                    DataGrid.Columns("COD_PROMOCAO").HeaderText = "Promoção"
                    DataGrid.Columns("COD_PROMOCAO").Width = 145
                    DataGrid.Columns("COD_PROMOCAO").Visible = True
                    DataGrid.Columns("COD_PROMOCAO").DisplayIndex = 0
                    DataGrid.Columns("COD_PROMOCAO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("COD_PROMOCAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                    DataGrid.Columns("DSC_PROMOCAO").HeaderText = "Descrição"
                    DataGrid.Columns("DSC_PROMOCAO").Width = 300
                    DataGrid.Columns("DSC_PROMOCAO").Visible = True
                    DataGrid.Columns("DSC_PROMOCAO").DisplayIndex = 1
                    DataGrid.Columns("VLR_FINAL").Visible = False

                    ' The first row decides which price column is shown: when FLAG_TABELA is "Q",
                    ' VALOR_CADASTRO is shown; otherwise VALOR_PROMO. An empty _objData makes
                    ' Rows(0) throw, and the error box ends the layout.
                    If _objData.Rows(0).Item("FLAG_TABELA") = "Q" Then
                        DataGrid.Columns("VALOR_PROMO").Visible = False

                        'A mesma coluna no datatable , porem com nome diferente
                        DataGrid.Columns("VALOR_CADASTRO").Visible = True
                        DataGrid.Columns("VALOR_CADASTRO").HeaderText = "Valor(R$)"
                        DataGrid.Columns("VALOR_CADASTRO").Width = 105
                        DataGrid.Columns("VALOR_CADASTRO").DisplayIndex = 2
                        DataGrid.Columns("VALOR_CADASTRO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                        DataGrid.Columns("VALOR_CADASTRO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    Else
                        DataGrid.Columns("VALOR_PROMO").Visible = True
                        DataGrid.Columns("VALOR_PROMO").HeaderText = "Valor(R$)"
                        DataGrid.Columns("VALOR_PROMO").Width = 105
                        DataGrid.Columns("VALOR_PROMO").DisplayIndex = 2
                        DataGrid.Columns("VALOR_PROMO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                        DataGrid.Columns("VALOR_PROMO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                        DataGrid.Columns("VALOR_CADASTRO").Visible = False

                    End If

                    DataGrid.Columns("NRO_DESCONTO").Visible = True
                    DataGrid.Columns("NRO_DESCONTO").HeaderText = "%"
                    DataGrid.Columns("NRO_DESCONTO").Width = 50
                    DataGrid.Columns("NRO_DESCONTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("NRO_DESCONTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    DataGrid.Columns("NRO_DESCONTO").DisplayIndex = 3

                    DataGrid.Columns("COD_PRODUTO").Visible = False
                    DataGrid.Columns("STATUS_PRODUTO").Visible = False
                    DataGrid.Columns("FLAG_TABELA").Visible = False

                    DataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect

                Case "N", "NCE"     'NOTAS FISCAIS
                    DataGrid.Height = 269
                    ' Single column with a trailing ";", so the key is one part followed by the
                    ' separator.
                    _sCampo = "IDE_NOTA;"
                    DataGrid.Columns("COD_LOJA").Visible = False
                    DataGrid.Columns("COD_RELACIONA").Visible = False
                    DataGrid.Columns("FLAG_RELACIONA").Visible = False
                    DataGrid.Columns("FLAG_SITUACAO").Visible = False
                    DataGrid.Columns("IDE_NOTA").Visible = False
                    If _sTipo = "NCE" Then
                        DataGrid.Columns("NRO_PROTOCOLO").Visible = False
                        DataGrid.Columns("NRO_PROTOCOLO_COMPROVANTE").Visible = False
                    End If

                    DataGrid.Columns("NRO_NOTA").HeaderText = "Num. Nota"
                    DataGrid.Columns("NRO_NOTA").Width = 75
                    DataGrid.Columns("NRO_NOTA").Visible = True
                    DataGrid.Columns("NRO_NOTA").DisplayIndex = 0
                    DataGrid.Columns("NRO_NOTA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("NRO_NOTA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                    DataGrid.Columns("NRO_SERIE").HeaderText = "Num. Série"
                    DataGrid.Columns("NRO_SERIE").Width = 85
                    DataGrid.Columns("NRO_SERIE").Visible = True
                    DataGrid.Columns("NRO_SERIE").DisplayIndex = 1
                    DataGrid.Columns("NRO_SERIE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("NRO_SERIE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                    DataGrid.Columns("NRO_CNPJ").HeaderText = "Cpf\Cnpj"
                    DataGrid.Columns("NRO_CNPJ").Width = 110
                    DataGrid.Columns("NRO_CNPJ").Visible = True
                    DataGrid.Columns("NRO_CNPJ").DisplayIndex = 2
                    DataGrid.Columns("NRO_CNPJ").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("NRO_CNPJ").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                    DataGrid.Columns("VLR_LIQUIDO").HeaderText = "Valor Liq."
                    DataGrid.Columns("VLR_LIQUIDO").Width = 140
                    DataGrid.Columns("VLR_LIQUIDO").Visible = True
                    DataGrid.Columns("VLR_LIQUIDO").DisplayIndex = 3
                    DataGrid.Columns("VLR_LIQUIDO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("VLR_LIQUIDO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    DataGrid.Columns("DTA_HRA_NOTA").Visible = False

                    DataGrid.Columns("DATA").HeaderText = "Data"
                    DataGrid.Columns("DATA").Width = 100
                    DataGrid.Columns("DATA").Visible = True
                    DataGrid.Columns("DATA").DisplayIndex = 4
                    DataGrid.Columns("DATA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("DATA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter


                    DataGrid.Columns("HORAS").HeaderText = "Hora"
                    DataGrid.Columns("HORAS").Width = 80
                    DataGrid.Columns("HORAS").Visible = True
                    DataGrid.Columns("HORAS").DisplayIndex = 5
                    DataGrid.Columns("HORAS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("HORAS").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                Case "O"          'ORÇAMENTOS
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    ''' VERIFICA SE EXISTE PEDIDO ECOMMERCE
                    ' Essa verificação se faz necessária pois as colunas apenas devem ser
                    ' exibidas, quando houver pelo menos um pedido com nota gerada pelo portal
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''  
                    dtColumn = New DataGridViewCheckBoxColumn()
                    ' The e-commerce columns IDE_PEDIDO and DSC_TRANSPORTADORA are shown only when
                    ' at least one row has a non-empty nro_ecommerce. DataTable.Select matches the
                    ' column name regardless of case.
                    Dim bExibeColunasEcommerce As Boolean = (_objData.Select("nro_ecommerce <> ''").Count > 0)

                    dtColumn.FalseValue = False
                    dtColumn.TrueValue = True
                    dtColumn.ValueType = Type.GetType("Boolean")
                    dtColumn.Name = "Sel"
                    dtColumn.HeaderText = ""
                    dtColumn.Width = 30

                    ' Budgets are keyed by number and date, a two-part key.
                    _sCampo = "NRO_ORCAMENTO;DTA_ORCAMENTO;"
                    DataGrid.Columns("STS_ORCAMENTO").Visible = True
                    DataGrid.Columns("STS_ORCAMENTO").HeaderText = "T"
                    DataGrid.Columns("STS_ORCAMENTO").Width = 20
                    DataGrid.Columns("STS_ORCAMENTO").DisplayIndex = 0
                    DataGrid.Columns("STS_ORCAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    DataGrid.Columns("STS_ORCAMENTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                    DataGrid.Columns("NRO_ORCAMENTO").HeaderText = "Número"
                    DataGrid.Columns("NRO_ORCAMENTO").Width = 60
                    DataGrid.Columns("NRO_ORCAMENTO").Visible = True
                    DataGrid.Columns("NRO_ORCAMENTO").DisplayIndex = 1
                    DataGrid.Columns("NRO_ORCAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    DataGrid.Columns("NRO_ORCAMENTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                    DataGrid.Columns("COD_CLIENTE").Visible = False
                    DataGrid.Columns("COD_CONSUMIDOR").Visible = False

                    DataGrid.Columns("NOME_FANTASIA").Visible = True
                    DataGrid.Columns("NOME_FANTASIA").HeaderText = "Identificação"
                    DataGrid.Columns("NOME_FANTASIA").Width = 130
                    DataGrid.Columns("NOME_FANTASIA").DisplayIndex = 2
                    DataGrid.Columns("NOME_FANTASIA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter

                    DataGrid.Columns("COD_VENDEDOR").Visible = False

                    DataGrid.Columns("DSC_USUARIO_SISTEMA").Visible = True
                    DataGrid.Columns("DSC_USUARIO_SISTEMA").HeaderText = "Usuário"
                    DataGrid.Columns("DSC_USUARIO_SISTEMA").DisplayIndex = 3
                    DataGrid.Columns("DSC_USUARIO_SISTEMA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter

                    DataGrid.Columns("DTA_ORCAMENTO").Visible = False

                    DataGrid.Columns("HORAS").Visible = True
                    DataGrid.Columns("HORAS").HeaderText = "Data"
                    DataGrid.Columns("HORAS").Width = 135
                    DataGrid.Columns("HORAS").DisplayIndex = 4
                    DataGrid.Columns("HORAS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("HORAS").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                    DataGrid.Columns("VLR_VENDA").Visible = True
                    DataGrid.Columns("VLR_VENDA").HeaderText = "Valor"
                    DataGrid.Columns("VLR_VENDA").DisplayIndex = 5
                    DataGrid.Columns("VLR_VENDA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("VLR_VENDA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                    DataGrid.Columns("VLR_TROCA").Visible = False
                    DataGrid.Columns("COD_TIPO_DESCONTO").Visible = False
                    DataGrid.Columns("DSC_OBSERVACAO").Visible = False
                    DataGrid.Columns("COD_ENTREGADOR").Visible = False
                    DataGrid.Columns("PER_DESCONTO").Visible = False
                    DataGrid.Columns("COD_PBM").Visible = False

                    ' The authorization number is shown only in PBM mode, the same mode in which
                    ' the Sel checkbox is hidden below.
                    DataGrid.Columns("NRO_AUTORIZACAO").Visible = _bPbm
                    DataGrid.Columns("NRO_AUTORIZACAO").HeaderText = "Nro.Autorização"
                    DataGrid.Columns("NRO_AUTORIZACAO").DisplayIndex = 6
                    DataGrid.Columns("NRO_AUTORIZACAO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("NRO_AUTORIZACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                    ' The Sel column is unbound, so its marks live only in the grid and are lost
                    ' when the form closes. F12 reads them row by row before copying the matching
                    ' _objData rows.
                    DataGrid.Columns.Add(dtColumn)

                    DataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect

                    DataGrid.Columns("COD_LOJA").HeaderText = "LOJA"
                    DataGrid.Columns("COD_LOJA").DisplayIndex = 7
                    DataGrid.Columns("COD_LOJA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("COD_LOJA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    DataGrid.Columns("COD_LOJA").Visible = False


                    DataGrid.Columns("NRO_CARTAO_PBM").HeaderText = "CARTAO_PBM"
                    DataGrid.Columns("NRO_CARTAO_PBM").DisplayIndex = 8
                    DataGrid.Columns("NRO_CARTAO_PBM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("NRO_CARTAO_PBM").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    DataGrid.Columns("NRO_CARTAO_PBM").Visible = False

                    DataGrid.Columns("FLG_FIDELIDADE").Visible = False
                    DataGrid.Columns("FLG_FIDELIDADE").HeaderText = "FLG_FIDELIDADE"
                    DataGrid.Columns("FLG_FIDELIDADE").DisplayIndex = 9
                    DataGrid.Columns("FLG_FIDELIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("FLG_FIDELIDADE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    DataGrid.Columns("FLG_PROGRAMA").Visible = False
                    DataGrid.Columns("FLG_PROGRAMA").HeaderText = "FLG_PROGRAMA"
                    DataGrid.Columns("FLG_PROGRAMA").DisplayIndex = 10
                    DataGrid.Columns("FLG_PROGRAMA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("FLG_PROGRAMA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    DataGrid.Columns("FLG_SENHA").Visible = False
                    DataGrid.Columns("FLG_SENHA").HeaderText = "FLG_SENHA"
                    DataGrid.Columns("FLG_SENHA").DisplayIndex = 11
                    DataGrid.Columns("FLG_SENHA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("FLG_SENHA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    DataGrid.Columns("QTD_PONTOS").Visible = False
                    DataGrid.Columns("QTD_PONTOS").HeaderText = "QTD_PONTOS"
                    DataGrid.Columns("QTD_PONTOS").DisplayIndex = 12
                    DataGrid.Columns("QTD_PONTOS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("QTD_PONTOS").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    DataGrid.Columns("COD_CONVENIO").Visible = False
                    DataGrid.Columns("COD_CONVENIO").HeaderText = "COD_CONVENIO"
                    DataGrid.Columns("COD_CONVENIO").DisplayIndex = 13
                    DataGrid.Columns("COD_CONVENIO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("COD_CONVENIO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    DataGrid.Columns("FLG_EXPEDICAO").Visible = False
                    DataGrid.Columns("FLG_EXPEDICAO").HeaderText = "FLG_EXPEDICAO"
                    DataGrid.Columns("FLG_EXPEDICAO").DisplayIndex = 14
                    DataGrid.Columns("FLG_EXPEDICAO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("FLG_EXPEDICAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    DataGrid.Columns("NOME_CONSUMIDOR").Visible = False
                    DataGrid.Columns("NOME_CONSUMIDOR").HeaderText = "NOME_CONSUMIDOR"
                    DataGrid.Columns("NOME_CONSUMIDOR").DisplayIndex = 15
                    DataGrid.Columns("NOME_CONSUMIDOR").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("NOME_CONSUMIDOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    DataGrid.Columns("VLR_FRETE").Visible = False
                    DataGrid.Columns("VLR_FRETE").HeaderText = "VLR_FRETE"
                    DataGrid.Columns("VLR_FRETE").DisplayIndex = 16
                    DataGrid.Columns("VLR_FRETE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("VLR_FRETE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    DataGrid.Columns("NRO_ECOMMERCE").Visible = False
                    DataGrid.Columns("NRO_ECOMMERCE").HeaderText = "NRO_ECOMMERCE"
                    DataGrid.Columns("NRO_ECOMMERCE").DisplayIndex = 17
                    DataGrid.Columns("NRO_ECOMMERCE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("NRO_ECOMMERCE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    DataGrid.Columns("IDE_PEDIDO").Visible = bExibeColunasEcommerce
                    DataGrid.Columns("IDE_PEDIDO").HeaderText = "Pedido"
                    DataGrid.Columns("IDE_PEDIDO").DisplayIndex = 18
                    DataGrid.Columns("IDE_PEDIDO").Width = 65
                    DataGrid.Columns("IDE_PEDIDO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    DataGrid.Columns("IDE_PEDIDO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                    DataGrid.Columns("DSC_TRANSPORTADORA").Visible = bExibeColunasEcommerce
                    DataGrid.Columns("DSC_TRANSPORTADORA").HeaderText = "Transp."
                    DataGrid.Columns("DSC_TRANSPORTADORA").DisplayIndex = 19
                    DataGrid.Columns("DSC_TRANSPORTADORA").Width = 90
                    DataGrid.Columns("DSC_TRANSPORTADORA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    DataGrid.Columns("DSC_TRANSPORTADORA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                    ' DataGrid.Columns(name) gives Nothing for a missing column, and
                    ' IndexOf(Nothing) gives -1, so DTA_ENTREGA and COD_ATENDENTE are optional in
                    ' _objData.
                    If DataGrid.Columns.IndexOf(DataGrid.Columns("DTA_ENTREGA")) >= 0 Then
                        DataGrid.Columns("DTA_ENTREGA").Visible = True
                        DataGrid.Columns("DTA_ENTREGA").HeaderText = "Entrega"
                        DataGrid.Columns("DTA_ENTREGA").DisplayIndex = 20
                        DataGrid.Columns("DTA_ENTREGA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        DataGrid.Columns("DTA_ENTREGA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        DataGrid.Columns("DTA_ENTREGA").Width = 90
                    End If

                    If DataGrid.Columns.IndexOf(DataGrid.Columns("COD_ATENDENTE")) >= 0 Then
                        DataGrid.Columns("COD_ATENDENTE").Visible = False
                        DataGrid.Columns("COD_ATENDENTE").HeaderText = "Atendente"
                        DataGrid.Columns("COD_ATENDENTE").DisplayIndex = 20
                        DataGrid.Columns("COD_ATENDENTE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        DataGrid.Columns("COD_ATENDENTE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        DataGrid.Columns("COD_ATENDENTE").Width = 90
                    End If

                    ' In the normal budget mode the instruction label and the F5, F9 and F12
                    ' controls are shown and the total is hidden. In PBM mode the Sel column is
                    ' hidden, so Enter picks the current row through F12's fallback, and the
                    ' button and label visibility stays as the designer set it.
                    If _bPbm = False Then
                        DataGrid.Columns("DSC_USUARIO_SISTEMA").Width = 90
                        DataGrid.Columns("NOME_FANTASIA").Width = 200
                        DataGrid.Columns("VLR_VENDA").Width = 80

                        Label5.Visible = True
                        Label5.Text = "Selecione a Venda / Orçamento e Tecle <ENTER>"
                        TotalLabel.Visible = False
                        F5Button.Visible = True
                        F9Button.Visible = True
                        F12Button.Visible = True
                        Label2.Visible = True
                        Label1.Visible = True
                        Label6.Visible = True
                        Label3.Visible = True
                    Else
                        DataGrid.Height = 269
                        DataGrid.Columns("Sel").Visible = False
                        DataGrid.Columns("DSC_USUARIO_SISTEMA").Width = 80
                        DataGrid.Columns("NOME_FANTASIA").Width = 150
                        DataGrid.Columns("NRO_AUTORIZACAO").Width = 100
                        DataGrid.Columns("VLR_VENDA").Width = 80
                    End If

                    ' Same expedition highlighting as type F: rows with FLG_EXPEDICAO "C" get an
                    ' aqua background.
                    For i As Integer = 0 To DataGrid.Rows.Count - 1
                        If DataGrid.Rows.Item(i).Cells("FLG_EXPEDICAO").Value.ToString().ToUpper = "C" Then
                            DataGrid.Rows.Item(i).DefaultCellStyle.BackColor = Color.Aqua
                            DataGrid.Rows.Item(i).DefaultCellStyle.SelectionForeColor = Color.Black
                            DataGrid.Rows.Item(i).DefaultCellStyle.SelectionBackColor = Color.LightGray
                        End If
                    Next

                ' O1 adds a Sel column but creates it hidden and shows no F5 button, so a
                ' selection normally comes from Enter on the current row. F12 has no O1 branch, so
                ' it asks no confirmation and skips the multi-budget checks.
                Case "O1"          'ORÇAMENTOS
                    dtColumn = New DataGridViewCheckBoxColumn()
                    dtColumn.FalseValue = False
                    dtColumn.TrueValue = True
                    dtColumn.ValueType = Type.GetType("Boolean")
                    dtColumn.Name = "Sel"
                    dtColumn.HeaderText = ""
                    dtColumn.Width = 30
                    dtColumn.Visible = False

                    _sCampo = "NRO_ORCAMENTO;DTA_ORCAMENTO;"
                    DataGrid.Columns("STS_ORCAMENTO").Visible = True
                    DataGrid.Columns("STS_ORCAMENTO").HeaderText = "T"
                    DataGrid.Columns("STS_ORCAMENTO").Width = 20
                    DataGrid.Columns("STS_ORCAMENTO").DisplayIndex = 0
                    DataGrid.Columns("STS_ORCAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("STS_ORCAMENTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                    DataGrid.Columns("NRO_ORCAMENTO").HeaderText = "Número"
                    DataGrid.Columns("NRO_ORCAMENTO").Width = 60
                    DataGrid.Columns("NRO_ORCAMENTO").Visible = True
                    DataGrid.Columns("NRO_ORCAMENTO").DisplayIndex = 1
                    DataGrid.Columns("NRO_ORCAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter

                    DataGrid.Columns("COD_CLIENTE").Visible = False
                    DataGrid.Columns("COD_CONSUMIDOR").Visible = False

                    DataGrid.Columns("NOME_FANTASIA").Visible = True
                    DataGrid.Columns("NOME_FANTASIA").HeaderText = "Identificação"
                    DataGrid.Columns("NOME_FANTASIA").Width = 100
                    DataGrid.Columns("NOME_FANTASIA").DisplayIndex = 2
                    DataGrid.Columns("NOME_FANTASIA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter

                    DataGrid.Columns("COD_VENDEDOR").Visible = False

                    DataGrid.Columns("DSC_USUARIO_SISTEMA").Visible = True
                    DataGrid.Columns("DSC_USUARIO_SISTEMA").HeaderText = "Usuário"
                    DataGrid.Columns("DSC_USUARIO_SISTEMA").DisplayIndex = 3
                    DataGrid.Columns("DSC_USUARIO_SISTEMA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter

                    DataGrid.Columns("DTA_ORCAMENTO").Visible = False

                    DataGrid.Columns("HORAS").Visible = True
                    DataGrid.Columns("HORAS").HeaderText = "Data"
                    DataGrid.Columns("HORAS").Width = 135
                    DataGrid.Columns("HORAS").DisplayIndex = 4
                    DataGrid.Columns("HORAS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("HORAS").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                    DataGrid.Columns("VLR_VENDA").Visible = True
                    DataGrid.Columns("VLR_VENDA").HeaderText = "Valor"
                    DataGrid.Columns("VLR_VENDA").DisplayIndex = 5
                    DataGrid.Columns("VLR_VENDA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("VLR_VENDA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    DataGrid.Columns("VLR_VENDA").Width = 80


                    DataGrid.Columns("VLR_TROCA").Visible = False

                    DataGrid.Columns("COD_TIPO_DESCONTO").Visible = False
                    DataGrid.Columns("DSC_OBSERVACAO").Visible = False
                    DataGrid.Columns("COD_ENTREGADOR").Visible = False
                    DataGrid.Columns("PER_DESCONTO").Visible = False
                    DataGrid.Columns("COD_PBM").Visible = False

                    DataGrid.Columns("NRO_AUTORIZACAO").Visible = _bPbm
                    DataGrid.Columns("NRO_AUTORIZACAO").HeaderText = "Nro.Autorização"
                    DataGrid.Columns("NRO_AUTORIZACAO").DisplayIndex = 6
                    DataGrid.Columns("NRO_AUTORIZACAO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("NRO_AUTORIZACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    DataGrid.Columns.Add(dtColumn)

                    DataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect

                    DataGrid.Columns("COD_LOJA").Visible = True
                    DataGrid.Columns("COD_LOJA").HeaderText = "LOJA"
                    DataGrid.Columns("COD_LOJA").DisplayIndex = 7
                    DataGrid.Columns("COD_LOJA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("COD_LOJA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    DataGrid.Columns("COD_LOJA").Visible = False


                    DataGrid.Columns("NRO_CARTAO_PBM").Visible = True
                    DataGrid.Columns("NRO_CARTAO_PBM").HeaderText = "CARTAO_PBM"
                    DataGrid.Columns("NRO_CARTAO_PBM").DisplayIndex = 8
                    DataGrid.Columns("NRO_CARTAO_PBM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("NRO_CARTAO_PBM").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    DataGrid.Columns("NRO_CARTAO_PBM").Visible = False

                    DataGrid.Columns("FLG_FIDELIDADE").Visible = False
                    DataGrid.Columns("FLG_FIDELIDADE").HeaderText = "FLG_FIDELIDADE"
                    DataGrid.Columns("FLG_FIDELIDADE").DisplayIndex = 9
                    DataGrid.Columns("FLG_FIDELIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("FLG_FIDELIDADE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    DataGrid.Columns("FLG_PROGRAMA").Visible = False
                    DataGrid.Columns("FLG_PROGRAMA").HeaderText = "FLG_PROGRAMA"
                    DataGrid.Columns("FLG_PROGRAMA").DisplayIndex = 10
                    DataGrid.Columns("FLG_PROGRAMA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("FLG_PROGRAMA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    DataGrid.Columns("FLG_SENHA").Visible = False
                    DataGrid.Columns("FLG_SENHA").HeaderText = "FLG_SENHA"
                    DataGrid.Columns("FLG_SENHA").DisplayIndex = 11
                    DataGrid.Columns("FLG_SENHA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("FLG_SENHA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    DataGrid.Columns("QTD_PONTOS").Visible = False
                    DataGrid.Columns("QTD_PONTOS").HeaderText = "QTD_PONTOS"
                    DataGrid.Columns("QTD_PONTOS").DisplayIndex = 12
                    DataGrid.Columns("QTD_PONTOS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("QTD_PONTOS").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    DataGrid.Columns("COD_CONVENIO").Visible = False
                    DataGrid.Columns("COD_CONVENIO").HeaderText = "COD_CONVENIO"
                    DataGrid.Columns("COD_CONVENIO").DisplayIndex = 13
                    DataGrid.Columns("COD_CONVENIO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("COD_CONVENIO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    DataGrid.Columns("FLG_EXPEDICAO").Visible = False
                    DataGrid.Columns("FLG_EXPEDICAO").HeaderText = "FLG_EXPEDICAO"
                    DataGrid.Columns("FLG_EXPEDICAO").DisplayIndex = 14
                    DataGrid.Columns("FLG_EXPEDICAO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("FLG_EXPEDICAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    DataGrid.Columns("NOME_CONSUMIDOR").Visible = False
                    DataGrid.Columns("NOME_CONSUMIDOR").HeaderText = "NOME_CONSUMIDOR"
                    DataGrid.Columns("NOME_CONSUMIDOR").DisplayIndex = 15
                    DataGrid.Columns("NOME_CONSUMIDOR").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("NOME_CONSUMIDOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    ' The print flag is shown as a narrow "IMP" column, and rows with "S" are
                    ' painted below in place of O's expedition colouring.
                    DataGrid.Columns("FLG_IMPRESSAO").Visible = True
                    DataGrid.Columns("FLG_IMPRESSAO").HeaderText = "IMP"
                    DataGrid.Columns("FLG_IMPRESSAO").DisplayIndex = 16
                    DataGrid.Columns("FLG_IMPRESSAO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("FLG_IMPRESSAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    DataGrid.Columns("FLG_IMPRESSAO").Width = 30
                    If _bPbm = False Then
                        DataGrid.Columns("DSC_USUARIO_SISTEMA").Width = 90
                        DataGrid.Columns("NOME_FANTASIA").Width = 200
                        DataGrid.Columns("VLR_VENDA").Width = 80
                        Label5.Visible = True
                        Label5.Text = "Selecione a Venda / Orçamento e Tecle <ENTER>"
                        TotalLabel.Visible = False
                        F9Button.Visible = True
                        F12Button.Visible = True
                        Label2.Visible = True
                        Label1.Visible = True
                        Label6.Visible = True
                        Label3.Visible = True
                    Else
                        DataGrid.Height = 269
                        DataGrid.Columns("Sel").Visible = False
                        DataGrid.Columns("DSC_USUARIO_SISTEMA").Width = 80
                        DataGrid.Columns("NOME_FANTASIA").Width = 150
                        DataGrid.Columns("NRO_AUTORIZACAO").Width = 100
                        DataGrid.Columns("VLR_VENDA").Width = 80
                    End If

                    For i As Integer = 0 To DataGrid.Rows.Count - 1
                        If DataGrid.Rows.Item(i).Cells("FLG_IMPRESSAO").Value.ToString().ToUpper = "S" Then
                            DataGrid.Rows.Item(i).DefaultCellStyle.BackColor = Color.Aqua
                            DataGrid.Rows.Item(i).DefaultCellStyle.SelectionForeColor = Color.Black
                            DataGrid.Rows.Item(i).DefaultCellStyle.SelectionBackColor = Color.LightGray
                        End If
                    Next


                Case "P"          'Recietuario
                    ' Type P is a multi-select list: F5 marks one row, F6 marks all rows, F9
                    ' cancels and F12 confirms.
                    F5Button.Visible = True             ' Marca
                    F6Button.Visible = True             ' todos
                    F9Button.Visible = True
                    F12Button.Visible = True
                    Label2.Visible = True
                    Label1.Visible = True
                    Label6.Visible = True
                    Label3.Visible = True

                    dtColumn = New DataGridViewCheckBoxColumn()
                    dtColumn.FalseValue = False
                    dtColumn.TrueValue = True
                    dtColumn.Name = "Sel"
                    dtColumn.HeaderText = ""
                    dtColumn.Width = 30

                    ' The grid stays enabled here because other branches, such as A, disable it
                    ' and P needs row navigation for F5.
                    _sCampo = "COD_PRODUTO;IDE_SEQFIS;"
                    DataGrid.Columns("COD_PRODUTO").Visible = True
                    DataGrid.Columns("COD_PRODUTO").HeaderText = "Código"
                    DataGrid.Columns("COD_PRODUTO").Width = 120
                    DataGrid.Columns("COD_PRODUTO").DisplayIndex = 0
                    DataGrid.Columns("DSC_PRODUTO").Visible = True
                    DataGrid.Columns("DSC_PRODUTO").HeaderText = "Produto"
                    DataGrid.Columns("DSC_PRODUTO").Width = 360
                    DataGrid.Columns("DSC_PRODUTO").DisplayIndex = 1
                    DataGrid.Columns("QTD_PRODUTO").Visible = True
                    DataGrid.Columns("QTD_PRODUTO").HeaderText = "Qtde."
                    DataGrid.Columns("QTD_PRODUTO").Width = 90
                    DataGrid.Columns("QTD_PRODUTO").DisplayIndex = 2
                    DataGrid.Columns("IDE_SEQFIS").Visible = False
                    DataGrid.Columns("IDE_RECEITA").Visible = False
                    DataGrid.Columns("FLG_CONTROLE").Visible = False

                    DataGrid.Columns.Add(dtColumn)
                    DataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                    DataGrid.Enabled = True

                Case "S"
                    DataGrid.Height = 269
                    _sCampo = "COD_PLANO_CONTAS"
                    DataGrid.Columns("DSC_PLANO_CONTAS").Visible = True
                    DataGrid.Columns("DSC_PLANO_CONTAS").HeaderText = "Descrição"
                    DataGrid.Columns("DSC_PLANO_CONTAS").Width = 200
                    DataGrid.Columns("DSC_PLANO_CONTAS").DisplayIndex = 0

                    DataGrid.Columns("COD_PLANO_CONTAS").Visible = True
                    DataGrid.Columns("COD_PLANO_CONTAS").HeaderText = "Código"
                    DataGrid.Columns("COD_PLANO_CONTAS").Width = 100
                    DataGrid.Columns("COD_PLANO_CONTAS").DisplayIndex = 1

                    DataGrid.Columns("DSC_COMPLEMENTO").Visible = False
                    DataGrid.Columns("DSC_AUXILIAR").Visible = False
                    DataGrid.Columns("COD_CENTRO_CUSTO").Visible = False
                    DataGrid.Columns("FLG_AUTENTICAR").Visible = False
                    DataGrid.Columns("COD_BANCO").Visible = False
                    DataGrid.Columns("NRO_AGENCIA").Visible = False

                    DataGrid.Columns("NRO_CONTA").Visible = True
                    DataGrid.Columns("NRO_CONTA").HeaderText = "Conta"
                    DataGrid.Columns("NRO_CONTA").Width = 300
                    DataGrid.Columns("NRO_CONTA").DisplayIndex = 2

                    DataGrid.Columns("COD_TIPO_PLANO_CONTAS").Visible = False
                    DataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect

                ' Type T shows the running total. F5 parses the label's current text with
                ' Convert.ToDecimal, so it must start as a number in the current culture.
                Case "T"
                    Label5.Visible = True
                    TotalLabel.Visible = True
                    F5Button.Visible = True
                    F6Button.Visible = True
                    F9Button.Visible = True
                    F12Button.Visible = True
                    Label2.Visible = True
                    Label1.Visible = True
                    Label6.Visible = True
                    Label3.Visible = True

                    dtColumn = New DataGridViewCheckBoxColumn()
                    dtColumn.FalseValue = False
                    dtColumn.TrueValue = True
                    dtColumn.ValueType = Type.GetType("Boolean")
                    dtColumn.Name = "Sel"
                    dtColumn.HeaderText = ""
                    dtColumn.Width = 30

                    ' Three-part key: movement date, movement number and product.
                    _sCampo = "DTA_MOVIMENTACAO;NRO_MOVIMENTACAO;COD_PRODUTO;"
                    DataGrid.Columns("DTA_MOVIMENTACAO").Visible = False
                    DataGrid.Columns("DATA").HeaderText = "Data"
                    DataGrid.Columns("DATA").Width = 80
                    DataGrid.Columns("DATA").Visible = True

                    DataGrid.Columns("NRO_MOVIMENTACAO").Visible = True
                    DataGrid.Columns("NRO_MOVIMENTACAO").HeaderText = "Venda"
                    DataGrid.Columns("NRO_MOVIMENTACAO").Width = 60

                    DataGrid.Columns("COD_CLIENTE").Visible = False
                    DataGrid.Columns("NOME_FANTASIA").Visible = True
                    DataGrid.Columns("NOME_FANTASIA").HeaderText = "Cliente"
                    DataGrid.Columns("NOME_FANTASIA").Width = 100
                    DataGrid.Columns("CNPJ_CPF").Visible = False
                    DataGrid.Columns("UF").Visible = False
                    DataGrid.Columns("COD_PRODUTO").Visible = False
                    DataGrid.Columns("DSC_PRODUTO").Visible = True
                    DataGrid.Columns("DSC_PRODUTO").HeaderText = "Produto"
                    DataGrid.Columns("DSC_PRODUTO").Width = 210
                    DataGrid.Columns("COD_UNIDADE").Visible = False

                    DataGrid.Columns("QTD_PEDIDO").Visible = True
                    DataGrid.Columns("QTD_PEDIDO").HeaderText = "Qtde"
                    DataGrid.Columns("QTD_PEDIDO").Width = 40
                    DataGrid.Columns("QTD_PEDIDO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    DataGrid.Columns("VALOR_VENDA").Visible = True
                    DataGrid.Columns("VALOR_VENDA").HeaderText = "Unitário"
                    DataGrid.Columns("VALOR_VENDA").Width = 65
                    DataGrid.Columns("VALOR_VENDA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    DataGrid.Columns("STS_ITEM_MOVIMENTACAO").Visible = True
                    DataGrid.Columns("STS_ITEM_MOVIMENTACAO").HeaderText = "Pagto"
                    DataGrid.Columns("STS_ITEM_MOVIMENTACAO").Width = 42
                    DataGrid.Columns("STS_ITEM_MOVIMENTACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                    DataGrid.Columns("VLR_DESC_TOTAL").Visible = True
                    DataGrid.Columns("VLR_DESC_TOTAL").HeaderText = "(R$)Geral"
                    DataGrid.Columns("VLR_DESC_TOTAL").Width = 65
                    DataGrid.Columns("VLR_DESC_TOTAL").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    DataGrid.Columns("PER_DESC_TOTAL").Visible = True
                    DataGrid.Columns("PER_DESC_TOTAL").HeaderText = "(%)Geral"
                    DataGrid.Columns("PER_DESC_TOTAL").Width = 60
                    DataGrid.Columns("PER_DESC_TOTAL").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    ' VLR_LIQUIDO is hidden but still read by F5 and AtualizaValores to build the
                    ' total.
                    DataGrid.Columns("VLR_LIQUIDO").Visible = False

                    DataGrid.Columns("COD_VENDEDOR").Visible = True
                    DataGrid.Columns("COD_VENDEDOR").HeaderText = "Vendedor"
                    DataGrid.Columns("COD_VENDEDOR").Width = 50

                    DataGrid.Columns.Add(dtColumn)
                    ' Column reordering is disabled for type T, so the user cannot drag its many
                    ' columns into another order.
                    DataGrid.AllowUserToOrderColumns = False

                    DataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                Case "V"
                    DataGrid.Height = 269
                    ' The key and the visible date use DTA_VDA, which must therefore exist in
                    ' _objData; the V result table carries DTA_HRA_VENDA instead.
                    _sCampo = "NRO_VENDA;DTA_VDA;"
                    DataGrid.Columns("NRO_VENDA").Visible = True
                    DataGrid.Columns("NRO_VENDA").HeaderText = "Venda"
                    DataGrid.Columns("NRO_VENDA").Width = 60
                    DataGrid.Columns("NRO_VENDA").DisplayIndex = 1

                    DataGrid.Columns("DTA_VDA").HeaderText = "Data"
                    DataGrid.Columns("DTA_VDA").Width = 70
                    DataGrid.Columns("DTA_VDA").Visible = True
                    DataGrid.Columns("DTA_VDA").DisplayIndex = 2

                    DataGrid.Columns("VLR_VENDA").Visible = True
                    DataGrid.Columns("VLR_VENDA").HeaderText = "Valor Unitário"
                    DataGrid.Columns("VLR_VENDA").DisplayIndex = 3
                    DataGrid.Columns("VLR_VENDA").Width = 100
                    DataGrid.Columns("VLR_VENDA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    DataGrid.Columns("VLR_VENDA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    DataGrid.Columns("NRO_NOTA").Visible = True
                    DataGrid.Columns("NRO_NOTA").HeaderText = "NOTA"
                    DataGrid.Columns("NRO_NOTA").Width = 60
                    DataGrid.Columns("NRO_NOTA").DisplayIndex = 4

                    DataGrid.Columns("KEY_VALIDACAO").Visible = True
                    DataGrid.Columns("KEY_VALIDACAO").HeaderText = "CHAVE"
                    DataGrid.Columns("KEY_VALIDACAO").Width = 300
                    DataGrid.Columns("KEY_VALIDACAO").DisplayIndex = 5

                    DataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect

                Case "Y"
                    ' Type Y is a multi-select list with a total label. Its initial marks come
                    ' from _bF6 in Shown, and it is the only type whose columns stay sortable.
                    dtColumn = New DataGridViewCheckBoxColumn()
                    dtColumn.FalseValue = False
                    dtColumn.TrueValue = True
                    dtColumn.Name = "Sel"
                    dtColumn.HeaderText = ""
                    dtColumn.Width = 30

                    Label5.Visible = True
                    TotalLabel.Visible = True
                    F5Button.Visible = True
                    F6Button.Visible = True
                    F9Button.Visible = True
                    F12Button.Visible = True
                    Label2.Visible = True
                    Label1.Visible = True
                    Label6.Visible = True
                    Label3.Visible = True

                    _sCampo = "NRO_MOVIMENTACAO"
                    DataGrid.Columns("NRO_MOVIMENTACAO").Visible = True
                    DataGrid.Columns("NRO_MOVIMENTACAO").HeaderText = "Número"
                    DataGrid.Columns("NRO_MOVIMENTACAO").Width = 80

                    DataGrid.Columns("DTA_MOVIMENTACAO").Visible = True
                    DataGrid.Columns("DTA_MOVIMENTACAO").HeaderText = "Data"
                    DataGrid.Columns("DTA_MOVIMENTACAO").Width = 80

                    DataGrid.Columns("DSC_MOVIMENTACAO").Visible = True
                    DataGrid.Columns("DSC_MOVIMENTACAO").HeaderText = "Histórico"
                    DataGrid.Columns("DSC_MOVIMENTACAO").Width = 340

                    DataGrid.Columns("VLR_OPERACAO").Visible = True
                    DataGrid.Columns("VLR_OPERACAO").HeaderText = "Valor"
                    DataGrid.Columns("VLR_OPERACAO").Width = 80

                    DataGrid.Columns.Add(dtColumn)
                    DataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            End Select

            'ajusta largura do grid de acordo com o total de colunas
            ' Counted and summed over the columns themselves: Mono's GetColumnCount/GetColumnsWidth
            ' with the Visible state answer 0 although columns are visible.
            tamanhoDeTodasColunas = DataGrid.Columns.Cast(Of DataGridViewColumn).Count(Function(c) c.Visible)

            ' Half of the row-header width is spread over the visible columns and added once to
            ' the width. Example: RowHeadersWidth 43 with 2 visible columns gives 43/2/2 = 10.75.
            dColWidth = DataGrid.RowHeadersWidth / tamanhoDeTodasColunas / 2
            iScroll = 0

            ' If the grid's vertical scrollbar is visible, its system width is added so the last
            ' column is not covered.
            For Each ctl In DataGrid.Controls.OfType(Of VScrollBar)
                If ctl.Visible = True Then
                    iScroll = SystemInformation.VerticalScrollBarWidth
                End If
            Next

            DataGrid.Anchor = AnchorStyles.Top Or AnchorStyles.Left
            ' Grid width is the sum of the visible column widths plus the scrollbar, the header
            ' share and 2 pixels. Example for type A: 150 + 440 + 0 + 10.75 + 2 = 602.75, which
            ' Convert.ToInt32 rounds to 603.
            DataGrid.Width = Convert.ToInt32(DataGrid.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).Sum(Function(c) c.Width) + iScroll + dColWidth + 2)
            ' The form's client width is the grid width plus its left margin on both sides, so the
            ' margins are equal; the height is left unchanged.
            Me.ClientSize = New System.Drawing.Size(DataGrid.Width + (DataGrid.Left * 2), Me.ClientSize.Height)

            DataGrid.Anchor = eAnchor

            ' Centring happens after the width change, so the form is centred at its final size.
            CenterToScreen()
            DataGrid.Focus()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Formbrowse_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the initial marks after Load has added the Sel column and the form is on screen. For
    ''' type P, rows with a non-blank IDE_RECEITA start marked. For type Y, every row takes _bF6.
    ''' </summary>
    Private Sub Formbrowse_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            If _sTipo = "P" Then
                For iPos As Integer = 0 To DataGrid.Rows.Count - 1
                    DataGrid.Rows(iPos).Cells("Sel").Value = (DataGrid.Rows(iPos).Cells("IDE_RECEITA").Value.trim <> String.Empty)
                Next
            ElseIf _sTipo = "Y" Then
                For iPos As Integer = 0 To DataGrid.Rows.Count - 1
                    DataGrid.Rows(iPos).Cells("Sel").Value = _bF6
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Formbrowse_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when any row is marked, and also when the grid has no Sel column, so lists
    ''' without checkboxes always count as having a choice. Errors are rethrown with "Erro Verifica"
    ''' in front of the original message.
    ''' </summary>
    Private Function Verifica() As Boolean
        Dim bValor As Boolean
        Try
            bValor = False
            ' Columns("SEL") gives Nothing when the column is missing, and IndexOf(Nothing) is -1,
            ' so this tests for the column without throwing.
            If DataGrid.Columns.IndexOf(DataGrid.Columns("SEL")) >= 0 Then
                For i As Integer = 0 To DataGrid.RowCount - 1
                    If CBool(DataGrid.Rows(i).Cells("sel").Value) = True Then
                        bValor = True
                        Exit For
                    End If
                Next
            Else
                bValor = True
            End If
        Catch ex As Exception
            Throw New Exception("Erro Verifica" & vbCrLf & ex.Message)
        End Try
        Verifica = bValor
    End Function

    ''' <summary>
    ''' Except in types P and T, Enter on the grid confirms through F12 with Nothing as the event
    ''' args. That marks the keyboard path, so with nothing marked the current row is taken. P and T
    ''' must use F12 so their marked rows and confirmation question apply.
    ''' </summary>
    Private Sub DataGrid_KeyDown(sender As Object, e As KeyEventArgs) Handles DataGrid.KeyDown
        Dim sText As String = String.Empty
        Try
            DataGrid.Focus()
            If _sTipo.ToUpper <> "P" AndAlso _sTipo.ToUpper <> "T" Then
                Select Case e.KeyData
                    Case Keys.Enter
                        F12Button_Click(sender, Nothing)
                    ' Escape and F9 need nothing here; the form-level KeyDown sends them to
                    ' F9Button_Click.
                    Case Keys.Escape, Keys.F9
                End Select
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DataGrid_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Form-level keys. Escape/F9 always cancel through F9Button_Click with Nothing. The selection
    ''' types P, T, O, O1 and Y also map F5/Space, F6 and F12 to their handlers.
    ''' </summary>
    Private Sub Formbrowse_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyData
                Case Keys.Escape, Keys.F9
                    ' Nothing for e lets the cancel run even when the F9 button is hidden.
                    F9Button_Click(sender, Nothing)

                Case Else
                    If _sTipo.ToUpper = "P" OrElse _sTipo.ToUpper = "T" OrElse _sTipo.ToUpper = "O" OrElse _sTipo.ToUpper = "O1" OrElse _sTipo.ToUpper = "Y" Then
                        Select Case e.KeyData
                            ' Enter has an empty case so it is not handled twice; the grid's
                            ' KeyDown already turns it into F12 where that applies.
                            Case Keys.Enter
                            Case Keys.F5, Keys.Space
                                ' Each key only fires its handler when the matching button is
                                ' visible and enabled, so the types that hide F5 or F6 ignore
                                ' these keys.
                                If F5Button.Visible AndAlso F5Button.Enabled Then F5Button_Click(sender, New System.EventArgs)
                            Case Keys.F6
                                If F6Button.Visible AndAlso F6Button.Enabled Then F6Button_Click(sender, New System.EventArgs)
                            Case Keys.F12
                                ' The F12 key passes real event args, so unlike Enter it does not
                                ' fall back to the current row: with nothing marked it shows "none
                                ' selected", except type P, which closes with an empty _dtSel.
                                F12Button_Click(sender, New System.EventArgs)
                        End Select
                    End If
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Formbrowse_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
