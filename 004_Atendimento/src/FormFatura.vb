' Shows a credit invoice as a grid of installments, lets the user edit due dates and amounts, and
' writes the confirmed installments back into the public oFatura object. The caller must set
' oFatura before the form loads. Load validates it, DesenharTela builds the grid, and
' ConfirmarParcelas fills the grid either from an existing ListaFaturas or from the total,
' installment count, initial term and interval. Dates and values are edited through two overlay
' editors placed over the grid cells, and ProcessCmdKey and the cell events move focus and values
' between them and the grid. F12 validates and rebuilds ListaFaturas with DialogResult OK, and F9
' clears oFatura with DialogResult Cancel.
Imports Auxiliares
Imports Auxiliares.Publicas
Imports ZenreRa

Public Class FormFatura
    ''' <summary>
    ''' Input and output of the form: the caller fills ValorTituloTotal, QuantidadeParcelas,
    ''' DataReferencia, PrazoInicialDias and IntervaloDias (and optionally ListaFaturas); on F12
    ''' success ListaFaturas holds the new installments, and on F9 abandon the field is set to
    ''' Nothing.
    ''' </summary>
    Public oFatura As FaturaCrediario = Nothing

    ''' <summary>
    ''' Issue date parsed from oFatura.DataReferencia in DesenharTela; it is the base to which
    ''' PrazoInicialDias is added for the first due date.
    ''' </summary>
    Private dtDataEmissao As Date
    Private bIniciarFatura As Boolean
    ''' <summary>
    ''' Invoice total that the installment values must add up to exactly on F12; it is zero until
    ''' DesenharTela copies ValorTituloTotal into it.
    ''' </summary>
    Private dTotalFatura As Decimal
    ''' <summary>
    ''' Overlay editors for the date and value columns, created in DesenharTela; the grid event
    ''' handlers and ProcessCmdKey use them, so they must not run before DesenharTela has.
    ''' </summary>
    Private oColumnDataVenc As TEditData
    Private oColumnValorParcela As TEdit

    Public Sub New()
        ' Esta chamada é exigida pelo Windows Form Designer.
        InitializeComponent()

        ' With KeyPreview on, FormFatura_KeyDown sees F9, F12, Escape and F2 before the focused
        ' control does.
        KeyPreview = True

        MinimizeBox = True

        ShowIcon = False
        StartPosition = FormStartPosition.CenterScreen
        Text = "Fatura"
        ' Uses the designer size as the minimum, so the form can grow but not shrink below its
        ' layout.
        MinimumSize = New Size(Width, Height)
        ShowInTaskbar = False
        ControlBox = True

        ' Only the form's direct children with exact type TextBox or ComboBox are changed;
        ' controls nested in containers or in subclasses are not affected.
        For Each ctl As Control In Controls
            If ctl.[GetType]() Is GetType(TextBox) Then
                Dim txtb As TextBox = ctl
                txtb.CharacterCasing = CharacterCasing.Upper
            ElseIf ctl.[GetType]() Is GetType(ComboBox) Then
                Dim cmbo As ComboBox = ctl
                cmbo.DropDownStyle = ComboBoxStyle.DropDownList
            End If
        Next

        'Condominio botões e Linhas
        DataGridViewParcelas.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom
        lblTopLine.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        lblLeftLine.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
        lblRightLine.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right
        lblMiddleLineBottom.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lblBottomLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        ' The buttons are anchored only to the bottom, so they follow the bottom edge on resize
        ' without stretching.
        F9Button.Anchor = AnchorStyles.Bottom
        F12Button.Anchor = AnchorStyles.Bottom
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            ' A system close request (title bar X, Alt+F4) is handled by calling
            ' objAUX.MostrarDesktop and is not passed to the base, so the window does not close
            ' that way; leaving goes through F9 or F12.
            Case &H112   'WM_SYSCOMMAND
                If m.WParam.ToInt32() = &HF060 Then  'SC_CLOSE
                    objAUX.MostrarDesktop()
                    Exit Sub
                End If
        End Select

        MyBase.WndProc(m)
    End Sub

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cParam As CreateParams = MyBase.CreateParams
            ' Adds a bit to the window class style before the handle is created.
            cParam.ClassStyle = cParam.ClassStyle Or 512
            Return cParam
        End Get
    End Property

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            ' FormFatura_KeyDown calls this handler directly, so the Enabled check is what stops a
            ' second F9 while the prompt is open.
            If F9Button.Enabled = False Then Exit Sub

            ' Remembered so focus can go back to the same control if the user answers No.
            Dim wControl As Control = ActiveControl

            'Bug
            F9Button.Focus()
            F9Button.[Select]()

            ' Both buttons are disabled during the prompt so F9 and F12 cannot run again until the
            ' user answers.
            F9Button.Enabled = False
            F12Button.Enabled = False

            If DataGridViewParcelas.IsCurrentCellInEditMode Then
                If oColumnDataVenc.Focused OrElse oColumnValorParcela.Focused Then
                    F9Button.[Select]()
                End If
            End If

            If MessageBox.Show(Me, "Abandonar Fatura ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                ' Clearing oFatura tells the caller the invoice was abandoned; setting
                ' DialogResult closes the form when it is shown modally.
                oFatura = Nothing

                DialogResult = Windows.Forms.DialogResult.Cancel
            Else
                F9Button.Enabled = True
                F12Button.Enabled = True

                wControl.Focus()
                wControl.[Select]()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, "F9Button_Click: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)

            F9Button.Enabled = True
            F12Button.Enabled = True
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        If F12Button.Enabled Then
            Dim wControl As Control = ActiveControl

            Try
                'Bug
                F12Button.Focus()
                F12Button.[Select]()

                F12Button.Enabled = False
                F9Button.Enabled = False

                If DataGridViewParcelas.IsCurrentCellInEditMode Then
                    If oColumnDataVenc.Focused OrElse oColumnValorParcela.Focused Then
                        F12Button.[Select]()
                    End If
                End If

                ' Defaults to Yes, so when the grid is empty or row 0 has no installment number,
                ' the confirmation prompt is skipped and validation runs at once.
                Dim wResult As DialogResult = System.Windows.Forms.DialogResult.Yes

                If DataGridViewParcelas.Rows.Count > 0 Then
                    If Not String.IsNullOrWhiteSpace(DataGridViewParcelas.Rows(0).Cells("nro_parcela").Value) Then
                        wResult = MessageBox.Show(Me, "Confirma Parcelas ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                    End If
                End If

                If wResult = Windows.Forms.DialogResult.Yes Then
                    ' A new list replaces any earlier one before the rows are read, so the result
                    ' holds only the current grid contents.
                    oFatura.ListaFaturas = New List(Of FaturasCrediario)
                    Dim DataVence As String
                    Dim DataVenceAnterior As String

                    Dim TotalParcela As Decimal = Nothing
                    Dim ValorParcela As Decimal

                    ' Every row is checked in order. The date must pass ValidaData, it must not be
                    ' earlier than the row above, the value must be above zero, and the running
                    ' sum must match the total. The first failure throws, and the Catch block
                    ' reports it.
                    For iRow As Integer = 0 To DataGridViewParcelas.Rows.Count() - 1
                        DataVence = DataGridViewParcelas.Rows(iRow).Cells("dta_parcela").Value.ToString()

                        If objDATA.ValidaData(DataVence) = False Then
                            Throw New Exception("Data Inválida !" & vbNewLine & "Parcela: " & DataGridViewParcelas.Rows(iRow).Cells("nro_parcela").Value.ToString() & vbNewLine & "Data: " & DataGridViewParcelas.Rows(iRow).Cells("dta_parcela").Value.ToString())
                        End If

                        If iRow > 0 Then
                            DataVenceAnterior = DataGridViewParcelas.Rows(iRow - 1).Cells("dta_parcela").Value.ToString()

                            ' Equal dates are accepted; only a date strictly before the previous
                            ' row's date is rejected.
                            If objDATA.CToD(DataVence) < objDATA.CToD(DataVenceAnterior) Then
                                Throw New Exception("Data da Parcela menor que a Data da Fatura Anterior !" & vbNewLine & "Parcela: " & DataGridViewParcelas.Rows(iRow).Cells("nro_parcela").Value.ToString() & vbNewLine & "Data: " & DataGridViewParcelas.Rows(iRow).Cells("dta_parcela").Value.ToString() & vbNewLine & "Data Anterior: " & DataVenceAnterior)
                            End If
                        End If

                        ' The cell holds the formatted text from FormatDec or the overlay editor,
                        ' and it is converted to Decimal implicitly under the current culture.
                        ValorParcela = DataGridViewParcelas.Rows(iRow).Cells("vlr_parcela").Value
                        TotalParcela += ValorParcela

                        ' The value is added to the sum before this check, but a non-positive
                        ' value throws anyway, so the sum is never used in that case.
                        If ValorParcela <= 0 Then
                            Throw New Exception("Valor Inválido !" & vbNewLine & "Parcela: " & DataGridViewParcelas.Rows(iRow).Cells("nro_parcela").Value.ToString() & vbNewLine & "Valor: " & objAUX.FormatDec(ValorParcela.ToString(), 2, True))
                        End If

                        ' Installment numbers are renumbered from the row position (row 0 gives
                        ' 1), not read from the nro_parcela cell, and the date is stored through
                        ' objDATA.CToS.
                        oFatura.ListaFaturas.Add(New FaturasCrediario() With {.dValor = DataGridViewParcelas.Rows(iRow).Cells("vlr_parcela").Value, .iParcela = iRow + 1, .sDtaVenc = objDATA.CToS(DataVence)})
                    Next

                    ' Exact Decimal comparison: a grid of 33.33 + 33.33 + 33.33 = 99.99 against a
                    ' total of 100.00 is rejected, and so is an empty grid, because its sum is 0
                    ' and Load requires a positive total.
                    If dTotalFatura <> TotalParcela Then
                        Throw New Exception("Total Digitado R$ " & objAUX.FormatDec(TotalParcela, 2, True) & " Difere do Total da Fatura R$ " & objAUX.FormatDec(dTotalFatura, 2, True) & vbNewLine)
                    End If

                    ' Setting OK closes a modal form with oFatura.ListaFaturas filled.
                    DialogResult = Windows.Forms.DialogResult.OK
                Else
                    F9Button.Enabled = True
                    F12Button.Enabled = True

                    wControl.Focus()
                    wControl.[Select]()
                End If
            Catch ex As Exception
                MessageBox.Show(Me, "F12Button_Click: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)

                ' A partly built list is discarded, so after any failure the caller never sees
                ' half-validated installments.
                oFatura.ListaFaturas = Nothing

                F9Button.Enabled = True
                F12Button.Enabled = True

                wControl.Focus()
                wControl.[Select]()
            End Try
        End If
    End Sub


    Private Sub DataGridViewParcelas_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGridViewParcelas.CellBeginEdit
        ' Column indexes follow the order in which DesenharTela adds the columns: 0 nro_parcela
        ' (read-only), 1 dta_parcela, 2 vlr_parcela.
        If e.ColumnIndex = 1 Then
            Dim oRectangle As Rectangle = Me.DataGridViewParcelas.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True)
            oColumnDataVenc.Location = oRectangle.Location
            oColumnDataVenc.Size = oRectangle.Size

            ' Today's date is the fallback; it is replaced whenever the cell already holds a
            ' value.
            oColumnDataVenc.Text = Date.Now.ToString("dd/MM/yyyy")
            If DataGridViewParcelas(e.ColumnIndex, e.RowIndex).Value IsNot Nothing Then
                oColumnDataVenc.Text = DataGridViewParcelas(e.ColumnIndex, e.RowIndex).Value.ToString()
            End If

            oColumnDataVenc.Visible = True

        ElseIf e.ColumnIndex = 2 Then
            Dim oRectangle As Rectangle = Me.DataGridViewParcelas.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True)
            oColumnValorParcela.Location = oRectangle.Location
            oColumnValorParcela.Size = oRectangle.Size

            ' If the cell is empty, the value editor keeps whatever text it had from the last
            ' edit.
            If DataGridViewParcelas(e.ColumnIndex, e.RowIndex).Value IsNot Nothing Then
                oColumnValorParcela.Text = DataGridViewParcelas(e.ColumnIndex, e.RowIndex).Value.ToString()
            End If

            oColumnValorParcela.Visible = True
        End If
    End Sub

    Private Sub DataGridViewParcelas_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewParcelas.CellEndEdit
        ' The Visible flag of each overlay marks which editor is active; its text is copied into
        ' the current cell, and it is hidden before focus goes back to the grid.
        If oColumnDataVenc.Visible = True Then
            DataGridViewParcelas.CurrentCell.Value = oColumnDataVenc.Text
            oColumnDataVenc.DeselectAll()
            oColumnDataVenc.Visible = False

            Dim iRowIndex As Integer = e.RowIndex
            Dim iColIndex As Integer = DataGridViewParcelas.Rows.Count() - 1

            DataGridViewParcelas.Select()
        ElseIf oColumnValorParcela.Visible = True Then
            DataGridViewParcelas.CurrentCell.Value = oColumnValorParcela.Text
            oColumnValorParcela.DeselectAll()
            oColumnValorParcela.Visible = False

            Dim iRowIndex As Integer = e.RowIndex
            Dim iColIndex As Integer = DataGridViewParcelas.Rows.Count() - 1

            DataGridViewParcelas.Select()
        End If
    End Sub

    Private Sub DataGridViewParcelas_Scroll(sender As Object, e As ScrollEventArgs) Handles DataGridViewParcelas.Scroll
        If oColumnDataVenc.Visible = True Then
            ' Keeps the visible overlay on top of the current cell when the grid scrolls; only its
            ' position is updated, not its size.
            Dim oRectangle As Rectangle = Me.DataGridViewParcelas.GetCellDisplayRectangle(DataGridViewParcelas.CurrentCell.ColumnIndex, DataGridViewParcelas.CurrentCell.RowIndex, True)

            oColumnDataVenc.Location = oRectangle.Location

        ElseIf oColumnValorParcela.Visible = True Then
            Dim oRectangle As Rectangle = Me.DataGridViewParcelas.GetCellDisplayRectangle(DataGridViewParcelas.CurrentCell.ColumnIndex, DataGridViewParcelas.CurrentCell.RowIndex, True)

            oColumnValorParcela.Location = oRectangle.Location

        End If
    End Sub

    Private Sub FormFatura_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            bIniciarFatura = True

            ' The form needs a positive total, at least one installment, and a non-blank
            ' DataReferencia that ValidarDataS accepts; otherwise the Catch below cancels the
            ' form.
            If oFatura Is Nothing Then
                Throw New Exception("Dados da Fatura Inválidos, ou não Informados !")
            Else
                If oFatura.ValorTituloTotal <= 0 OrElse oFatura.QuantidadeParcelas < 1 OrElse (oFatura.DataReferencia Is Nothing OrElse oFatura.DataReferencia.Trim() = "") OrElse ValidarDataS(oFatura.DataReferencia) = False Then
                    Throw New Exception("Dados da Fatura Inválidos, ou não Informados !")
                End If
            End If

            ' Reset here, and DesenharTela then sets it from ValorTituloTotal.
            dTotalFatura = 0

            DesenharTela()

            'Ajusta Foco
            SendKeys.Send("%")
            SendKeys.Send("%")

        Catch ex As Exception
            MessageBox.Show("FormFatura" & vbCr & ex.Message)
            ' On any load failure the form closes with Cancel after the message, and oFatura is
            ' left as the caller passed it.
            DialogResult = Windows.Forms.DialogResult.Cancel

        End Try
    End Sub
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        ' This branch runs while a cell is in edit mode but neither overlay editor has focus, with
        ' the grid itself active.
        If DataGridViewParcelas.Enabled Then
            If DataGridViewParcelas.CurrentCell IsNot Nothing Then
                If DataGridViewParcelas.IsCurrentCellInEditMode Then
                    Dim iRow As Short = DataGridViewParcelas.CurrentCell.RowIndex
                    Dim iCol As Short = DataGridViewParcelas.CurrentCell.ColumnIndex

                    If Me.ActiveControl.[GetType]() IsNot GetType(TEditData) AndAlso Me.ActiveControl.[GetType]() IsNot GetType(TEdit) Then
                        If keyData = Keys.Tab OrElse keyData = Keys.Enter Then
                            If Me.ActiveControl.[GetType]() Is GetType(DataGridView) Then
                                ' On the last row's value cell, Tab becomes Keys.None with WParam
                                ' 0 before it reaches the base, so focus does not leave the grid.
                                If iRow = DataGridViewParcelas.Rows.Count() - 1 AndAlso iCol = 2 Then
                                    If keyData = Keys.Tab Then
                                        keyData = Keys.None
                                        msg.WParam = CType(0, IntPtr)
                                        Return MyBase.ProcessCmdKey(msg, keyData)
                                    End If
                                End If

                                ' On the last row, Enter in the date or value cell moves focus
                                ' into the matching overlay editor instead of letting the grid go
                                ' to another row.
                                If iRow = DataGridViewParcelas.Rows.Count() - 1 Then
                                    If iCol = 1 OrElse iCol = 2 Then
                                        If keyData = Keys.Enter Then
                                            If iCol = 1 Then
                                                oColumnDataVenc.Focus()
                                                oColumnDataVenc.[Select]()
                                            Else
                                                oColumnValorParcela.Focus()
                                                oColumnValorParcela.[Select]()
                                            End If

                                            Return MyBase.ProcessCmdKey(msg, keyData)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' In EditOnEnter mode the grid puts its own DataGridViewTextBoxEditingControl in the cell;
        ' the keys below move the user from it to the overlays or to the next cells.
        If Me.ActiveControl.[GetType]() Is GetType(DataGridViewTextBoxEditingControl) Then
            Dim iRowIndex As Short = DataGridViewParcelas.CurrentCell.RowIndex
            Dim iColIndex As Short = DataGridViewParcelas.CurrentCell.ColumnIndex

            If DataGridViewParcelas.IsCurrentCellInEditMode Then
                ' Enter or Tab in the grid's text editor moves focus to the overlay for that
                ' column with all text selected, and returning True consumes the key.
                If keyData = Keys.Enter Or keyData = Keys.Tab Then
                    Try

                        If iColIndex = 1 Then
                            oColumnDataVenc.[Select]()
                            oColumnDataVenc.SelectAll()
                        ElseIf iColIndex = 2 Then
                            oColumnValorParcela.[Select]()
                            oColumnValorParcela.SelectAll()
                        End If

                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                    End Try

                    Return True
                ElseIf keyData = Keys.Right Then
                    ' The edit is committed first so the value is stored before the current cell
                    ' moves.
                    DataGridViewParcelas.EndEdit()

                    Try
                        If iColIndex = 1 Then
                            DataGridViewParcelas.CurrentCell = DataGridViewParcelas.Rows(iRowIndex).Cells(iColIndex + 1)
                        ElseIf iColIndex = 2 Then
                            ' Right from the value column wraps to the read-only number column of
                            ' the same row; from the date column it goes to the value column.
                            DataGridViewParcelas.CurrentCell = DataGridViewParcelas.Rows(iRowIndex).Cells(0)
                        End If

                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                    End Try

                    Return MyBase.ProcessCmdKey(msg, keyData)
                ElseIf keyData = Keys.Left Then
                    ' Left from the date or value column moves one column to the left in the same
                    ' row; from column 0 only the base handling applies.
                    DataGridViewParcelas.EndEdit()
                    Try
                        If iColIndex = 1 Then
                            DataGridViewParcelas.CurrentCell = DataGridViewParcelas.Rows(iRowIndex).Cells(iColIndex - 1)
                        ElseIf iColIndex = 2 Then
                            DataGridViewParcelas.CurrentCell = DataGridViewParcelas.Rows(iRowIndex).Cells(iColIndex - 1)
                        End If

                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                    End Try

                    Return MyBase.ProcessCmdKey(msg, keyData)
                End If
            End If
        ElseIf Me.ActiveControl.[GetType]() Is GetType(TEditData) OrElse Me.ActiveControl.[GetType]() Is GetType(TEdit) Then
            If DataGridViewParcelas.IsCurrentCellInEditMode Then
                ' With an overlay focused, Enter or Tab commits the edit, and CellEndEdit copies
                ' the overlay text into the cell.
                If keyData = Keys.Enter OrElse keyData = Keys.Tab Then
                    Dim iRowIndex As Int16 = DataGridViewParcelas.CurrentCell.RowIndex
                    Dim iColIndex As Int16 = DataGridViewParcelas.CurrentCell.ColumnIndex

                    Try
                        DataGridViewParcelas.EndEdit()

                        If iRowIndex = DataGridViewParcelas.Rows.Count() - 1 Then
                            If iColIndex = 1 OrElse iColIndex = 2 Then
                                ' On the last row, focus goes to the previous control in tab order
                                ' (forward is False), and returning True keeps the key from
                                ' reaching the grid.
                                SelectNextControl(ActiveControl, False, True, True, True)

                                Return True
                            End If
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                    End Try

                    Return MyBase.ProcessCmdKey(msg, keyData)
                End If
            End If

            ' For any other key while an overlay is focused, returning False skips the form's
            ' command handling, and the key goes to the overlay editor.
            Return False
        End If

        If TypeOf Me.ActiveControl Is DataGridView Then
        End If

        ' Every other case uses the standard command-key processing.
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub ConfirmarParcelas()
        Try
            ' If the invoice already has installments (for example from an earlier confirmation),
            ' they are shown as stored, with dates converted by SToC and values formatted to two
            ' decimals.
            If oFatura.ListaFaturas IsNot Nothing AndAlso oFatura.ListaFaturas.Any Then
                Dim iQtd As Integer = oFatura.ListaFaturas.Count
                For i As Integer = 1 To iQtd
                    DataGridViewParcelas.Rows.Add()
                Next

                For i As Integer = 0 To oFatura.ListaFaturas.Count - 1
                    DataGridViewParcelas.Rows(i).Cells("nro_parcela").Value = oFatura.ListaFaturas(i).iParcela.ToString()
                    DataGridViewParcelas.Rows(i).Cells("dta_parcela").Value = objDATA.SToC(oFatura.ListaFaturas(i).sDtaVenc)
                    DataGridViewParcelas.Rows(i).Cells("vlr_parcela").Value = objAUX.FormatDec(oFatura.ListaFaturas(i).dValor.ToString(), 2, True)
                Next
            Else
                Dim iQtdParcelas As Integer = oFatura.QuantidadeParcelas
                For i As Integer = 1 To iQtdParcelas
                    DataGridViewParcelas.Rows.Add()
                Next

                ' The rounding remainder goes on the first installment. Example: a total of 100.00
                ' in 3 installments gives Round(33.333…, 2) = 33.33 and a remainder of 100.00 -
                ' 99.99 = 0.01, so the rows are 33.34, 33.33, 33.33.
                Dim TotalParcela As Decimal = Math.Round(dTotalFatura / iQtdParcelas, 2)
                Dim ValorDiferenca As Decimal = dTotalFatura - (TotalParcela * iQtdParcelas)

                Dim IntervaloEntreParcelas As Integer = oFatura.IntervaloDias
                ' The first due date is the issue date plus PrazoInicialDias; its day of month is
                ' kept as the target day for monthly steps.
                Dim DataVencimento As Date = dtDataEmissao.AddDays(oFatura.PrazoInicialDias)
                Dim DiaEncerrar As Integer = DataVencimento.Day

                For i As Integer = 1 To iQtdParcelas
                    DataGridViewParcelas.Rows(i - 1).Cells("nro_parcela").Value = i.ToString()
                    DataGridViewParcelas.Rows(i - 1).Cells("dta_parcela").Value = objDATA.DToC(DataVencimento)
                    DataGridViewParcelas.Rows(i - 1).Cells("vlr_parcela").Value = objAUX.FormatDec(TotalParcela + ValorDiferenca, 2, True)
                    ' Zeroed after the first row so only that row gets the remainder.
                    ValorDiferenca = 0

                    ' A positive IntervaloDias spaces due dates by a fixed number of days; zero or
                    ' less steps by calendar month.
                    If IntervaloEntreParcelas > 0 Then
                        DataVencimento = DataVencimento.AddDays(IntervaloEntreParcelas)
                    Else
                        'Quando dia maior que 28, ajusta para fechar dia da fatura
                        If DiaEncerrar > 28 Then
                            ' AddMonths clamps to the end of shorter months, so the day is
                            ' restored afterwards. Example: a target of 31 goes 31/01 → 28/02
                            ' (clamped) → 28/03, and since 28 differs from 31 the date becomes
                            ' 31/03, then → 30/04 → 31/05.
                            If DataVencimento.Day <> DiaEncerrar Then
                                DataVencimento = DataVencimento.AddMonths(1)

                                DataVencimento = New Date(DataVencimento.Year, DataVencimento.Month, DiaEncerrar)
                            Else
                                DataVencimento = DataVencimento.AddMonths(1)
                            End If
                        Else
                            DataVencimento = DataVencimento.AddMonths(1)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' Rows are cleared so a failed fill leaves no partial grid; the rethrown message
            ' carries this method's name as a prefix.
            DataGridViewParcelas.Rows.Clear()

            Throw New Exception("ConfirmarParcelas: " & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Sub ControlesForm()
    End Sub

    Private Sub DesenharTela()
        ' Grid drawing is suspended while columns, rows and overlays are rebuilt, and the Finally
        ' block always resumes it, even on error.
        clsDrawingControl.SuspendDrawing(DataGridViewParcelas)

        Try
            dTotalFatura = oFatura.ValorTituloTotal
            dtDataEmissao = objDATA.SToD(oFatura.DataReferencia)

            ' The invoice total is shown in the title so the user can compare it with the values
            ' typed.
            Text = Text & " - " & objAUX.FormatDec(dTotalFatura.ToString(), 2, True)

            DataGridViewParcelas.Columns.Clear()
            DataGridViewParcelas.Rows.Clear()
            DataGridViewParcelas.EnableHeadersVisualStyles = False
            DataGridViewParcelas.RowHeadersVisible = False
            ' The grid cannot add or delete rows, so the number of rows stays as ConfirmarParcelas
            ' creates it.
            DataGridViewParcelas.AllowUserToAddRows = False
            DataGridViewParcelas.AllowUserToDeleteRows = False
            DataGridViewParcelas.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

            ' EditOnEnter starts editing as soon as a cell gets focus, which raises CellBeginEdit
            ' and shows the matching overlay.
            DataGridViewParcelas.EditMode = DataGridViewEditMode.EditOnEnter
            DataGridViewParcelas.ScrollBars = ScrollBars.None

            'New TEditData
            Me.oColumnDataVenc = New ZenreRa.TEditData() With {.Visible = False, .Font = DataGridViewParcelas.ColumnHeadersDefaultCellStyle.Font}
            oColumnDataVenc.TextAlign = HorizontalAlignment.Center
            oColumnDataVenc.Name = "TEditDataDataVenc"

            'New TEdit
            Me.oColumnValorParcela = New ZenreRa.TEdit() With {.Visible = False, .Font = DataGridViewParcelas.ColumnHeadersDefaultCellStyle.Font}
            oColumnValorParcela.TextAlign = HorizontalAlignment.Right
            oColumnValorParcela.InputType = TEdit._ITipo.GERAL
            oColumnValorParcela.Decimais = 2
            oColumnValorParcela.Name = "TEditValorParcela"

            'Colunas
            DataGridViewParcelas.Columns.Add("nro_parcela", "Parcela")
            ' The order in which the columns are added fixes the indexes 1 and 2 that the edit
            ' handlers and ProcessCmdKey compare against.
            DataGridViewParcelas.Columns.Add("dta_parcela", "Data Venc")
            DataGridViewParcelas.Columns.Add("vlr_parcela", "Valor")

            'Insere os controles das colunas
            DataGridViewParcelas.Controls.Add(oColumnDataVenc)
            ' The overlays are children of the grid, so the cell rectangles from
            ' GetCellDisplayRectangle are already in their coordinate space.
            DataGridViewParcelas.Controls.Add(oColumnValorParcela)

            DataGridViewParcelas.Columns("nro_parcela").Width = 70
            ' The installment number is read-only; F12 renumbers from the row position anyway.
            DataGridViewParcelas.Columns("nro_parcela").ReadOnly = True
            DataGridViewParcelas.Columns("nro_parcela").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridViewParcelas.Columns("nro_parcela").SortMode = DataGridViewColumnSortMode.NotSortable

            DataGridViewParcelas.Columns("dta_parcela").Width = 100
            DataGridViewParcelas.Columns("dta_parcela").ReadOnly = False
            DataGridViewParcelas.Columns("dta_parcela").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridViewParcelas.Columns("dta_parcela").SortMode = DataGridViewColumnSortMode.NotSortable

            DataGridViewParcelas.Columns("vlr_parcela").Width = 100
            DataGridViewParcelas.Columns("vlr_parcela").ReadOnly = False
            DataGridViewParcelas.Columns("vlr_parcela").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridViewParcelas.Columns("vlr_parcela").SortMode = DataGridViewColumnSortMode.NotSortable

            DataGridViewParcelas.Columns("nro_parcela").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridViewParcelas.Columns("dta_parcela").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridViewParcelas.Columns("vlr_parcela").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight

            ' Rows are filled only after the columns exist, because ConfirmarParcelas addresses
            ' cells by column name.
            ConfirmarParcelas()

            DataGridViewParcelas.Enabled = True
            DataGridViewParcelas.[Select]()

        Catch ex As Exception
            Throw New Exception("DesenharTela: " & vbNewLine & ex.Message)
        Finally
            clsDrawingControl.ResumeDrawing(DataGridViewParcelas)
        End Try
    End Sub

    Private Function ValidarDataS(ByVal sDataS As String) As Boolean
        Dim bOK As Boolean = False

        Try
            ' Nothing becomes an empty string and the text is trimmed; fewer than 8 characters
            ' returns False at once.
            sDataS = (If(sDataS, "")).Trim()

            If sDataS.Length > 7 Then
                ' Valid only when the two-step objDATA conversion gives something other than
                ' Nothing; any exception from the conversion leaves bOK False.
                bOK = objDATA.CToDT(objDATA.SToCT(sDataS)) <> Nothing
            End If
        Catch ex As Exception
        End Try

        Return bOK
    End Function

    Private Sub FormFatura_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Only unmodified keys are handled: F9 and F12 run the button handlers, whose Enabled
        ' checks block reentry.
        If e.Modifiers = 0 Then
            Select Case e.KeyCode
                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs)
                    Exit Sub
                Case Keys.F12
                    F12Button_Click(sender, New System.EventArgs)
                    Exit Sub
                ' Escape and F2 are marked handled and have no action on this form.
                Case Keys.Escape, Keys.F2
                    e.Handled = True
                    Exit Sub
            End Select
        End If
    End Sub

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        ' Enter and Escape characters are suppressed unless the active control is exactly a
        ' Button, RichTextBox or DataGridView; subclasses of these are still suppressed.
        If e.KeyChar = Convert.ToChar(Keys.Enter) OrElse e.KeyChar = Convert.ToChar(Keys.Escape) Then
            If Me.ActiveControl.[GetType]() IsNot GetType(Button) AndAlso Me.ActiveControl.[GetType]() IsNot GetType(RichTextBox) AndAlso Me.ActiveControl.[GetType]() IsNot GetType(DataGridView) Then
                e.Handled = True
            End If
        End If

        MyBase.OnKeyPress(e)
    End Sub

    Private Sub DataGridViewParcelas_KeyDown(sender As Object, e As KeyEventArgs) Handles DataGridViewParcelas.KeyDown
        If e.Modifiers = 0 Then
            If e.KeyCode = Keys.Enter Then
                If DataGridViewParcelas.IsCurrentCellInEditMode Then

                End If
            End If
        End If
    End Sub
End Class
