' Records a stock movement for the form as a header row plus one detail row per grid line, in a
' single store database through the shared _oComando and _oAdo objects. Both methods take the next
' movement number from CommandMovimentacao.SelectMax and insert the header with the current date
' and time. Both read the occurrence row _drOcor and show progress in the _oMsg alert, which each
' method recreates at the start and closes in its Finally block. If an exception escapes after a
' number and date were taken, the header is deleted with DelMovimentacao and the error is logged
' through Util.Registra_Ocor.
Imports System.Data.SqlClient
Imports Conexao.ADOSeven
Imports AlmeVik
Imports Conexao
Imports Auxiliares
Imports ClassNota

Partial Public Class FormInv006
    Inherits System.Windows.Forms.Form

#Region "Declaração"


#End Region

#Region "GravaMovimentacao"
    ''' <summary>
    ''' Inserts the header first, then builds detail INSERT text for each qualifying grid row, and
    ''' sends it in batches. Returns False on any early exit, or the result of the last batch sent;
    ''' if no detail text was built, it returns False even when the header insert succeeded. sNroMov
    ''' and sDtMov are handed back to the caller.
    ''' </summary>
    Private Function GravaMovimentacao(ByRef sNroMov As String, ByRef sDtMov As String, bClearLote As Boolean) As Boolean
        Dim sSqlMov As String = String.Empty
        Dim TabelaX As New DataTable
        Dim TabelaProduto As New DataTable
        Dim sPrimeira As String = String.Empty
        Dim sSegunda As String = String.Empty
        ' "S" when the same-day lookup for a product finds nothing; it is passed to InserirMov for
        ' each row.
        Dim sCorrige As String = "N"

        ' Stays empty, so headers that are not returns carry no IDE reference.
        Dim sNro As New String(String.Empty)

        Dim dDesp As Decimal
        Dim dValor As Decimal
        Dim dValorCusto As Decimal
        ' Only changed through the ProdExiste call in the return branch, and then subtracted from
        ' the row's ESTOQUE.
        Dim iIndice2 As Decimal
        Dim dCusto As Decimal
        Dim dPMU As Decimal

        Dim dBase As Decimal
        Dim dDesc As Decimal
        Dim dRet As Decimal

        Dim sLote As New String(String.Empty)
        Dim sFabricacao As New String(String.Empty)
        Dim sVencimento As New String(String.Empty)

        ' Cleared before each reconnect so VerDadosInicial starts without a previous server
        ' object.
        Dim _Server As Util.Server = Nothing

        Try
            ' Every Exit Function below leaves this False.
            GravaMovimentacao = False
            dDesp = 0
            dValor = 0
            dValorCusto = 0

            ' Closes any alert still open from an earlier call before a new one is shown.
            FechaShow(_oMsg)
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Verificando Movimentação !"
            _oMsg.Show(Me)
            _oMsg.Refresh()

            _oComando.CommandText = CommandMovimentacao.SelectMax(_sLoja)
            If _oAdo.GenericReadSql(TabelaX, _oComando, "Movimentacao", Nothing, True) AndAlso TabelaX.Rows.Count > 0 Then
                ' A blank number means no number was available, so nothing is written.
                If TabelaX.Rows(0).Item("NRO_MOVIMENTACAO").ToString = String.Empty Then
                    Exit Function
                Else
                    ' Set here so the Catch block and the caller can find the header that was
                    ' inserted.
                    sNroMov = TabelaX.Rows(0).Item("NRO_MOVIMENTACAO").ToString
                    sDtMov = _oData.DToST(Util.PegaData, False)
                    _oMsg.lblMSG.Text = "Gravando Dados Movimentação !"
                    _oMsg.Refresh()
                    _oMsg.lblMSG.Refresh()

                    ' Returns ("D") take the note date and IDE from the first grid row, so the
                    ' grid must have at least one row. Other operations use the movement date and
                    ' an empty reference.
                    If _drOcor("FLAG_OPERACAO").ToString.ToUpper = "D" Then
                        _oComando.CommandText = CommandMovimentacao.InsertMovimentacao(TabelaX.Rows(0).Item("NRO_MOVIMENTACAO").ToString, sDtMov, Trim(_sLoja), Trim(HistoricoTextBox.Text), sUser, "", ProdMovDataGridView.Rows(0).Cells("DTANOTA").Value, _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString, dDesp,
                                                        sDtMov, _drOcor("COD_OCORRENCIA_ESTOQUE").ToString, ProdMovDataGridView.Rows(0).Cells("IDE").Value.ToString, "")
                    Else
                        _oComando.CommandText = CommandMovimentacao.InsertMovimentacao(TabelaX.Rows(0).Item("NRO_MOVIMENTACAO").ToString, sDtMov, Trim(_sLoja), Trim(HistoricoTextBox.Text), sUser, "", sDtMov, _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString, dDesp,
                                                        sDtMov, _drOcor("COD_OCORRENCIA_ESTOQUE").ToString, sNro, "")
                    End If

                    ' Detail rows are built only when the header insert succeeds; otherwise
                    ' sSqlMov stays empty and the function returns False.
                    If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                        For I As Integer = 0 To ProdMovDataGridView.RowCount - 1
                            With ProdMovDataGridView.Rows(I)
                                _oMsg.lblMSG.Text = " Verificando Produto " & Trim(.Cells("CODIGO").Value) & " !"
                                _oMsg.Refresh()
                                _oMsg.lblMSG.Refresh()

                                ' AndAlso binds tighter than OrElse: a row is processed if it is a
                                ' return with a non-zero DEVOLVIDO, or if the operation is not a
                                ' return at all. Return rows with nothing returned are skipped.
                                If _drOcor("FLAG_OPERACAO").ToString = "D" AndAlso .Cells("DEVOLVIDO").Value <> 0 OrElse _drOcor("FLAG_OPERACAO").ToString <> "D" Then
                                    ' The first eight characters of the movement date, padded to
                                    ' 00:00:00 and 23:59:59, give the whole-day range for the
                                    ' lookup.
                                    sPrimeira = sDtMov.Substring(0, 8) & " 00:00:00"
                                    sSegunda = sDtMov.Substring(0, 8) & " 23:59:59"
                                    _oComando.CommandText = StringConexao.VerificaPrimeiro(_sLoja, Trim(.Cells("CODIGO").Value), sPrimeira, sSegunda)

                                    TabelaProduto = New DataTable
                                    ' Reset for each row so a previous product's result does not
                                    ' carry over.
                                    sCorrige = "N"
                                    If _oAdo.GenericReadSql(TabelaProduto, _oComando, "Produto", Nothing, True) AndAlso TabelaProduto.Rows.Count > 0 Then
                                        If TabelaProduto.Rows(0).Item("COD_PRODUTO") IsNot DBNull.Value Then
                                            sCorrige = "N"
                                        Else
                                            sCorrige = "S"
                                        End If
                                    Else
                                        sCorrige = "S"
                                    End If

                                    ' Chooses the quantity and price columns by operation.
                                    ' dValorCusto receives the quantity and dCusto receives the
                                    ' unit price. dPMU is set only for returns and stays 0 for
                                    ' other operations.
                                    Select Case _drOcor("FLAG_OPERACAO").ToString.ToUpper
                                        Case "D"
                                            ' For a return with DEVOLVIDO 2 and COMPRA 15, dValor
                                            ' is 30, dValorCusto is 2 and dCusto is 15.
                                            dDesp += ProdMovDataGridView.Rows(I).Cells("DEVOLVIDO").Value * ProdMovDataGridView.Rows(I).Cells("COMPRA").Value
                                            dValor = ProdMovDataGridView.Rows(I).Cells("DEVOLVIDO").Value * ProdMovDataGridView.Rows(I).Cells("COMPRA").Value
                                            dValorCusto = ProdMovDataGridView.Rows(I).Cells("DEVOLVIDO").Value
                                            ' Lowers the row's ESTOQUE cell by iIndice2 only when
                                            ' ProdExiste returns True and iIndice2 is positive.
                                            If ProdExiste(I, iIndice2) AndAlso iIndice2 > 0 Then
                                                .Cells("ESTOQUE").Value -= iIndice2
                                            End If
                                            dCusto = ProdMovDataGridView.Rows(I).Cells("COMPRA").Value
                                            dPMU = ProdMovDataGridView.Rows(I).Cells("SUBSTITUICAO").Value
                                        ' QTD 3, VALOR 10 and DESCONTO 2 give dValor 28 (3 × 10 −
                                        ' 2), dValorCusto 3 and dCusto 10.
                                        Case "C"
                                            dDesp += ProdMovDataGridView.Rows(I).Cells("QTD").Value * ProdMovDataGridView.Rows(I).Cells("VALOR").Value
                                            dValor = ProdMovDataGridView.Rows(I).Cells("QTD").Value * ProdMovDataGridView.Rows(I).Cells("VALOR").Value - ProdMovDataGridView.Rows(I).Cells("DESCONTO").Value
                                            dValorCusto = ProdMovDataGridView.Rows(I).Cells("QTD").Value
                                            dCusto = ProdMovDataGridView.Rows(I).Cells("VALOR").Value
                                        ' Any other operation, including "T", values the row at
                                        ' QTDE × VENDA with no discount.
                                        Case Else
                                            dDesp += ProdMovDataGridView.Rows(I).Cells("QTDE").Value * ProdMovDataGridView.Rows(I).Cells("VENDA").Value
                                            dValor = ProdMovDataGridView.Rows(I).Cells("QTDE").Value * ProdMovDataGridView.Rows(I).Cells("VENDA").Value
                                            dValorCusto = ProdMovDataGridView.Rows(I).Cells("QTDE").Value
                                            dCusto = ProdMovDataGridView.Rows(I).Cells("VENDA").Value
                                    End Select

                                    ' Zeroed before BuscaCfop so one row's percentages are not
                                    ' reused for the next unless BuscaCfop assigns new ones.
                                    strDados.dPerSit = 0
                                    strDados.dPerTrib = 0
                                    BuscaCfop(.Cells("CODIGO").Value.ToString)

                                    ' The grid's columns vary by operation, so each optional value
                                    ' is read only if its column exists. Any exception is
                                    ' swallowed, so dDesc, dBase and dRet then keep the values
                                    ' they had from the previous row.
                                    Try
                                        ' The discount comes from the first column found, in the
                                        ' order DESC, DescVlr, Desconto. If none exists, dDesc
                                        ' keeps its earlier value.
                                        If ProdMovDataGridView.Columns.IndexOf(ProdMovDataGridView.Columns("DESC")) >= 0 Then
                                            dDesc = .Cells("DESC").Value
                                        ElseIf ProdMovDataGridView.Columns.IndexOf(ProdMovDataGridView.Columns("DescVlr")) >= 0 Then
                                            dDesc = .Cells("DescVlr").Value
                                        ElseIf ProdMovDataGridView.Columns.IndexOf(ProdMovDataGridView.Columns("Desconto")) >= 0 Then
                                            dDesc = .Cells("DESCONTO").Value
                                        End If

                                        If ProdMovDataGridView.Columns.IndexOf(ProdMovDataGridView.Columns("BASEST")) >= 0 Then
                                            dBase = .Cells("BASEST").Value
                                        Else
                                            dBase = 0
                                        End If

                                        If ProdMovDataGridView.Columns.IndexOf(ProdMovDataGridView.Columns("BASERET")) >= 0 Then
                                            dRet = .Cells("BASERET").Value
                                        Else
                                            dRet = 0
                                        End If

                                    Catch ex As Exception

                                    End Try

                                    ' An unset cell (Nothing) becomes an empty string before it is
                                    ' written into the SQL.
                                    If .Cells("DTA_FABRICACAO").Value Is Nothing Then
                                        sFabricacao = String.Empty
                                    Else
                                        sFabricacao = .Cells("DTA_FABRICACAO").Value.ToString
                                    End If

                                    If .Cells("DTA_VENCIMENTO").Value Is Nothing Then
                                        sVencimento = String.Empty
                                    Else
                                        sVencimento = .Cells("DTA_VENCIMENTO").Value.ToString
                                    End If

                                    ' Appends this row's INSERT text to the pending batch. I + 1
                                    ' gives a 1-based sequence number. Apostrophes are stripped
                                    ' from the description because it is embedded in the SQL text.
                                    sSqlMov &= CommandMovimentacao.InserirMov(String.Empty, TabelaX.Rows(0).Item("NRO_MOVIMENTACAO").ToString, strDados.sCFOP, .Cells("CODIGO").Value.ToString, dValorCusto, dCusto,
                                                                dDesc, dValor, dPMU, .Cells("IPI").Value, strDados.dPerTrib, strDados.sCodTrib, .Cells("DESCRICAO").Value.ToString.Replace("'", ""), .Cells("CODUN").Value.ToString, strDados.sCodSit,
                                                                dValor, 0, _sLoja, sDtMov, "M", I + 1, .Cells("ESTOQUE").Value, _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString.ToUpper, .Cells("PMU").Value, sCorrige, .Cells("PSICO").Value.ToString,
                                                                .Cells("LOTE").Value.ToString, .Cells("COMPRA").Value.ToString, strDados.dPerSit, strDados.sClassificacao, strDados.sCodMva, strDados.sCodCofins, strDados.sCodCofins, strDados.sFlgPis, strDados.sCodPis,
                                                                    .Cells("EMBALAGEM").Value, .Cells("DESPESAS").Value, dBase, dRet, sFabricacao, sVencimento)

                                    ' Lot updates apply only to operations that are neither
                                    ' transfers ("T") nor returns ("D").
                                    If _drOcor("FLAG_OPERACAO").ToString.ToUpper <> "T" AndAlso _drOcor("FLAG_OPERACAO").ToString.ToUpper <> "D" Then
                                        ' LimpaLote is called on each row until it returns True,
                                        ' and is not called again after that.
                                        If bClearLote Then bClearLote = Not LimpaLote()

                                        ' Occurrence type "A" updates the lot as an entry ("E").
                                        ' Types "E" and "S" pass their own letter. Rows with an
                                        ' empty LOTE are skipped.
                                        If _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString.ToUpper = "A" Then
                                            If .Cells("LOTE").Value <> String.Empty Then
                                                UpdateLote(.Cells("Codigo").Value,
                                                           _sNroMov, _sDtMov, "E", .Cells("LOTE").Value, I, sSqlMov)
                                            End If

                                        ElseIf _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString.ToUpper = "E" OrElse _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString.ToUpper = "S" Then
                                            ' sLote holds the movement direction letter passed to
                                            ' UpdateLote, not a lot code.
                                            sLote = _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString.ToUpper
                                            If .Cells("LOTE").Value <> String.Empty Then
                                                UpdateLote(.Cells("Codigo").Value,
                                                           _sNroMov, _sDtMov, sLote, .Cells("LOTE").Value, I, sSqlMov)
                                            End If
                                        End If
                                    End If
                                End If
                            End With
                            ' Sends the pending text every 20 rows to keep each batch small. With
                            ' rows 0 to 45, flushes happen after rows 20 and 40, so the first
                            ' batch holds 21 rows. Rows 41 to 45 are sent after the loop.
                            If I > 0 AndAlso I Mod 20 = 0 AndAlso sSqlMov <> String.Empty Then
                                _oMsg.lblMSG.Text = " Gravando !"
                                _oMsg.Refresh()
                                _oMsg.lblMSG.Refresh()
                                _oComando.CommandText = sSqlMov
                                ' Counts reconnect attempts for this batch only.
                                Dim TotErro As Integer = 0
Tenta10:
                                Try
                                    GravaMovimentacao = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                                Catch ex As SqlException
                                    ' SqlException numbers 0 and -2 (-2 is the SqlClient timeout)
                                    ' trigger a reconnect and a retry. With the TotErro > 3 test,
                                    ' the batch is tried at most four times before the error is
                                    ' logged and shown. Other SQL errors and all other exceptions
                                    ' are swallowed.
                                    If ex.Number = 0 OrElse ex.Number = -2 Then
                                        _Server = Nothing
                                        VerDadosInicial(Me, _Server, _oComando.Connection, False, False, sCodLoja, True, True, False, Auxiliar.TipoConexao.SqlServer, False)
                                        TotErro += 1
                                        If TotErro > 3 Then
                                            Util.Registra_Ocor("Erro ao Gravar Movimentacao (reconectando " & TotErro & ") " & sNroMov & " Data " & sDtMov & " Loja " & _sLoja & " Ocorrencia " & _drOcor("COD_OCORRENCIA_ESTOQUE").ToString.ToUpper &
                          " - " & _drOcor("DSC_OCORRENCIA_ESTOQUE").ToString.ToUpper & " Tipo Operação " & _drOcor("FLAG_OPERACAO").ToString.ToUpper & vbNewLine _
                               & ex.Message, _oData.DToS(drEmpresa("DTA_FATURAMENTO")), _sLoja, "O", _sLoja, sUser, Nothing)
                                            MessageBox.Show(Me, ex.Message, "Erro Gravação", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        Else
                                            GoTo Tenta10
                                        End If
                                    End If

                                Catch ex As Exception
                                End Try
                                ' The batch text is cleared whether or not it was saved, so a
                                ' failed batch is not resent. The return value keeps the result of
                                ' the last attempt.
                                sSqlMov = String.Empty
                            End If

                        Next
                    End If

                    ' Sends the rows left after the last multiple-of-20 flush; its result becomes
                    ' the return value.
                    If sSqlMov <> String.Empty Then
                        _oMsg.lblMSG.Text = " Gravando !"
                        _oMsg.Refresh()
                        _oMsg.lblMSG.Refresh()
                        _oComando.CommandText = sSqlMov
                        GravaMovimentacao = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                    End If
                End If
            Else
                ' Reached when SelectMax returns no rows or the read fails. sDtMov has not been
                ' set yet, so the log shows whatever the caller passed in.
                MessageBox.Show(Me, "Não Foi Possível Pegar um Numero Para a Movimentacao!", "Erro GravaMovimentacao", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Util.Registra_Ocor("Erro ao Gravar Movimentacao " & " Data " & sDtMov & " Loja " & _sLoja & " Ocorrencia " & _drOcor("COD_OCORRENCIA_ESTOQUE").ToString.ToUpper &
                " - " & _drOcor("DSC_OCORRENCIA_ESTOQUE").ToString.ToUpper & " Tipo Operação " & _drOcor("FLAG_OPERACAO").ToString.ToUpper & vbNewLine _
                     & "Não Foi Possível Pegar um Numero Para a movimentacao!", _oData.DToS(drEmpresa("DTA_FATURAMENTO")), _sLoja, "O", _sLoja, sUser, Nothing)
                Exit Function
            End If

        Catch ex As Exception
            ' The alert is closed first so the modal error box is not hidden behind it.
            FechaShow(_oMsg)
            MessageBox.Show(Me, ex.Message, "Erro " & "GravaMovimentacao", MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' Removes the header only when a number and date were actually taken. Detail batches
            ' already sent are not touched by this step.
            If sNroMov <> String.Empty AndAlso sDtMov <> String.Empty Then

                _oComando.CommandText = CommandMovimentacao.DelMovimentacao(sNroMov, _sLoja, sDtMov)
                _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                Util.Registra_Ocor("Erro ao Gravar Movimentacao " & sNroMov & " Data " & sDtMov & " Loja " & _sLoja & " Ocorrencia " & _drOcor("COD_OCORRENCIA_ESTOQUE").ToString.ToUpper &
                " - " & _drOcor("DSC_OCORRENCIA_ESTOQUE").ToString.ToUpper & " Tipo Operação " & _drOcor("FLAG_OPERACAO").ToString.ToUpper & vbNewLine _
                     & ex.Message, _oData.DToS(drEmpresa("DTA_FATURAMENTO")), _sLoja, "O", _sLoja, sUser, Nothing)
            End If
        Finally
            ' Runs on every path, including the Exit Function returns, so the alert never stays
            ' open.
            FechaShow(_oMsg)
        End Try
    End Function
#End Region

#Region "GravaMovTrans"
    ''' <summary>
    ''' Writes a transfer movement: a single header that carries sNroTrans, with a zero total and no
    ''' detail rows built here. When _bXml is set, the note and its products are added to the same
    ''' command. Returns the result of that one execution, or False on any early exit.
    ''' </summary>
    Private Function GravaMovTrans(ByVal sNroTrans As String) As Boolean
        Dim TabelaX As New DataTable
        Dim dValorTotal As Decimal
        Dim sSql As String = String.Empty

        ' Kept outside the Try so the Catch block can tell whether a header needs removing.
        Dim sNroMov As String = String.Empty ' Numero da Movimentação
        Dim sDtMov As String = String.Empty
        Try
            GravaMovTrans = False
            dValorTotal = 0
            FechaShow(_oMsg)
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Verificando Movimentação !"
            _oMsg.Show(Me)
            _oMsg.Refresh()

            ' The same numbering query as GravaMovimentacao, run for the store in _sLoja.
            _oComando.CommandText = CommandMovimentacao.SelectMax(_sLoja)
            If _oAdo.GenericReadSql(TabelaX, _oComando, "Movimentacao", Nothing, True) AndAlso TabelaX.Rows.Count > 0 Then
                If TabelaX.Rows(0).Item("NRO_MOVIMENTACAO").ToString = String.Empty Then
                    Exit Function
                Else
                    sNroMov = TabelaX.Rows(0).Item("NRO_MOVIMENTACAO").ToString
                    sDtMov = _oData.DToST(Util.PegaData, False)
                    _oMsg.lblMSG.Text = "Gravando Dados Movimentação !"
                    _oMsg.Refresh()
                    _oMsg.lblMSG.Refresh()
                    ' Built into sSql instead of being run at once, so the header and any note
                    ' inserts go to the database in one execution.
                    sSql = CommandMovimentacao.InsertMovimentacao(TabelaX.Rows(0).Item("NRO_MOVIMENTACAO").ToString, sDtMov, Trim(_sLoja), Trim(HistoricoTextBox.Text), sUser, "",
                                                        sDtMov, _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString, dValorTotal,
                                                        sDtMov,
                                                        _drOcor("COD_OCORRENCIA_ESTOQUE").ToString, String.Empty, sNroTrans)

                    ' The transfer number becomes the note's order reference before the note and
                    ' its products are added, using sSql.
                    If _bXml Then
                        _strNota.sIdePed = sNroTrans
                        InsertNota(sSql)
                        InsertProdNota(sSql)
                    End If

                    ' Uses &= so sSql is appended to the text already in CommandText rather than
                    ' replacing it.
                    If sSql <> String.Empty Then _oComando.CommandText &= sSql

                    ' Only one execution happens here, so the return value reflects the whole
                    ' combined text.
                    GravaMovTrans = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)

                End If
            Else
                ' Logged as MovTrans so these errors can be told apart from GravaMovimentacao
                ' errors in the occurrence log.
                MessageBox.Show(Me, "Não Foi Possível Pegar um Numero Para a Movimentacao!", "Erro GravaMovimentacao", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Util.Registra_Ocor("Erro ao Gravar MovTrans " & " Data " & sDtMov & " Loja " & _sLoja & " Ocorrencia " & _drOcor("COD_OCORRENCIA_ESTOQUE").ToString.ToUpper &
                " - " & _drOcor("DSC_OCORRENCIA_ESTOQUE").ToString.ToUpper & " Tipo Operação " & _drOcor("FLAG_OPERACAO").ToString.ToUpper & vbNewLine _
                     & "Não Foi Possível Pegar um Numero Para a movimentacao!", _oData.DToS(drEmpresa("DTA_FATURAMENTO")), _sLoja, "O", _sLoja, sUser, Nothing)
                Exit Function
            End If

        Catch ex As Exception
            FechaShow(_oMsg)
            MessageBox.Show(Me, ex.Message, "Erro GravaMovTrans", MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' The delete runs only when the number and date were both set before the exception;
            ' the error is logged after it.
            If sNroMov <> String.Empty AndAlso sDtMov <> String.Empty Then

                _oComando.CommandText = CommandMovimentacao.DelMovimentacao(sNroMov, _sLoja, sDtMov)
                _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                Util.Registra_Ocor("Erro ao Gravar MovTrans " & sNroMov & " Data " & sDtMov & " Loja " & _sLoja & " Ocorrencia " & _drOcor("COD_OCORRENCIA_ESTOQUE").ToString.ToUpper &
                " - " & _drOcor("DSC_OCORRENCIA_ESTOQUE").ToString.ToUpper & " Tipo Operação " & _drOcor("FLAG_OPERACAO").ToString.ToUpper & vbNewLine _
                     & ex.Message, _oData.DToS(drEmpresa("DTA_FATURAMENTO")), _sLoja, "O", _sLoja, sUser, Nothing)
            End If
        Finally
            FechaShow(_oMsg)
        End Try
    End Function
#End Region

End Class
