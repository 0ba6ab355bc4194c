' Loads, shows and saves the product counts of a store inventory on the FormInv002 screen.
' PreencheCombo lists the store's inventory numbers. PreencherGrid copies the product rows of
' _dtInvPrd into ProdutoDataGridView and totals the stock, counted and difference values. TelaLote
' opens the lot and expiry dialog for the current product and keeps each product's lots in
' _dsLote, one table per product code, and PreencheLote copies them into the dialog.
' SalvaProdInventario turns the lot tables and the counted grid rows into SQL text, sends it in
' batches through the shared _oCommando, and then resets the screen.
Imports System.Text
Imports Almevik
Imports Almevik.ProPublicas
Imports Auxiliares.Publicas
Imports Conexao

Partial Public Class FormInv002
    Inherits System.Windows.Forms.Form

#Region "Variáveis"

    'Dados do Formulário
#End Region

#Region "Procedimentos"

    ''' <summary>
    ''' Rebuilds the grid rows from _dtInvPrd and sums three sale-price totals into the labels. The
    ''' negation of bMultipla becomes the last cell of every row. The grid must be empty on entry,
    ''' because each new row is read back by the same index as its source row.
    ''' </summary>
    Private Sub PreencherGrid(ByVal bMultipla As Boolean)

        Dim dVlrEstoque As Decimal = 0
        Dim dVlrDiferenca As Decimal = 0
        Dim dVlrInformado As Decimal = 0
        Dim dQtaInv As Decimal = 0
        Dim dVlrEstoque_Informado As Decimal = 0
        Dim dVlrTotalDiferenca As Decimal = 0
        Dim sCampo_Estoque As String = String.Empty

        Try


            ' Any alert still open is closed first, so the form owns at most one progress window.
            Auxiliares.Auxiliar.FechaShowAndNull(_oMsg)
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.Show(Me)
            _oMsg.lblMSG.Text = "Aguarde Preenchendo Produtos..."
            _oMsg.Refresh()
            _oMsg.lblMSG.Refresh()

            ' Message 11 is WM_SETREDRAW. A wParam of 0 stops the grid repainting while rows are
            ' added one at a time. The Finally sends it again with a nonzero value so painting
            ' resumes even when the loop fails.
            Auxiliares.clsWin32.SendMessage(ProdutoDataGridView.Handle, 11, 0, 0)

            ' The counted quantity is compared with QTD_ESTOQUE when _bDiferenca is set, and with
            ' QTA_ESTOQUE otherwise. That column fills cell 7 and drives the stock total.
            If _bDiferenca Then
                sCampo_Estoque = "QTD_ESTOQUE"
            Else
                sCampo_Estoque = "QTA_ESTOQUE"
            End If

            For i = 0 To _dtInvPrd.Rows.Count - 1
                With _dtInvPrd.Rows(i)

                    ' Despite its name, dQtaInv ends up holding the product code as a number. For
                    ' example, "1234" gives 1234, while "12A" or a code beyond the Integer range
                    ' fails TryParse and gives 0.
                    dQtaInv = 0
                    If Integer.TryParse(.Item("COD_PRODUTO"), dQtaInv) Then
                        dQtaInv = Convert.ToInt64(.Item("COD_PRODUTO"))
                    Else
                        dQtaInv = 0
                    End If

                    _oMsg.lblMSG.Text = "Produto " & (i + 1) & " de " & _dtInvPrd.Rows.Count
                    _oMsg.Refresh()
                    _oMsg.lblMSG.Refresh()

                    If _bDiferenca Then

                        ' Example: QTD_INFORMADO 12, QTD_ESTOQUE 10 and QTA_ESTOQUE 15 give a
                        ' difference of 2 and an informed value of 17. In other words, QTA_ESTOQUE
                        ' is shifted by the counted difference.
                        dVlrDiferenca = (.Item("QTD_INFORMADO") - .Item(sCampo_Estoque))
                        dVlrInformado = (Convert.ToDecimal(.Item("QTA_ESTOQUE")) + dVlrDiferenca)

                    Else

                        ' Without _bDiferenca, the difference and informed cells are shown as
                        ' zero.
                        dVlrDiferenca = 0
                        dVlrInformado = 0

                    End If

                    ' The values must follow the grid's column order. Cells 0, 6, 7, 9, 10, 12 and
                    ' 14 are read back by index below and in SalvaProdInventario: code, informed
                    ' quantity, stock, difference, sequence, minimum stock and sale price.
                    ' Inserting or moving a value here shifts all of them.
                    ProdutoDataGridView.Rows.Add(New Object() {.Item("COD_PRODUTO").ToString,
                                                 .Item("DSC_PRODUTO").ToString,
                                                 .Item("DSC_FANTASIA").ToString,
                                                 .Item("DSC_ATRIBUTO_1").ToString,
                                                 .Item("DSC_ATRIBUTO_2").ToString,
                                                 .Item("DSC_ENDERECO_PRODUTO").ToString,
                                                 objAUX.FormatDec(.Item("QTD_INFORMADO").ToString, iCasasQtd, True),
                                                 objAUX.FormatDec(.Item(sCampo_Estoque).ToString, iCasasQtd, True),
                                                 .Item("STATUS_INVENTARIO_PRODUTO").ToString,
                                                 objAUX.FormatDec(dVlrDiferenca, iCasasQtd, True),
                                                 .Item("NRO_SEQ").ToString,
                                                 objAUX.FormatDec(.Item("QTA_ESTOQUE"), iCasasQtd, True),
                                                 .Item("QTA_ESTOQUE_MINIMO"),
                                                 .Item("QTA_DEMANDA_INFORMADA"),
                                                 .Item("VALOR_VENDA"),
                                                 .Item("VALOR_COMPRA"),
                                                 .Item("VALOR_PMU"),
                                                 .Item("QTA_EMBALAGEM"),
                                                 .Item("DSC_CLASSIFICACAO").ToString,
                                                 .Item("COD_UNIDADE").ToString,
                                                 .Item("IDE_CFOP").ToString,
                                                 .Item("VLR_IPI"),
                                                 .Item("COD_TRIBUTACAO").ToString,
                                                 .Item("COD_SITUACAO").ToString,
                                                 .Item("PER_TRIBUTACAO"),
                                                 .Item("PER_SITUACAO"),
                                                 .Item("COD_MVA").ToString,
                                                 .Item("COD_ORIGEM").ToString,
                                                 .Item("COD_COFINS").ToString,
                                                 .Item("FLG_COFINS").ToString,
                                                 .Item("COD_PIS").ToString,
                                                 .Item("FLG_PIS").ToString,
                                                 .Item("FLAG_CONTROLE").ToString,
                                                 dQtaInv,
                                                 objAUX.FormatDec(dVlrInformado, iCasasQtd, True),
                                                 Convert.ToDecimal(.Item("QTA_ESTOQUE")),
                                                 Not bMultipla
                                                 })

                    ' Rows(i) is the row just added only because the grid started empty, which
                    ' keeps grid and _dtInvPrd indexes aligned.
                    With ProdutoDataGridView.Rows(i)

                        'VALOR ESTOQUE
                        If Convert.ToDecimal(.Cells(7).Value) > 0 Then
                            ' Only positive quantities count, each priced by cell 14
                            ' (VALOR_VENDA). For example, a stock of 3 at 2.50 adds 7.50, while a
                            ' stock of -2 adds nothing. The formatted cell text is converted back
                            ' to Decimal here.
                            dVlrEstoque = dVlrEstoque + (Convert.ToDecimal(.Cells(7).Value) * Convert.ToDecimal(.Cells(14).Value))
                        End If

                        'VALOR DIFERENCA
                        If Convert.ToDecimal(.Cells(9).Value) > 0 Then
                            ' Negative differences are left out, so this total sums only the
                            ' positive differences.
                            dVlrTotalDiferenca = dVlrTotalDiferenca + (Convert.ToDecimal(.Cells(9).Value) * Convert.ToDecimal(.Cells(14).Value))
                        End If

                        'VALOR INFORMADO
                        If Convert.ToDecimal(.Cells(6).Value) > 0 Then
                            dVlrEstoque_Informado = dVlrEstoque_Informado + (Convert.ToDecimal(.Cells(6).Value) * Convert.ToDecimal(.Cells(14).Value))
                        End If

                    End With
                End With
            Next

            ' _dtBkp is reset to an empty table once the grid has been loaded.
            _dtBkp = New DataTable

            ' Money totals use iCasasVlr decimals, while the quantity cells use iCasasQtd.
            VlrEstoqueLabel.Text = objAUX.FormatDec(dVlrEstoque, iCasasVlr, True)
            VlrInformadoLabel.Text = objAUX.FormatDec(dVlrEstoque_Informado, iCasasVlr, True)
            VlrDiferencaLabel.Text = objAUX.FormatDec(dVlrTotalDiferenca, iCasasVlr, True)

        Catch ex As Exception
            ' After an error, the rows added so far stay in the grid and the three total labels
            ' keep their previous text.
            MessageBox.Show(Me, ex.Message, "Erro PreencherGrid", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Painting is resumed here, in the Finally, so a failure cannot leave the grid frozen.
            Auxiliares.clsWin32.SendMessage(ProdutoDataGridView.Handle, 11, -1, 0)
            ProdutoDataGridView.Refresh()
            Auxiliares.Auxiliar.FechaShowAndNull(_oMsg)
        End Try

    End Sub

    ''' <summary>
    ''' Reloads the inventory numbers of store _sCodLoja into the selector. The items are cleared
    ''' first so repeated calls don't duplicate entries, and _dtInv is replaced on every call. If
    ''' the read returns False, the list stays empty.
    ''' </summary>
    Private Sub PreencheCombo()
        Try

            If CatalogoTextBox.Items.Count > 0 Then
                CatalogoTextBox.Items.Clear()
            End If

            _dtInv = New DataTable

            ' _oCommando is shared by the whole form, so its parameters are cleared before
            ' @CODLOJA is bound for this query.
            _oCommando.CommandText = SQLCommandClass.SelectInventario(False, _bFechaInv, "", "ASC")
            With _oCommando.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", _sCodLoja)
            End With

            If THGenericReadSql(_dtInv, _oCommando, "INV", Nothing, True) Then

                For i = 0 To _dtInv.Rows.Count - 1
                    ' Each inventory row adds its NRO_INVENTARIO to the list, in the order the
                    ' query returns them.
                    CatalogoTextBox.Items.Add(_dtInv.Rows(i)("NRO_INVENTARIO"))
                Next

            End If

            ' The text is blanked so no inventory is preselected after a reload.
            CatalogoTextBox.Text = String.Empty

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreencheCombo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Copies one product's lot rows into the ten numbered slots of _TelaVenc. _TelaVenc only
    ''' exists while TelaLote runs. Tables are matched by name with hyphens removed, while sCodProd
    ''' is compared exactly as passed. Only the first ten rows are shown; the Select Case has no
    ''' branch beyond row index 9, so further rows are skipped.
    ''' </summary>
    Private Sub PreencheLote(ByVal sCodProd As String)
        Try

            For iQtdTab As Int32 = 0 To (_dsLote.Tables.Count - 1)
                If sCodProd = _dsLote.Tables(iQtdTab).TableName.ToString.Replace("-", "") Then
                    For iQtdRow As Int32 = 0 To (_dsLote.Tables(iQtdTab).Rows.Count - 1)
                        With _TelaVenc
                            Select Case iQtdRow
                                Case 0
                                    .Fab1MaskedTextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("FABRICACAO")
                                    .Venc1MaskedTextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("VENCIMENTO")
                                    .Qtd1TextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("QTD").ToString
                                    .Lote1TextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("LOTE").ToString
                                Case 1
                                    .Fab2MaskedTextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("FABRICACAO")
                                    .Venc2MaskedTextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("VENCIMENTO")
                                    .Qtd2TextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("QTD").ToString
                                    .Lote2TextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("LOTE").ToString
                                Case 2
                                    .Fab3MaskedTextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("FABRICACAO")
                                    .Venc3MaskedTextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("VENCIMENTO")
                                    .Qtd3TextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("QTD").ToString
                                    .Lote3TextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("LOTE").ToString
                                Case 3
                                    .Fab4MaskedTextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("FABRICACAO")
                                    .Venc4MaskedTextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("VENCIMENTO")
                                    .Qtd4TextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("QTD").ToString
                                    .Lote4TextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("LOTE").ToString
                                Case 4
                                    .Fab5MaskedTextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("FABRICACAO")
                                    .Venc5MaskedTextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("VENCIMENTO")
                                    .Qtd5TextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("QTD").ToString
                                    .Lote5TextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("LOTE").ToString
                                Case 5
                                    .Fab6MaskedTextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("FABRICACAO")
                                    .Venc6MaskedTextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("VENCIMENTO")
                                    .Qtd6TextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("QTD").ToString
                                    .Lote6TextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("LOTE").ToString
                                Case 6
                                    .Fab7MaskedTextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("FABRICACAO")
                                    .Venc7MaskedTextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("VENCIMENTO")
                                    .Qtd7TextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("QTD").ToString
                                    .Lote7TextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("LOTE").ToString
                                Case 7
                                    .Fab8MaskedTextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("FABRICACAO")
                                    .Venc8MaskedTextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("VENCIMENTO")
                                    .Qtd8TextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("QTD").ToString
                                    .Lote8TextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("LOTE").ToString
                                Case 8
                                    .Fab9MaskedTextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("FABRICACAO")
                                    .Venc9MaskedTextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("VENCIMENTO")
                                    .Qtd9TextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("QTD").ToString
                                    .Lote9TextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("LOTE").ToString
                                Case 9
                                    .Fab10MaskedTextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("FABRICACAO")
                                    .Venc10MaskedTextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("VENCIMENTO")
                                    .Qtd10TextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("QTD").ToString
                                    .Lote10TextBox.Text = _dsLote.Tables(iQtdTab).Rows(iQtdRow)("LOTE").ToString
                            End Select
                        End With
                    Next
                    ' Stops after the first matching table, so a second table for the same code is
                    ' never shown.
                    Exit For
                End If
            Next iQtdTab

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreencheLote", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Closing the form runs its closing events, and any error they raise is shown here instead of
    ''' propagating.
    ''' </summary>
    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one SQL script from every lot table and from each grid row with a positive count,
    ''' sends it in batches, and records the user and time on the inventory header. Errors are
    ''' rethrown to the caller. _bGravouItens reports success.
    ''' </summary>
    Private Sub SalvaProdInventario()

        Dim sDatOcorrencia As String = New String(String.Empty)
        Dim sBuffer As String = New String(String.Empty)
        Dim stLote As strLote
        Dim bGrava As Boolean = False
        Dim sBufAux As New StringBuilder

        Try

            Auxiliares.Auxiliar.FechaShowAndNull(_oMsg)
            MsgLabel.Visible = True

            '############################################################

            sBuffer = "50"
            ' The batch size comes from key ENVIO in section INVENTARIO of online.ini in the
            ' current directory. sBuffer holds "50" before the call.
            objINI.VarIni("INVENTARIO", "ENVIO", sBuffer, CurDir() & "\online.ini", "RW")

            ' A non-numeric setting falls back to 50 rows per batch.
            Dim iSecs As Int32 = If(objAUX.TestNumeroInt(sBuffer), CInt(sBuffer), 50)

            _bGravouItens = False

            ' The page chosen in PaginaComboBox is passed into every UpDateInventario statement.
            _iPage = PaginaComboBox.Text.Trim

            ' A single date and time stamp is bound to every statement of this save.
            sDatOcorrencia = _oData.DToS(Util.PegaData()) & " " & _oData.DToHS(DateTime.Now)

            _oCommando.CommandText = String.Empty

            'Inclui lote do produto
            If _dsLote.Tables.Count > 0 Then
                ' Every row of every lot table becomes an insert statement. These go into the
                ' buffer ahead of the grid rows, so they travel with the first batch that is
                ' executed. The table name without hyphens is the product code, and both dates are
                ' converted with CToS.
                IniciaLote(stLote)
                For iQtd As Int32 = 0 To (_dsLote.Tables.Count - 1)
                    For iReqRow As Int32 = 0 To (_dsLote.Tables(iQtd).Rows.Count - 1)
                        stLote.sCodProd = _dsLote.Tables(iQtd).TableName.ToString.Replace("-", "")                                                 'COD_PRODUTO
                        stLote.sDtaFab = _oData.CToS(_dsLote.Tables(iQtd).Rows(iReqRow).Item("FABRICACAO").ToString)                               'FABRICACAO
                        stLote.sDtaVen = _oData.CToS(_dsLote.Tables(iQtd).Rows(iReqRow).Item("VENCIMENTO").ToString)                              'VENCIMENTO
                        stLote.dQtaLote = CDec(_dsLote.Tables(iQtd).Rows(iReqRow).Item("QTD"))                                                     'QTD
                        stLote.sNroLote = _dsLote.Tables(iQtd).Rows(iReqRow).Item("LOTE").ToString                                                 'LOTE
                        sBufAux.AppendLine(SQLCommandClass.AtualizaLote(stLote.sCodProd, stLote.sDtaFab, stLote.sDtaVen, stLote.dQtaLote, stLote.sNroLote, "I"))
                    Next
                Next
            End If

            ' Every grid row counts toward the batch boundary, but only rows whose informed
            ' quantity in cell 6 is above zero add an update statement.
            For iRow As Int32 = 0 To (ProdutoDataGridView.Rows.Count - 1)
                'Pre requisito é ter coluna com nro de seq !!!!!!!
                With _strDados

                    'QTD INFORMADO MAIOR QUE 0
                    If ProdutoDataGridView.Rows(iRow).Cells(6).Value > 0 Then


                        .sCodProd = String.Empty
                        .sCodProd = ProdutoDataGridView.Rows(iRow).Cells(0).Value.trim


                        ' Progress is shown every 10 rows, starting at row 10.
                        If (iRow > 0) AndAlso (iRow Mod 10 = 0) Then
                            Mensagem("Verificando Produtos " & (iRow + 1) & " de " & ProdutoDataGridView.Rows.Count)
                        End If

                        With ProdutoDataGridView.Rows(iRow)
                            ' Cell 10 is NRO_SEQ, cell 12 is the minimum stock, cell 6 is the
                            ' informed quantity, and cell 7 is the stock column chosen in
                            ' PreencherGrid.
                            _strDados.iIdeSeq = CInt(.Cells(10).Value)
                            _strDados.dEstMin = CDec(.Cells(12).Value)
                            _strDados.dEsqInf = CDec(.Cells(6).Value)
                            _strDados.dEstInv = CDec(.Cells(7).Value)
                        End With

                        sBufAux.AppendLine(SQLCommandClass.UpDateInventario(.sCodProd, .dEstMin, .iIdeSeq, .dEsqInf, _iPage, .dEstInv))

                        bGrava = True
                    End If

                    ' The boundary is the row index, not the statement count. With iSecs 50, the
                    ' buffer is sent at rows 50, 100 and so on, so the first batch holds rows 0 to
                    ' 50 plus every lot statement. Rows after the last boundary go with the final
                    ' execution.
                    If iRow > 0 AndAlso iRow Mod iSecs = 0 AndAlso sBufAux.ToString <> String.Empty Then

                        Mensagem("Gravando Produtos " & (iRow + 1) & " de " & ProdutoDataGridView.Rows.Count)

                        _oCommando.CommandText = sBufAux.ToString

                        ' All statements in a batch share these four parameters, which are bound
                        ' again for each batch because the collection is shared.
                        With _oCommando.Parameters
                            .Clear()
                            .AddWithValue("@NROINVENTARIO", CatalogoTextBox.Text.Trim)
                            .AddWithValue("@CODLOJA", _sCodLoja)
                            .AddWithValue("@CODUSUARIO", sUser)
                            .AddWithValue("@DTAMOVIMENTACAO", sDatOcorrencia)
                        End With

                        If _oCommando.CommandText <> String.Empty Then
                            ' A failed batch throws, and the outer Catch passes the error to the
                            ' caller. Batches sent before it have already been executed.
                            If Not THGenericExecSqlNonQuery(_oCommando, True, False, False) Then
                                Throw New Exception("SalvaProdInventario - Ocorreu Um Erro ao Salvar Inventário")
                            End If
                        End If

                        ' The buffer and CommandText are emptied so the next batch starts with no
                        ' statements.
                        sBufAux.Clear()
                        _oCommando.CommandText = String.Empty

                    End If

                End With

            Next

            ' The final execution happens only when some row had a positive count. It sends
            ' whatever is left in the buffer plus UpdateUsuarioInvCab, with True as the last
            ' argument, unlike the batches.
            If bGrava Then
                Mensagem("Atualizando Banco de Dados...")

                With _oCommando.Parameters
                    .Clear()
                    .AddWithValue("@NROINVENTARIO", CatalogoTextBox.Text.Trim)
                    .AddWithValue("@CODLOJA", _sCodLoja)
                    .AddWithValue("@CODUSUARIO", sUser)
                    .AddWithValue("@DTAMOVIMENTACAO", sDatOcorrencia)
                End With

                sBufAux.AppendLine(SQLCommandClass.UpdateUsuarioInvCab())

                _oCommando.CommandText = sBufAux.ToString.Trim

                If _oCommando.CommandText <> String.Empty Then

                    If THGenericExecSqlNonQuery(_oCommando, True, False, True) Then

                        ' On success, the screen is reset, both selectors are cleared, and the
                        ' inventory list is reloaded before _bGravouItens is set.
                        CatalogoTextBox.Text = String.Empty
                        IniciaTela()

                        CatalogoTextBox.Items.Clear()
                        PaginaComboBox.Items.Clear()

                        PreencheCombo()

                        _bGravouItens = True

                        ' When _bFechaInv is off, the user is told that only a user with special
                        ' access will record the entries.
                        If Not _bFechaInv Then
                            MessageBox.Show(Me, "As Digitações Realizadas Serão Gravadas Somente pelo Usuário com Acesso Especial !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If

                    Else
                        MessageBox.Show(Me, "Não foi Possível Atualizar Inventário !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        ' The Finally still runs after Exit Sub, and _bGravouItens stays False.
                        Exit Sub
                    End If


                End If

            Else

                ' With no counted rows, success is flagged only when nothing is buffered. Lot
                ' statements that never reached a batch boundary stay unsent, and the flag stays
                ' False.
                If sBufAux.ToString.Trim = String.Empty Then
                    _bGravouItens = True
                End If

            End If

        Catch ex As Exception
            ' The message is prefixed with the method name and rethrown. The Finally still closes
            ' the alert and hides MsgLabel.
            Throw New Exception("SalvaProdInventario " & vbNewLine & ex.Message)
        Finally
            Auxiliares.Auxiliar.FechaShowAndNull(_oMsg)
            MsgLabel.Visible = False
        End Try

    End Sub

    ''' <summary>
    ''' Enables or disables the same six controls together, so they always share one state.
    ''' </summary>
    Private Sub StatusBotoes(ByVal bStatus As Boolean)

        Try


            F9SairButton.Enabled = bStatus
            F12ConfirmaButton.Enabled = bStatus
            QtdTextBox.Enabled = bStatus
            EstDemCheckBox.Enabled = bStatus
            VencCheckBox.Enabled = bStatus
            ExcluirButton.Enabled = bStatus

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro StatusBotoes", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the lot and expiry dialog for the product in CodProdutoTextBox and stores its result
    ''' in _dsLote under the product code. Only the first row of _dtInvPrd decides whether lots are
    ''' fetched. An empty _dtInvPrd raises an error, which the Catch shows.
    ''' </summary>
    Private Sub TelaLote()
        Dim i As Int32 = -1
        Dim bRenova As Boolean = False
        Dim dt As New DataTable

        Try
            'PRODUTOS COM CONTROLE DE LOTE

            _TelaVenc = New FormPrVcto
            With _TelaVenc
                ' A non-numeric quantity throws and is reported by the Catch. A quantity of zero
                ' or less closes without opening the dialog. The dialog keeps a whole number, so
                ' the typed quantity itself is tested.
                .dQtd = CInt(QtdTextBox.Text)

                ' Leaves before the dialog is shown, and the Finally still disposes it.
                If CDec(QtdTextBox.Text) <= 0 Then
                    Exit Sub
                End If

                'TELA DE LOTE
                If _dtInvPrd.Rows(0).Item("FLG_FECHAMENTO_PRODUTO").ToString.Trim = "N" Then



                    'VERIFICA SE A COLLECTION ESTA PREENCHIDA
                    If _dsLote.Tables.Count > 0 Then
                        'VERIFICA SE O PRODUTO JA ESTA ADICIONADO NA COLLECTION DE ITENS
                        For iQtdTab As Int32 = 0 To (_dsLote.Tables.Count - 1)
                            'PRODUTO E AGRUPAMENTO, JA ESTA RELACIONADO E PASSADO PARA A COLLECTION ?
                            If _dsLote.Tables(iQtdTab).TableName.ToString = CodProdutoTextBox.Text.Trim Then
                                'PRODUTO ENCONTRADO VERDADEIRO
                                bRenova = True
                                'PRODUTO JA ESTA NA COLLECTION SAI DA BUSCA
                                Exit For
                            End If
                        Next iQtdTab
                    End If

                    '############################################################
                    'BUSCA LOTE SE O ITEM NÃO ESTA CADASTRADO NA COLLECTION
                    If _bFechaInv AndAlso Not bRenova Then
                        'BUSCA SEQUENCIA A SER USADA EM DADOS DA MOVIMENTAÇÃO
                        _oCommando.CommandText = SQLCommandClass.SelectLotePrd(CodProdutoTextBox.Text.Trim, False)

                        ' SelectLotePrd receives the product code in its text, while the inventory
                        ' and store are bound as parameters.
                        With _oCommando.Parameters
                            .Clear()
                            .AddWithValue("@NROINVENTARIO", CatalogoTextBox.Text.Trim)
                            .AddWithValue("@CODLOJA", _sCodLoja)
                        End With

                        ' The table is added only when the read succeeds. It is named after the
                        ' product code so the exact-name search above finds it next time and skips
                        ' the query.
                        If THGenericReadSql(dt, _oCommando, "TB_LOTE", Nothing, True) Then
                            'NOME DA TABELA É O CODIGO DO PRODUTO
                            dt.TableName = CodProdutoTextBox.Text.Trim
                            'ADICIONA LOTE DO PRODUTO À COLLECTION
                            _dsLote.Tables.Add(dt)
                        End If
                    End If

                End If

                ' The dialog receives the product code and the whole _dsLote set.
                .sCodProd = CodProdutoTextBox.Text.Trim
                .dsLote = _dsLote
                'FIM BUSCA LOTO

                'VERIFICA SE A COLLECTION ESTA PREENCHIDA
                If _dsLote.Tables.Count > 0 Then
                    'PREENCHE A GRID DO PRODUTO
                    PreencheLote(CodProdutoTextBox.Text.Trim)
                End If

                ' The dialog is modal, so the code below runs only after it closes, however it was
                ' closed.
                .ShowDialog()

                ' Any table with the same name is removed first, because DataSet.Tables.Add
                ' rejects a duplicate name or a table already in the set. Each product therefore
                ' keeps one table, holding the dialog's latest result.
                i = _dsLote.Tables.IndexOf(.dtLote.TableName)
                If i >= 0 Then
                    'REMOVE A TABELA DO PRODUTO
                    _dsLote.Tables.RemoveAt(i)
                End If

                'ADICIONA LOTE DO PRODUTO À COLLECTION
                _dsLote.Tables.Add(.dtLote)

            End With

        Catch ex As Exception
            ' If an error occurs before the removal, the lot tables are left as they were.
            MessageBox.Show(Me, ex.Message, "Erro TelaLote", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The dialog is always disposed. The _TelaVenc field still refers to it afterwards, so
            ' PreencheLote can only be used while TelaLote is running.
            If _TelaVenc IsNot Nothing Then
                _TelaVenc.Dispose()
            End If
        End Try
    End Sub

#End Region

End Class
