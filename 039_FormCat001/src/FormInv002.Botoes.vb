' Event handlers for an inventory-counting form: loading a catalogue page, abandoning the count,
' confirming or closing the inventory, deleting it and sorting the grid, plus a fixed-width report
' builder and a field-visibility toggle. F12Button loads the page rows into _dtInvPrd, draws and
' fills the grid and starts the timer. F9SairButton and F12ConfirmaButton then push the typed
' counts back through AtualizaGrid and FinalizaInv. They continue only when _bGravouItens reports
' the items were saved. Closing appends FechaInventario to the shared _oCommando text and runs it
' with fresh parameters. Each action disables its buttons on entry and re-enables them on failure
' or cancel.
Imports System.Windows.Forms
Imports Almevik.ProPublicas
Imports Auxiliares.Publicas
Imports Auxiliares.Auxiliar

Partial Public Class FormInv002
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clearing and disabling the page combo on a catalogue click means a page chosen for a
    ''' previous catalogue is not reused with a different one.
    ''' </summary>
    Private Sub CatalogoTextBox_Click(sender As Object, e As EventArgs) Handles CatalogoTextBox.Click
        Try
            PaginaComboBox.Enabled = False
            PaginaComboBox.Text = String.Empty
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CatalogoTextBox_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ExcluirButton_Click(sender As Object, e As EventArgs) Handles ExcluirButton.Click
        ' sTitulo labels both confirmation messages; catalogue "123" with page "2" gives "123
        ' Página 2", and it stays empty when both boxes are blank.
        Dim sTitulo As New String("")

        Try
            If CatalogoTextBox.Text.Trim <> String.Empty Then sTitulo &= CatalogoTextBox.Text.Trim
            If PaginaComboBox.Text.Trim <> String.Empty Then sTitulo &= " Página " & PaginaComboBox.Text.Trim
            ' The Enabled check ignores clicks while a delete is already running, since the button
            ' is disabled below until the call returns.
            If ExcluirButton.Enabled Then
                If MessageBox.Show(Me, "Confirma EXCLUSÃO do Inventário " & sTitulo & " ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    If MessageBox.Show(Me, "Esta Operação irá Eliminar a Digitação do Inventário " & sTitulo & " !" & vbCrLf &
                                       "Confirma ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then


                        ExcluirButton.Enabled = False

                        ' The delete and the occurrence insert are concatenated into one
                        ' CommandText, so both are sent in a single execution with the same
                        ' trimmed catalogue, page and store values.
                        _oCommando.CommandText = SQLCommandClass.DeleteInventario(CatalogoTextBox.Text.Trim, PaginaComboBox.Text.Trim, _sCodLoja)
                        _oCommando.CommandText &= SQLCommandClass.InsertOcorrencia(CatalogoTextBox.Text.Trim, PaginaComboBox.Text.Trim, _sCodLoja, sUser)
                        If THGenericExecSqlNonQuery(_oCommando, False, False, True) = False Then
                            MessageBox.Show(Me, "Erro ao Excluir Inventário " & sTitulo & " !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Else
                            ' Only after a successful delete are the combos refilled, the timer
                            ' stopped, the screen reset and PegaBackup called with False.
                            PreencheCombo()
                            PararTimer()
                            IniciaTela()
                            PegaBackup(False)
                        End If
                        ' The button is re-enabled after both success and failure; the catch does
                        ' the same when an exception interrupts the delete.
                        ExcluirButton.Enabled = True
                    End If
                End If
            End If
        Catch ex As Exception
            ExcluirButton.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro ExcluirButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The plain exit button only delegates to Sair; no confirmation or saving happens here.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            Sair()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F9SairButton_Click(sender As Object, e As EventArgs) Handles F9SairButton.Click
        ' bSaiu records whether the abandonment finished; the Finally re-enables the three buttons
        ' only when it did not, covering an empty grid, a "No" answer, a failed save or an
        ' exception.
        Dim bSaiu As Boolean = False
        Try
            If F9SairButton.Enabled Then
                F9SairButton.Enabled = False
                F12ConfirmaButton.Enabled = False
                ExcluirButton.Enabled = False
                ' With no rows in the grid there is nothing to abandon, so the handler falls
                ' through and the buttons are simply re-enabled.
                If ProdutoDataGridView.RowCount > 0 Then
                    If MessageBox.Show(Me, "Confirma Abandono de Digitação ?", "Atenção",
                                            MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then

                        ' The grid is pushed to its data before FinalizaInv(False) runs, and any
                        ' open alert is closed first so FinalizaInv can show its own.
                        AtualizaGrid(False)
                        FechaShowAndNull(_oMsg)
                        FinalizaInv(False)
                        ' When FinalizaInv did not save the items, the screen is left as it is and
                        ' the Finally re-enables the buttons so the user can try again.
                        If _bGravouItens = False Then Exit Try
                        PararTimer()
                        IniciaTela()
                        PegaBackup(False)
                        bSaiu = True
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9SairButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If bSaiu = False Then
                F9SairButton.Enabled = True
                F12ConfirmaButton.Enabled = True
                ExcluirButton.Enabled = True
            End If
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim aFiltro As DataRow()
        Dim dtInventario As New DataTable
        Dim bGerando As Boolean = False
        Try
            ' Ignores clicks while a load is in progress; the button is disabled just below and
            ' re-enabled only by the catch or by later screen resets.
            If F12Button.Enabled = False Then Exit Try
            LimpaTela()

            ' Selection controls are locked during the load; the catch unlocks them if anything
            ' throws.
            _bSalva = False
            F12Button.Enabled = False
            F9Button.Enabled = False
            CatalogoTextBox.Enabled = False
            PaginaComboBox.Enabled = False
            ' CInt throws on an empty or non-numeric page, which lands in the catch, where the
            ' catalogue and page boxes are enabled again.
            _iPage = CInt(PaginaComboBox.Text.Trim)
            _sNroInv = CatalogoTextBox.Text

            ' The page rows are fetched with an empty status argument, unlike the "A" passed after
            ' reprocessing below.
            dtInventario = InventarioProduto(String.Empty)


            ' bGerando means "a page is ready to type into"; it starts true whenever any row came
            ' back.
            bGerando = dtInventario.Rows.Count > 0

            If bGerando Then
                ' A first row with status "F" marks a page already typed. The user may regenerate
                ' it. If they decline or generation fails, bGerando stays false and the "no
                ' inventory" message below is shown.
                If dtInventario.Rows(0)("STATUS_INVENTARIO_PRODUTO").ToString.Trim = "F" Then
                    bGerando = False
                    IniciaTela()

                    _dtInvPrd = dtInventario
                    If MessageBox.Show(Me, "Página já Digitada !" & vbCrLf &
                                       "Deseja Reprocessar ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                        If GeraNovoInventario(_dtInvPrd) Then
                            CatalogoTextBox.Text = _sNroInv
                            PaginaComboBox.Text = "1"
                            ' After regeneration the page is forced to 1 and only rows with status
                            ' "A" are reloaded into _dtInvPrd.
                            _iPage = CInt(PaginaComboBox.Text.Trim)
                            _dtInvPrd = InventarioProduto("A")
                            If MessageBox.Show(Me, "Geração do Catálogo " & _sNroInv & ", Realizada com Sucesso !" & vbCrLf & "Imprimir ?", "" & vbCrLf & "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                                Imprimir()
                            End If
                            bGerando = True
                        End If
                    End If
                Else
                    _dtInvPrd = dtInventario
                End If
            End If
            If bGerando Then
                _bDiferenca = False
                ' When any row is finished ("F"), only the open ("A") rows are kept. If none are
                ' open, CopyToDataTable throws and the catch unlocks the selection controls.
                aFiltro = _dtInvPrd.Select(" STATUS_INVENTARIO_PRODUTO='F'")
                If aFiltro.Length > 0 Then
                    aFiltro = Nothing
                    aFiltro = _dtInvPrd.Select(" STATUS_INVENTARIO_PRODUTO='A'")
                    _dtInvPrd = New DataTable
                    _dtInvPrd = aFiltro.CopyToDataTable()
                End If

                ' The difference labels are shown only in closing mode and when the first row's
                ' closing flag is "N".
                If _bFechaInv Then
                    If _dtInvPrd.Rows(0)("FLG_FECHAMENTO_PRODUTO").ToString.Trim = "N" Then
                        _bDiferenca = True
                    End If
                End If

                ' The delete button is made visible only when the permission check passes; this
                ' handler never hides it.
                If Conexao.Permissao.Autoriza_Modulo_Funcao(0, sUser, sCodLoja, CType(Conexao.GenericCommand.GenericConnection, SqlClient.SqlConnection), True, "", False) Then
                    ExcluirButton.Visible = True
                End If
                VlrDiferencaLabel.Visible = _bDiferenca
                DifLabel.Visible = _bDiferenca
                ' COD_TIPO_DIGITACAO from the first row is parsed as a number, and a value of 2
                ' selects the alternate layout for both Desenhar and PreencherGrid.
                Desenhar(CDbl(_dtInvPrd.Rows(0)("COD_TIPO_DIGITACAO").ToString.Trim) = 2)
                PreencherGrid(CDbl(_dtInvPrd.Rows(0)("COD_TIPO_DIGITACAO").ToString.Trim) = 2)
                PegaBackup(True)
                StatusBotoes(True)
                ' The quantity box gets focus with its text selected, so the first keystroke
                ' replaces the previous value.
                QtdTextBox.Focus()
                QtdTextBox.Select()
                QtdTextBox.SelectAll()
                IniciarTimer()
                _bSel = False
            Else
                MessageBox.Show(Me, "Não Existe Inventário para Essa Seleção", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                IniciaTela()
            End If
        Catch ex As Exception
            F12Button.Enabled = True
            F9Button.Enabled = True
            CatalogoTextBox.Enabled = True
            PaginaComboBox.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12ConfirmaButton_Click(sender As Object, e As EventArgs) Handles F12ConfirmaButton.Click
        Dim bGravou As Boolean = False
        Try
            ' Same re-entry guard as the load button; confirm and exit stay disabled until the
            ' Finally decides whether to restore them.
            If F12ConfirmaButton.Enabled = False Then Exit Try
            F12ConfirmaButton.Enabled = False
            F9SairButton.Enabled = False
            ' Timer1 is kept enabled while the handler runs and is always switched off again in
            ' the Finally.
            Timer1.Enabled = True
            PararTimer()
            AtualizaGrid(False)
            AtualizaTotais()
            ' Outside closing mode, confirming only saves the typed items and leaves through Sair.
            ' bGravou stops the Finally from re-enabling buttons on a form that is exiting.
            If _bFechaInv = False Then
                FechaShowAndNull(_oMsg)
                FinalizaInv(False)
                If _bGravouItens = False Then Exit Try
                PegaBackup(False)
                bGravou = True
                Sair()
                Exit Try
            End If

            ExcluirButton.Enabled = False

            ' A visible cell 36 in the first row marks a multiple inventory. Reading Rows(0)
            ' throws when the grid is empty, and that lands in the catch.
            If ProdutoDataGridView.Rows(0).Cells(36).Visible Then
                MessageBox.Show(Me, "Inventário MULTIPLO Somente Produtos MARCADOS serão Atualizados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            ' Both confirmations default to "No". Declining this first one leaves the timer
            ' stopped, while declining the second restarts it.
            If MessageBox.Show(Me, "Confirma Acerto de Estoque ?", "Atenção",
                               MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                If MessageBox.Show(Me, "Os Produtos não Digitados terão seus Estoques Zerados !" & vbCrLf &
                                   "Confirma Mesmo Assim ?", "Atenção",
                                   MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    ' The movement timestamp joins the date from Conexao.Util.PegaData with the
                    ' local clock's time.
                    _sDataMov = _oData.DToS(Conexao.Util.PegaData()) & " " & _oData.DToHS(DateTime.Now)
                    _iPage = CInt(Trim(PaginaComboBox.Text))
                    FechaShowAndNull(_oMsg)
                    FinalizaInv(True)
                    If _bGravouItens = False Then Exit Try
                    ' FechaInventario is appended with &= to whatever CommandText already holds,
                    ' so it runs in the same execution as any text left there. The parameters are
                    ' then cleared and rebuilt, with the catalogue number used as both inventory
                    ' and movement number.
                    _oCommando.CommandText &= SQLCommandClass.FechaInventario() & vbCrLf
                    With _oCommando.Parameters
                        .Clear()
                        .AddWithValue("@NROINVENTARIO", CatalogoTextBox.Text.Trim)
                        .AddWithValue("@NROMOVIMENTACAO", CatalogoTextBox.Text.Trim)
                        .AddWithValue("@CODLOJA", _sCodLoja)
                        .AddWithValue("@CODUSUARIO", sUser)
                        .AddWithValue("@DTAMOVIMENTACAO", _sDataMov)
                    End With
                    FechaShowAndNull(_oMsg)
                    ' The alert stays on screen during the closing execution and is closed by the
                    ' Finally on every path.
                    _oMsg = New Auxiliares.FrmShowAlert
                    _oMsg.Show(Me)
                    _oMsg.lblMSG.Text = "Finalizando Atualização de Produtos..."
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()
                    ' On success the screen and both combos are reset and refilled. On failure the
                    ' timer is restarted and the Finally re-enables the buttons.
                    If THGenericExecSqlNonQuery(_oCommando, True, False, False) Then
                        MessageBox.Show(Me, "Inventário " & CatalogoTextBox.Text.Trim & " Atualizado com Sucesso", "Informação", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        CatalogoTextBox.Text = String.Empty
                        IniciaTela()
                        CatalogoTextBox.Items.Clear()
                        PaginaComboBox.Items.Clear()
                        PreencheCombo()
                        bGravou = True
                        PegaBackup(False)
                    Else
                        MessageBox.Show(Me, "Não foi Possível Atualizar Inventário", "Informação", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        IniciarTimer()
                        Exit Try
                    End If
                    ' The lot data set is reset only after a successful close; the failure branch
                    ' exits before reaching it.
                    _dsLote = New DataSet
                Else
                    IniciarTimer()
                End If
            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro  F12ConfirmaButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShowAndNull(_oMsg)
            If bGravou = False Then
                F12ConfirmaButton.Enabled = True
                F9SairButton.Enabled = True
                ExcluirButton.Enabled = True
            End If
            Timer1.Enabled = False
        End Try
    End Sub

    Private Sub ProdutoDataGridView_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ProdutoDataGridView.ColumnHeaderMouseClick
        Try
            ' Only the first column's header is handled here. _sOrder holds the direction the next
            ' click will apply: "A" sorts CODIGOINT ascending and switches to "D", and "D" sorts
            ' descending and switches back.
            If e.ColumnIndex = 0 Then
                If _sOrder = "A" Then
                    _sOrder = "D"
                    ProdutoDataGridView.Sort(ProdutoDataGridView.Columns("CODIGOINT"), System.ComponentModel.ListSortDirection.Ascending)
                Else
                    _sOrder = "A"
                    ProdutoDataGridView.Sort(ProdutoDataGridView.Columns("CODIGOINT"), System.ComponentModel.ListSortDirection.Descending)
                End If
                e = Nothing
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_ColumnHeaderMouseClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the fixed-width report body in sTela according to _sImprimir, then adds the header
    ''' through MontaCabecalho and a totals line to _sLinha. Any other mode value leaves sTela
    ''' empty, so nothing is added.
    ''' </summary>
    Private Sub AlimentaString()
        Dim iItens As Integer
        Dim dTotVlrVenda, dTotVlrCompra, dTotQtdEstoque As Decimal
        Dim dQtde, dDiferenca As Decimal

        Dim sTela As New String("")
        Dim sTela2 As New String("")
        Try
            For Each objDR As DataRow In _dtInvPrd.Rows
                Select Case _sImprimir
                    Case "E"
                        ' Mode "E" prints code (14), description (38), location (5), an
                        ' 8-character blank to write the count on, then stock (8), purchase value
                        ' (9) and sale value (9), separated by single spaces.
                        sTela &= objSTR.PadR(objDR("COD_PRODUTO").ToString, 14, " "c) &
                                 Space(1) &
                                 objSTR.PadR(objDR("DSC_PRODUTO").ToString, 38, " "c) &
                                 Space(1) &
                                 objSTR.PadR(objDR("DSC_ENDERECO_PRODUTO").ToString, 5, " "c) &
                                 Space(1) &
                                 objSTR.PadR("_", 8, "_"c) &
                                 Space(1) &
                                 objSTR.PadL(objAUX.FormatDec(objDR("QTA_ESTOQUE"), iCasasQtd, True), 8, " "c) &
                                 Space(1) &
                                 objSTR.PadL(objAUX.FormatDec(objDR("VALOR_COMPRA"), iCasasVlr, True), 9, " "c) &
                                 Space(1) &
                                 objSTR.PadL(objAUX.FormatDec(objDR("VALOR_VENDA"), iCasasVlr, True), 9, " "c) & vbCrLf

                    Case "F"
                        ' Mode "F" replaces the stock quantity with a second underline blank, so
                        ' the printed sheet does not show the system stock.
                        sTela &= objSTR.PadR(objDR("COD_PRODUTO").ToString, 14, " "c) &
                                 Space(1) &
                                 objSTR.PadR(objDR("DSC_PRODUTO").ToString, 38, " "c) &
                                 Space(1) &
                                 objSTR.PadR(objDR("DSC_ENDERECO_PRODUTO").ToString, 5, " "c) &
                                 Space(1) &
                                 objSTR.PadR("_", 8, "_"c) &
                                 Space(1) &
                                 objSTR.PadR("_", 8, "_"c) &
                                 Space(1) &
                                 objSTR.PadL(objAUX.FormatDec(objDR("VALOR_COMPRA"), iCasasVlr, True), 9, " "c) &
                                 Space(1) &
                                 objSTR.PadL(objAUX.FormatDec(objDR("VALOR_VENDA"), iCasasVlr, True), 9, " "c) & vbCrLf

                    Case "L"
                        ' Mode "L" prints the lot quantity and detail text produced by BuscaLote
                        ' for the product, followed by those detail lines.
                        Call BuscaLote(objDR("COD_PRODUTO").ToString, dQtde, sTela2)
                        ' The difference is lot quantity minus stock; for example, 12 counted
                        ' against 10 in stock prints 2.
                        dDiferenca = dQtde - objDR("QTA_ESTOQUE")

                        sTela &= objSTR.PadR(objDR("COD_PRODUTO").ToString, 14, " "c) &
                                 Space(1) &
                                 objSTR.PadR(objDR("DSC_PRODUTO").ToString, 40, " "c) &
                                 Space(1) &
                                 objSTR.PadL(objAUX.FormatDec(dQtde, iCasasQtd, True), 12, " "c) &
                                 Space(4) &
                                 objSTR.PadL(objAUX.FormatDec(objDR("QTA_ESTOQUE"), iCasasQtd, True), 12, " "c) &
                                 Space(1)
                        ' When the lot quantity is not positive, 13 spaces (the 12-wide column
                        ' plus its separator) keep the line aligned instead of a difference.
                        If dQtde > 0 Then
                            sTela &= objSTR.PadL(objAUX.FormatDec(dDiferenca, iCasasQtd, True), 12, " "c) &
                                 Space(1) & vbCrLf
                        Else
                            sTela &= Space(13) & vbCrLf
                        End If

                        sTela &= sTela2

                End Select

                ' Totals accumulate for every row in every mode, but only modes "E" and "F" write
                ' a totals line.
                dTotVlrVenda += objDR("VALOR_VENDA")
                dTotVlrCompra += objDR("VALOR_COMPRA")
                dTotQtdEstoque += objDR("QTA_ESTOQUE")
                iItens += 1
            Next


            ' With no rows, or an unhandled mode, neither the header nor the totals are written.
            If sTela.Length > 0 Then  '<-ESTOQUE 
                MontaCabecalho(sTela, iItens)
                Select Case _sImprimir
                    Case "E"
                        _sLinha &= objSTR.PadR("Itens: ", 15, " "c) &
                                   objSTR.PadR(iItens, 32, " "c) &
                                   objSTR.PadL(objAUX.FormatDec(dTotQtdEstoque, iCasasQtd, True), 30, " "c) &
                                   objSTR.PadL(objAUX.FormatDec(dTotVlrCompra, iCasasVlr, True), 10, " "c) &
                                   objSTR.PadL(objAUX.FormatDec(dTotVlrVenda, iCasasVlr, True), 10, " "c)
                    Case "F"
                        _sLinha &= objSTR.PadR("Itens: ", 15, " "c) &
                                   objSTR.PadR(iItens, 30, " "c) &
                                   objSTR.PadL("", 32, " "c) &
                                   objSTR.PadL(objAUX.FormatDec(dTotVlrCompra, iCasasVlr, True), 10, " "c) &
                                   objSTR.PadL(objAUX.FormatDec(dTotVlrVenda, iCasasVlr, True), 10, " "c)
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AlimentaString", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Shows or hides the demand, minimum, stock and total fields together, so they always share
    ''' one visibility state.
    ''' </summary>
    Private Sub AtivaCampos(bVer As Boolean)
        Try
            DemLabel.Visible = bVer
            DemTextBox.Visible = bVer
            EstDemCheckBox.Visible = bVer
            EstLabel.Visible = bVer
            EstoqueLabel.Visible = bVer
            MinLabel.Visible = bVer
            MinTextBox.Visible = bVer
            TotInfLabel.Visible = bVer
            TotCatLabel.Visible = bVer
            VlrInformadoLabel.Visible = bVer
            VlrEstoqueLabel.Visible = bVer
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AtivaCampos", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
