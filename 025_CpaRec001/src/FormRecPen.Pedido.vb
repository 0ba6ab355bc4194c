' Prepares the database updates that close out a received order. The order header and each product
' line become SQL text that is appended to the shared _sAux buffer, while the retained tax values
' for each product are executed at once through _oComando. Each method first closes any alert left
' in _oMsg with FechaShow, shows its own progress alert and closes it again in Finally, so no
' earlier alert stays open. Errors are shown in a message box and turned into a False result
' instead of being thrown.
Imports System.Data.SqlClient
Imports Almevik.ProPublicas
Imports Auxiliares.Publicas
Imports Conexao
Imports Conexao.Util
Imports Auxiliares
Imports Almevik

Partial Public Class FormRecPen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when ClassComando.AtualizaPedido yields text, which is added to _sAux instead
    ''' of being run here. An empty statement gives False and leaves _sAux unchanged. The declared
    ''' type is Object, but every path yields a Boolean.
    ''' </summary>
    Private Function AtualizaPedido(sNroPedido As String, sIdePedido As String) As Object
        Dim sSql As String = String.Empty
        Try
            FechaShow(_oMsg)
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Atualizando Pedido..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Show(Me)
            _oMsg.Refresh()

            ' The date typed in DataMaskedTextBox goes through _oData.CToS before it enters the
            ' statement, together with the fixed flag "F" and the store code.
            sSql = ClassComando.AtualizaPedido("F", _oData.CToS(DataMaskedTextBox.Text), sNroPedido, sIdePedido, _sCodLoja)
            If sSql <> String.Empty Then
                _sAux &= sSql
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            sSql = String.Empty
            AtualizaPedido = False
            MessageBox.Show(Me, ex.Message, "Erro Atualiza Pedido", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally

            FechaShow(_oMsg)
        End Try
    End Function

    Private Function AtualizaProdPedido() As Boolean
        Dim sSql As String = String.Empty
        Dim sAux As String

        Try
            FechaShow(_oMsg)
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Atualizando Pedido..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Show(Me)
            _oMsg.Refresh()

            AtualizaProdPedido = True
            For i As Integer = 0 To ProdutosDataGridView.RowCount - 1
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                ' ORDEM is trimmed and padded on the left with zeros to three characters, so "7"
                ' becomes "007". The flag "F" and the two zero arguments are the same for every
                ' row, and the order keys come from _drPedido.
                sAux = StringConexao.AtualizaPedidoProduto(objSTR.PadL(Trim(ProdutosDataGridView.Rows(i).Cells("ORDEM").Value), 3, "0"c),
                                                              CDec(ProdutosDataGridView.Rows(i).Cells("RECEBIDO").Value),
                                                              CDec(ProdutosDataGridView.Rows(i).Cells("PEDIDO").Value),
                                                              CDec(ProdutosDataGridView.Rows(i).Cells("FALTAS").Value), "F",
                                                              CDec(ProdutosDataGridView.Rows(i).Cells("DESCONTO").Value),
                                                              0,
                                                              0,
                                                              CDec(ProdutosDataGridView.Rows(i).Cells("UNITARIO").Value),
                                                              _sCodLoja,
                                                              Trim(ProdutosDataGridView.Rows(i).Cells("CODIGO").Value),
                                                              _drPedido("NRO_PEDIDO"),
                                                              _drPedido("IDE_PEDIDO"))
                ' Statements are collected in the local sSql and copied to _sAux only after the
                ' loop, so an error in any row leaves _sAux untouched.
                sSql &= sAux
                ' _bEmbalagem is set here but never cleared. One row with EMBALAGEM above 1 keeps
                ' it True.
                If _bEmbalagem = False Then
                    If ProdutosDataGridView.Rows(i).Cells("EMBALAGEM").Value > 1 Then
                        _bEmbalagem = True
                    End If
                End If
            Next
            ' An empty grid produces no statements, so the method returns False.
            If sSql <> String.Empty Then
                _sAux &= sSql
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            AtualizaProdPedido = False
            sSql = String.Empty
            MessageBox.Show(Me, ex.Message, "Erro Atualiza Pedido Produto", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            FechaShow(_oMsg)
        End Try
    End Function

    Private Function AtualizaRetido() As Boolean
        Dim dRetido, dRetidoICMS, dIcmsSubs As Decimal
        Dim _oTable As New DataTable
        Dim _oTRetido As New DataTable
        Dim _Sql, _SqlWhere As String


        _Sql = String.Empty

        Dim _AtualizaRet As String = String.Empty
        Dim _LogMod As String = String.Empty


        Try


            AtualizaRetido = True
            FechaShow(_oMsg)
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Verificando Valores Retido"
            _oMsg.Show()
            _oComando.CommandText = String.Empty
            For i As Integer = 0 To ProdutosDataGridView.Rows.Count - 1
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                ' Only rows with at least one unit received are updated. This keeps the divisions
                ' below from dividing by zero, and it also skips a row with 0.5 received.
                If ProdutosDataGridView.Rows(i).Cells("RECEBIDO").Value >= 1 Then
                    dRetido = 0 : dRetidoICMS = 0 : dIcmsSubs = 0
                    If ProdutosDataGridView.Rows(i).Cells("BASERET").Value IsNot Nothing Then
                        If ProdutosDataGridView.Rows(i).Cells("BASERET").Value > 0 Then
                            ' The retained base becomes a per-unit value: BASERET 120 with
                            ' RECEBIDO 4 gives 30. An empty or non-positive cell leaves the value
                            ' at zero, and the two ICMS values below follow the same rule.
                            dRetido = CDec(ProdutosDataGridView.Rows(i).Cells("BASERET").Value / ProdutosDataGridView.Rows(i).Cells("RECEBIDO").Value)
                        End If
                    End If
                    If ProdutosDataGridView.Rows(i).Cells("ICMSRET").Value IsNot Nothing Then
                        If ProdutosDataGridView.Rows(i).Cells("ICMSRET").Value > 0 Then
                            dRetidoICMS = CDec(ProdutosDataGridView.Rows(i).Cells("ICMSRET").Value / ProdutosDataGridView.Rows(i).Cells("RECEBIDO").Value)
                        End If
                    End If
                    If ProdutosDataGridView.Rows(i).Cells("ICMSSUBSTITUTO").Value IsNot Nothing Then
                        If ProdutosDataGridView.Rows(i).Cells("ICMSSUBSTITUTO").Value > 0 Then
                            dIcmsSubs = CDec(ProdutosDataGridView.Rows(i).Cells("ICMSSUBSTITUTO").Value / ProdutosDataGridView.Rows(i).Cells("RECEBIDO").Value)
                        End If
                    End If
                    ' Each product's statement ends with a line break, so the whole batch runs as
                    ' one command text.
                    _AtualizaRet &= ClassComando.AtualizaRetido(Trim(ProdutosDataGridView.Rows(i).Cells("CODIGO").Value), _sCodLoja, dRetido, dRetidoICMS, dIcmsSubs) & vbCrLf


                    _LogMod = String.Empty
                    _LogMod &= "Alteração de RETIDO: "
                    _LogMod &= "BASE RETIDA: " & dRetido & " "
                    _LogMod &= "ICMS RETIDA: " & dRetidoICMS & " "
                    _LogMod &= "ICMS SUBSTITUTO: " & dIcmsSubs & " "

                    ' Registra_Ocor is called for each product before the batch runs, whatever the
                    ' later execution returns.
                    Registra_Ocor("Produto Atualizado Retido na Recepção  " & _LogMod & " Nota: " & NotaTextBox.Text, _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")), _sCodLoja, "G", Trim(ProdutosDataGridView.Rows(i).Cells("CODIGO").Value), ProPublicas.sUser, Nothing)

                End If
            Next

            ' With no qualifying rows nothing is executed, and the method still returns True.
            If _AtualizaRet.Trim <> String.Empty Then
                _oComando.CommandText = _AtualizaRet


                ' Unlike the two methods above, these statements are executed here through _oAdo
                ' rather than appended to _sAux. A False result from the call makes the method
                ' return False.
                If _oAdo.GenericExecSqlNonQuery(_oComando, True, True, True, True) = False Then
                    AtualizaRetido = False
                End If
            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AtualizaRetido", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            AtualizaRetido = False
        Finally
            FechaShow(_oMsg)
        End Try

    End Function

End Class
