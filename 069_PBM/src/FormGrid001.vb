' Shows the caller's list of authorizations in a read-only grid and closes through the F9 button
' or the F9 key. The caller fills _oAutorizacao and _enumFNC before the form loads, and Load hands
' control to DesenharTela, which rebuilds the grid. The grid is filled only when the mode is
' Pagamentos_Realizados and the array has items; otherwise it stays empty. In that same mode,
' double-clicking a cell copies that row's authorization number into the title bar.
Imports Auxiliares
Public Class FormGrid001
    Public _oAguarde As FormAguarde
    Public _oAutorizacao() As M_OBTER_AUTORIZACOES_PAGTO_RET.AUTORIZACAO
    ''' <summary>
    ''' With this default mode, DesenharTela adds no columns or rows, so the caller must set
    ''' Pagamentos_Realizados to see any data.
    ''' </summary>
    Public _enumFNC As clsWSConvenio.enumWSConvenio_ADM = clsWSConvenio.enumWSConvenio_ADM.Cancelamento_TOTAL
    Public Sub New()
        InitializeComponent()
        Me.KeyPreview = True
        '--> padrões
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Transações Pendentes"

        '--> Depois de inicializar o componente
        Me.MinimumSize = New System.Drawing.Size(Me.Width, Me.Height)
        Me.dgvGrupos.Anchor = AnchorStyles.Top + AnchorStyles.Left + AnchorStyles.Right + AnchorStyles.Bottom
        Me.lblTopLine.Anchor = AnchorStyles.Top + AnchorStyles.Left + AnchorStyles.Right
        Me.lblLeftLine.Anchor = AnchorStyles.Top + AnchorStyles.Left + AnchorStyles.Bottom
        Me.lblRightLine.Anchor = AnchorStyles.Top + AnchorStyles.Right + AnchorStyles.Bottom
        Me.lblMiddleLine.Anchor = AnchorStyles.Bottom + AnchorStyles.Left + AnchorStyles.Right
        Me.lblBottomLine.Anchor = AnchorStyles.Bottom + AnchorStyles.Left + AnchorStyles.Right
        Me.F9Button.Anchor = AnchorStyles.Bottom
    End Sub

    Private Sub dgvGrupos_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvGrupos.CellMouseDoubleClick
        If _enumFNC = clsWSConvenio.enumWSConvenio_ADM.Pagamentos_Realizados Then
            If e.RowIndex >= 0 AndAlso
               e.ColumnIndex >= 0 Then '--> Click em um row selecionado

                ' The "AUTOR_NUM" column name is the one DesenharTela creates, so both places must
                ' change together; header clicks (row -1) are filtered out above.
                Me.Text = "Autoriz: " & Me.dgvGrupos.Rows(e.RowIndex).Cells("AUTOR_NUM").Value.ToString
            End If
        End If
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            ' Disabling the button before Close stops a second click or F9 press from running this
            ' again, and the Catch enables it again if closing fails.
            If Not Me.F9Button.Enabled Then Return
            Me.F9Button.Enabled = False
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.F9Button.Enabled = True
        End Try
    End Sub
    Private Sub DesenharTela()
        Me.dgvGrupos.Columns.Clear()
        Me.dgvGrupos.Rows.Clear()
        Me.dgvGrupos.RowHeadersVisible = False '--> oculta a 1a col
        Me.dgvGrupos.AllowUserToAddRows = False '--> remove a ultima linha q permite incluir
        Me.dgvGrupos.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        Me.dgvGrupos.DefaultCellStyle.WrapMode = DataGridViewTriState.True
        Me.dgvGrupos.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.dgvGrupos.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.dgvGrupos.ReadOnly = True
        Me.dgvGrupos.RowsDefaultCellStyle.BackColor = Color.Bisque
        Me.dgvGrupos.AlternatingRowsDefaultCellStyle.BackColor = Color.Beige

        '--------------------------------
        Dim RowNovo As Integer
        ' The grid was just cleared, so this is 0, and both loops run from 0 to Count-1; for 3
        ' authorizations, rows 0 to 2 are added and then filled.
        RowNovo = Me.dgvGrupos.Rows.Count
        Select Case _enumFNC
            Case clsWSConvenio.enumWSConvenio_ADM.Pagamentos_Realizados
                If _oAutorizacao IsNot Nothing AndAlso _oAutorizacao.Count > 0 Then
                    Me.dgvGrupos.Columns.Add("AUTOR_NUM", "Autoriz")
                    Me.dgvGrupos.Columns.Add("VALOR", "Valor")

                    With Me.dgvGrupos.Columns(0)
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .ReadOnly = True
                        .Width = 65       'Pixels
                    End With
                    With Me.dgvGrupos.Columns(1)
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        .ReadOnly = True
                        .Width = 85       'Pixels
                    End With
                    For xCont As Integer = 0 To (_oAutorizacao.Count - 1) - RowNovo
                        Me.dgvGrupos.Rows.Add()
                    Next
                    For xCont As Integer = 0 To (_oAutorizacao.Count - 1) - RowNovo
                        Me.dgvGrupos.Rows(xCont).Cells(0).Value = _oAutorizacao(xCont).AUTOR_NUM
                        ' VALOR is turned into an integer and divided by 100 (12345 becomes
                        ' 123.45), formatted to two decimals, and then any dot is swapped for a
                        ' comma.
                        Me.dgvGrupos.Rows(xCont).Cells(1).Value = objAUX.FormatDec(CStr(objAUX.IXROVELStrToInt(_oAutorizacao(xCont).VALOR) / 100), 2, True).Replace(".", ",")
                    Next
                End If
        End Select
    End Sub

    Private Sub FormGrid001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DesenharTela()

    End Sub

    Private Sub FormGrid001_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyValue
            ' KeyPreview, set in the constructor, lets the form see F9 even while the grid has
            ' focus, so the key takes the same guarded path as the button.
            Case Keys.F9 : F9Button_Click(sender, New System.EventArgs)
        End Select
    End Sub


End Class
