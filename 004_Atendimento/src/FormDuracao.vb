' Collects, for one sold product item, its daily use, treatment length, prescription quantity,
' injected quantity, route of administration and the stock lots the quantity is drawn from, and
' returns them through public fields. Load opens the connection held in _oCommand, reads the
' product row, fills the route combo and spreads the ordered quantity over the lots that PegaLote
' returns. The grid's key and validation handlers keep lot cells in line with stock and with the
' ordered total, sharing _bSel and _iPosicao as typing state. F12 closes the form only after
' GravaInformacao returns True, having rebuilt _dtLote and _strDuracao. F9 or Escape abandons the
' item instead.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Almevik
Imports Auxiliares
Imports Conexao
Imports Conexao.ADOSeven

Public Class FormDuracao
    ''' <summary>
    ''' Database reader passed _oCommand (or a command that shares its connection) in AlimentaCombo,
    ''' PegaLote and PesquisaLote.
    ''' </summary>
    Dim _oAdo As New GenericSql
    ''' <summary>
    ''' Shared command whose connection is opened by ConectarLocal in Load and reused by every query
    ''' and by the occurrence log in F12. Its CommandText is overwritten by each query, so none of
    ''' them may rely on a previous text.
    ''' </summary>
    Dim _oCommand As New GenericCommand
    ''' <summary>
    ''' True when the product's FLAG_CONTROLE is "S". It enables the prescription quantity and makes
    ''' a short or blank lot list need explicit confirmation.
    ''' </summary>
    Dim _bControlado As Boolean
    ''' <summary>
    ''' True when FLAG_DETALHE is "G". It shows the extra labels, and UtilizaDiaTextBox_Validated
    ''' divides the daily use by 20 before computing the duration.
    ''' </summary>
    Dim _bGotas As Boolean
    ''' <summary>
    ''' Units per package from QTA_DETALHE, forced to 1 when that column is 0 so the acquired
    ''' quantity is never zeroed; for example 20 per package times 3 ordered shows 60.
    ''' </summary>
    Dim _dQtdDetalhe As Decimal = 0
    ''' <summary>
    ''' Product row read by Load, PegaLote and the validators. It must be set before the form is
    ''' shown, or the first access in Load fails.
    ''' </summary>
    Public _drProduto As DataRow
    Public _drLote As DataRow
    ''' <summary>
    ''' Set True only after GravaInformacao succeeded through F12, so the caller can tell a
    ''' confirmed exit from a closed or abandoned one.
    ''' </summary>
    Public _bF12 As Boolean = 0
    ''' <summary>
    ''' When False (0) and an injected quantity above zero was typed, F12 warns that the prescribing
    ''' doctor must be identified before saving.
    ''' </summary>
    Public _bReceitaIde As Boolean = 0
    ''' <summary>
    ''' Enables the injected quantity and route fields for injectable products. Load also forces it
    ''' True for controlled products.
    ''' </summary>
    Public _bViaAplicacao As Boolean = 0
    ''' <summary>
    ''' Holds the form's results. dQtdPedido is the ordered quantity and must be filled in before
    ''' Load runs, because it drives the lot split and every total check. GravaInformacao fills the
    ''' other members.
    ''' </summary>
    Public Structure Duracao
        Dim dDiaDuracao As Decimal
        Dim dQtdAplicada As Decimal
        Dim dQtdReceita As Decimal
        Dim dQtdPedido As Decimal
        Dim dUtilizacaoDia As Decimal
        Dim sViaAplicacao As String
    End Structure
    ''' <summary>
    ''' Column indexes of LoteDataGridView in display order (0 = lot number through 5 = movement
    ''' date). Code that uses plain numbers such as Cells(0) and Cells(1) relies on this same order.
    ''' </summary>
    Public Enum Lote
        NRO_LOTE
        QTD_PEDIDO
        DTA_VENCIMENTO
        DTA_FABRICACAO
        NRO_MOVIMENTACAO
        DTA_MOVIMENTACAO
    End Enum
    ''' <summary>
    ''' Set by the abandon path, which also replaces _dtLote with an empty table.
    ''' </summary>
    Public _bF9 As Boolean = 0
    ''' <summary>
    ''' Typing state for the grid. While True, or while _iPosicao is 0, the next key in a lot or
    ''' quantity cell replaces its text instead of editing it. CellLeave sets it back to True.
    ''' </summary>
    Public _bSel As Boolean = 0
    ''' <summary>
    ''' When True, the ordered quantity must come from a single lot. Load stops after the first lot
    ''' that cannot cover it, and CellValidated rejects a smaller quantity in a row.
    ''' </summary>
    Public _bLoteUnico As Boolean = False
    ''' <summary>
    ''' Output table of chosen lots, with the same six columns as the grid, built by
    ''' GravaInformacao. It is rebuilt only when the grid has rows; otherwise it keeps its previous
    ''' value.
    ''' </summary>
    Public _dtLote As DataTable
    Public _strDuracao As Duracao = Nothing
    Public _sUsuario As String = String.Empty
    Public _sNroOrc As String = String.Empty
    Public _sTipoOcor As String = String.Empty
    Dim _oData As New Auxiliares.Data

    ''' <summary>
    ''' Lookup window used when a lot search returns more than one row. A new instance is created
    ''' for every search.
    ''' </summary>
    Dim _oBrowser As New FormbrowsePrd
    ''' <summary>
    ''' Count of keys typed into the current grid cell since it was entered. It is reset to 0 by
    ''' CellLeave and increased on the first key, together with clearing _bSel.
    ''' </summary>
    Dim _iPosicao As Integer
    ''' <summary>
    ''' Abandons the item after confirmation. Load also calls it when the connection fails, and
    ''' FormDuracao_KeyDown calls it for F9 and Escape.
    ''' </summary>
    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try
            ' The button stays disabled while the dialog is open, so a repeated F9 or Escape that
            ' arrives through FormDuracao_KeyDown finds Enabled False and does nothing.
            If F9Button.Enabled Then
                F9Button.Enabled = False
                If MessageBox.Show(Me, "Confirma Abandono?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    _bF9 = True
                    ' The lot table is emptied so that an abandoned item returns no lots.
                    _dtLote = New DataTable
                    Me.Close()
                End If
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Confirms the item and closes the form only when GravaInformacao returns True. The button is
    ''' disabled for the whole run, and the Finally block enables it again on every path, including
    ''' errors.
    ''' </summary>
    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Dim bConfirma As Boolean = False
        Dim dLote As String = String.Empty
        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False
                ' Comparing Text > 0 relies on VB's implicit string-to-number conversion;
                ' non-numeric text throws and ends in the Catch block. This branch covers an
                ' injected quantity entered without the doctor's identification.
                If QtdAplicadaTextBox.Enabled AndAlso QtdAplicadaTextBox.Text > 0 AndAlso _bReceitaIde = 0 Then
                    If MessageBox.Show(Me, "É Obrigatório a Identificação do Médico Para Gravar Informações de Injetáveis !" & vbNewLine &
                                          "Confirma Mesmo Assim?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                        ' The user accepts saving without that identification. Saving still goes
                        ' through the same validation as the normal path.
                        bConfirma = GravaInformacao()
                    Else
                        QtdAplicadaTextBox.Select()
                        QtdAplicadaTextBox.SelectAll()
                        MessageBox.Show(Me, "Cancele o Item e Repita a Operação !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    If MessageBox.Show(Me, "Confirma Dados Informados?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                        ' The occurrence log entry is written only when more than one grid row
                        ' exists, and it is written before GravaInformacao runs, so it is recorded
                        ' even if validation then fails.
                        If LoteDataGridView.RowCount > 1 Then
                            For iLinha As Integer = 0 To LoteDataGridView.RowCount - 1
                                ' Builds a comma-separated list of every row's lot value, writing
                                ' "SL" for a cell that was never set. For example, rows A1, empty
                                ' and B2 give "A1,SL,B2".
                                If dLote <> String.Empty Then
                                    dLote &= ","
                                End If
                                If LoteDataGridView.Rows(iLinha).Cells(0).Value IsNot Nothing Then
                                    dLote &= LoteDataGridView.Rows(iLinha).Cells(0).Value
                                Else
                                    dLote &= "SL"
                                End If
                            Next
                            ' Records the user, the number of rows, the lot list, the product code
                            ' and the order number, with the current date and the store code, on
                            ' the shared connection.
                            Util.Registra_Ocor("Usuário " & _sUsuario & " utilizou " & LoteDataGridView.RowCount & " Lotes ( " & dLote & ") para o Produto " & _
                                                _drProduto("COD_PRODUTO") & " no Orcamento " & _sNroOrc & "!", _oData.DToST(Util.PegaData), ProPublicas.sCodLoja, _sTipoOcor, ProPublicas.sCodLoja,
                                                _sUsuario, _oCommand.Connection)
                        End If
                        bConfirma = GravaInformacao()
                    End If
                End If
                ' bConfirma stays False when the user declines a dialog or GravaInformacao rejects
                ' the data, and the form then stays open.
                If bConfirma Then
                    _bF12 = True
                    Sair()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Not F12Button.Enabled Then
                F12Button.Enabled = True
            End If
        End Try
    End Sub
   
    ''' <summary>
    ''' Binds the route combo to TB_VIA_APLICACAO, showing DSC_TB_VIA_APLICACAO and returning
    ''' COD_TB_VIA_APLICACAO as SelectedValue. With no rows the combo stays empty, and Load and
    ''' GravaInformacao check Items.Count before using it.
    ''' </summary>
    Private Sub AlimentaCombo()
        Dim dt As New DataTable
        Try
            _oCommand.CommandText = StringConexao.ViaAplicacao
            If _oAdo.GenericReadSql(dt, _oCommand, "TB_VIA_APLICACAO") Then
                If dt.Rows.Count > 0 Then
                    With Me.ViaAplicacaoComboBox
                        .DataSource = dt
                        .DisplayMember = "DSC_TB_VIA_APLICACAO"
                        .ValueMember = "COD_TB_VIA_APLICACAO"
                    End With
                    ViaAplicacaoComboBox.SelectedItem = 0
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AlimentaCombo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Sets up the form in a fixed order. It connects first because IniciaTela needs _dQtdDetalhe,
    ''' and AlimentaCombo and PegaLote need the open connection. The lot rows must exist before the
    ''' field enabling runs, and focus ends on the daily use box.
    ''' </summary>
    Private Sub FormDuracao_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim _sCmd As String = String.Empty
        Dim dt As DataTable
        Dim dQtd As Decimal = 0
        Dim iLote As Integer = 0
        Try
            ' Without the local connection no query can run, so the abandon handler is started (it
            ' still asks for confirmation) and loading stops.
            If Not FuncoesClass.ConectarLocal(_oCommand) Then
                MessageBox.Show(Me, "Não Foi Possível Conectar em Base Local .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Call F9Button_Click(sender, New System.EventArgs)
                Exit Sub
            End If

            Me.Text = _drProduto("DSC_PRODUTO") & " - " & _
                      _drProduto("DSC_LINHA_PRODUTO")
            ' The product flags are read once here and cached for the validators and for
            ' GravaInformacao.
            _bControlado = _drProduto("FLAG_CONTROLE") = "S"
            _bGotas = _drProduto("FLAG_DETALHE").ToString.ToUpper = "G"
            ' IIf evaluates both branches, so QTA_DETALHE is read twice. A value of 0 becomes 1,
            ' which keeps the acquired quantity equal to the ordered quantity.
            _dQtdDetalhe = IIf(_drProduto("QTA_DETALHE") = 0, 1, _drProduto("QTA_DETALHE"))
            Me.GotasLabel.Visible = _bGotas
            Me.mlLabel.Visible = _bGotas

            Call IniciaTela()
            Call AlimentaCombo()
            ' Empty filters ask for the product's available lots; the grid is pre-filled from them
            ' in the order they are returned.
            dt = PegaLote(String.Empty, String.Empty, String.Empty, String.Empty, String.Empty)
            If dt.Rows.Count > 0 Then
                ' Greedy split: each lot takes as much of the remaining quantity as it holds. For
                ' example, an order of 5 with lots of 3 and 4 gives rows of 3 and 2. With lots of
                ' 3 and 1, the rows are 3 and 1, followed by an "XXX" row for the remaining 1.
                If _strDuracao.dQtdPedido > 1 Then
                    dQtd = _strDuracao.dQtdPedido
                    For iLote = 0 To dt.Rows.Count - 1
                        ' The remaining quantity fits in this lot, so this row takes all of it and
                        ' nothing is left.
                        If dQtd <= dt.Rows(iLote).Item("QTA_LOTE") Then
                            LoteDataGridView.Rows.Add(
                                      dt.Rows(iLote).Item("NRO_LOTE"),
                                      objAUX.FormatDec(dQtd, ProPublicas.iCasasQtd, True),
                                      _oData.DToS(dt.Rows(iLote).Item("DTA_VENCIMENTO")),
                                      _oData.DToS(dt.Rows(iLote).Item("DTA_FABRICACAO")),
                                      dt.Rows(iLote).Item("NRO_MOVIMENTACAO"),
                                      _oData.DToST(dt.Rows(iLote).Item("DTA_MOVIMENTACAO")))
                            dQtd = 0
                        Else
                            ' The lot is smaller than the remainder, so the row takes the whole
                            ' lot and the loop continues with what is left.
                            dQtd -= dt.Rows(iLote).Item("QTA_LOTE")
                            LoteDataGridView.Rows.Add(
                                      dt.Rows(iLote).Item("NRO_LOTE"),
                                      objAUX.FormatDec(dt.Rows(iLote).Item("QTA_LOTE"), ProPublicas.iCasasQtd, True),
                                      _oData.DToS(dt.Rows(iLote).Item("DTA_VENCIMENTO")),
                                      _oData.DToS(dt.Rows(iLote).Item("DTA_FABRICACAO")),
                                      dt.Rows(iLote).Item("NRO_MOVIMENTACAO"),
                                      _oData.DToST(dt.Rows(iLote).Item("DTA_MOVIMENTACAO")))
                            ' Under single-lot mode, only the first lot is used. Any shortfall
                            ' goes straight to the "XXX" row.
                            If _bLoteUnico Then
                                Exit For
                            End If
                        End If
                        If dQtd <= 0 Then
                            Exit For
                        End If
                    Next iLote
                    ' Quantity that no lot covered is kept in a row whose lot is "XXX" and whose
                    ' dates and movement hold fixed placeholder values, so the grid total still
                    ' equals the ordered quantity.
                    If dQtd > 0 Then
                        LoteDataGridView.Rows.Add("XXX", objAUX.FormatDec(dQtd, ProPublicas.iCasasQtd, True), "19000101", "19000101", "X", "19000101")
                    End If
                Else
                    ' With an ordered quantity of 1 or less, the first returned lot (iLote is
                    ' still 0) takes the whole quantity in a single row.
                    LoteDataGridView.Rows.Add(
                          dt.Rows(iLote).Item("NRO_LOTE"),
                          objAUX.FormatDec(_strDuracao.dQtdPedido, ProPublicas.iCasasQtd, True),
                          _oData.DToS(dt.Rows(iLote).Item("DTA_VENCIMENTO")),
                          _oData.DToS(dt.Rows(iLote).Item("DTA_FABRICACAO")),
                          dt.Rows(iLote).Item("NRO_MOVIMENTACAO"),
                          _oData.DToST(dt.Rows(iLote).Item("DTA_MOVIMENTACAO")))
                End If
                ' Clearing the selection makes CellValidated skip its per-cell lookup until the
                ' user selects a cell, because it only acts on selected cells.
                LoteDataGridView.CurrentCell.Selected = False
            Else
                ' With no lots in stock, the grid is disabled. Enter on the daily use box then
                ' jumps to F12, and GravaInformacao sees no rows.
                If LoteDataGridView.Enabled Then
                    LoteDataGridView.Enabled = False
                End If
            End If
            ' Controlled products let the prescription quantity be edited, and they turn on the
            ' injectable fields in the check below.
            If _bControlado Then
                Me.QtdReceitaTextBox.Enabled = True
                _bViaAplicacao = True
            End If
            ' Only products whose COD_ATRIBUTO_1 is "INJET" (after trimming and upper-casing) can
            ' have an injected quantity and route. For them both fields follow _bViaAplicacao, and
            ' the combo stays disabled when it has no items.
            If Not Trim(_drProduto("COD_ATRIBUTO_1").ToString.ToUpper) = "INJET" Then
                QtdAplicadaTextBox.Enabled = False
                ViaAplicacaoComboBox.Enabled = False
            Else
                Me.QtdAplicadaTextBox.Enabled = _bViaAplicacao
                If ViaAplicacaoComboBox.Items.Count > 0 Then
                    ViaAplicacaoComboBox.Enabled = _bViaAplicacao
                End If
            End If
            Me.UtilizaDiaTextBox.Select()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormDuracao_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the typed values and the grid, then fills _strDuracao and _dtLote. It returns True
    ''' only when every check passes or the user accepts each warning. Every early Exit Function
    ''' returns the False set at the start, so F12 keeps the form open.
    ''' </summary>
    Private Function GravaInformacao()
        Dim oData As New Auxiliares.Data
        Dim dQtdPedido As Decimal = 0
        Dim dt As New DataTable
        Dim sLote As String = String.Empty
        Dim sDtaVenc As String = String.Empty
        Dim sDtaFab As String = String.Empty
        Dim sNroMov As String = String.Empty
        Dim sDtaMov As String = String.Empty
        Try
            GravaInformacao = False
            ' A prescription quantity, daily use or injected quantity above 100 is replaced by 100
            ' and focused. The user sees the clamped value and must press F12 again, since the
            ' function returns False.
            If Convert.ToDecimal(Me.QtdReceitaTextBox.Text) > 100 Then
                QtdReceitaTextBox.Text = 100
                QtdReceitaTextBox.Select()
                Exit Function
            End If
            If Convert.ToDecimal(Me.UtilizaDiaTextBox.Text) > 100 Then
                Me.UtilizaDiaTextBox.Text = 100
                Me.UtilizaDiaTextBox.Select()
                Exit Function
            End If
            If Convert.ToDecimal(Me.QtdAplicadaTextBox.Text) > 100 Then
                Me.QtdAplicadaTextBox.Text = 100
                Me.QtdAplicadaTextBox.Select()
                Exit Function
            End If
            _strDuracao.dDiaDuracao = Convert.ToDecimal(Me.DuracaoTextBox.Text)
            _strDuracao.dUtilizacaoDia = Convert.ToDecimal(Me.UtilizaDiaTextBox.Text)
            _strDuracao.dQtdReceita = Convert.ToDecimal(Me.QtdReceitaTextBox.Text)
            ' A disabled injected-quantity field stores 0 and an empty route. The route is read
            ' from SelectedValue only when the combo has items.
            If QtdAplicadaTextBox.Enabled Then
                _strDuracao.dQtdAplicada = Convert.ToDecimal(Me.QtdAplicadaTextBox.Text)
                If ViaAplicacaoComboBox.Items.Count > 0 Then
                    _strDuracao.sViaAplicacao = ViaAplicacaoComboBox.SelectedValue.ToString
                End If
            Else
                _strDuracao.dQtdAplicada = 0
                _strDuracao.sViaAplicacao = String.Empty
            End If
            If Me.LoteDataGridView.Rows.Count > 0 Then
                _dtLote = New DataTable
                With _dtLote
                    .Columns.Add("NRO_LOTE")
                    .Columns.Add("QTD_PEDIDO")
                    .Columns.Add("DTA_VENCIMENTO")
                    .Columns.Add("DTA_FABRICACAO")
                    .Columns.Add("NRO_MOVIMENTACAO")
                    .Columns.Add("DTA_MOVIMENTACAO")
                End With
                ' Clearing the selection before sorting makes the CellValidated raised by the sort
                ' skip its per-cell lookup.
                LoteDataGridView.CurrentCell.Selected = False
                ' Sorting by lot number, descending, puts rows with the same lot next to each
                ' other, so the loop can merge them by comparing each row with the previous one.
                LoteDataGridView.Sort(LoteDataGridView.Columns(0), System.ComponentModel.ListSortDirection.Descending)
                For iLinha As Integer = 0 To Me.LoteDataGridView.Rows.Count - 1
                    With Me.LoteDataGridView.Rows(iLinha)
                        ' A row repeats the previous lot when its lot number, both dates, movement
                        ' number and movement date all match. Its quantity is then added to the
                        ' last row of _dtLote rather than making a new row.
                        If sLote <> String.Empty AndAlso sLote = Convert.ToString(.Cells(0).Value).Trim _
                             AndAlso sDtaVenc = .Cells(2).Value AndAlso sDtaFab = .Cells(3).Value _
                             AndAlso sNroMov = .Cells(4).Value AndAlso sDtaMov = .Cells(5).Value Then
                            If objAUX.TestNumero(.Cells(1).Value) Then
                                If Convert.ToDecimal(.Cells(1).Value) > 0 Then
                                    ' dt still holds the lookup of the previous distinct lot. The
                                    ' merged total is checked against that lot's QTA_LOTE. For
                                    ' example, rows of 2 and 3 on a lot of 4 give 5 > 4 and are
                                    ' rejected.
                                    If dt.Rows.Count > 0 AndAlso dt.Rows(0)("QTA_LOTE") < Convert.ToDecimal(_dtLote.Rows(_dtLote.Rows.Count - 1)("QTD_PEDIDO")) + Convert.ToDecimal(.Cells(1).Value) Then
                                        MessageBox.Show(Me, "Quantidade Informada (" & objAUX.FormatDec(Convert.ToDecimal(_dtLote.Rows(_dtLote.Rows.Count - 1)("QTD_PEDIDO")) + Convert.ToDecimal(.Cells(1).Value), ProPublicas.iCasasQtd, True) &
                                                            ") Maior Quantidade do Lote (" &
                                                            objAUX.FormatDec(dt.Rows(0)("QTA_LOTE"), ProPublicas.iCasasQtd, True) & ")!",
                                                        "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        .Cells(1).Selected = True
                                        Exit Function
                                    End If
                                    _dtLote.Rows(_dtLote.Rows.Count - 1)("QTD_PEDIDO") += Convert.ToDecimal(.Cells(1).Value)
                                    dQtdPedido += Convert.ToDecimal(.Cells(1).Value)
                                End If
                            End If
                        Else
                            If objAUX.TestNumero(.Cells(1).Value) Then
                                ' Rows with an empty lot or a quantity of zero or less are skipped
                                ' and do not count toward dQtdPedido.
                                If Convert.ToDecimal(.Cells(1).Value) > 0 AndAlso Convert.ToString(.Cells(0).Value).Trim <> String.Empty Then
                                    ' The lot number is kept upper-cased and trimmed both for the
                                    ' lookup and for comparing with the next row.
                                    sLote = .Cells(0).Value.ToUpper.Trim
                                    sDtaVenc = .Cells(2).Value
                                    sDtaFab = .Cells(3).Value
                                    sNroMov = .Cells(4).Value
                                    sDtaMov = .Cells(5).Value
                                    ' The lookup uses the row's own dates and movement, so it
                                    ' returns the stock row for that exact movement. The new row
                                    ' in _dtLote takes its dates from the lookup rather than from
                                    ' the grid.
                                    dt = PegaLote(sLote, sDtaVenc, sDtaFab, sNroMov, sDtaMov)
                                    If dt.Rows.Count > 0 Then
                                        If dt.Rows(0)("QTA_LOTE") >= Convert.ToDecimal(.Cells(1).Value) Then
                                            _dtLote.Rows.Add(Convert.ToString(.Cells(0).Value).Trim,
                                                             Convert.ToDecimal(.Cells(1).Value),
                                                             oData.DToS(dt.Rows(0)("DTA_VENCIMENTO")),
                                                             oData.DToS(dt.Rows(0)("DTA_FABRICACAO")),
                                                             dt.Rows(0)("NRO_MOVIMENTACAO").ToString,
                                                             oData.DToST(dt.Rows(0)("DTA_MOVIMENTACAO")))
                                            dQtdPedido += Convert.ToDecimal(.Cells(1).Value)
                                            Continue For
                                        ElseIf dt.Rows(0)("QTA_LOTE") < Convert.ToDecimal(.Cells(1).Value) Then
                                            MessageBox.Show(Me, "Quantidade Informada (" & objAUX.FormatDec(.Cells(1).Value, ProPublicas.iCasasQtd, True) &
                                                                ") Maior Quantidade do Lote (" & _
                                                                objAUX.FormatDec(dt.Rows(0)("QTA_LOTE"), ProPublicas.iCasasQtd, True) & ")!",
                                                            "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                            .Cells(1).Selected = True
                                            Exit Function
                                        End If
                                    Else
                                        ' A lot not found in stock can still be saved after
                                        ' confirmation, with placeholder dates and an empty
                                        ' movement. Declining selects the lot cell and aborts the
                                        ' save.
                                        If MessageBox.Show(Me, "Lote " & sLote & " Informado Não Localizado. Confima Mesmo Assim ?",
                                                        "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                                            _dtLote.Rows.Add(Convert.ToString(.Cells(0).Value).Trim,
                                                             Convert.ToDecimal(.Cells(1).Value),
                                                             "19000101", "19000101", "", "")
                                            dQtdPedido += Convert.ToDecimal(.Cells(1).Value)
                                        Else
                                            .Cells(0).Selected = True
                                            Exit Function
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End With
                Next
            End If
            ' Compares the lot total with the ordered quantity. A larger total always blocks. A
            ' smaller one needs confirmation only for controlled products, and non-controlled
            ' products may be short without any prompt.
            If Not _dtLote Is Nothing AndAlso _dtLote.Rows.Count > 0 Then
                If dQtdPedido > _strDuracao.dQtdPedido Then
                    MessageBox.Show(Me, "Quantidade Digitada (" & objAUX.FormatDec(dQtdPedido, ProPublicas.iCasasQtd, True) & ") no Lote Maior Que a Informada na Venda " & _
                                        objAUX.FormatDec(_strDuracao.dQtdPedido, ProPublicas.iCasasQtd, True) & " !" & vbNewLine &
                                        "Verifique .", "Atenção",
                                    MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Me.LoteDataGridView.Select()
                    Exit Function
                ElseIf dQtdPedido < _strDuracao.dQtdPedido AndAlso _bControlado Then
                    If MessageBox.Show(Me, "Produto CONTROLADO Quantidade Digitada no Lote Menor Que a Informada na Venda !" & vbNewLine &
                                        "Confirma Mesmo Assim ?", "Atenção",
                                    MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) = DialogResult.No Then
                        Me.LoteDataGridView.Select()
                        Exit Function
                    End If
                End If
            ElseIf _bControlado Then
                If MessageBox.Show(Me, "Produto CONTROLADO Confirma Lote Em Branco ?", "Atenção",
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                    Me.LoteDataGridView.Select()
                    Exit Function
                End If
            End If
            GravaInformacao = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro GravaInformacao", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GravaInformacao = False
        End Try
    End Function
    ''' <summary>
    ''' Fills the starting values. The prescription quantity starts at the ordered quantity, and the
    ''' acquired quantity is the ordered quantity times _dQtdDetalhe; for example, 2 ordered with a
    ''' detail of 30 gives 60. The other numeric fields start at 0.
    ''' </summary>
    Private Sub IniciaTela()
        Try
            Me.QtdReceitaTextBox.Text = objAUX.FormatDec(_strDuracao.dQtdPedido, ProPublicas.iCasasQtd, True)
            Me.QtdAdquiridaTextBox.Text = objAUX.FormatDec((_dQtdDetalhe * _strDuracao.dQtdPedido), ProPublicas.iCasasQtd, True)
            Me.UtilizaDiaTextBox.Text = objAUX.FormatDec(0, ProPublicas.iCasasQtd, True)
            Me.DuracaoTextBox.Text = objAUX.FormatDec(0, ProPublicas.iCasasQtd, True)
            Me.QtdAplicadaTextBox.Text = objAUX.FormatDec(0, ProPublicas.iCasasQtd, True)
            Me.ViaAplicacaoComboBox.Text = String.Empty
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro IniciaTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Looks up stock rows of the current product in the current store, filtered by whichever lot
    ''' fields are given, using the company's billing date formatted by DToS. It returns an empty
    ''' table when the read fails or finds nothing, and Nothing after an exception.
    ''' </summary>
    Private Function PegaLote(ByVal sLote As String, ByVal sDtVenc As String, ByVal sDtFab As String, sNroMov As String, sDtaMov As String) As DataTable
        Dim dt As New DataTable
        Dim strLote As New ClassEstrutura.TB_LOTE
        Dim oData As New Auxiliares.Data
        Try
            PegaLote = New DataTable
            strLote.sCOD_LOJA = ProPublicas.sCodLoja
            strLote.sCOD_PRODUTO = _drProduto("COD_PRODUTO").ToString
            strLote.sNRO_LOTE = sLote
            strLote.sDTA_VENCIMENTO = sDtVenc
            strLote.sDTA_FABRICACAO = sDtFab
            strLote.sNRO_MOVIMENTACAO = sNroMov
            strLote.sDTA_MOVIMENTACAO = sDtaMov
            _oCommand.CommandText = ComandoClass.SelectLote(strLote, oData.DToS(CDate(drEmpresa("DTA_FATURAMENTO"))))
            If _oAdo.GenericReadSql(dt, _oCommand, "TB_LOTE") Then
                If dt.Rows.Count > 0 Then
                    PegaLote = dt
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PegaLote", MessageBoxButtons.OK, MessageBoxIcon.Error)
            PegaLote = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Search run by Enter on an empty lot cell. It uses a separate command on the shared
    ''' connection, so _oCommand.CommandText is left as it was. Errors are wrapped and rethrown for
    ''' the caller's handler to show.
    ''' </summary>
    Private Sub PesquisaLote()
        Dim iLinha As Integer = 0
        Dim dt As New DataTable
        Dim oCommand As New GenericCommand
        Dim drLote As DataRow = Nothing
        Try
            Dim iColuna As Integer = LoteDataGridView.CurrentCell.ColumnIndex
            iLinha = LoteDataGridView.CurrentRow.Index
            If iColuna = 0 Then
                ' Runs only when both the stored value and the value being edited are empty, so a
                ' lot that is being typed is not replaced.
                If LoteDataGridView.Rows(iLinha).Cells(0).Value = String.Empty OrElse _
                    LoteDataGridView.Rows(iLinha).Cells(0).EditedFormattedValue = String.Empty Then
                    'LOTE
                    oCommand.CommandText = ComandoClass.Lote(_drProduto("COD_PRODUTO"), ProPublicas.sCodLoja)
                    oCommand.Connection = _oCommand.Connection
                    If _oAdo.GenericReadSql(dt, oCommand, "Lote") Then
                        If dt.Rows.Count > 0 Then
                            ' With a single lot, only the lot number is filled in and focus stays
                            ' where it was. With several, the user's choice also fills the
                            ' movement number and date and moves focus to the quantity.
                            If dt.Rows.Count = 1 Then
                                LoteDataGridView.Rows(iLinha).Cells(0).Value = dt.Rows(0)("NRO_LOTE").ToString
                            Else
                                _oBrowser = New FormbrowsePrd
                                drLote = _oBrowser.BrowseTable(dt, "Lote", "C1", False, False, False, True)
                                If drLote IsNot Nothing Then
                                    Me.LoteDataGridView.Rows(iLinha).Cells(0).Value = drLote("NRO_LOTE").ToString
                                    Me.LoteDataGridView.Rows(iLinha).Cells(4).Value = drLote("NRO_MOVIMENTACAO").ToString
                                    Me.LoteDataGridView.Rows(iLinha).Cells(5).Value = _oData.DToST(drLote("DTA_MOVIMENTACAO"))
                                    Me.LoteDataGridView.Rows(iLinha).Cells(1).Selected = True
                                    LoteDataGridView.CurrentCell = LoteDataGridView.Rows(iLinha).Cells(1)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro PesquisaLote" & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Closes the form after a successful F12. Any exception during closing is shown instead of
    ''' propagating.
    ''' </summary>
    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Enter moves focus along a fixed chain: prescription, then daily use, then the lot grid or
    ''' F12; injected quantity, then route, then F12. Each field is normalized and formatted before
    ''' focus leaves it.
    ''' </summary>
    Private Sub Enter_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _
                                        QtdReceitaTextBox.KeyDown, UtilizaDiaTextBox.KeyDown,
                                        QtdAplicadaTextBox.KeyDown, ViaAplicacaoComboBox.KeyDown
        Dim sAux As Object
        Try
            If e.KeyValue = Keys.Enter Then
                ' Late-bound access to the sender's Name. The branches below compare against the
                ' upper-cased control names.
                sAux = sender.name.toupper
                If sAux = "UTILIZADIATEXTBOX" Then
                    If UtilizaDiaTextBox.Text.Trim = String.Empty OrElse Not IsNumeric(UtilizaDiaTextBox.Text.Trim) Then
                        UtilizaDiaTextBox.Text = "0"
                    End If
                    UtilizaDiaTextBox.Text = objAUX.FormatDec(UtilizaDiaTextBox.Text, ProPublicas.iCasasQtd, True)
                    If LoteDataGridView.Enabled Then
                        ' With the grid enabled, focus goes to its first lot cell; otherwise it
                        ' goes to F12.
                        LoteDataGridView.CurrentCell.Selected = False
                        LoteDataGridView.Select()
                        LoteDataGridView.Focus()
                        LoteDataGridView.Rows(0).Cells(0).Selected = True
                    Else
                        F12Button.Select()
                    End If
                ElseIf sAux = "QTDRECEITATEXTBOX" Then
                    ' An empty or non-numeric prescription quantity falls back to the acquired
                    ' quantity shown on the form.
                    If QtdReceitaTextBox.Text.Trim = String.Empty OrElse Not IsNumeric(QtdReceitaTextBox.Text.Trim) Then
                        QtdReceitaTextBox.Text = QtdAdquiridaTextBox.Text
                    End If
                    QtdReceitaTextBox.Text = objAUX.FormatDec(QtdReceitaTextBox.Text, ProPublicas.iCasasQtd, True)
                    UtilizaDiaTextBox.Select()
                ElseIf sAux = "QTDAPLICADATEXTBOX" Then
                    If QtdAplicadaTextBox.Text.Trim = String.Empty OrElse Not IsNumeric(QtdAplicadaTextBox.Text.Trim) Then
                        QtdAplicadaTextBox.Text = "0"
                    End If
                    QtdAplicadaTextBox.Text = objAUX.FormatDec(QtdAplicadaTextBox.Text, ProPublicas.iCasasQtd, True)
                    ViaAplicacaoComboBox.Select()
                ElseIf sAux = "VIAAPLICACAOCOMBOBOX" Then
                    F12Button.Select()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' F9 and Escape go to the abandon handler and F12 to the confirm handler. The button is
    ''' selected first so its own Validated and leave events run before the action.
    ''' </summary>
    Private Sub FormDuracao_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9, Keys.Escape
                    F9Button.Select()
                    Call F9Button_Click(sender, New System.EventArgs)
                Case Keys.F12
                    F12Button.Select()
                    Call F12Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormDuracao_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Every key typed into the injected quantity and daily use boxes goes through FormatVal.Valor
    ''' with the configured number of quantity decimals.
    ''' </summary>
    Private Sub Qtd_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles QtdAplicadaTextBox.KeyPress, UtilizaDiaTextBox.KeyPress
        Try
            FormatVal.Valor(e, sender, False, ProPublicas.iCasasQtd)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Qtd_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' A blank injected quantity becomes 0. A value above the acquired quantity is reset to 0 with
    ''' a message, and the result is always reformatted.
    ''' </summary>
    Private Sub QtdAplicadaTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles QtdAplicadaTextBox.Validated
        Try
            If Trim(Me.QtdAplicadaTextBox.Text) = String.Empty Then
                Me.QtdAplicadaTextBox.Text = 0
            End If
            If Convert.ToDecimal(QtdAplicadaTextBox.Text) > Convert.ToDecimal(QtdAdquiridaTextBox.Text) Then
                MessageBox.Show(Me, "Quantidade Aplicada Não Deve Ser" & vbNewLine & "Maior que Quantidade Adquirida.", "Atenção",
                                MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                QtdAplicadaTextBox.Text = 0
            End If
            QtdAplicadaTextBox.Text = objAUX.FormatDec(QtdAplicadaTextBox.Text, ProPublicas.iCasasQtd, True)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro QtdAplicadaTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Both checks only ask for confirmation. Declining refocuses and selects the box but keeps the
    ''' typed value.
    ''' </summary>
    Private Sub QtdReceitaTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                                            Handles QtdReceitaTextBox.Validated
        Try
            ' The first check runs only when _strDuracao already holds a prescription quantity
            ' above 0, such as one saved earlier, and compares the box with it.
            If _strDuracao.dQtdReceita > 0 AndAlso
                        Convert.ToDecimal(_strDuracao.dQtdReceita) <> Convert.ToDecimal(QtdReceitaTextBox.Text) Then
                If MessageBox.Show(Me, "Quantidade Adquirida Difere da Quantidade da Receita. Confirma ?",
                                   "Atenção", MessageBoxButtons.YesNo,
                                   MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                    QtdReceitaTextBox.Select()
                    QtdReceitaTextBox.SelectAll()
                    Exit Sub
                End If
            End If
            ' For controlled products, the box is compared with the product's registered
            ' QTD_PADRAO.
            If Me._drProduto("FLAG_CONTROLE") = "S" AndAlso
                    Convert.ToDecimal(QtdReceitaTextBox.Text) <> Me._drProduto("QTD_PADRAO") Then
                If MessageBox.Show(Me, "Quantidade Adquirida Difere da Quantidade" & vbNewLine &
                                        " Habitual do Produto Cadastrada. Confirma ?",
                                   "Atenção", MessageBoxButtons.YesNo,
                                   MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                    QtdReceitaTextBox.Select()
                    QtdReceitaTextBox.SelectAll()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro QtdReceitaTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Duration in days = acquired quantity / daily use. For gotas products the daily use is
    ''' divided by 20 first. For example, 30 acquired with 40 typed gives 40 / 20 = 2 and a duration
    ''' of 15; without gotas, typing 2 gives 15.
    ''' </summary>
    Private Sub UtilizaDiaTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles UtilizaDiaTextBox.Validated
        Dim dDias As Decimal = 0
        Dim dDuracao As Decimal = 0
        Dim dQtdAdquirida As Decimal = 0
        Try
            If UtilizaDiaTextBox.Text.Trim = String.Empty Then
                UtilizaDiaTextBox.Text = "0"
            End If
            dQtdAdquirida = CDec(QtdAdquiridaTextBox.Text)
            If _bGotas Then
                dDias = Convert.ToDecimal(UtilizaDiaTextBox.Text) / 20
            Else
                dDias = Convert.ToDecimal(UtilizaDiaTextBox.Text)
            End If
            ' A daily use of 0 leaves the duration box unchanged, which avoids dividing by zero.
            If dDias > 0 Then
                dDuracao = Convert.ToDecimal(QtdAdquiridaTextBox.Text) / dDias
                If dDuracao > 0 Then
                    DuracaoTextBox.Text = objAUX.FormatDec(dDuracao, ProPublicas.iCasasQtd, True)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro UtilizaDiaTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Reformats the quantity cell through a scratch TextBox when the cell is left. It resets the
    ''' typing state so that the first key in the next cell replaces its content.
    ''' </summary>
    Private Sub LoteDataGridView_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles LoteDataGridView.CellLeave
        Dim sAux As New TextBox
        Try
            Dim iLinha As Integer = LoteDataGridView.CurrentCell.RowIndex

            Dim iColuna As Integer = LoteDataGridView.CurrentCell.ColumnIndex

            sAux.Text = LoteDataGridView.Rows(iLinha).Cells(iColuna).Value
            Select Case iColuna
                Case Lote.NRO_LOTE
                Case Lote.QTD_PEDIDO
                    If sAux.Text <> String.Empty Then
                        FormatVal.Valor(Nothing, sAux, True, ProPublicas.iCasasQtd)
                        LoteDataGridView.Rows(iLinha).Cells(iColuna).Value = sAux.Text
                    End If
            End Select
            _bSel = True
            _iPosicao = 0
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LoteDataGridView_CellLeave", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Fills in or checks the current cell after editing, then runs a pass over the whole grid that
    ''' blanks rows pushing the total above the ordered quantity.
    ''' </summary>
    Private Sub LoteDataGridView_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles LoteDataGridView.CellValidated
        Dim iLinha As Integer = 0
        Dim iColuna As Integer = 0
        Dim dQtdPedido As Decimal = 0
        Dim dt As New DataTable
        Dim sLote As String = String.Empty
        Dim sDtaVenc As String = String.Empty
        Dim sDtaFab As String = String.Empty
        Dim sNroMov As String = String.Empty
        Dim sDtaMov As String = String.Empty
        Dim drLote As DataRow = Nothing
        Try
            iLinha = LoteDataGridView.CurrentRow.Index
            iColuna = LoteDataGridView.CurrentCell.ColumnIndex
            With LoteDataGridView.Rows(iLinha)
                ' Acts only on an enabled grid whose current cell is selected. Cells whose
                ' selection was cleared in code skip this part, but they still go through the
                ' total pass below.
                If LoteDataGridView.Enabled AndAlso LoteDataGridView.CurrentRow.Cells(iColuna).Selected Then
                    If iColuna = Lote.NRO_LOTE Then
                        'LOTE
                        If Convert.ToString(.Cells(Lote.NRO_LOTE).Value).Trim <> String.Empty Then
                            sLote = .Cells(Lote.NRO_LOTE).Value.TRIM.TOUPPER
                            ' Only the lot number is used as the filter, so a lot with several
                            ' movements gives several rows and opens the browser.
                            dt = PegaLote(sLote, sDtaVenc, sDtaFab, sNroMov, sDtaMov)
                            If dt.Rows.Count > 0 Then
                                If dt.Rows.Count = 1 Then
                                    drLote = dt.Rows(0)
                                Else
                                    _oBrowser = New FormbrowsePrd
                                    drLote = _oBrowser.BrowseTable(dt, "Lote", "C1", False, False, , True)

                                End If
                                ' Cancelling the browser clears the lot cells and stops, which
                                ' also skips the total pass.
                                If drLote IsNot Nothing Then
                                    .Cells(Lote.NRO_LOTE).Value = sLote
                                    .Cells(Lote.DTA_VENCIMENTO).Value = _oData.DToS(drLote("DTA_VENCIMENTO"))
                                    .Cells(Lote.DTA_FABRICACAO).Value = _oData.DToS(drLote("DTA_FABRICACAO"))
                                    .Cells(Lote.NRO_MOVIMENTACAO).Value = drLote("NRO_MOVIMENTACAO")
                                    .Cells(Lote.DTA_MOVIMENTACAO).Value = _oData.DToST(drLote("DTA_MOVIMENTACAO"))
                                Else
                                    .Cells(Lote.NRO_LOTE).Value = String.Empty
                                    .Cells(Lote.DTA_VENCIMENTO).Value = String.Empty
                                    .Cells(Lote.DTA_FABRICACAO).Value = String.Empty
                                    .Cells(Lote.NRO_MOVIMENTACAO).Value = String.Empty
                                    .Cells(Lote.DTA_MOVIMENTACAO).Value = String.Empty
                                    Exit Sub
                                End If
                                If Not .Cells(Lote.QTD_PEDIDO).Value Is Nothing AndAlso Convert.ToString(.Cells(Lote.QTD_PEDIDO).Value).Trim <> String.Empty AndAlso _
                                    .Cells(Lote.QTD_PEDIDO).Value > 0 Then
                                    dQtdPedido = .Cells(Lote.QTD_PEDIDO).Value
                                End If
                                ' With an ordered quantity above 1, a row whose quantity exceeds
                                ' the lot's stock gets a warning only; the value is kept.
                                If _strDuracao.dQtdPedido > 1 Then
                                    If drLote("QTA_LOTE") < dQtdPedido Then
                                        MessageBox.Show(Me, "Quantidade Informada (" & objAUX.FormatDec(dQtdPedido, ProPublicas.iCasasQtd, True) &
                                                            ") Maior Quantidade do Lote (" & _
                                                            objAUX.FormatDec(drLote("QTA_LOTE"), ProPublicas.iCasasQtd, True) & ")!",
                                                        "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    End If
                                End If
                            Else
                                ' A lot that is not found in stock is kept if the user confirms.
                                ' Declining clears it and returns focus to the lot cell.
                                If MessageBox.Show(Me, "Lote Informado Não Localizado. Confima Mesmo Assim ?  ",
                                            "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                                    LoteDataGridView.CurrentRow.Cells(Lote.NRO_LOTE).Value = String.Empty
                                    LoteDataGridView.CurrentRow.Cells(Lote.NRO_LOTE).Selected = True
                                    LoteDataGridView.CurrentCell = LoteDataGridView.CurrentRow.Cells(Lote.NRO_LOTE)
                                    Exit Sub
                                End If
                            End If
                        End If
                    Else
                        If Not .Cells(Lote.QTD_PEDIDO).Value Is Nothing AndAlso Convert.ToString(.Cells(Lote.QTD_PEDIDO).Value).Trim <> String.Empty AndAlso _
                            .Cells(Lote.QTD_PEDIDO).Value > 0 Then
                            ' In single-lot mode, a quantity below the ordered quantity is
                            ' replaced by the full ordered quantity, because the whole order must
                            ' come from this one lot.
                            If _bLoteUnico AndAlso Me.LoteDataGridView.Rows(iLinha).Cells(Lote.QTD_PEDIDO).Value < _strDuracao.dQtdPedido Then
                                MessageBox.Show(Me, "Função Não Permite Digitação de Lotes Diferente!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                .Cells(Lote.QTD_PEDIDO).Value = _strDuracao.dQtdPedido
                                Me.LoteDataGridView.Rows(iLinha).Cells(Lote.QTD_PEDIDO).Value = objAUX.FormatDec(Me.LoteDataGridView.Rows(iLinha).Cells(Lote.QTD_PEDIDO).Value, ProPublicas.iCasasQtd, True)
                                Exit Sub
                            End If
                            sLote = Convert.ToString(.Cells(Lote.NRO_LOTE).Value).Trim
                            sDtaVenc = .Cells(Lote.DTA_VENCIMENTO).Value
                            sDtaFab = .Cells(Lote.DTA_FABRICACAO).Value
                            sNroMov = .Cells(Lote.NRO_MOVIMENTACAO).Value
                            sDtaMov = .Cells(Lote.DTA_MOVIMENTACAO).Value
                            If sLote <> "" Then
                                dt = PegaLote(sLote, sDtaVenc, sDtaFab, sNroMov, sDtaMov)
                                ' A row's quantity is capped at the ordered quantity before the
                                ' stock check. For example, 7 typed on an order of 5 becomes 5.
                                If .Cells(Lote.QTD_PEDIDO).Value > _strDuracao.dQtdPedido Then
                                    .Cells(Lote.QTD_PEDIDO).Value = _strDuracao.dQtdPedido
                                End If
                                dQtdPedido = .Cells(Lote.QTD_PEDIDO).Value
                                If dt.Rows.Count > 0 Then
                                    If _strDuracao.dQtdPedido > 1 Then
                                        If dt.Rows(0)("QTA_LOTE") < dQtdPedido Then
                                            MessageBox.Show(Me, "Quantidade Informada (" & objAUX.FormatDec(dQtdPedido, ProPublicas.iCasasQtd, True) &
                                                            ") Maior Quantidade do Lote (" & _
                                                            objAUX.FormatDec(dt.Rows(0)("QTA_LOTE"), ProPublicas.iCasasQtd, True) & ")!",
                                                            "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        End If
                                    End If
                                End If
                                .Cells(Lote.QTD_PEDIDO).Value = objAUX.FormatDec(.Cells(Lote.QTD_PEDIDO).Value, ProPublicas.iCasasQtd, True)
                            Else
                                ' A quantity typed without a lot is cleared.
                                .Cells(Lote.QTD_PEDIDO).Value = String.Empty
                            End If
                        End If
                    End If
                End If
            End With
            dQtdPedido = 0
            Dim iTotal As Integer = LoteDataGridView.Rows.Count

            ' Running total in row order. A row whose quantity would push the total above the
            ' ordered quantity loses both its quantity and its lot. For example, with an order of
            ' 5, rows of 3 and 3 keep the first and blank the second.
            For iLinha = 0 To Me.LoteDataGridView.Rows.Count - 1
                With Me.LoteDataGridView.Rows(iLinha)
                    If Not .Cells(Lote.QTD_PEDIDO).Value Is Nothing AndAlso Convert.ToString(.Cells(Lote.QTD_PEDIDO).Value).Trim <> String.Empty AndAlso _
                        .Cells(Lote.QTD_PEDIDO).Value > 0 Then
                        dQtdPedido += .Cells(Lote.QTD_PEDIDO).Value
                        If dQtdPedido > _strDuracao.dQtdPedido Then
                            dQtdPedido -= .Cells(Lote.QTD_PEDIDO).Value
                            .Cells(Lote.QTD_PEDIDO).Value = String.Empty
                            .Cells(Lote.NRO_LOTE).Value = String.Empty
                        End If
                    End If
                End With
            Next iLinha
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LoteDataGridView_CellValidated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter drives lot entry and Delete edits the current cell by hand. dQtd is first computed as
    ''' the total of rows that have both a lot and a quantity.
    ''' </summary>
    Private Sub LoteDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles LoteDataGridView.KeyDown
        Dim iLinha As Integer
        Dim iColuna As Integer
        Dim dQtd As Decimal
        Dim sLetra As String = String.Empty
        Dim sAux As New TextBox
        Try
            If e.KeyValue = Keys.Enter Then
                iLinha = LoteDataGridView.CurrentCell.RowIndex
                iColuna = LoteDataGridView.CurrentCell.ColumnIndex
                For iReg As Integer = 0 To LoteDataGridView.RowCount - 1
                    With LoteDataGridView.Rows(iReg)
                        ' Cells compared with String.Empty; a Nothing value counts as empty in VB,
                        ' so rows never filled in are left out of the total.
                        If .Cells(Lote.NRO_LOTE).Value <> String.Empty AndAlso .Cells(Lote.QTD_PEDIDO).Value <> String.Empty Then
                            dQtd += Convert.ToDecimal(.Cells(Lote.QTD_PEDIDO).Value)
                        End If
                    End With
                Next iReg
                If iColuna = Lote.NRO_LOTE Then
                    ' An empty lot cell starts a search only while the lot rows still do not cover
                    ' the ordered quantity. A lot found this way with no quantity gets 1 by
                    ' default.
                    If LoteDataGridView.Rows(iLinha).Cells(iColuna).Value = String.Empty AndAlso dQtd < _strDuracao.dQtdPedido Then
                        PesquisaLote()
                        If LoteDataGridView.Rows(iLinha).Cells(Lote.NRO_LOTE).Value <> String.Empty AndAlso _
                                LoteDataGridView.Rows(iLinha).Cells(Lote.QTD_PEDIDO).Value = String.Empty Then
                            LoteDataGridView.Rows(iLinha).Cells(Lote.QTD_PEDIDO).Value = objAUX.FormatDec("1", ProPublicas.iCasasQtd, True)
                        End If
                    End If
                    LoteDataGridView.CurrentCell = LoteDataGridView.Rows(iLinha).Cells(1)
                    ' If the lot is still empty and the quantity is not yet covered, focus goes
                    ' back to the lot cell instead of staying on the quantity.
                    If LoteDataGridView.Rows(iLinha).Cells(Lote.NRO_LOTE).Value = String.Empty Then
                        If dQtd < _strDuracao.dQtdPedido Then
                            LoteDataGridView.Rows(iLinha).Cells(Lote.NRO_LOTE).Selected = True
                            LoteDataGridView.CurrentCell = LoteDataGridView.Rows(iLinha).Cells(Lote.NRO_LOTE)
                        End If
                    End If
                ElseIf iLinha < LoteDataGridView.RowCount - 1 Then
                    LoteDataGridView.CurrentCell = LoteDataGridView.Rows(iLinha + 1).Cells(0)
                Else
                    ' On the last row, a complete row whose total is still below the ordered
                    ' quantity adds a new empty row for the next lot. For example, an order of 3
                    ' with one row of 2 adds a row. Otherwise focus leaves the grid.
                    If LoteDataGridView.Rows(iLinha).Cells(Lote.NRO_LOTE).Value <> String.Empty AndAlso _
                       LoteDataGridView.Rows(iLinha).Cells(Lote.QTD_PEDIDO).Value <> String.Empty AndAlso dQtd < _strDuracao.dQtdPedido Then
                        LoteDataGridView.Rows.Add()
                        LoteDataGridView.CurrentCell = LoteDataGridView.Rows(LoteDataGridView.Rows.Count - 1).Cells(Lote.NRO_LOTE)
                    ElseIf Me.QtdAplicadaTextBox.Enabled Then
                        Me.QtdAplicadaTextBox.Select()
                    Else
                        Me.F12Button.Select()
                    End If
                End If
                ' Marking the key handled suppresses the grid's own Enter move to the next row, so
                ' focus ends where the code placed it.
                e.Handled = True
            ElseIf e.KeyValue = Keys.Delete Then
                iLinha = LoteDataGridView.CurrentCell.RowIndex
                iColuna = LoteDataGridView.CurrentCell.ColumnIndex
                If iColuna = Lote.NRO_LOTE Then
                    ' On a fresh cell Delete clears the lot. After typing it removes the last
                    ' character, and removing the only character leaves it empty.
                    If _bSel Or _iPosicao = 0 Then
                        sLetra = String.Empty
                    Else
                        sLetra = LoteDataGridView.CurrentRow.Cells(iColuna).Value
                        If sLetra.Length = 1 Then
                            sLetra = String.Empty
                        ElseIf sLetra.Length > 1 Then
                            sLetra = sLetra.Substring(0, sLetra.Length - 1)
                        End If
                    End If
                    LoteDataGridView.CurrentRow.Cells(iColuna).Value = sLetra
                ElseIf iColuna = Lote.QTD_PEDIDO Then
                    sAux.Text = LoteDataGridView.CurrentRow.Cells(iColuna).Value
                    sAux.SelectionStart = _iPosicao
                    If _bSel Or _iPosicao = 0 Then
                        If Not LoteDataGridView.CurrentRow.Cells(iColuna).Value Is Nothing Then
                            sAux.SelectAll()
                        End If
                        _bSel = False
                        _iPosicao += 1
                    End If
                    ' Delete in the quantity cell is sent to FormatVal.Valor as a Backspace on a
                    ' scratch TextBox holding the cell text. On a fresh cell the whole text is
                    ' selected first.
                    Dim e_ As New System.Windows.Forms.KeyPressEventArgs(Chr(Keys.Back))
                    FormatVal.Valor(e_, sAux, False, ProPublicas.iCasasQtd)
                    LoteDataGridView.CurrentRow.Cells(iColuna).Value = sAux.Text
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LoteDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Handles typing directly into grid cells. Quantity cells accept digits, Backspace and char
    ''' 127, passed through FormatVal.Valor. Lot cells accept letters, digits, Backspace and char
    ''' 127. All other keys are ignored.
    ''' </summary>
    Private Sub LoteDataGridView_KeyPress(sender As Object, e As KeyPressEventArgs) Handles LoteDataGridView.KeyPress
        Dim iLinha As Integer
        Dim iColuna As Integer
        Dim sAux As New TextBox
        Dim sLetra As String
        Try
            iColuna = LoteDataGridView.CurrentCell.ColumnIndex
            iLinha = LoteDataGridView.CurrentRow.Index

            If iColuna = Lote.QTD_PEDIDO Then
                If Char.IsNumber(e.KeyChar) OrElse
                        e.KeyChar = ChrW(Keys.Back) OrElse
                            e.KeyChar = ChrW(127) Then
                    sAux.Text = LoteDataGridView.CurrentRow.Cells(iColuna).Value
                    sAux.SelectionStart = _iPosicao
                    ' For the first key in a fresh cell, all existing text is selected so the
                    ' formatter replaces it. Later keys edit at position _iPosicao.
                    If _bSel Or _iPosicao = 0 Then
                        If Not LoteDataGridView.CurrentRow.Cells(iColuna).Value Is Nothing Then
                            sAux.SelectAll()
                        End If
                        _bSel = False
                        _iPosicao += 1
                    End If
                    FormatVal.Valor(e, sAux, False, ProPublicas.iCasasQtd)
                    LoteDataGridView.CurrentRow.Cells(iColuna).Value = sAux.Text
                End If
            ElseIf iColuna = Lote.NRO_LOTE Then
                If Char.IsLetter(e.KeyChar) OrElse Char.IsNumber(e.KeyChar) OrElse
                    e.KeyChar = ChrW(Keys.Back) OrElse
                    e.KeyChar = ChrW(127) Then
                    ' The first letter or digit in a fresh lot cell starts a new value, and a
                    ' first Backspace leaves the cell empty. After that, characters are appended
                    ' and Backspace or 127 removes the last one.
                    If _bSel Or _iPosicao = 0 Then
                        sLetra = String.Empty
                        If Not Char.IsControl(e.KeyChar) Then
                            sLetra &= e.KeyChar
                        End If
                        _bSel = False
                        _iPosicao += 1
                    Else
                        sLetra = LoteDataGridView.CurrentRow.Cells(iColuna).Value
                        If Char.IsControl(e.KeyChar) Then
                            If e.KeyChar = ChrW(Keys.Back) OrElse
                                e.KeyChar = ChrW(127) Then
                                If sLetra.Length = 1 Then
                                    sLetra = String.Empty
                                ElseIf sLetra.Length > 1 Then
                                    sLetra = sLetra.Substring(0, sLetra.Length - 1)
                                End If
                            End If
                        Else
                            sLetra &= e.KeyChar
                        End If
                    End If
                    LoteDataGridView.CurrentRow.Cells(iColuna).Value = sLetra
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LoteDataGridView_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
