' Handles the events of this NFe entry form. On load it opens the database connection and resets
' the form's state. A form-level KeyDown and a ProcessCmdKey override replace the usual Enter and
' Tab behaviour: one routes focus between tabs and fields, the other steps through the cells of
' DataGridViewCV. Tab headers are owner-drawn, and ListViewProdutos is sorted by the clicked
' column through the nested comparer. Form fields such as sGuardaDestinatario, sAlteraEstoque and
' ilastCol carry state from one handler to the next.
Imports Auxiliares.Publicas
Imports System.Xml.Serialization
Imports Auxiliares
Partial Public Class FormNotasAvulsas
    Inherits System.Windows.Forms.Form

#Region "Declaração de Variaveis"

#End Region
    'ORDENAR COLUNAS
    Public Class ListViewItemComparer
        Implements IComparer
        ''' <summary>
        ''' Index of the sub-item compared; an item with fewer sub-items than this counts as an
        ''' empty string.
        ''' </summary>
        Private m_ColumnNumber As Integer
        ''' <summary>
        ''' Any value other than Ascending gives descending order, because the result is negated.
        ''' </summary>
        Private m_SortOrder As SortOrder

        Public Sub New(ByVal column_number As Integer, ByVal sort_order As SortOrder)
            m_ColumnNumber = column_number
            m_SortOrder = sort_order
        End Sub

        ' Compare the items in the appropriate column
        ' for objects x and y.
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
            Implements System.Collections.IComparer.Compare

            ' CType throws if the sorter is handed anything other than a ListViewItem.
            Dim item_x As System.Windows.Forms.ListViewItem =
                CType(x, System.Windows.Forms.ListViewItem)
            Dim item_y As System.Windows.Forms.ListViewItem =
                CType(y, System.Windows.Forms.ListViewItem)

            ' Get the sub-item values.
            Dim string_x As String
            ' An empty string is neither numeric nor a date, so a pair with a missing cell always
            ' falls through to the text comparison.
            If item_x.SubItems.Count <= m_ColumnNumber Then
                string_x = ""
            Else
                string_x = item_x.SubItems(m_ColumnNumber).Text
            End If

            Dim string_y As String
            If item_y.SubItems.Count <= m_ColumnNumber Then
                string_y = ""
            Else
                string_y = item_y.SubItems(m_ColumnNumber).Text
            End If

            ' Compare them.
            Dim result As Integer
            ' Both values must be numeric for a numeric comparison: "10" vs "9" gives 10 > 9 here,
            ' where a text comparison would put "10" first. A mixed pair compares as text.
            If IsNumeric(string_x) And IsNumeric(string_y) Then
                If m_SortOrder = SortOrder.Ascending Then
                    result = CDbl(string_x).CompareTo(CDbl(string_y))
                Else
                    ' Descending order is just the ascending result negated.
                    result = -CDbl(string_x).CompareTo(CDbl(string_y))
                End If
            ElseIf IsDate(string_x) And IsDate(string_y) Then
                If m_SortOrder = SortOrder.Ascending Then
                    result = DateTime.Parse(string_x).CompareTo(
                        DateTime.Parse(string_y))
                Else
                    result = -DateTime.Parse(string_x).CompareTo(
                        DateTime.Parse(string_y))
                End If
            Else
                If m_SortOrder = SortOrder.Ascending Then
                    ' String.Compare without options is culture-sensitive and case-sensitive.
                    result = String.Compare(string_x, string_y)
                Else
                    result = -String.Compare(string_x, string_y)
                End If
            End If

            Return result
        End Function
    End Class

#Region "FORM NOTAS AVULSAS EVENTOS"

    ''' <summary>
    ''' Form-level key routing. Enter with no modifier moves focus along a fixed path, F9/F12 reuse
    ''' the button handlers, and Ctrl+Delete deletes in the grid or the product list.
    ''' </summary>
    Private Sub FormNotasAvulsas_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Dim FocusControl As Control
            If e.Modifiers = Keys.None Then
                Select Case e.KeyValue
                    Case Keys.Enter
                        e.Handled = True
                        ' Navigation proceeds unless focus is on a non-empty recipient box whose
                        ' text differs from sGuardaDestinatario and the lookup in
                        ' PesquisarDestinatario fails.
                        Dim _bvalid As Boolean = True
                        ' Exact type match, so Enter is handled only when the form itself raises
                        ' the event.
                        If sender.GetType() Is GetType(FormNotasAvulsas) Then
                            FocusControl = DirectCast(sender, Form).ActiveControl
                            ' Suppressing the key press keeps Enter from reaching the focused
                            ' control, for instance as a new line in the RichTextBox.
                            e.SuppressKeyPress = True
                            If FocusControl.Name = TextBoxDestinatario.Name AndAlso Not TextBoxDestinatario.Text = String.Empty Then
                                ' Text equal to the last accepted recipient skips a fresh lookup.
                                _bvalid = TextBoxDestinatario.Text.Trim = sGuardaDestinatario.Trim
                                If Not _bvalid Then
                                    _bvalid = PesquisarDestinatario()
                                End If
                            End If
                            If _bvalid Then
                                If FocusControl Is RichTextBoxinfAdFisco Then
                                    Dim EnumFinNFe As Nota.enumfinNFe
                                    ' The finality combo text is cut at "-", and the piece
                                    ' RetString returns for position 2 is trimmed and matched to
                                    ' the enum by its Description.
                                    EnumFinNFe = clsEnum.ToEnumFromDescription(Of Nota.enumfinNFe)(objSTR.RetString(ComboBoxFinalidadeEmissao.Text, "-", 2).Trim)
                                    ' For a return or devolution, focus goes to the referenced-NFe
                                    ' tab with supplier chosen; otherwise it goes to the recipient
                                    ' with client chosen.
                                    If EnumFinNFe = Nota.enumfinNFe.NFeDevolucaoRetorno Then
                                        TabControlNFe.SelectedTab = TabPageNFeReferenciada
                                        RadioButtonFornecedor.Checked = True
                                        ButtonIncluirNFeRef.Focus()
                                    Else
                                        TabControlDadosNFe.SelectedTab = TabPageDestinatario
                                        RadioButtonCliente.Checked = True
                                        TextBoxDestinatario.Focus()
                                    End If
                                ElseIf FocusControl Is TextBoxSUFRAMA Then
                                    TabControlDadosNFe.SelectedTab = TabPageProdutos
                                    ButtonProduto.Focus()
                                ElseIf FocusControl Is ListViewNFeReferenciada Then
                                    ' Only an empty reference list moves focus: to the recipient
                                    ' if it is blank, else to the products. With items present,
                                    ' Enter does nothing.
                                    If ListViewNFeReferenciada.Items.Count = 0 Then
                                        If TextBoxDestinatario.Text = String.Empty Then
                                            TabControlDadosNFe.SelectedTab = TabPageDestinatario
                                            TextBoxDestinatario.Focus()
                                        Else
                                            TabControlDadosNFe.SelectedTab = TabPageProdutos
                                            ButtonProduto.Focus()
                                        End If
                                    End If
                                ElseIf FocusControl Is ListViewProdutos Then
                                    ButtonF12.Focus()
                                Else
                                    ' Default: next control in tab order, entering nested
                                    ' containers and wrapping around.
                                    Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                                End If
                            End If
                        End If
                    Case Keys.F9
                        ' The form is passed as sender to the click handlers.
                        ButtonF9_Click(sender, New EventArgs)

                    Case Keys.F12
                        ButtonF12_Click(sender, New EventArgs)
                End Select
            ElseIf e.Modifiers = Keys.Control Then
                ' KeyCode holds no modifier bits, so Ctrl+Delete matches Keys.Delete here.
                Dim _key As Integer = e.KeyCode
                Select Case _key
                    Case Keys.Delete
                        If sender.GetType() Is GetType(FormNotasAvulsas) Then
                            FocusControl = DirectCast(sender, Form).ActiveControl

                            If FocusControl Is DataGridViewCV Then
                                e.Handled = True
                                e.SuppressKeyPress = True
                                ' The current cell is passed to the grid's content-click handler;
                                ' a grid with no current cell throws, and the Catch below shows
                                ' the message.
                                DataGridViewCV_CellContentClick(sender, New DataGridViewCellEventArgs(DataGridViewCV.CurrentCell.ColumnIndex, DataGridViewCV.CurrentCell.RowIndex))
                            ElseIf FocusControl Is ListViewProdutos Then
                                ' Handled is not set on this path, so the list's own KeyDown
                                ' handler can still see the key.
                                DeletarChavesReferenciadas(ListViewProdutos)
                            End If
                        End If

                End Select
            End If
        Catch ex As Exception
            ' Any error is reported in a message box and the key event simply ends.
            MessageBox.Show(Me, ex.Message, "Erro FormNotasAvulsas_KeyDown", MessageBoxButtons.OK)
        End Try
    End Sub
    ''' <summary>
    ''' The command object and flags are set before the connection. A failed connection closes the
    ''' form through Sair("F") and returns before the XML and SQL helpers are created.
    ''' </summary>
    Private Sub FormNotasAvulsas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            _oComando = New Conexao.GenericCommand
            bClose = False
            bForcaQAlterou = False
            If Not Conectar(Me) Then
                MessageBox.Show(Me, "Erro ao Conectar na Base de DadosVerifique !", "Atenção", MessageBoxButtons.OK)
                Sair("F")
                Exit Sub
            End If
            oXMLClass = New clsXMLJSonClass()

            _oAdo = New Conexao.ADOSeven.GenericSql

            ' "N" matches the unchecked state of CheckBoxAlteraEstoque, which sets the same field.
            sGuardaProduto = ""
            sPathXML = ""
            sPathXMLSalvos = ""
            sAlteraEstoque = "N"

            LimparTela()
            AlteraEstoque("R")
            ' Focus and Select are both called to place the caret in the nature field once loading
            ' ends.
            TextBoxNatureza.Focus()
            TextBoxNatureza.Select()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro (FormNotasAvulsas_Load)", MessageBoxButtons.OK)
            Sair("F")
        End Try
    End Sub
    ''' <summary>
    ''' Caption follows the checked count: none gives "Incluir", exactly one gives "Alterar", and
    ''' two or more leave it as it was.
    ''' </summary>
    Private Sub ListViewProdutos_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles ListViewProdutos.ItemChecked
        If Me.ListViewProdutos.CheckedItems.Count <= 0 Then
            Me.ButtonProduto.Text = "&Incluir"
        ElseIf Me.ListViewProdutos.CheckedItems.Count = 1 Then
            Me.ButtonProduto.Text = "&Alterar"
        End If
    End Sub
    ''' <summary>
    ''' Shared by both list views: a plain Delete passes the list that raised it to
    ''' DeletarChavesReferenciadas. Ctrl+Delete on the product list reaches the same routine through
    ''' the form's KeyDown.
    ''' </summary>
    Private Sub ListViewNFeReferenciada_KeyDown(sender As Object, e As KeyEventArgs) Handles ListViewNFeReferenciada.KeyDown, ListViewProdutos.KeyDown
        If e.Modifiers = Keys.None Then
            Dim _key As Integer = e.KeyValue
            Select Case _key
                Case Keys.Delete
                    DeletarChavesReferenciadas(sender)
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Stored as "S"/"N" text, not Boolean.
    ''' </summary>
    Private Sub CheckBoxAlteraEstoque_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxAlteraEstoque.CheckedChanged
        sAlteraEstoque = If(CheckBoxAlteraEstoque.Checked, "S", "N")
    End Sub

#End Region

#Region "DataGridView Cartão"
    ''' <summary>
    ''' Marks a newly added row's sts_reg cell with "X". Only the row at e.RowIndex is written, and
    ''' only if that column exists.
    ''' </summary>
    Private Sub DataGridViewCV_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles DataGridViewCV.RowsAdded
        If Not e Is Nothing AndAlso e.RowCount >= 0 AndAlso DataGridViewCV.Columns.Contains("sts_reg") Then
            DataGridViewCV.Rows(e.RowIndex).Cells("sts_reg").Value = "X"
        End If
    End Sub
    ''' <summary>
    ''' Swallows Enter key presses; no Handles clause binds it here, so it only runs where it is
    ''' attached elsewhere.
    ''' </summary>
    Private Sub TerminalDataGridView_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
        If e.KeyChar = Convert.ToChar(13) Then
            e.Handled = True
            e.KeyChar = ""
        End If
    End Sub
#End Region

#Region "validate decimal"

    ''' <summary>
    ''' Empty, unparsable or negative text becomes zero formatted by FormatDec with 2 decimals, so
    ''' "-3" shows as a formatted zero. Valid text is rewritten to 2 decimals. Parsing follows the
    ''' current culture.
    ''' </summary>
    Private Sub ValidatedDecimal(sender As Object, e As EventArgs)
        Dim _str As String = ""
        Dim _value As Decimal = -1
        ' Exact type test, so controls derived from TextBox are left untouched.
        If sender.GetType() Is GetType(TextBox) Then
            _str = DirectCast(sender, TextBox).Text
            If _str = String.Empty OrElse Not Decimal.TryParse(_str, _value) OrElse _value < 0 Then
                DirectCast(sender, TextBox).Text = objAUX.FormatDec("0", 2, True)
            Else
                DirectCast(sender, TextBox).Text = objAUX.FormatDec(DirectCast(sender, TextBox).Text, 2, True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Unlike the decimal version, valid non-negative text is left as typed; only invalid input is
    ''' replaced by a formatted zero.
    ''' </summary>
    Private Sub ValidatedInteger(sender As Object, e As EventArgs)
        Dim _str As String = ""
        Dim _value As Long = -1

        If sender.GetType() Is GetType(TextBox) Then
            _str = DirectCast(sender, TextBox).Text
            If _str = String.Empty OrElse Not Long.TryParse(_str, _value) OrElse _value < 0 Then
                DirectCast(sender, TextBox).Text = objAUX.FormatDec("0", 0, True)
            End If
        End If
    End Sub

#End Region

#Region " TRATAMENTO DO TAB"

    ''' <summary>
    ''' Owner-draws headers for both tab controls. WinForms raises DrawItem only when DrawMode is an
    ''' owner-draw mode.
    ''' </summary>
    Private Sub TabControl1_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles TabControlDadosNFe.DrawItem, TabControlNFe.DrawItem
        With sender
            If Not e Is Nothing AndAlso e.GetType() Is GetType(DrawItemEventArgs) Then
                Dim g As Drawing.Graphics = e.Graphics
                Dim tp As TabPage
                tp = DirectCast(sender, TabControl).TabPages(e.Index)


                Dim br As Brush
                Dim sf As StringFormat = New StringFormat()
                sf.Alignment = StringAlignment.Center
                Dim strTitle As String = tp.Text


                ' Draw the background.
                Dim rc_header As RectangleF
                If DirectCast(sender, TabControl).SelectedIndex = e.Index Then
                    ' The text rectangle is 5 px wider on each side so centred titles are not
                    ' clipped. It is shifted down 6 px on the selected tab and 4 px on the others.
                    rc_header = New RectangleF(e.Bounds.X - 5, e.Bounds.Y + 6, e.Bounds.Width + 10, e.Bounds.Height)
                    br = New SolidBrush(tp.BackColor)
                    g.FillRectangle(br, e.Bounds)
                    br.Dispose()
                    ' Draw the tab header text.
                    br = New SolidBrush(Color.CornflowerBlue)
                    g.DrawString(strTitle, DirectCast(sender, TabControl).Font, br, rc_header, sf)
                Else
                    rc_header = New RectangleF(e.Bounds.X - 5, e.Bounds.Y + 4, e.Bounds.Width + 10, e.Bounds.Height)
                    br = New SolidBrush(tp.BackColor)
                    g.FillRectangle(br, e.Bounds)
                    br.Dispose()
                    ' Draw the tab header text.
                    br = New SolidBrush(tp.ForeColor)
                    g.DrawString(strTitle, DirectCast(sender, TabControl).Font, br, rc_header, sf)
                End If
                ' Disposes the text brush; the background brush was disposed right after filling.
                br.Dispose()
                sf.Dispose()

            End If


        End With
    End Sub
#End Region


    ''' <summary>
    ''' Makes Enter and Tab move through DataGridViewCV cell by cell instead of leaving the grid.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        If keyData = Keys.Tab Then
            Dim _focus As Control = Me.ActiveControl

            If _focus Is CheckBoxAlteraEstoque Then
            End If
        End If


        If Me.ActiveControl Is Nothing Then
            Return MyBase.ProcessCmdKey(msg, keyData)
        Else
            ' keyData includes modifiers, so Shift+Tab does not match. Whichever DataGridView is
            ' active, the moves are always made on DataGridViewCV.
            If (DataGridViewCV.IsCurrentCellInEditMode AndAlso (keyData = Keys.Enter Or keyData = Keys.Tab)) OrElse (Me.ActiveControl.GetType() Is GetType(DataGridView) AndAlso (keyData = Keys.Enter Or keyData = Keys.Tab)) Then
                ' Commits the edit so the value is settled before the next cell is chosen.
                DataGridViewCV.EndEdit()
                Dim ColumnIndex As Integer
                Dim RowIndex As Integer
                If Not DataGridViewCV.CurrentCell Is Nothing Then

                    RowIndex = DataGridViewCV.CurrentCell.RowIndex
                    ColumnIndex = DataGridViewCV.CurrentCell.ColumnIndex

                    ' In the nro_serie column, a typed value missing from lstECFSeries is added
                    ' through AddInCBOList and written to the cell. EditedFormattedValue is read
                    ' because it holds the text as the user typed it.
                    If DataGridViewCV.Rows(RowIndex).Cells("nro_serie").ColumnIndex = ColumnIndex AndAlso Not Me.lstECFSeries.Contains(DataGridViewCV.Rows(RowIndex).Cells("nro_serie").EditedFormattedValue) Then
                        AddInCBOList(DataGridViewCV.Rows(RowIndex).Cells("nro_serie").EditedFormattedValue)
                        DataGridViewCV.Rows(RowIndex).Cells("nro_serie").Value = DataGridViewCV.Rows(RowIndex).Cells("nro_serie").EditedFormattedValue
                    End If


                    ColumnIndex += 1 '(atual)
                    ' The test uses the cell before the increment. On the last cell of the last
                    ' row, a Tab KeyDown is raised on the form and the products tab is shown.
                    If DataGridViewCV.CurrentCell.RowIndex = (DataGridViewCV.Rows.Count - 1) AndAlso DataGridViewCV.CurrentCell.ColumnIndex = (DataGridViewCV.Columns.Count - 1) Then
                        keyData = Keys.Tab
                        Me.OnKeyDown(New KeyEventArgs(keyData))
                        TabControlDadosNFe.SelectedTab = TabPageProdutos
                    Else
                        ' Wraps to the next row: with 4 columns, moving on from column 3 of row 0
                        ' lands on column 0 of row 1.
                        If ColumnIndex > (DataGridViewCV.Columns.Count - 1) Then
                            ColumnIndex = 0
                            RowIndex += 1
                        End If

                        ' Clamps to the last row so the index never runs past the grid.
                        If RowIndex >= (DataGridViewCV.Rows.Count - 1) Then
                            RowIndex = (DataGridViewCV.Rows.Count - 1)
                        End If
                        'posiciona na proxima celula
                        DataGridViewCV.CurrentCell = DataGridViewCV.Rows(RowIndex).Cells(ColumnIndex)
                    End If
                End If
                ' True consumes the key so the grid's default Enter/Tab handling does not also
                ' run.
                Return True
            Else
                Return MyBase.ProcessCmdKey(msg, keyData)
            End If
        End If
    End Function

#Region "O NFe-ListCtrl1_ColumnClick evento clique do cabeçalho VB.Net"

    Private Sub ListViewProdutos_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles ListViewProdutos.ColumnClick
        Dim index As Integer
        If ListViewProdutos.SelectedItems.Count > 0 Then
            index = ListViewProdutos.SelectedItems(0).Index
        End If
        'clique de coluna descendente/ascendente
        Dim sorting_order As SortOrder
        ' A new column is set to Descending so that the toggle below makes its first click
        ' ascending; later clicks on the same column alternate.
        If (e.Column <> ilastCol) Then
            ' Mudou de coluna
            ListViewProdutos.Sorting = SortOrder.Descending
            sorting_order = SortOrder.Descending
        End If
        ilastCol = e.Column


        If (ListViewProdutos.Sorting = SortOrder.Descending) Then
            ListViewProdutos.Sorting = SortOrder.Ascending
            sorting_order = SortOrder.Ascending
        Else
            ListViewProdutos.Sorting = SortOrder.Descending
            sorting_order = SortOrder.Descending
        End If

        ' Sort.
        ListViewProdutos.BeginUpdate()
        Try
            ' A fresh comparer is built for each click. BeginUpdate/EndUpdate sit in Try/Finally
            ' so redrawing resumes even if sorting throws.
            ListViewProdutos.ListViewItemSorter = New ListViewItemComparer(e.Column, sorting_order)
            ListViewProdutos.Sort()
        Finally
            ListViewProdutos.EndUpdate()
        End Try
    End Sub
#End Region



End Class
