' Shows a list of payment methods in a grid and lets the user pick one, and each row offers its
' installments in a drop-down. The caller fills _oFORMAPAGTO before the form loads, and the Load
' handler calls DesenharTela, which builds the columns and adds one row per list item in list
' order. F12 or Enter copies the item at the current row into _FORMAPAGTO and closes with
' DialogResult OK, while F9 closes without choosing. The constructor sets only window options and
' the control anchors used when resizing.
Imports Auxiliares

Public Class FormMValidarFormasPagto

    ''' <summary>
    ''' Input list, which must be set before Load. Its item order defines the grid row order that
    ''' F12 relies on, and DesenharTela rewrites its installments' VENCIMENTO strings for display.
    ''' </summary>
    Public _oFORMAPAGTO As List(Of M_VALIDAR_FORMASPAGTO_RET.tFORMAPAGTO)
    ''' <summary>
    ''' Result, assigned only when F12 or Enter confirms a row; otherwise it keeps whatever it held.
    ''' </summary>
    Public _FORMAPAGTO As M_VALIDAR_FORMASPAGTO_RET.tFORMAPAGTO

    Sub New()
        Dim strClassName As String = ""


        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        KeyPreview = True               'Enviar as teclas de função apenas para a tela
        MinimizeBox = False             'Não mostrar o botão Minimizar
        ShowIcon = False                'Não mostrar o Ícone
        StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Formas de Pagamentos"
        ' The designer size becomes the minimum, so the form can only grow, and the anchors below
        ' decide how the controls stretch.
        MinimumSize = New Size(Me.Width, Me.Height)

        ' Only top-level controls are visited. Labels are matched by exact type, and the other
        ' kinds by a case-insensitive search of the full type name.
        For Each ctl As Control In Me.Controls
            strClassName = ctl.GetType.ToString
            If ctl.GetType Is GetType(Label) Then
                ' The label reading "pbm" stays pinned to the top. Other labels are anchored only
                ' Left, so they keep their relative vertical position as the form grows.
                If CType(ctl, Label).Text.ToLower = "pbm" Then
                    CType(ctl, Label).Anchor = AnchorStyles.Top Or AnchorStyles.Left
                Else
                    CType(ctl, Label).Anchor = AnchorStyles.Left
                End If
            ElseIf strClassName.IndexOf("textbox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                CType(ctl, TextBox).Anchor = AnchorStyles.Right Or AnchorStyles.Left
            ElseIf strClassName.IndexOf("button", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                CType(ctl, Button).Anchor = AnchorStyles.Left Or AnchorStyles.Top
            ElseIf strClassName.IndexOf("combobox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                If CType(ctl, ComboBox).Name.ToLower <> "pbmcombobox" Then
                    CType(ctl, ComboBox).Anchor = AnchorStyles.Right Or AnchorStyles.Left
                Else
                    CType(ctl, ComboBox).Anchor = AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Left
                End If
            End If
        Next

        'Anchor = dgvFormaPagto
        dgvFormaPagto.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right Or AnchorStyles.Left

        'Anchor = lblTopLine
        lblTopLine.Anchor = AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Left

        'Anchor = lblLeftLine
        lblLeftLine.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left

        'Anchor = lblRightLine
        lblRightLine.Anchor = AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Bottom

        'Anchor = lblMiddleLine
        lblMiddleLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

        'Anchor = lblBottomLine
        lblBottomLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

        'Anchor = F9Button
        F9Button.Anchor = AnchorStyles.Bottom

        'Anchor = F12Button
        F12Button.Anchor = AnchorStyles.Bottom

    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            ' This check matters because the KeyDown handler calls this method directly, bypassing
            ' the button's own disabled state, so repeated F9 presses after the first are ignored.
            If F9Button.Enabled Then
                F9Button.Enabled = False
                F12Button.Enabled = False
                Me.Close()
            End If

        Catch ex As Exception
            ' The buttons are re-enabled only on failure, because on success the form is closing.
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
            F12Button.Enabled = True
        End Try


    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try

            ' Same guard as F9, since F12 and Enter both arrive here from KeyDown.
            If F12Button.Enabled Then
                F9Button.Enabled = False
                F12Button.Enabled = False

                ' With no current cell, for example when the list is empty, nothing is chosen and
                ' the form stays open; the Finally block re-enables the buttons.
                If dgvFormaPagto.CurrentCell IsNot Nothing AndAlso dgvFormaPagto.CurrentCell.RowIndex <> -1 Then
                    ' The row index is used directly as the list index, which holds because
                    ' DesenharTela adds rows in list order: row 2 maps to item 2.
                    _FORMAPAGTO = CType(_oFORMAPAGTO.Item(dgvFormaPagto.CurrentCell.RowIndex), M_VALIDAR_FORMASPAGTO_RET.tFORMAPAGTO)
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()

                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on every path, including after Close.
            F9Button.Enabled = True
            F12Button.Enabled = True
        End Try
    End Sub

    Private Sub DesenharTela()

        Dim cmbParcelas As New DataGridViewComboBoxColumn
        dgvFormaPagto.Columns.Clear()
        dgvFormaPagto.Rows.Clear()
        dgvFormaPagto.RowHeadersVisible = False
        ' With no new-row placeholder, Rows.Count is 0 after the clear and each grid row maps to
        ' exactly one list item.
        dgvFormaPagto.AllowUserToAddRows = False

        'Seta o tamanho das Colunas

        dgvFormaPagto.DefaultCellStyle.WrapMode = DataGridViewTriState.True
        dgvFormaPagto.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgvFormaPagto.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        dgvFormaPagto.RowsDefaultCellStyle.BackColor = Color.Bisque
        dgvFormaPagto.AlternatingRowsDefaultCellStyle.BackColor = Color.Beige

        cmbParcelas.HeaderText = "Parcelas"
        cmbParcelas.Name = "cmbParcelas"
        cmbParcelas.CellTemplate = New DataGridViewComboBoxCell

        dgvFormaPagto.Columns.Add("DESCRICAO", "Descrição")
        dgvFormaPagto.Columns.Add("NRO_PARCELAS", "N.o Parcelas")
        dgvFormaPagto.Columns.Add(cmbParcelas)

        With dgvFormaPagto.Columns("DESCRICAO")
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .ReadOnly = True
            .Width = 125
        End With

        With dgvFormaPagto.Columns("NRO_PARCELAS")
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .ReadOnly = True
            .Width = 55
        End With

        With dgvFormaPagto.Columns("cmbParcelas")
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            ' The monospace font, together with PadLeft(7) below, lines up the percentages in the
            ' drop-down.
            .DefaultCellStyle.Font = New Font("Courier New", 8)
            .ReadOnly = False
            .Width = 170
        End With

        dgvFormaPagto.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        dgvFormaPagto.DefaultCellStyle.WrapMode = DataGridViewTriState.True

        If _oFORMAPAGTO IsNot Nothing Then

            If _oFORMAPAGTO.Count > 0 Then

                Dim x As Integer
                Dim strPercentual As String = ""


                ' x is the row count left after the clear, which is 0 here, so both loops run once
                ' per item: 3 payment methods give rows 0 to 2.
                x = dgvFormaPagto.Rows.Count

                For y As Integer = 0 To _oFORMAPAGTO.Count - 1 - x
                    dgvFormaPagto.Rows.Add()
                Next

                Dim cmbMyCombo As DataGridViewComboBoxCell

                For y As Integer = 0 To _oFORMAPAGTO.Count - 1 - x

                    With _oFORMAPAGTO.Item(y)

                        dgvFormaPagto.Rows(y).Cells("DESCRICAO").Value = .DESCRICAO
                        dgvFormaPagto.Rows(y).Cells("NRO_PARCELAS").Value = .PARCELAS.Count

                        cmbMyCombo = CType(dgvFormaPagto.Rows(y).Cells("cmbParcelas"), DataGridViewComboBoxCell)
                        ' The drop-down binds to a list of the item's installments and uses each
                        ' one's Vencimento property as both the shown text and the value.
                        cmbMyCombo.DataSource = .PARCELAS.ToList
                        cmbMyCombo.ValueMember = "Vencimento"
                        cmbMyCombo.DisplayMember = "Vencimento"

                        For n As Integer = 0 To .PARCELAS.Count - 1
                            ' PERCENTUAL is converted to an integer and divided by 100, so 1250
                            ' becomes 12.5 before FormatDec formats it with 2 decimals.
                            strPercentual = Publicas.objAUX.FormatDec((Publicas.objAUX.IXROVELStrToInt(.PARCELAS.Item(n).PERCENTUAL) / 100).ToString, 2, True)
                            ' VENCIMENTO is overwritten in place and must hold at least 10
                            ' characters, with the year at positions 0-3, the month at 5-6 and the
                            ' day at 8-9. For example, "YYYY-MM-DD" becomes "DD/MM/YYYY", then a
                            ' space, then the percentage padded to 7 characters.
                            .PARCELAS.Item(n).VENCIMENTO = .PARCELAS.Item(n).VENCIMENTO.Substring(8, 2) & "/" & .PARCELAS.Item(n).VENCIMENTO.Substring(5, 2) & "/" & .PARCELAS.Item(n).VENCIMENTO.Substring(0, 4) & " " & strPercentual.PadLeft(7)
                        Next

                        ' Preselects the first installment; .First throws for an item with no
                        ' installments.
                        cmbMyCombo.Value = .PARCELAS.First.VENCIMENTO.ToString

                    End With

                Next

            End If

        End If

    End Sub

    Private Sub FormMValidarFormasPagto_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DesenharTela()
    End Sub

    Private Sub FormMValidarFormasPagto_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Any Ctrl, Shift or Alt combination is ignored.
        If e.Modifiers <> Keys.None Then Exit Sub
        Select Case e.KeyValue
            Case Keys.F9
                F9Button_Click(sender, New System.EventArgs())
            ' Enter acts like F12. With KeyPreview on, the form sees the key even when the grid
            ' has focus.
            Case Keys.F12, Keys.Enter
                F12Button_Click(sender, New System.EventArgs())
        End Select

    End Sub


End Class
