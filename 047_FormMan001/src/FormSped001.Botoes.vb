' Drives the function-key buttons of a fiscal note entry form. F3 opens an existing note through a
' search dialog and F4 starts a new one. F6, F7 and F8 move focus between the header tab, the
' entry fields and the item grid, F9 closes the form, and F12 validates and saves. The flag
' _bNovo, set by F3 and F4, decides whether F12 inserts the note or builds an update batch in
' _oComando from the loaded row _drNota. Most handlers test their own button's Enabled flag,
' disable the button while working and enable it again afterwards, so a repeated key press or
' click is ignored while a handler runs.
Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik
Imports Auxiliares

Partial Public Class FormSped001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Item grid of the note. Handlers treat a non-zero row count as an open note that the user
    ''' must agree to abandon, and F8 uses its Enabled flag to switch between grid editing and field
    ''' entry.
    ''' </summary>
    Public WithEvents ProdutoNotaDataGridView As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Shared store code passed to CalcImposto.PMU when item insert statements are built; being
    ''' Shared, it is the same for every instance of the form.
    ''' </summary>
    Public Shared _sCodLoja As String = String.Empty
    Private _adoSql As New GenericSql
    Private _oBrowser As New FormbrowsePrd
    Private _oComando As New GenericCommand
    Private _oData As New Auxiliares.Data
    Private _oFontMin As New Font("Arial", 8, FontStyle.Bold)
    Private _oMsg As New FrmShowAlert
    ''' <summary>
    ''' Sum of the RECEBIDO column, recomputed from zero by AtuValor each time it runs.
    ''' </summary>
    Private _totalQuantity As Decimal = 0
    Private _quantity As Decimal = 0
    Private _dItens As Decimal = 0
    Private _dDigitado As Decimal = 0
    Private _auxLiquid As Decimal = 0
    Private _dtNotaProd As New DataTable
    Private _frmPesquisa As New FormPesquisa
    Private _frmCfop As New FormCfop001
    Private _iPosicao As Integer = 0
    Private _iSeq As Integer = -1
    Private _sSubs As String = String.Empty
    Private _cnpj As String = String.Empty
    Private _sCfop As String = String.Empty
    Private _relatedCode As String = String.Empty
    ''' <summary>
    ''' Related code used as the key argument of CommandSped.UpDateNota when F12 saves changes to an
    ''' existing note.
    ''' </summary>
    Private _previousRelatedCode As String = String.Empty
    ''' <summary>
    ''' _sTipoRel and _sTipoOper are set as pairs: C with V, F with R, and L with T, by
    ''' Ativar_CheckedChanged and by F3.
    ''' </summary>
    Private _sTipoRel As String = String.Empty
    Private _sTipoOper As String = String.Empty
    Private _cfopSearched As Boolean = True
    Private _iRows As Integer = -1

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Form"

    ''' <summary>
    ''' Toggles _f2Active and shows its state in the button colour: red when active, black when not.
    ''' Focus returns to the product description when that field is editable.
    ''' </summary>
    Private Sub F2AlternaButton_Click(sender As Object, e As EventArgs) Handles F2AlternaButton.Click

        Dim dt As New DataTable
        Try
            If F2AlternaButton.Enabled Then

                F2AlternaButton.Select()
                F2AlternaButton.Enabled = False

                _f2Active = Not _f2Active
                If DscProdutoTextBox.Enabled Then
                    DscProdutoTextBox.Select()
                End If
                If _f2Active Then
                    F2AlternaButton.ForeColor = Color.Red
                Else
                    F2AlternaButton.ForeColor = Color.Black
                End If
                F2AlternaButton.Enabled = True
            End If

        Catch ex As Exception
            ' Re-enables the button after a failure so the key still works.
            F2AlternaButton.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F2Button", MessageBoxButtons.OK,
                         MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        End Try

    End Sub

    ''' <summary>
    ''' Starts by asking to abandon any items in the grid, then clears the screen and disables input
    ''' while the modal search dialog is open. A chosen note sets the radio buttons and operation
    ''' type from its relation type and loads its products. Closing the dialog without a note falls
    ''' back to the new-note handler.
    ''' </summary>
    Private Sub F3PesquisaButton_Click(sender As Object, e As EventArgs) Handles F3PesquisaButton.Click

        Try
            If F3PesquisaButton.Enabled Then
                If Me.ProdutoNotaDataGridView.Rows.Count > 0 Then
                    If MessageBox.Show("Abandona Nota ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                        Exit Sub
                    End If
                End If
                F3PesquisaButton.Enabled = False
                Limpatela(True)

                Habilita(False, False)

                _frmPesquisa.ShowDialog(Me)
                Habilita(True, False)
                If Not _frmPesquisa.drNota Is Nothing Then
                    ' "C" sets only the operation V and leaves the radio buttons as they are. Any
                    ' relation code other than C, F or L leaves _sTipoOper unchanged.
                    Select Case _frmPesquisa.sTipoRel
                        Case "C"
                            _sTipoOper = "V"

                        Case "F"
                            CompraRadioButton.Checked = True
                            FabricanteRadioButton.Checked = True
                            _sTipoOper = "R"
                        Case "L"
                            TransfenciaRadioButton.Checked = True
                            LojaRadioButton.Checked = True
                            _sTipoOper = "T"
                    End Select
                    F4InserirButton.Enabled = True
                    ' Marks the note as loaded, so F12 will take the update path instead of the
                    ' insert path.
                    _bNovo = False
                    CarregaProduto()
                Else
                    F4Button_click(sender, New System.EventArgs)
                End If

                F3PesquisaButton.Enabled = True
                Me.F9SairButton.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F3PesquisaButton_Click", MessageBoxButtons.OK,
                         MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        End Try

    End Sub

    ''' <summary>
    ''' Prepares a new note: clears the screen, disables F2 and F7, and enables the related-party
    ''' box and F3. When checking FabricanteRadioButton changes the selection, Ativar_CheckedChanged
    ''' runs and sets operation R with relation F.
    ''' </summary>
    Private Sub F4Button_click(ByVal sender As Object, e As EventArgs) Handles F4InserirButton.Click

        Try
            If F4InserirButton.Enabled Then
                F4InserirButton.Enabled = False
                If Me.ProdutoNotaDataGridView.Rows.Count > 0 Then
                    If MessageBox.Show("Abandona Nota?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                        ' The user kept the current note, so the button is made usable again
                        ' before leaving.
                        F4InserirButton.Enabled = True
                        Exit Sub
                    End If
                End If

                Limpatela(True)
                F2AlternaButton.Enabled = False
                F7DadosButton.Enabled = False

                Habilita(False, True)
                RelacionadoTextBox.Enabled = True
                F3PesquisaButton.Enabled = True

                RelacionadoTextBox.Select()

                _bNovo = True
                ' The operation and relation radio buttons are unlocked here, for new notes; F3
                ' changes them only through code.
                AtivaRadion(True)

                FabricanteRadioButton.Checked = True

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro InserirButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    ''' <summary>
    ''' Acts only while the selected tab's caption, upper-cased, is "TRANSPORTADOR". It returns to
    ''' the note tab and focuses the product description or, when that field is disabled, the first
    ''' empty header field, checked in the order CFOP, model, series, number.
    ''' </summary>
    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click
        Try
            If F6Button.Enabled Then
                F6Button.Select()
                F6Button.Enabled = False
                If Me.NotaTabControl.SelectedTab.Text.ToUpper = "TRANSPORTADOR" Then
                    Me.NotaTabControl.SelectedTab = Me.NotaTabPage
                    If DscProdutoTextBox.Enabled Then
                        DscProdutoTextBox.Select()
                    Else
                        If Trim(CfopTextBox.Text) = String.Empty Then
                            CfopTextBox.Select()
                        ElseIf Trim(ModeloTextBox.Text) = String.Empty Then
                            ModeloTextBox.Select()
                        ElseIf Trim(SerieTextBox.Text) = String.Empty Then
                            SerieTextBox.Select()
                        ElseIf Trim(NotaTextBox.Text) = String.Empty Then
                            NotaTextBox.Select()
                        End If
                    End If

                    ' Val only reads '.' as a decimal point, so commas are swapped first; for
                    ' example "150,75" becomes "150.75" and reads as 150.75. Totals are recomputed
                    ' only when the label and the net value disagree.
                    If Val(VlrTotalLabel.Text.Replace(",", ".")) <> Val(VlrLiquidoTextBox.Text.Replace(",", ".")) Then
                        CarregaValores()
                    End If

                End If
                F6Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F6Button_click", MessageBoxButtons.OK,
                     MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' With items present, branches on TaxIdBox.Enabled. When it is disabled, it calls
    ''' Habilita(False, True) and focuses the related-party box; otherwise it calls Habilita(True,
    ''' True) and focuses the product description. With no items it only moves focus to the
    ''' description.
    ''' </summary>
    Private Sub F7DadosButton_Click(sender As Object, e As EventArgs) Handles F7DadosButton.Click

        Try
            If F7DadosButton.Enabled Then
                If Me.ProdutoNotaDataGridView.Rows.Count > 0 Then
                    F7DadosButton.Select()
                    F7DadosButton.Enabled = False
                    If TaxIdBox.Enabled = False Then
                        Habilita(False, True)
                        RelacionadoTextBox.Select()
                    Else
                        Habilita(True, True)

                        DscProdutoTextBox.Select()
                    End If

                    F7DadosButton.Enabled = True
                    ' Leaves the grid disabled, so the next F8 press sees Enabled as False and
                    ' enters grid-editing mode.
                    ProdutoNotaDataGridView.Enabled = False
                ElseIf F7DadosButton.Enabled AndAlso DscProdutoTextBox.Enabled Then
                    DscProdutoTextBox.Select()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F7DadosButtonClick", MessageBoxButtons.OK,
             MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles between editing in the grid and the entry fields. bStatus is True when the grid is
    ''' currently disabled: then the fields are locked and the first row's code cell is selected.
    ''' Otherwise the grid is disabled, the fields are unlocked and cleared with Limpatela(False),
    ''' and the description is selected.
    ''' </summary>
    Private Sub F8AlteraButton_Click(sender As Object, e As EventArgs) Handles F8AlteraButton.Click

        Dim bStatus As Boolean = False
        Try
            If F8AlteraButton.Enabled Then
                If Me.ProdutoNotaDataGridView.Rows.Count > 0 Then
                    F8AlteraButton.Select()
                    F8AlteraButton.Enabled = False
                    bStatus = Not Me.ProdutoNotaDataGridView.Enabled
                    If bStatus Then
                        Habilita(False, False)
                        ' Lets pending window messages be handled before the grid's Enabled state
                        ' changes and it takes focus.
                        Application.DoEvents()
                        ProdutoNotaDataGridView.Enabled = bStatus
                        ProdutoNotaDataGridView.Focus()
                        ProdutoNotaDataGridView.Select()

                        ' Row 0 exists because the enclosing check requires at least one row.
                        ProdutoNotaDataGridView.Rows(0).Cells(Coluns.CODIGO).Selected = True
                    Else
                        Application.DoEvents()
                        ProdutoNotaDataGridView.Enabled = bStatus
                        Habilita(True, False)
                        Limpatela(False)
                        DscProdutoTextBox.Select()
                        DscProdutoTextBox.SelectAll()

                    End If
                    F8AlteraButton.Enabled = True
                ElseIf F8AlteraButton.Enabled AndAlso DscProdutoTextBox.Enabled Then
                    DscProdutoTextBox.Select()
                    DscProdutoTextBox.SelectAll()
                End If

            End If

        Catch ex As Exception
            F8AlteraButton.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F8AlteraButton", MessageBoxButtons.OK,
            MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form, asking for confirmation only when the grid holds items.
    ''' </summary>
    Private Sub F9SairButton_Click(sender As Object, e As EventArgs) Handles F9SairButton.Click
        Try
            If F9SairButton.Enabled Then
                F9SairButton.Enabled = False
                If Me.ProdutoNotaDataGridView.Rows.Count > 0 Then
                    If MessageBox.Show("Cancela Operação?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                        F9SairButton.Enabled = True
                        Exit Sub
                    End If
                End If
                Me.Close()
                ' Restores the button in case the close is cancelled and the form stays open.
                F9SairButton.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9SairButton", MessageBoxButtons.OK,
                MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F9SairButton.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Saves the note. It requires a tax id, refreshes totals and runs VerificaInformacao. For new
    ''' or renumbered notes it rejects a number that already exists. It then inserts a new note or
    ''' sends the update as one command batch, with a progress window shown throughout.
    ''' </summary>
    Private Sub F12ConfirmaButton_Click(sender As Object, e As EventArgs) Handles F12ConfirmaButton.Click
        Dim bResp1 As DialogResult = Nothing
        Dim sResp2 As String = String.Empty
        Dim sResp3 As String = String.Empty
        Dim dtb As New DataTable

        Try
            ' The check is for an exactly empty string, so text made only of spaces passes. On
            ' failure F7 is invoked to reopen the header fields, and the method returns before
            ' anything is saved.
            If TaxIdBox.Text = String.Empty Then
                MessageBox.Show("Informe  CNPJ\CPF Válido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                F7DadosButton_Click(sender, New System.EventArgs)
                Exit Sub

            End If
            ' Does nothing when the button is disabled or the grid has no items.
            If Me.F12ConfirmaButton.Enabled AndAlso Me.ProdutoNotaDataGridView.RowCount > 0 Then
                ' Totals are refreshed before VerificaInformacao, so the validation sees current
                ' values.
                CarregaValores()
                Me.F12ConfirmaButton.Select()
                F12ConfirmaButton.Enabled = False

                ' The result picks the branch below: Abort hands control to F8 for grid editing,
                ' OK saves, and Cancel only re-enables the button.
                bResp1 = VerificaInformacao()
                ' Any earlier progress window is closed and a fresh one is shown to carry status
                ' text through the save.
                Auxiliar.FechaShow(_oMsg)
                _oMsg = New Auxiliares.FrmShowAlert
                _oMsg.lblMSG.Text = "Verificando Informações !"
                _oMsg.Show(Me)
                _oMsg.Refresh()
                ' The duplicate-number check runs only for new notes or when the number differs
                ' from the loaded NRO_NOTA. If VerificaNota returns True, the number already
                ' exists and the save stops.
                If _bNovo OrElse Trim(NotaTextBox.Text) <> _drNota("NRO_NOTA") Then
                    _oMsg.lblMSG.Text = "Verificando Nota !"
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()
                    If VerificaNota() Then
                        Auxiliar.FechaShow(_oMsg)
                        MessageBox.Show("Número de Nota Já Existente. Em Caso de Dúvida, Entre em Contato com Seu Suporte !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        F12ConfirmaButton.Enabled = True
                        Exit Sub

                    End If
                End If


                Select Case bResp1

                    Case DialogResult.Abort
                        F8AlteraButton_Click(sender, New System.EventArgs)
                    Case DialogResult.OK
                        ' These values are set before any command is built; _cnpj, for example, is
                        ' read by AddProdNota for each item insert.
                        _strProd.sNroNota = Trim(NotaTextBox.Text)
                        _cnpj = Trim(TaxIdBox.Text)
                        If _bNovo Then

                            _oMsg.lblMSG.Text = "Inserindo Dados da Nota ! !"
                            _oMsg.lblMSG.Refresh()
                            _oMsg.Refresh()

                            ' A new note has no prior number or timestamp, so an empty string and
                            ' Date.MinValue are passed. On success the screen is cleared and the
                            ' Shown handler runs again to reset the form.
                            ParametrosNota("", Date.MinValue)
                            If InserirNota() Then
                                Limpatela(True)
                                Auxiliar.FechaShow(_oMsg)
                                MessageBox.Show("Nota Inserida com Sucesso !", "Informação", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                FormSped001_Shown(sender, New System.EventArgs)
                            Else
                                Auxiliar.FechaShow(_oMsg)
                                MessageBox.Show("Não Foi Possivel Inserir Nota !", "Informação", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                F12ConfirmaButton.Enabled = True
                            End If
                        Else

                            _oMsg.lblMSG.Text = "Atualizando Dados da Nota ! !"
                            _oMsg.lblMSG.Refresh()
                            _oMsg.Refresh()

                            ' The update passes the loaded number and timestamp. The batch is
                            ' ordered as: note update, AtivaCheck(False), one AtuProd call per
                            ' grid row, then AtivaCheck(True). The item work therefore sits
                            ' between the two AtivaCheck statements, and the whole batch is
                            ' executed once at the end.
                            ParametrosNota(_drNota("NRO_NOTA").ToString, CDate(_drNota("DTA_HRA_NOTA").ToString))
                            _oComando.CommandText = CommandSped.UpDateNota(_previousRelatedCode)
                            _strProd.sCodProd = String.Empty

                            _oComando.CommandText &= CommandSped.AtivaCheck(False)
                            For ii As Integer = 0 To Me.ProdutoNotaDataGridView.Rows.Count - 1

                                ' Progress text counts from 1; for example the third of five rows
                                ' shows "Atualizando Itens 3 De 5".
                                _oMsg.lblMSG.Text = "Atualizando Itens " & ii + 1 & " De " & ProdutoNotaDataGridView.Rows.Count
                                _oMsg.Refresh()
                                _oMsg.lblMSG.Refresh()
                                AtuProd(ii)
                            Next
                            _oComando.CommandText &= CommandSped.AtivaCheck(True)

                            _oMsg.lblMSG.Text = "Gravando Dados da Nota ! !"
                            _oMsg.lblMSG.Refresh()
                            _oMsg.Refresh()


                            ' One call sends the accumulated batch. On success the screen is
                            ' cleared and the search dialog opens again through F3.
                            If _adoSql.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                                Limpatela(True)
                                Auxiliar.FechaShow(_oMsg)
                                MessageBox.Show("Nota Atualizada com Sucesso !", "Informação", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                F3PesquisaButton_Click(sender, New System.EventArgs)
                            Else
                                Auxiliar.FechaShow(_oMsg)
                                MessageBox.Show("Não Foi Possivel Atualizar Nota !", "Informação", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                F12ConfirmaButton.Enabled = True
                            End If

                        End If
                    Case DialogResult.Cancel
                        F12ConfirmaButton.Enabled = True

                End Select
            End If
        Catch ex As Exception
            Auxiliar.FechaShow(_oMsg)
            MessageBox.Show(Me, ex.Message, "Erro F12ConfirmaButton", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F12ConfirmaButton.Enabled = True
        Finally
            ' Finally also runs on the Exit Sub paths above, so the progress window is closed
            ' however the method ends.
            If _oMsg.Visible Then
                _oMsg.Close()
            End If
            Auxiliar.FechaShow(_oMsg)
        End Try

    End Sub
#End Region

#Region "Metodos"

    ''' <summary>
    ''' Appends one insert statement per grid row to sComand, which the caller executes. Errors are
    ''' shown here and then rethrown.
    ''' </summary>
    Private Sub AddProdNota(ByRef sComand As String)

        Dim sTipoOper As String = String.Empty

        Try
            ' Only the Entrada radio button yields operation E; every other choice yields S.
            If EntradaRadioButton.Checked Then
                sTipoOper = "E"
            Else
                sTipoOper = "S"
            End If

            For II As Integer = 0 To Me.ProdutoNotaDataGridView.Rows.Count - 1

                ' PreencheStruct fills _strProd for this row before the unit cost and the insert
                ' statement read it.
                PreencheStruct(II, sTipoOper)

                With ProdutoNotaDataGridView.Rows(II)

                    ' The unit cost is computed from this row's cell values, the note's
                    ' pass-through percentage, the related code and the store code, with the MySql
                    ' connection type.
                    _strProd.dVlrPmu = CalcImposto.PMU(Me, .Cells("UNITARIO").Value, .Cells("RECEBIDO").Value, .Cells("EMBALAGEM").Value,
                                                       .Cells("CFOP").Value, .Cells("DESCONTO").Value, .Cells("SUBSTITUICAO").Value,
                                                       .Cells("IPI").Value, _strNota.dPerRepasse, .Cells("CODIGO").Value, _relatedCode, _sCodLoja,
                                                       (Auxiliares.Auxiliar.TipoConexao.MySql))
                End With

                With _strProd
                    ' Each row appends exactly one insert statement to the command text built by
                    ' the caller.
                    sComand += CommandSped.InsertProdutoNota(.sCodProd, .dPerDesc, .dPertri, .dVlrBase, .dVlrIcms, .dVlrIpi, .dVlrItem, .dVlrLiq, .dVlrSubs,
                                                             .iSeq, _cnpj, .sCodTrib, .sNroCfop, .sNroNota, .sDscProd, .dEntrada, .dQtdEmb, .dQtdMov,
                                                             .dVlrMVA, .dVlrPmu, .sCodUni, .sCodSit, .sFlgOpe, .sDtMov)
                End With

            Next
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro addProd", MessageBoxButtons.OK,
               MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            ' Rethrows after showing the message, so the caller's own handler runs and the partly
            ' built command is not carried forward as if complete.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Enables or disables the operation and relation radio buttons together; ClienteRadioButton is
    ''' not in this list.
    ''' </summary>
    Private Sub AtivaRadion(ByVal bAtiva As Boolean)
        Try
            EntradaRadioButton.Enabled = bAtiva
            SaidaContaRadioButton.Enabled = bAtiva
            VendaRadioButton.Enabled = bAtiva
            TransfenciaRadioButton.Enabled = bAtiva
            LojaRadioButton.Enabled = bAtiva
            CompraRadioButton.Enabled = bAtiva
            FabricanteRadioButton.Enabled = bAtiva

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro InativaRadion", MessageBoxButtons.OK,
                MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        End Try
    End Sub

    ''' <summary>
    ''' Runs both when a button is checked and when it is unchecked. The tests run in the order
    ''' Cliente, Loja, Fabricante, so if several read as checked the last one wins. If none is
    ''' checked, the previous codes stay. Only Fabricante enables F2.
    ''' </summary>
    Private Sub Ativar_CheckedChanged(sender As Object, e As EventArgs) Handles LojaRadioButton.CheckedChanged, FabricanteRadioButton.CheckedChanged, ClienteRadioButton.CheckedChanged
        Try

            If ClienteRadioButton.Checked Then
                F2AlternaButton.Enabled = False
                _sTipoOper = "V"
                _sTipoRel = "C"
            End If

            If LojaRadioButton.Checked Then
                F2AlternaButton.Enabled = False
                _sTipoOper = "T"
                _sTipoRel = "L"

            End If

            If FabricanteRadioButton.Checked Then
                F2AlternaButton.Enabled = True
                _sTipoOper = "R"
                _sTipoRel = "F"
            End If

            ' _sTipoOper starts empty, so Checked is not called until a relation has been chosen
            ' at least once.
            If _sTipoOper <> String.Empty Then
                Checked(_sTipoOper)

            End If

            RelacionadoTextBox.Select()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Ativar_CheckedChanged", MessageBoxButtons.OK,
                MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)


        End Try
    End Sub

    ''' <summary>
    ''' Sums the received quantity over every grid row and shows it with ProPublicas.iCasasQtd
    ''' decimals; for example, rows of 2 and 3.5 show 5.5. If a cell cannot be added as a number,
    ''' the error is shown and the label keeps its old text.
    ''' </summary>
    Private Sub AtuValor()
        Try

            ' Resets the total so repeated calls do not add onto the previous sum.
            _totalQuantity = 0
            For ii As Integer = 0 To Me.ProdutoNotaDataGridView.Rows.Count - 1
                _totalQuantity += Me.ProdutoNotaDataGridView.Rows(ii).Cells("RECEBIDO").Value
            Next
            QtdeLabel.Text = Publicas.objAUX.FormatDec(_totalQuantity, ProPublicas.iCasasQtd, True)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro atuValor", MessageBoxButtons.OK,
                      MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

End Class
