' Shows the rows of the source grid `_ProdGrid` so the user can edit, per product, the invoice
' sequence, alternative code, order number and unit, then confirm or abandon. On load,
' `VerDadosInicial` is called for the local connection (only when `_bCheck` is set) and for the
' online connection; the form then builds the grid and an empty `_dtSeq`, and fills the grid with
' alternative and TUSS codes read from the database. F12 copies every grid row into `_dtSeq`,
' sends alternative-code updates and closes with `_bF9` False. F9 closes with `_bF9` True and
' leaves `_dtSeq` without rows. `_dtSeq` and `_bF9` are only written here, never read, so they
' serve as the form's results.
Imports System.Text
Imports System.Windows.Forms
Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.GenericCommand
Public Class FormSequencial
    ''' <summary>
    ''' Initial order number, copied into `PedidoTextBox` on load before the grid is filled so that
    ''' every new row receives it.
    ''' </summary>
    Public _sNroPedido As String = System.String.Empty
    ''' <summary>
    ''' Supplier code used when building alternative-code updates in F12; when empty, no update SQL
    ''' is produced.
    ''' </summary>
    Public _sCodFor As String = System.String.Empty

    ''' <summary>
    ''' Result table, recreated with nine columns in `DesenharGrid` and filled only by F12, with one
    ''' row per grid row in grid order.
    ''' </summary>
    Public _dtSeq As New DataTable
    ''' <summary>
    ''' Source grid; its `COD_PRODUTO`, `DSC_PRODUTO`, `IDE_SEQFIS` and `COD_UNIDADE` cells are read
    ''' by `PreencheGrid`.
    ''' </summary>
    Public _ProdGrid As New DataGridView
    ''' <summary>
    ''' Set by `Sair`: True when the form closes through F9, False through F12 or a failed local
    ''' check.
    ''' </summary>
    Public _bF9 As Boolean
    ''' <summary>
    ''' When True, the local connection is checked on load, used for the grid lookups and also
    ''' receives the F12 updates; otherwise the lookups go to the online connection.
    ''' </summary>
    Public _bCheck As Boolean
    Dim _oComandoLocal As New GenericCommand
    Dim _oComandoOnLine As New GenericCommand
    Dim _oAdo As New GenericSql
    Dim _oMsg As New Auxiliares.FrmShowAlert
    ''' <summary>
    ''' Result of the online connection check on load; F12 executes no SQL at all, local or online,
    ''' unless it is True.
    ''' </summary>
    Dim _bRemoto As Boolean

    ''' <summary>
    ''' Each name is both a grid column name and a `_dtSeq` column name, and the integer values are
    ''' compared with grid column indexes in the KeyPress handler, so the order here must match the
    ''' order of `Columns.Add` in `DesenharGrid`.
    ''' </summary>
    Public Enum colunas As Integer
        COD_PRODUTO
        DSC_PRODUTO
        IDE_SEQFIS
        IDE_SEQNOTA
        COD_ALTERNATIVO
        NRO_PEDIDO
        COD_UNIDADE
    End Enum

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            ' Disabling the button while it runs keeps a key press and a click from running the
            ' close twice; the F9 key reaches this handler through the form's `KeyDown`.
            If F9Button.Enabled = True Then
                F9Button.Enabled = False
                Sair(True)
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            F9Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Confirms the edits: builds the result table and an update batch, executes it, then closes.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim _OSql As New System.Text.StringBuilder
        Dim sPedido As String = System.String.Empty

        Try
            If F12Button.Enabled = True Then
                F12Button.Enabled = False
                For i As Integer = 0 To ProdutoDataGridView.RowCount - 1
                    With ProdutoDataGridView.Rows(i)
                        ' A row's own order number wins; an empty cell falls back to the text box,
                        ' for example row "123" stays "123" while an empty row takes the typed
                        ' "456".
                        If .Cells("NRO_PEDIDO").Value IsNot Nothing AndAlso .Cells("NRO_PEDIDO").Value <> System.String.Empty Then
                            sPedido = CStr(.Cells("NRO_PEDIDO").Value)
                        Else
                            sPedido = PedidoTextBox.Text.Trim
                        End If

                        ' The values follow the `_dtSeq` column order from `DesenharGrid`;
                        ' `NRO_PEDIDO` has CR and LF removed, while `NRO_PEDIDO_TELA` always holds
                        ' the text box value.
                        _dtSeq.Rows.Add(.Cells("COD_PRODUTO").Value _
                            , .Cells("DSC_PRODUTO").Value _
                            , .Cells("IDE_SEQFIS").Value _
                            , .Cells("IDE_SEQNOTA").Value _
                            , .Cells("COD_ALTERNATIVO").Value _
                            , sPedido.Replace(vbCr, "").Replace(vbLf, "") _
                            , .Cells("COD_UNIDADE").Value _
                            , PedidoTextBox.Text.Trim _
                            , .Cells("COD_TUSS").Value)

                        ' Only rows with a non-empty alternative code add an update, each as its
                        ' own line of one batch.
                        If .Cells("COD_ALTERNATIVO").Value IsNot Nothing AndAlso .Cells("COD_ALTERNATIVO").Value <> System.String.Empty Then
                            If _sCodFor <> System.String.Empty Then
                                _OSql.AppendLine(ComandoTxt.UpdateAlternativo(Almevik.ProPublicas.sCodLoja, CStr(.Cells("COD_PRODUTO").Value), CStr(.Cells("COD_ALTERNATIVO").Value), _sCodFor, "A"))
                            End If
                        End If
                    End With
                Next

                ' The batch runs once for all rows; a false `_bRemoto` or an empty batch skips
                ' both executions.
                If _bRemoto = True AndAlso _OSql.ToString <> System.String.Empty Then
                    ' The local database receives the same batch first, only when this form works
                    ' against it.
                    If _bCheck Then
                        _oComandoLocal.CommandText = _OSql.ToString
                        _oAdo.GenericExecSqlNonQuery(_oComandoLocal, True, False, True, True)
                    End If

                    _oComandoOnLine.CommandText = _OSql.ToString
                    _oAdo.GenericExecSqlNonQuery(_oComandoOnLine, True, False, True, True)
                End If
                ' Reached only if both executions did not throw; an exception leaves the form open
                ' with the button re-enabled.
                Sair(False)
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            F12Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Clears and rebuilds the eight grid columns and recreates `_dtSeq`, so it must run before
    ''' `PreencheGrid` adds rows.
    ''' </summary>
    Private Sub DesenharGrid()
        Dim oCol As New DataGridViewTextBoxColumn

        Try
            ProdutoDataGridView.Rows.Clear()
            ProdutoDataGridView.Columns.Clear()

            Dim _oFont As New Font("Arial", 9, FontStyle.Bold)
            ProdutoDataGridView.ColumnHeadersDefaultCellStyle.Font = _oFont

            With ProdutoDataGridView
                .Columns.Add(colunas.COD_PRODUTO.ToString, "CÓDIGO")
                .Columns(colunas.COD_PRODUTO.ToString).Width = 100

                .Columns.Add(colunas.DSC_PRODUTO.ToString, "DESCRIÇÃO")
                .Columns(colunas.DSC_PRODUTO.ToString).Width = 140

                .Columns.Add(colunas.IDE_SEQFIS.ToString, "SEQ.")
                .Columns(colunas.IDE_SEQFIS.ToString).Width = 80
                .Columns(colunas.IDE_SEQFIS.ToString).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                .Columns.Add(colunas.IDE_SEQNOTA.ToString, "SEQ. NOTA")
                .Columns(colunas.IDE_SEQNOTA.ToString).Width = 100
                .Columns(colunas.IDE_SEQNOTA.ToString).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                .Columns.Add(colunas.COD_ALTERNATIVO.ToString, "ALTERNATIVO")
                .Columns(colunas.COD_ALTERNATIVO.ToString).Width = 100

                .Columns.Add(colunas.NRO_PEDIDO.ToString, "PEDIDO")
                .Columns(colunas.NRO_PEDIDO.ToString).Width = 80
                .Columns(colunas.NRO_PEDIDO.ToString).Visible = True

                .Columns.Add(colunas.COD_UNIDADE.ToString, "UNIDADE")
                .Columns(colunas.COD_UNIDADE.ToString).Width = 60
                .Columns(colunas.COD_UNIDADE.ToString).Visible = True

                ' `COD_TUSS` sits after the enum columns at index 7, so the KeyPress handler never
                ' edits it.
                .Columns.Add("COD_TUSS", "TUSS")
                .Columns("COD_TUSS").Width = 100
            End With

            ' `_dtSeq` matches the grid columns and adds `NRO_PEDIDO_TELA` before `COD_TUSS`,
            ' keeping the order expected by `Rows.Add` in F12.
            _dtSeq = New DataTable
            _dtSeq.Columns.Add(colunas.COD_PRODUTO.ToString)
            _dtSeq.Columns.Add(colunas.DSC_PRODUTO.ToString)
            _dtSeq.Columns.Add(colunas.IDE_SEQFIS.ToString)
            _dtSeq.Columns.Add(colunas.IDE_SEQNOTA.ToString)
            _dtSeq.Columns.Add(colunas.COD_ALTERNATIVO.ToString)
            _dtSeq.Columns.Add(colunas.NRO_PEDIDO.ToString)
            _dtSeq.Columns.Add(colunas.COD_UNIDADE.ToString)
            _dtSeq.Columns.Add("NRO_PEDIDO_TELA")
            _dtSeq.Columns.Add("COD_TUSS")
        Catch ex As Exception
            Throw New Exception("Erro DesenhaGrid" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The order of steps matters: connection checks, then the text box value, then grid layout,
    ''' then rows, which read the text box.
    ''' </summary>
    Private Sub FormSequencial_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim _oServer As New Conexao.Util.Server

        Try
            ' A failed local check shows a message and requests the close with `_bF9` False; the
            ' rest of the load still runs.
            If _bCheck Then
                If (Not Almevik.ProPublicas.VerDadosInicial(Me, _oServer, _oComandoLocal.Connection, False, False, Almevik.ProPublicas.sCodLoja, True, True, False, Auxiliares.Auxiliar.TipoConexao.Local, False)) Then
                    MessageBox.Show(Me, "Conexão Com o Base Local Fechada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Sair(False)
                End If
            End If

            ' The online check receives a fresh `Server` object, not the one passed to the local
            ' check.
            _oServer = New Conexao.Util.Server

            _bRemoto = Almevik.ProPublicas.VerDadosInicial(Me, _oServer, _oComandoOnLine.Connection, False, False, Almevik.ProPublicas.sCodLoja, True, True, False, Auxiliares.Auxiliar.TipoConexao.Online, False)

            If _sNroPedido <> System.String.Empty Then
                PedidoTextBox.Text = _sNroPedido.Trim
            End If

            DesenharGrid()
            PreencheGrid()

            PedidoTextBox.SelectAll()
            PedidoTextBox.Select()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormSequencial_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Adds one grid row per source row and completes it with database lookups on the connection
    ''' selected by `_bCheck`.
    ''' </summary>
    Private Sub PreencheGrid()
        Dim _dt As New DataTable
        Dim _oComando As New GenericCommand

        Try
            ' One command object serves both lookups, sharing the chosen connection, with only
            ' `CommandText` changed between them.
            If _bCheck Then
                _oComando.Connection = _oComandoLocal.Connection
            Else
                _oComando.Connection = _oComandoOnLine.Connection
            End If

            For i As Integer = 0 To _ProdGrid.RowCount - 1
                ' A source grid without `STS_ITEM` adds every row; otherwise rows marked "C" are
                ' left out.
                If _ProdGrid.Columns.IndexOf(_ProdGrid.Columns("STS_ITEM")) > 0 AndAlso _ProdGrid.Rows(i).Cells("STS_ITEM").Value = "C" Then
                Else
                    ' `IDE_SEQFIS` fills both SEQ and SEQ NOTA, so the invoice sequence starts
                    ' equal to the fiscal one until edited; alternative, order and TUSS start
                    ' empty.
                    ProdutoDataGridView.Rows.Add( _
                                 _ProdGrid.Rows(i).Cells("COD_PRODUTO").Value, _
                                 _ProdGrid.Rows(i).Cells("DSC_PRODUTO").Value, _
                                 _ProdGrid.Rows(i).Cells("IDE_SEQFIS").Value, _
                                 _ProdGrid.Rows(i).Cells("IDE_SEQFIS").Value, _
                                 System.String.Empty, _
                                 System.String.Empty, _
                                 _ProdGrid.Rows(i).Cells("COD_UNIDADE").Value, _
                                 System.String.Empty)

                    ' The alternative-code lookup runs only when the current client row has a
                    ' supplier, and it writes only a non-empty first result into the row just
                    ' added.
                    If publica.oCliDataRow("COD_FORNECEDOR").ToString.Trim <> System.String.Empty Then
                        _oComando.CommandText = ComandoTxt.CodigoAlternativo(Almevik.ProPublicas.sCodLoja, publica.oCliDataRow("COD_FORNECEDOR").ToString.Trim, CStr(_ProdGrid.Rows(i).Cells("COD_PRODUTO").Value))

                        _dt = New DataTable
                        If _oAdo.GenericReadSql(_dt, _oComando, "ALTERNATIVO", Nothing, True) Then
                            If _dt.Rows.Count > 0 Then
                                If _dt.Rows(0)("COD_ALTERNATIVO").ToString.Trim <> System.String.Empty Then
                                    ProdutoDataGridView.Rows(ProdutoDataGridView.RowCount - 1).Cells("COD_ALTERNATIVO").Value = _dt.Rows(0)("COD_ALTERNATIVO").ToString.Trim
                                End If
                            End If
                        End If
                    End If

                    ' TUSS is looked up for every row, whether or not a supplier is set, and the
                    ' first row's value is kept.
                    _oComando.CommandText = ComandoTxt.SelectPrd(CStr(_ProdGrid.Rows(i).Cells("COD_PRODUTO").Value))
                    _dt = New DataTable
                    If _oAdo.GenericReadSql(_dt, _oComando, "TUSS", Nothing, True) Then
                        If _dt.Rows.Count > 0 Then
                            If _dt.Rows(0)("COD_TUSS").ToString.Trim <> System.String.Empty Then
                                ProdutoDataGridView.Rows(ProdutoDataGridView.RowCount - 1).Cells("COD_TUSS").Value = _dt.Rows(0)("COD_TUSS").ToString.Trim
                            End If
                        End If
                    End If

                    ' Uses the text box value, already set from `_sNroPedido` by the load handler.
                    If PedidoTextBox.Text.Trim <> System.String.Empty Then
                        ProdutoDataGridView.Rows(ProdutoDataGridView.RowCount - 1).Cells("NRO_PEDIDO").Value = PedidoTextBox.Text.Trim
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("Erro PreencheGrid" & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Stores the exit mode before closing, so `_bF9` is already set when the close completes.
    ''' </summary>
    Private Sub Sair(ByVal bF9 As Boolean)
        Try
            _bF9 = bF9

            Me.Close()
        Catch Ex As Exception
            Throw New Exception("Erro Sair" & vbNewLine & Ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Shared Enter handler; dispatches on the sender's `Name`, and the grid branch does nothing.
    ''' </summary>
    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) Handles PedidoTextBox.KeyDown, ProdutoDataGridView.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Dim sName As Object = sender.name
                Select Case sName
                    Case "PedidoTextBox"
                        ' Answering Yes overwrites every row's order number, including ones typed
                        ' per row, unlike the Validated handler, which fills empty cells only.
                        If MessageBox.Show(Me, "Replicar Número do Pedido Para Todos os Itens?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                            For i As Integer = 0 To ProdutoDataGridView.RowCount - 1
                                ProdutoDataGridView.Rows(i).Cells("NRO_PEDIDO").Value = PedidoTextBox.Text.Trim
                            Next
                            Application.DoEvents()
                        End If
                        ' Focus moves to the grid whether or not the order number was replicated.
                        ProdutoDataGridView.Select()
                    Case "ProdutoDataGridView"
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Routes F9 and F12 to the button handlers, so the keys get the same re-entry guard as the
    ''' buttons.
    ''' </summary>
    Private Sub FormSequencial_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormSequencial_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Edits cells by hand from key presses instead of through the grid's editor, for the
    ''' alternative, invoice sequence, order and unit columns.
    ''' </summary>
    Private Sub ProdutoDataGridView_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ProdutoDataGridView.KeyPress
        Dim _iRow As Integer
        Dim _iCol As Integer
        Dim _sValor As String = System.String.Empty

        Try
            _iRow = ProdutoDataGridView.CurrentRow.Index
            _iCol = ProdutoDataGridView.CurrentCell.ColumnIndex

            ' Compares the raw column index with the enum values, which holds only while the grid
            ' columns are added in enum order.
            If _iCol = colunas.COD_ALTERNATIVO OrElse _iCol = colunas.IDE_SEQNOTA OrElse _iCol = colunas.NRO_PEDIDO OrElse _iCol = colunas.COD_UNIDADE Then
                If ProdutoDataGridView.Rows(_iRow).Cells(_iCol).Value IsNot Nothing AndAlso ProdutoDataGridView.Rows(_iRow).Cells(_iCol).Value.ToString <> System.String.Empty Then
                    _sValor = CStr(ProdutoDataGridView.Rows(_iRow).Cells(_iCol).Value)
                End If

                ' Caps the alternative code at 14 characters; with 14 already typed, further keys
                ' are swallowed while Delete and Backspace still work.
                If _iCol = colunas.COD_ALTERNATIVO AndAlso e.KeyChar <> ChrW(127) AndAlso e.KeyChar <> Convert.ToChar(Keys.Back) AndAlso _sValor.Length >= 14 Then
                    e.Handled = True
                    Return
                End If

                ' Delete (char 127) or Backspace removes the last character: "AB" becomes "A",
                ' then "", and an empty value stays empty.
                If e.KeyChar = ChrW(127) OrElse e.KeyChar = Convert.ToChar(Keys.Back) Then
                    If _sValor <> System.String.Empty Then
                        If _sValor.Length = 1 Then
                            _sValor = System.String.Empty
                        Else
                            _sValor = _sValor.Substring(0, _sValor.Length - 1)
                        End If
                    End If
                Else
                    ' Any other character, including non-printing ones, is appended: "12" plus "3"
                    ' becomes "123".
                    _sValor = _sValor & e.KeyChar
                End If

                ProdutoDataGridView.Rows(_iRow).Cells(_iCol).Value = _sValor

                ' Redraws the cell so the value written directly into it becomes visible.
                ProdutoDataGridView.RefreshEdit()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' On leaving the text box, a non-empty order number is copied only into rows whose order cell
    ''' is empty, keeping values typed per row.
    ''' </summary>
    Private Sub PedidoTextBox_Validated(sender As Object, e As EventArgs) Handles PedidoTextBox.Validated
        Try
            If PedidoTextBox.Text.Trim <> System.String.Empty Then
                For i As Integer = 0 To ProdutoDataGridView.RowCount - 1
                    With ProdutoDataGridView.Rows(i)
                        If .Cells("NRO_PEDIDO").Value Is Nothing OrElse .Cells("NRO_PEDIDO").Value = System.String.Empty Then
                            .Cells("NRO_PEDIDO").Value = PedidoTextBox.Text.Trim
                        End If
                    End With
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PedidoTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
