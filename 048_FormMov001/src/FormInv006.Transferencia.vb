' Posts a store-to-store stock transfer from the grid rows of FormInv006, one row at a time, using
' state shared across the partial class: the transfer record _drTrans, the stock occurrence
' _drOcor, the company row _drEmpresa, the store code _sLoja and the reusable command _oComando
' run through _oAdo. If no transfer record is loaded, one is created first. Each row whose
' transfer line InsertTransProd accepts gets a stock-info insert, a product stock update, an
' optional reactivation and a lot update. After all rows, the transfer header's flag is moved to
' the occurrence type, and on entries its linked note is handled.
Imports System.Windows.Forms
Imports Conexao
Imports CColetor
Imports Conexao.ADOSeven
Imports Almevik
Imports Almevik.CalcImposto
Imports Auxiliares.Data
Imports Auxiliares

Partial Public Class FormInv006
    Inherits System.Windows.Forms.Form

#Region "Variáveis"

#End Region

    ''' <summary>
    ''' Returns False when a row's stock command fails or the transfer cannot be created. The
    ''' remaining rows are still processed after a failure, because the loop never exits early.
    ''' </summary>
    Private Function MovTrans() As Boolean
        Dim dblQtd As Decimal = 0
        Dim dblPmu As Decimal = 0
        Dim blnFlgMov As Boolean = True
        Dim blnFlgTrans As Boolean = False
        Dim dblQtdLote As Decimal

        Dim strCodFab As String = New String(CType(String.Empty, Char()))
        Dim strDta As String = New String(CType(String.Empty, Char()))
        Dim strIde As String = New String(CType(String.Empty, Char()))

        Try
            MovTrans = True
            ' With no loaded transfer, InsertTrans creates one and its Boolean result is kept in
            ' blnFlgTrans. That result is passed to every InsertTransProd call and decides the
            ' error branch at the end.
            If _drTrans Is Nothing Then
                blnFlgTrans = Me.InsertTrans(strDta)
            Else
                ' An already loaded transfer takes today's date as a string. That same string
                ' stamps every row's stock info and the header's attended or received date.
                strDta = _oData.DToST(Util.PegaData(), False)
            End If

            ' This is tested again rather than using Else, because InsertTrans may have filled
            ' _drTrans. If it is still Nothing here, no row is processed.
            If Not _drTrans Is Nothing Then
                For I As Integer = 0 To Me.ProdMovDataGridView.RowCount - 1 Step +1
                    blnFlgMov = True
                    If InsertTransProd(I, blnFlgTrans, strDta) Then
                        ' _oComando is shared by every row, so its parameters are cleared and
                        ' rebuilt each time. This stops one row's values from leaking into the
                        ' next row's SQL.
                        With _oComando.Parameters
                            .Clear()
                            .AddWithValue("@CODLOJA", _sLoja)
                            .AddWithValue("@FLGINFOESTOQUE", "D")
                            .AddWithValue("@DTAINFOESTOQUE", strDta)
                            .AddWithValue("@FLGSTATUS", "A")
                            .AddWithValue("@CODUSUARIO", Almevik.ProPublicas.sUser)
                            .AddWithValue("@DTADOWN", DBNull.Value)
                            .AddWithValue("@CODPRODUTO", Me.ProdMovDataGridView.Rows(I).Cells("CODIGO").Value)
                            .AddWithValue("@DTAULTALTERACAO", _drEmpresa("DTA_FATURAMENTO"))
                            ' The occurrence type chooses the direction. "E" adds the received
                            ' quantity to the shown stock, "S" subtracts the served quantity, and
                            ' any other value leaves blnFlgMov False so the row's SQL is built but
                            ' never executed.
                            Select Case _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString.ToUpper()
                                Case "E"
                                    ' A missing or DBNull factory code becomes an empty string
                                    ' before it is passed to PMU.
                                    If Not Me.ProdMovDataGridView.Rows(I).Cells("CODFAB").Value Is Nothing AndAlso Me.ProdMovDataGridView.Rows(I).Cells("CODFAB").Value IsNot System.DBNull.Value Then
                                        strCodFab = Me.ProdMovDataGridView.Rows(I).Cells("CODFAB").Value
                                    Else
                                        strCodFab = String.Empty
                                    End If
                                    dblQtd = Me.ProdMovDataGridView.Rows(I).Cells("RECEBIDO").Value
                                    dblPmu = 0
                                    ' PMU is asked for a new unit average only when something was
                                    ' received. A zero result, or zero received, falls back to the
                                    ' PMU already shown in the grid.
                                    If Me.ProdMovDataGridView.Rows(I).Cells("RECEBIDO").Value > 0 Then
                                        dblPmu = PMU(Me, Me.ProdMovDataGridView.Rows(I).Cells("VENDA").Value, Me.ProdMovDataGridView.Rows(I).Cells("RECEBIDO").Value, 1, "", 0, 0, 0, 0, Me.ProdMovDataGridView.Rows(I).Cells("CODIGO").Value.ToString, strCodFab, _sLoja, Auxiliar.TipoConexao.BdMovel)
                                    End If
                                    If dblPmu = 0 Then
                                        dblPmu = Me.ProdMovDataGridView.Rows(I).Cells("PMU").Value
                                    End If
                                    With _oComando.Parameters

                                        .AddWithValue("@FLGMOVIMENTACAO", "E")

                                        .AddWithValue("@QTAINFOESTOQUE", Me.ProdMovDataGridView.Rows(I).Cells("RECEBIDO").Value)

                                        ' For example, ESTOQUE 10 with RECEBIDO 4 stores 14 as the
                                        ' new stock.
                                        .AddWithValue("@QTAESTOQUE", Me.ProdMovDataGridView.Rows(I).Cells("ESTOQUE").Value + dblQtd)
                                        .AddWithValue("@VALORPMU", dblPmu)
                                    End With
                                Case "S"
                                    ' On an operation flagged "T", the quantity taken from stock
                                    ' is ATENDIDO; otherwise it is QTDE. With ESTOQUE 10 and
                                    ' ATENDIDO 3 under "T", the new stock is 7.
                                    If _drOcor("FLAG_OPERACAO").ToString.ToUpper = "T" Then
                                        dblQtd = Me.ProdMovDataGridView.Rows(I).Cells("ATENDIDO").Value
                                    Else
                                        dblQtd = Me.ProdMovDataGridView.Rows(I).Cells("QTDE").Value
                                    End If
                                    With _oComando.Parameters
                                        .AddWithValue("@FLGMOVIMENTACAO", "S")
                                        ' The informed quantity is always ATENDIDO, even when QTDE
                                        ' was the amount subtracted.
                                        .AddWithValue("@QTAINFOESTOQUE", Me.ProdMovDataGridView.Rows(I).Cells("ATENDIDO").Value)
                                        .AddWithValue("@QTAESTOQUE", Me.ProdMovDataGridView.Rows(I).Cells("ESTOQUE").Value - dblQtd)
                                        .AddWithValue("@VALORPMU", Me.ProdMovDataGridView.Rows(I).Cells("PMU").Value)
                                    End With
                                Case Else
                                    blnFlgMov = False
                            End Select
                            ' The insert and the product update are joined into one command text,
                            ' so a single GenericExecSqlNonQuery call runs both with the same
                            ' parameter set.
                            _oComando.CommandText = Almevik.StringConexao.Inserir_Info_Estoque & vbNewLine
                            _oComando.CommandText &= CommandMovimentacao.UpdateProdMov(dblQtd, dblPmu, CStr(Me.ProdMovDataGridView.Rows(I).Cells.Item("CODIGO").Value), _sLoja, _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString.ToUpper)

                            ' Products flagged inactive get an activation statement appended to
                            ' the same batch, tied to the code in CodigoTextBox.
                            If Me.ProdMovDataGridView.Rows(I).Cells("FLG_INATIVO").Value = "S" Then
                                _oComando.CommandText &= CommandMovimentacao.AtivaProd(CStr(Me.ProdMovDataGridView.Rows(I).Cells("CODIGO").Value), Me.CodigoTextBox.Text.Trim)
                            End If

                            ' Rows with IDE 0 have no identifier of their own. Their lot update is
                            ' keyed by the transfer number instead.
                            If Me.ProdMovDataGridView.Rows(I).Cells("IDE").Value = 0 Then
                                strIde = CStr(_drTrans.Item("NRO_TRANSLOJA"))
                            Else
                                strIde = CStr(Me.ProdMovDataGridView.Rows(I).Cells("IDE").Value)
                            End If

                            If _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString.ToUpper = "S" Then
                                dblQtdLote = Me.ProdMovDataGridView.Rows(I).Cells("ATENDIDO").Value
                            Else
                                dblQtdLote = Me.ProdMovDataGridView.Rows(I).Cells("RECEBIDO").Value
                            End If

                            With Me.ProdMovDataGridView.Rows(I)
                                ' The lot update receives the occurrence type, the row's LOTE and
                                ' the command text built so far.
                                UpdateLote(.Cells("Codigo").Value, strIde, _sDtMov, _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString.ToUpper, .Cells("LOTE").Value, I, _oComando.CommandText)
                            End With
                            If blnFlgMov Then
                                ' If execution fails, the result turns False and the user sees the
                                ' product description. The parameters are then rebuilt with the
                                ' row's movement data (quantities, values, lot from LoteTextBox,
                                ' dates) and the command is executed again, with its result
                                ' ignored.
                                If Not _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                                    MovTrans = False

                                    MessageBox.Show(Me, "Não Foi Possível Efetuar Movimentação do Produto " & Me.ProdMovDataGridView.Rows(I).Cells("DESCRICAO").Value, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    With _oComando.Parameters
                                        .Clear()
                                        .AddWithValue("@CODPRODUTO", Me.ProdMovDataGridView.Rows(I).Cells("CODIGO").Value)
                                        .AddWithValue("@CODUSUARIO", Almevik.ProPublicas.sUser)
                                        .AddWithValue("@QTAESTOQUEANTERIOR", Me.ProdMovDataGridView.Rows(I).Cells("ESTOQUE").Value)
                                        .AddWithValue("@QTAMOVIMENTACAO", Me.ProdMovDataGridView.Rows(I).Cells("QTDE").Value)
                                        .AddWithValue("@TIPMOVIMENTACAO", Almevik.ProPublicas.GetTipoTab(Me.OcorrenciaComboBox.Text, "OCORRENCIA_ESTOQUE", String.Empty))
                                        .AddWithValue("@CODOCORRENCIAESTOQUE", Almevik.ProPublicas.GetCodTab(Me.OcorrenciaComboBox.Text, "OCORRENCIA_ESTOQUE", DBNull.Value, Nothing))
                                        .AddWithValue("@VLROPERACAO", Me.ProdMovDataGridView.Rows(I).Cells("QTDE").Value * Me.ProdMovDataGridView.Rows(I).Cells("VENDA").Value)
                                        .AddWithValue("@DTAMOVIMENTACAO", _drEmpresa("DTA_FATURAMENTO"))
                                        .AddWithValue("@NROPEDIDO", DBNull.Value)
                                        .AddWithValue("@NRONOTA", DBNull.Value)
                                        .AddWithValue("@DTAHRANOTA", DBNull.Value)
                                        .AddWithValue("@NROFLAG", DBNull.Value)
                                        .AddWithValue("@CODCLIENTE", DBNull.Value)
                                        .AddWithValue("@VLRCOMPRA", Me.ProdMovDataGridView.Rows(I).Cells("COMPRA").Value)
                                        .AddWithValue("@NROLOTE", CObj(IIf(Trim(Me.LoteTextBox.Text) <> String.Empty, Trim(Me.LoteTextBox.Text), DBNull.Value)))
                                        .AddWithValue("@VLRPMU", Me.ProdMovDataGridView.Rows(I).Cells("PMU").Value)
                                        .AddWithValue("@CODUSUARIO2", DBNull.Value)
                                        .AddWithValue("@NRONOTA2", DBNull.Value)
                                        .AddWithValue("@CODLOJA", _sLoja)
                                        .AddWithValue("@DTAFABRICACAO", Me.ProdMovDataGridView.Rows(I).Cells("DTA_FABRICACAO").Value)
                                        .AddWithValue("@DTAVENCIMENTO", Me.ProdMovDataGridView.Rows(I).Cells("DTA_VENCIMENTO").Value)
                                    End With
                                    _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                                End If
                            End If
                        End With
                    End If
                Next

                ' The header is updated only when its FLAG_TRANSLOJA differs from the occurrence
                ' type, so running the same direction twice does not restamp it.
                If _drTrans.Item("FLAG_TRANSLOJA").ToString <> _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString.ToUpper Then
                    _oComando.CommandText = CommandMovimentacao.UpdateTrans(_drOcor("TIP_OCORRENCIA_ESTOQUE"))

                    With _oComando.Parameters
                        .Clear()

                        ' An exit records the attended date and user. An entry records the
                        ' received date and user and clears the observation. Either way, the flag
                        ' and transfer number are added afterwards.
                        Select Case _drOcor("TIP_OCORRENCIA_ESTOQUE")
                            Case "S"
                                .AddWithValue("@DTAATENDIDO", strDta)
                                .AddWithValue("@CODUSUARIOATENDIDO", Almevik.ProPublicas.sUser)

                            Case "E"
                                .AddWithValue("@DTARECEBIDO", strDta)
                                .AddWithValue("@CODUSUARIORECEBIDO", Almevik.ProPublicas.sUser)
                                .AddWithValue("@DSCOBSERVACAO", DBNull.Value)

                        End Select
                        .AddWithValue("@FLAGTRANSLOJA", _drOcor("TIP_OCORRENCIA_ESTOQUE"))
                        .AddWithValue("@NROTRANSLOJA", _drTrans.Item("NRO_TRANSLOJA"))
                    End With
                    ' The outcome of the header update is not checked, and it does not change the
                    ' function's result.
                    _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                    ' Only entries whose transfer has a linked note (IDE_NOTA not DBNull) go on to
                    ' Nota_Transf.
                    If _drOcor("TIP_OCORRENCIA_ESTOQUE") = "E" AndAlso _drTrans("IDE_NOTA") IsNot DBNull.Value Then
                        Me.Nota_Transf(_drTrans.Item("IDE_NOTA"), _drTrans.Item("NRO_TRANSLOJA"), _drOcor("TIP_OCORRENCIA_ESTOQUE"))
                    End If
                End If
            ElseIf Not blnFlgTrans Then
                ' Reached only when no transfer was loaded and InsertTrans reported failure.
                MovTrans = False
                MessageBox.Show(Me, "Não Foi Possível Adicionar Nova Transferência !", "Errom InsertMov", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            ' The exception is rethrown, so callers see the error rather than a False return.
            MovTrans = False
            Throw ex
        End Try
    End Function

End Class
