' Handles order maintenance on this form: deleting the order's note with its items and an optional
' stock return, deleting the order with adjusted pending quantities, and the function-key buttons
' that open dialogs, switch editing between the grid and the product box, and generate a new order
' for a chosen manufacturer. DeletaNota and DeletaPedido both read the current order row drPedido
' and build one concatenated SQL batch in _oComando.CommandText. Each runs that batch in a single
' GenericExecSqlNonQuery call, so a failed read stops before anything is executed. Each button
' handler acts only while its button is enabled, disables it during the work and re-enables it
' afterwards or in its catch block, so a second press during the work is ignored.
Imports Conexao.ADOSeven
Imports System.IO

Partial Public Class FormCpa011
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns False when the order has no note number, when the item read fails, or when the batch
    ''' fails; otherwise it returns the result of executing the batch.
    ''' </summary>
    Private Function DeletaNota(ByVal bVoltaEstoque As Boolean) As Boolean

        Dim dtTable As New DataTable
        Dim sComando As String = New String(String.Empty)
        Dim dtDeleta As New DataTable
        Dim drSelec() As DataRow = Nothing

        Try

            ' Default result, kept by every early exit and by an order without a note.
            DeletaNota = False

            ' Holds one row per store/product pair so that each product gets a single stock-return
            ' command even when it appears on several note items.
            dtDeleta.Columns.Add("COD_LOJA")
            dtDeleta.Columns.Add("COD_PRODUTO")
            dtDeleta.Columns.Add("QTD_PEDIDO", GetType(Decimal))
            dtDeleta.Columns.Add("NRO_NOTA")
            dtDeleta.Columns.Add("DTA_HRA_NOTA")
            dtDeleta.Columns.Add("QTD_EMBALAGEM", GetType(Decimal))

            ' Only orders with a non-blank NRO_NOTA do anything; a blank one returns False with
            ' nothing executed.
            If drPedido.Item("NRO_NOTA").ToString.Trim() <> String.Empty Then

                ' The header delete opens the batch. Item deletes and stock returns are appended
                ' after it, so everything runs together in one execution.
                sComando = CType(CommandManutencao.DeletaNota(drPedido.Item("NRO_NOTA").ToString(), drPedido.Item("DTA_HRA_NOTA").ToString(),
                        drPedido.Item("COD_LOJA").ToString(), drPedido.Item("COD_RELACIONA").ToString(),
                                                              drPedido.Item("CNPJCPF").ToString()), String)

                ' Reads the note's items by note number, note date-time and store, the same keys
                ' the header delete uses.
                _oComando.CommandText = CommandManutencao.ItensNota(drPedido.Item("NRO_NOTA").ToString(), drPedido.Item("DTA_HRA_NOTA").ToString(), drPedido.Item("COD_LOJA").ToString())

                ' If the item read finds no rows, the batch still runs with the header delete
                ' alone, and no stock is returned. If the read fails, nothing is run.
                If _historyAdo.GenericReadSql(dtTable, _oComando, "Itens") Then
                    If dtTable.Rows.Count > 0 Then

                        For i As Integer = 0 To dtTable.Rows.Count - 1
                            With dtTable.Rows(i)

                                ' Every item gets its own delete, keyed by product and IDE_SEQFIS,
                                ' so a product listed twice on the note produces two deletes but
                                ' only one aggregated row below.
                                sComando = CType(sComando & CommandManutencao.DeletaItemNota(drPedido.Item("NRO_NOTA").ToString(), drPedido.Item("DTA_HRA_NOTA").ToString(),
                                        drPedido.Item("COD_LOJA").ToString(), .Item("COD_PRODUTO").ToString(), .Item("IDE_SEQFIS")), String)

                                ' Select is skipped while dtDeleta is empty, so on the first item
                                ' drSelec is still Nothing and a new row is added.
                                If dtDeleta.Rows.Count > 0 Then
                                    drSelec = dtDeleta.Select("COD_PRODUTO = '" & .Item("COD_PRODUTO").ToString() & "' AND COD_LOJA = '" & .Item("COD_LOJA").ToString() & "'")
                                End If

                                ' Example: items A qty 2, B qty 1, A qty 3 give two rows, A = 5
                                ' and B = 1. QTD_EMBALAGEM is taken from the first item seen for
                                ' each product.
                                If IsNothing(drSelec) OrElse drSelec.Count = 0 Then
                                    dtDeleta.Rows.Add(.Item("COD_LOJA").ToString(),
                                                      .Item("COD_PRODUTO").ToString(),
                                                      .Item("QTD_PEDIDO"),
                                                      drPedido.Item("NRO_NOTA").ToString(),
                                                      drPedido.Item("DTA_HRA_NOTA").ToString(),
                                                      .Item("QTD_EMBALAGEM"))
                                Else
                                    ' Adds the item's quantity to the matching row; QTD_PEDIDO is
                                    ' typed Decimal, so += sums numerically rather than joining
                                    ' text.
                                    For ii As Integer = 0 To dtDeleta.Rows.Count - 1
                                        If dtDeleta.Rows(ii).Item("COD_PRODUTO").ToString() = .Item("COD_PRODUTO").ToString() AndAlso
                                            dtDeleta.Rows(ii).Item("COD_LOJA").ToString() = .Item("COD_LOJA").ToString() Then
                                            dtDeleta.Rows(ii).Item("QTD_PEDIDO") += .Item("QTD_PEDIDO")
                                        End If
                                    Next
                                End If
                            End With
                        Next

                    End If
                Else
                    Exit Function
                End If

                ' Stock comes back in units of QTD_PEDIDO times QTD_EMBALAGEM; for example, 5
                ' packages of 12 return 60. Without the flag, the note is deleted and stock is
                ' left unchanged.
                If bVoltaEstoque Then

                    For bVolta As Integer = 0 To dtDeleta.Rows.Count - 1
                        With dtDeleta.Rows(bVolta)
                            sComando = CType(sComando & CommandManutencao.VoltaEstoque(.Item("COD_PRODUTO").ToString(), .Item("COD_LOJA").ToString(),
                                                                               .Item("QTD_PEDIDO") * .Item("QTD_EMBALAGEM"), .Item("NRO_NOTA"),
                                                                               .Item("DTA_HRA_NOTA")), String)
                        End With
                    Next

                End If

                ' One execution for the header, the items and the stock returns.
                _oComando.CommandText = sComando
                DeletaNota = _historyAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)

            End If

        Catch ex As Exception
            ' The original exception is replaced by a new one carrying only its message, so the
            ' caller must catch it.
            Throw New Exception("Erro DeletaNota" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Fills sAux, passed by reference, with a text listing the order and each product's pending
    ''' and ordered quantities for the caller to use, and returns whether the delete batch ran.
    ''' </summary>
    Private Function DeletaPedido(ByRef sAux As String) As Boolean

        Dim dtTable As New DataTable
        Dim dQtaPend As Decimal

        Try

            _oComando.CommandText = Almevik.StringConexao.SelecionaProdPed(drPedido.Item("NRO_PEDIDO").ToString(),
                                                                              drPedido.Item("COD_LOJA").ToString(),
                                                                              Convert.ToInt32(drPedido.Item("IDE_PEDIDO").ToString()))

            ' On a failed read it returns False (the default) with sAux untouched and nothing
            ' executed.
            If Not _historyAdo.GenericReadSql(dtTable, _oComando, "Produto") Then
                Exit Function
            End If

            If dtTable.Rows.Count > 0 Then

                sAux = "Pedido: " & drPedido.Item("NRO_PEDIDO").ToString() & " ==> "

                ' The order delete starts the batch, and one product command per row is appended
                ' to it.
                _oComando.CommandText = Almevik.StringConexao.DeletaPedido(drPedido.Item("NRO_PEDIDO").ToString(),
                                                                              drPedido.Item("COD_LOJA").ToString(),
                                                                              Convert.ToInt32(drPedido.Item("IDE_PEDIDO").ToString()))

                For i As Integer = 0 To dtTable.Rows.Count - 1
                    With dtTable.Rows(i)

                        ' dQtaPend becomes the new pending value: the pending quantity minus the
                        ' ordered quantity, floored at zero. Examples: pending 10 and ordered 4
                        ' gives 6; pending 3 and ordered 4 gives 0; pending 5 and ordered 0
                        ' matches neither branch and stays 5; pending 0 or less gives 0.
                        dQtaPend = .Item("QTA_PENDENTE")

                        If dQtaPend > 0 Then
                            If .Item("QTA_PEDIDA") > 0 AndAlso
                                dQtaPend >= .Item("QTA_PEDIDA") Then
                                dQtaPend = dQtaPend - .Item("QTA_PEDIDA")
                            ElseIf .Item("QTA_PEDIDA") > 0 AndAlso
                                dQtaPend < .Item("QTA_PEDIDA") Then
                                dQtaPend = 0
                            End If
                        Else
                            dQtaPend = 0
                        End If

                        ' The log line records the quantities as read, not the adjusted dQtaPend.
                        sAux = sAux & "Produto: " & .Item("COD_PRODUTO").ToString() & " Pendente: " & .Item("QTA_PENDENTE") & " Pedida: " & .Item("QTA_PEDIDA") & vbNewLine

                        _oComando.CommandText &= Almevik.StringConexao.DeletaPedidoProduto(drPedido.Item("NRO_PEDIDO").ToString(),
                                                                                                 drPedido.Item("COD_LOJA").ToString(),
                                                                                                 .Item("COD_PRODUTO").ToString(),
                                                                                                 Convert.ToInt32(drPedido.Item("IDE_PEDIDO").ToString()),
                                                                                                 dQtaPend)
                    End With
                Next
            Else

                ' With no product rows, only the order delete is queued.
                sAux = "Pedido: " & drPedido.Item("NRO_PEDIDO").ToString() & " ==> "

                _oComando.CommandText = Almevik.StringConexao.DeletaPedido(drPedido.Item("NRO_PEDIDO").ToString(),
                                                                              drPedido.Item("COD_LOJA").ToString(),
                                                                              Convert.ToInt32(drPedido.Item("IDE_PEDIDO").ToString()))

            End If


            ' DeletaPendente is appended after the order and product commands in the same batch.
            If _oComando.CommandText <> String.Empty Then
                _oComando.CommandText &= CommandManutencao.DeletaPendente()
            End If

            DeletaPedido = _historyAdo.GenericExecSqlNonQuery(_oComando, True, False, False, True)

        Catch ex As Exception
            Throw New Exception("Deleta Pedido" & vbNewLine & ex.Message)
        End Try

    End Function


#Region "Botao e Checkbox"


    ''' <summary>
    ''' Opens the product history dialog for the grid's current row, giving it the product, its
    ''' description and any matching purchase-history rows.
    ''' </summary>
    Private Sub F2Button_Click(sender As System.Object, e As System.EventArgs) Handles F2Button.Click

        Dim fAjuda As New Almevik.FormVerCur
        Dim iLinha As Integer = -1
        Dim drAux() As DataRow = Nothing
        Dim drAux1() As DataRow = Nothing

        Try

            If F2Button.Enabled Then

                F2Button.Select()

                F2Button.Enabled = False

                If ProdutosDataGridView.Enabled AndAlso
                    ProdutosDataGridView.Rows.Count > 0 Then

                    iLinha = ProdutosDataGridView.CurrentCell.RowIndex

                    Dim iColuna As Integer = ProdutosDataGridView.CurrentCell.ColumnIndex

                    If iLinha >= 0 Then
                        With fAjuda

                            ' The store is passed only in multi-store mode.
                            If Almevik.ProPublicas.bMultiloja Then
                                .sLoja = drPedido.Item("COD_LOJA")
                            End If

                            .sCodProduto = ProdutosDataGridView.Rows(iLinha).Cells("CODIGO").Value
                            .ProdutoLabel.Text = ProdutosDataGridView.Rows(iLinha).Cells("DESCRICAO").Value

                            If _purchaseHistoryData.Tables.Count > 0 AndAlso _purchaseHistoryData.Tables(0).Rows.Count > 0 Then
                                ' The history lookup filters by the session store sCodLoja, not by
                                ' the order's COD_LOJA, and the product code is placed directly
                                ' inside the filter quotes.
                                drAux = _purchaseHistoryData.Tables(0).Select("COD_PRODUTO = '" & ProdutosDataGridView.Rows(iLinha).Cells("CODIGO").Value &
                                                                   "' AND COD_LOJA = '" & Almevik.ProPublicas.sCodLoja & "'")
                            End If

                            ' From table 0 only the first match is passed, as a single row; from
                            ' table 1 all matches are passed as an array.
                            If Not IsNothing(drAux) AndAlso drAux.Count > 0 Then
                                ._drVdaCpa = drAux(0)
                            End If

                            If _purchaseHistoryData.Tables.Count > 1 AndAlso _purchaseHistoryData.Tables(1).Rows.Count > 0 Then
                                drAux1 = _purchaseHistoryData.Tables(1).Select("COD_PRODUTO = '" & ProdutosDataGridView.Rows(iLinha).Cells("CODIGO").Value &
                                                                   "' AND COD_LOJA = '" & Almevik.ProPublicas.sCodLoja & "'")
                            End If

                            If Not IsNothing(drAux1) AndAlso drAux1.Count > 0 Then
                                ._drCpa = drAux1
                            End If

                            ' The dialog is marked verified when _sHist is "S", in either case.
                            ._bVerificado = _sHist.ToUpper = "S"

                            .ShowDialog()

                        End With
                    End If

                    ' Focus goes back to the grid once the modal dialog closes.
                    Me.ProdutosDataGridView.Select()

                End If

                Me.F2Button.Enabled = True

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F2Button_click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.F2Button.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Runs Marca(False) behind the usual enable guard.
    ''' </summary>
    Private Sub F5Button_Click(sender As System.Object, e As System.EventArgs) Handles F5Button.Click


        Try

            If F5Button.Enabled Then

                F5Button.Enabled = False

                Marca(False)

                F5Button.Enabled = True

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F5Button_click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Re-enables the button if an exception left it disabled.
            If F5Button.Enabled = False Then
                F5Button.Enabled = True
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Opens the maintenance dialog modally, giving it the shared product grid and the current
    ''' order row.
    ''' </summary>
    Private Sub F7Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F7Button.Click

        Dim fMan As New FormManure

        Try

            If F7Button.Enabled Then

                F7Button.Select()
                F7Button.Enabled = False

                With fMan

                    ' An order counts as finalized when STATUS_PEDIDO is "F" in either case; a
                    ' Nothing drPedido counts as not finalized.
                    ._bFinalizado = drPedido IsNot Nothing AndAlso drPedido.Item("STATUS_PEDIDO").ToString.ToUpper() = "F"
                    ._dgProduto = Me.ProdutosDataGridView
                    ._drPedido = drPedido
                    ._bTecnica = _bTecnica
                    .ShowDialog(Me)

                End With

                F7Button.Enabled = True

            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F7Button_click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.F7Button.Enabled = True
        End Try

    End Sub


    ''' <summary>
    ''' Switches editing between the product grid and the product text box; exactly one of them is
    ''' active after each press.
    ''' </summary>
    Private Sub F8Button_Click(sender As System.Object, e As System.EventArgs) Handles F8Button.Click

        Try

            If F8Button.Enabled Then

                F8Button.Select()
                F8Button.Enabled = False

                ProdutosDataGridView.Enabled = Not ProdutosDataGridView.Enabled

                ProdutoTextBox.ReadOnly = Not ProdutoTextBox.ReadOnly

                If ProdutoTextBox.ReadOnly Then

                    ' While read-only, the text box takes the form's background colour so it looks
                    ' inactive.
                    ProdutoTextBox.BackColor = Me.BackColor
                    ProdutoTextBox.ForeColor = Color.Black

                Else
                    ProdutoTextBox.BackColor = Color.White
                    ProdutoTextBox.ForeColor = Color.Black

                End If

                ProdutosDataGridView.Refresh()
                ' Lets the grid repaint before the focus and selection changes below.
                Application.DoEvents()

                If ProdutosDataGridView.Enabled Then

                    Botao(False)

                    ProdutosDataGridView.Focus()
                    ProdutosDataGridView.Select()

                    If ProdutosDataGridView.RowCount > 0 Then
                        ' Restores the row saved when the grid was last left. A saved index of 0
                        ' takes the else branch, which selects row 0 anyway.
                        If _selectedRowIndex > 0 Then
                            ProdutosDataGridView.Rows(_selectedRowIndex).Cells(Colunas.Compra).Selected = True
                            ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(_selectedRowIndex).Cells(Colunas.Compra)
                        Else
                            ProdutosDataGridView.Rows(0).Cells(Colunas.Compra).Selected = True
                            ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(0).Cells(Colunas.Compra)
                        End If
                    End If

                Else

                    If ProdutosDataGridView.RowCount > 0 Then
                        ' Saves the current row before leaving the grid, so the next switch back
                        ' can restore it.
                        _selectedRowIndex = ProdutosDataGridView.CurrentRow.Index
                    End If

                    Botao(True)

                    ProdutoTextBox.Focus()
                    ProdutoTextBox.SelectAll()

                End If

                F8Button.Enabled = True

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F8Button_click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F8Button.Enabled = True
        End Try

    End Sub


    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click

        Try

            If F9Button.Enabled Then

                F9Button.Select()

                F9Button.Enabled = False

                ' The confirmation defaults to No (Button2); Sair runs only on Yes.
                If MessageBox.Show("Deseja Sair da Manutenção do Pedido?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    Sair()
                End If

                F9Button.Enabled = True

            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F9Button_click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
        End Try


    End Sub

    ''' <summary>
    ''' Generates a new order for a manufacturer chosen in a dialog, then closes the form once the
    ''' order header is saved.
    ''' </summary>
    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click

        Dim fFor As New Almevik.FormCpa005
        Dim bGerar As Boolean
        Dim bSemCompra As Boolean

        Try

            If F12Button.Enabled Then

                F12Button.Select()

                F12Button.Enabled = False

                fFor.ShowDialog(Me)

                drFabricante = fFor.drFabricante

                ' If the dialog returns no manufacturer, it warns, re-enables the button and
                ' stops.
                If drFabricante Is Nothing Then
                    MessageBox.Show("Por Favor Selecione um Fabricante", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Me.F12Button.Enabled = True
                    Exit Sub
                End If

                ' When no row has a zero COMPRA, bGerar stays True and no question is asked.
                bGerar = True

                ' A single zero COMPRA cell is enough to ask the question; the loop stops at the
                ' first one.
                For i As Integer = 0 To Me.ProdutosDataGridView.RowCount - 1
                    If Me.ProdutosDataGridView.Rows(i).Cells("COMPRA").Value = 0 Then
                        bSemCompra = True
                        Exit For
                    End If
                Next

                If bSemCompra Then
                    ' The answer defaults to No, and bGerar is passed to InsertProdPed.
                    bGerar = MessageBox.Show(Me, "Mantém Produtos SEM Compra ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes
                End If


                ' The new number is shown only when the products were saved too; InsertProdPed
                ' shows its own error otherwise. The form closes either way.
                If Me.InsertPedido() Then

                    If Me.InsertProdPed(bGerar) Then
                        MessageBox.Show("O Número do Novo Pedido é " & drPedidoNew.Item("NRO_PEDIDO").ToString,
                                "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information,
                                MessageBoxDefaultButton.Button1)
                    End If

                    Me.Close()

                Else

                    ' The failure message appears only when iQtdPedido is above zero; otherwise
                    ' the failure passes silently and the form stays open.
                    If iQtdPedido > 0 Then

                        MessageBox.Show("Não Foi Possível Gerar Pedido, Tente Novamente ou Entre em Contato com o Suporte!.", "Atenção",
                                MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End If

                End If

                Me.F12Button.Enabled = True

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F12Button_click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.F12Button.Enabled = True
        End Try

    End Sub


#End Region

    ''' <summary>
    ''' Runs Marca(False) when the clicked cell's column index is 41.
    ''' </summary>
    Private Sub ProdutosDataGridView_CellClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ProdutosDataGridView.CellClick

        Try

            Dim iLin As Integer = -1
            Dim iCol As Integer = -1

            ' CurrentRow is read before the row-count check, so a click with no current row falls
            ' into the catch block and shows an error.
            iLin = Me.ProdutosDataGridView.CurrentRow.Index
            iCol = Me.ProdutosDataGridView.CurrentCell.ColumnIndex

            If ProdutosDataGridView.Rows.Count > 0 AndAlso
                iCol = 41 Then
                Marca(False)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ProdutosDataGridView_CellClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


    ''' <summary>
    ''' Deletes the per-user file built from sPathArq, "CPA" and the user name. The parts are joined
    ''' with no separator, so sPathArq has to end with one.
    ''' </summary>
    Private Function ApagaArq() As Boolean

        Try

            ApagaArq = False

            If File.Exists(Almevik.ProPublicas.sPathArq &
                           "CPA" &
                           Almevik.ProPublicas.sUser) Then
                File.Delete(Almevik.ProPublicas.sPathArq &
                            "CPA" &
                            Almevik.ProPublicas.sUser)
                ' Returns True whether the file existed or not; only a failed delete returns
                ' False.
                ApagaArq = True
            Else
                ApagaArq = True
            End If


        Catch ex As Exception
            ' After a failure, the error is shown and False is returned rather than rethrown.
            ApagaArq = False
            MessageBox.Show(ex.Message, "Erro ApagaArq", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

End Class
