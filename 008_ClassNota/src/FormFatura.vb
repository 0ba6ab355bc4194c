' Lets the user split an electronic invoice's total into dated installments and hands them back to
' the caller. On load, the invoice object in _oXMLNFe supplies the emission date and the total.
' The total is shown with a breakdown, a grid of installment number, due date and value is built,
' and a previous list in _strFatura is reloaded into that grid. The form switches between two
' modes. In input mode the user types quantity, initial term and day interval, and Enter on the
' interval field computes the installments. In grid mode only due dates can be edited, through a
' masked box laid over the date cell. F12 checks the dates and fills _strFatura before closing
' with OK; F9 and the window's close button both pass through the abandon prompts, and _bClose
' records that a close is allowed.
Imports System.Windows.Forms
Imports Auxiliares.Publicas

Public Class FormFatura
    ''' <summary>
    ''' Must be set by the caller before the form is shown. DesenharTela accepts only an
    ''' Invoicy.Envio here; anything else raises an error that closes the form on load.
    ''' </summary>
    Public _oXMLNFe As Object = Nothing
    ''' <summary>
    ''' Used for both input and output. A list with more than one entry is shown in the grid on
    ''' load, F12 replaces it with the grid's installments, and abandoning the emission through F9
    ''' sets it to Nothing.
    ''' </summary>
    Public _strFatura As List(Of Nota.Fatura) = Nothing
    ''' <summary>
    ''' Emission date read from the invoice. ConfirmarParcelas counts the first due date from it,
    ''' and the initial term is derived from it when a list is reloaded.
    ''' </summary>
    Dim dtDataEmissao As Date
    ''' <summary>
    ''' Set only when the form is allowed to close. Without it, FormClosing routes the close through
    ''' F9 and cancels it unless the user agrees.
    ''' </summary>
    Dim _bClose As Boolean = False
    ''' <summary>
    ''' Invoice total after Arredondar; this is the amount divided among the installments.
    ''' </summary>
    Dim dTotalFatura As Decimal
    ''' <summary>
    ''' Masked date editor created in DesenharTela and placed over the due-date cell while that cell
    ''' is edited. The cell value is updated from it only in CellEndEdit.
    ''' </summary>
    Dim oColumnDataVenc As MaskedTextBox
    Sub New()

        MyBase.New()

        InitializeComponent()

        ' KeyPreview lets FormFatura_KeyDown and OnKeyPress see F9, F12, Enter and Escape before
        ' the focused control does.
        Me.KeyPreview = True
        Me.MinimizeBox = True
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Fatura"
        ' The designer size becomes the minimum, so resizing can only enlarge the layout that the
        ' anchors below stretch.
        Me.MinimumSize = New Size(Me.Width, Me.Height)
        Me.ShowInTaskbar = False
        Me.ControlBox = True

        ' Only direct children of the form are visited, so text boxes and combo boxes inside
        ' containers keep their own casing and style.
        Dim oControle As Control
        For Each oControle In Me.Controls
            If oControle.GetType Is GetType(TextBox) Then
                DirectCast(oControle, TextBox).CharacterCasing = CharacterCasing.Upper
            ElseIf oControle.GetType Is GetType(ComboBox) Then
                DirectCast(oControle, ComboBox).DropDownStyle = ComboBoxStyle.DropDownList
            End If
        Next oControle

        ToolTip1.SetToolTip(EditPrazoInicial, "Dias para Pagamento da 1.a Parcela")
        ToolTip1.SetToolTip(EditNroDias, "0 - Dia Fechado." & vbNewLine & "Diferente de 0 (Zero) será somado os Dias")

        RichTextBoxTotalNFe.ReadOnly = True
        RichTextBoxTotalNFe.BackColor = Color.White

        RichTextBoxTotalNFe.Anchor = AnchorStyles.Left + AnchorStyles.Right + AnchorStyles.Top

        LabelNroDias.Anchor = AnchorStyles.Right + AnchorStyles.Top
        LabelPrazoInicial.Anchor = AnchorStyles.Right + AnchorStyles.Top
        LabelQtdParcelas.Anchor = AnchorStyles.Right + AnchorStyles.Top

        EditNroDias.Anchor = AnchorStyles.Right + AnchorStyles.Top
        EditPrazoInicial.Anchor = AnchorStyles.Right + AnchorStyles.Top
        EditQtdParcelas.Anchor = AnchorStyles.Right + AnchorStyles.Top

        DataGridViewParcelas.Anchor = AnchorStyles.Top + AnchorStyles.Bottom

        lblTopLine.Anchor = AnchorStyles.Left + AnchorStyles.Right + AnchorStyles.Top
        lblLeftLine.Anchor = AnchorStyles.Bottom + AnchorStyles.Left + AnchorStyles.Top
        lblRightLine.Anchor = AnchorStyles.Bottom + AnchorStyles.Right + AnchorStyles.Top
        lblMiddleLineTop.Anchor = AnchorStyles.Left + AnchorStyles.Right + AnchorStyles.Top
        lblMiddleLineBottom.Anchor = AnchorStyles.Left + AnchorStyles.Right + AnchorStyles.Bottom
        lblBottomLine.Anchor = AnchorStyles.Left + AnchorStyles.Right + AnchorStyles.Bottom

        F9Button.Anchor = AnchorStyles.Bottom
        F12Button.Anchor = AnchorStyles.Bottom

    End Sub
    ''' <summary>
    ''' A minimize command from the system menu or title bar is replaced by objAUX.MostrarDesktop
    ''' and is not passed to the base handler, so that message does not minimize the form itself.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Listen for operating system messages
        Select Case m.Msg
            Case &H112
                ' WM_SYSCOMMAND
                ' Intercept System Command
                If m.WParam.ToInt32 = 61472 Then
                    ' SC_MINIMIZE
                    ' Intercept Minimize
                    ' Do my procedure
                    objAUX.MostrarDesktop()
                    Exit Sub
                End If
        End Select
        ' Pass message to default handler
        MyBase.WndProc(m)
    End Sub
    ''' <summary>
    ''' Adds the class-style flag &amp;H200 to the window parameters built by the base form.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            cp.ClassStyle = cp.ClassStyle Or &H200
            Return cp
        End Get
    End Property
    ''' <summary>
    ''' Acts as the cancel key, with two meanings chosen by whether EditQtdParcelas is enabled. In
    ''' grid mode it offers to drop the computed installments and return to input mode. In input
    ''' mode it offers to abandon the invoice, which clears _strFatura and closes. FormClosing also
    ''' calls it, passing Nothing as e.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click

        Try

            ' Both buttons are disabled while a prompt is open, so a repeated F9 key or click
            ' arriving in the meantime returns here and does nothing.
            If Not F9Button.Enabled Then Exit Sub

            Dim xControl As Control = Me.ActiveControl

            Me.F9Button.Enabled = False
            Me.F12Button.Enabled = False

            ' Moving focus off the masked date box ends the cell edit first, so CellEndEdit copies
            ' the typed date into the grid before the prompt appears.
            If Me.DataGridViewParcelas.IsCurrentCellInEditMode AndAlso Me.oColumnDataVenc.Focused Then
                Me.F9Button.Select()
            End If

            If Not EditQtdParcelas.Enabled Then
                If MessageBox.Show(Me, "Abandonar Parcelas Calculadas ?",
                                   "Atenção", MessageBoxButtons.YesNo,
                                   MessageBoxIcon.Question,
                                   MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    IniciarParcelas(False)
                    xControl = EditQtdParcelas
                End If
            Else
                If MessageBox.Show(Me, "Abandonar Emissão da Nota Fiscal ?",
                                   "Atenção", MessageBoxButtons.YesNo,
                                   MessageBoxIcon.Question,
                                   MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    Me._strFatura = Nothing
                    _bClose = True
                    Me.Close()
                End If
            End If

            ' When the form is closing, the buttons stay disabled and focus is left alone.
            ' Otherwise focus returns to the control that was active before the click, or to
            ' EditQtdParcelas after installments were dropped.
            If Not Me._bClose Then

                Me.F9Button.Enabled = True
                Me.F12Button.Enabled = True

                Me.ActiveControl = xControl

                xControl.Focus()
                xControl.Select()

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = True
        End Try

    End Sub
    ''' <summary>
    ''' Commits the grid. Each row's date must pass objDATA.ValidaData and must not be earlier than
    ''' the previous row's date; otherwise the exception message is shown, the buttons are
    ''' re-enabled and the form stays open. For example, rows dated 10/05 and then 05/05 of the same
    ''' year fail on the second row. Valid rows become Nota.Fatura entries numbered from 1 in grid
    ''' order.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click

        Try

            If Not F12Button.Enabled Then Exit Sub

            'Confirmar a Nota selecionada

            If Me.DataGridViewParcelas.IsCurrentCellInEditMode AndAlso Me.oColumnDataVenc.Focused Then
                Me.F12Button.Select()
            End If

            Me.F9Button.Enabled = False
            Me.F12Button.Enabled = False

            Dim dLocal As Windows.Forms.DialogResult = Windows.Forms.DialogResult.Yes

            ' Confirmation is asked only when the grid has a filled first row. With no rows,
            ' dLocal stays Yes and an empty _strFatura is returned with OK.
            If Me.DataGridViewParcelas.Rows.Count > 0 AndAlso Not String.IsNullOrEmpty(Me.DataGridViewParcelas.Rows(0).Cells("nro_parcela").Value) Then
                dLocal = MessageBox.Show(Me, "Confirma Parcelas ?",
                                        "Atenção", MessageBoxButtons.YesNo,
                                        MessageBoxIcon.Question,
                                        MessageBoxDefaultButton.Button2)
            End If

            If dLocal = Windows.Forms.DialogResult.Yes Then

                Me._strFatura = New List(Of Nota.Fatura)
                Dim sDtaVenc As String
                Dim sDtaVencAnt As String
                Dim i As Integer

                For i = 0 To Me.DataGridViewParcelas.Rows.Count - 1

                    sDtaVenc = Me.DataGridViewParcelas.Rows(i).Cells("dta_parcela").Value.ToString
                    If objDATA.ValidaData(sDtaVenc) Then
                        If i > 0 Then
                            sDtaVencAnt = Me.DataGridViewParcelas.Rows(i - 1).Cells("dta_parcela").Value.ToString
                            If objDATA.CToD(sDtaVenc) < objDATA.CToD(sDtaVencAnt) Then
                                Throw New Exception("Data da Parcela menor que a Data da Fatura Anterior !" & vbNewLine &
                                                    "Parcela: " & Me.DataGridViewParcelas.Rows(i).Cells("nro_parcela").Value.ToString & vbNewLine &
                                                    "Data: " & Me.DataGridViewParcelas.Rows(i).Cells("dta_parcela").Value.ToString & vbNewLine &
                                                    "Data Anterior: " & sDtaVencAnt)
                            End If
                        End If
                        ' The value is parsed from the formatted cell text with CDec. The date is
                        ' stored through objDATA.CToS, the form that DesenharTela later reads back
                        ' with SToC and SToD.
                        Me._strFatura.Add(New Nota.Fatura With {.dValor = CDec(Me.DataGridViewParcelas.Rows(i).Cells("vlr_parcela").Value), .iParcela = i + 1, .sDtaVenc = objDATA.CToS(sDtaVenc)})
                    Else
                        Throw New Exception("Data Inválida !" & vbNewLine &
                                            "Parcela: " & Me.DataGridViewParcelas.Rows(i).Cells("nro_parcela").Value.ToString & vbNewLine &
                                            "Data: " & Me.DataGridViewParcelas.Rows(i).Cells("dta_parcela").Value.ToString)
                    End If

                Next

                ' _bClose must be set before DialogResult, because assigning DialogResult closes a
                ' form shown as a dialog, and FormClosing would otherwise route the close through
                ' F9.
                _bClose = True

                Me.DialogResult = Windows.Forms.DialogResult.OK

            Else

                EditQtdParcelas.Select()
                EditQtdParcelas.SelectAll()

            End If

            If Not Me._bClose Then

                Me.F9Button.Enabled = True
                Me.F12Button.Enabled = True

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = True
        End Try

    End Sub
    Private Sub EditNroDias_Leave(sender As Object, e As EventArgs) Handles EditNroDias.Leave

    End Sub
    ''' <summary>
    ''' Column index 1 is dta_parcela, as added in DesenharTela, and its editing is done in
    ''' oColumnDataVenc. The box is a child of the grid, so it is sized and placed directly from the
    ''' cell's display rectangle. It starts with today's date, which the cell's own value replaces
    ''' when the cell has one.
    ''' </summary>
    Private Sub DataGridViewParcelas_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGridViewParcelas.CellBeginEdit

        If (e.ColumnIndex = 1) Then
            Me.oColumnDataVenc.Mask = "00/00/0000"
            Dim rect As Rectangle = Me.DataGridViewParcelas.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True)
            Me.oColumnDataVenc.Location = rect.Location
            Me.oColumnDataVenc.Size = rect.Size
            Me.oColumnDataVenc.Text = Date.Now.ToString("dd/MM/yyyy")
            If Not (Me.DataGridViewParcelas(e.ColumnIndex, e.RowIndex).Value Is Nothing) Then
                Me.oColumnDataVenc.Text = Me.DataGridViewParcelas(e.ColumnIndex, e.RowIndex).Value.ToString()
            End If
            Me.oColumnDataVenc.Visible = True
        End If

    End Sub
    ''' <summary>
    ''' Writes the masked text back into the current cell without checking it; dates are validated
    ''' only in F12. When the edited row is the last one and its index is 3 or more (four or more
    ''' rows), the current cell moves up one row. With three rows or fewer it stays where it is.
    ''' </summary>
    Private Sub DataGridViewParcelas_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewParcelas.CellEndEdit
        If (Me.oColumnDataVenc.Visible) Then
            Me.DataGridViewParcelas.CurrentCell.Value = Me.oColumnDataVenc.Text
            Me.oColumnDataVenc.DeselectAll()
            Me.oColumnDataVenc.Visible = False
            If e.RowIndex = Me.DataGridViewParcelas.Rows.Count - 1 AndAlso e.RowIndex - 1 > 1 Then
                Me.DataGridViewParcelas.CurrentCell = Me.DataGridViewParcelas.Rows(e.RowIndex - 1).Cells(e.ColumnIndex)
            End If
            Me.DataGridViewParcelas.Select()
        End If
    End Sub
    ''' <summary>
    ''' Keeps the overlay aligned with the cell being edited while the grid scrolls.
    ''' </summary>
    Private Sub DataGridViewParcelas_Scroll(sender As Object, e As ScrollEventArgs) Handles DataGridViewParcelas.Scroll
        If Me.oColumnDataVenc.Visible Then
            Dim rect As Rectangle = Me.DataGridViewParcelas.GetCellDisplayRectangle(Me.DataGridViewParcelas.CurrentCell.ColumnIndex, Me.DataGridViewParcelas.CurrentCell.RowIndex, True)
            Me.oColumnDataVenc.Location = rect.Location
        End If
    End Sub
    ''' <summary>
    ''' Any close not approved through _bClose, such as the title bar button, runs the F9 prompts,
    ''' and the close is cancelled unless they set _bClose. In grid mode F9 only offers to drop the
    ''' installments, so a close attempted in that mode is always cancelled.
    ''' </summary>
    Private Sub FormFatura_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not Me._bClose Then
            F9Button_Click(sender, Nothing)
            If Not Me._bClose Then e.Cancel = True
        End If
    End Sub
    ''' <summary>
    ''' DesenharTela raises an error when the invoice is missing or of another type. In that case
    ''' the message is shown, and _bClose is set before Close so that FormClosing does not intercept
    ''' it.
    ''' </summary>
    Private Sub FormFatura_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try

            dTotalFatura = 0
            DesenharTela()
            SendKeys.Send("%")
            SendKeys.Send("%")

        Catch ex As Exception
            MessageBox.Show("FormFatura" & vbCr & ex.Message)
            Me._bClose = True
            Me.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Handles Enter and Tab during date editing before the grid does. While the grid's own text
    ''' editing control is active in edit mode, the key is consumed and focus goes to the masked
    ''' overlay, so typing happens in the masked box. While a MaskedTextBox is active in edit mode,
    ''' EndEdit commits the cell (CellEndEdit copies the text) and the key then continues through
    ''' base handling. Other keys in a MaskedTextBox return False and reach the box normally.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean

        If (Me.ActiveControl.GetType Is GetType(DataGridViewTextBoxEditingControl)) AndAlso (keyData = Keys.Enter Or keyData = Keys.Tab) Then
            If Not Me.DataGridViewParcelas.IsCurrentCellInEditMode Then
                Return MyBase.ProcessCmdKey(msg, keyData)
            End If

            If keyData = Keys.Enter Or keyData = Keys.Tab Then
                Try
                    Me.oColumnDataVenc.Select()
                    Me.oColumnDataVenc.SelectAll()
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
                Return True
            End If

        ElseIf (Me.ActiveControl.GetType Is GetType(MaskedTextBox)) Then

            If Me.DataGridViewParcelas.IsCurrentCellInEditMode AndAlso (keyData = Keys.Enter Or keyData = Keys.Tab) Then

                Dim iRow As Int16
                Dim iCol As Int16

                iRow = Me.DataGridViewParcelas.CurrentCell.RowIndex
                iCol = Me.DataGridViewParcelas.CurrentCell.ColumnIndex

                Try
                    Me.DataGridViewParcelas.EndEdit()
                    ' Applies the same last-row rule as CellEndEdit: on the last row of the date
                    ' column with a row index of 3 or more, focus also moves on to the next
                    ' control.
                    If iRow = Me.DataGridViewParcelas.Rows.Count - 1 AndAlso iCol = 1 AndAlso iRow - 1 > 1 Then
                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try

                Return MyBase.ProcessCmdKey(msg, keyData)
            Else

                Return False

            End If
        End If

        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
    ''' <summary>
    ''' Builds the installments from the three input fields. The total is divided by the quantity
    ''' through Arredondar, and whatever is left over is added to the first installment only. For
    ''' example, if 100.00 over 3 gives 33.33, dCentavos is 100.00 - 99.99 = 0.01 and the values are
    ''' 33.34, 33.33 and 33.33. On success the form switches to grid mode; any error clears the grid
    ''' and is shown.
    ''' </summary>
    Private Sub ConfirmarParcelas()

        ' Nothing happens for a quantity of zero or below. Existing rows are replaced only after
        ' the user agrees to abandon them.
        If objAUX.IXROVELStrToInt(EditQtdParcelas.Text) > 0 Then

            Dim dLocal As DialogResult = Windows.Forms.DialogResult.Yes

            If Me.DataGridViewParcelas.Rows.Count > 0 Then
                dLocal = MessageBox.Show(Me, "Abandonar Parcelas Calculadas ?",
                                             "Atenção", MessageBoxButtons.YesNo,
                                             MessageBoxIcon.Question,
                                             MessageBoxDefaultButton.Button2)
            End If

            If dLocal = Windows.Forms.DialogResult.Yes Then

                Try

                    Dim iQtdParcela As Integer

                    iQtdParcela = CInt(objAUX.Trunca(CDec(objAUX.IXROVELStrToInt(EditQtdParcelas.Text)), 2))

                    Dim dValParcela, dCentavos As Decimal

                    dValParcela = Arredondar(dTotalFatura / iQtdParcela)
                    dCentavos = dTotalFatura - (dValParcela * iQtdParcela)

                    Dim dtDataVenc As Date

                    objDATA.CToS(drEmpresa("dta_faturamento").ToString)

                    Me.DataGridViewParcelas.Rows.Clear()
                    Dim i As Integer

                    For i = 1 To iQtdParcela
                        DataGridViewParcelas.Rows.Add()
                    Next

                    Dim iDias As Integer = objAUX.IXROVELStrToInt(EditNroDias.Text)
                    Dim iDia As Integer

                    ' The first due date is the emission date plus the initial term in days. Its
                    ' day of month becomes the target day for monthly steps.
                    dtDataVenc = dtDataEmissao.AddDays(objAUX.IXROVELStrToInt(EditPrazoInicial.Text))
                    iDia = dtDataVenc.Day

                    For i = 1 To iQtdParcela
                        Me.DataGridViewParcelas.Rows(i - 1).Cells("nro_parcela").Value = i.ToString
                        Me.DataGridViewParcelas.Rows(i - 1).Cells("dta_parcela").Value = objDATA.DToC(dtDataVenc)
                        Me.DataGridViewParcelas.Rows(i - 1).Cells("vlr_parcela").Value = objAUX.FormatDec(CStr(dValParcela + dCentavos), 2, True)
                        ' Cleared after the first row, so only that row receives the remainder.
                        dCentavos = 0
                        ' A positive interval adds that many days per installment; otherwise dates
                        ' step by calendar month. AddMonths falls back to the last day of a
                        ' shorter month, and for target days 29 to 31 the following step restores
                        ' the target day. For example, starting on 31/01 with target 31 in a
                        ' non-leap year gives 31/01, 28/02, 31/03, 30/04 and 31/05.
                        If iDias > 0 Then
                            dtDataVenc = dtDataVenc.AddDays(iDias)
                        ElseIf iDia > 28 Then
                            If dtDataVenc.Day <> iDia Then
                                dtDataVenc = dtDataVenc.AddMonths(1)
                                dtDataVenc = New Date(dtDataVenc.Year, dtDataVenc.Month, iDia)
                            Else
                                dtDataVenc = dtDataVenc.AddMonths(1)
                            End If
                        Else
                            dtDataVenc = dtDataVenc.AddMonths(1)
                        End If
                    Next

                    ' Disables the input fields and enables the grid, keeping the computed rows.
                    IniciarParcelas(True)

                Catch er As Exception
                    Me.DataGridViewParcelas.Rows.Clear()
                    MessageBox.Show(Me, er.Message, "Erro ConfirmarParcelas", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

            End If

        End If

    End Sub
    Private Sub ControlesForm()

    End Sub
    ''' <summary>
    ''' Fills the summary and prepares the grid from _oXMLNFe. It raises an error when _oXMLNFe is
    ''' Nothing or not an Invoicy.Envio, which FormFatura_Load turns into a close. It ends in grid
    ''' mode if rows were reloaded and in input mode otherwise.
    ''' </summary>
    Private Sub DesenharTela()

        If Not Me._oXMLNFe Is Nothing Then

            If Me._oXMLNFe.GetType Is GetType(Invoicy.Envio) Then

                Dim oENVIOTOTAL As Invoicy.EnvioTotal
                Dim sTexto As String

                oENVIOTOTAL = DirectCast(Me._oXMLNFe, Invoicy.Envio).total
                sTexto = ""

                dtDataEmissao = DirectCast(Me._oXMLNFe, Invoicy.Envio).ide.dhEmi

                dTotalFatura = Arredondar(oENVIOTOTAL.ICMStot.vNF)
                Me.Text &= " - " & objDATA.DToC(dtDataEmissao)

                RichTextBoxTotalNFe.Clear()
                RichTextBoxTotalNFe.SelectionFont = New Font("Arial", 10, FontStyle.Bold Or FontStyle.Italic)
                RichTextBoxTotalNFe.SelectionColor = Color.Blue
                RichTextBoxTotalNFe.AppendText("Total NF: " & ArredondarComFormatDec(dTotalFatura) & vbNewLine)

                ' Each line pads the label with underscores to 20 characters and the value to 12,
                ' so the monospaced font set below lines up the columns. Products are always
                ' listed; the other items appear only when greater than zero, marked with + or -
                ' for how they enter the total.
                sTexto &= "   Produtos".PadRight(20, "_"c) & ": " & ArredondarComFormatDec(oENVIOTOTAL.ICMStot.vProd_ttlnfe).PadLeft(12) & "+" & vbNewLine
                sTexto &= If(oENVIOTOTAL.ICMStot.vDesc_ttlnfe > 0, "   Descontos".PadRight(20, "_"c) & ": " & ArredondarComFormatDec(oENVIOTOTAL.ICMStot.vDesc_ttlnfe).PadLeft(12) & "-" & vbNewLine, "")
                sTexto &= If(oENVIOTOTAL.ICMStot.vICMSDeson_ttlnfe > 0, "   ICMS Deson".PadRight(20, "_"c) & ": " & ArredondarComFormatDec(oENVIOTOTAL.ICMStot.vICMSDeson_ttlnfe).PadLeft(12) & "-" & vbNewLine, "")
                sTexto &= If(oENVIOTOTAL.ICMStot.vIPI_ttlnfe > 0, "   IPI".PadRight(20, "_"c) & ": " & ArredondarComFormatDec(oENVIOTOTAL.ICMStot.vIPI_ttlnfe).PadLeft(12) & "+" & vbNewLine, "")
                sTexto &= If(oENVIOTOTAL.ICMStot.vIPIDevol_ttlnfe > 0, "   IPI Devolução".PadRight(20, "_"c) & ": " & ArredondarComFormatDec(oENVIOTOTAL.ICMStot.vIPIDevol_ttlnfe).PadLeft(12) & "+" & vbNewLine, "")
                sTexto &= If(oENVIOTOTAL.ICMStot.vFrete_ttlnfe > 0, "   Frete".PadRight(20, "_"c) & ": " & ArredondarComFormatDec(oENVIOTOTAL.ICMStot.vFrete_ttlnfe).PadLeft(12) & "+" & vbNewLine, "")
                sTexto &= If(oENVIOTOTAL.ICMStot.vOutro > 0, "   Outras Despesas".PadRight(20, "_"c) & ": " & ArredondarComFormatDec(oENVIOTOTAL.ICMStot.vOutro).PadLeft(12) & "+" & vbNewLine, "")
                sTexto &= If(oENVIOTOTAL.ICMStot.vST_ttlnfe > 0, "   ST".PadRight(20, "_"c) & ": " & ArredondarComFormatDec(oENVIOTOTAL.ICMStot.vST_ttlnfe).PadLeft(12) & "+" & vbNewLine, "")
                sTexto &= If(oENVIOTOTAL.ICMStot.vFCPST_ttlnfe > 0, "   FCP ST".PadRight(20, "_"c) & ": " & ArredondarComFormatDec(oENVIOTOTAL.ICMStot.vFCPST_ttlnfe).PadLeft(12) & "+" & vbNewLine, "")
                sTexto &= If(oENVIOTOTAL.ICMStot.vSeg_ttlnfe > 0, "   Seguro".PadRight(20, "_"c) & ": " & ArredondarComFormatDec(oENVIOTOTAL.ICMStot.vSeg_ttlnfe).PadLeft(12) & "+" & vbNewLine, "")
                sTexto &= If(oENVIOTOTAL.ICMStot.vII_ttlnfe > 0, "   II".PadRight(20, "_"c) & ": " & ArredondarComFormatDec(oENVIOTOTAL.ICMStot.vII_ttlnfe).PadLeft(12) & "+" & vbNewLine, "")

                RichTextBoxTotalNFe.SelectionFont = New Font("Courier New", 8.25!, FontStyle.Regular)
                RichTextBoxTotalNFe.SelectionColor = Color.Black
                RichTextBoxTotalNFe.AppendText(sTexto)

                ' The order of the columns added below puts dta_parcela at index 1, which
                ' CellBeginEdit and ProcessCmdKey test for.
                DataGridViewParcelas.Columns.Clear()
                DataGridViewParcelas.Rows.Clear()

                DataGridViewParcelas.EnableHeadersVisualStyles = False
                DataGridViewParcelas.RowHeadersVisible = False
                DataGridViewParcelas.AllowUserToAddRows = False
                DataGridViewParcelas.AllowUserToDeleteRows = False
                DataGridViewParcelas.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
                DataGridViewParcelas.EditMode = DataGridViewEditMode.EditOnEnter
                DataGridViewParcelas.ScrollBars = ScrollBars.None

                ' The date overlay is added to the grid's controls, so cell rectangles from
                ' GetCellDisplayRectangle serve directly as its location.
                Me.oColumnDataVenc = New MaskedTextBox()
                Me.oColumnDataVenc.Visible = False
                Me.oColumnDataVenc.TextAlign = HorizontalAlignment.Center
                Me.oColumnDataVenc.Name = "MaskedTextBoxDataVenc"

                DataGridViewParcelas.Columns.Add("nro_parcela", "Parcela")
                DataGridViewParcelas.Columns.Add("dta_parcela", "Data Venc")
                DataGridViewParcelas.Columns.Add("vlr_parcela", "Valor")

                DataGridViewParcelas.Controls.Add(Me.oColumnDataVenc)

                DataGridViewParcelas.Columns("nro_parcela").Width = 50
                ' Only the due date is editable. Numbers and values come from ConfirmarParcelas or
                ' from the reloaded list.
                DataGridViewParcelas.Columns("nro_parcela").ReadOnly = True
                DataGridViewParcelas.Columns("nro_parcela").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                DataGridViewParcelas.Columns("nro_parcela").SortMode = DataGridViewColumnSortMode.NotSortable

                DataGridViewParcelas.Columns("dta_parcela").Width = 100
                DataGridViewParcelas.Columns("dta_parcela").ReadOnly = False
                DataGridViewParcelas.Columns("dta_parcela").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                DataGridViewParcelas.Columns("dta_parcela").SortMode = DataGridViewColumnSortMode.NotSortable

                DataGridViewParcelas.Columns("vlr_parcela").Width = 100
                DataGridViewParcelas.Columns("vlr_parcela").ReadOnly = True
                DataGridViewParcelas.Columns("vlr_parcela").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DataGridViewParcelas.Columns("vlr_parcela").SortMode = DataGridViewColumnSortMode.NotSortable

                DataGridViewParcelas.Columns("nro_parcela").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                DataGridViewParcelas.Columns("dta_parcela").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                DataGridViewParcelas.Columns("vlr_parcela").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight

                ' A previous list is reloaded only when it has more than one installment. A
                ' single-entry list leaves the grid empty and the form in input mode.
                If Not Me._strFatura Is Nothing Then

                    If Me._strFatura.Count > 1 Then

                        For Each oFat As Nota.Fatura In Me._strFatura
                            DataGridViewParcelas.Rows.Add()
                        Next

                        For i As Integer = 0 To DataGridViewParcelas.Rows.Count - 1
                            DataGridViewParcelas.Rows(i).Cells("nro_parcela").Value = Me._strFatura(i).iParcela.ToString
                            DataGridViewParcelas.Rows(i).Cells("dta_parcela").Value = objDATA.SToC(Me._strFatura(i).sDtaVenc)
                            DataGridViewParcelas.Rows(i).Cells("vlr_parcela").Value = objAUX.FormatDec(Me._strFatura(i).dValor.ToString, 2, True)
                        Next

                        EditQtdParcelas.Text = DataGridViewParcelas.Rows.Count.ToString
                        ' The initial term is recovered as the number of days between the first
                        ' due date and the emission date.
                        EditPrazoInicial.Text = CInt((objDATA.SToD(Me._strFatura(0).sDtaVenc) - dtDataEmissao).TotalDays).ToString

                        ' When characters 6 to 7 of the first two stored dates differ, the day gap
                        ' between those two dates is placed in EditNroDias; otherwise the field
                        ' keeps its current text.
                        If Me._strFatura.Count > 1 AndAlso Me._strFatura(0).sDtaVenc.Substring(6, 2) <> Me._strFatura(1).sDtaVenc.Substring(6, 2) Then
                            EditNroDias.Text = CInt((objDATA.SToD(Me._strFatura(1).sDtaVenc) - objDATA.SToD(Me._strFatura(0).sDtaVenc)).TotalDays).ToString
                        End If

                    End If

                End If

            Else

                Throw New Exception("NFe não Desenvolvida !")

            End If

            ' Enters grid mode when rows exist and input mode otherwise.
            Me.IniciarParcelas(Me.DataGridViewParcelas.Rows.Count > 0)

        Else

            Throw New Exception("Dados da NFe não Infomados !")

        End If

    End Sub
    ''' <summary>
    ''' Switches between the two modes. True enables the grid and disables every other direct child
    ''' except buttons, rich text boxes and labels. False does the opposite, clears the rows and
    ''' focuses EditQtdParcelas. F9 reads the enabled state of EditQtdParcelas to tell which mode is
    ''' active.
    ''' </summary>
    Private Sub IniciarParcelas(bIniciar As Boolean)

        Dim oControle As Control

        For Each oControle In Me.Controls
            If oControle.GetType Is GetType(DataGridView) Then
                DirectCast(oControle, DataGridView).Enabled = bIniciar
            ElseIf oControle.GetType Is GetType(Button) OrElse
                    oControle.GetType Is GetType(RichTextBox) OrElse
                    oControle.GetType Is GetType(Label) Then
                ' N/A 
            Else
                oControle.Enabled = Not bIniciar
            End If
        Next oControle

        If Not bIniciar Then
            DataGridViewParcelas.Rows.Clear()
            EditQtdParcelas.SelectAll()
            EditQtdParcelas.Select()
        Else
            DataGridViewParcelas.Select()
        End If

    End Sub
    ''' <summary>
    ''' Runs before the focused control because KeyPreview is on, and acts only on keys pressed
    ''' without modifiers. Enter in EditNroDias computes the installments when a quantity is set and
    ''' otherwise moves to F12; in the other input controls Enter advances like Tab. Escape and F2
    ''' are swallowed. F9 and F12 call the button handlers, which ignore the key while their button
    ''' is disabled.
    ''' </summary>
    Private Sub FormFatura_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        If e.Modifiers = 0 Then

            Select Case e.KeyCode

                Case Keys.Tab, Keys.Up
                    'N/A
                    Exit Sub

                Case Keys.Enter

                    'N/A
                    If Not sender.GetType Is Me.GetType Then Exit Sub

                    If Not DirectCast(sender, Form).ActiveControl.GetType Is GetType(Button) AndAlso
                       Not DirectCast(sender, Form).ActiveControl.GetType Is GetType(RichTextBox) AndAlso
                       Not DirectCast(sender, Form).ActiveControl.GetType Is GetType(DataGridView) Then

                        If DirectCast(sender, Form).ActiveControl Is EditNroDias Then

                            If objAUX.IXROVELStrToInt(EditQtdParcelas.Text) > 0 Then
                                ConfirmarParcelas()
                            Else
                                F12Button.Select()
                            End If

                        ElseIf DirectCast(sender, Form).ActiveControl Is EditQtdParcelas AndAlso Not DirectCast(sender, Form).ActiveControl.Focused Then
                            EditQtdParcelas.Focus()
                            EditQtdParcelas.Select()
                            e.Handled = True
                        Else
                            e.Handled = True
                            ProcessTabKey(True)
                        End If

                    ElseIf DirectCast(sender, Form).ActiveControl.GetType Is GetType(RichTextBox) AndAlso
                       DirectCast(DirectCast(sender, Form).ActiveControl, RichTextBox).Name = RichTextBoxTotalNFe.Name AndAlso
                       DirectCast(DirectCast(sender, Form).ActiveControl, RichTextBox).Text.Trim = String.Empty Then

                        e.Handled = True

                    End If

                Case Keys.Escape
                    e.Handled = True

                Case Keys.F2
                    e.Handled = True

                Case Keys.F9

                    F9Button_Click(sender, New EventArgs)

                Case Keys.F12

                    F12Button_Click(sender, New EventArgs)

            End Select
        End If

    End Sub
    ''' <summary>
    ''' Marks Enter and Escape characters as handled in input controls and in an empty summary box,
    ''' so the focused control does not process them again after KeyDown.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)

        If e.KeyChar = Convert.ToChar(Keys.Enter) OrElse
           e.KeyChar = Convert.ToChar(Keys.Escape) Then

            If Me.ActiveControl.GetType IsNot GetType(Button) AndAlso
               Me.ActiveControl.GetType IsNot GetType(RichTextBox) AndAlso
               Me.ActiveControl.GetType IsNot GetType(DataGridView) Then
                e.Handled = True
            ElseIf Me.ActiveControl.GetType Is GetType(RichTextBox) AndAlso
                   DirectCast(Me.ActiveControl, RichTextBox).Name = RichTextBoxTotalNFe.Name AndAlso
                   DirectCast(Me.ActiveControl, RichTextBox).Text.Trim = String.Empty Then
                e.Handled = True
            End If

        End If

        MyBase.OnKeyPress(e)

    End Sub
    ''' <summary>
    ''' Enter during cell editing is suppressed so the grid does not commit the cell and jump to the
    ''' next row on its own; ProcessCmdKey does the commit through EndEdit.
    ''' </summary>
    Private Sub DataGridViewParcelas_KeyDown(sender As Object, e As KeyEventArgs) Handles DataGridViewParcelas.KeyDown
        If e.Modifiers = 0 AndAlso e.KeyCode = Keys.Enter AndAlso Me.DataGridViewParcelas.IsCurrentCellInEditMode Then
            e.Handled = False
            e.SuppressKeyPress = True
        End If
    End Sub
End Class
