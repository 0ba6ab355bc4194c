' Validates and reacts to choices made on the stock movement form: it resolves the chosen
' occurrence, sets up the screen for it and can fill the product grid from an XML note file.
' Shared fields carry the results between steps. _drOcor holds the selected occurrence row, which
' VerificaOperacao, VerificaPsico and VerificaQuantidade read later, so VerificaOcorrencia must
' have set it first. _strNota and _strProd hold what LerXml parsed, and VerificaNota reads
' _strNota. VerificaProd searches _dtDevNota and leaves the index of the match in _iAux.
Imports Conexao
Imports Conexao.ADOSeven
Imports XmlDown
Imports Almevik
Imports Auxiliares
Imports System.Text


Partial Public Class FormInv006
    Inherits System.Windows.Forms.Form

    'Ocorrencia
    Private Sub VerificaOcorrencia()
        Dim sCod = String.Empty
        Dim sNota = String.Empty
        Dim oSb As New StringBuilder
        Dim bEncontro As Boolean
        Dim sDtaFab = String.Empty
        Dim sDtaVenc = String.Empty
        Dim dDespesa As Decimal
        Try
            ' Clearing _drOcor first means a failed or ambiguous lookup leaves it Nothing, so the
            ' exit further down stops the method instead of acting on an occurrence from an
            ' earlier call.
            _drOcor = Nothing
            _dtOcor = New DataTable
            ' Any wait dialog still open from an earlier call is closed before a new one is shown,
            ' so only one stays on screen.
            Auxiliar.FechaShow(_oMsg)
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()
            ' A blank combo skips all processing, and only the wait dialog is closed.
            If Trim(OcorrenciaComboBox.Text) <> String.Empty Then
                If OcorrenciaComboBox.Text <> "Adicionar" Then
                    sCod = CStr(OcorrenciaComboBox.SelectedValue)
                    _oComando.CommandText = CommandMovimentacao.Ocorrencia(OcorrenciaComboBox.Text)
                    If _oAdo.GenericReadSql(_dtOcor, _oComando, "Ocorrencia") Then
                        If _dtOcor.Rows.Count > 0 Then
                            ' Only a single matching row is accepted. With two or more rows of the
                            ' same description a warning is shown, _drOcor stays Nothing and the
                            ' method exits on the next check.
                            If _dtOcor.Rows.Count = 1 Then
                                _drOcor = _dtOcor.Rows(0)
                            Else
                                MessageBox.Show(Me, "Existem Ocorrêcias Com a Mesma Descrição,  Altere uma Delas !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            End If
                        End If
                    End If

                    If _drOcor Is Nothing Then Exit Sub

                    ' Only sets the movement caption. An unknown type code leaves the label text
                    ' as it was.
                    Select Case _drOcor.Item("TIP_OCORRENCIA_ESTOQUE").ToString.ToUpper
                        Case "A"
                            MovimentoLabel.Text = "Acerto"
                        Case "E"
                            MovimentoLabel.Text = "Entrada"
                        Case "P"
                            MovimentoLabel.Text = "Pedido"
                        Case "S"
                            MovimentoLabel.Text = "Saída"
                        Case Else
                    End Select

                    Desenhar(_drOcor.Item("FLAG_OPERACAO").ToString)

                    ' Transfer occurrences first look for a pending transfer through
                    ' TransPendente. If _drTrans comes back set, the grid is built from that
                    ' transfer. Otherwise the Else branch further down can build it from an XML
                    ' note.
                    If _drOcor.Item("FLAG_OPERACAO").ToString = "T" Then
                        TransPendente()
                        If _drTrans IsNot Nothing Then
                            _dtLoja = New DataTable
                            _drLoja = Nothing
                            ' For entry or order types the store shown is the transfer's
                            ' destination, and for the other types it is the origin.
                            If _drOcor.Item("TIP_OCORRENCIA_ESTOQUE").ToString = "E" OrElse _drOcor.Item("TIP_OCORRENCIA_ESTOQUE").ToString = "P" Then
                                _oComando.CommandText = StringConexao.Loja(CStr(_drTrans.Item("COD_LOJA_DESTINO")))
                            Else
                                _oComando.CommandText = StringConexao.Loja(CStr(_drTrans.Item("COD_LOJA_ORIGEM")))
                            End If

                            _oComando.Parameters.Clear()
                            ' With several stores the user picks one in the browse grid. If the
                            ' pick is cancelled, the code box is cleared and focused so the user
                            ' can type a store.
                            If _oAdo.GenericReadSql(_dtLoja, _oComando, "Loja") Then
                                If _dtLoja.Rows.Count > 0 Then
                                    If _dtLoja.Rows.Count = 1 Then
                                        _drLoja = _dtLoja.Rows(0)
                                    Else
                                        _drLoja = _oBrow.BrowseTable(_dtLoja, "Lojas", "L")
                                    End If
                                    If _drLoja IsNot Nothing Then
                                        CodigoTextBox.Text = CStr(_drLoja.Item("cod_loja"))
                                        DescricaoLabel.Text = CStr(_drLoja.Item("dsc_loja"))
                                    Else
                                        CodigoTextBox.Text = String.Empty
                                        CodigoTextBox.Select()
                                    End If
                                End If
                            End If


                            If _drOcor.Item("FLAG_OPERACAO").ToString = "T" Then
                                ' Fills the grid with the pending transfer's products before any
                                ' XML quantities are matched against them.
                                AdicGridView(_drOcor.Item("FLAG_OPERACAO").ToString, "S")
                                If _drOcor.Item("TIP_OCORRENCIA_ESTOQUE").ToString = "E" Then
                                    If MessageBox.Show(Me, "Entrada Via Xml?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                                        _frmDown = New FormDown
                                        _frmDown.ShowDialog(Me)
                                        Auxiliar.FechaShow(_oMsg)
                                        ' An empty path means no file was chosen in FormDown, so
                                        ' nothing is read.
                                        If _frmDown._sPath <> String.Empty Then
                                            If ProdMovDataGridView.RowCount > 0 Then
                                                ' RECEBIDO is reset to zero on every row before the
                                                ' XML quantities are added, so quantities from an
                                                ' earlier load are not counted twice.
                                                For i = 0 To ProdMovDataGridView.RowCount - 1
                                                    ProdMovDataGridView.Rows(i).Cells.Item("RECEBIDO").Value = Convert.ToDecimal(Publicas.objAUX.FormatDec("0", ProPublicas.iCasasQtd))
                                                Next i
                                            End If
                                            _bXml = LerXml(False, _frmDown._sPath)
                                            If _bXml Then
                                                ' A note that already exists in the database cancels
                                                ' the XML load: _bXml is set back to False and the
                                                ' method exits. The grid keeps its zeroed RECEBIDO
                                                ' values.
                                                If VerificaNota(sNota) Then
                                                    MessageBox.Show(Me, "Nota Existente No Banco Dados!" & ControlChars.NewLine & sNota, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                                    _bXml = False
                                                    Exit Sub
                                                End If
                                                For i = 0 To _strProd.Count - 1
                                                    bEncontro = False
                                                    ' Each XML product is added to every grid row with
                                                    ' the same CODIGO, so repeated XML lines add up. For
                                                    ' example, product lines of 5 and 3 for one code
                                                    ' give RECEBIDO 8.
                                                    For j = 0 To ProdMovDataGridView.RowCount - 1
                                                        With ProdMovDataGridView.Rows(j)
                                                            If _strProd(i).sCodProd = .Cells.Item("CODIGO").Value Then
                                                                .Cells.Item("RECEBIDO").Value = Convert.ToDecimal(Publicas.objAUX.FormatDec(_strProd(i).dQtaPed + .Cells.Item("RECEBIDO").Value, ProPublicas.iCasasQtd))
                                                                bEncontro = True
                                                            End If
                                                        End With
                                                    Next
                                                    ' XML products with no matching transfer row are
                                                    ' collected and shown in one message at the end
                                                    ' instead of being added to the grid.
                                                    If Not bEncontro Then
                                                        oSb.AppendLine(_strProd(i).sCodProd & "-" & _strProd(i).sDscProd)
                                                    End If
                                                Next
                                                If oSb.ToString.Trim <> String.Empty Then
                                                    MessageBox.Show(Me, "Produtos Não Encontrado na Transferência: " & ControlChars.NewLine & oSb.ToString, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                End If
                                                HistoricoTextBox.Text = "ENTRADA VIA XML NOTA: " & _strNota.sNroNota & " EMISSAO: " & _oData.SToC(_strNota.sDtaEmissao)
                                                ' The handler is called directly so the history text
                                                ' is processed as if the user had left the field.
                                                HistoricoTextBox_Validated(HistoricoTextBox, New EventArgs)
                                                Exit Sub
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' With no pending transfer, an entry can still be built entirely from
                            ' an XML note. Each product from the file becomes a new grid row.
                            If _drOcor.Item("TIP_OCORRENCIA_ESTOQUE").ToString = "E" Then
                                If MessageBox.Show(Me, "Entrada Via Xml?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                                    _frmDown = New FormDown
                                    _frmDown.ShowDialog(Me)
                                    Auxiliar.FechaShow(_oMsg)
                                    If _frmDown._sPath <> String.Empty Then
                                        _bXml = LerXml(False, _frmDown._sPath)
                                        If _bXml Then
                                            If VerificaNota(sNota) Then
                                                MessageBox.Show(Me, "Nota Existente No Banco Dados!" & ControlChars.NewLine & sNota, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                                _bXml = False
                                                Exit Sub
                                            End If
                                            HistoricoTextBox.Text = "Transferencia de Entrada via XML"
                                            CodigoTextBox.Enabled = True
                                            CodigoTextBox.Select()

                                            _dtLoja = New DataTable
                                            _drLoja = Nothing
                                            ' The store code comes from the note itself (sCodRel)
                                            ' and is then looked up as a store.
                                            CodigoTextBox.Text = _strNota.sCodRel
                                            _oComando.CommandText = StringConexao.Loja(Trim(CodigoTextBox.Text))
                                            ' Adds a filter that excludes the current store
                                            ' (_sLoja), with apostrophes doubled for the SQL
                                            ' literal. It uses AND when the query already has a
                                            ' WHERE. Both replacements only apply if the text
                                            ' contains " ORDER BY E.DSC_LOJA"; otherwise the query
                                            ' runs unfiltered.
                                            If _oComando.CommandText.IndexOf("WHERE") < 0 Then
                                                _oComando.CommandText = _oComando.CommandText.Replace(" ORDER BY E.DSC_LOJA", " WHERE COD_LOJA <> '" & Replace(_sLoja, "'", "''") & "' ORDER BY DSC_LOJA")
                                            Else
                                                _oComando.CommandText = _oComando.CommandText.Replace(" ORDER BY E.DSC_LOJA", " AND COD_LOJA <> '" & Replace(_sLoja, "'", "''") & "' ORDER BY DSC_LOJA")
                                            End If
                                            _oComando.Parameters.Clear()
                                            ' If the query fails or finds no store, the user is
                                            ' told and focus returns to the code box. The products
                                            ' are still added to the grid afterwards.
                                            If _oAdo.GenericReadSql(_dtLoja, _oComando, "Loja") AndAlso _dtLoja.Rows.Count > 0 Then
                                                If _dtLoja.Rows.Count > 1 Then
                                                    _drLoja = _oBrow.BrowseTable(_dtLoja, "Lojas", "L")
                                                Else
                                                    _drLoja = _dtLoja.Rows(0)
                                                End If
                                                If _drLoja IsNot Nothing Then
                                                    CodigoTextBox.Text = CStr(_drLoja.Item("cod_loja"))
                                                    DescricaoLabel.Text = CStr(_drLoja.Item("dsc_loja"))
                                                    ' Only a resolved store clears the _bPrimeiro flag
                                                    ' and calls Habilita to enable the other inputs.
                                                    _bPrimeiro = False
                                                    Habilita()
                                                Else
                                                    CodigoTextBox.Text = String.Empty
                                                    CodigoTextBox.Select()
                                                End If
                                            Else
                                                MessageBox.Show(Me, "Loja Não Encontrada.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                If CodigoTextBox.Text.Trim = String.Empty Then
                                                    CodigoTextBox.Select()
                                                Else
                                                    CodigoTextBox.Select()
                                                    CodigoTextBox.SelectAll()
                                                End If
                                            End If
                                            For i = 0 To _strProd.Count - 1
                                                bEncontro = False
                                                With _strProd(i)
                                                    ' The same expense value is put on every added row.
                                                    ' Non-numeric text in the expense box makes
                                                    ' Convert.ToDecimal throw, and the outer Catch
                                                    ' reports it.
                                                    If DespesasTextBox.Enabled AndAlso DespesasTextBox.Text.Trim <> String.Empty Then
                                                        dDespesa = Convert.ToDecimal(DespesasTextBox.Text)
                                                    Else
                                                        dDespesa = 0
                                                    End If
                                                    ' "19000101" is the default for a manufacture or
                                                    ' expiry date that is missing or empty in the XML
                                                    ' item.
                                                    sDtaFab = "19000101"
                                                    sDtaVenc = "19000101"
                                                    If .sDtFab IsNot Nothing Then
                                                        If .sDtFab <> String.Empty Then
                                                            sDtaFab = .sDtFab
                                                        End If
                                                    End If
                                                    If .sDtVenc IsNot Nothing Then
                                                        If .sDtVenc <> String.Empty Then
                                                            sDtaVenc = .sDtVenc
                                                        End If
                                                    End If

                                                    ' The values must stay in the order of the grid's
                                                    ' columns. The received and another quantity start
                                                    ' at zero, the XML quantity goes in the fifth
                                                    ' position, and i + 1 gives a 1-based sequence
                                                    ' number.
                                                    ProdMovDataGridView.Rows.Add(.sCodProd, .sDscProd, Convert.ToDecimal(Publicas.objAUX.FormatDec(CStr(0), ProPublicas.iCasasQtd)), Convert.ToDecimal(Publicas.objAUX.FormatDec(CStr(0), ProPublicas.iCasasQtd)),
                                                                             Convert.ToDecimal(Publicas.objAUX.FormatDec(CStr(.dQtaPed), ProPublicas.iCasasQtd)), _sLoja, _strNota.sCodRel,
                                                                             _oData.DToC(CDate(Publicas.drEmpresa.Item("DTA_FATURAMENTO"))), 0, (i + 1), .dQtaEst, .dVlrCpa, .dVlrPMU, .dVlrVenda, String.Empty, .sFlgControl, "N", .sLote, Convert.ToDecimal(Publicas.objAUX.FormatDec(CStr(.dQtaEmb), ProPublicas.iCasasQtd)), Convert.ToDecimal(Publicas.objAUX.FormatDec(CStr(dDespesa), ProPublicas.iCasasVlr)), .sFlgKit, sDtaFab, sDtaVenc)
                                                End With
                                            Next
                                            Auxiliar.FechaShow(_oMsg)
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else
                    ' The "Adicionar" entry opens FormInsert with type "O" to register a new
                    ' occurrence. The combo is reloaded only when the dialog reports it was not
                    ' exited (_bSair False).
                    _frmInsert = New FormInsert
                    _frmInsert._drEmpresa = _drEmpresa
                    _frmInsert._sLoja = _sLoja
                    _frmInsert._sTipo = "O"
                    _frmInsert._drHis = Nothing
                    _frmInsert.ShowDialog()
                    If Not _frmInsert._bSair Then
                        FillCombo()
                        OcorrenciaComboBox.Select()
                    End If
                End If

                ' Normal flow moves focus on to the history. If history is disabled or no real
                ' occurrence is selected, the combo is refilled and refocused instead.
                If HistoricoTextBox.Enabled AndAlso OcorrenciaComboBox.Text <> String.Empty AndAlso OcorrenciaComboBox.Text <> "Adicionar" Then
                    HistoricoTextBox.Select()
                Else
                    FillCombo()
                    OcorrenciaComboBox.Select()
                End If
            End If
            Auxiliar.FechaShow(_oMsg)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaOcorrencia", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(_oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Totals the grid's value times quantity into OperacaoTextBox. The grid column indices depend
    ''' on the occurrence's operation flag, so _drOcor must already be set. With an empty grid
    ''' nothing is computed and the text box keeps its value.
    ''' </summary>
    Private Sub VerificaOperacao()
        Dim dTotal As Decimal
        Try
            If ProdMovDataGridView.RowCount > 0 Then
                Dim iCalc As Integer = -1
                Dim iValor As Integer = -1
                Dim iCaixa As Integer = -1
                Auxiliar.FechaShow(_oMsg)
                _oMsg = New FrmShowAlert
                _oMsg.lblMSG.Text = "Calculando Operação"
                _oMsg.Show(Me)

                Dim dValor As Decimal
                ' iCalc is the quantity column, iValor the value column and iCaixa an optional
                ' divisor column. For transfers the quantity column also depends on the stock type
                ' (E, P or other). The indices are positional, so reordering grid columns changes
                ' which cells are read.
                Select Case _drOcor.Item("FLAG_OPERACAO").ToString
                    Case "C"
                        iCalc = 2
                        iValor = 3
                    Case "D"
                        iCalc = 3
                        iValor = 19
                        iCaixa = 26
                    Case "N"
                        iCalc = 2
                        iValor = 5
                    Case "T"
                        If _drOcor("TIP_OCORRENCIA_ESTOQUE").ToUpper = "E" Then
                            iCalc = 4
                        ElseIf _drOcor("TIP_OCORRENCIA_ESTOQUE").ToUpper = "P" Then
                            iCalc = 2
                        Else
                            iCalc = 3
                        End If
                        iValor = 11
                        iCaixa = 18
                    Case Else
                        iCalc = 21
                        iValor = 7
                        iCaixa = 8
                End Select

                If iCalc >= 0 AndAlso iValor >= 0 Then
                    For i = 0 To ProdMovDataGridView.RowCount - 1
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()
                        With ProdMovDataGridView.Rows(i)
                            dValor = CDec(.Cells(iValor).Value)
                            ' When a divisor column applies, the value is divided by it and
                            ' rounded before multiplying. For example, value 12.00, divisor 6 and
                            ' quantity 3 give 2.00 × 3 = 6.00 added to the total.
                            If iCaixa >= 0 Then
                                dValor = CDec(Publicas.objAUX.FormatDec(dValor / .Cells(iCaixa).Value, ProPublicas.iCasasVlr))
                            End If
                            dTotal = dTotal + (dValor * .Cells(iCalc).Value)
                        End With
                    Next
                    OperacaoTextBox.Text = Publicas.objAUX.FormatDec(dTotal, ProPublicas.iCasasVlr)
                End If

            End If
        Catch ex As Exception
            ' Errors are rethrown with the method name added, so the caller has to handle them.
            ' The Finally still closes the dialog.
            Throw New Exception("Erro VerificaOperacao" & ControlChars.NewLine & ex.Message)
        Finally
            Auxiliar.FechaShow(_oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Checks whether the note loaded into _strNota is already recorded. It passes the note number,
    ''' CNPJ, partner code, current store, partner flag and emission date to
    ''' CommandMovimentacao.VerNota.
    ''' </summary>
    Private Function VerificaNota(ByRef sNota As String) As Boolean
        Dim dtNota As New DataTable
        Try
            ' The result starts False, so a failed query or an exception (only a message is shown)
            ' reports the note as not existing.
            VerificaNota = False
            _oComando.CommandText = CommandMovimentacao.VerNota(_strNota.sNroNota, _strNota.sNroCnpj, _strNota.sCodRel, ProPublicas.sCodLoja, _strNota.sflgRel, _strNota.sDtaEmissao)
            If _oAdo.GenericReadSql(dtNota, _oComando, True) AndAlso dtNota.Rows.Count > 0 Then
                ' Only the first returned row is described in sNota. When nothing is found, sNota
                ' keeps whatever value the caller passed in.
                sNota = "Nota: " & dtNota.Rows(0).Item("NRO_NOTA") & " Data: " & _oData.DToC(CDate(dtNota.Rows(0).Item("DTA_HRA_NOTA")))
                VerificaNota = dtNota.Rows.Count > 0

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaNota", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Function

    ''' <summary>
    ''' Finds the first _dtDevNota row with the same COD_PRODUTO as drProduto and returns its
    ''' expense, retained base and ST base through the ByRef arguments. _iAux is left at that row's
    ''' index, or -1 when there is no match. A null drProduto returns False and leaves _iAux
    ''' unchanged.
    ''' </summary>
    Private Function VerificaProd(ByVal drProduto As DataRow, ByRef dVlrDespesas As Decimal, ByRef dVlrBasest As Decimal, ByRef dVlrBaseRet As Decimal) As Boolean
        Try
            VerificaProd = False
            If drProduto IsNot Nothing Then
                _iAux = -1
                For i = 0 To _dtDevNota.Rows.Count - 1
                    If _dtDevNota.Rows(i).Item("COD_PRODUTO") = drProduto.Item("COD_PRODUTO") Then
                        _iAux = i
                        VerificaProd = True
                        dVlrDespesas = CDec(_dtDevNota.Rows(i).Item("VLR_DESPESAS"))
                        dVlrBaseRet = CDec(_dtDevNota.Rows(i).Item("VLR_BASE_RETIDA"))
                        dVlrBasest = CDec(_dtDevNota.Rows(i).Item("VLR_BASEST"))
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            ' An exception also returns False. _iAux and some output values may already have been
            ' set before it was raised.
            VerificaProd = False
        End Try
    End Function

    ''' <summary>
    ''' Checks every grid row marked PSICO "S" against the current occurrence. The result starts
    ''' True and is set to False when the occurrence does not allow controlled products.
    ''' </summary>
    Private Function VerificaPsico(ByVal sOperacao As String) As Boolean
        Dim sMsg = String.Empty
        Try
            VerificaPsico = True
            For i = 0 To ProdMovDataGridView.RowCount - 1
                If ProdMovDataGridView.Rows(i).Cells("PSICO").Value IsNot Nothing AndAlso ProdMovDataGridView.Rows(i).Cells("PSICO").Value.ToString.ToUpper = "S" Then
                    ' When the occurrence allows controlled products, the check only runs for
                    ' companies in SP, and the result comes from ProPublicas.Farmaceutico.
                    ' Elsewhere the row passes.
                    If _drOcor("FLAG_PSICO").ToString = "S" Then
                        If Publicas.drEmpresa IsNot Nothing AndAlso _drEmpresa("UF").ToString.ToUpper = "SP" Then
                            VerificaPsico = ProPublicas.Farmaceutico(487, CStr(_drEmpresa("COD_LOJA")), sMsg, sOperacao, GenericCommand.GenericConnection)
                        End If
                    Else
                        ' For flag "D" a controlled row is blocked only if its DEVOLVIDO quantity
                        ' is above zero. Any other flag blocks every controlled row.
                        If _drOcor("FLAG_OPERACAO").ToString = "D" Then
                            If ProdMovDataGridView.Rows(i).Cells.Item("DEVOLVIDO").Value > 0 Then
                                ' The loop does not stop at a blocked row, so this message can
                                ' appear once for each offending row.
                                MessageBox.Show(Me, "O Tipo de Ocorrência Não Permite Movimentação Para Produto Controlado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                VerificaPsico = False
                            End If
                        Else
                            MessageBox.Show(Me, "O Tipo de Ocorrência Não Permite Movimentação Para Produto Controlado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            VerificaPsico = False
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            VerificaPsico = False
            MessageBox.Show(Me, ex.Message, "Erro VerificaPsico", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Only stock-out ("S") occurrences are checked. If the informed quantity uses up all the
    ''' stock, the user is warned; the movement is not stopped. For example, stock 10 with 10
    ''' informed gives 0 and warns, while 4 informed leaves 6 and does not.
    ''' </summary>
    Private Sub VerificaQuantidade(ByVal dQtdInf As Decimal, ByVal dQtdest As Decimal)
        Try
            If _drOcor.Item("TIP_OCORRENCIA_ESTOQUE").ToString.ToUpper = "S" Then
                If dQtdest - dQtdInf <= 0 Then
                    MessageBox.Show(Me, "Todos os Lotes Deste Produto Serão Eliminados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaQuantidade", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves both the rate and discount boxes, so they share the same keypress
    ''' filtering through FormatVal.Valor.
    ''' </summary>
    Private Sub DescontoTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles AliquotaTextBox.KeyPress, DescontoTextBox.KeyPress
        Try
            Auxiliares.FormatVal.Valor(e, sender, False, 2)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DescontoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
