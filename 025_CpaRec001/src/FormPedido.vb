''' <summary>
''' Lists the pedido rows for the manufacturer in drFabricante and the store in sLoja in a grid with
''' a check column, and lets the user mark rows, delete marked ones, or pick one and close.
''' FormPedido_Load runs the query into dtPedidos, and Brownse either builds the columns once
''' through desenhar or clears the old rows, then fills the grid through Preenche. The caller reads
''' the outcome after the form closes: bF9 is set by F9, and bSel and drPedido are set by F12. F8
''' deletes each marked row through generated SQL, logs it, then always reloads through
''' FormPedido_Load. drFabricante must be set before the form loads, because loading reads
''' COD_FABRICANTE from it.
''' </summary>
Public Class FormPedido
    Dim oData As Auxiliares.Data = New Auxiliares.Data
    ''' <summary>
    ''' Reset to False on every load and set to True only by F9Button just before closing, so the
    ''' caller can tell that the form closed through F9.
    ''' </summary>
    Public bF9 As Boolean
    ''' <summary>
    ''' Reset on every load and by F12Button. It becomes True only when at least one marked row is
    ''' not FINALIZADO.
    ''' </summary>
    Public bSel As Boolean
    Dim ocomando As Conexao.GenericCommand = New Conexao.GenericCommand
    Dim oAdo As Conexao.ADOSeven.GenericSql = New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Replaced with a new table on every load. F12Button searches it by nro_pedido and ide_pedido
    ''' to pick the row it hands back in drPedido.
    ''' </summary>
    Public dtPedidos As DataTable = New DataTable
    ''' <summary>
    ''' Set only by F12Button and never cleared on reload, so after an F12 with nothing chosen it
    ''' may still hold an earlier match. Check bSel before using it.
    ''' </summary>
    Public drPedido As DataRow = Nothing
    ''' <summary>
    ''' Required before the form loads, because FormPedido_Load reads COD_FABRICANTE from it.
    ''' F8Button also reads DSC_FANTASIA from it for the confirmation text.
    ''' </summary>
    Public drFabricante As DataRow = Nothing
    Public bAvulso As Boolean = False
    ''' <summary>
    ''' When this is still empty at load time, it is filled from ProPublicas.sCodLoja and then kept
    ''' for later reloads.
    ''' </summary>
    Public sLoja As String = String.Empty

    Private Sub F5Button_Click(sender As Object, e As EventArgs) Handles F5Button.Click
        Try
            ' The Enabled check, together with disabling the button during the action, stops a
            ' second run starting while the first is in progress. The function-key handler calls
            ' this same method, so it is guarded too. The same pattern repeats in every button
            ' handler.
            If F5Button.Enabled Then
                F5Button.Select()
                F5Button.Enabled = False
                marcar()
                F5Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F5Button", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click
        Dim marca As Boolean = False
        Try
            If F6Button.Enabled Then
                F6Button.Select()
                F6Button.Enabled = False
                If PedidosDataGridView.RowCount > 0 Then
                    For iLn As Integer = 0 To PedidosDataGridView.RowCount - 1 Step 1
                        ' The new state is the inverse of the first row's mark, and it is applied
                        ' to every row. For example, if row 0 is unmarked and row 2 is marked, all
                        ' rows end up marked, so one press selects all and the next clears all.
                        If iLn = 0 Then
                            marca = CType(Not (PedidosDataGridView.Rows.Item(iLn).Cells("Marca").Value), Boolean)
                        End If
                        PedidosDataGridView.Rows.Item(iLn).Cells("Marca").Value = marca
                    Next
                End If
                F6Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F6Button", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            ' Re-enabled here as well, so a failure part way through the loop does not leave the
            ' button disabled.
            F6Button.Enabled = True
        End Try
    End Sub

    Private Sub F8Button_Click(sender As Object, e As EventArgs) Handles F8Button.Click
        Dim sCabec As String = New String("")
        Dim sSql As String = New String("")
        Dim sComando As String = New String("")
        Dim sMsgBox As String = New String("")
        Dim frmAlert As Auxiliares.FrmShowAlert = New Auxiliares.FrmShowAlert
        Dim dtProd As DataTable = New DataTable
        Dim ds As DataSet = New DataSet
        Dim dQta As Decimal

        Try
            If F8Button.Enabled Then
                F8Button.Select()
                F8Button.Enabled = False
                ' First pass: collects the confirmation text for the marked rows. A row with
                ' CONTROLADO = "S" whose status is not GERADO is refused with a warning and left
                ' out of the text.
                For iRw As Integer = 0 To PedidosDataGridView.RowCount - 1 Step 1
                    If CType(PedidosDataGridView.Rows.Item(iRw).Cells("Marca").Value, Boolean) Then
                        If PedidosDataGridView.Rows.Item(iRw).Cells("CONTROLADO").Value.ToString = "S" Then
                            If PedidosDataGridView.Rows.Item(iRw).Cells("STATUS").Value.ToString <> "GERADO" Then
                                MessageBox.Show("Pedido " + PedidosDataGridView.Rows.Item(iRw).Cells("Numero").Value.ToString + " Com Itens Controlados, Eliminação Não Permitida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Continue For
                            End If
                        End If
                        sCabec += PedidosDataGridView.Rows.Item(iRw).Cells("Numero").Value.ToString _
                            + " - " + drFabricante("DSC_FANTASIA").ToString _
                            + " - " + PedidosDataGridView.Rows.Item(iRw).Cells("Status").Value.ToString
                    End If
                Next
                ' The prompt is shown once the first pass ends, listing whatever entries were
                ' collected. Answering No deletes nothing, but the Finally block still reloads the
                ' grid.
                If MessageBox.Show("Confirma Exclusão do Pedido ?" + vbCrLf + sCabec + " ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    For iRw As Integer = 0 To PedidosDataGridView.RowCount - 1 Step 1
                        If CType(PedidosDataGridView.Rows.Item(iRw).Cells("Marca").Value, Boolean) Then
                            ' Repeats the first pass's filter, so rows refused there are also
                            ' skipped here and never deleted.
                            If PedidosDataGridView.Rows.Item(iRw).Cells("CONTROLADO").Value.ToString = "S" Then
                                If PedidosDataGridView.Rows.Item(iRw).Cells("STATUS").Value.ToString <> "GERADO" Then
                                    Continue For
                                End If
                            End If
                            ' Cleared for each row so that neither the product SQL nor the log
                            ' text of the previous pedido carries over into this one.
                            sComando = String.Empty
                            sSql = String.Empty
                            dtProd = New DataTable
                            ocomando.CommandText = Almevik.StringConexao.SelecionaProdPed(PedidosDataGridView.Rows.Item(iRw).Cells("numero").Value,
                                                                             PedidosDataGridView.Rows.Item(iRw).Cells("loja").Value,
                                                                             Convert.ToInt32(PedidosDataGridView.Rows.Item(iRw).Cells("ide").Value))
                            If oAdo.GenericReadSql(dtProd, ocomando, "Produto") Then
                                If dtProd.Rows.Count > 0 Then
                                    sComando = "==>>"
                                    sSql = String.Empty
                                    For iPrd As Integer = 0 To dtProd.Rows.Count - 1 Step 1
                                        With dtProd.Rows(iPrd)
                                            ' Derives the quantity passed with each product's
                                            ' statement. If pending 10 and ordered 4, the result
                                            ' is 6. If pending 3 and ordered 5, the result is 0.
                                            ' If ordered is 0 or less, the pending value is used
                                            ' as is, e.g. 7. If pending is 0 or less, the result
                                            ' is 0.
                                            If .Item("QTA_PENDENTE") > 0 Then
                                                If .Item("QTA_PEDIDA") > 0 AndAlso .Item("QTA_PENDENTE") >= .Item("QTA_PEDIDA") Then
                                                    dQta = CType(.Item("QTA_PENDENTE") - .Item("QTA_PEDIDA"), Decimal)
                                                ElseIf .Item("QTA_PEDIDA") > 0 AndAlso .Item("QTA_PENDENTE") < .Item("QTA_PEDIDA") Then
                                                    dQta = CType(0, Decimal)
                                                Else
                                                    dQta = CType(.Item("QTA_PENDENTE"), Decimal)
                                                End If
                                            Else
                                                dQta = CType(0, Decimal)
                                            End If
                                            ' Starts from "==>>" and gains one line per product
                                            ' with its code, pending quantity and ordered
                                            ' quantity. The text is appended to the log entry
                                            ' only, never to the SQL.
                                            sComando &= "Produto: " & .Item("COD_PRODUTO").ToString & " Pendente: " & .Item("QTA_PENDENTE") & " Pedida: " & .Item("QTA_PEDIDA") & vbCrLf
                                            sSql += Almevik.StringConexao.DeletaPedidoProduto(PedidosDataGridView.Rows.Item(iRw).Cells("numero").Value,
                                                                                      PedidosDataGridView.Rows.Item(iRw).Cells("loja").Value,
                                                                                      .Item("COD_PRODUTO").ToString,
                                                                                      Convert.ToInt32(PedidosDataGridView.Rows.Item(iRw).Cells("IDE").Value),
                                                                                      dQta)
                                        End With
                                    Next
                                End If
                            End If
                            ' The header statement comes first and the per-product statements are
                            ' appended after it, so everything for this row runs in a single
                            ' GenericExecSqlNonQuery call. If the product read failed or returned
                            ' no rows, sSql stays empty and only the header statement runs.
                            ocomando.CommandText = Almevik.StringConexao.DeletaPedido(PedidosDataGridView.Rows.Item(iRw).Cells("numero").Value,
                                                                             PedidosDataGridView.Rows.Item(iRw).Cells("loja").Value,
                                                                             Convert.ToInt32(PedidosDataGridView.Rows.Item(iRw).Cells("ide").Value))
                            ocomando.CommandText += sSql
                            If oAdo.GenericExecSqlNonQuery(ocomando) Then
                                ' The log entry is written only when the execution reports
                                ' success. The manufacturer code goes in the fifth argument when
                                ' drFabricante is set, otherwise the store code is used there.
                                If drFabricante IsNot Nothing Then
                                    Conexao.Util.Registra_Ocor("Deletou Pedido. " + vbCrLf + "SQL: " + ocomando.CommandText + sComando,
                                                                  oData.DToST(Date.Now),
                                                                  Almevik.ProPublicas.sCodLoja,
                                                                  "G",
                                                                  drFabricante.Item("COD_FABRICANTE").ToString,
                                                                  Almevik.ProPublicas.sUser)
                                Else
                                    Conexao.Util.Registra_Ocor("Deletou Pedido. " + vbCrLf + "SQL: " + ocomando.CommandText + sComando,
                                                                  oData.DToST(Date.Now),
                                                                  Almevik.ProPublicas.sCodLoja,
                                                                  "G",
                                                                  Almevik.ProPublicas.sCodLoja,
                                                                  Almevik.ProPublicas.sUser)

                                End If
                            End If
                        End If
                    Next
                End If
                F8Button.Enabled = True
            End If
        Catch ex As Exception
            F8Button.Enabled = True
            MessageBox.Show(ex.Message, "Erro F8Button", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            ' Runs after every outcome: success, a No answer, an exception, or even a press while
            ' the button was disabled. This rebuilds the grid and resets bF9 and bSel. If nothing
            ' is left to list, Brownse closes the form.
            FormPedido_Load(sender, New System.EventArgs)
        End Try
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then
                F9Button.Select()
                F9Button.Enabled = False
                ' Set before Close so the flag is already in place when the caller reads it after
                ' the form closes.
                bF9 = True
                Close()
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F9Button", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F9Button.Enabled = True
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim num As String = String.Empty
        Dim count As Integer = 0
        Try
            If F12Button.Enabled Then
                F12Button.Select()
                F12Button.Enabled = False

                ' Cleared first so that a press with no valid marked row leaves it False.
                bSel = False
                If PedidosDataGridView.RowCount > 0 Then
                    For iLn As Integer = 0 To PedidosDataGridView.RowCount - 1 Step 1
                        ' A marked row counts only if its Status text, as written by Preenche, is
                        ' not FINALIZADO. Each counted row sets drPedido to its matching row in
                        ' dtPedidos, so the last one found wins.
                        If CType(PedidosDataGridView.Rows.Item(iLn).Cells("Marca").Value, Boolean) _
                                    AndAlso Not (PedidosDataGridView.Rows.Item(iLn).Cells("status").Value = "FINALIZADO") Then
                            bSel = True
                            count += 1
                            ' Matches on both the number and the IDE column. If no row matches,
                            ' drPedido keeps its previous value.
                            For ip As Integer = 0 To dtPedidos.Rows.Count - 1 Step 1
                                If dtPedidos.Rows(ip).Item("nro_pedido") = PedidosDataGridView.Rows.Item(iLn).Cells("NUMERO").Value _
                                    AndAlso dtPedidos.Rows(ip).Item("ide_pedido") = PedidosDataGridView.Rows.Item(iLn).Cells("IDE").Value Then
                                    drPedido = dtPedidos.Rows(ip)
                                    Exit For
                                End If
                            Next
                        ElseIf CType(PedidosDataGridView.Rows.Item(iLn).Cells("Marca").Value, Boolean) _
                                AndAlso PedidosDataGridView.Rows.Item(iLn).Cells("status").Value = "FINALIZADO" Then
                            MessageBox.Show("Seleção Inválida Para Pedido Finalizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            F12Button.Enabled = True
                            Exit Sub
                        End If
                    Next
                End If
                ' With more than one row counted, the form stays open and focus returns to the
                ' grid. With zero or one row it closes, and zero is reported through bSel staying
                ' False.
                If count > 1 Then
                    MessageBox.Show("Selecione Somente Um Pedido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    PedidosDataGridView.Select()
                Else
                    Close()
                End If
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            F12Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Any content click in the grid toggles the Marca value of the current row through marcar, not
    ''' only clicks on the check column.
    ''' </summary>
    Private Sub PedidosDataGridView_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles PedidosDataGridView.CellContentClick
        Try
            marcar()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PedidosDataGridView_CellContentClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the columns only on the first call, when the grid has none. Later calls keep the
    ''' columns and clear the rows, then call DoEvents so the empty grid repaints before it is
    ''' refilled.
    ''' </summary>
    Private Function Brownse(ByVal dtPedido As DataTable) As Integer
        Try
            If PedidosDataGridView.ColumnCount = 0 Then
                desenhar()
            Else
                PedidosDataGridView.Rows.Clear()
                PedidosDataGridView.Refresh()
                System.Windows.Forms.Application.DoEvents()
            End If
            If dtPedido.Rows.Count > 0 Then
                Preenche(dtPedido)
            Else
                ' When the query gave no rows, the form closes as long as the grid is also empty.
                ' A failed read passes an empty table here and ends the same way.
                If PedidosDataGridView.Rows.Count <= 0 Then
                    Me.Close()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Pedido Brownse", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Function

    ''' <summary>
    ''' The column order here must match the argument order in Preenche's Rows.Add: Numero, Status,
    ''' Valor, Data, Entrega, Marca, Loja, IDE, CONTROLADO. The hidden Loja, IDE and CONTROLADO
    ''' columns hold the values that F8Button and F12Button read back.
    ''' </summary>
    Private Sub desenhar()
        Dim oCheck As DataGridViewCheckBoxColumn = New DataGridViewCheckBoxColumn()

        Try
            oCheck.Name = "Marca"
            oCheck.HeaderText = ""
            oCheck.Width = 20
            With PedidosDataGridView
                .Columns.Add("Numero", "Número")
                .Columns("Numero").Width = 105
                .Columns("Numero").Visible = True
                .Columns("Numero").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns("Numero").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                ' Typed as Integer, and Preenche supplies an Int32, so the number can be compared
                ' with nro_pedido in F12Button.
                .Columns("Numero").ValueType = GetType(Integer)
                .Columns.Add("Status", "Status")
                .Columns("Status").Width = 110
                .Columns("Status").Visible = True
                .Columns("Status").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns("Status").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns.Add("Valor", "Valor")
                .Columns("Valor").Width = 90
                .Columns("Valor").Visible = True
                .Columns("Valor").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns("Valor").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns("Valor").ValueType = GetType(Decimal)
                .Columns.Add("Data", "Data")
                .Columns("Data").Width = 100
                .Columns("Data").Visible = True
                .Columns("Data").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns("Data").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns.Add("Entrega", "Entrega")
                .Columns("Entrega").Width = 100
                .Columns("Entrega").Visible = True
                .Columns("Entrega").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns("Entrega").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns.Add(oCheck)
                .Columns.Add("Loja", "Loja")
                .Columns("Loja").Width = 100
                .Columns("Loja").Visible = False
                .Columns.Add("IDE", "IDE")
                .Columns("IDE").Width = 100
                .Columns("IDE").Visible = False
                .Columns.Add("CONTROLADO", "CONTROLADO")
                .Columns("CONTROLADO").Width = 100
                .Columns("CONTROLADO").Visible = False
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Pedidos Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub FormPedido_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Both flags are reset here because this runs on the first show and again after every
            ' F8 deletion.
            bF9 = False
            bSel = False
            If sLoja = String.Empty Then
                sLoja = Almevik.ProPublicas.sCodLoja
            End If
            ocomando.Connection = Conexao.GenericCommand.GenericConnection
            ' Passes the manufacturer code, "F", the store and the status list 'G','F'. That list
            ' matches the GERADO and FINALIZADO labels Preenche produces.
            ocomando.CommandText = Almevik.StringConexao.Pedido(drFabricante.Item("COD_FABRICANTE"), "F", sLoja, "'G','F'")
            dtPedidos = New DataTable
            ' Both branches fill the grid, but Opacity is raised to 1 only when the read succeeds.
            ' After a failed read, the table passed on is still the empty one created just above.
            If oAdo.GenericReadSql(dtPedidos, ocomando, "Pedido") Then
                Me.Opacity = 1
                Brownse(dtPedidos)
            Else
                Brownse(dtPedidos)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles Marca on the row of the current cell. Any exception is swallowed, for example when
    ''' there is no current cell, so a key press or click then does nothing.
    ''' </summary>
    Private Sub marcar()
        Dim linha As Integer = -1
        Try
            linha = PedidosDataGridView.CurrentCell.RowIndex
            If linha >= 0 Then
                PedidosDataGridView.Rows.Item(linha).Cells("Marca").Value = Not (PedidosDataGridView.Rows.Item(linha).Cells("Marca").Value)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Preenche(ByVal dtPedidos As DataTable)
        Dim sValor As String = New String("")
        Dim sDta As String = New String("")

        Try
            For Ip As Integer = 0 To dtPedidos.Rows.Count - 1 Step 1
                ' Turns the one-letter status code into the label shown in the grid. sValor is not
                ' reset between rows, so an unknown code repeats the previous row's label, or
                ' shows an empty string on the first row.
                If dtPedidos.Rows.Item(Ip).Item("status_pedido") = "F" Then
                    sValor = "FINALIZADO"
                ElseIf dtPedidos.Rows.Item(Ip).Item("status_pedido") = "G" Then
                    sValor = "GERADO"
                ElseIf dtPedidos.Rows.Item(Ip).Item("status_pedido") = "R" Then
                    sValor = "RECEBIDO"
                End If
                ' A null delivery date is shown as an empty cell instead of being passed to DToC.
                If dtPedidos.Rows.Item(Ip).Item("DTA_PRAZO_ENTREGA") IsNot DBNull.Value Then
                    sDta = oData.DToC(dtPedidos.Rows.Item(Ip).Item("DTA_PRAZO_ENTREGA"))
                Else
                    sDta = String.Empty
                End If
                ' Every row starts unmarked (the False argument). Valor is formatted with
                ' ProPublicas.iCasasVlr decimal places.
                PedidosDataGridView.Rows.Add(Convert.ToInt32(dtPedidos.Rows.Item(Ip).Item("nro_pedido")),
                            sValor,
                            Auxiliares.Publicas.objAUX.FormatDec(CType(dtPedidos.Rows.Item(Ip).Item("VLR_LIQUIDO"), String), Almevik.ProPublicas.iCasasVlr),
                            oData.DToC(dtPedidos.Rows.Item(Ip).Item("DTA_EMISSAO")),
                            sDta,
                            False,
                            dtPedidos.Rows.Item(Ip).Item("COD_LOJA"),
                            dtPedidos.Rows.Item(Ip).Item("IDE_PEDIDO"),
                            dtPedidos.Rows.Item(Ip).Item("CONTROLADO"))


            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Pedidos Preenche", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the function keys to the same handlers the buttons use, so each key is still subject to
    ''' that button's Enabled guard.
    ''' </summary>
    Private Sub FormPedido_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F5
                    F5Button_Click(sender, New System.EventArgs)
                Case Keys.F6
                    F6Button_Click(sender, New System.EventArgs)
                Case Keys.F8
                    F8Button_Click(sender, New System.EventArgs)
                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Pedidos KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    Private Sub FormPedido_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' Only letters are changed. Digits and other characters pass through as typed.
        If Char.IsLetter(e.KeyChar) Then
            e.KeyChar = Char.ToUpper(e.KeyChar)
        End If
    End Sub
    Private Sub PedidosDataGridView_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles PedidosDataGridView.KeyDown
        Try
            Select Case e.KeyValue
                ' 32 is the space key code, so space toggles the mark on the current row without
                ' the mouse.
                Case 32
                    marcar()
            End Select
        Catch ex As Exception
        End Try
    End Sub

End Class
