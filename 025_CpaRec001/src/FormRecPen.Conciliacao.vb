' Gives the receiving form three operations: a modal comparison of the products grid,
' reconciliation of the current note's stock movements, and deletion of an order's products
' together with its note, note products and lot. Conciliacao and DeleteProd both use the shared
' command object _oComando and the data helper _oAdo. Each builds its SQL text from generator
' classes and sends the whole batch in one execution call. They read form state such as _sCodLoja,
' _sDtNota, _Nota and _drFabricante, so that state must be loaded before either is called.
Imports System.Data.SqlClient
Imports Conexao
Imports Almevik
Imports System.Windows.Forms
Imports Auxiliares


Partial Public Class FormRecPen
    Inherits System.Windows.Forms.Form

#Region "--[Declaração dos objetos]--"

#End Region

#Region "--[ Comparar ]--"

    ''' <summary>
    ''' Shows the comparison only when the grid has rows. The form is disposed in Finally whether or
    ''' not it was shown, and any error is rethrown with a Comparar prefix.
    ''' </summary>
    Private Sub Comparar()
        Dim oFCompara = New FormCompara

        Try
            If Me.ProdutosDataGridView.RowCount > 0 Then
                oFCompara.dgvProdutos = Me.ProdutosDataGridView
                oFCompara.ShowDialog()
            End If
        Catch ex As Exception

            Throw New Exception("Comparar - " + vbCrLf + ex.Message)
        Finally
            oFCompara.Dispose()
        End Try

    End Sub

#End Region

#Region "--[ Conciliação ]--"

    ''' <summary>
    ''' Recomputes the stock before and after each movement on the note's day, then writes every row
    ''' back in one batch. Nothing is executed when the query returns no rows.
    ''' </summary>
    Protected Sub Conciliacao()
        Dim _sInsert As String = New String("")
        Dim _sDataMov1 As String = New String("")
        Dim _sDataMov2 As String = New String("")
        Dim _sCodProd As String = New String("")

        Dim dtMov As New DataTable
        Dim dtMov1 As New DataTable

        Dim _dQtdPedNota As Decimal = New Decimal
        Dim _dQtdEstNota As Decimal = New Decimal

        Try
            _oComando.CommandText = String.Empty


            ' Takes the first eight characters of the note date and covers that whole day, from
            ' 00:00:00 to 23:59:59.
            _sDataMov1 = _sDtNota.Substring(0, 8) + " 00:00:00"
            _sDataMov2 = _sDtNota.Substring(0, 8) + " 23:59:59"

            _oComando.CommandText = ClassComando.SelMovimentacao(_sCodLoja, _Nota.sNroNota, _sDataMov1, _sDataMov2)

            If _oAdo.GenericReadSql(dtMov, _oComando, "Mov", Nothing, True) Then

                If dtMov.Rows.Count > 0 Then
                    ' Clone copies only the column schema, so dtMov1 starts empty and receives the
                    ' recomputed rows.
                    dtMov1 = dtMov.Clone

                    For i As Int32 = 0 To dtMov.Rows.Count - 1
                        With dtMov.Rows(i)

                            _sCodProd = .Item("COD_PRODUTO")

                            ' Keeps a running balance per product and assumes rows of one product
                            ' arrive consecutively. A new product starts from its stored
                            ' QTD_ESTOQUE_ANTERIOR, and a repeat starts from the previous row's
                            ' result. For example, prior stock 10 with orders of 5 and then 3
                            ' gives 10→15, then 15→18.
                            If i = 0 Then
                                _dQtdEstNota = .Item("QTD_ESTOQUE_ANTERIOR")
                                _dQtdPedNota = .Item("QTD_ESTOQUE_ANTERIOR") + .Item("QTD_PEDIDO")
                            Else
                                If _sCodProd = dtMov.Rows(i - 1).Item("COD_PRODUTO") Then
                                    _dQtdEstNota = _dQtdPedNota
                                    _dQtdPedNota = _dQtdEstNota + (.Item("QTD_PEDIDO"))
                                Else
                                    _dQtdEstNota = .Item("QTD_ESTOQUE_ANTERIOR")
                                    _dQtdPedNota = .Item("QTD_ESTOQUE_ANTERIOR") + (.Item("QTD_PEDIDO"))
                                End If

                            End If

                            ' Values are added by position. The computed balances take the sixth
                            ' and eighth positions, so those columns of the query must be the ones
                            ' the next loop reads as QTD_ESTOQUE_ANTERIOR and QTD_ESTOQUE.
                            dtMov1.Rows.Add(.Item("COD_LOJA").ToString, .Item("COD_PRODUTO").ToString, .Item("NRO_MOVIMENTACAO").ToString, _
                                        .Item("DTA_MOVIMENTACAO").ToString, .Item("IDE_SEQFIS"), _dQtdEstNota, .Item("QTD_PEDIDO"), _dQtdPedNota)

                        End With
                    Next

                    For i = 0 To dtMov1.Rows.Count - 1
                        With dtMov1.Rows(i)

                            ' Each row appends one statement to _sInsert, and the whole text is
                            ' sent in the single call below.
                            _sInsert &= ClassComando.Concilia(.Item("QTD_ESTOQUE_ANTERIOR"), .Item("QTD_ESTOQUE"), _
                                                       .Item("COD_LOJA").ToString(), .Item("NRO_MOVIMENTACAO").ToString(), .Item("COD_PRODUTO").ToString(), .Item("IDE_SEQFIS"), _oData.DToST(.Item("DTA_MOVIMENTACAO").ToString, False))

                        End With
                    Next

                    _oComando.CommandText = String.Empty
                    _oComando.CommandText = _sInsert
                    _oAdo.GenericExecSqlNonQuery(_oComando, True, True, True, True)
                End If
            End If

        Catch ex As Exception

            Throw New Exception("Erro Conciliacao" + vbCrLf + ex.Message)

        End Try

    End Sub


#End Region

#Region "--[ Deleta Produto ]--"

    ''' <summary>
    ''' Returns the inverse of the execution call's result. Any exception is shown in a message box
    ''' and makes the function return False.
    ''' </summary>
    Private Function DeleteProd(ByVal sNroPedido As Object, ByVal sIdePedido As Object) As Boolean
        Dim dQtdPendente As Decimal
        Dim oDt As New DataTable
        Dim Index As Int32
        Dim _pDr As DataRow

        Try
            ' Closes any alert that is still open before a new one is shown.
            Auxiliar.FechaShow(_oMsg)
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Apagando Informação..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Show(Me)
            _oMsg.Refresh()

            _oComando.CommandText = StringConexao.SelecionaProdPed(sNroPedido, ProPublicas.sCodLoja, sIdePedido)
            If _oAdo.GenericReadSql(oDt, _oComando, "PedProd", Nothing, True) Then
                If oDt.Rows.Count > 0 Then
                    _oComando.CommandText = String.Empty
                    For Index = 0 To oDt.Rows.Count - 1
                        _pDr = oDt.Rows(Index)

                        ' dQtdPendente carries over from the previous product row. With a carried
                        ' value of 0, QTA_PEDIDA 5 and QTA_PENDENTE 3, the carried value is below
                        ' the ordered quantity, so it becomes 0. With a carried value of 8 and
                        ' QTA_PEDIDA 5, it becomes 3. With QTA_PEDIDA 0 it takes QTA_PENDENTE, and
                        ' a non-positive QTA_PENDENTE gives 0.
                        If _pDr.Item("QTA_PENDENTE") > 0 Then

                            If _pDr.Item("QTA_PEDIDA") > 0 AndAlso dQtdPendente > _pDr.Item("QTA_PEDIDA") Then
                                dQtdPendente = dQtdPendente - _pDr.Item("QTA_PEDIDA")
                            ElseIf _pDr.Item("QTA_PEDIDA") > 0 AndAlso dQtdPendente < _pDr.Item("QTA_PEDIDA") Then
                                dQtdPendente = 0
                            Else
                                dQtdPendente = _pDr.Item("QTA_PENDENTE")
                            End If
                        Else
                            dQtdPendente = 0
                        End If
                        _oComando.CommandText &= StringConexao.DeletaPedidoProduto(sNroPedido, ProPublicas.sCodLoja, _pDr.Item("cod_produto"), sIdePedido, dQtdPendente)
                    Next
                End If
            End If

            ' The note, note-product and lot deletions follow the product statements in the same
            ' batch and use the parameters set below.
            _oComando.CommandText &= vbCrLf & StringConexao.Deletenota
            _oComando.CommandText &= vbCrLf & StringConexao.DeleteNotaProduto
            _oComando.CommandText &= vbCrLf & StringConexao.DeletaLote

            With _oComando.Parameters
                ' Parameters are cleared and set once for the whole batch, so every statement sees
                ' the same order, store, note, CNPJ and movement values.
                .Clear()
                .AddWithValue("@NROPEDIDO", sNroPedido)
                .AddWithValue("@IDEPEDIDO", sIdePedido)
                .AddWithValue("@CODLOJA", _sCodLoja)
                .AddWithValue("@CODRELACIONA", Trim(_drFabricante.Item("COD_FABRICANTE")))
                .AddWithValue("@NRONOTA", Trim(Me.NotaTextBox.Text))
                .AddWithValue("@NROCNPJ", Trim(Me.CnpjTextBox.Text))
                .AddWithValue("@FLGMOVIMENTACAO", "R")
                .AddWithValue("@DTAMOVIMENTACAO", _sDtNota)
            End With


            If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            Call MessageBox.Show(Me, ex.Message, "Erro Delete Prod", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        Finally
            ' Closes the progress alert whether the deletion succeeded or failed.
            Auxiliar.FechaShow(_oMsg)
        End Try
    End Function
#End Region


End Class
