' Saves stock movements and the rows that depend on them: transfer product records, lot clean-up
' and the movement writes for ordinary moves and returns. Both savers first write the movement
' through GravaMovimentacao, then build and run follow-up SQL on the shared _oComando through
' _oAdo. Each shows progress in an FrmShowAlert held in _oMsg, which the Finally blocks close on
' every path. MovDev collects per-row SQL, including lot updates from UpdateLote, into one command
' and deletes the movement it created if that command cannot run. LimpaTudo resets the grid and
' _dsLote, so UpdateLote falls back to queried lots after a reset.
Imports Conexao.Util
Imports Almevik.Math
Imports Conexao.ADOSeven
Imports Conexao.GenericCommand
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Almevik.ProPublicas
Imports Conexao.ProPublicas
Imports Auxiliares.Publicas
Imports Conexao.Tabelas
Imports System.Data.SqlClient
Imports Almevik
Imports System.Math
Imports Almevik.StringConexao
Partial Public Class FormInv006
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Inserts grid row isel as a transfer product through InserirTransLojaProd. The quantity
    ''' column, the resulting stock and the operation flag depend on the stock type, and the result
    ''' is the success of the execution.
    ''' </summary>
    Private Function InsertTransProd(ByVal isel As Integer, ByVal bInsertTrans As Boolean, ByVal sDtAtual As String) As Boolean
        Dim sFlgPrimeiro As New String(String.Empty)
        Dim sDtaIni, sDtaFim As New String(String.Empty)

        Try

            InsertTransProd = False

            ' The first eight characters of sDtAtual are taken as the day, and the day's range
            ' from 00:00:00 to 23:59:59 checks whether the product already moved that day. A
            ' shorter string makes Substring throw, and the Catch turns that into False.
            sDtaIni = sDtAtual.Substring(0, 8) & " " & "00:00:00"
            sDtaFim = sDtAtual.Substring(0, 8) & " " & "23:59:59"

            _oComando.CommandText = VerificaPrimeiro(_sLoja, Trim(ProdMovDataGridView.Rows(isel).Cells("CODIGO").Value), sDtaIni, sDtaFim)
            _dtAux = New DataTable
            sFlgPrimeiro = "N"
            ' sFlgPrimeiro ends as "N" only when the query succeeds and its first row has a
            ' non-null COD_PRODUTO. A failed query, an empty result or a null code all give "S".
            If _oAdo.GenericReadSql(_dtAux, _oComando, "Produto") Then
                If _dtAux.Rows.Count > 0 Then
                    If Not _dtAux.Rows(0)("COD_PRODUTO") Is DBNull.Value Then
                        sFlgPrimeiro = "N"
                    Else
                        sFlgPrimeiro = "S"
                    End If
                Else
                    sFlgPrimeiro = "S"
                End If
            Else
                sFlgPrimeiro = "S"
            End If

            Select Case _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString.ToUpper
                ' Entry: the ordered quantity is RECEBIDO and the new stock is ESTOQUE plus
                ' RECEBIDO; for example, 20 + 5 = 25.
                Case "E"
                    _oComando.CommandText = InserirTransLojaProd()

                    With _oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODPRODUTO", ProdMovDataGridView.Rows(isel).Cells("CODIGO").Value)
                        .AddWithValue("@DSCPRODUTO", ProdMovDataGridView.Rows(isel).Cells("DESCRICAO").Value)
                        .AddWithValue("@QTEPEDIDO", ProdMovDataGridView.Rows(isel).Cells("RECEBIDO").Value)
                        .AddWithValue("@QTEATENDIDO", 0)
                        .AddWithValue("@QTERECEBIDO", 0)
                        .AddWithValue("@VLRVENDA", ProdMovDataGridView.Rows(isel).Cells("VENDA").Value)
                        .AddWithValue("@VLRPMU", ProdMovDataGridView.Rows(isel).Cells("PMU").Value)
                        .AddWithValue("@VLRCOMPRA", ProdMovDataGridView.Rows(isel).Cells("COMPRA").Value)
                        .AddWithValue("@FLGMOVIMENTACAO", "T")
                        .AddWithValue("@CODLOJA", _sLoja)
                        .AddWithValue("@DTAMOVIMENTACAO", sDtAtual)

                        ' The fiscal sequence is the 1-based grid position.
                        .AddWithValue("@IDESEQFIS", isel + 1)
                        ' An IDE of 0 means the row has no transfer number of its own, so the
                        ' number of the transfer chosen in TransPendente (_drTrans) is used.
                        If ProdMovDataGridView.Rows(isel).Cells("IDE").Value = 0 Then
                            .AddWithValue("@NROTRANSLOJA", _drTrans("NRO_TRANSLOJA"))
                        Else
                            .AddWithValue("@NROTRANSLOJA", ProdMovDataGridView.Rows(isel).Cells("IDE").Value)
                        End If

                        .AddWithValue("@QTDESTOQUEANTERIOR", ProdMovDataGridView.Rows(isel).Cells("ESTOQUE").Value)
                        .AddWithValue("@QTDESTOQUE", ProdMovDataGridView.Rows(isel).Cells("ESTOQUE").Value + ProdMovDataGridView.Rows(isel).Cells("RECEBIDO").Value)

                        .AddWithValue("@FLGOPERACAO", "E")
                        .AddWithValue("@FLGPRIMEIRO", sFlgPrimeiro)
                        .AddWithValue("@QTDEMBALAGEM", ProdMovDataGridView.Rows(isel).Cells("EMBALAGEM").Value)
                        .AddWithValue("@VLRDESPESAS", ProdMovDataGridView.Rows(isel).Cells("DESPESAS").Value)
                        .AddWithValue("@NROLOTE", ProdMovDataGridView.Rows(isel).Cells("LOTE").Value)
                        .AddWithValue("@FLGCONTROLE", ProdMovDataGridView.Rows(isel).Cells("PSICO").Value)
                        .AddWithValue("@DTAFABRICACAO", ProdMovDataGridView.Rows(isel).Cells("DTA_FABRICACAO").Value)
                        .AddWithValue("@DTAVENCIMENTO", ProdMovDataGridView.Rows(isel).Cells("DTA_VENCIMENTO").Value)
                    End With

                ' Order ("P"): the quantity comes from PEDIDO and the stock is recorded unchanged.
                Case "P"
                    _oComando.CommandText = InserirTransLojaProd()

                    With _oComando.Parameters
                        .Clear()
                        .AddWithValue("@QTEPEDIDO", ProdMovDataGridView.Rows(isel).Cells("PEDIDO").Value)
                        .AddWithValue("@QTEATENDIDO", 0)
                        .AddWithValue("@QTERECEBIDO", 0)
                        .AddWithValue("@CODPRODUTO", ProdMovDataGridView.Rows(isel).Cells("CODIGO").Value)
                        .AddWithValue("@DSCPRODUTO", ProdMovDataGridView.Rows(isel).Cells("DESCRICAO").Value)
                        .AddWithValue("@VLRVENDA", ProdMovDataGridView.Rows(isel).Cells("VENDA").Value)
                        .AddWithValue("@VLRPMU", ProdMovDataGridView.Rows(isel).Cells("PMU").Value)
                        .AddWithValue("@VLRCOMPRA", ProdMovDataGridView.Rows(isel).Cells("COMPRA").Value)
                        .AddWithValue("@FLGMOVIMENTACAO", "T")
                        .AddWithValue("@CODLOJA", _sLoja)
                        .AddWithValue("@DTAMOVIMENTACAO", sDtAtual)
                        .AddWithValue("@IDESEQFIS", isel + 1)
                        If ProdMovDataGridView.Rows(isel).Cells("IDE").Value = 0 Then
                            .AddWithValue("@NROTRANSLOJA", _drTrans("NRO_TRANSLOJA"))
                        Else
                            .AddWithValue("@NROTRANSLOJA", ProdMovDataGridView.Rows(isel).Cells("IDE").Value)
                        End If
                        .AddWithValue("@QTDESTOQUEANTERIOR", ProdMovDataGridView.Rows(isel).Cells("ESTOQUE").Value)
                        .AddWithValue("@QTDESTOQUE", ProdMovDataGridView.Rows(isel).Cells("ESTOQUE").Value)
                        .AddWithValue("@FLGOPERACAO", "P")
                        .AddWithValue("@FLGPRIMEIRO", sFlgPrimeiro)
                        .AddWithValue("@QTDEMBALAGEM", ProdMovDataGridView.Rows(isel).Cells("EMBALAGEM").Value)

                        .AddWithValue("@VLRDESPESAS", ProdMovDataGridView.Rows(isel).Cells("DESPESAS").Value)

                        .AddWithValue("@NROLOTE", ProdMovDataGridView.Rows(isel).Cells("LOTE").Value)
                        .AddWithValue("@FLGCONTROLE", ProdMovDataGridView.Rows(isel).Cells("PSICO").Value)
                        .AddWithValue("@DTAFABRICACAO", ProdMovDataGridView.Rows(isel).Cells("DTA_FABRICACAO").Value)
                        .AddWithValue("@DTAVENCIMENTO", ProdMovDataGridView.Rows(isel).Cells("DTA_VENCIMENTO").Value)
                    End With

                ' Exit: the quantity is ATENDIDO and the new stock is ESTOQUE minus ATENDIDO; for
                ' example, 20 - 5 = 15.
                Case "S"
                    _oComando.CommandText = InserirTransLojaProd()

                    With _oComando.Parameters
                        .Clear()
                        .AddWithValue("@QTEPEDIDO", ProdMovDataGridView.Rows(isel).Cells("ATENDIDO").Value)
                        .AddWithValue("@DSCPRODUTO", ProdMovDataGridView.Rows(isel).Cells("DESCRICAO").Value)
                        .AddWithValue("@QTEATENDIDO", 0)
                        .AddWithValue("@QTERECEBIDO", 0)
                        .AddWithValue("@CODPRODUTO", ProdMovDataGridView.Rows(isel).Cells("CODIGO").Value)
                        .AddWithValue("@VLRVENDA", ProdMovDataGridView.Rows(isel).Cells("VENDA").Value)
                        .AddWithValue("@VLRPMU", ProdMovDataGridView.Rows(isel).Cells("PMU").Value)
                        .AddWithValue("@VLRCOMPRA", ProdMovDataGridView.Rows(isel).Cells("COMPRA").Value)
                        .AddWithValue("@FLGMOVIMENTACAO", "T")
                        .AddWithValue("@CODLOJA", _sLoja)
                        .AddWithValue("@DTAMOVIMENTACAO", sDtAtual)

                        .AddWithValue("@IDESEQFIS", isel + 1)
                        If ProdMovDataGridView.Rows(isel).Cells("IDE").Value = 0 Then
                            .AddWithValue("@NROTRANSLOJA", _drTrans("NRO_TRANSLOJA"))
                        Else
                            .AddWithValue("@NROTRANSLOJA", ProdMovDataGridView.Rows(isel).Cells("IDE").Value)
                        End If
                        .AddWithValue("@QTDESTOQUEANTERIOR", ProdMovDataGridView.Rows(isel).Cells("ESTOQUE").Value)
                        .AddWithValue("@QTDESTOQUE", ProdMovDataGridView.Rows(isel).Cells("ESTOQUE").Value - ProdMovDataGridView.Rows(isel).Cells("ATENDIDO").Value)

                        .AddWithValue("@FLGOPERACAO", "S")
                        .AddWithValue("@FLGPRIMEIRO", sFlgPrimeiro)
                        .AddWithValue("@QTDEMBALAGEM", ProdMovDataGridView.Rows(isel).Cells("EMBALAGEM").Value)
                        .AddWithValue("@VLRDESPESAS", ProdMovDataGridView.Rows(isel).Cells("DESPESAS").Value)
                        .AddWithValue("@NROLOTE", ProdMovDataGridView.Rows(isel).Cells("LOTE").Value)
                        .AddWithValue("@FLGCONTROLE", ProdMovDataGridView.Rows(isel).Cells("PSICO").Value)
                        .AddWithValue("@DTAFABRICACAO", ProdMovDataGridView.Rows(isel).Cells("DTA_FABRICACAO").Value)
                        .AddWithValue("@DTAVENCIMENTO", ProdMovDataGridView.Rows(isel).Cells("DTA_VENCIMENTO").Value)
                    End With

                ' Other types clear the command text, and the execution below still runs.
                Case Else
                    _oComando.CommandText = String.Empty

            End Select

            InsertTransProd = _oAdo.GenericExecSqlNonQuery(_oComando)

        Catch ex As Exception
            InsertTransProd = False
            MessageBox.Show(Me, ex.Message, "Erro InsertTransProd", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Clears the product grid; an already empty grid is left as it is.
    ''' </summary>
    Private Sub LimpaGrid()
        Try
            If ProdMovDataGridView.RowCount > 0 Then
                ProdMovDataGridView.Rows.Clear()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaGrid", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Clears the stored lots of every product in the grid and logs each success through
    ''' Registra_Ocor. The result is the outcome of the last row's execution; an empty grid gives
    ''' False. The alert is updated only when it is visible, and it is closed in every case.
    ''' </summary>
    Private Function LimpaLote() As Boolean
        Dim Bok As Boolean
        Dim sCod As String = String.Empty
        Try

            If _oMsg.Visible Then
                _oMsg.lblMSG.Text = "Limpando Lote..."
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
            End If

            _oComando.CommandText = String.Empty

            If ProdMovDataGridView.Rows.Count > 0 Then
                For iContLin = 0 To ProdMovDataGridView.Rows.Count - 1
                    sCod = ProdMovDataGridView.Rows(iContLin).Cells("Codigo").Value
                    ' The text grows with +=, so the command run for a row also holds the
                    ' LimpaLote statements of all earlier rows. The @CODLOJA parameter is set
                    ' again each time.
                    _oComando.CommandText += CommandMovimentacao.LimpaLote(sCod, "")
                    With _oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODLOJA", _sLoja)
                    End With
                    Bok = _oAdo.GenericExecSqlNonQuery(_oComando)

                    If Bok Then
                        Registra_Ocor("Usuário Limpou Lote do Produto " & sCod, _oData.DToS(Publicas.drEmpresa("DTA_FATURAMENTO")), Almevik.ProPublicas.sCodLoja, "O", sCod, Almevik.ProPublicas.sUser, Nothing)
                    End If
                Next
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaLote", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Bok = False
        Finally
            FechaShow(_oMsg)
        End Try

        Return Bok

    End Function

    ''' <summary>
    ''' Returns the form to its starting state. The screen is initialized both before and after
    ''' _bPrimeiro is set. The grid is emptied and _dsLote is replaced with an empty DataSet, so
    ''' typed lots from the previous movement are dropped. Errors are rethrown with the method name
    ''' in front.
    ''' </summary>
    Private Sub LimpaTudo()
        Try
            InicializaTela()
            _bPrimeiro = True
            InicializaTela()
            InicializaRow()
            Habilita()
            LimpaGrid()
            _dsLote = New DataSet
            OcorrenciaComboBox.Select()
            HabilitaBotoes(True)
        Catch ex As Exception
            Throw New Exception("LimpaTudo" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the CHK checkbox of the current row, but only when the grid is enabled and the CHK
    ''' cell itself is the selected one. Errors, such as a missing current cell, are shown, not
    ''' thrown.
    ''' </summary>
    Private Sub Marcar()
        Dim iSel As Integer = -1
        Try

            If ProdMovDataGridView.Enabled Then
                iSel = ProdMovDataGridView.CurrentCell.RowIndex
            End If

            If iSel >= 0 Then
                If ProdMovDataGridView.Enabled Then
                    If ProdMovDataGridView.Rows(iSel).Cells("CHK").Selected = True Then
                        ProdMovDataGridView.Rows(iSel).Cells("CHK").Value = Not ProdMovDataGridView.Rows(iSel).Cells("CHK").Value
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Marcar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the movement with GravaMovimentacao and then runs the stock update SQL from
    ''' AtualizaEstoque with an empty manufacturer code and "M". The result is True only when both
    ''' steps succeed. Errors set False and are rethrown, while the Finally block still closes the
    ''' alert.
    ''' </summary>
    Private Function MovComun(ByVal bClearLote As Boolean) As Boolean
        Dim strSql As New String(String.Empty)
        Dim sCodFab As New String(String.Empty)


        Try
            MovComun = True

            If GravaMovimentacao(_sNroMov, _sDtMov, bClearLote) Then

                ' Closes the alert left by the movement write before opening a new one.
                FechaShow(_oMsg)

                _oMsg = New FrmShowAlert
                _oMsg.lblMSG.Text = "Verificando Estoque !"
                _oMsg.Show(Me)
                _oMsg.Refresh()

                strSql += AtualizaEstoque(sCodFab, "M", _sDtMov)
                _oComando.CommandText = strSql

                _oMsg.lblMSG.Text = "Gravando !"
                _oMsg.Refresh()

                If Not _oAdo.GenericExecSqlNonQuery(_oComando) Then
                    MovComun = False
                    MessageBox.Show(Me, "Não Foi Possível Efetuar  Movimentação !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

            Else
                MovComun = False
                MessageBox.Show(Me, "Não Foi Possível Gravar  Movimentação !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MovComun = False
            Throw ex
        Finally
            FechaShow(_oMsg)
        End Try

    End Function

    ''' <summary>
    ''' Saves a return. GravaMovimentacao writes the movement, and its number and date variables are
    ''' passed on to UpdateLote and to the rollback. For each row with DEVOLVIDO above zero, it
    ''' appends a stock info insert, a product update and any lot updates to strSql, then runs them
    ''' as one command.
    ''' </summary>
    Private Function MovDev() As Boolean
        Dim nValor As Decimal = 0D
        Dim nQta As Decimal = 0D
        Dim nPMU As Decimal = 0D
        Dim sCodFab As String = String.Empty
        Dim sNroNotaCompra As String = String.Empty
        Dim dtDados As New DataTable
        Dim sFlgOperacao As New String(String.Empty)
        Dim strSql As New String(String.Empty)
        Dim sNroMovDev As New String(String.Empty)
        Dim sDtaMovDev As New String(String.Empty)
        Dim sCodIgual As New String(String.Empty)
        Dim sDtaAtualDev As String

        Try

            sDtaAtualDev = _oData.DToST(_drEmpresa("DTA_FATURAMENTO"), False)

            MovDev = False

            If GravaMovimentacao(sNroMovDev, sDtaMovDev, False) Then

                FechaShow(_oMsg)

                _oMsg = New FrmShowAlert
                _oMsg.lblMSG.Text = "Verificando Devolução !"
                _oMsg.Show(Me)
                _oMsg.Refresh()

                For i As Integer = 0 To ProdMovDataGridView.RowCount - 1

                    If ProdMovDataGridView.Rows(i).Cells("DEVOLVIDO").Value > 0 Then

                        Select Case _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString.ToUpper
                            ' Adjustment: the value and quantity are DEVOLVIDO itself, with no
                            ' package factor, and the unit cost is the grid PMU.
                            Case "A"
                                nValor = ProdMovDataGridView.Rows(i).Cells("DEVOLVIDO").Value
                                nQta = nValor
                                _oComando.CommandText = _oComando.CommandText.Replace("@QTAINFOESTOQUE", nValor.ToString.Replace(",", ".") & "- QTA_ESTOQUE")
                                nPMU = ProdMovDataGridView.Rows(i).Cells("PMU").Value

                            ' Entry: the quantity is DEVOLVIDO times EMBALAGEM; for example, 3
                            ' packages of 12 give 36. The unit cost is recalculated from COMPRA by
                            ' CalcImposto.PMU and falls back to the grid PMU when the result is 0.
                            ' A missing or DBNull CODFAB becomes empty.
                            Case "E"
                                If Not ProdMovDataGridView.Rows(i).Cells("CODFAB").Value Is Nothing AndAlso _
                                    ProdMovDataGridView.Rows(i).Cells("CODFAB").Value IsNot DBNull.Value Then
                                    sCodFab = ProdMovDataGridView.Rows(i).Cells("CODFAB").Value
                                Else
                                    sCodFab = String.Empty
                                End If

                                nValor = ProdMovDataGridView.Rows(i).Cells("DEVOLVIDO").Value * ProdMovDataGridView.Rows(i).Cells("EMBALAGEM").Value
                                nQta = ProdMovDataGridView.Rows(i).Cells("DEVOLVIDO").Value * ProdMovDataGridView.Rows(i).Cells("EMBALAGEM").Value
                                nPMU = Almevik.CalcImposto.PMU(Me,
                                                   ProdMovDataGridView.Rows(i).Cells("COMPRA").Value,
                                                   ProdMovDataGridView.Rows(i).Cells("DEVOLVIDO").Value, 1, String.Empty, 0, 0, 0, 0,
                                                   ProdMovDataGridView.Rows(i).Cells("CODIGO").Value.ToString, sCodFab, _sLoja, TipoConexao.Local)
                                If nPMU = 0 Then
                                    nPMU = ProdMovDataGridView.Rows(i).Cells("PMU").Value
                                End If

                            ' Exit: the same packaging product for value and quantity, with the
                            ' unit cost taken from the grid.
                            Case "S"
                                nValor = ProdMovDataGridView.Rows(i).Cells("DEVOLVIDO").Value * ProdMovDataGridView.Rows(i).Cells("EMBALAGEM").Value
                                nQta = ProdMovDataGridView.Rows(i).Cells("DEVOLVIDO").Value * ProdMovDataGridView.Rows(i).Cells("EMBALAGEM").Value
                                nPMU = ProdMovDataGridView.Rows(i).Cells("PMU").Value

                        End Select

                        strSql &= Almevik.StringConexao.Insert_Info_Estoque(ProdMovDataGridView.Rows(i).Cells("CODIGO").Value, "D", "M", nQta, _
                        "A", Almevik.ProPublicas.sUser, _sLoja, i + 1) & vbNewLine

                        strSql &= CommandMovimentacao.UpdateProdMov(nValor, nPMU, ProdMovDataGridView.Rows(i).Cells("CODIGO").Value, _sLoja, _
                                _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString.ToUpper) & vbNewLine

                        ' Lot updates are added only for rows with a lot number. UpdateLote
                        ' appends them to strSql through its ByRef parameter, after this row's
                        ' other statements.
                        If Convert.ToDecimal(ProdMovDataGridView.Rows(i).Cells("DEVOLVIDO").Value) <> 0 AndAlso ProdMovDataGridView.Rows(i).Cells("LOTE").Value <> String.Empty Then
                            UpdateLote(ProdMovDataGridView.Rows(i).Cells("Codigo").Value, sNroMovDev, sDtaMovDev, _
                                   _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString.ToUpper, ProdMovDataGridView.Rows(i).Cells("LOTE").Value, i, strSql)
                        End If
                    End If
                Next

                _oComando.CommandText = strSql

                _oMsg.lblMSG.Text = "Gravando !"
                _oMsg.Refresh()

                ' The command runs only when some row produced SQL; otherwise MovDev stays False.
                If _oComando.CommandText <> String.Empty Then
                    MovDev = _oAdo.GenericExecSqlNonQuery(_oComando)
                End If
            End If

            ' Any failure, including a failed movement write, removes the movement just created
            ' through DelMovimentacao, using the number and date left by GravaMovimentacao.
            If Not MovDev Then
                MovDev = False
                MessageBox.Show(Me, "Não Foi Possível Efetuar Movimentação !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                _oComando.CommandText = CommandMovimentacao.DelMovimentacao(sNroMovDev, _sLoja, sDtaMovDev)
                _oAdo.GenericExecSqlNonQuery(_oComando)
            End If

        Catch ex As Exception
            MovDev = False
            ' Errors are rethrown wrapped with the method name, while the Finally block still
            ' closes the alert.
            Throw New Exception("Erro MovDev" & vbCrLf & ex.Message)
        Finally
            FechaShow(_oMsg)
        End Try

    End Function

End Class
