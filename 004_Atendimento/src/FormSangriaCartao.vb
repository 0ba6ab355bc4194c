' Lists the card payments of the register in _sCaixa, of kind _iTipo, for the company's billing
' date, and lets the operator tick rows to include. On confirm, it collects the ticked rows'
' update text in _sSql and their total in _dValor, which the caller reads after the form closes.
' The caller must set _oConexao before the form loads: Load then attaches the connection, builds
' the columns with Desenhar and fills them with CarregaValores. _bF9 records how the form ended:
' True for cancel or a failed load, False for confirm.
Imports Atendimento.ComandoClass
Public Class FormSangriaCartao
    ''' <summary>
    ''' Late-bound connection supplied by the caller; Load reads its state and hands it to
    ''' _oComando.
    ''' </summary>
    Public _oConexao As Object = New Object
    ''' <summary>
    ''' Set only by Sair just before closing, so it is final once the form is closed.
    ''' </summary>
    Public _bF9 As Boolean = False
    ''' <summary>
    ''' Recomputed from zero on each Confirmar; stays 0 when nothing is ticked.
    ''' </summary>
    Public _dValor As Decimal
    ''' <summary>
    ''' Passed with _sCaixa to SelectPagtoCartao to filter the payments loaded.
    ''' </summary>
    Public _iTipo As Integer
    Public _sCaixa As String = System.String.Empty
    ''' <summary>
    ''' Concatenation of every UpdatePagtoCartao result for ticked rows, in grid order; cleared on
    ''' load and on each Confirmar.
    ''' </summary>
    Public _sSql As String = System.String.Empty
    Private _oComando As New Conexao.GenericCommand
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    Private _oData As New Auxiliares.Data
    ''' <summary>
    ''' The Enabled check also guards the direct calls from KeyDown, so a repeated key is ignored
    ''' while a toggle is running; the catch re-enables the button after an error.
    ''' </summary>
    Private Sub F5Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F5Button.Click
        Try
            If F5Button.Enabled Then
                F5Button.Enabled = False
                Marcar(False)
                F5Button.Enabled = True
            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(Me, ex.Message, "Erro F5Button_Click", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            F5Button.Enabled = True
        End Try
    End Sub
    Private Sub F6Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F6Button.Click
        Try
            If F6Button.Enabled Then
                F6Button.Enabled = False
                Marcar(True)
                F6Button.Enabled = True
            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(Me, ex.Message, "Erro F6Button_Click", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            F6Button.Enabled = True
        End Try
    End Sub
    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then
                F9Button.Enabled = False
                Sair(True)
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            F9Button.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' The result of Confirmar is ignored, so F12 always closes with _bF9 False, even when no row
    ''' is ticked and _sSql is empty.
    ''' </summary>
    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False
                Confirmar()
                Sair(False)
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            F12Button.Enabled = True
        End Try
    End Sub
    Private Sub PagamentoDataGridView_Sorted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PagamentoDataGridView.Sorted

    End Sub

    ''' <summary>
    ''' RowIndex is -1 for header clicks, so only clicks on data rows toggle the current row.
    ''' </summary>
    Private Sub PagamentoDataGridView_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PagamentoDataGridView.CellClick
        Try
            If e.RowIndex >= 0 Then
                Marcar(False)
            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(Me, ex.Message, "Erro PagamentoDataGridView_CellClick", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when the read succeeds and at least one table comes back, even if the tables
    ''' have no rows. A failed read returns False without a message, and no tables gives an
    ''' information message; either case makes Load close the form.
    ''' </summary>
    Private Function CarregaValores() As Boolean
        Dim oDataSet As New DataSet
        Try
            CarregaValores = False
            ' The billing date comes from drEmpresa through DToS, and the store code from the
            ' shared settings, so every load of the day sees the same filter.
            _oComando.CommandText = SelectPagtoCartao(_sCaixa, _iTipo, _oData.DToS(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO")), Almevik.ProPublicas.sCodLoja)
            If _oAdo.GenericReadSql(oDataSet, _oComando, "Sangria") Then
                If oDataSet.Tables.Count > 0 Then
                    For iTable As Integer = 0 To oDataSet.Tables.Count - 1
                        For iCont As Integer = 0 To oDataSet.Tables(iTable).Rows.Count - 1
                            ' Values are positional and must follow the column order built by
                            ' Desenhar: number, description, formatted value, SEL unticked, then
                            ' the four hidden key columns that Confirmar sends back to
                            ' UpdatePagtoCartao.
                            PagamentoDataGridView.Rows.Add(oDataSet.Tables(iTable).Rows(iCont).Item("NRO_PAGAMENTO").ToString.Trim, _
                                                           oDataSet.Tables(iTable).Rows(iCont).Item("DSC_BANCO").ToString.Trim, _
                                                           Auxiliares.Publicas.objAUX.FormatDec(oDataSet.Tables(iTable).Rows(iCont).Item("VLR_PAGAMENTO"), Almevik.ProPublicas.iCasasVlr, True), _
                                                           False, _
                                                           oDataSet.Tables(iTable).Rows(iCont).Item("COD_BANCO").ToString.Trim, _
                                                           oDataSet.Tables(iTable).Rows(iCont).Item("FLG_TIPO").ToString.Trim, _
                                                           oDataSet.Tables(iTable).Rows(iCont).Item("IDE_SEQFIS"), _
                                                           oDataSet.Tables(iTable).Rows(iCont).Item("FLG_PAGAMENTO"))
                        Next
                    Next
                    PagamentoDataGridView.Select()
                    CarregaValores = True
                Else
                    MessageBox.Show(Me, "Não Existe Vendas Com Forma de Pagamento Cartao!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            ' Wrapping adds the method name; Load catches it, shows it and closes.
            Throw New Exception("Erro CarregaValores" & vbCrLf & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' For each ticked row, it adds that row's update text to _sSql and its value to _dValor. For
    ''' example, ticked rows of 10.50 and 4.25 give _dValor 14.75 and two update texts joined in row
    ''' order; it returns True if any row was ticked.
    ''' </summary>
    Private Function Confirmar() As Boolean
        Try
            Confirmar = False
            ' Resetting both outputs first keeps a repeated confirm from doubling the total or the
            ' statements.
            _dValor = 0
            _sSql = String.Empty
            If PagamentoDataGridView.RowCount > 0 Then
                For iCont As Integer = 0 To PagamentoDataGridView.RowCount - 1
                    With PagamentoDataGridView.Rows(iCont)
                        ' Rows are added with SEL False, so CBool only sees ticks made through
                        ' Marcar or the grid.
                        If CBool(.Cells("SEL").Value) Then
                            _sSql += UpdatePagtoCartao(.Cells("NRO_PAGAMENTO").Value, .Cells("COD_BANCO").Value, .Cells("FLG_TIPO").Value, Almevik.ProPublicas.sCodLoja, _oData.DToS(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO")), .Cells("IDE_SEQFIS").Value, .Cells("FLG_PAGAMENTO").Value)
                            ' The cell holds the FormatDec output and is converted implicitly to
                            ' Decimal here.
                            _dValor += .Cells("VLR_PAGAMENTO").Value
                            Confirmar = True
                        End If
                    End With
                Next
            End If
        Catch ex As Exception
            Throw New Exception("Erro Confirmar" & vbCrLf & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Column names defined here are the keys Confirmar and Marcar look up, and the order matches
    ''' the positional Rows.Add in CarregaValores, so it must run before loading.
    ''' </summary>
    Private Sub Desenhar()
        Dim oColunaCheckBox As New DataGridViewCheckBoxColumn
        Try
            oColunaCheckBox.TrueValue = True
            oColunaCheckBox.FalseValue = False
            oColunaCheckBox.HeaderText = "S"
            oColunaCheckBox.Name = "SEL"
            oColunaCheckBox.Width = 40

            With PagamentoDataGridView
                .Columns.Add("NRO_PAGAMENTO", "Número")
                .Columns("NRO_PAGAMENTO").Width = 100
                .Columns.Add("DSC_BANCO", "Descrição")
                .Columns("DSC_BANCO").Width = 200
                .Columns.Add("VLR_PAGAMENTO", "Valor")
                .Columns("VLR_PAGAMENTO").Width = 100
                ' Right-aligns amounts so decimal places line up.
                .Columns("VLR_PAGAMENTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("VLR_PAGAMENTO").ValueType = GetType(System.Decimal)
                .Columns.Add(oColunaCheckBox)
                .Columns.Add("COD_BANCO", "CODIGO")
                .Columns("COD_BANCO").Visible = False
                .Columns.Add("FLG_TIPO", "TIPO")
                .Columns("FLG_TIPO").Visible = False
                .Columns.Add("IDE_SEQFIS", "SEQFIS")
                .Columns("IDE_SEQFIS").Visible = False
                .Columns.Add("FLG_PAGAMENTO", "TIPO")
                .Columns("FLG_PAGAMENTO").Visible = False
            End With
        Catch ex As Exception
            Throw New Exception("Erro Desenhar" & vbCrLf & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' If the connection reports Closed, nothing is built or loaded and the form stays open empty.
    ''' Any error is shown and the form closes as a cancel.
    ''' </summary>
    Private Sub FormSangriaCartao_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If _oConexao.state <> ConnectionState.Closed Then
                _sSql = String.Empty
                _oComando.Connection = _oConexao
                Desenhar()
                If Not CarregaValores() Then
                    Sair(True)
                End If
            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(Me, ex.Message, "Erro Load", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Sair(True)
        End Try
    End Sub

    ''' <summary>
    ''' With bTodos, the new state is the inverse of the first row's and is applied to every row: if
    ''' row 0 is ticked, all rows become unticked whatever their mix. Otherwise only the current row
    ''' flips.
    ''' </summary>
    Private Sub Marcar(ByVal bTodos As Boolean)
        Dim bSel As Boolean = False
        Try
            If PagamentoDataGridView.RowCount > 0 Then
                If bTodos Then
                    bSel = CBool(Not PagamentoDataGridView.Rows(0).Cells("sel").Value)
                    For iCont As Integer = 0 To PagamentoDataGridView.RowCount - 1
                        PagamentoDataGridView.Rows(iCont).Cells("sel").Value = bSel
                    Next
                Else
                    ' Needs a current row; without one the access fails and is rethrown with the
                    ' method name.
                    bSel = CBool(Not PagamentoDataGridView.Rows(PagamentoDataGridView.CurrentRow.Index).Cells("sel").Value)
                    PagamentoDataGridView.Rows(PagamentoDataGridView.CurrentRow.Index).Cells("sel").Value = bSel
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro Marcar" & vbCrLf & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The flag is stored before Close so the caller can read it after the dialog returns.
    ''' </summary>
    Private Sub Sair(ByVal bF9 As Boolean)
        Try
            _bF9 = bF9
            Close()
        Catch ex As Exception
            Throw New Exception("Erro Sair" & vbCrLf & ex.Message)
        End Try
    End Sub
    Private Sub FormSangriaCartao_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Windows key codes: 116 is F5 and 32 is Space (toggle current row), 117 is F6 (toggle
            ' all), 120 is F9 and 27 is Escape (cancel), 123 is F12 (confirm).
            Select Case e.KeyValue
                Case 116, 32
                    F5Button_Click(sender, New EventArgs())
                Case 117
                    F6Button_Click(sender, New EventArgs())
                Case 120, 27
                    F9Button_Click(sender, New EventArgs())
                Case 123
                    F12Button_Click(sender, New EventArgs())
            End Select
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(Me, ex.Message, "Erro FormSangriaCartao_KeyDown", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub
End Class
