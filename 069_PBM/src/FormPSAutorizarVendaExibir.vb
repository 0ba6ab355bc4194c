''' <summary>
''' Shows the outcome of a sale authorization: the beneficiary, the authorization number and a grid
''' of the items in _strRetorno, with the total discount shown at the bottom. Load resets the flags
''' and calls DesenharTela. That method fills the grid and sets _bBloquear when any item's status is
''' not "0", which keeps F12 disabled. The F9 and F12 buttons, and the matching keys through
''' KeyDown, both go through Sair, which records _strRetorno.bDesfazer and closes the form.
''' FormClosing sends any other kind of close through Sair("OU"). _strRetorno must be assigned
''' before the form loads, because DesenharTela reads it without a null check.
''' </summary>
Public Class FormPSAutorizarVendaExibir
    ''' <summary>
    ''' Read only in Sair: when this is Nothing, or its _sQuemChama is "Y", a non-F12 exit sets
    ''' bDesfazer to True.
    ''' </summary>
    Public _oAguarde As FormAguarde
    ''' <summary>
    ''' Supplies the grid rows and header texts, and receives bDesfazer from Sair, so the caller can
    ''' read the decision after the form closes.
    ''' </summary>
    Public _strRetorno As ClassPBM.ConfirmacaoAutorizacao
    Public _strPar As ClassPBM.Solicitacao
    ''' <summary>
    ''' Becomes True once any item's status differs from "0". Every path that re-enables the buttons
    ''' uses it to keep F12 off.
    ''' </summary>
    Dim _bBloquear As Boolean
    ''' <summary>
    ''' Set by Sair just before it calls Close, so FormClosing lets that close through without
    ''' calling Sair a second time.
    ''' </summary>
    Dim _bPodeSair As Boolean
    ''' <summary>
    ''' Bold font created on first use by CellFormatting and shared by every highlighted cell; the
    ''' Disposed handler releases it.
    ''' </summary>
    Dim _fonteNegrito As Font
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Produtos Consultados"
        ' Captures the designer size before maximizing, so the restored window cannot shrink below
        ' the designed layout.
        Me.MinimumSize = New Size(Width, Height)
        Me.WindowState = FormWindowState.Maximized
        '
        dgvProdutos.Anchor = AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Bottom Or AnchorStyles.Left
        '
        LabelEconomizou.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        LabelEconomizou.Font = New Font("Tahoma", 12.0!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        LabelEconomizou.ForeColor = System.Drawing.Color.Red
        ' Stays hidden unless DesenharTela finds a positive total discount.
        LabelEconomizou.Visible = False
        '
        LabelBeneficiario.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        LabelBeneficiario.Font = New Font("Tahoma", 10.0!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        TextBoxBeneficiario.Anchor = AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Left
        TextBoxBeneficiario.Font = New Font("Tahoma", 10.0!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        ' Read-only text boxes painted in the form's colour look like labels, but their text can
        ' still be selected.
        TextBoxBeneficiario.BackColor = Me.BackColor
        TextBoxBeneficiario.ForeColor = System.Drawing.Color.Red
        TextBoxBeneficiario.ReadOnly = True
        LabelAutorizacao.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        LabelAutorizacao.Font = New Font("Tahoma", 10.0!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        TextBoxAutorizacao.Anchor = AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Left
        TextBoxAutorizacao.Font = New Font("Tahoma", 10.0!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        TextBoxAutorizacao.BackColor = Me.BackColor
        TextBoxAutorizacao.ForeColor = System.Drawing.Color.Red
        TextBoxAutorizacao.ReadOnly = True

        '
        lblTopLine.Anchor = AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Left
        lblLeftLine.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Bottom
        lblRightLine.Anchor = AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Bottom
        lblMiddleLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right Or AnchorStyles.Left
        lblBottomLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right Or AnchorStyles.Left
        '
        Me.F9Button.Anchor = AnchorStyles.Bottom
        Me.F12Button.Anchor = AnchorStyles.Bottom
    End Sub
    Private Sub F9Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try
            ' The Enabled check also covers the F9 key, which calls this handler directly, so a
            ' second press while a close is in progress does nothing.
            If Me.F9Button.Enabled Then
                Me.F9Button.Enabled = False
                Me.F12Button.Enabled = False
                ' Sair returns False only when it caught an exception; in that case the buttons
                ' are restored, with F12 still held off by _bBloquear.
                If Not Sair("F9") Then
                    Me.F9Button.Enabled = True
                    Me.F12Button.Enabled = Not _bBloquear
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = Not _bBloquear
        End Try
    End Sub
    Private Sub F12Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Try
            If Me.F12Button.Enabled Then
                Me.F9Button.Enabled = False
                Me.F12Button.Enabled = False
                ' Sair("F12") leaves bDesfazer unchanged and starts the close. Setting OK
                ' afterwards makes this the only exit that reports OK to the caller.
                Sair("F12")
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = Not _bBloquear
        End Try
    End Sub
    Private Sub dgvProdutos_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgvProdutos.CellFormatting
        ' A row is painted red and bold when its status cell is non-empty and its first character
        ' is not "0". For example, "12" is highlighted, while "0" and "05" are not. The empty
        ' check keeps Substring(0, 1) from running on an empty string. The status column is looked
        ' up by the name given in DesenharTela.
        If (e.Value IsNot Nothing AndAlso e.RowIndex >= 0 AndAlso dgvProdutos.Rows(e.RowIndex).Cells("status").Value IsNot Nothing AndAlso Not String.IsNullOrEmpty(dgvProdutos.Rows(e.RowIndex).Cells("status").Value.ToString) AndAlso dgvProdutos.Rows(e.RowIndex).Cells("status").Value.ToString.Substring(0, 1) <> "0") Then
            e.CellStyle.ForeColor = Color.Red
            If _fonteNegrito Is Nothing Then
                ' The bold font copies the name and size of the first highlighted cell's font and
                ' is reused for all later cells.
                _fonteNegrito = New Font(e.CellStyle.Font.Name, e.CellStyle.Font.Size, FontStyle.Bold)
            End If
            e.CellStyle.Font = _fonteNegrito
        End If
    End Sub
    Private Sub FormPSAutorizarVendaExibir_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If _fonteNegrito IsNot Nothing Then
            ' The form owns this font because cell styles only reference it, so it is released
            ' here.
            _fonteNegrito.Dispose()
            _fonteNegrito = Nothing
        End If
    End Sub
    Private Sub DesenharTela()
        Dim iqtdeRow As Integer = -1
        Dim dEconomizou As Decimal = 0
        ' The grid is rebuilt from scratch, so calling this again leaves no columns or rows from
        ' an earlier fill.
        dgvProdutos.Columns.Clear()
        dgvProdutos.Rows.Clear()
        dgvProdutos.RowHeadersVisible = False
        dgvProdutos.AllowUserToAddRows = False
        dgvProdutos.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        dgvProdutos.DefaultCellStyle.WrapMode = DataGridViewTriState.[True]
        dgvProdutos.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgvProdutos.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgvProdutos.ReadOnly = True
        dgvProdutos.RowsDefaultCellStyle.BackColor = Color.Bisque
        dgvProdutos.AlternatingRowsDefaultCellStyle.BackColor = Color.Beige
        ' Read straight after Rows.Clear, this is always 0. Both loops therefore cover every item;
        ' with 3 items they add and fill rows 0 to 2.
        iqtdeRow = dgvProdutos.Rows.Count
        '
        TextBoxBeneficiario.Text = _strRetorno.sBeneficiario
        TextBoxAutorizacao.Text = _strRetorno.sNroAutorizacao
        '
        If _strRetorno.strItemPadrao Is Nothing = False _
            AndAlso _strRetorno.strItemPadrao.Count > 0 Then
            'Código do item de estoque no programa
            dgvProdutos.Columns.Add("ean", "EAN")
            dgvProdutos.Columns.Add("descricao", "Descrição")
            dgvProdutos.Columns.Add("PRCUNIT", "Pr Unit")
            dgvProdutos.Columns.Add("QTDESOL", "Qtd Sol")
            dgvProdutos.Columns.Add("quantidade", "Qtd Aut")
            dgvProdutos.Columns.Add("PRCUNITBRU", "Pr Bruto")
            dgvProdutos.Columns.Add("PERCDESC", "Desc %")
            dgvProdutos.Columns.Add("VLRDESC", "Desc $")
            dgvProdutos.Columns.Add("VLRLIQ", "Vl Liq")
            dgvProdutos.Columns.Add("medico", "Médico")
            ' CellFormatting finds this column by the name "status", so renaming it would break
            ' the row highlighting.
            dgvProdutos.Columns.Add("status", "Status")
            dgvProdutos.Columns.Add("msg", "Mensagem")
            '
            With dgvProdutos.Columns(0)
                .ReadOnly = True
                .Width = 105
            End With
            With dgvProdutos.Columns(1)
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                .ReadOnly = True
                .Width = 120
            End With
            With dgvProdutos.Columns(2)
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .ReadOnly = True
                .Width = 60
            End With
            With dgvProdutos.Columns(3)
                .ReadOnly = True
                .Width = 30
            End With
            With dgvProdutos.Columns(4)
                .ReadOnly = True
                .Width = 30
            End With
            With dgvProdutos.Columns(5)
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .ReadOnly = True
                .Width = 65
            End With
            With dgvProdutos.Columns(6)
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .ReadOnly = True
                .Width = 40
            End With
            With dgvProdutos.Columns(7)
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .ReadOnly = True
                .Width = 40
            End With
            With dgvProdutos.Columns(8)
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .ReadOnly = True
                .Width = 60
            End With
            With dgvProdutos.Columns(9)
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                .ReadOnly = True
                .Width = 120
            End With
            With dgvProdutos.Columns(10)
                .ReadOnly = True
                .Width = 70
            End With
            With dgvProdutos.Columns(11)
                .ReadOnly = True
                .Width = 120
            End With
            '
            For i As Integer = 0 To _strRetorno.strItemPadrao.Count - 1 - iqtdeRow
                dgvProdutos.Rows.Add()
            Next
            '
            For i As Integer = 0 To _strRetorno.strItemPadrao.Count - 1 - iqtdeRow
                dgvProdutos.Rows(i).Cells(0).Value = _strRetorno.strItemPadrao(i).sCodEAN
                dgvProdutos.Rows(i).Cells(1).Value = _strRetorno.strItemPadrao(i).sDscPrd
                ' Each money value is turned into a string with CStr, formatted to 2 decimals by
                ' FormatDec, and then any "." is replaced with "," for display.
                dgvProdutos.Rows(i).Cells(2).Value = Auxiliares.Publicas.objAUX.FormatDec(CStr(_strRetorno.strItemPadrao(i).dVlrPrcAtUnit), 2, True).Replace(".", ",")
                ' Int truncates fractional quantities, so 2.9 is shown as 2.
                dgvProdutos.Rows(i).Cells(3).Value = Int(_strRetorno.strItemPadrao(i).dQtdSolicitada)
                dgvProdutos.Rows(i).Cells(4).Value = Int(_strRetorno.strItemPadrao(i).dQtdAutorizada)
                dgvProdutos.Rows(i).Cells(5).Value = Auxiliares.Publicas.objAUX.FormatDec(CStr(_strRetorno.strItemPadrao(i).dVlrPrdBruto), 2, True).Replace(".", ",")
                dgvProdutos.Rows(i).Cells(6).Value = Auxiliares.Publicas.objAUX.FormatDec(CStr(_strRetorno.strItemPadrao(i).dDescontoPercentual), 2, True).Replace(".", ",")
                dgvProdutos.Rows(i).Cells(7).Value = Auxiliares.Publicas.objAUX.FormatDec(CStr(_strRetorno.strItemPadrao(i).dDescontoValor), 2, True).Replace(".", ",")
                dgvProdutos.Rows(i).Cells(8).Value = Auxiliares.Publicas.objAUX.FormatDec(CStr(_strRetorno.strItemPadrao(i).dVlrPrdLiq), 2, True).Replace(".", ",")
                dgvProdutos.Rows(i).Cells(9).Value = _strRetorno.strItemPadrao(i).sMedico
                dgvProdutos.Rows(i).Cells(10).Value = _strRetorno.strItemPadrao(i).sStatus
                dgvProdutos.Rows(i).Cells(11).Value = _strRetorno.strItemPadrao(i).sMensagem01
                ' Once one item blocks, later items cannot reset the flag. Only a status equal to
                ' exactly "0" keeps F12 available, so "05" blocks even though it is not
                ' highlighted.
                If _bBloquear = False Then
                    _bBloquear = (_strRetorno.strItemPadrao(i).sStatus <> "0")
                End If
                ' Discount values are summed across items; for example, 1.50 and 2.25 give 3.75
                ' for the label.
                dEconomizou += _strRetorno.strItemPadrao(i).dDescontoValor
            Next
            '
            Me.F12Button.Enabled = Not _bBloquear
            ' A total of zero or less leaves the label hidden.
            If dEconomizou > 0 Then
                LabelEconomizou.Text = "Você Economizou: R$ " & Auxiliares.Publicas.objAUX.FormatDec(dEconomizou.ToString, 2, True).Replace(".", ",")
                LabelEconomizou.Visible = True
            End If
        End If
    End Sub
    Private Sub FormPSAutorizarVendaExibir_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closes that do not come from Sair, such as the title-bar button, run Sair("OU"), which
        ' records bDesfazer. Sair returns True unless it hit an exception, so the close is
        ' cancelled only on failure.
        If _bPodeSair = False AndAlso Sair("OU") = False Then
            e.Cancel = True
        End If
    End Sub
    Private Sub FormPSAutorizarVendaExibir_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both flags are reset before drawing, so _bBloquear is always recomputed from the current
        ' items.
        Me._bBloquear = False
        Me._bPodeSair = False
        '
        DesenharTela()
        Me.ActiveControl = Me.dgvProdutos
    End Sub
    ''' <summary>
    ''' sQuemChama takes three values. "F9" sets bDesfazer and closes; "F12" closes without touching
    ''' bDesfazer; "OU" only sets bDesfazer, because the form is already closing. The function
    ''' returns False only when an exception is caught.
    ''' </summary>
    Public Function Sair(ByVal sQuemChama As String) As Boolean
        Sair = True
        Try
            If sQuemChama <> "F12" Then
                Sair = True
                ' bDesfazer is True when there is no _oAguarde or its _sQuemChama is "Y";
                ' otherwise it is set to False.
                _strRetorno.bDesfazer = (_oAguarde Is Nothing OrElse _oAguarde._sQuemChama = "Y")
            End If
            If sQuemChama <> "OU" Then
                If Sair Then
                    ' The flag must be set before Close. Otherwise the FormClosing raised by Close
                    ' would call Sair("OU") again.
                    Me._bPodeSair = True
                    Me.Close()
                End If
            End If
        Catch ex As Exception
            Sair = False
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    Private Sub FormPSAutorizarVendaExibir_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' The handlers are called directly. Their own Enabled checks make the keys obey the
        ' buttons' disabled state.
        Select Case e.KeyValue
            Case Keys.F9
                F9Button_Click(sender, New System.EventArgs)
            Case Keys.F12
                F12Button_Click(sender, New System.EventArgs)
        End Select
    End Sub
End Class
