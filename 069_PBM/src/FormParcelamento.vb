''' <summary>
''' A dialog for choosing an installment count. The caller sets _iQtMaxParcelas before showing it,
''' and the field then holds both the input and the result. On Load the grid is rebuilt with one
''' read-only row per count, labelled "1x" up to the maximum. F12 or Enter reads the selected row
''' back into _iQtMaxParcelas and sets DialogResult to OK. F9 just closes the form, leaving
''' _iQtMaxParcelas at the maximum passed in.
''' </summary>
Public Class FormParcelamento

    Public _oFORMAPAGTO As List(Of M_VALIDAR_FORMASPAGTO_RET.tFORMAPAGTO)
    Public _FORMAPAGTO As M_VALIDAR_FORMASPAGTO_RET.tFORMAPAGTO
    ''' <summary>
    ''' The default of 1 gives a single "1x" row when the caller sets nothing.
    ''' </summary>
    Public _iQtMaxParcelas As Integer = 1

    Public Sub New()
        Dim sTipoControle As String

        InitializeComponent()

        sTipoControle = ""

        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen

        Me.Text = "Parcelamento"

        'define o tamanho mímimo da tela
        Me.MinimumSize = New System.Drawing.Size(Me.Width, Me.Height)

        ' Labels, text boxes, buttons and combo boxes are told apart by checking the type name for
        ' a substring. So any control whose type name contains "textbox", "button" or "combobox"
        ' takes that branch.
        For Each oControl As Control In Me.Controls
            sTipoControle = oControl.GetType().ToString()
            If oControl.GetType() Is GetType(Label) Then
                If DirectCast(oControl, Label).Text.ToLower() = "pbm" Then
                    DirectCast(oControl, Label).Anchor = AnchorStyles.Top Or AnchorStyles.Left
                Else
                    DirectCast(oControl, Label).Anchor = AnchorStyles.Left
                End If
            ElseIf sTipoControle.IndexOf("textbox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                DirectCast(oControl, TextBox).Anchor = AnchorStyles.Left Or AnchorStyles.Right
            ElseIf sTipoControle.IndexOf("button", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                DirectCast(oControl, Button).Anchor = AnchorStyles.Top Or AnchorStyles.Left
            ElseIf sTipoControle.IndexOf("combobox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                If DirectCast(oControl, ComboBox).Name.ToLower() <> "pbmcombobox" Then
                    DirectCast(oControl, ComboBox).Anchor = AnchorStyles.Left Or AnchorStyles.Right
                Else
                    DirectCast(oControl, ComboBox).Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                End If
            End If
        Next

        ' The grid is anchored on all four sides so it grows with the form. The border labels
        ' stretch along the edges they are anchored to.
        Me.dgvFormaPagto.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.lblTopLine.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

        Me.lblLeftLine.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
        Me.lblRightLine.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right
        Me.lblMiddleLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.lblBottomLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        ' Anchoring only to the bottom keeps both buttons a fixed distance from the bottom edge
        ' without stretching them.
        Me.F9Button.Anchor = AnchorStyles.Bottom
        Me.F12Button.Anchor = AnchorStyles.Bottom

    End Sub

    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try
            ' The Enabled check matters because KeyDown calls this handler directly. A repeated
            ' key press is therefore ignored while the buttons are disabled.
            If Me.F9Button.Enabled Then
                Me.F9Button.Enabled = False
                Me.F12Button.Enabled = False

                Me.Close()

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = True
        End Try
    End Sub

    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Try
            If Me.F12Button.Enabled Then
                F9Button.Enabled = False
                F12Button.Enabled = False

                ' With no current cell, DialogResult is left unset, so the form stays open. The
                ' Finally block then re-enables the buttons for another try.
                If dgvFormaPagto.CurrentCell IsNot Nothing AndAlso dgvFormaPagto.CurrentCell.RowIndex <> -1 Then
                    ' Strips the suffix from the row label, so "3x" becomes 3. The result
                    ' overwrites the maximum with the user's choice.
                    _iQtMaxParcelas = CInt(dgvFormaPagto.Rows(dgvFormaPagto.CurrentCell.RowIndex).Cells("PARCELA").Value.ToString.Replace("x", ""))
                    ' Assigning DialogResult on a modal form closes it and returns OK to the
                    ' caller.
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = True
        End Try
    End Sub

    Private Sub DesenharTela()
        Dim iRow, iCount As Integer

        ' Clearing columns and rows first means a second call rebuilds the grid rather than
        ' appending to it.
        Me.dgvFormaPagto.Columns.Clear()
        Me.dgvFormaPagto.Rows.Clear()
        Me.dgvFormaPagto.ColumnHeadersVisible = False
        Me.dgvFormaPagto.RowHeadersVisible = False
        Me.dgvFormaPagto.AllowUserToAddRows = False
        Me.dgvFormaPagto.DefaultCellStyle.WrapMode = DataGridViewTriState.True
        Me.dgvFormaPagto.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.dgvFormaPagto.DefaultCellStyle.Font = New Font("Arial", 16)

        Me.dgvFormaPagto.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.dgvFormaPagto.RowsDefaultCellStyle.BackColor = Color.Bisque
        Me.dgvFormaPagto.AlternatingRowsDefaultCellStyle.BackColor = Color.Beige
        Me.dgvFormaPagto.Columns.Add("PARCELA", "Parcelas")
        With Me.dgvFormaPagto.Columns("PARCELA")
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .ReadOnly = True
            .Width = 350
        End With

        Me.dgvFormaPagto.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        Me.dgvFormaPagto.DefaultCellStyle.WrapMode = DataGridViewTriState.True

        ' After the clear this count is 0, so each loop runs exactly _iQtMaxParcelas times. If
        ' _iQtMaxParcelas is 0 or less, no rows are added and F12 can select nothing.
        iRow = Me.dgvFormaPagto.Rows.Count()
        For iCount = 0 To _iQtMaxParcelas - 1 - iRow
            Me.dgvFormaPagto.Rows.Add()
        Next

        For iCount = 0 To _iQtMaxParcelas - 1 - iRow
            ' Fills labels from the top, so a maximum of 3 gives the rows "1x", "2x" and "3x".
            dgvFormaPagto.Rows(iCount).Cells("PARCELA").Value = (iCount + 1).ToString() & "x"
        Next

    End Sub

    Private Sub FormParcelamento_Load(sender As Object, e As EventArgs) Handles Me.Load
        DesenharTela()
    End Sub

    Private Sub FormParcelamento_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Only unmodified keys act, so combinations such as Shift+F9 are ignored. KeyPreview, set
        ' in the constructor, lets the form see keys before the focused control does.
        If e.Modifiers = 0 Then
            Select Case e.KeyValue
                Case System.Windows.Forms.Keys.F9
                    F9Button_Click(sender, New System.EventArgs)
                ' Enter is treated the same as F12 and confirms the selected row.
                Case System.Windows.Forms.Keys.F12, System.Windows.Forms.Keys.Enter
                    F12Button_Click(sender, New System.EventArgs)
            End Select
        End If
    End Sub
End Class
