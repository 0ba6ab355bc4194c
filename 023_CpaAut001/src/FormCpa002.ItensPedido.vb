' Writes one store's purchase order to the database. InsertPedMult gets the next order number and
' inserts the order header, with totals taken from that store's grid columns. It then reloads the
' new row into _drPedidoNew. InsertProdPed writes each selected product line against that row,
' reading IDE_PEDIDO and NRO_PEDIDO from _drPedidoNew, so it relies on an earlier InsertPedMult
' that found the row. Both share the form's _oComando, _oAdo and _oMsg alert window, catch SQL and
' general exceptions, and return False on failure.
Imports system.Text
Imports ZenreRa.Welsarel
Imports Conexao
Imports Almevik
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas

Partial Public Class FormCpa002
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds SQL text for each selected product row and sends it as batches of concatenated
    ''' statements rather than one round trip per product. It returns True only after every batch
    ''' and the final remainder have run.
    ''' </summary>
    Private Function InsertProdPed() As Boolean
        Dim dt As New DataTable
        Dim sbIns As New StringBuilder
        Try
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Gravando Produtos no Pedido !"
            _oMsg.lblMSG.Refresh()
            _oMsg.Show(Me)
            _oMsg.Refresh()

            ' Default result, so every Exit Function before the success path returns False.
            InsertProdPed = False
            For iContre As Integer = 0 To ProdutosDataGridView.RowCount - 1
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                ' Skips unchecked rows and rows whose COMPRA is not positive. This uses the plain
                ' COMPRA column, not the per-store columns summed in InsertPedMult.
                If CBool(ProdutosDataGridView.Rows(iContre).Cells("SEL").Value) AndAlso ProdutosDataGridView.Rows(iContre).Cells("COMPRA").Value > 0 Then
                    dt = New DataTable
                    ' Reads the product's existing line on this order, keyed by store, trimmed
                    ' product code and the order id and number from _drPedidoNew.
                    _oComando.CommandText = StringConexao.SelecionaPedidoProduto(sCodLoja, Trim(CStr(ProdutosDataGridView.Rows(iContre).Cells("CODIGO").Value)), CInt(_drPedidoNew.Item("IDE_PEDIDO")), CStr(_drPedidoNew.Item("NRO_PEDIDO")), "1102")
                    ' When the read call returns True an update statement is appended. The insert
                    ' statement is used only when the read call returns False.
                    If _oAdo.GenericReadSql(dt, _oComando, "PedProd", Nothing, True) AndAlso dt.Rows.Count >= 0 Then
                        ' Apostrophes are stripped from the description because it is placed
                        ' inside SQL text, where a single quote would end the string literal.
                        ' COMPRA fills two quantity slots and the other numeric slots are zero.
                        sbIns.AppendLine(StringConexao.AtualizaPedidoProduo(sCodLoja, Trim(CStr(ProdutosDataGridView.Rows(iContre).Cells("DESCRICAO").Value.ToString.Replace("'", ""))), objSTR.PadL(CStr(ProdutosDataGridView.Rows(iContre).Cells("SEQ").Value), 3, "0"c), CDec(0), Convert.ToDecimal(ProdutosDataGridView.Rows(iContre).Cells("EMBALAGEM").Value), Convert.ToDecimal(ProdutosDataGridView.Rows(iContre).Cells("COMPRA").Value), Convert.ToDecimal(ProdutosDataGridView.Rows(iContre).Cells("COMPRA").Value), "G", CDec(0), CDec(0), CDec(0), Convert.ToDecimal(ProdutosDataGridView.Rows(iContre).Cells("UNITARIO").Value), Trim(CStr(ProdutosDataGridView.Rows(iContre).Cells("CODIGO").Value)), CInt(_drPedidoNew.Item("IDE_PEDIDO")), CStr(_drPedidoNew.Item("NRO_PEDIDO")), "1102"))
                    Else
                        sbIns.AppendLine(StringConexao.InserirPedidoProduto(sCodLoja, Trim(CStr(ProdutosDataGridView.Rows(iContre).Cells("DESCRICAO").Value.ToString.Replace("'", ""))), objSTR.PadL(CStr(ProdutosDataGridView.Rows(iContre).Cells("SEQ").Value), 3, "0"c), CDec(0), Convert.ToDecimal(ProdutosDataGridView.Rows(iContre).Cells("EMBALAGEM").Value), Convert.ToDecimal(ProdutosDataGridView.Rows(iContre).Cells("COMPRA").Value), Convert.ToDecimal(ProdutosDataGridView.Rows(iContre).Cells("COMPRA").Value), "G", CDec(0), CDec(0), CDec(0), Convert.ToDecimal(ProdutosDataGridView.Rows(iContre).Cells("UNITARIO").Value), Trim(CStr(ProdutosDataGridView.Rows(iContre).Cells("CODIGO").Value)), CInt(_drPedidoNew.Item("IDE_PEDIDO")), CStr(_drPedidoNew.Item("NRO_PEDIDO")), "1102"))
                    End If
                    ' Every written line also appends an AtuPend statement with the same product
                    ' and quantity, so both go out in the same batch.
                    sbIns.AppendLine(StringConexao.AtuPend(True, sCodLoja, Trim(CStr(ProdutosDataGridView.Rows(iContre).Cells("CODIGO").Value)), Convert.ToDecimal(ProdutosDataGridView.Rows(iContre).Cells("COMPRA").Value)))
                    ' Flushes on every 100th grid index, counted over all rows and not only
                    ' selected ones. With 250 rows, flushes happen at indexes 100 and 200 only if
                    ' those rows are themselves written; everything else waits for the final
                    ' flush.
                    If iContre > 0 AndAlso iContre Mod 100 = 0 Then
                        Try
                            _oMsg.lblMSG.Text = "Gravando Produtos no Pedido (" & iContre & ")!"
                            _oMsg.lblMSG.Refresh()
                            _oMsg.Refresh()
                            ' Lets the alert repaint before the batch call blocks the UI thread.
                            Application.DoEvents()
                            _oComando.CommandText = sbIns.ToString
                            If Not _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                                InsertProdPed = False
                                MessageBox.Show(Me, "Não Foi Possível Gravar Produtos no Pedido!", "Erro InsertProdPed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Exit Function
                            Else
                                ' The builder is cleared only after a successful run, so
                                ' statements already sent are not repeated.
                                sbIns.Clear()
                            End If
                        Catch ex As SqlClient.SqlException
                            ' SQL Server error 1205 marks this session as a deadlock victim. The
                            ' event is logged, the thread waits ten seconds and the same command
                            ' text is retried once. A second failure ends with False.
                            If ex.Number = 1205 Then
                                Conexao.Util.Registra_Ocor("DeadLock : " & _drPedidoNew.Item("NRO_PEDIDO") & "=>" & _drPedidoNew.Item("NRO_PEDIDO") & " Tentando Novamente.", objDATA.DToS(drEmpresa("DTA_FATURAMENTO")), ProPublicas.sCodLoja, "I", _drPedidoNew.Item("IDE_PEDIDO"), ProPublicas.sUser, _oComando.Connection)
                                System.Threading.Thread.Sleep(10000)
                                If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                                    sbIns.Clear()
                                Else
                                    InsertProdPed = False
                                    System.Windows.Forms.MessageBox.Show("Não Foi Possivel Adicionar os Produtos!", "Atenção", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                                    Exit Function
                                End If
                            Else
                                MessageBox.Show(ex.Message, "Erro Insert Prod Pedido", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                InsertProdPed = False
                                Exit Function
                            End If
                        End Try
                    End If
                End If
            Next
            ' Sends whatever is left after the last 100-row flush. An empty builder means nothing
            ' is pending, so the call is skipped.
            _oComando.CommandText = sbIns.ToString
            If _oComando.CommandText <> String.Empty Then
                Try
                    _oMsg.lblMSG.Text = "Gravando Produtos no Pedido !"
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()
                    Application.DoEvents()
                    ' Unlike the batch flush, a False result here returns without a message box.
                    If Not _oAdo.GenericExecSqlNonQuery(_oComando, True, False, False, True) Then Exit Function
                Catch ex As Data.SqlClient.SqlException
                    If ex.Number = 1205 Then
                        Conexao.Util.Registra_Ocor("DeadLock : " & _drPedidoNew.Item("NRO_PEDIDO") & "=>" & _drPedidoNew.Item("NRO_PEDIDO") & " Tentando Novamente.", objDATA.DToS(drEmpresa("DTA_FATURAMENTO")), ProPublicas.sCodLoja, "I", _drPedidoNew.Item("IDE_PEDIDO"), ProPublicas.sUser, _oComando.Connection)
                        System.Threading.Thread.Sleep(10000)
                        ' A successful retry falls through the empty branch to the success path.
                        If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                        Else
                            InsertProdPed = False
                            System.Windows.Forms.MessageBox.Show("Não Foi Possivel Adicionar os Produtos!", "Atenção", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                            Exit Function
                        End If
                    Else
                        MessageBox.Show(ex.Message, "Erro Insert Prod Pedido", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        InsertProdPed = False
                        Exit Function
                    End If
                End Try
            End If
            Auxiliares.Auxiliar.FechaShow(_oMsg)
            InsertProdPed = True
            Exit Function
        Catch ex As Data.SqlClient.SqlException
            ' Inner exception text is appended to the message only when one exists.
            Dim sInner As String = If(ex.InnerException IsNot Nothing, ex.InnerException.Message, String.Empty)
            ' 2627 is SQL Server's unique-key violation, reported here as a duplicate order
            ' number.
            If ex.Number = 2627 Then
                MessageBox.Show(Me, "Número de Pedido já Existe!" & vbNewLine & "Mensagem: " & ex.Message & vbNewLine & "Código De Erro: " & CStr(ex.ErrorCode) _
                                & vbNewLine & "Linha: " & CStr(ex.LineNumber) & vbNewLine & "Status: " & CStr(ex.State) & vbNewLine & "Exceção: " & sInner, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show(Me, "Mensagem: " & ex.Message & vbNewLine & "Código De Erro: " & CStr(ex.ErrorCode) _
                                & vbNewLine & "Linha: " & CStr(ex.LineNumber) & vbNewLine & "Status: " & CStr(ex.State) & vbNewLine & "Exceção: " & sInner, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            InsertProdPed = False
            Auxiliares.Auxiliar.FechaShow(_oMsg)
            Exit Function
        Catch ex As Exception
            InsertProdPed = False
            MessageBox.Show(Me, ex.Message, "Erro InsertProdPed", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Function
        Finally
            ' FechaShow runs on every exit path, including the Exit Function calls inside the
            ' loop.
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Function
    ''' <summary>
    ''' Inserts the order header for store sLoja and loads the new row into _drPedidoNew. Through
    ''' ByRef, sLoja can come back empty when the user accepts a store with nothing to order.
    ''' </summary>
    Private Function InsertPedMult(ByRef sLoja As String) As Boolean
        Dim sDtaEmi As String = String.Empty
        Dim dTotal As Decimal = 0
        Dim sNroPed As String = String.Empty
        Dim dt As New DataTable
        Try
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Gravando Pedido..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Show(Me)
            _oMsg.Refresh()
            ' True is set first, so a successful header insert still returns True even if the
            ' reload finds no row and _drPedidoNew stays Nothing.
            InsertPedMult = True
            'Pegano o Próximo Número do Pedido

            _oComando.CommandText = StringConexao.NextPed
            ' The shared command may still hold parameters from an earlier use, so they are
            ' cleared before binding.
            _oComando.Parameters.Clear()
            _oComando.Parameters.AddWithValue("@CODLOJA", sLoja)
            _oComando.Parameters.AddWithValue("@CODRELACIONA", _drFabricante("COD_FABRICANTE"))
            ' The number comes from the first row's NRO_PEDIDO, or "1" when no row comes back. If
            ' the read returns False, sNroPed stays empty and that empty value is bound to
            ' @NROPEDIDO.
            If _oAdo.GenericReadSql(dt, _oComando, "Pedido", Nothing, False) AndAlso sNroPed = String.Empty Then
                If dt.Rows.Count > 0 Then
                    sNroPed = CStr(dt.Rows(0).Item("NRO_PEDIDO"))
                Else
                    sNroPed = "1"
                End If

            End If
            'Gerando Pedido
            _oComando.CommandText = StringConexao.InsertPedido
            ' The emission date is the company's billing date from drEmpresa, not the system
            ' clock.
            sDtaEmi = objDATA.DToST(drEmpresa("DTA_FATURAMENTO"), False)
            _dQtdPedido = 0
            ' Sums store-specific columns over every grid row regardless of selection, e.g.
            ' TOTAL02 and COMPRA02 when sLoja is "02". _dQtdPedido is a form field, reset so it
            ' holds only this store's quantity.
            For iCont As Integer = 0 To ProdutosDataGridView.Rows.Count - 1
                dTotal += ProdutosDataGridView.Rows(iCont).Cells("TOTAL" & sLoja).Value
                _dQtdPedido += ProdutosDataGridView.Rows(iCont).Cells("COMPRA" & sLoja).Value
            Next
            ' Both sums must be positive. If every COMPRA column for the store is 0, no header is
            ' written and the user is asked instead.
            If dTotal > 0 AndAlso _dQtdPedido > 0 Then
                With _oComando.Parameters
                    .Clear()
                    .AddWithValue("@NROPEDIDO", sNroPed)
                    .AddWithValue("@CODRELACIONA", _drFabricante("cod_fabricante"))
                    .AddWithValue("@CODUSER", sUser)
                    .AddWithValue("@DTAEMISSAO", sDtaEmi)
                    .AddWithValue("@DSCCABECARIO", "COMPRA\MULTILOJA")
                    ' The delivery date is always null. Only the deadline comes from _sDtEntrega,
                    ' and an empty string is stored as null.
                    .AddWithValue("@DTAENTREGA", DBNull.Value)
                    If _sDtEntrega = String.Empty Then
                        .AddWithValue("@DTAPRAZOENTREGA", DBNull.Value)
                    Else
                        .AddWithValue("@DTAPRAZOENTREGA", _sDtEntrega)
                    End If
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
                    ' Gross and net both equal dTotal because every discount, freight and tax
                    ' parameter is zero.
                    .AddWithValue("@VLRBRUTO", dTotal)
                    .AddWithValue("@VLRLIQUIDO", dTotal)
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
                If Not _oAdo.GenericExecSqlNonQuery(_oComando, False, False, False, True) Then
                    InsertPedMult = False
                    Exit Function
                Else
                    ' Reloads the new header by filtering the store's order query on the number
                    ' just used, so InsertProdPed can read its IDE_PEDIDO.
                    _oComando.CommandText = StringConexao.Pedido(CStr(_drFabricante("COD_FABRICANTE")), "F", sLoja, String.Empty, False)
                    _oComando.CommandText &= " AND NRO_PEDIDO = @NROPEDIDO "
                    _oComando.Parameters.Clear()
                    _oComando.Parameters.AddWithValue("@NROPEDIDO", sNroPed)
                    dt = New DataTable
                    ' Cleared first so a failed reload cannot leave the row from a previous store
                    ' in place.
                    _drPedidoNew = Nothing
                    If _oAdo.GenericReadSql(dt, _oComando, "Pedido", Nothing, False) AndAlso dt.Rows.Count > 0 Then
                        _drPedidoNew = dt.Rows(0)
                    End If
                End If
            Else
                ' The default button is No. Yes returns True but clears the ByRef sLoja,
                ' signalling that no order was created for this store. No returns False.
                If MessageBox.Show(Me, "Não Há Itens Selecionados Para o Pedido da Loja " & sLoja & ". Continua Mesmo Assim? ", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    InsertPedMult = True
                    sLoja = String.Empty
                Else
                    InsertPedMult = False
                End If
            End If
        Catch ex As Data.SqlClient.SqlException
            ' Only duplicate-key errors show a message; other SQL errors return False without one.
            If ex.Number = 2627 Then
                MessageBox.Show(Me, "Número de Pedido já Existente !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            InsertPedMult = False
            Exit Function
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro InsertPedMult", MessageBoxButtons.OK, MessageBoxIcon.Error)
            InsertPedMult = False
            Exit Function
        Finally
            ' Closes the alert on every exit path, including the early returns above.
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Function
End Class
