' Drives the buttons of an inventory-count form: loading a catalog page into the grid, abandoning
' or confirming the count, deleting an inventory, sorting by product code, and building
' fixed-width print text. F12Button fills _dtInvPrd, _iPage and _sNroInv, and the abandon, confirm
' and delete handlers later act on those same fields and on the shared _oCommando. The
' data-changing handlers disable their buttons before working, and their Catch or Finally restores
' them unless the operation completed. Handlers that finish a page call PararTimer, IniciaTela and
' PegaBackup(False), while a successful load ends with PegaBackup(True) and IniciarTimer.
Imports Almevik.ProPublicas
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Conexao
Imports Conexao.Util

Partial Public Class FormInv001
    Inherits System.Windows.Forms.Form

#Region "Variaveis"


    'Variaveis Privadas 
#End Region

#Region "Controles"
#End Region

#Region "Evento Click"

    ''' <summary>
    ''' Clicking the catalog box empties and disables the page combo, dropping any page chosen for
    ''' the previous catalog.
    ''' </summary>
    Private Sub CatalogoTextBox_Click(sender As Object, e As EventArgs) Handles CatalogoTextBox.Click
        Try
            PaginaComboBox.Enabled = False
            PaginaComboBox.Text = String.Empty
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CatalogoTextBox_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the typed inventory of the selected catalog and page after two confirmations. sNome
    ''' only feeds the prompts, e.g. catalog 120 and page 3 give "120 Página 3". On success the
    ''' combos are reloaded, the timer stopped, the screen reset and the backup taken with False.
    ''' </summary>
    Private Sub ExcluirButton_Click(sender As Object, e As EventArgs) Handles ExcluirButton.Click
        Dim sNome As String = New String(String.Empty)
        Try

            If CatalogoTextBox.Text.Trim() <> String.Empty Then
                sNome = sNome & CatalogoTextBox.Text.Trim()
            End If

            If PaginaComboBox.Text.Trim() <> String.Empty Then
                sNome = sNome & " Página " & PaginaComboBox.Text.Trim()
            End If

            ' The Enabled check ignores the click while an earlier delete has the button disabled.
            If ExcluirButton.Enabled Then
                If MessageBox.Show(Me, "Confirma EXCLUSÃO do Inventário " & sNome & " ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    If MessageBox.Show(Me, "Esta Operação irá Eliminar a Digitação do Inventário " & sNome & " !" & vbCrLf & "Confirma ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        ExcluirButton.Enabled = False
                        ' Assignment replaces any text already in the shared command, and the
                        ' occurrence insert is appended so both statements go in the same
                        ' execution.
                        _oCommando.CommandText = SQLCommandClass.DeleteInventario(CatalogoTextBox.Text.Trim(), PaginaComboBox.Text.Trim(), _sCodLoja)

                        _oCommando.CommandText += SQLCommandClass.InsertOcorrencia(CatalogoTextBox.Text.Trim(), PaginaComboBox.Text.Trim(), _sCodLoja, Almevik.ProPublicas.sUser)
                        ' A False return only shows an error and leaves the screen as it is; the
                        ' button is re-enabled on both outcomes.
                        If Not THGenericExecSqlNonQuery(_oCommando, False, False, True) Then
                            MessageBox.Show(Me, "Erro ao Excluir Inventário " & sNome & " !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Else
                            PreencheCombo()
                            PararTimer()
                            IniciaTela()
                            Call PegaBackup(False)
                        End If
                        ExcluirButton.Enabled = True
                    End If
                End If
            End If
        Catch ex As Exception
            ' Needed here because an exception skips the re-enable after the execution.
            ExcluirButton.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro ExcluirButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Only delegates to Sair; errors raised there are shown as a message instead of escaping the
    ''' event.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            Call Sair()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Abandons typing on the current page. The prompt appears only when the grid has rows or the
    ''' page was opened manually; otherwise nothing happens and Finally re-enables the three
    ''' buttons. bSairPag stays False on every early exit, including the Return when _bGravouItens
    ''' is False, so only a completed abandon leaves the buttons as IniciaTela set them.
    ''' </summary>
    Private Sub F9SairButton_Click(sender As Object, e As EventArgs) Handles F9SairButton.Click
        Dim bSairPag As Boolean = False
        Try

            If F9SairButton.Enabled Then
                F9SairButton.Enabled = False
                F12ConfirmaButton.Enabled = False
                ExcluirButton.Enabled = False

                If ProdutoDataGridView.RowCount > 0 OrElse _bManual Then
                    If MessageBox.Show(Me, "Confirma Abandono de Digitação ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                        ' The grid is updated and the alert closed before FinalizaInv(False);
                        ' _bGravouItens is read right after it and decides whether the page is
                        ' closed.
                        AtualizaGrid(False)
                        FechaShowAndNull(_oMsg)
                        FinalizaInv(False)
                        If Not _bGravouItens Then Return
                        PararTimer()
                        IniciaTela()

                        Call PegaBackup(False)
                        bSairPag = True
                    End If
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9SairButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

            If Not bSairPag Then
                F9SairButton.Enabled = True
                F12ConfirmaButton.Enabled = True
                ExcluirButton.Enabled = True
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Loads the selected catalog and page. Rows come from InventarioProduto(String.Empty); a page
    ''' whose first row has status F counts as already typed and is reopened only after
    ''' GeraNovoInventario regenerates it. With rows, the grid or manual entry is prepared and the
    ''' timer started; without rows, a normal selection resets the screen and a manual one offers to
    ''' create the catalog.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim bExistePag As Boolean = False
        Dim dtInvPrd As New DataTable
        Try

            If F12Button.Enabled Then

                LimpaTela()

                _bSalva = False
                F12Button.Enabled = False
                F9Button.Enabled = False
                CatalogoTextBox.Enabled = False
                PaginaComboBox.Enabled = False


                ' Text is converted implicitly to Integer. An empty or non-numeric page throws,
                ' and the Catch then re-enables the buttons and the catalog and page combos.
                _iPage = PaginaComboBox.Text.Trim()

                _sNroInv = CatalogoTextBox.Text


                dtInvPrd = InventarioProduto(String.Empty)

                ' In manual mode, finding rows turns _bManual off, so an existing page is always
                ' opened as a normal page.
                bExistePag = (dtInvPrd.Rows.Count > 0)

                'seta nulo Caso Tenha Entrado no Btn Manual, mas Já tenha inventário 
                If _bManual Then _bManual = Not (bExistePag)


                If bExistePag Then

                    ' Only the first row's status is tested, so a page whose first row is F is
                    ' treated as typed even if later rows are A.
                    If dtInvPrd.Rows(0)("STATUS_INVENTARIO_PRODUTO").ToString.Trim = "F" Then

                        ' Cleared so that declining the reprocess prompt, or a failed
                        ' GeraNovoInventario, falls into the no-inventory branch below; it becomes
                        ' True again only after a successful regeneration.
                        bExistePag = False

                        IniciaTela()
                        _dtInvPrd = dtInvPrd

                        If MessageBox.Show(Me, "Página já Digitada !" & vbCrLf & "Deseja Reprocessar ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                            If GeraNovoInventario(_dtInvPrd) Then
                                CatalogoTextBox.Text = _sNroInv
                                ' After regeneration the page is forced to 1, _iPage follows it,
                                ' and the rows are re-read with the "A" filter.
                                PaginaComboBox.Text = "1"
                                _iPage = PaginaComboBox.Text.Trim()
                                _dtInvPrd = InventarioProduto("A")
                                If _bManual Then _bManual = False
                                If MessageBox.Show(Me, "Geração do Catálogo " & _sNroInv & ", Realizada com Sucesso !" & vbCrLf & "Imprimir ?", vbCrLf & "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                                    Imprimir()
                                End If
                                bExistePag = True
                            End If
                        End If
                    Else

                        _dtInvPrd = dtInvPrd

                    End If
                Else
                    ' Manual entry with no stored rows starts from an empty table.
                    If _bManual Then
                        _dtInvPrd = New DataTable
                    End If
                End If


                If bExistePag Then
                    _bDiferenca = False

                    'Verifica se Existe Inventário com Status '(F)' e Mantém Somente os '(A)' 
                    Dim dRow() As DataRow = _dtInvPrd.Select(" STATUS_INVENTARIO_PRODUTO='F'")
                    ' When any row has status F only the A rows are kept. CopyToDataTable throws
                    ' when no A row exists, and the Catch then restores the controls.
                    If dRow.Length > 0 Then
                        dRow = Nothing
                        dRow = _dtInvPrd.Select(" STATUS_INVENTARIO_PRODUTO='A'")
                        _dtInvPrd = New DataTable
                        _dtInvPrd = dRow.CopyToDataTable()
                    End If

                    ' The difference labels appear only when the form closes inventories and the
                    ' first kept row has FLG_FECHAMENTO_PRODUTO equal to "N".
                    If _bFechaInv AndAlso _dtInvPrd.Rows(0)("FLG_FECHAMENTO_PRODUTO").ToString.Trim = "N" Then 'Fecha Inventrário 
                        _bDiferenca = True
                    End If

                    Dim iCod As Integer = 0
                    Dim sUsuario As String = Almevik.ProPublicas.sUser
                    Dim sCodLoja As String = Almevik.ProPublicas.sCodLoja
                    Dim oCon As System.Data.SqlClient.SqlConnection = GenericCommand.GenericConnection
                    Dim sMsg As String = String.Empty
                    ' The delete button becomes visible only when Permissao.Autoriza_Modulo_Funcao
                    ' approves the current user and store on the shared connection; a refusal
                    ' leaves its visibility unchanged.
                    If Permissao.Autoriza_Modulo_Funcao(iCod, sUsuario, sCodLoja, oCon, True, sMsg, False) Then
                        ExcluirButton.Visible = True
                    End If

                    VlrDiferencaLabel.Visible = _bDiferenca
                    DifLabel.Visible = _bDiferenca

                    ' The trimmed text is compared with the number 2 through implicit conversion,
                    ' so a code of "2" passes True to Desenhar and PreencherGrid, and a
                    ' non-numeric code throws into the Catch.
                    Desenhar(_dtInvPrd.Rows(0)("COD_TIPO_DIGITACAO").ToString.Trim = 2)
                    ' A normal page fills the grid and puts the cursor on the quantity; manual
                    ' entry enables the product code box instead.
                    If Not _bManual Then

                        PreencherGrid(_dtInvPrd.Rows(0)("COD_TIPO_DIGITACAO").ToString.Trim = 2)


                        QtdTextBox.Focus()
                        QtdTextBox.Select()
                        QtdTextBox.SelectAll()
                    Else

                        CodProdutoTextBox.Enabled = True
                        CodProdutoTextBox.Focus()
                        CodProdutoTextBox.Select()
                        CodProdutoTextBox.SelectAll()
                    End If


                    ' The backup is taken before the buttons are enabled and the timer started,
                    ' and _bSel is reset last.
                    PegaBackup(True)

                    StatusBotoes(True)
                    IniciarTimer()
                    _bSel = False

                Else

                    If Not _bManual Then
                        MessageBox.Show(Me, "Não Existe Inventário para Essa Seleção", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        IniciaTela()
                    Else


                        ' Declining resets the screen; accepting enables entry with no rows
                        ' loaded, and the catalog is inserted only on confirm.
                        If MessageBox.Show(Me, "Catálogo não Localizado, Inclui ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.No Then
                            IniciaTela()
                        Else
                            StatusBotoes(True)
                            _bSel = False
                            CodProdutoTextBox.Enabled = True
                            CodProdutoTextBox.Focus()
                            CodProdutoTextBox.Select()
                            CodProdutoTextBox.SelectAll()
                        End If

                    End If


                End If
            End If


        Catch ex As Exception
            ' This button, F9Button and the catalog and page combos are restored.
            F12Button.Enabled = True
            F9Button.Enabled = True
            CatalogoTextBox.Enabled = True
            PaginaComboBox.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Confirms the page. The timer is stopped and grid and totals updated first. When _bFechaInv
    ''' is False the page is only saved with FinalizaInv(False), the backup taken and the form left.
    ''' Otherwise, after two confirmations, FinalizaInv(True) writes the items and FechaInventario
    ''' closes the catalog. Every cancel or failed path restarts the timer, and bAtualizado keeps
    ''' Finally from re-enabling buttons after success.
    ''' </summary>
    Private Sub F12ConfirmaButton_Click(sender As Object, e As EventArgs) Handles F12ConfirmaButton.Click
        Dim bAtualizado As Boolean = False
        Try
            If F12ConfirmaButton.Enabled Then
                F12ConfirmaButton.Enabled = False
                F9SairButton.Enabled = False
                PararTimer()

                AtualizaGrid(False)


                AtualizaTotais()

                If Not _bFechaInv Then

                    FechaShowAndNull(_oMsg)
                    FinalizaInv(False)

                    ' This Return leaves bAtualizado False, so Finally re-enables the buttons, but
                    ' the timer stays stopped.
                    If Not _bGravouItens Then Return

                    Call PegaBackup(False)
                    bAtualizado = True
                    Sair()
                    Return
                End If

                ExcluirButton.Enabled = False 'Desabilita Botão Excluir

                ' Reads the first row when the grid holds at least one row. A visible cell 36
                ' is taken as the multiple-inventory mark.
                If ProdutoDataGridView.RowCount > 0 AndAlso ProdutoDataGridView.Rows(0).Cells(Colunas.SEL).Visible Then
                    MessageBox.Show(Me, "Inventário MULTIPLO Somente Produtos MARCADOS serão Atualizados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                ' Both prompts default to No, so pressing Enter cancels the stock adjustment.
                If MessageBox.Show(Me, "Confirma Acerto de Estoque ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                    If MessageBox.Show(Me, "Os Produtos não Digitados terão seus Estoques Zerados !" & vbCrLf & "Confirma mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        ' Joins the date from PegaData with the current time, separated by one
                        ' space; the result is sent as @DTAMOVIMENTACAO.
                        _sDataMov = _oData.DToS(PegaData()) & " " & _oData.DToHS(Date.Now)
                        _iPage = Trim(PaginaComboBox.Text)

                        FechaShowAndNull(_oMsg)

                        ' A manual page is stored as a catalog first, and page, number and rows
                        ' are read again so FinalizaInv works on the stored rows.
                        If _bManual Then
                            InserirCatalogo()
                            _iPage = PaginaComboBox.Text.Trim()
                            _sNroInv = CatalogoTextBox.Text
                            _dtInvPrd = InventarioProduto(String.Empty)
                        End If

                        FinalizaInv(True)
                        ' A failed item write restarts the timer and returns; Finally re-enables
                        ' the buttons.
                        If Not _bGravouItens Then
                            IniciarTimer()
                            Return
                        End If

                        'Fecha o Catalogo:
                        _oCommando.CommandText += SQLCommandClass.FechaInventario() & vbCrLf

                        ' Appending with += keeps any text already in the command, so the close
                        ' runs in the same execution. The parameters are then cleared and
                        ' replaced, with both inventory and movement numbers taken from the
                        ' catalog text.
                        With _oCommando.Parameters

                            .Clear()

                            .AddWithValue("@NROINVENTARIO", CatalogoTextBox.Text.Trim())

                            .AddWithValue("@NROMOVIMENTACAO", CatalogoTextBox.Text.Trim())

                            .AddWithValue("@CODLOJA", _sCodLoja)

                            .AddWithValue("@CODUSUARIO", Almevik.ProPublicas.sUser)

                            .AddWithValue("@DTAMOVIMENTACAO", _sDataMov)

                        End With

                        FechaShowAndNull(_oMsg)

                        ' The alert is shown and refreshed before the blocking execution, since
                        ' the form cannot repaint while the command runs; Finally closes it.
                        _oMsg = New FrmShowAlert
                        _oMsg.Show(Me)
                        _oMsg.lblMSG.Text = "Finalizando Atualização de Produtos..."
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()

                        ' On success the catalog text and both combo lists are cleared before
                        ' PreencheCombo reloads them.
                        If THGenericExecSqlNonQuery(_oCommando, True, False, False) Then
                            MessageBox.Show(Me, "Inventário " & CatalogoTextBox.Text.Trim() & " Atualizado com Sucesso !", "Informação", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            CatalogoTextBox.Text = String.Empty
                            IniciaTela()
                            CatalogoTextBox.Items.Clear()
                            PaginaComboBox.Items.Clear()

                            PreencheCombo()

                            bAtualizado = True

                            Call PegaBackup(False)
                        Else
                            MessageBox.Show(Me, "Não foi Possível Atualizar Inventário !", "Informação", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            IniciarTimer()
                            Return
                        End If

                        ' Reached only after a successful update, so the lot data set is reset
                        ' only then.
                        _dsLote = New DataSet

                    Else

                        IniciarTimer()
                    End If

                Else
                    IniciarTimer()

                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro  F12ConfirmaButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs after every Return as well, so the alert never stays open.
            FechaShowAndNull(_oMsg)
            If Not bAtualizado Then
                F12ConfirmaButton.Enabled = True
                F9SairButton.Enabled = True
                ExcluirButton.Enabled = True
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Clicking the product code header toggles sorting by the CODIGOINT column. _sOrder holds the
    ''' direction for the next click: "A" sorts ascending now and stores "D"; any other value sorts
    ''' descending and stores "A".
    ''' </summary>
    Private Sub ProdutoDataGridView_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ProdutoDataGridView.ColumnHeaderMouseClick
        Try
            If e.ColumnIndex = Colunas.COD_PRODUTO Then
                If _sOrder = "A" Then
                    _sOrder = "D"
                    ProdutoDataGridView.Sort(ProdutoDataGridView.Columns("CODIGOINT"), System.ComponentModel.ListSortDirection.Ascending)
                Else
                    _sOrder = "A"
                    ProdutoDataGridView.Sort(ProdutoDataGridView.Columns("CODIGOINT"), System.ComponentModel.ListSortDirection.Descending)
                End If
                ' Clearing e only affects this local parameter.
                e = Nothing
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_ColumnHeaderMouseClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "Rotinas"
    ''' <summary>
    ''' Builds fixed-width print lines from _dtInvPrd according to _sImprimir. "E" prints the stock
    ''' quantity, "F" prints a second underscored blank instead, and "L" compares each product with
    ''' its lot quantity. In E and F each line is 97 characters: widths 14, 38, 5, 8, 8, 9 and 9
    ''' with six single spaces. Any other mode produces no lines.
    ''' </summary>
    Private Sub AlimentaString()
        Dim vlr As Decimal
        Dim vlrc As Decimal
        Dim qtdc As Decimal
        Dim total As Decimal
        Dim lin As Integer
        Dim sLote As String = New String(String.Empty)
        Dim sRetorno As String = New String(String.Empty)

        Try
            With _dtInvPrd
                Dim iper As Integer = .Rows.Count - 1
                For ilin As Integer = 0 To iper
                    With .Rows(ilin)
                        Select Case _sImprimir
                            Case "E"
                                sLote = sLote & objSTR.PadR(.Item("COD_PRODUTO").ToString(), 14, Chr(32)) & Space(1) & objSTR.PadR(.Item("DSC_PRODUTO").ToString, 38, Chr(32)) & Space(1) & objSTR.PadR(.Item("DSC_ENDERECO_PRODUTO").ToString, 5, Chr(32)) & Space(1) & objSTR.PadR("_", 8, Chr(95)) & Space(1) & objSTR.PadL(objAUX.FormatDec(.Item("QTA_ESTOQUE"), iCasasQtd, True), 8, Chr(32)) & Space(1) & objSTR.PadL(objAUX.FormatDec(.Item("VALOR_COMPRA"), iCasasVlr, True), 9, Chr(32)) & Space(1) & objSTR.PadL(objAUX.FormatDec(.Item("VALOR_VENDA"), iCasasVlr, True), 9, Chr(32)) & vbCrLf
                            Case "F"
                                sLote = sLote & objSTR.PadR(.Item("COD_PRODUTO").ToString(), 14, Chr(32)) & Space(1) & objSTR.PadR(.Item("DSC_PRODUTO").ToString(), 38, Chr(32)) & Space(1) & objSTR.PadR(.Item("DSC_ENDERECO_PRODUTO").ToString(), 5, Chr(32)) & Space(1) & objSTR.PadR("_", 8, Chr(95)) & Space(1) & objSTR.PadR("_", 8, Chr(95)) & Space(1) & objSTR.PadL(objAUX.FormatDec(.Item("VALOR_COMPRA"), iCasasVlr, True), 9, Chr(32)) & Space(1) & objSTR.PadL(objAUX.FormatDec(.Item("VALOR_VENDA"), iCasasVlr, True), 9, Chr(32)) & vbCrLf
                            Case "L"
                                ' The difference is qtdc minus the stock quantity, e.g. qtdc 10
                                ' and stock 7 print 3; when qtdc is zero or less, 13 spaces fill
                                ' the column. sRetorno is appended after the product line.
                                BuscaLote(.Item("COD_PRODUTO").ToString, qtdc, sRetorno)
                                Dim qtd As Decimal = qtdc - (.Item("QTA_ESTOQUE"))
                                sLote = sLote & objSTR.PadR(.Item("COD_PRODUTO").ToString(), 14, Chr(32)) & Space(1) & objSTR.PadR(.Item("DSC_PRODUTO").ToString(), 40, Chr(32)) & Space(1) & objSTR.PadL(objAUX.FormatDec(qtdc, iCasasQtd, True), 12, Chr(32)) & Space(4) & objSTR.PadL(objAUX.FormatDec(.Item("QTA_ESTOQUE"), iCasasQtd, True), 12, Chr(32)) & Space(1)
                                If qtdc > 0 Then
                                    sLote = sLote & objSTR.PadL(objAUX.FormatDec(qtd, iCasasQtd, True), 12, Chr(32)) & Space(1) & vbCrLf
                                Else
                                    sLote = sLote & Space(13) & vbCrLf
                                End If
                                sLote = sLote & sRetorno
                        End Select

                        ' Totals accumulate in every mode: total sums sale values, vlr purchase
                        ' values and vlrc stock quantities. A DBNull value throws, and the Catch
                        ' shows the error with no header built.
                        total += .Item("VALOR_VENDA")
                        vlr += .Item("VALOR_COMPRA")
                        vlrc += .Item("QTA_ESTOQUE")
                        lin += 1
                    End With
                Next
            End With


            ' Header and totals are added only when at least one line exists, so an empty table or
            ' an unknown mode leaves _sLinha unchanged; mode L gets no totals line here.
            If sLote.Length > 0 Then
                MontaCabecalho(sLote, lin)

                Select Case _sImprimir
                    Case "E"
                        ' The totals line pads the item count to 32, the quantity total to 30, and
                        ' the purchase and sale totals to 10 each.
                        _sLinha += objSTR.PadR("Itens: ", 15, Chr(32)) & objSTR.PadR(lin, 32, Chr(32)) & objSTR.PadL(objAUX.FormatDec(vlrc, iCasasQtd, True), 30, Chr(32)) & objSTR.PadL(objAUX.FormatDec(vlr, iCasasVlr, True), 10, Chr(32)) & objSTR.PadL(objAUX.FormatDec(total, iCasasVlr, True), 10, Chr(32))
                    Case "F"
                        ' Mode F leaves a 32-space gap where E prints the quantity total, since
                        ' its lines carry no stock quantity.
                        _sLinha += objSTR.PadR("Itens: ", 15, Chr(32)) & objSTR.PadR(lin, 30, Chr(32)) & objSTR.PadL("", 32, Chr(32)) & objSTR.PadL(objAUX.FormatDec(vlr, iCasasVlr, True), 10, Chr(32)) & objSTR.PadL(objAUX.FormatDec(total, iCasasVlr, True), 10, Chr(32))
                End Select

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AlimentaString", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Shows or hides the demand, minimum, stock and total controls together, so they always share
    ''' one visibility state.
    ''' </summary>
    Private Sub AtivaCampos(ByVal bVer As Boolean)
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

#End Region

End Class
