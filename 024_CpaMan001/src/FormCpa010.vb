''' <summary>
''' Lists purchase orders in a grid and lets the user search, open, merge, check and delete them
''' through F-key buttons and keyboard shortcuts. VerificaPedido builds the order query from the
''' search values, the day limit and the selected stores, reads it into the shared _dtNota table and
''' calls Preenchegrid, which turns each row into display text and hidden key cells. Several actions
''' end by calling VerificaPedido again, so the grid is rebuilt after each change. All database work
''' goes through one shared command object, _oComando, whose text each method replaces before
''' running it. A merge runs UnificaPedido, which creates a header through InsertPedido, keeps it in
''' _drPedidoNew and builds the lines with InsertProdPed; a delete runs DeletaNota and DeletaPedido
''' against the grid's current row.
''' </summary>
Public Class FormCpa010
    ''' <summary>
    ''' Shared data-access helper. Every read (GenericReadSql) and every batch execution
    ''' (GenericExecSqlNonQuery) in the form goes through it together with _oComando.
    ''' </summary>
    Dim _oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' One command object reused by every query and batch in the form. Each method replaces
    ''' CommandText, so after a call it holds the last statement built; F8Button_Click relies on
    ''' that to tell whether anything was attempted. Parameters are cleared only in some places, so
    ''' a statement may run with parameters left over from an earlier one.
    ''' </summary>
    Dim _oComando As New Conexao.GenericCommand
    Dim _dtEmpbas As New DataTable
    ''' <summary>
    ''' Rows from the last VerificaPedido query. Preenchegrid turns them into grid rows, and
    ''' F12Button_Click looks up the full DataRow for the current grid row here by order number,
    ''' supplier code and store. It is replaced by a new table on every reload.
    ''' </summary>
    Dim _dtNota As New DataTable
    ''' <summary>
    ''' Order header created by the last merge, read back from the database after InsertPedido
    ''' inserts it. InsertProdPed takes its IDE_PEDIDO and NRO_PEDIDO for the new lines,
    ''' UnificaPedido uses its IDE_PEDIDO to undo or log the merge, and F2Button_Click shows its
    ''' NRO_PEDIDO. It is assigned only when that read-back returns a row.
    ''' </summary>
    Dim _drPedidoNew As DataRow
    Dim _oData As New Auxiliares.Data
    ''' <summary>
    ''' Detail form opened by F12Button_Click. The previous instance is disposed and a new one is
    ''' created each time it opens.
    ''' </summary>
    Dim _oCpa As New FormCpa011
    ''' <summary>
    ''' Non-modal wait window. Methods close the current one with FechaShow before creating another,
    ''' and close it again in Finally blocks so it does not stay on screen after an error.
    ''' </summary>
    Dim _oMsg As New Auxiliares.FrmShowAlert
    ''' <summary>
    ''' Store selector shown by the Load handler in multi-store mode. Its arrCodLojas list is what
    ''' VerificaPedido binds as the store filter on every reload.
    ''' </summary>
    Dim _frmLoja As New Almevik.FormLoja
    ''' <summary>
    ''' Together with _bTotal, lets F8Button_Click offer to remove an invoice from the database
    ''' instead of only changing the order status. It is also passed to the detail form in
    ''' F12Button_Click.
    ''' </summary>
    Public _bAdmin As Boolean
    Public _bTotal As Boolean
    ''' <summary>
    ''' Sort direction, paired with _sOrderCol below. NotaDataGridView_SortCompare captures both so
    ''' Preenchegrid can reapply the user's sort after the rows are rebuilt.
    ''' </summary>
    Dim _mdOrder As ComponentModel.ListSortDirection
    Dim _sOrderCol As String = String.Empty
    ''' <summary>
    ''' Number of days back from the billing date that the unfiltered list covers, read in the Load
    ''' handler. It is kept empty when the configured value is not an integer, and an empty value
    ''' turns the date limit off.
    ''' </summary>
    Dim _sLimite As String = String.Empty
    ''' <summary>
    ''' Holds a grid row index, not a column index. F8Button_Click stores the current row here
    ''' before reloading, and Preenchegrid then reselects that row, clamped to the last row: with 10
    ''' stored and 8 rows left, row 7 is selected. It stays -1 until the first delete.
    ''' </summary>
    Dim _iCol As Integer = -1
    ''' <summary>
    ''' Each member's value is the index of the column that Desenhar adds at that position, from
    ''' pedido = 0 to chk = 18 for the checkbox column added last. Cells are read through these
    ''' values in several places, so any column added or moved in Desenhar must be mirrored here.
    ''' </summary>
    Enum ColunaGrid
        pedido
        data
        fornecedor
        descricao
        valor
        status
        entrada
        Nota
        Loja
        IDE
        Relaciona
        cnpj
        cnpjloja
        flagpedido
        dataemissao
        datanota
        dta_hra_nota
        dta_prazo_entrega
        chk
    End Enum
    ''' <summary>
    ''' Merges the checked orders into one new order. It gathers the IDEs of checked GERADO rows
    ''' into a quoted comma list for the SQL, and their order numbers into an audit text. It rejects
    ''' the selection as soon as two rows differ in supplier code or store. After a successful
    ''' UnificaPedido it clears the grid and reloads it, so the grid shows the database state after
    ''' the merge.
    ''' </summary>
    Private Sub F2Button_Click(sender As Object, e As EventArgs) Handles F2Button.Click
        Dim sIdes As String = String.Empty
        Dim sRela As String = String.Empty
        Dim sLoja As String = String.Empty
        Dim sAudit As String = String.Empty
        Dim dtAudit As New DataTable
        Dim dtRetorno As New DataTable
        Dim bPedidoGerado As Boolean = False
        Try
            sIdes = String.Empty
            ' The Enabled test blocks a second run while one is in progress, because the key
            ' handlers call this method directly. Each exit path below re-enables the button.
            If Me.F2Button.Enabled And NotaDataGridView.Rows.Count > 0 Then
                Me.F2Button.Enabled = False
                If MessageBox.Show(Me, "Confirma Unificação dos Pedidos Selecionados ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    For i As Integer = 0 To Me.NotaDataGridView.Rows.Count - 1
                        ' Only rows that are both checked and in GERADO status take part. CBool
                        ' turns an unset checkbox cell (Nothing) into False.
                        If CBool(Me.NotaDataGridView.Rows(i).Cells("CHK").Value) = True AndAlso Me.NotaDataGridView.Rows(i).Cells("Status").Value = "GERADO" Then
                            If sIdes <> String.Empty Then
                                sIdes &= ","
                                ' Set only when a comma is added, which first happens on the
                                ' second qualifying row. A True value therefore means at least two
                                ' orders are selected.
                                bPedidoGerado = True
                            End If
                            ' Each IDE is wrapped in single quotes, so two rows give '15','22'.
                            ' UnificaPedido receives this text as the order list.
                            sIdes &= "'" & Me.NotaDataGridView.Rows(i).Cells("IDE").Value & "'"
                            If sAudit <> String.Empty Then
                                sAudit &= " , "
                            End If
                            sAudit &= Me.NotaDataGridView.Rows(i).Cells("PEDIDO").Value
                            ' The first selected row fixes the supplier code. Any later row with a
                            ' different code cancels the whole merge before anything is written.
                            If sRela = String.Empty Then
                                sRela = Me.NotaDataGridView.Rows(i).Cells("RELACIONA").Value
                            ElseIf sRela <> Me.NotaDataGridView.Rows(i).Cells("RELACIONA").Value Then
                                MessageBox.Show(Me, " Unificação de Pedidos é Possível Somente de um Unico Fornecedor !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                Me.F2Button.Enabled = True
                                Exit Sub
                            End If

                            ' Same rule for the store: all merged orders must share one store,
                            ' because InsertPedido gives the new header the store of the first
                            ' product row.
                            If sLoja = String.Empty Then
                                sLoja = Me.NotaDataGridView.Rows(i).Cells("Loja").Value
                            ElseIf sLoja <> Me.NotaDataGridView.Rows(i).Cells("LOJA").Value Then
                                MessageBox.Show(Me, "Unificação de Pedidos é Possível Somente  de uma Única Loja !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                Me.F2Button.Enabled = True
                                Exit Sub
                            End If
                        End If
                    Next
                    ' With only one selected order, sIdes is filled but bPedidoGerado is still
                    ' False. A merge therefore needs two or more orders.
                    If sIdes = String.Empty OrElse bPedidoGerado = False Then
                        MessageBox.Show(Me, "É Necessário Selecionar Mais Que Um Pedido Gerado Para Realizar a Unificação !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        Me.F2Button.Enabled = True
                        Exit Sub
                    End If

                    ' sAudit holds the original order numbers. UnificaPedido uses it only for the
                    ' log entry.
                    If UnificaPedido(sIdes, sAudit) = True Then
                        MessageBox.Show(Me, "Unificação de Pedidos Realizada Com Sucesso !" & vbNewLine & "Pedido Número: " & _drPedidoNew("NRO_PEDIDO") & " Gerado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                        Me.NotaDataGridView.Rows.Clear()
                        ' Unfiltered reload with bExcluido False. VerificaPedido closes the form
                        ' if no orders remain.
                        VerificaPedido(String.Empty, String.Empty, String.Empty, False)
                    End If
                End If
                Me.F2Button.Enabled = True
            End If
        Catch ex As Exception
            Me.F2Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F2Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the search dialog. When it returns an order number, an invoice number or a
    ''' manufacturer code, the grid is reloaded with those filters. This reload passes bExcluido as
    ''' True, unlike the unfiltered reloads elsewhere, and a search that matches nothing ends with
    ''' VerificaPedido closing this form.
    ''' </summary>
    Private Sub F3Button_Click(sender As Object, e As EventArgs) Handles F3Button.Click
        Dim frmPsqNota As New FormPsqNota
        Try
            If Me.F3Button.Enabled Then
                F3Button.Select()
                'Instruçoes
                F3Button.Enabled = False
                frmPsqNota.ShowDialog(Me)
                ' All three values empty means the dialog was left without a filter, so the
                ' current list is kept.
                If frmPsqNota._sPedido <> String.Empty OrElse frmPsqNota._sNota <> String.Empty OrElse frmPsqNota._sFab <> String.Empty Then
                    VerificaPedido(frmPsqNota._sPedido, frmPsqNota._sNota, frmPsqNota._sFab, True)
                    If Me.NotaDataGridView.Rows.Count > 0 Then
                        Me.NotaDataGridView.Select()
                    End If
                End If
                F3Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F3Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F3Button.Enabled = True
        Finally
            ' The dialog is a local instance and is disposed here on every path.
            frmPsqNota.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Toggles the merge checkbox of the current row. Only GERADO rows can be checked; any other
    ''' status gets a message and the cell is left unchanged. Clicking a checkbox cell also runs
    ''' this method.
    ''' </summary>
    Private Sub F5Button_Click(sender As Object, e As EventArgs) Handles F5Button.Click
        Dim iRow As Integer = -1
        Try
            If Me.F5Button.Enabled Then
                Me.F5Button.Enabled = False
                If Me.NotaDataGridView.Enabled = True Then
                    iRow = Me.NotaDataGridView.CurrentRow.Index
                    If iRow >= 0 AndAlso Me.NotaDataGridView.Rows(iRow).Cells("Status").Value = "GERADO" Then
                        Me.NotaDataGridView.Rows(iRow).Cells("CHK").Value = Not (Me.NotaDataGridView.Rows(iRow).Cells("CHK").Value)
                    ElseIf Me.NotaDataGridView.Rows(iRow).Cells("Status").Value <> "GERADO" Then
                        MessageBox.Show(Me, "Somente Pedido Gerado Pode Ser Unificado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    End If
                End If
                Me.F5Button.Enabled = True
                ' Returns focus to the grid so the keyboard shortcuts keep working after a button
                ' click.
                NotaDataGridView.Select()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.F5Button.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' Checks or unchecks all GERADO rows together and forces every other row to unchecked. The
    ''' target state is the opposite of the first GERADO row's current box. If that row is checked,
    ''' all GERADO rows become unchecked; otherwise all of them become checked.
    ''' </summary>
    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click
        Try
            If Me.F6Button.Enabled Then
                'Instruçoes
                Me.F6Button.Enabled = False
                Dim bCheck As Boolean = False
                Dim bOnePedido As Boolean = False
                If Me.NotaDataGridView.Rows.Count > 0 Then
                    For i As Integer = 0 To Me.NotaDataGridView.Rows.Count - 1
                        If Me.NotaDataGridView.Rows(i).Cells("Status").Value = "GERADO" Then
                            If bOnePedido = False Then
                                bOnePedido = True
                                ' Decided once, on the first GERADO row, so a partly checked list
                                ' ends up uniform.
                                bCheck = Not (Me.NotaDataGridView.Rows(i).Cells("CHK").Value)
                            End If
                            Me.NotaDataGridView.Rows(i).Cells("CHK").Value = bCheck
                        Else
                            Me.NotaDataGridView.Rows(i).Cells("CHK").Value = False
                        End If
                    Next
                End If
                Me.F6Button.Enabled = True
                NotaDataGridView.Select()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.F6Button.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the order on the current row or, when that is not possible, marks it with status E.
    ''' An order without an invoice goes through DeletaPedido. For an invoiced order, an admin or
    ''' total user may run DeletaNota, with optional stock return, and then DeletaPedido. Anyone
    ''' else, or a user who declines, gets only the status change. A success is logged and the grid
    ''' reloaded at the same row position; a failure is logged and reported.
    ''' </summary>
    Private Sub F8Button_Click(sender As Object, e As EventArgs) Handles F8Button.Click
        Dim iRow As Integer = -1
        Dim sDataOcor As String = String.Empty
        Dim sSqlMSG As String = String.Empty
        Dim sNotaExc As String = String.Empty
        Dim sDebug As String = String.Empty
        Try
            If Me.F8Button.Enabled Then
                Me.F8Button.Select()
                Me.F8Button.Focus()
                Me.F8Button.Enabled = False
                'Exclui Uma Nota
                Dim bDeletouNota As Boolean = False
                ' Default debug flag, handed to the configuration call that may fill it. The value
                ' S turns on the connection-state message when a delete fails.
                sDebug = "N"
                Call Almevik.ProPublicas.Configuracao(Me, "Debug", "Pedido", sDebug, Almevik.ProPublicas.ConfiguracaoEnum.String, String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.RW, "RW")
                Dim bVoltaEstoque As Boolean
                ' Clears every merge checkbox so no old selection survives the delete and reload.
                For i As Integer = 0 To Me.NotaDataGridView.Rows.Count - 1
                    Me.NotaDataGridView.Rows(i).Cells("CHK").Value = False
                Next
                ' Remembered so Preenchegrid reselects the same row index after the reload.
                _iCol = Me.NotaDataGridView.CurrentRow.Index
                ' Time of the deletion, used as the date of the success log entry.
                sDataOcor = _oData.DToST(Conexao.Util.PegaData, False)
                If Me.NotaDataGridView.RowCount > 0 Then
                    iRow = Me.NotaDataGridView.CurrentRow.Index

                    If iRow < 0 Then
                        MessageBox.Show(Me, " Selecione Pedido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Me.F8Button.Enabled = True
                        Me.NotaDataGridView.Select()
                        Exit Sub
                    End If
                    If MessageBox.Show(Me, "Confirma Exclusão do Pedido " & Me.NotaDataGridView.Rows(iRow).Cells("PEDIDO").Value & vbNewLine & Me.NotaDataGridView.Rows(iRow).Cells("fornecedor").Value & "?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                        Auxiliares.Auxiliar.FechaShow(_oMsg)
                        _oMsg = New Auxiliares.FrmShowAlert
                        _oMsg.lblMSG.Text = "Aguarde..."
                        _oMsg.Show(Me)
                        _oMsg.Refresh()
                        _oMsg.lblMSG.Refresh()
                        ' Cleared so the test after the branches shows whether this run built any
                        ' statement.
                        _oComando.CommandText = String.Empty
                        ' An empty NOTA cell means the order has no invoice attached, so only
                        ' DeletaPedido runs.
                        If Me.NotaDataGridView.Rows(iRow).Cells("NOTA").Value.ToString = String.Empty Then
                            'limpa tudo
                            bDeletouNota = DeletaPedido(sNotaExc)
                            ' On success, sNotaExc holds the order and product quantity text built
                            ' by DeletaPedido, which becomes the log detail.
                            If bDeletouNota = True Then
                                sSqlMSG = sNotaExc
                            End If
                        Else
                            ' Only these users are offered the invoice removal. For anyone else
                            ' bDeletouNota stays False, so the status change below runs.
                            If _bAdmin = True OrElse _bTotal = True Then
                                'pergunta
                                If MessageBox.Show(Me, "Deseja Excluir Nota do Banco De Dados ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                    'volta estoque
                                    bVoltaEstoque = MessageBox.Show(Me, "Volta Estoque De Produto ? ", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes
                                    ' The stock question is asked before this call. DeletaNota
                                    ' appends the stock-return statements only when the answer was
                                    ' Yes.
                                    bDeletouNota = DeletaNota(bVoltaEstoque)
                                    If bDeletouNota = True Then
                                        ' After the invoice is gone the order itself is deleted;
                                        ' the log and reload below follow both results.
                                        bDeletouNota = DeletaPedido(sNotaExc)
                                    End If
                                    ' This log text is set even when DeletaNota or DeletaPedido
                                    ' failed. In that case the status change below runs and
                                    ' replaces it.
                                    sSqlMSG = " IDE_PEDIDO = " & Me.NotaDataGridView.Rows(iRow).Cells("IDE").Value & vbNewLine & _
                                            " Nro_Pedido = " & Me.NotaDataGridView.Rows(iRow).Cells("PEDIDO").Value & vbNewLine & _
                                            " Cod_Relaciona = " & Me.NotaDataGridView.Rows(iRow).Cells("RELACIONA").Value & vbNewLine & _
                                            " cod_loja = " & Me.NotaDataGridView.Rows(iRow).Cells("LOJA").Value & vbNewLine & _
                                            " Cnpj = " & Me.NotaDataGridView.Rows(iRow).Cells("CNPJ").Value & vbNewLine & _
                                            " Nota = " & Me.NotaDataGridView.Rows(iRow).Cells("NOTA").Value & vbNewLine & _
                                            " Deletou Nota Definitivamente do Banco! "
                                Else
                                    ' Declining the invoice removal leads to the status-only
                                    ' change.
                                    bDeletouNota = False
                                End If

                            End If
                            ' Reached when the invoice is kept, the user may not remove it, or the
                            ' removal failed.
                            If bDeletouNota = False Then
                                ' Marks the order with status E instead of running the delete
                                ' statements. Parameters are cleared first because the shared
                                ' command may still hold those of an earlier statement.
                                _oComando.CommandText = Almevik.StringConexao.StatusPedido
                                With _oComando.Parameters
                                    .Clear()
                                    .AddWithValue("@STATUSPEDIDO", "E")
                                    .AddWithValue("@NROPEDIDO", Me.NotaDataGridView.Rows(iRow).Cells("pedido").Value)
                                    ' The IDE cell is converted to Int32 before binding, as
                                    ' DeletaPedido also does.
                                    .AddWithValue("@IDEPEDIDO", Convert.ToInt32(Me.NotaDataGridView.Rows(iRow).Cells("ide").Value))
                                    .AddWithValue("@CODLOJA", Me.NotaDataGridView.Rows(iRow).Cells("loja").Value)
                                End With
                                bDeletouNota = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, False, True)
                                sSqlMSG = " IDE_PEDIDO = " & Me.NotaDataGridView.Rows(iRow).Cells("IDE").Value & vbNewLine & _
                                    " Nro_Pedido = " & Me.NotaDataGridView.Rows(iRow).Cells("PEDIDO").Value & vbNewLine & _
                                    " Cod_Relaciona = " & Me.NotaDataGridView.Rows(iRow).Cells("RELACIONA").Value & vbNewLine & _
                                    " cod_loja = " & Me.NotaDataGridView.Rows(iRow).Cells("LOJA").Value & vbNewLine & _
                                    " Cnpj = " & Me.NotaDataGridView.Rows(iRow).Cells("CNPJ").Value & vbNewLine & _
                                    " Nota = " & Me.NotaDataGridView.Rows(iRow).Cells("NOTA").Value & vbNewLine & _
                                    " Somente status"
                            End If
                        End If
                        ' Counts as a success only when a statement was built and returned True;
                        ' the log and reload happen only then.
                        If _oComando.CommandText <> String.Empty AndAlso bDeletouNota <> False Then
                            Try
                                Conexao.Util.Registra_Ocor("Pedido Deletado !" & vbNewLine & "SQL: " & sSqlMSG, sDataOcor, Almevik.ProPublicas.sCodLoja, "I", Almevik.ProPublicas.sCodLoja, Almevik.ProPublicas.sUser, Nothing)
                            Catch ex As Exception
                                ' If writing the log throws, a second entry records the error,
                                ' dated with the company's billing date instead of the deletion
                                ' time.
                                Conexao.Util.Registra_Ocor("Pedido Deletado ! Erro: " & vbNewLine & ex.Message & vbNewLine, _oData.DToST(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"), False), Almevik.ProPublicas.sCodLoja, "I", Almevik.ProPublicas.sCodLoja, Almevik.ProPublicas.sUser, Nothing)
                            End Try
                            ' Reload after the delete; Preenchegrid reselects the row stored in
                            ' _iCol.
                            VerificaPedido(String.Empty, String.Empty, String.Empty, False)
                            Auxiliares.Auxiliar.FechaShow(_oMsg)
                        Else
                            ' With debug set to S, the user sees the state of the shared command's
                            ' connection before the failure is logged.
                            If sDebug.ToUpper = "S" Then
                                Try
                                    If _oComando.Connection.state = ConnectionState.Closed Then
                                        MessageBox.Show(Me, "Conexão Fechada", "VerificaConexao")
                                    Else
                                        MessageBox.Show(Me, "Conexão " & _oComando.Connection.state, "VerificaConexao")
                                    End If
                                Catch ex As Exception
                                    MessageBox.Show(Me, ex.Message, "Erro VerificaConexao")
                                End Try
                            End If
                            'Aviso que não pode deletar
                            Conexao.Util.Registra_Ocor("Não Foi Possível Deletar Pedido - IDE_PEDIDO = " & Me.NotaDataGridView.Rows(iRow).Cells("IDE").Value & vbNewLine & _
                                                       _oComando.CommandText & vbNewLine, _oData.DToST(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"), False), Almevik.ProPublicas.sCodLoja, "I", Almevik.ProPublicas.sCodLoja, Almevik.ProPublicas.sUser, Nothing)
                            ' A statement that was built but failed gets a try-again message. An
                            ' empty CommandText gets the request to select an order.
                            If _oComando.CommandText <> String.Empty AndAlso bDeletouNota = False Then
                                MessageBox.Show(Me, "Não Foi Possível Excluir o Pedido. Tente Novamente Mais Tarde.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            Else
                                MessageBox.Show(Me, "Por Favor Selecione um Pedido e Tente Novamente.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            End If
                        End If
                    End If
                End If
                Me.F8Button.Enabled = True
                Me.NotaDataGridView.Select()
            End If
        Catch ex As SqlClient.SqlException
            ' Database errors are logged together with the last statement text before the details
            ' are shown.
            Conexao.Util.Registra_Ocor("Erro sql" & vbNewLine & ex.Message & vbNewLine & _oComando.CommandText & vbNewLine, _oData.DToST(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"), False), Almevik.ProPublicas.sCodLoja, "I", Almevik.ProPublicas.sCodLoja, Almevik.ProPublicas.sUser, Nothing)
            ' Error number 9002 changes only the first label of the message; both dialogs show the
            ' same fields.
            If ex.Number = 9002 Then
                MessageBox.Show(Me, "Mensagem De Espaço: " & ex.Message & vbNewLine & "Código Erro: " & ex.ErrorCode & vbNewLine & "Erro: " & ex.Errors.ToString & vbNewLine & "Line: " & ex.LineNumber & vbNewLine & "Numero: " & ex.Number & vbNewLine & "Exceção: " & If(ex.InnerException IsNot Nothing, ex.InnerException.Message, String.Empty), "Erro F6Button_Click SQL", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show(Me, "Mensagem: " & ex.Message & vbNewLine & "Código Erro: " & ex.ErrorCode & vbNewLine & "Erro: " & ex.Errors.ToString & vbNewLine & "Line: " & ex.LineNumber & vbNewLine & "Numero: " & ex.Number & vbNewLine & "Exceção: " & If(ex.InnerException IsNot Nothing, ex.InnerException.Message, String.Empty), "Erro F6Button_Click SQL", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Me.F8Button.Enabled = True
        Catch ex As Exception
            Conexao.Util.Registra_Ocor("Erro" & vbNewLine & ex.Message & vbNewLine & _oComando.CommandText & vbNewLine, _oData.DToST(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"), False), Almevik.ProPublicas.sCodLoja, "I", Almevik.ProPublicas.sCodLoja, Almevik.ProPublicas.sUser, Nothing)
            MessageBox.Show(Me, "Mensagem: " & ex.Message, "Erro F8Button_Click SQL", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.F8Button.Enabled = True
        Finally
            ' Closes the wait window on every path, including the Exit Sub inside the Try.
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Closes the form. Escape in the grid and F9 on the form also reach this method.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If Me.F9Button.Enabled Then
                Me.F9Button.Select()
                Me.F9Button.Enabled = False
                Me.Close()
                Me.F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.F9Button.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' Opens the detail form for the current row. When it closes, the grid is reloaded and the
    ''' cursor goes back to the same order. If the order is no longer listed, row iRow is selected
    ''' when it is below the last index, otherwise row 0. With iRow 4 and 5 rows after the reload, 4
    ''' is not below 4, so row 0 is chosen.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim iRow As Integer = -1
        Dim drPedido As DataRow = Nothing
        Dim bFoundPed As Boolean = False
        Try
            If Me.F12Button.Enabled Then
                F12Button.Select()
                Me.F12Button.Enabled = False
                Auxiliares.Auxiliar.FechaShow(_oMsg)
                _oMsg = New Auxiliares.FrmShowAlert
                _oMsg.Show(Me)
                _oMsg.lblMSG.Text = "Aguarde"
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                ' Each opening gets a new detail form, and the previous one is disposed first.
                If _oCpa IsNot Nothing Then
                    _oCpa.Dispose()
                End If
                _oCpa = New FormCpa011
                iRow = Me.NotaDataGridView.CurrentCell.RowIndex
                For i As Integer = 0 To Me._dtNota.Rows.Count - 1
                    ' Matched on trimmed order number, supplier code and store. When no row
                    ' matches, the detail form is not opened.
                    If Trim(_dtNota.Rows(i)("nro_pedido")) = Trim(Me.NotaDataGridView.Rows(iRow).Cells("pedido").Value) AndAlso
                        Trim(_dtNota.Rows(i)("COD_RELACIONA")) = Trim(Me.NotaDataGridView.Rows(iRow).Cells("RELACIONA").Value) AndAlso
                        Trim(_dtNota.Rows(i)("COD_LOJA")) = Trim(Me.NotaDataGridView.Rows(iRow).Cells("LOJA").Value) Then
                        drPedido = _dtNota.Rows(i)
                        Exit For
                    End If
                Next
                If drPedido IsNot Nothing Then
                    ' The detail form works on the DataRow from _dtNota, not on the grid row.
                    _oCpa.drPedido = drPedido
                    _oCpa._bAdmin = _bAdmin
                    Auxiliares.Auxiliar.FechaShow(_oMsg)
                    _oCpa.ShowDialog(Me)
                    Auxiliares.Auxiliar.FechaShow(_oMsg)
                    _oMsg = New Auxiliares.FrmShowAlert
                    _oMsg.Show(Me)
                    _oMsg.lblMSG.Text = "Aguarde, Carregando Informações..."
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()
                    ' Reloads without filters, so a search filter from F3Button_Click is dropped
                    ' after viewing details.
                    VerificaPedido(String.Empty, String.Empty, String.Empty, False)
                    If Me.NotaDataGridView.Rows.Count > 0 Then
                        For i As Integer = 0 To Me.NotaDataGridView.Rows.Count - 1
                            ' Same three-part match, now against the rebuilt grid, whose row order
                            ' may differ from before.
                            If Trim(drPedido("nro_pedido")) = Trim(Me.NotaDataGridView.Rows(i).Cells("pedido").Value) AndAlso
                                Trim(drPedido("COD_RELACIONA")) = Trim(Me.NotaDataGridView.Rows(i).Cells("RELACIONA").Value) AndAlso
                                Trim(drPedido("COD_LOJA")) = Trim(Me.NotaDataGridView.Rows(i).Cells("LOJA").Value) Then
                                Me.NotaDataGridView.Rows(i).Selected = True
                                ' ColunaGrid.pedido is 0, the first column.
                                Me.NotaDataGridView.CurrentCell = Me.NotaDataGridView.Rows(i).Cells(ColunaGrid.pedido)
                                bFoundPed = True
                                Exit For
                            End If
                        Next
                        Me.NotaDataGridView.Focus()
                        Me.NotaDataGridView.Select()
                        If bFoundPed = False Then
                            ' Fallback for when the order no longer appears in the reloaded list.
                            If iRow < Me.NotaDataGridView.RowCount - 1 Then
                                Me.NotaDataGridView.Rows(iRow).Selected = True
                                Me.NotaDataGridView.CurrentCell = Me.NotaDataGridView.Rows(iRow).Cells(ColunaGrid.pedido)
                            Else
                                Me.NotaDataGridView.Rows(0).Selected = True
                            End If
                        End If
                    End If
                    Auxiliares.Auxiliar.FechaShow(_oMsg)
                End If

                Me.F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.F12Button.Enabled = True
        Finally
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Sub
    ''' <summary>
    ''' A click in the checkbox column goes through F5Button_Click, so the GERADO rule applies to
    ''' mouse clicks too. ColunaGrid.chk is 18, the index of the checkbox column that Desenhar adds
    ''' last.
    ''' </summary>
    Private Sub NotaDataGridView_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles NotaDataGridView.CellContentClick
        Try
            If Me.NotaDataGridView.RowCount > 0 AndAlso Me.NotaDataGridView.CurrentCell IsNot Nothing AndAlso Me.NotaDataGridView.CurrentCell.ColumnIndex = ColunaGrid.chk Then
                F5Button_Click(sender, New EventArgs)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro NotaDataGridView_CellContentClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Shows the column name and new sort mode whenever a column's sort mode changes; any error is
    ''' ignored.
    ''' </summary>
    Private Sub NotaDataGridView_ColumnSortModeChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles NotaDataGridView.ColumnSortModeChanged
        Try
            MessageBox.Show(e.Column.Name & "-" & e.Column.SortMode)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Creates the grid's 19 columns in the order fixed by ColunaGrid; Preenchegrid calls it only
    ''' while the grid has no columns. The visible columns show formatted text. The hidden ones keep
    ''' the keys (IDE, supplier code, CNPJs, flag, raw dates) that the delete, merge, detail and
    ''' sort code read back from the row.
    ''' </summary>
    Private Sub Desenhar()
        ' The checkbox column is configured here but added only after all the text columns.
        Dim chk As New DataGridViewCheckBoxColumn()
        Dim tipoNumerico As Type = Type.GetType("Integer")
        Try
            chk.TrueValue = True
            chk.FalseValue = False

            chk.Name = "CHK"
            chk.Width = "20"
            chk.HeaderText = "U"
            With Me.NotaDataGridView
                .Columns.Add("Pedido", "Pedido")
                .Columns("Pedido").Width = 70
                .Columns("Pedido").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns("Pedido").ValueType = Type.GetType("Decimal")
                .Columns.Add("Data", "Data")
                .Columns("Data").Width = 70
                .Columns("Data").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns("Data").ValueType = Type.GetType("Date")
                .Columns.Add("Fornecedor", "Fornecedor")
                .Columns("Fornecedor").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns.Add("Descricao", "Descrição")
                .Columns("Descricao").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                ' In multi-store mode the visible Loja column (width 50) needs room, so supplier
                ' and description each lose 25: 135 + 135 becomes 110 + 110.
                If Almevik.ProPublicas.bMultiloja Then
                    .Columns("Fornecedor").Width = 110
                    .Columns("Descricao").Width = 110
                Else
                    .Columns("Fornecedor").Width = 135
                    .Columns("Descricao").Width = 135
                End If
                .Columns.Add("Valor", "Valor")
                .Columns("Valor").Width = 80
                .Columns("Valor").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns("Valor").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns("Valor").ValueType = Type.GetType("Decimal")
                .Columns.Add("Status", "Status")
                .Columns("Status").Width = 75
                .Columns("Status").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns.Add("Entrada", "Entrada")
                .Columns("Entrada").Width = 70
                .Columns("Entrada").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns("Entrada").ValueType = Type.GetType("Date")
                .Columns.Add("Nota", "Nota")
                .Columns("Nota").Width = 75
                .Columns("Nota").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns("Nota").ValueType = Type.GetType("Integer")
                .Columns.Add("Loja", "Loja")
                .Columns("Loja").Width = 50
                .Columns("Loja").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                ' The store code is shown only when several stores can be listed.
                .Columns("Loja").Visible = Almevik.ProPublicas.bMultiloja
                .Columns.Add("IDE", "IDE")
                .Columns("IDE").Width = 70
                .Columns("IDE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns("IDE").Visible = False
                .Columns.Add("RELACIONA", "RELACIONA")
                .Columns("RELACIONA").Width = 70
                .Columns("RELACIONA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns("RELACIONA").Visible = False
                .Columns.Add("CNPJ", "CNPJ")
                .Columns("CNPJ").Width = 70
                .Columns("CNPJ").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns("CNPJ").Visible = False
                .Columns.Add("CNPJLOJA", "CNPJLOJA")
                .Columns("CNPJLOJA").Width = 70
                .Columns("CNPJLOJA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns("CNPJLOJA").Visible = False
                .Columns.Add("FLAGPEDIDO", "FLAGPEDIDO")
                .Columns("FLAGPEDIDO").Width = 70
                .Columns("FLAGPEDIDO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns("FLAGPEDIDO").Visible = False
                ' Hidden date cells that NotaDataGridView_SortCompare uses to sort the Data and
                ' Entrada columns, whose visible cells hold formatted text.
                .Columns.Add("DataEmissao", "DataEmissao")
                .Columns("DataEmissao").Width = 85
                .Columns("DataEmissao").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns("DataEmissao").ValueType = Type.GetType("Date")
                .Columns("DataEmissao").Visible = False
                .Columns.Add("DataNota", "DataNota")
                .Columns("DataNota").Width = 85
                .Columns("DataNota").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns("DataNota").ValueType = Type.GetType("Date")
                .Columns("DataNota").Visible = False
                .Columns.Add("DTA_HRA_NOTA", "DTA_HRA_NOTA")
                .Columns("DTA_HRA_NOTA").Width = 85
                .Columns("DTA_HRA_NOTA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns("DTA_HRA_NOTA").Visible = False
                .Columns.Add("DTA_PRAZO_ENTREGA", "DTA_PRAZO_ENTREGA")
                .Columns("DTA_PRAZO_ENTREGA").Width = 85
                .Columns("DTA_PRAZO_ENTREGA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns("DTA_PRAZO_ENTREGA").Visible = False
                ' Added last so its index is 18, matching ColunaGrid.chk.
                .Columns.Add(chk)
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Builds one batch for the current row's invoice and runs it: the DeletaNota statement, one
    ''' DeletaItemNota per item and, when bVoltaEstoque is True, one VoltaEstoque per product and
    ''' store. Before the stock return, items are summed per product and store, and each sum is
    ''' multiplied by the packing quantity. Returns False when the row has no invoice or the item
    ''' read fails; errors are rethrown with a prefix for F8Button_Click.
    ''' </summary>
    Private Function DeletaNota(bVoltaEstoque As Boolean) As Boolean
        Dim bResult As Boolean
        Dim iRow As Integer = -1
        Dim dtItens As New DataTable
        Dim sSql As String = String.Empty
        Dim dtSoma As New DataTable
        Dim drEncontrados As DataRow() = Nothing
        Try
            bResult = False
            ' Working table of quantities per product and store. It also carries the invoice
            ' number and time needed by the stock-return statement.
            dtSoma.Columns.Add("COD_LOJA")
            dtSoma.Columns.Add("COD_PRODUTO")
            dtSoma.Columns.Add("QTD_PEDIDO", GetType(Decimal))
            dtSoma.Columns.Add("NRO_NOTA")
            dtSoma.Columns.Add("DTA_HRA_NOTA")
            dtSoma.Columns.Add("QTD_EMBALAGEM")
            If Me.NotaDataGridView.RowCount > 0 Then
                iRow = Me.NotaDataGridView.CurrentRow.Index
                ' An empty NOTA cell leaves bResult False without touching the database.
                If Me.NotaDataGridView.Rows(iRow).Cells("Nota").Value <> String.Empty Then
                    With Me.NotaDataGridView.Rows(iRow)
                        ' The invoice statement opens the batch; item and stock statements are
                        ' appended to the same string.
                        sSql = CommandManutencao.DeletaNota(.Cells("NOTA").Value, .Cells("DTA_HRA_NOTA").Value, .Cells("LOJA").Value, .Cells("RELACIONA").Value, .Cells("CNPJ").Value)
                        ' The item query runs before the batch, so the appended statements follow
                        ' the items stored at this moment.
                        _oComando.CommandText = CommandManutencao.ItensNota(.Cells("NOTA").Value, .Cells("DTA_HRA_NOTA").Value, .Cells("LOJA").Value)
                    End With
                    ' If there are no items, only the header delete runs and no stock is returned;
                    ' if they cannot be read, nothing runs.
                    If Not _oAdo.GenericReadSql(dtItens, _oComando, "Itens", Nothing, True) Then
                        Return False
                    End If
                    If dtItens.Rows.Count > 0 Then
                        For i As Integer = 0 To dtItens.Rows.Count - 1
                            With dtItens.Rows(i)
                                'deleta os itens
                                sSql &= CommandManutencao.DeletaItemNota(Me.NotaDataGridView.Rows(iRow).Cells("NOTA").Value, Me.NotaDataGridView.Rows(iRow).Cells("DTA_HRA_NOTA").Value, Me.NotaDataGridView.Rows(iRow).Cells("LOJA").Value, .Item("COD_PRODUTO").ToString, .Item("IDE_SEQFIS"))
                                ' The lookup runs only once dtSoma has rows. On the first item
                                ' drEncontrados is still Nothing, so that item is added as a new
                                ' entry.
                                If dtSoma.Rows.Count > 0 Then
                                    drEncontrados = dtSoma.Select("COD_PRODUTO = " & "'" & .Item("COD_PRODUTO").ToString & "'" & " AND " & "COD_LOJA = " & "'" & .Item("COD_LOJA").ToString & "'")
                                End If
                                If drEncontrados Is Nothing OrElse drEncontrados.Count = 0 Then
                                    ' The first item of a product and store sets the entry's
                                    ' packing quantity; later items of the same pair only add to
                                    ' QTD_PEDIDO.
                                    dtSoma.Rows.Add(.Item("COD_LOJA").ToString, .Item("COD_PRODUTO").ToString, .Item("QTD_PEDIDO"), Me.NotaDataGridView.Rows(iRow).Cells("NOTA").Value, Me.NotaDataGridView.Rows(iRow).Cells("DTA_HRA_NOTA").Value, .Item("QTD_EMBALAGEM"))
                                Else
                                    ' Adds the quantity to the existing entry: items A 2 and A 3
                                    ' of the same store give one entry A 5.
                                    For k As Integer = 0 To dtSoma.Rows.Count - 1
                                        If dtSoma.Rows(k)("COD_PRODUTO").ToString = .Item("COD_PRODUTO").ToString AndAlso dtSoma.Rows(k)("COD_LOJA").ToString = .Item("COD_LOJA").ToString Then
                                            dtSoma.Rows(k).Item("QTD_PEDIDO") += .Item("QTD_PEDIDO")
                                        End If
                                    Next
                                End If
                            End With
                        Next
                    End If
                    If bVoltaEstoque = True Then
                        For i As Integer = 0 To dtSoma.Rows.Count - 1
                            With dtSoma.Rows(i)
                                ' Quantity returned is the summed ordered quantity times the
                                ' packing quantity, so 5 units with packing 12 return 60.
                                sSql &= CommandManutencao.VoltaEstoque(.Item("COD_PRODUTO").ToString, .Item("COD_LOJA").ToString, .Item("QTD_PEDIDO") * .Item("QTD_EMBALAGEM"), .Item("NRO_NOTA"), .Item("DTA_HRA_NOTA"))
                            End With
                        Next
                    End If

                    _oComando.CommandText = sSql
                    ' Everything built above runs in this one call, and its result becomes the
                    ' function's result.
                    bResult = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro DeletaNota" & vbNewLine & ex.Message)
        End Try
        Return bResult
    End Function
    ''' <summary>
    ''' Builds one batch for the current row's order and runs it: the DeletaPedido statement, one
    ''' DeletaPedidoProduto per product, then the DeletaPendente statement. Each product statement
    ''' gets the pending quantity reduced by the ordered quantity, never below zero. sAux returns
    ''' readable text of the order and each product's pending and ordered quantity for the log.
    ''' Returns False when the product read fails; errors are rethrown with a prefix.
    ''' </summary>
    Private Function DeletaPedido(ByRef sAux As String) As Boolean
        Dim bDeleta As Boolean
        Dim iRow As Integer = -1
        Dim dPendenteProduto As Decimal
        Dim dtProduto As New DataTable
        Try
            iRow = NotaDataGridView.CurrentRow.Index
            ' Product lines of the order, selected by order number, store and IDE from the current
            ' row.
            _oComando.CommandText = Almevik.StringConexao.SelecionaProdPed(Me.NotaDataGridView.Rows(iRow).Cells("pedido").Value, Me.NotaDataGridView.Rows(iRow).Cells("loja").Value, Convert.ToInt32(Me.NotaDataGridView.Rows(iRow).Cells("ide").Value))
            If Not _oAdo.GenericReadSql(dtProduto, _oComando, "Produto", Nothing, True) Then
                Return False
            End If
            If dtProduto.Rows.Count > 0 Then
                sAux = "Pedido: " & NotaDataGridView.Rows(iRow).Cells("pedido").Value & " ==> "
                ' The order statement comes first, and one statement per product is appended after
                ' it.
                _oComando.CommandText = Almevik.StringConexao.DeletaPedido(Me.NotaDataGridView.Rows(iRow).Cells("pedido").Value, Me.NotaDataGridView.Rows(iRow).Cells("loja").Value, Convert.ToInt32(Me.NotaDataGridView.Rows(iRow).Cells("ide").Value))
                For i As Integer = 0 To dtProduto.Rows.Count - 1
                    With dtProduto.Rows(i)
                        ' Remaining pending after this order. Pending 10 with ordered 4 gives 6;
                        ' pending 3 with ordered 5 gives 0; zero or negative pending gives 0; an
                        ' ordered quantity of zero leaves pending unchanged.
                        dPendenteProduto = .Item("QTA_PENDENTE")
                        If dPendenteProduto > 0.0 Then
                            If .Item("QTA_PEDIDA") > 0 Then
                                If dPendenteProduto >= .Item("QTA_PEDIDA") Then
                                    dPendenteProduto -= .Item("QTA_PEDIDA")
                                ElseIf dPendenteProduto < .Item("QTA_PEDIDA") Then
                                    dPendenteProduto = 0.0
                                End If
                            End If
                        Else
                            dPendenteProduto = 0.0
                        End If
                        sAux &= "Produto: " & .Item("COD_PRODUTO").ToString & " Pendente: " & .Item("QTA_PENDENTE") & " Pedida: " & .Item("QTA_PEDIDA") & vbNewLine
                        ' Each product statement carries the recalculated pending quantity.
                        _oComando.CommandText &= Almevik.StringConexao.DeletaPedidoProduto(Me.NotaDataGridView.Rows(iRow).Cells("pedido").Value, Me.NotaDataGridView.Rows(iRow).Cells("loja").Value, .Item("COD_PRODUTO").ToString, Convert.ToInt32(Me.NotaDataGridView.Rows(iRow).Cells("IDE").Value), dPendenteProduto)
                    End With
                Next
            Else
                ' With no product lines, only the order statement is built.
                sAux = "Pedido: " & NotaDataGridView.Rows(iRow).Cells("pedido").Value & " ==> "
                _oComando.CommandText = Almevik.StringConexao.DeletaPedido(Me.NotaDataGridView.Rows(iRow).Cells("pedido").Value, Me.NotaDataGridView.Rows(iRow).Cells("loja").Value, Convert.ToInt32(Me.NotaDataGridView.Rows(iRow).Cells("ide").Value))
            End If
            If _oComando.CommandText <> String.Empty Then
                ' The DeletaPendente statement closes the batch.
                _oComando.CommandText &= CommandManutencao.DeletaPendente()
            End If
            bDeleta = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, False, True)
        Catch ex As Exception
            Throw New Exception("Deleta Pedido" & vbNewLine & ex.Message)
        End Try
        Return bDeleta
    End Function
    ''' <summary>
    ''' In multi-store mode the store picker must be shown before the first query, because
    ''' VerificaPedido binds the stores selected there.
    ''' </summary>
    Private Sub FormCpa010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim sSQL As String = String.Empty
        Try
            If Almevik.ProPublicas.bMultiloja = True Then
                _frmLoja.ShowDialog()
            End If
            _sLimite = String.Empty
            Almevik.ProPublicas.Configuracao(Me, "Compra", "Dias de Compra", _sLimite, Almevik.ProPublicas.ConfiguracaoEnum.String, String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.RW, "R")
            ' A non-integer value is discarded, so the list is not limited by date.
            If Auxiliares.Publicas.objAUX.TestNumeroInt(_sLimite) = False Then
                _sLimite = String.Empty
            End If

            ' First load of the unfiltered list; with no rows the form closes itself.
            VerificaPedido(String.Empty, String.Empty, String.Empty, False)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Creates the header of the merged order using the store and supplier of the first product
    ''' row. The next order number comes from NextPed, or 1 when that query returns no row. The
    ''' header gets status G, description COMPRAS\UNIFICADA, and a gross and net value equal to the
    ''' sum of price times quantity. After the insert the new order is read back into _drPedidoNew;
    ''' a total of zero or less aborts with a message.
    ''' </summary>
    Private Function InsertPedido(dtProduto As DataTable) As Boolean
        Dim bInsertPedido As Boolean
        Dim sDtaEmissao As String = String.Empty
        Dim sLoja As String = String.Empty
        Dim sRela As String = String.Empty
        Dim dTotalPed As Decimal = 0.0
        Dim dtNroPedido As New DataTable
        Dim sNroPedido As String = String.Empty
        Try
            sNroPedido = String.Empty
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Gravando Pedido..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Show(Me)
            _oMsg.Refresh()
            bInsertPedido = True

            ' F2Button_Click merges only orders of one supplier and store, so the first row's
            ' values serve the whole header.
            sLoja = dtProduto.Rows(0).Item("COD_LOJA").ToString
            sRela = dtProduto.Rows(0).Item("COD_RELACIONA").ToString

            '*Seleciona Nro Pedido
            _oComando.CommandText = Almevik.StringConexao.NextPed()
            _oComando.Parameters.Clear()
            _oComando.Parameters.AddWithValue("@CODLOJA", sLoja)
            _oComando.Parameters.AddWithValue("@CODRELACIONA", sRela)
            If _oAdo.GenericReadSql(dtNroPedido, _oComando, "Pedido", Nothing, True) AndAlso
                sNroPedido = String.Empty Then
                If dtNroPedido.Rows.Count > 0 Then
                    ' NRO_PEDIDO of the first returned row becomes the new order number.
                    sNroPedido = dtNroPedido.Rows(0).Item("NRO_PEDIDO")
                Else
                    sNroPedido = 1
                End If
            End If

            '*Insert Pedido
            _oComando.CommandText = Almevik.StringConexao.InsertPedido
            ' The emission date is the company's billing date, not the computer clock.
            sDtaEmissao = _oData.DToST(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO"), False)

            ' Total is the sum of price times ordered quantity: 3 × 10.00 plus 2 × 5.50 gives
            ' 41.00, used as both gross and net value.
            For i As Integer = 0 To dtProduto.Rows.Count - 1
                dTotalPed += dtProduto.Rows(i).Item("VALOR_COMPRA") * dtProduto.Rows(i).Item("QTA_PEDIDA")
            Next
            ' A total of zero or less means nothing with value was selected, so no header is
            ' written.
            If dTotalPed > 0.0 Then
                With _oComando.Parameters
                    .Clear()
                    .AddWithValue("@NROPEDIDO", sNroPedido)
                    .AddWithValue("@CODRELACIONA", sRela)
                    .AddWithValue("@CODUSER", Almevik.ProPublicas.sUser)
                    .AddWithValue("@DTAEMISSAO", sDtaEmissao)
                    .AddWithValue("@DSCCABECARIO", "COMPRAS\UNIFICADA")
                    .AddWithValue("@DTAENTREGA", DBNull.Value)
                    .AddWithValue("@DTAPRAZOENTREGA", DBNull.Value)
                    .AddWithValue("@FLAGTAB", "G")
                    .AddWithValue("@STATUSPEDIDO", "G")
                    .AddWithValue("@PERDESF", 0)
                    .AddWithValue("@PERDES1", 0)
                    .AddWithValue("@PERDES2", 0)
                    .AddWithValue("@PERDES3", 0)
                    .AddWithValue("@VLRFRETE", 0)
                    .AddWithValue("@VLRRETIDO", 0)
                    .AddWithValue("@VLROUTROS", 0)
                    .AddWithValue("@VLRSUBSTITUICAO", 0)
                    .AddWithValue("@VLRBRUTO", dTotalPed)
                    .AddWithValue("@VLRLIQUIDO", dTotalPed)
                    .AddWithValue("@VLRIPI", 0)
                    .AddWithValue("@VLRREPASSE", 0)
                    .AddWithValue("@VLRDESF", 0)
                    .AddWithValue("@VLRDES1", 0)
                    .AddWithValue("@VLRDES2", 0)
                    .AddWithValue("@VLRDES3", 0)
                    .AddWithValue("@FLAGPEDIDO", "G")
                    .AddWithValue("@CODLOJA", sLoja)
                    .AddWithValue("@FLAGRELACIONA", "F")
                End With
                If _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True, True) = False Then
                    bInsertPedido = False
                Else
                    ' Reads the order back by supplier, store and the new number. The insert
                    ' parameters stay attached, and @PEDIDONOVO is added to them.
                    _oComando.CommandText = Almevik.StringConexao.Pedido(sRela, "F", sLoja, String.Empty, False)
                    _oComando.CommandText &= " AND NRO_PEDIDO = @PEDIDONOVO "
                    _oComando.Parameters.AddWithValue("@PEDIDONOVO", sNroPedido)
                    dtNroPedido = New DataTable
                    If _oAdo.GenericReadSql(dtNroPedido, _oComando, "Pedido", Nothing, True) AndAlso dtNroPedido.Rows.Count > 0 Then
                        _drPedidoNew = dtNroPedido.Rows(0)
                    End If
                End If
            Else
                MessageBox.Show(Me, "É Necessário Selecionar Itens !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                bInsertPedido = False
            End If
        Catch ex As SqlClient.SqlException
            ' Error 2627 is reported as an existing order number. Other SQL errors show the same
            ' details without that heading.
            If ex.Number = 2627 Then
                MessageBox.Show(Me, "Número de Pedido já Existente !" & vbNewLine & "Mensagem: " & ex.Message & vbNewLine & "Código De Erro: " & ex.ErrorCode & vbNewLine & "Linha: " & ex.LineNumber & vbNewLine & "Status: " & ex.State & vbNewLine & "Exceção: " & If(ex.InnerException IsNot Nothing, ex.InnerException.Message, String.Empty), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show(Me, "Mensagem: " & ex.Message & vbNewLine & "Código De Erro: " & ex.ErrorCode & vbNewLine & "Linha: " & ex.LineNumber & vbNewLine & "Status: " & ex.State & vbNewLine & "Exceção: " & If(ex.InnerException IsNot Nothing, ex.InnerException.Message, String.Empty), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            bInsertPedido = False
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Insert Pedido", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bInsertPedido = False
        Finally
            ' The wait window is closed on every path.
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
        Return bInsertPedido
    End Function
    ''' <summary>
    ''' Builds the insert statement for one product line of the merged order without running it.
    ''' Returns an empty string when the ordered quantity is zero or less. The line number is iRow +
    ''' 1 padded to three digits, so row 0 becomes 001 and row 11 becomes 012. The header keys come
    ''' from _drPedidoNew, so InsertPedido must have run first.
    ''' </summary>
    Private Function InsertProdPed(drProduto As DataRow, iRow As Integer) As String
        Try
            'Preenche Lbl
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Gravando Produtos no Pedido !"
            _oMsg.lblMSG.Refresh()
            _oMsg.Show(Me)
            _oMsg.Refresh()
            Dim sSql As String = String.Empty
            If drProduto.Item("QTA_PEDIDA") > 0 Then
                With drProduto
                    ' QTA_PEDIDA is passed twice, filling both quantity positions of the statement
                    ' builder.
                    sSql = CommandManutencao.InsertPedidoProduto(Trim(.Item("COD_PRODUTO")), Trim(.Item("DSC_PRODUTO")), Auxiliares.Publicas.objSTR.PadL((iRow + 1), 3, "0"c), _drPedidoNew.Item("IDE_PEDIDO"), 0, .Item("QTA_EMBALAGEM"), .Item("QTA_PEDIDA"), .Item("QTA_PEDIDA"), "G", 0, 0, 0, .Item("VALOR_COMPRA"), _drPedidoNew.Item("NRO_PEDIDO"), .Item("COD_LOJA"), "1102")
                End With
            End If
            Auxiliares.Auxiliar.FechaShow(_oMsg)
            Return sSql
        Catch ex As Exception
            InsertProdPed = String.Empty
            ' The prefix lets the caller's message show which step failed; UnificaPedido catches
            ' it and reports the merge as failed.
            Throw New Exception("InsertProdPed" & vbNewLine & ex.Message)
        Finally
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds the grid rows from _dtNota, creating the columns on first use. It then reapplies
    ''' the user's last sort and reselects the row in _iCol. Each row gets a display status, a value
    ''' formatted to the configured number of decimals and formatted dates. The hidden cells receive
    ''' the keys and raw values that the other methods read.
    ''' </summary>
    Private Sub Preenchegrid() 'Func para preenchimento da grid
        Dim sAuxCnpj As String = String.Empty
        Dim sStatus As String = String.Empty
        Dim sDtaEmissao As String = String.Empty
        Dim sDtaEntrada As String = String.Empty
        Dim sHrEntrada As String = String.Empty
        Dim sDtaPrazoEntrada As String = String.Empty
        Dim dVlrNota As Decimal
        Try
            ' DoEvents lets the wait window paint before the rows are rebuilt.
            System.Windows.Forms.Application.DoEvents()
            If NotaDataGridView.ColumnCount = 0 Then
                Desenhar()
            End If
            If NotaDataGridView.Rows.Count > 0 Then
                NotaDataGridView.Rows.Clear()
            End If
            NotaDataGridView.Refresh()
            System.Windows.Forms.Application.DoEvents()
            For x As Integer = 0 To _dtNota.Rows.Count - 1
                ' Status F shows FINALIZADO with the invoice value. G shows the order's net value
                ' and is split by FLAG_PEDIDO into TRANSMITIDO (T), RECEBIDO (R) or GERADO. R
                ' shows RECEBIDO; anything else leaves the status blank and the value 0. Only
                ' GERADO rows can be checked for merging.
                If _dtNota.Rows(x).Item("STATUS_PEDIDO") = "F" Then
                    sStatus = "FINALIZADO"
                    dVlrNota = _dtNota.Rows(x).Item("VLR_NOTA")
                ElseIf _dtNota.Rows(x).Item("STATUS_PEDIDO") = "G" Then
                    dVlrNota = _dtNota.Rows(x).Item("VLR_LIQUIDO")
                    If _dtNota.Rows(x).Item("FLAG_PEDIDO") = "T" Then
                        sStatus = "TRANSMITIDO"
                    ElseIf _dtNota.Rows(x).Item("FLAG_PEDIDO") = "R" Then
                        sStatus = "RECEBIDO"
                    Else
                        sStatus = "GERADO"
                    End If
                ElseIf _dtNota.Rows(x).Item("STATUS_PEDIDO") = "R" Then
                    dVlrNota = _dtNota.Rows(x).Item("VLR_LIQUIDO")
                    sStatus = "RECEBIDO"
                Else
                    dVlrNota = 0
                    sStatus = String.Empty
                End If

                ' Null dates appear as placeholders; emission and entry dates use the short
                ' pattern.
                If _dtNota.Rows(x).Item("DTA_EMISSAO") IsNot DBNull.Value Then
                    sDtaEmissao = _oData.DToC(_dtNota.Rows(x).Item("DTA_EMISSAO"), True)
                Else
                    sDtaEmissao = "__/__/__"
                End If

                If _dtNota.Rows(x).Item("DTA_ENTREGA") IsNot DBNull.Value Then
                    sDtaEntrada = _oData.DToC(_dtNota.Rows(x).Item("DTA_ENTREGA"), True)
                Else
                    sDtaEntrada = "__/__/__"
                End If

                ' The delivery deadline uses the longer __/__/____ placeholder. The Alt+E check
                ' treats it as no date once slashes and underscores are removed.
                If _dtNota.Rows(x).Item("DTA_PRAZO_ENTREGA") IsNot DBNull.Value Then
                    sDtaPrazoEntrada = _oData.DToC(_dtNota.Rows(x).Item("DTA_PRAZO_ENTREGA"))
                Else
                    sDtaPrazoEntrada = "__/__/____"
                End If

                ' Raw invoice timestamp, which DeletaNota passes to its invoice statements.
                If _dtNota.Rows(x).Item("DTA_HRA_NOTA") IsNot DBNull.Value Then
                    sHrEntrada = _oData.DToST(_dtNota.Rows(x).Item("DTA_HRA_NOTA"), False)
                Else
                    sHrEntrada = String.Empty
                End If

                sAuxCnpj = _dtNota.Rows(x).Item("NRO_NOTA").ToString

                ' Values follow the ColunaGrid order. The hidden emission and entry date cells get
                ' the display text converted back with CToD for sorting, and the checkbox cell is
                ' left unset.
                NotaDataGridView.Rows.Add(_dtNota.Rows(x).Item("NRO_PEDIDO"), sDtaEmissao, _dtNota.Rows(x).Item("DSC_FANTASIA").ToString, _dtNota.Rows(x).Item("DSC_CABECARIO").ToString, Convert.ToDecimal(Auxiliares.Publicas.objAUX.FormatDec(dVlrNota, Almevik.ProPublicas.iCasasVlr, True)), sStatus, sDtaEntrada, _dtNota.Rows(x).Item("NRO_NOTA").ToString, _dtNota.Rows(x).Item("COD_LOJA"), Convert.ToInt32(_dtNota.Rows(x).Item("IDE_PEDIDO")), _dtNota.Rows(x).Item("COD_RELACIONA").ToString, _dtNota.Rows(x).Item("NRO_CNPJ").ToString, _dtNota.Rows(x).Item("CNPJLOJA").ToString, _dtNota.Rows(x).Item("FLAG_PEDIDO").ToString, _oData.CToD(sDtaEmissao), _oData.CToD(sDtaEntrada), sHrEntrada, sDtaPrazoEntrada)
            Next x

            ' Reapplies the sort remembered by NotaDataGridView_SortCompare.
            If _sOrderCol <> String.Empty Then
                Me.NotaDataGridView.Sort(Me.NotaDataGridView.Columns(_sOrderCol), _mdOrder)
            End If
            ' The stored row index is clamped to the last row before use.
            If _iCol >= 0 Then
                If _iCol > Me.NotaDataGridView.Rows.Count - 1 Then
                    _iCol = Me.NotaDataGridView.Rows.Count - 1
                End If
                Me.NotaDataGridView.CurrentCell = Me.NotaDataGridView.Rows(_iCol).Cells(ColunaGrid.pedido)
                Me.NotaDataGridView.Rows(_iCol).Selected = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Preenche Grid", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Merges the orders whose IDs are in sIdePedido, a comma list of quoted IDs, into one new
    ''' order. Returns True unless the products cannot be read, the header insert fails, the final
    ''' batch fails or an error is caught.
    ''' </summary>
    Private Function UnificaPedido(sIdePedido As String, sNroPedido As String) As Boolean
        Dim dtProdPed As New DataTable
        Dim sbInsert As New Text.StringBuilder
        Try
            dtProdPed = New DataTable
            UnificaPedido = True
            ' One read returns the product rows of all listed orders; each returned row becomes a
            ' line of the new order.
            _oComando.CommandText = CommandManutencao.SomaPedido(Trim(sIdePedido))
            ' Short-circuit order matters here. The header is inserted only when the product read
            ' succeeds and returns rows, and the lines are built only when the header insert
            ' succeeds.
            If _oAdo.GenericReadSql(dtProdPed, _oComando, "Produto", Nothing, True) AndAlso dtProdPed.Rows.Count > 0 AndAlso InsertPedido(dtProdPed) Then
                For i As Integer = 0 To dtProdPed.Rows.Count - 1
                    ' Row index i gives the line numbers 001, 002 and so on.
                    sbInsert.AppendLine(InsertProdPed(dtProdPed.Rows(i), i))
                Next
                If sbInsert.ToString <> String.Empty Then
                    ' One batch runs the DeletePedido statement for the original IDEs followed by
                    ' all the new line inserts, in a single call.
                    _oComando.CommandText = CommandManutencao.DeletePedido(Trim(sIdePedido), True)
                    _oComando.CommandText &= sbInsert.ToString
                    If _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True, True) = False Then
                        UnificaPedido = False
                        MessageBox.Show(Me, "Erro ao Unificar Pedido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        ' If that batch fails, DeletePedido is run for the new header's IDE,
                        ' quoted like the list from F2Button_Click, so the merged header does not
                        ' stay without lines.
                        _oComando.CommandText = CommandManutencao.DeletePedido("'" & _drPedidoNew.Item("IDE_PEDIDO") & "'", False)
                        If _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True, True) = False Then
                            MessageBox.Show(Me, "Não Foi Possível Limpar Pedido " & _drPedidoNew.Item("IDE_PEDIDO") & " ." & vbNewLine & "Entre Em Contato com Seu Suporte !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        End If
                    Else
                        ' The log names the original order numbers and the new IDE, and is
                        ' recorded under the new order's supplier code.
                        Conexao.Util.Registra_Ocor("Pedidos " & sNroPedido & " Unificado no Pedido " & _drPedidoNew.Item("IDE_PEDIDO") & " !", _oData.DToS(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO")), Almevik.ProPublicas.sCodLoja, "I", _drPedidoNew.Item("COD_RELACIONA"), Almevik.ProPublicas.sUser, Nothing)
                    End If
                End If
            Else
                UnificaPedido = False
            End If
        Catch ex As Exception
            UnificaPedido = False
            MessageBox.Show(Me, ex.Message, "Erro UnificaPedido", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
        Return UnificaPedido
    End Function
    ''' <summary>
    ''' Shows the occurrence records for the current row in a browser window, or nothing when none
    ''' are found. An invoiced row is looked up by store, invoice number, supplier code and invoice
    ''' date. A row without an invoice passes the supplier code in both the second and third
    ''' positions and uses the emission date. Errors are rethrown for the grid's key handler to
    ''' show.
    ''' </summary>
    Private Sub VERIFICAOCORRENCIA()
        Dim iRow As Integer = -1
        Dim dtOcor As New DataTable
        Dim frmBrowser As New Almevik.Formbrowser
        Try
            If Me.NotaDataGridView.RowCount > 0 Then
                iRow = Me.NotaDataGridView.CurrentRow.Index
                With Me.NotaDataGridView.Rows(iRow)
                    If Me.NotaDataGridView.Rows(iRow).Cells(ColunaGrid.Nota).Value <> String.Empty Then
                        _oComando.CommandText = CommandManutencao.Ocorrencia(.Cells(ColunaGrid.Loja).Value, .Cells(ColunaGrid.Nota).Value, .Cells(ColunaGrid.Relaciona).Value, _oData.DToS(.Cells(ColunaGrid.datanota).Value))
                        If _oAdo.GenericReadSql(dtOcor, _oComando, "Ocorrencia", Nothing, True) AndAlso dtOcor.Rows.Count > 0 Then
                            frmBrowser._objData = dtOcor
                            frmBrowser._sTitulo = "Ocorrência"
                            frmBrowser._sTipo = "H"
                            frmBrowser.ShowDialog(Me)
                        End If
                    Else
                        _oComando.CommandText = CommandManutencao.Ocorrencia(.Cells(ColunaGrid.Loja).Value, .Cells(ColunaGrid.Relaciona).Value, .Cells(ColunaGrid.Relaciona).Value, _oData.DToS(.Cells(ColunaGrid.dataemissao).Value))
                        If _oAdo.GenericReadSql(dtOcor, _oComando, "Ocorrencia", Nothing, True) AndAlso dtOcor.Rows.Count > 0 Then
                            frmBrowser._objData = dtOcor
                            frmBrowser._sTitulo = "Ocorrência"
                            frmBrowser._sTipo = "H"
                            frmBrowser.ShowDialog(Me)
                        End If
                    End If
                End With
            End If
        Catch ex As Exception
            Throw New Exception("Erro " & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the order query, reads it into _dtNota and fills the grid. Search values become
    ''' parameters. With no search value and an integer in _sLimite, only orders emitted on or after
    ''' the billing date minus that many days are listed, so 30 covers the last 30 days. When the
    ''' read fails or returns nothing, the grid is cleared and the form closes.
    ''' </summary>
    Private Sub VerificaPedido(sPedido As String, sNota As String, sFab As String, bExcluido As Boolean)
        Dim sLojas As String = String.Empty
        Dim dtCalculo As Date
        Try
            Auxiliares.Auxiliar.FechaShow(_oMsg)
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Verificando Pedido(s) !"
            _oMsg.Show(Me)
            _oMsg.Refresh()
            ' A new table on every load, so F12Button_Click never finds rows from an earlier
            ' query.
            _dtNota = New DataTable
            ' The connection is reattached to the shared command on every load.
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            ' bExcluido selects the variant of the base query; only the search path passes True.
            _oComando.CommandText = CommandManutencao.PedidoManutencao(bExcluido)
            _oComando.Parameters.Clear()
            If Trim(sPedido) <> String.Empty Then
                _oComando.CommandText = _oComando.CommandText & " AND TB_PEDIDO.NRO_PEDIDO = @PSQPEDIDO "
                _oComando.Parameters.AddWithValue("@PSQPEDIDO", Trim(sPedido))
            End If
            If Trim(sNota) <> String.Empty Then
                _oComando.CommandText = _oComando.CommandText & " AND TB_NOTA.NRO_NOTA = @PSQNOTA "
                _oComando.Parameters.AddWithValue("@PSQNOTA", Trim(sNota))
            End If
            If Trim(sFab) <> String.Empty Then
                _oComando.CommandText = _oComando.CommandText & " AND TB_FABRICANTE.COD_FABRICANTE = @PSQFABRICANTE "
                _oComando.Parameters.AddWithValue("@PSQFABRICANTE", Trim(sFab))
            End If
            'Adiciona Dias de Consulta
            If _sLimite.Trim <> String.Empty AndAlso Auxiliares.Publicas.objAUX.TestNumeroInt(_sLimite) = True AndAlso sFab.Trim = String.Empty AndAlso sNota.Trim = String.Empty AndAlso sPedido.Trim = String.Empty Then
                ' The date limit applies only to the unfiltered list; any search covers all dates.
                dtCalculo = _oData.DToDT(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO")).AddDays(Convert.ToInt32(_sLimite) * -1)
                _oComando.CommandText &= " AND TB_PEDIDO.DTA_EMISSAO >= '" & _oData.DToS(dtCalculo) & "' "
            End If
            'Verifica se é multiloja
            If Almevik.ProPublicas.bMultiloja = True Then
                sLojas = String.Empty
                ' Each selected store gets its own parameter. With two stores the text becomes
                ' @LOJASEL0  , @LOJASEL1, and that list replaces every @CODLOJA in the query.
                For i As Integer = 0 To _frmLoja.arrCodLojas.Count - 1
                    sLojas &= "@LOJASEL" & i.ToString & " "
                    _oComando.Parameters.AddWithValue("@LOJASEL" & i.ToString, _frmLoja.arrCodLojas(i).ToString)
                    If i < _frmLoja.arrCodLojas.Count - 1 Then
                        sLojas &= " , "
                    End If
                Next
                _oComando.CommandText = _oComando.CommandText.Replace("@CODLOJA", sLojas)
            Else
                With _oComando.Parameters
                    ' In single-store mode, @CODLOJA is bound to the current store.
                    .AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)
                End With
            End If
            ' Base order before any grid sort: status descending, then newest emission first.
            _oComando.CommandText &= " ORDER BY TB_PEDIDO.STATUS_PEDIDO DESC, TB_PEDIDO.DTA_EMISSAO DESC"
            If _oAdo.GenericReadSql(_dtNota, _oComando, "Nota", Nothing, True) AndAlso _dtNota.Rows.Count > 0 Then
                _oMsg.lblMSG.Text = "Carregando Pedido(s) !"
                Preenchegrid()
                ' When the grid already has a sort, this sort by Data ascending runs after the one
                ' Preenchegrid reapplied and replaces it.
                If NotaDataGridView.SortOrder <> SortOrder.None Then
                    NotaDataGridView.Sort(NotaDataGridView.Columns("Data"), ComponentModel.ListSortDirection.Ascending)
                End If
            Else
                If NotaDataGridView.Rows.Count > 0 Then
                    NotaDataGridView.Rows.Clear()
                End If
                NotaDataGridView.Refresh()
                System.Windows.Forms.Application.DoEvents()
                Auxiliares.Auxiliar.FechaShow(_oMsg)
                ' No rows ends the screen: after this message the form closes. The same happens
                ' after a search or a delete that leaves nothing to list.
                MessageBox.Show(Me, "Não Há Registro de Entrada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.Close()
            End If
        Catch ex As Exception
            Auxiliares.Auxiliar.FechaShow(_oMsg)
            MessageBox.Show(Me, ex.Message, "Erro VerificaPedido", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Form-level shortcuts. Alt+E reports the delivery deadline of the current order, F9 closes
    ''' the form and F12 opens the details.
    ''' </summary>
    Private Sub FormCpa010_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        Try
            Select Case e.KeyCode
                Case Keys.E
                    If Windows.Forms.Control.ModifierKeys = Keys.Alt Then
                        If Me.NotaDataGridView.Rows(Me.NotaDataGridView.CurrentRow.Index).Cells(ColunaGrid.status).Value = "GERADO" OrElse Me.NotaDataGridView.Rows(Me.NotaDataGridView.CurrentRow.Index).Cells(ColunaGrid.status).Value = "TRANSMITIDO" Then
                            ' The placeholder __/__/____ becomes empty once slashes and
                            ' underscores are removed, which means the order has no deadline.
                            If Me.NotaDataGridView.Rows(Me.NotaDataGridView.CurrentRow.Index).Cells(ColunaGrid.dta_prazo_entrega).Value.ToString.Replace("/", "").Replace("_", "").Trim <> String.Empty Then
                                MessageBox.Show(Me, "Data Prevista Para Entrega " & Me.NotaDataGridView.Rows(Me.NotaDataGridView.CurrentRow.Index).Cells(ColunaGrid.dta_prazo_entrega).Value & " !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            Else
                                MessageBox.Show(Me, "Pedido Sem Data de Entrega !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            End If
                        ElseIf Me.NotaDataGridView.Rows(Me.NotaDataGridView.CurrentRow.Index).Cells(ColunaGrid.status).Value = "FINALIZADO" Then
                            MessageBox.Show(Me, "Pedido Finalizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        End If
                    End If
                Case Keys.F9
                    F9Button_Click(sender, New EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCpa010_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Grid shortcuts. Enter opens the details, Escape closes, F1 shows occurrences, F2 merges, F3
    ''' searches, F5 toggles the current box, F6 toggles all and F8 deletes; F4 and F7 do nothing.
    ''' </summary>
    Private Sub NotaDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles NotaDataGridView.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    'F12
                    F12Button_Click(sender, New EventArgs)
                    ' Only Enter is marked as handled.
                    e.Handled = True
                Case Keys.Escape
                    'F9
                    F9Button_Click(sender, New EventArgs)
                Case Keys.F1
                    VERIFICAOCORRENCIA()
                Case Keys.F2
                    'F2
                    F2Button_Click(sender, New EventArgs)
                Case Keys.F3
                    'F3
                    F3Button_Click(sender, New EventArgs)
                Case Keys.F4
                Case Keys.F5
                    'F5
                    F5Button_Click(sender, New EventArgs)
                Case Keys.F6
                    'F6
                    F6Button_Click(sender, New EventArgs)
                Case Keys.F7
                Case Keys.F8
                    F8Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro NotaDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Runs for each pair of rows the grid compares. It records the column and direction so
    ''' Preenchegrid can repeat the sort after a reload. Columns other than Data and Entrada keep
    ''' the grid's own comparison.
    ''' </summary>
    Private Sub NotaDataGridView_SortCompare(sender As Object, e As DataGridViewSortCompareEventArgs) Handles NotaDataGridView.SortCompare
        Try
            _sOrderCol = e.Column.Name
            ' Ascending is stored unless the grid reports a descending order.
            _mdOrder = If(NotaDataGridView.SortOrder = SortOrder.Descending, ComponentModel.ListSortDirection.Descending, ComponentModel.ListSortDirection.Ascending)
            ' Data and Entrada hold display text, so their rows are compared by the hidden
            ' DataEmissao and DataNota date cells; the grid applies the sort direction.
            If e.Column.Name = "Data" Then
                e.SortResult = System.Collections.Comparer.Default.Compare(NotaDataGridView.Rows(e.RowIndex1).Cells("DataEmissao").Value, NotaDataGridView.Rows(e.RowIndex2).Cells("DataEmissao").Value)
                e.Handled = True
            ElseIf e.Column.Name = "Entrada" Then
                e.SortResult = System.Collections.Comparer.Default.Compare(NotaDataGridView.Rows(e.RowIndex1).Cells("DataNota").Value, NotaDataGridView.Rows(e.RowIndex2).Cells("DataNota").Value)
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro NotaDataGridView_SortCompare", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
