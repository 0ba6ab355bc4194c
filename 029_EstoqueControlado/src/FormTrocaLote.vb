' Collects how the order quantity from _drAux is split across one or more lots, typed into a grid
' with two visible columns, and hands the split back in _dtLoteResultado. Each typed key goes
' through KeyPress, which writes it straight into the cell. Enter, or Right on a filled lot cell,
' runs Valida: it looks the lot up in dtTrocaLote, checks the quantity against the lot's stock and
' the order quantity, and adds rows until they total the order quantity, which enables F12.
' F12_Click confirms, checks the total against _dQtdPed, copies the rows into a new result table
' and closes; F9 and Esc close without filling it. Every handler rethrows with its own name
' prefixed to the message.
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Almevik

Public Class FormTrocaLote

#Region "Variaveis"
    ''' <summary>
    ''' Set only through Sair, and read by F12_Click, which builds no result once it is True.
    ''' </summary>
    Public _bSair As Boolean = False
    ''' <summary>
    ''' Set True only when the form is closed with Esc.
    ''' </summary>
    Public _bEsc As Boolean = False
    ''' <summary>
    ''' Source row read at load: QTD_PEDIDO gives the quantity to split and NRO_LOTE the current
    ''' lot; when it is Nothing, Load builds no grid.
    ''' </summary>
    Public _drAux As DataRow
    ''' <summary>
    ''' Lots available for the choice, filtered by NRO_LOTE in Valida, which reads QTA_LOTE (stock)
    ''' and STATUS_LOTE from the matching row.
    ''' </summary>
    Public dtTrocaLote As New DataTable
    ''' <summary>
    ''' Holds the empty DesenhaDataTable layout after load; F12_Click replaces it with the
    ''' DesenhaTableLote layout and one row per grid row.
    ''' </summary>
    Public _dtLoteResultado As New DataTable
    ''' <summary>
    ''' Target total checked by VerificaQtd at confirmation, separate from _dQtd, which Valida uses
    ''' while typing.
    ''' </summary>
    Public _dQtdPed As Decimal
    ''' <summary>
    ''' Shared between Valida's two branches: the lot branch only sets it, and the quantity branch
    ''' clears it first and then sets it again. It is written to the EXISTE cell, and a confirmed
    ''' inactive lot ends up False here.
    ''' </summary>
    Dim _bExiste As Boolean
    Dim _bContinua As Boolean
    ''' <summary>
    ''' Order quantity from QTD_PEDIDO: the most any single row may hold, and the total the rows
    ''' must reach before F12 is enabled.
    ''' </summary>
    Dim _dQtd As Decimal
    Dim _sLoteAtual As String
    ''' <summary>
    ''' Each value is the index of the grid column that DesenhaLoteGridView adds at that position,
    ''' so the enum and the column order must change together.
    ''' </summary>
    Enum GRID_LOTE
        NRO_LOTE
        QUANTIDADE
        STATUS
        DTA_VENCIMENTO
        QTA_LOTE
        ZEROU
        EXISTE
        NOVO
    End Enum
#End Region

    Private Sub F9_Click(sender As Object, e As EventArgs) Handles F9.Click
        Try
            Sair(True)
        Catch ex As Exception
            Throw New Exception("F9_Click -" & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub F12_Click(sender As Object, e As EventArgs) Handles F12.Click
        Try
            ' The Enabled flag blocks a second run while the dialogs below are open, and it stops
            ' the F12 key from acting before Valida has enabled the button.
            If F12.Enabled Then
                F12.Enabled = False
                If Not _bSair Then
                    ' The result is rebuilt on every confirmed attempt, so a refused attempt
                    ' (total mismatch) leaves an empty table with the LOTE_2 layout.
                    _dtLoteResultado = New DataTable
                    _dtLoteResultado = DesenhaTableLote()
                    If MessageBox.Show(Me, "Confirma Atualização de Lote ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        If VerificaQtd() Then
                            ' Copies every grid row, including any empty trailing row, in grid
                            ' order; the ISEQ column is left unset.
                            For nX As Integer = 0 To LoteDataGridView.Rows.Count - 1
                                With LoteDataGridView.Rows(nX)
                                    ' Rows that Valida never finished have no NOVO flag; the first
                                    ' row is marked "N" and every later row "S", the same rule
                                    ' Valida uses.
                                    If .Cells(GRID_LOTE.NOVO).Value Is Nothing Then
                                        If nX > 0 Then
                                            .Cells(GRID_LOTE.NOVO).Value = "S"
                                        Else
                                            .Cells(GRID_LOTE.NOVO).Value = "N"
                                        End If
                                    End If
                                    _dtLoteResultado.Rows.Add(.Cells(GRID_LOTE.NRO_LOTE).Value, .Cells(GRID_LOTE.QUANTIDADE).Value, .Cells(GRID_LOTE.ZEROU).Value, .Cells(GRID_LOTE.EXISTE).Value, .Cells(GRID_LOTE.NOVO).Value)
                                End With
                            Next
                            Sair(True)
                        Else
                            MessageBox.Show(Me, "Quantidade informada Diferente da Quantidade Movimentada!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    End If
                End If
                ' Reached after Sair has already closed the form on success, and also when the
                ' user answers No or the totals differ, so the button stays usable.
                F12.Enabled = True
            End If
        Catch ex As Exception
            F12.Enabled = True
            Throw New Exception("F12_Click -" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Layout given to _dtLoteResultado at load. F12_Click replaces it with DesenhaTableLote, so
    ''' this layout lasts only when the form closes without confirmation.
    ''' </summary>
    Protected Function DesenhaDataTable() As DataTable
        Try
            DesenhaDataTable = New DataTable
            With DesenhaDataTable
                .TableName = "Lote"
                With .Columns
                    .Add("COD_LOJA")
                    .Add("COD_PRODUTO")
                    .Add("NRO_MOVIMENTACAO")
                    .Add("DTA_MOVIMENTACAO")
                    .Add("IDE_SEQFIS")
                    .Add("NRO_LOTE")
                    .Add("QTD_PEDIDO")
                End With
            End With
        Catch ex As Exception
            Throw New Exception("DesenhaDataTable -" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Adds the eight columns in GRID_LOTE order so that the enum values work as column indexes.
    ''' Only lot and quantity are visible; the rest carry per-row state for F12_Click. It ends with
    ''' one empty row to type into.
    ''' </summary>
    Private Sub DesenhaLoteGridView()
        Try
            With LoteDataGridView
                .Columns.Add("LOTE", "LOTE")
                .Columns("LOTE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns("LOTE").Width = 100
                .Columns("LOTE").Visible = True

                .Columns.Add("QUANTIDADE", "QUANTIDADE")
                .Columns("QUANTIDADE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns("QUANTIDADE").Width = 85
                .Columns("QUANTIDADE").Visible = True

                .Columns.Add("STATUS", "STATUS")
                .Columns("STATUS").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns("STATUS").Width = 120
                .Columns("STATUS").Visible = False

                .Columns.Add("DTA_VENCIMENTO", "DTA_VENCIMENTO")
                .Columns("DTA_VENCIMENTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns("DTA_VENCIMENTO").Width = 120
                .Columns("DTA_VENCIMENTO").Visible = False

                .Columns.Add("QTA_LOTE", "QTA_LOTE")
                .Columns("QTA_LOTE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns("QTA_LOTE").Width = 120
                .Columns("QTA_LOTE").Visible = False

                .Columns.Add("ZEROU", "ZEROU")
                .Columns("ZEROU").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns("ZEROU").Width = 120
                .Columns("ZEROU").Visible = False

                .Columns.Add("EXISTE", "EXISTE")
                .Columns("EXISTE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns("EXISTE").Width = 120
                .Columns("EXISTE").Visible = False

                .Columns.Add("NOVO", "NOVO")
                .Columns("NOVO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns("NOVO").Width = 120
                .Columns("NOVO").Visible = False
            End With
            LoteDataGridView.Rows.Add()
        Catch ex As Exception
            Throw New Exception("DesenhaLote -" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Result layout filled by F12_Click; the first five columns receive NRO_LOTE, QUANTIDADE,
    ''' ZEROU, EXISTE and NOVO from each grid row, in that order.
    ''' </summary>
    Public Function DesenhaTableLote() As DataTable
        Try
            DesenhaTableLote = New DataTable
            With DesenhaTableLote
                .TableName = "LOTE_2"
                With .Columns
                    .Add("NRO_LOTE")
                    .Add("QUANTIDADE")
                    .Add("ZEROU")
                    .Add("EXISTE")
                    .Add("NOVO")
                    .Add("ISEQ")
                End With
            End With
        Catch ex As Exception
            Throw New Exception("DesenhaTableLote -" & vbCrLf & ex.Message)
        End Try
    End Function

    Private Sub FormTrocaLote_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            If _drAux IsNot Nothing Then
                _bContinua = True
                _dtLoteResultado = DesenhaDataTable()
                ' Parsed from the column's string form, so a missing or non-numeric QTD_PEDIDO
                ' raises here and aborts the load.
                _dQtd = Convert.ToDecimal(_drAux("QTD_PEDIDO").ToString)
                _sLoteAtual = _drAux("NRO_LOTE").ToString
                ' Stays disabled until Valida finds that the rows add up exactly to _dQtd.
                F12.Enabled = False
                DesenhaLoteGridView()
                LoteDataGridView.Select()
                ' Puts the caret on the lot cell of the single starting row, where typing begins.
                LoteDataGridView.CurrentCell = LoteDataGridView.Rows(0).Cells(GRID_LOTE.NRO_LOTE)
                LoteDataGridView.Rows(0).Cells("LOTE").Selected = True
            End If
        Catch ex As Exception
            Throw New Exception("FormTrocaLote_Load -" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Every exit path passes True, so _bSair is True after any close made through this method.
    ''' </summary>
    Private Sub Sair(bSair As Boolean)
        Try
            _bSair = bSair
            Me.Close()
        Catch ex As Exception
            Throw New Exception("Sair -" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when the current cell is selected and sits in the lot or quantity column. On the
    ''' lot column it records whether the lot exists and moves to the quantity cell. On the quantity
    ''' column it checks limits, writes the row's flags and then either adds a row, clears the row
    ''' or enables F12, depending on the running total.
    ''' </summary>
    Private Sub Valida()
        Dim ldrs() As DataRow
        Dim dta As DataTable = New DataTable, col As Integer = Nothing, lin As Integer = Nothing
        Dim bExiste As Boolean = Nothing, bOK As Boolean = Nothing, bZerou As Boolean = Nothing
        Dim sNroLote As String = String.Empty, sStatusLote As String = String.Empty
        Dim dQtd As Decimal = Nothing, dQuantidade As Decimal = Nothing
        Try
            col = -1
            lin = -1
            If LoteDataGridView.Enabled Then
                If LoteDataGridView.CurrentCell.ColumnIndex = GRID_LOTE.NRO_LOTE OrElse LoteDataGridView.CurrentCell.ColumnIndex = GRID_LOTE.QUANTIDADE Then
                    If LoteDataGridView.CurrentRow.Cells(LoteDataGridView.CurrentCell.ColumnIndex).Selected Then
                        ldrs = Nothing
                        bExiste = False
                        bOK = False
                        bZerou = False
                        lin = LoteDataGridView.CurrentCell.RowIndex
                        col = LoteDataGridView.CurrentCell.ColumnIndex
                        If col = GRID_LOTE.NRO_LOTE Then
                            With LoteDataGridView.Rows(lin)
                                ' An empty lot cell leaves sNroLote empty, so the cell is set to
                                ' an empty string and the Trim test below keeps the caret on the
                                ' lot cell.
                                If .Cells(GRID_LOTE.NRO_LOTE).Value IsNot Nothing AndAlso .Cells(GRID_LOTE.NRO_LOTE).Value <> String.Empty Then
                                    sNroLote = .Cells(GRID_LOTE.NRO_LOTE).Value
                                    If dtTrocaLote.Rows.Count > 0 Then
                                        ' Single quotes are doubled so that a lot number
                                        ' containing an apostrophe cannot break the Select filter
                                        ' expression.
                                        ldrs = dtTrocaLote.Select("NRO_LOTE = '" & sNroLote.Replace("'", "''") & "'")
                                    End If
                                    If ldrs IsNot Nothing AndAlso ldrs.Length > 0 Then
                                        dta = ldrs.CopyToDataTable
                                    End If
                                    If dta.Rows.Count > 0 Then
                                        bExiste = True
                                        _bExiste = True
                                    End If
                                End If
                                ' bOK is always True here, so the cell is always rewritten
                                ' (upper-cased, EXISTE flag set) whether or not the lot was found.
                                bOK = True

                                If bExiste OrElse bOK Then
                                    .Cells(GRID_LOTE.NRO_LOTE).Value = sNroLote.ToUpper()
                                    .Cells(GRID_LOTE.EXISTE).Value = bExiste
                                    If .Cells(GRID_LOTE.NRO_LOTE).Value.Trim <> String.Empty Then
                                        LoteDataGridView.Select()
                                        LoteDataGridView.CurrentCell = LoteDataGridView.Rows(lin).Cells(GRID_LOTE.QUANTIDADE)
                                        LoteDataGridView.Rows(lin).Cells(GRID_LOTE.QUANTIDADE).Selected = True
                                    End If
                                End If
                            End With
                        ElseIf col = GRID_LOTE.QUANTIDADE Then
                            ' The lookup is repeated because the lot cell may have changed since
                            ' the lot branch ran.
                            _bExiste = False
                            bExiste = False
                            bOK = True
                            sStatusLote = String.Empty
                            With LoteDataGridView.Rows(lin)
                                ' An empty or non-positive quantity skips all the work, so Enter
                                ' on such a cell does nothing.
                                If .Cells(GRID_LOTE.QUANTIDADE).Value IsNot Nothing AndAlso .Cells(GRID_LOTE.QUANTIDADE).Value <> String.Empty AndAlso .Cells(GRID_LOTE.QUANTIDADE).Value > 0 Then
                                    If .Cells(GRID_LOTE.NRO_LOTE).Value IsNot Nothing AndAlso .Cells(GRID_LOTE.NRO_LOTE).Value.ToString.Trim <> String.Empty Then
                                        sNroLote = .Cells(GRID_LOTE.NRO_LOTE).Value
                                        If dtTrocaLote.Rows.Count > 0 Then
                                            ldrs = dtTrocaLote.Select("NRO_LOTE = '" & sNroLote.Replace("'", "''") & "'")
                                        End If
                                        If ldrs IsNot Nothing AndAlso ldrs.Length > 0 Then
                                            dta = ldrs.CopyToDataTable
                                        End If
                                        If dta.Rows.Count > 0 Then
                                            _bExiste = True
                                        End If
                                        If .Cells(GRID_LOTE.QUANTIDADE).Value IsNot Nothing Then dQuantidade = Convert.ToDouble(.Cells(GRID_LOTE.QUANTIDADE).Value)

                                        If _bExiste Then
                                            ' Stock of the matched lot, used below as the per-row
                                            ' limit for a lot other than the current one and to
                                            ' decide ZEROU.
                                            dQtd = Convert.ToDouble(dta.Rows(0).Item("QTA_LOTE").ToString)
                                            sStatusLote = dta.Rows(0).Item("STATUS_LOTE").ToString

                                            ' Status "E" asks for confirmation. On Yes the row is
                                            ' saved with EXISTE False and the stock limit below is
                                            ' skipped; on No the row is left unchanged.
                                            If sStatusLote = "E" Then
                                                bOK = False
                                                If MessageBox.Show(Me, "Esse Lote Está Inativo, Continua?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                                                    bOK = True
                                                    _bExiste = False
                                                Else
                                                    Exit Sub
                                                End If
                                            Else
                                                bOK = True
                                            End If

                                            If bOK Then
                                                ' Re-entering the lot the order already uses is
                                                ' limited only by the order quantity, not by that
                                                ' lot's stock.
                                                If _sLoteAtual.ToUpper() = sNroLote.ToUpper() Then
                                                    If dQuantidade > _dQtd Then
                                                        MessageBox.Show(Me, "Quantidade Informada (" & objAUX.FormatDec(dQuantidade, 0, True) & ") Não Deve Ser Maior Que A De " & objAUX.FormatDec(_dQtd, 0, True) & ") Itens Vendidos !", " Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                                        Exit Sub
                                                    End If
                                                    bExiste = True
                                                Else
                                                    ' Example: lot stock 8, order 10, typed 9: 9 > 8 is
                                                    ' refused here even though 9 ≤ 10.
                                                    If dQuantidade > dQtd AndAlso sStatusLote <> "E" Then
                                                        MessageBox.Show(Me, "Quantidade Informada (" & objAUX.FormatDec(dQuantidade, 0, True) & ") Não Deve Ser Maior Que a Disponivel no Lote (" & objAUX.FormatDec(dQtd, 0, True) & ")!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                                        Exit Sub
                                                    End If
                                                    bExiste = True
                                                End If
                                            End If
                                        Else
                                            ' A lot missing from dtTrocaLote gets no stock check;
                                            ' only the order limit below applies, and dQtd stays
                                            ' zero, so ZEROU cannot become True.
                                            bExiste = True
                                        End If

                                        ' Second limit that every row must pass: a single row may
                                        ' never exceed the order quantity. When it does, bExiste
                                        ' stays False, the row is not written, and the total test
                                        ' below sees this row's quantity alone and takes the
                                        ' over-total branch.
                                        If bExiste Then
                                            bExiste = False
                                            If .Cells(GRID_LOTE.QUANTIDADE).Value IsNot Nothing Then dQuantidade = Convert.ToDouble(.Cells(GRID_LOTE.QUANTIDADE).Value)
                                            If dQuantidade > _dQtd Then
                                                MessageBox.Show(Me, " Quantidade Informada (" & objAUX.FormatDec(dQuantidade, 0, True) & ")  Não Deve Ser Maior Que a De " & objAUX.FormatDec(_dQtd, 0, True) & ") Itens Vendidos !", " Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                            Else
                                                bExiste = True
                                            End If
                                        End If

                                        If bExiste Then
                                            ' ZEROU marks a row that takes the whole stock of a
                                            ' lot other than the current one (case-sensitive
                                            ' compare here, unlike the one above).
                                            If _sLoteAtual <> sNroLote AndAlso dQuantidade = dQtd Then bZerou = True
                                            .Cells(GRID_LOTE.NRO_LOTE).Value = sNroLote.ToUpper()
                                            .Cells(GRID_LOTE.QUANTIDADE).Value = dQuantidade
                                            .Cells(GRID_LOTE.ZEROU).Value = bZerou
                                            .Cells(GRID_LOTE.EXISTE).Value = _bExiste
                                            ' The first row counts as the existing lot line ("N"),
                                            ' and every added row is new ("S").
                                            If lin > 0 Then
                                                .Cells(GRID_LOTE.NOVO).Value = "S"
                                            Else
                                                .Cells(GRID_LOTE.NOVO).Value = "N"
                                            End If
                                            dQuantidade = Nothing
                                            ' Sums the quantities of all rows so the total test
                                            ' below sees the whole split, not only the row just
                                            ' entered.
                                            For nX As Integer = 0 To LoteDataGridView.Rows.Count - 1
                                                With LoteDataGridView.Rows(nX)
                                                    If .Cells(GRID_LOTE.QUANTIDADE).Value IsNot Nothing AndAlso .Cells(GRID_LOTE.QUANTIDADE).Value.ToString <> String.Empty AndAlso .Cells(GRID_LOTE.QUANTIDADE).Value > 0 Then
                                                        dQuantidade = dQuantidade + .Cells(GRID_LOTE.QUANTIDADE).Value
                                                    End If
                                                End With
                                            Next
                                        End If

                                        ' Example with _dQtd 10: rows 6 and 3 total 9 and add a
                                        ' row; 6 and 4 total 10 and enable F12; 6 and 5 total 11,
                                        ' which clears the last-entered row.
                                        If dQuantidade < _dQtd AndAlso dQuantidade <> _dQtd Then
                                            LoteDataGridView.Rows.Add()
                                            lin = LoteDataGridView.Rows.Count - 1
                                            LoteDataGridView.CurrentCell = LoteDataGridView.Rows(lin).Cells(GRID_LOTE.NRO_LOTE)
                                            Exit Sub
                                        ElseIf dQuantidade > _dQtd Then
                                            MessageBox.Show(Me, "A Quantidade Deve Totalizar " & _dQtd & ".", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                            ' Clears the row held by the With block (the one being
                                            ' validated), then moves the caret to the last row.
                                            .Cells(GRID_LOTE.NRO_LOTE).Value = String.Empty
                                            .Cells(GRID_LOTE.QUANTIDADE).Value = String.Empty
                                            lin = LoteDataGridView.Rows.Count - 1
                                            LoteDataGridView.CurrentCell = LoteDataGridView.Rows(lin).Cells(GRID_LOTE.NRO_LOTE)
                                            Exit Sub
                                        ElseIf dQuantidade = _dQtd Then
                                            ' The only place F12 gets enabled, so confirmation
                                            ' needs the rows to total exactly _dQtd.
                                            F12.Enabled = True
                                            F12.Focus()
                                            F12.Select()
                                        End If
                                    Else
                                        ' A quantity typed before a lot is discarded.
                                        MessageBox.Show(Me, "Informe um Lote!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                        .Cells(GRID_LOTE.QUANTIDADE).Value = String.Empty
                                    End If
                                End If
                            End With
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Valida -" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds every non-empty quantity cell and compares the sum with _dQtdPed. It returns False when
    ''' the grid has no rows.
    ''' </summary>
    Private Function VerificaQtd() As Boolean
        Dim dQtd As Decimal
        Try
            VerificaQtd = False
            If LoteDataGridView.RowCount > 0 Then
                For nX As Integer = 0 To LoteDataGridView.RowCount - 1
                    With LoteDataGridView.Rows(nX)
                        If .Cells(GRID_LOTE.QUANTIDADE).Value IsNot Nothing AndAlso .Cells(GRID_LOTE.QUANTIDADE).Value.ToString <> String.Empty Then dQtd = dQtd + .Cells(GRID_LOTE.QUANTIDADE).Value
                    End With
                Next
                VerificaQtd = (dQtd = _dQtdPed)
            End If
        Catch ex As Exception
            Throw New Exception("Erro VerificaQtd" & vbCrLf & ex.Message)
        End Try
    End Function

    Private Sub FormTrocaLote_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown, F12.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9
                    F9_Click(sender, New System.EventArgs)
                Case Keys.Escape
                    Sair(True)
                    ' Set after Sair has already requested the close.
                    _bEsc = True
                Case Keys.F12
                    ' Marked handled so the key is not processed further; F12_Click itself ignores
                    ' it while the button is disabled.
                    e.Handled = True
                    F12_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            Throw New Exception("FormTrocaLote_KeyDown -" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Cell values are built key by key here instead of through an editing control. The lot column
    ''' keeps raw text, and other columns go through a temporary TextBox with the caret at the end,
    ''' formatted by FormatVal.Valor using ProPublicas.iCasasVlr.
    ''' </summary>
    Private Sub LoteDataGridView_KeyPress(sender As Object, e As KeyPressEventArgs) Handles LoteDataGridView.KeyPress
        Dim nCol As Integer = -1, nLin As Integer = -1
        Dim mtxt As New TextBox
        Dim sEntrada As String
        Try
            nCol = LoteDataGridView.CurrentCell.ColumnIndex
            nLin = LoteDataGridView.CurrentRow.Index

            If nCol = GRID_LOTE.NRO_LOTE Then
                If LoteDataGridView.Rows(nLin).Cells(nCol).Value Is Nothing Then
                    sEntrada = String.Empty
                Else
                    sEntrada = LoteDataGridView.Rows(nLin).Cells(nCol).Value.ToString()
                End If
                ' Backspace drops the last character and code 127 empties the cell. Other control
                ' keys, Enter among them, leave the text unchanged, though it is still written
                ' back.
                If Char.IsControl(e.KeyChar) Then
                    If (AscW(e.KeyChar) = 8) Then '-- BACKSPACE 
                        If sEntrada.Length > 0 Then
                            sEntrada = sEntrada.Substring(0, sEntrada.Length - 1)
                        End If
                    ElseIf (AscW(e.KeyChar) = 127) Then '-- DELETE                        
                        sEntrada = String.Empty
                    End If

                Else
                    sEntrada += e.KeyChar

                End If
                ' Written on every key, so the cell always shows exactly what has been typed so
                ' far.
                LoteDataGridView.Rows(nLin).Cells(nCol).Value = sEntrada

            Else
                mtxt.Text = LoteDataGridView.Rows(nLin).Cells(nCol).Value
                mtxt.SelectionStart = mtxt.Text.Length
                FormatVal.Valor(e, mtxt, False, ProPublicas.iCasasVlr)
                LoteDataGridView.Rows(nLin).Cells(nCol).Value = mtxt.Text
            End If
        Catch ex As Exception
            Throw New Exception("LoteDataGridView_KeyPress -" & vbCrLf & ex.Message)
        End Try
    End Sub

    ' The grid is edited through KeyPress alone (EditProgrammatically, and nothing calls BeginEdit):
    ' Mono opens an editing box on a typed key all the same, which would take the keys after the first.
    Private Sub LoteDataGridView_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles LoteDataGridView.CellBeginEdit
        e.Cancel = True
    End Sub

    Private Sub LoteDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles LoteDataGridView.KeyDown
        Dim nCol As Integer = -1, nLin As Integer = -1
        Try
            nCol = LoteDataGridView.CurrentCell.ColumnIndex
            nLin = LoteDataGridView.CurrentRow.Index

            Select Case e.KeyValue
                Case Keys.Enter
                    ' Enter is the main trigger for Valida, both to leave the lot cell and to
                    ' commit a quantity.
                    Valida()
                Case Keys.Delete
                    If nCol = GRID_LOTE.NRO_LOTE Then
                        LoteDataGridView.Rows(nLin).Cells(nCol).Value = String.Empty
                    End If
            End Select
            ' Right on a filled lot cell validates it just as Enter does, moving the caret to the
            ' quantity cell.
            If nCol = GRID_LOTE.NRO_LOTE AndAlso e.KeyData() = Keys.Right AndAlso LoteDataGridView.Rows(nLin).Cells(GRID_LOTE.NRO_LOTE).Value <> String.Empty Then
                Valida()
            End If
        Catch ex As Exception
            Throw New Exception("LoteDataGridView_KeyDown -" & vbCrLf & ex.Message)
        End Try
    End Sub
End Class
