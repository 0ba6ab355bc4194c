' Saves the purchase order's product grid to the database and toggles row selection in that grid.
' InsertProdPed walks ProdutosDataGridView and appends each row's SQL from StringConexao to the
' shared oComando. It also adds that row's parameters, so many rows travel in one batch. The batch
' is run through _adoSql every 20 rows and once more at the end, with one retry after a pause on a
' deadlock. It needs drPedidoNew, drPedido and drEmpresa already loaded, and a progress alert oMsg
' stays open until it finishes.
Imports Conexao.ADOSeven
Imports Conexao
Imports Almevik
Imports System.Data.SqlClient
Imports Auxiliares

Partial Public Class FormCpa011
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True unless an execution fails or throws, and failures show a message without
    ''' stopping the loop. When bMantem is True every row gets the insert statement; otherwise rows
    ''' whose COMPRA is zero or less get the delete statement instead.
    ''' </summary>
    Private Function InsertProdPed(ByVal bMantem As Boolean) As Boolean
        Dim nPendente As Decimal = 0
        InsertProdPed = True
        Try

            oMsg = New FrmShowAlert
            oMsg.lblMSG.Text = "Gravando Produto no Pedido"
            oMsg.lblMSG.Refresh()
            oMsg.Show(Me)
            oMsg.Refresh()

            ' Statements are concatenated onto this text, so the batch starts empty before the
            ' first row.
            oComando.CommandText = String.Empty


            For I As Integer = 0 To ProdutosDataGridView.RowCount - 1

                ' OrElse short-circuits, so COMPRA is only read when bMantem is False.
                If bMantem OrElse (Not bMantem AndAlso ProdutosDataGridView.Rows(I).Cells("COMPRA").Value > 0) Then
                    oComando.CommandText += StringConexao.InsertPedidoProduto(I)
                Else
                    oComando.CommandText += StringConexao.DeletePedidoProduto(I)
                End If
                nPendente = 0

                oMsg.lblMSG.Text = "Produto " & I & " De " & ProdutosDataGridView.RowCount - 1
                oMsg.lblMSG.Refresh()
                oMsg.Refresh()
                ' Every parameter name ends with the row index, for example @CODPRODUTO5, so the
                ' names stay distinct while several rows share one command.
                With oComando.Parameters
                    .AddWithValue("@CODPRODUTO" & I, Trim(ProdutosDataGridView.Rows(I).Cells("CODIGO").Value))
                    .AddWithValue("@DSCPRODUTO" & I, Trim(ProdutosDataGridView.Rows(I).Cells("DESCRICAO").Value))
                    ' SEQ is left-padded with zeros to three characters, for example 7 becomes
                    ' "007".
                    .AddWithValue("@NROLINDT" & I, Publicas.objSTR.PadL(ProdutosDataGridView.Rows(I).Cells("SEQ").Value, 3, "0"c))
                    .AddWithValue("@IDEPEDIDO" & I, drPedidoNew("IDE_PEDIDO"))
                    .AddWithValue("@QTAATENDIDA" & I, 0)
                    .AddWithValue("@QTAEMBALAGEM" & I, ProdutosDataGridView.Rows(I).Cells("EMBALAGEM").Value)
                    ' The pending quantity comes from the difference only when "pedido" holds a
                    ' positive number.
                    If ProdutosDataGridView.Rows(I).Cells("pedido").Value IsNot Nothing AndAlso ProdutosDataGridView.Rows(I).Cells("pedido").Value IsNot DBNull.Value AndAlso objAUX.TestNumero(ProdutosDataGridView.Rows(I).Cells("pedido").Value) AndAlso
                    Convert.ToDecimal(ProdutosDataGridView.Rows(I).Cells("pedido").Value) > 0 Then
                        ' Example: pedido 10 and COMPRA 4 give nPendente 6 with AtuPend(False).
                        ' COMPRA 12 and pedido 10 give 2 with AtuPend(True). Equal values take the
                        ' Else branch with nPendente 0.
                        If Convert.ToDecimal(ProdutosDataGridView.Rows(I).Cells("COMPRA").Value) < Convert.ToDecimal(ProdutosDataGridView.Rows(I).Cells("pedido").Value) Then 'COMPRA MENOR
                            nPendente = Convert.ToDecimal(ProdutosDataGridView.Rows(I).Cells("pedido").Value) - Convert.ToDecimal(ProdutosDataGridView.Rows(I).Cells("COMPRA").Value)
                            oComando.CommandText += StringConexao.AtuPend(False, I)
                        Else
                            nPendente = Convert.ToDecimal(ProdutosDataGridView.Rows(I).Cells("COMPRA").Value) - Convert.ToDecimal(ProdutosDataGridView.Rows(I).Cells("pedido").Value)
                            oComando.CommandText += StringConexao.AtuPend(True, I)
                        End If
                        .AddWithValue("@QTAPEND" & I, nPendente)
                    Else
                        ' Without a usable pedido value, the whole COMPRA quantity is passed as
                        ' pending.
                        oComando.CommandText += StringConexao.AtuPend(True, I)
                        .AddWithValue("@QTAPEND" & I, Convert.ToDecimal(ProdutosDataGridView.Rows(I).Cells("COMPRA").Value))
                    End If

                    .AddWithValue("@QTAPEDIDA" & I, Convert.ToDecimal(ProdutosDataGridView.Rows(I).Cells("COMPRA").Value))
                    .AddWithValue("@QTAPENDENTE" & I, Convert.ToDecimal(ProdutosDataGridView.Rows(I).Cells("COMPRA").Value))
                    .AddWithValue("@STATUSPEDIDOPRODUTO" & I, "G")
                    .AddWithValue("@VLRDESC1" & I, 0)
                    .AddWithValue("@VLRDES2" & I, 0)
                    .AddWithValue("@VLRDES3" & I, 0)
                    .AddWithValue("@VLRVENDA" & I, Convert.ToDecimal(ProdutosDataGridView.Rows(I).Cells("UNITARIO").Value))
                    .AddWithValue("@NROPEDIDO" & I, drPedidoNew("NRO_PEDIDO"))
                    .AddWithValue("@CODLOJA" & I, drPedido("cod_loja"))
                    ' The grid's CFOP is used unless _differs is set, in which case the fixed
                    ' value "1102" is sent.
                    If Not _differs Then
                        .AddWithValue("@NROCFOP" & I, (ProdutosDataGridView.Rows(I).Cells("CFOP").Value))
                    Else
                        .AddWithValue("@NROCFOP" & I, ("1102"))
                    End If

                End With

                ' Row 0 is skipped, so the first execution at I = 20 carries rows 0 to 20 (21
                ' rows), and each later one at 40, 60 and so on carries 20 rows.
                If I > 0 AndAlso I Mod 20 = 0 Then
                    oMsg.lblMSG.Text = "Gravando Produtos " & I & "!"
                    oMsg.lblMSG.Refresh()
                    oMsg.Refresh()
                    Try
                        ' A successful run clears both text and parameters, so the next batch
                        ' begins fresh and index-suffixed names cannot collide.
                        If Not _adoSql.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                            InsertProdPed = False
                            MessageBox.Show("Não Foi Possivel Adicionar os Produtos!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Else
                            oComando.CommandText = String.Empty
                            oComando.Parameters.Clear()
                        End If
                    Catch myerror As SqlException
                        ' 1205 is SQL Server's deadlock-victim error. The event is logged, the
                        ' thread sleeps 10 seconds, and the same batch is retried once. An
                        ' exception from that retry reaches the outer Catch.
                        If myerror.Number = 1205 Then 'DeadLock
                            Util.Registra_Ocor("DeadLock : " & drPedidoNew("IDE_PEDIDO") & " Tentando Novamente.", _oData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, "I", drPedidoNew("IDE_PEDIDO"), sUser, oComando.Connection)
                            System.Threading.Thread.Sleep(10000)
                            If Not _adoSql.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                                InsertProdPed = False
                                MessageBox.Show("Não Foi Possivel Adicionar os Produtos!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Else
                                oComando.CommandText = String.Empty
                                oComando.Parameters.Clear()
                            End If
                        Else
                            InsertProdPed = False
                            MessageBox.Show(myerror.Message, "Erro Insert Prod Pedido", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    End Try
                    ' Lets the form and the alert repaint during the long loop.
                    Application.DoEvents()
                End If
            Next

            ' Flushes the rows left after the last multiple of 20. For example, with 45 rows, rows
            ' 41 to 44 are written here.
            If oComando.CommandText <> String.Empty Then
                oMsg.lblMSG.Text = "Finalizando Gravação Dos Produtos!"
                oMsg.lblMSG.Refresh()
                oMsg.Refresh()
                Try
                    If Not _adoSql.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                        InsertProdPed = False
                        MessageBox.Show("Não Foi Possivel Adicionar os Produtos!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Catch myerror As SqlException
                    If myerror.Number = 1205 Then 'DeadLock
                        ' Same single deadlock retry as inside the loop, applied to the final
                        ' batch.
                        Util.Registra_Ocor("DeadLock : " & drPedidoNew("IDE_PEDIDO") & " Tentando Novamente.", _oData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, "I", drPedidoNew("IDE_PEDIDO"), sUser, oComando.Connection)
                        System.Threading.Thread.Sleep(10000)
                        If Not _adoSql.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                            InsertProdPed = False
                            MessageBox.Show("Não Foi Possivel Adicionar os Produtos!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    Else
                        InsertProdPed = False
                        MessageBox.Show(myerror.Message, "Erro Insert Prod Pedido", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End Try
            End If
            Auxiliar.FechaShow(oMsg)
            Return InsertProdPed
        Catch myerror As SqlException
            ' 2627 is SQL Server's unique or primary key violation, reported here as an already
            ' existing product number.
            If myerror.Number = 2627 Then
                MessageBox.Show("Numero de Produto(s) já Existente", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Else
                MessageBox.Show(myerror.Message, "Erro Insert Prod Pedido", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            InsertProdPed = False
            Auxiliar.FechaShow(oMsg)
        Catch ex As Exception
            InsertProdPed = False
            MessageBox.Show(ex.Message, "Erro Insert Prod Pedido", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on every path, so the alert is closed even after an exception.
            Auxiliar.FechaShow(oMsg)
        End Try
    End Function

    ''' <summary>
    ''' With bTodos, all rows take the inverse of row 0's "sel" value, so a mixed selection becomes
    ''' uniform. If row 0 is checked, every row ends up unchecked. Without bTodos, only the current
    ''' row is flipped.
    ''' </summary>
    Private Sub Marca(ByVal bTodos As Boolean)
        Dim i As Integer = 0
        Dim bValue As Boolean = False
        Try
            If ProdutosDataGridView.Rows.Count > 0 Then
                If bTodos Then
                    bValue = Not ProdutosDataGridView.Rows(i).Cells("sel").Value
                    For nRow As Integer = 0 To ProdutosDataGridView.Rows.Count - 1
                        ProdutosDataGridView.Rows(nRow).Cells("sel").Value = bValue
                    Next
                Else
                    i = ProdutosDataGridView.CurrentRow.Index
                    bValue = Not ProdutosDataGridView.Rows(i).Cells("sel").Value
                    ProdutosDataGridView.Rows(i).Cells("sel").Value = bValue
                End If
            End If
        Catch ex As Exception
            ' Any failure while toggling, including a grid with no current row, is shown to the
            ' user rather than thrown.
            MessageBox.Show(ex.Message, "Erro Marca", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
