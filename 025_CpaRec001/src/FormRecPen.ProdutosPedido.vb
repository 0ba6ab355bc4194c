' Builds the product lines of an order being received from the rows of ProdutosDataGridView and
' the current order row _drPedido, then appends the insert statements to the shared _sAux text
' rather than running them here. With bFalta False it records received, ordered and missing
' quantities with status F, then goes on to InsertNota and InsertProdNota. With bFalta True it
' records only rows that still have missing quantities, as new lines with status G. When _bProd is
' set and bFalta is False, it updates existing lines through AtualizaProdPedido instead. A
' progress window held in _oMsg is shown during the row loop.
Imports System.Data.SqlClient

Imports Conexao.ADOSeven
Imports Conexao.Publicas
Imports Conexao.GenericCommand
Imports Conexao.GenericConnection

Imports Auxiliares
Imports Auxiliares.Publicas


Imports Almevik

Partial Public Class FormRecPen
    Inherits System.Windows.Forms.Form


#Region "Insert Produtos"
    ''' <summary>
    ''' Returns False when a command fails, when no row qualifies, or when the note steps fail; SQL
    ''' errors and other exceptions are shown to the user and then thrown again to the caller.
    ''' </summary>
    Private Function InsertProdPed(ByVal bFalta As Boolean) As Boolean
        Dim bProdFinal As Boolean = True
        Dim sSqlAux As String = String.Empty
        Try
            ' ****************************************
            '               PRODUTOS
            ' ****************************************

            If Not _bProd OrElse bFalta Then

                ' Any earlier alert is closed before a new one is created, so _oMsg refers to a
                ' single progress window.
                Auxiliar.FechaShow(_oMsg)
                _oMsg = New Auxiliares.FrmShowAlert
                _oMsg.lblMSG.Text = "Gravando Produto no Pedido..."
                _oMsg.lblMSG.Refresh()
                _oMsg.Show(Me)
                _oMsg.Refresh()

                For i As Integer = 0 To ProdutosDataGridView.RowCount - 1

                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()

                    ' In the shortage run, a row whose FALTAS is zero or negative is skipped. For
                    ' example, FALTAS 0 skips the row, and FALTAS 2 becomes a new line ordering 2
                    ' units.
                    If bFalta AndAlso Val(ProdutosDataGridView.Rows(i).Cells("FALTAS").Value) <= 0 Then
                        bProdFinal = False
                    Else
                        bProdFinal = True
                    End If

                    If bProdFinal Then

                        With _itens
                            .sCodProd = Trim(ProdutosDataGridView.Rows(i).Cells("CODIGO").Value)
                            .sDscProd = Trim(ProdutosDataGridView.Rows(i).Cells("DESCRICAO").Value)
                            .sNroLindT = objSTR.PadL(Trim(ProdutosDataGridView.Rows(i).Cells("ORDEM").Value), 3, "0"c)
                            .sIdePed = _drPedido("IDE_PEDIDO")
                            .dQtaEmb = ProdutosDataGridView.Rows(i).Cells("EMBALAGEM").Value
                            .dVlrDesc2 = 0
                            .dVlrDesc3 = 0
                            .sNroPed = _drPedido("NRO_PEDIDO")
                            .sCodLoja = _sCodLoja
                            .sNroCFOP = Trim(ProdutosDataGridView.Rows(i).Cells("CFOP").Value)
                            ' A normal receipt keeps the real received, ordered and missing
                            ' quantities together with the row's discount and unit price.
                            If Not bFalta Then
                                .dQtaAten = ProdutosDataGridView.Rows(i).Cells("RECEBIDO").Value
                                .dQtaPed = ProdutosDataGridView.Rows(i).Cells("PEDIDO").Value
                                .dQtaPend = ProdutosDataGridView.Rows(i).Cells("FALTAS").Value
                                .sStsPed = "F"
                                .dVlrDesc1 = ProdutosDataGridView.Rows(i).Cells("DESCONTO").Value
                                .dVlrVenda = ProdutosDataGridView.Rows(i).Cells("UNITARIO").Value
                            Else
                                .dQtaAten = 0
                                .dQtaPed = ProdutosDataGridView.Rows(i).Cells("FALTAS").Value
                                .dQtaPend = 0
                                .sStsPed = "G"
                                .dVlrDesc1 = 0
                                .dVlrVenda = ProdutosDataGridView.Rows(i).Cells("UNITARIO").Value
                            End If

                            ' A failure of this command ends the method before this row's insert
                            ' text is appended.
                            If Not _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then

                                Return False

                            End If

                            ' _bEmbalagem is only ever set here and never reset, so once any row
                            ' has a package quantity above 1 it stays True.
                            If Not _bEmbalagem AndAlso ProdutosDataGridView.Rows(i).Cells("EMBALAGEM").Value > 1 Then

                                _bEmbalagem = True

                            End If

                            ' The statement text is collected, not executed; it only reaches _sAux
                            ' after the loop finishes.
                            sSqlAux += ClassComando.InsertPedidoProduto(.sCodProd, .sDscProd, .sNroLindT, .sIdePed, .sStsPed, .sNroPed, .sCodLoja,
                                                                        .sNroCFOP, .dQtaAten, .dQtaEmb, .dQtaPed, .dQtaPend, .dVlrDesc1, .dVlrDesc2,
                                                                        .dVlrDesc3, .dVlrVenda)
                        End With

                    End If

                Next

                ' Empty text means no row qualified, such as a shortage run where every FALTAS is
                ' zero, and this is reported as False.
                If sSqlAux <> String.Empty Then

                    _sAux &= sSqlAux

                    InsertProdPed = True

                Else

                    Return False

                End If

                Auxiliar.FechaShow(_oMsg)

            Else

                If Not AtualizaProdPedido() Then

                    Return False

                End If

            End If

            ' The note and its products are written only for a real receipt, never for the
            ' shortage order.
            If Not bFalta Then

                If InsertNota() Then

                    If Not InsertProdNota() Then

                        Return False

                    End If

                Else

                    ' If the note cannot be inserted, the order's products are removed by order
                    ' number and identifier before the method fails.
                    DeleteProd(_drPedido("NRO_PEDIDO"), _drPedido("IDE_PEDIDO"))

                    Return False

                End If

            End If

            Return True

        Catch ex As System.Data.SqlClient.SqlException

            ' SQL Server error 2627 is a primary or unique key violation, reported here as a
            ' product code already present; _bDuplicado lets the caller tell this case apart.
            If ex.Number = 2627 Then

                MessageBox.Show(Me, "Código de Produto(s) já Existente", "Atenção",
                                        MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

                _bDuplicado = True

            End If

            InsertProdPed = False

            Auxiliar.FechaShow(_oMsg)

            Throw ex

        Catch ex As Exception

            sSqlAux = String.Empty

            InsertProdPed = False

            MessageBox.Show(Me, ex.Message, "Erro Insert Prod Pedido",
                            MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

            Auxiliar.FechaShow(_oMsg)

            Throw ex

        Finally

            ' Runs on every exit path, including the returns inside the loop and the rethrown
            ' exceptions.
            Auxiliar.FechaShow(_oMsg)

        End Try

    End Function
#End Region

End Class
