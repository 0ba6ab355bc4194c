''' <summary>
''' Shows the rows of a caller-supplied DataTable in a grid and lets the user pick one row or, when
''' a column is flagged as a checkbox, any number of checked rows, returning them in _dtSel. The
''' caller fills _objData, _lstColumn and optionally _sTitulo before showing the form. Load
''' validates these inputs, and Desenhar builds the columns and binds them through bsGrid.
''' iColCheckBox (-1 when there is no checkbox column) switches every handler between single-row
''' mode and check mode. Checkbox values change through Marcar, and Verifica re-enables F12 after
''' each change only while some row is checked. F12 copies the chosen rows and closes; F9 or Escape
''' close with _dtSel left as Nothing.
''' </summary>
Public Class FormGridCheckBox
    ''' <summary>
    ''' Sits between the grid and _objData; its Current follows the grid's current row, which F12
    ''' relies on to read each chosen row.
    ''' </summary>
    Private bsGrid As New BindingSource
    ''' <summary>
    ''' Grid index of the checkbox column, or -1 for single-row mode; holds 0 until Load resets it,
    ''' and if several columns are flagged the last one wins.
    ''' </summary>
    Private iColCheckBox As Integer
    Public _objData As DataTable
    ''' <summary>
    ''' Output: Nothing after cancel or a failed Load, otherwise a table with _objData's schema
    ''' holding the chosen rows.
    ''' </summary>
    Public _dtSel As DataTable
    Public _sTitulo As String = String.Empty
    ''' <summary>
    ''' Each entry becomes one grid column in list order, so list index and grid column index
    ''' coincide.
    ''' </summary>
    Public _lstColumn As List(Of Nota.clsColumnsVisible)

    Public Sub New()
        InitializeComponent()
        Text = "Selecionar"

        DataGrid.Font = New Font(DataGrid.Font, FontStyle.Bold)
        DataGrid.BackgroundColor = Color.White
        Me.ActiveControl = DataGrid
        ' Locks the designer size as the floor, which SizeControls cannot shrink below.
        MinimumSize = New Size(Me.Width, Me.Height)
        ShowInTaskbar = False 'Form não aparece na barra de tarefas.
    End Sub

    Private Sub DataGrid_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid.CellContentClick
        Try
            ' Clicks on the header row (RowIndex -1) are ignored.
            If iColCheckBox >= 0 AndAlso e.RowIndex >= 0 Then
                If DataGrid.Columns(e.ColumnIndex).CellType Is GetType(DataGridViewCheckBoxColumn) OrElse
                    DataGrid.Columns(e.ColumnIndex).CellType Is GetType(DataGridViewCheckBoxCell) Then
                    ' Routed as F5 so a click toggles the row and moves to the next one, the same
                    ' as the F5 key.
                    Marcar(Keys.F5)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, ("Erro " & "(DataGrid_CellContentClick)"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub DataGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid.DoubleClick
        ' In check mode a double click does nothing; in single-row mode it confirms the clicked
        ' row.
        If iColCheckBox < 0 Then
            F12Button_Click(sender, e)
        End If
    End Sub

    Private Sub F5Button_Click(sender As Object, e As EventArgs) Handles F5Button.Click
        Marcar(Keys.F5)
    End Sub

    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click
        Marcar(Keys.F6)
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Dim bFlag As Boolean = False
        Dim sMsg As String = String.Empty
        Try
            If F9Button.Enabled Then
                ' Disabling first keeps a repeated click or F9 from running this twice while the
                ' prompt is open.
                F9Button.Enabled = False

                sMsg = "Abandonar Seleção do(s) Item(ns) ?"
                ' Only asks before leaving when at least one row is checked; with nothing checked,
                ' or in single-row mode, it closes at once.
                If iColCheckBox >= 0 Then
                    For iLin As Integer = 0 To DataGrid.Rows.Count - 1
                        If CBool(DataGrid.Rows(iLin).Cells(iColCheckBox).Value) Then
                            bFlag = True
                            Exit For
                        End If
                    Next
                End If
                ' The question defaults to No (Button2), so pressing Enter keeps the form open.
                If Not bFlag OrElse
                    MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    Sair()
                Else
                    ' User declined, so the button is re-armed.
                    F9Button.Enabled = True
                End If
            End If
        Catch ex As Exception
            F9Button.Enabled = True
            MessageBox.Show(Me, ex.Message, ("Erro " & "(F9Button_Click)"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim dRow As DataRow
        Try
            If F12Button.Enabled Then
                ' Same re-entry guard as F9; every path that does not close the form re-enables
                ' the button.
                F12Button.Enabled = False
                If iColCheckBox < 0 OrElse _
                    MessageBox.Show(Me, "Confirma Seleção ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    If DataGrid.SelectedRows Is Nothing OrElse DataGrid.SelectedRows.Count < 1 Then
                        MessageBox.Show("Nenhum Item Selecionado !")
                        F12Button.Enabled = True
                        Exit Sub
                    End If

                    _dtSel = New DataTable("Selecao")
                    ' Clone copies only the schema, so every column of _objData is returned, not
                    ' just the visible ones.
                    _dtSel = _objData.Clone
                    _dtSel.Rows.Clear()

                    If iColCheckBox >= 0 Then
                        For Each oRowGrid As DataGridViewRow In DataGrid.Rows
                            If CBool(oRowGrid.Cells(iColCheckBox).Value) Then
                                oRowGrid.Selected = True
                                ' Moving CurrentCell to this row makes bsGrid.Current point at it,
                                ' so the next lines read this row's values rather than the last
                                ' clicked one.
                                DataGrid.CurrentCell = oRowGrid.Cells(iColCheckBox)

                                dRow = _dtSel.NewRow
                                For Each oColTargetDest As DataColumn In _dtSel.Columns
                                    ' Copies by column name through the bound row view, which
                                    ' works because _dtSel has exactly _objData's columns.
                                    dRow(oColTargetDest.ColumnName) = bsGrid.Current(oColTargetDest.ColumnName)
                                Next
                                _dtSel.Rows.Add(dRow)
                            End If
                        Next
                    Else
                        ' Single-row mode: only the current row is returned.
                        dRow = _dtSel.NewRow
                        For Each oColTargetDest As DataColumn In _dtSel.Columns
                            dRow(oColTargetDest.ColumnName) = bsGrid.Current(oColTargetDest.ColumnName)
                        Next
                        _dtSel.Rows.Add(dRow)
                    End If
                    Sair()
                Else
                    F12Button.Enabled = True
                End If
            End If
        Catch ex As Exception
            F12Button.Enabled = True
            MessageBox.Show(Me, ex.Message, ("Erro " & "(F12Button_Click)"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub DataGrid_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGrid.CellBeginEdit
        ' Cancels every in-grid edit, so checkbox values change only through Marcar.
        e.Cancel = True
    End Sub

    Private Sub Desenhar()
        Dim iTotalWidth As Integer = 0
        Try

            bsGrid.DataSource = _objData
            DataGrid.Columns.Clear()

            ' With auto-generation off, only the columns from _lstColumn appear.
            DataGrid.AutoGenerateColumns = False
            DataGrid.DataSource = bsGrid
            DataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect

            Dim ColChkSel As DataGridViewCheckBoxColumn
            Dim ColTexto As DataGridViewColumn

            DataGrid.Columns.Clear()
            For i As Integer = 0 To _lstColumn.Count - 1
                If _lstColumn(i).bCheckBox Then
                    ColChkSel = New DataGridViewCheckBoxColumn
                    ColChkSel.FalseValue = False
                    ColChkSel.TrueValue = True
                    ColChkSel.Name = _lstColumn(i).Nome
                    ' Nome must match a column of _objData for the cell to show data.
                    ColChkSel.DataPropertyName = ColChkSel.Name
                    ColChkSel.HeaderText = _lstColumn(i).HeaderText
                    ColChkSel.Width = _lstColumn(i).Tamanho
                    DataGrid.Columns.Add(ColChkSel)
                    iColCheckBox = i
                Else
                    ColTexto = New DataGridViewTextBoxColumn
                    ColTexto.Name = _lstColumn(i).Nome
                    ColTexto.DataPropertyName = ColTexto.Name
                    ColTexto.HeaderText = _lstColumn(i).HeaderText
                    ColTexto.Width = _lstColumn(i).Tamanho
                    DataGrid.Columns.Add(ColTexto)
                End If
                DataGrid.Columns(i).Visible = True
                ' Sum of the configured widths, later used to size the grid and form.
                iTotalWidth += _lstColumn(i).Tamanho
            Next

            If DataGrid.Columns.Count <= 0 Then
                Throw New Exception("Não Informado Coluna Para Seleção !")
            End If

            ' No checkbox column means single selection, so the mark and mark-all buttons are
            ' hidden.
            If iColCheckBox < 0 Then 'Não tem CheckBox. Só Leitura.
                F5Button.Visible = False
                F6Button.Visible = False
            End If

            SizeControls(iTotalWidth)

            StartPosition = FormStartPosition.CenterScreen

            Refresh()

        Catch ex As Exception
            ' Load catches this, shows the message and closes the form.
            Throw New Exception("Desenhar: " & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Sub FormGridCheckBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            If Not String.IsNullOrEmpty(_sTitulo) Then Text = _sTitulo

            If _lstColumn Is Nothing OrElse _lstColumn.Count <= 0 OrElse
                _objData Is Nothing OrElse _objData.Rows.Count <= 0 Then
                Throw New Exception("Sem Informação Necessária Para a Seleção. Verifique !")
            End If
            ' Must be reset before Desenhar, which sets it only when it meets a checkbox column.
            iColCheckBox = -1

            _dtSel = Nothing

            Desenhar()

            ' In check mode F12 starts disabled because no row is checked yet; in single-row mode
            ' it starts enabled.
            F12Button.Enabled = Verifica()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, ("Erro " & "(FormGridCheckBox_Load)"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Sair()
        End Try
    End Sub

    Private Sub Marcar(kKey As Windows.Forms.Keys)
        Dim bNewValue As Boolean = False
        Dim iLinActive As Integer = -1
        Dim iColSel As Integer

        If iColCheckBox >= 0 Then
            iLinActive = DataGrid.CurrentCell.RowIndex
            ' Works from the current row's value, so F6 sets every row to the opposite of the
            ' current row rather than toggling each row separately.
            bNewValue = Not DataGrid.Rows(iLinActive).Cells(iColCheckBox).Value

            Select Case kKey
                Case Keys.Enter, Keys.Space, Keys.F5, Keys.F6
                    Try
                        If kKey = Keys.F6 Then
                            ' F6 applies that value to all rows and leaves the current cell where
                            ' it is.
                            For Each oRowGrid In DataGrid.Rows
                                oRowGrid.Cells(iColCheckBox).Value = bNewValue
                            Next
                        Else
                            iColSel = iColCheckBox
                            'Se marca a que estiver na coluna checkbox agir normal. Senao, marca a coluna anterior
                            'a coluna que tem o check
                            If kKey = Keys.Space AndAlso iColCheckBox = DataGrid.CurrentCell.ColumnIndex Then

                                ' Space on the checkbox cell moves the current cell one column
                                ' left, or right if the checkbox is column 0; e.g. with the
                                ' checkbox at 0 among 3 columns, iColSel goes -1 then 1.
                                iColSel = iColCheckBox - 1
                                If iColSel < 0 Then
                                    iColSel = iColCheckBox + 1
                                    ' With the checkbox as the only column there is nowhere to
                                    ' move, so iColSel becomes -1 and nothing is toggled.
                                    If iColSel > (DataGrid.Columns.Count - 1) Then
                                        iColSel = -1
                                    End If
                                End If

                                If iColSel <> -1 Then
                                    DataGrid.CurrentCell = DataGrid.Rows(iLinActive).Cells(iColSel)
                                End If
                            End If

                            ' The toggle always lands on the checkbox column of the active row,
                            ' whichever column became current.
                            If iColSel <> -1 Then
                                DataGrid.Rows(iLinActive).Cells(iColCheckBox).Value = bNewValue
                            End If

                            ' Enter and F5 advance to the next row's checkbox so repeated presses
                            ' mark down the list; Space stays on the row, and the last row does
                            ' not advance.
                            If iLinActive < (DataGrid.Rows.Count - 1) AndAlso kKey <> Keys.Space Then
                                DataGrid.Rows(iLinActive + 1).Selected = True
                                DataGrid.CurrentCell = DataGrid.Rows(iLinActive + 1).Cells(iColCheckBox)
                            End If
                        End If
                    Catch ex As Exception
                        MessageBox.Show(Me, ex.Message, ("Erro " & "(Marcar)"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
            End Select
            ' Recomputed after every mark so F12 is enabled only while something is checked.
            F12Button.Enabled = Verifica()
        End If
    End Sub

    Private Sub Sair()
        Me.Close()
    End Sub

    Private Sub SizeControls(iWidth As Integer)
        Dim rPrincipal As Rectangle
        Dim vsb As VScrollBar

        ' Sizing and horizontal centring happen only when the form was shown with an owner.
        If Me.Owner IsNot Nothing Then
            rPrincipal = Me.Owner.RectangleToScreen(Me.Owner.ClientRectangle)

            vsb = DataGrid.Controls.OfType(Of VScrollBar).SingleOrDefault
            If vsb.Visible Then
                ' E.g. columns of 100 and 200 with a visible 17-pixel scrollbar give 317, then 321
                ' after the 4-pixel margin.
                iWidth = iWidth + vsb.Width
            End If
            iWidth = iWidth + 4

            ' Adds 23 pixels for borders, so the 321 example gives a 344-pixel form; MinimumSize
            ' can keep it wider.
            Me.Width = iWidth + 15 + 8

            DataGrid.Width = iWidth

            'Centraliza o Form com o Grid De Colunas
            Me.Left = Me.Owner.Left + ((Me.Owner.Width - Me.Width) / 2)

            'Centraliza o Grid
            If DataGrid.Width < Me.Width - 23 Then '23 = 3 do Grid + borda form, no mínimo
                ' The grid is exactly 23 pixels narrower than the requested width, so this runs
                ' only when MinimumSize kept the form wider.
                DataGrid.Left = CInt((Me.Width - DataGrid.Width) / 2)
            End If
        End If

        'Centraliza Botões Se Estiver Sem CheckBox
        If iColCheckBox < 0 Then
            ' Keeps the designer gap between F9 and F12 and centres the pair in the form width.
            Dim iSpaceBetween As Integer = F12Button.Left - (F9Button.Left + F9Button.Width)
            Dim iTotalPanel As Integer = F9Button.Width + F12Button.Width + iSpaceBetween
            ' E.g. form 400, buttons 90 each, gap 10: the pair spans 190, so F9 goes to 105 and
            ' F12 to 205.
            F9Button.Left = CInt((Me.Width - iTotalPanel) / 2)
            F12Button.Left = F9Button.Left + F9Button.Width + iSpaceBetween
        End If
    End Sub

    Private Function Verifica() As Boolean
        Dim bOk As Boolean = False
        Try
            ' Single-row mode always allows confirming.
            If iColCheckBox < 0 Then
                bOk = True
                Exit Try
            End If

            For Each oRowGrid In DataGrid.Rows
                If CBool(oRowGrid.Cells(iColCheckBox).Value) Then
                    bOk = True
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        ' Any exception while reading cells leaves bOk False, disabling F12.
        Return bOk
    End Function

    Private Sub FormGridCheckBox_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyData
                Case Keys.Escape
                    ' Escape closes without the confirmation F9 asks for, leaving _dtSel as
                    ' Nothing.
                    Sair()
                Case Keys.Enter, Keys.F5, Keys.F6, Keys.Space
                    ' Marks the key handled so the grid does not also act on it (Enter would
                    ' otherwise move the current row).
                    e.Handled = True
                    e.SuppressKeyPress = True
                    ' In single-row mode Enter confirms the current row instead of marking.
                    If e.KeyData = Keys.Enter AndAlso iColCheckBox < 0 Then
                        F12Button_Click(sender, New EventArgs)
                    Else
                        Marcar(e.KeyCode)
                    End If
                ' F7 and F8 are caught here and deliberately do nothing.
                Case Keys.F7, Keys.F8
                Case Keys.F9
                    F9Button_Click(sender, New EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, ("Erro " & "(FormGridCheckBox_KeyDown)"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
