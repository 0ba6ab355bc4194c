' Drives a note entry form through its opening, editing and saving. On Load it fixes the working
' store code and binds the shared command to the generic connection. On Shown it resets the screen
' and opens a search dialog. A chosen note sets the operation type and loads its products; a
' cancelled search falls through to the F4 handler to start a new note. Encontrou keeps the
' running totals _dItens, _quantity and _dDigitado in step with each change to a grid line, and
' IniciaTela zeroes them when the grid is cleared. InserirNota builds and runs the insert while a
' progress window is shown.
Imports Auxiliares.Publicas
Imports Auxiliares.ComumData
Imports Auxiliares.Auxiliar
Imports Almevik.Produto
Imports Almevik.ComumTela
Imports Conexao.DaoGenerico
Imports Almevik.ProPublicas
Imports Conexao.GenericCommand

Partial Public Class FormSped001
    Inherits System.Windows.Forms.Form

#Region "Controles e Variaveis Da Nota"

#Region "Funcoes"


#End Region

#End Region

#Region "Conexao"


#End Region

#Region "Form"


    Private Sub FormSped001_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try

            ' Runs before the search dialog opens, so whatever it resets is already done before
            ' any note is chosen or a new one is started.
            Limpatela(True)

            ' ShowDialog is modal, so the code below runs only after the search form closes; a
            ' non-Nothing drNota means a note was picked.
            _frmPesquisa.ShowDialog(Me)

            If Not _frmPesquisa.drNota Is Nothing Then

                ' Maps the search type to the screen: "C" means client and operation "V", "F"
                ' means purchase/manufacturer and "R", "L" means transfer/store and "T". Any other
                ' value leaves the radio buttons and _sTipoOper unchanged but still loads the
                ' products.
                Select Case _frmPesquisa.sTipoRel
                    Case "C"
                        ClienteRadioButton.Checked = True
                        _sTipoOper = "V"
                    Case "F"
                        CompraRadioButton.Checked = True
                        FabricanteRadioButton.Checked = True
                        _sTipoOper = "R"
                    Case "L"
                        TransfenciaRadioButton.Checked = True
                        LojaRadioButton.Checked = True
                        _sTipoOper = "T"
                        ' Only the store branch takes the relation flag from the chosen note row;
                        ' the other branches keep whatever _sTipoRel already held.
                        _sTipoRel = _frmPesquisa.drNota.Item("FLAG_RELACIONA")
                End Select

                F4InserirButton.Enabled = True

                ' Marks the note as existing rather than new. Habilita reads _bNovo to decide
                ' whether the relation field and the entry/exit radio buttons are toggled. Exit
                ' Sub keeps the F4 path below from running as well.
                _bNovo = False
                CarregaProduto()
                Exit Sub
            End If

            ' Reached only when the search returned no note; it invokes the F4 handler directly
            ' with a fresh EventArgs, as if the button had been pressed.
            F4Button_click(sender, New System.EventArgs)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCpa011_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub FormSped001_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim oFoLoj As New Almevik.FormLoja


        Try

            ' In multi-store mode the store dialog allows a single choice, and its first code is
            ' used. If the user leaves the dialog (bSair), _sCodLoja keeps its previous value.
            ' Otherwise the global store code is used.
            If bMultiloja Then
                oFoLoj.bUnico = True
                oFoLoj.ShowDialog()
                If Not oFoLoj.bSair Then _sCodLoja = oFoLoj.arrCodLojas(0)
            Else

                _sCodLoja = sCodLoja

            End If

            ' The shared command gets its connection here, before the combo fill and before
            ' InserirNota ever executes it.
            _oComando.Connection = GenericConnection

            Call FillUfComboBoxes()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormSped001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' bShow makes the control setup and the initial focus run once, on the first activation. Later
    ''' activations only pull the form back to the front when it is visible but not focused.
    ''' </summary>
    Private Sub FormSped001_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If Not bShow Then
            bShow = True
            DotComponents(Me.Controls)
            ' With no active control, bShow is reset so the setup is retried on the next
            ' activation instead of being skipped for good.
            If Me.ActiveControl Is Nothing Then
                bShow = False
                Exit Sub
            End If
            If Me.ActiveControl.Enabled Then
                Me.ActiveControl.Focus()
                Me.ActiveControl.Select()
            End If
        Else
            If Not Me.Focused Then
                If Me.Visible Then
                    Me.Activate()
                    Me.Focus()
                End If
            End If
        End If
    End Sub

#End Region

#Region "Botoes"


#End Region

#Region "Metodos"


    ''' <summary>
    ''' Returns the screen to a blank note: header and transport fields are emptied and numeric
    ''' fields are shown as zero. The grid is emptied and the running counters are reset so they
    ''' agree with that empty grid.
    ''' </summary>
    Private Sub IniciaTela()

        Try
            RelacionadoTextBox.Text = String.Empty
            TaxIdBox.Text = String.Empty
            InscricaoTextBox.Text = String.Empty
            SerieTextBox.Text = String.Empty
            ModeloTextBox.Text = String.Empty
            UFComboBox.Text = String.Empty
            NotaTextBox.Text = String.Empty
            DataMaskedTextBox.Clear()
            DscProdutoTextBox.Text = String.Empty
            ' Quantity fields are formatted with iCasasQtd decimal places and money fields with
            ' iCasasVlr, starting from the comma-decimal text "0,000".
            RecebidoTextBox.Text = objAUX.FormatDec("0,000", iCasasQtd, True)
            BaseTextBox.Text = objAUX.FormatDec("0,000", iCasasVlr, True)
            PercTextBox.Text = objAUX.FormatDec("0,000", iCasasVlr, True)
            IPITextBox.Text = objAUX.FormatDec("0,000", iCasasVlr, True)
            OutrosTextBox.Text = objAUX.FormatDec("0,000", iCasasVlr, True)
            IsentoTextBox.Text = objAUX.FormatDec("0,000", iCasasVlr, True)
            SubstituicaoTextBox.Text = objAUX.FormatDec("0,000", iCasasVlr, True)
            VlrTotalLabel.Text = objAUX.FormatDec("0,000", iCasasVlr, True)
            PercTextBox.Text = objAUX.FormatDec("0,000", iCasasVlr, True)
            EstLabel.Text = objAUX.FormatDec("0,000", iCasasQtd, True)
            EmbLabel.Text = objAUX.FormatDec("0,000", iCasasQtd, True)

            ProdutoNotaDataGridView.Rows.Clear()

            ' With bF7 False only the action buttons are switched off; F9 still ends up enabled,
            ' and the header fields keep their current state.
            Habilita(False, False)

            RelacionadoTextBox.Select()

            ' Encontrou changes these totals by adding and subtracting deltas, so they must start
            ' at zero whenever the grid is cleared. _iSeq of -1 stands for no current line.
            _dDigitado = 0
            _bCalc = False
            _exitByF9 = False
            _bF8 = False
            _f2Active = False
            _hasSelection = False
            _liquidAdjusted = False
            _bRec = False
            _iSeq = -1
            _quantity = 0
            _dItens = 0
            _drNota = Nothing

            'Limpa Dados De Transportes

            RazaoTransTextBox.Text = String.Empty
            PlacaTextBox.Text = String.Empty
            UfVeiculoComboBox.Text = String.Empty
            CnpjCpfTransTextBox.Text = String.Empty
            EndTransTextBox.Text = String.Empty
            MunTransTextBox.Text = String.Empty
            UfEndComboBox.Text = String.Empty
            InscricaoTransTextBox.Text = String.Empty
            QtdeTextBox.Text = String.Empty
            EspecieTextBox.Text = String.Empty
            MarcaTextBox.Text = String.Empty
            NumeroTextBox.Text = String.Empty
            PesoLiquidoTextBox.Text = objAUX.FormatDec("0,000", iCasasQtd, True)
            PesoBrutoTextBox.Text = objAUX.FormatDec("0,000", iCasasQtd, True)
            ModTransTextBox.Text = String.Empty
            FreteTransTextBox.Text = objAUX.FormatDec("0,000", iCasasVlr, True)

            'Limpa Dados Adicionais

            DadosTextBox.Text = String.Empty

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Inicia Tela", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' bStatus switches the item-entry buttons and fields. bF7 additionally switches the header
    ''' fields to the opposite state, so when item entry is on the header is locked, and the
    ''' reverse.
    ''' </summary>
    Private Sub Habilita(ByVal bStatus As Boolean, ByVal bF7 As Boolean)
        Try

            ' F2 stays disabled for client or store operations regardless of bStatus.
            If ClienteRadioButton.Checked = True Or LojaRadioButton.Checked = True Then
                F2AlternaButton.Enabled = False
            Else
                F2AlternaButton.Enabled = bStatus
            End If

            F3PesquisaButton.Enabled = bStatus
            F4InserirButton.Enabled = bStatus
            F7DadosButton.Enabled = bStatus
            F8AlteraButton.Enabled = bStatus
            F9SairButton.Enabled = bStatus
            F12ConfirmaButton.Enabled = bStatus
            DscProdutoTextBox.Enabled = bStatus
            RecebidoTextBox.Enabled = bStatus
            ' Because of this line, F9 is enabled after every call, even when bStatus is False, so
            ' the form can always be left.
            If Not F9SairButton.Enabled Then F9SairButton.Enabled = True

            If bF7 Then
                RelacionadoTextBox.Enabled = Not bStatus
                TaxIdBox.Enabled = Not bStatus
                CfopTextBox.Enabled = Not bStatus
                InscricaoTextBox.Enabled = Not bStatus
                SerieTextBox.Enabled = Not bStatus
                ModeloTextBox.Enabled = Not bStatus
                UFComboBox.Enabled = Not bStatus
                DataMaskedTextBox.Enabled = Not bStatus
                EmissaoMaskedTextBox.Enabled = Not bStatus
                NotaTextBox.Enabled = Not bStatus
                VlrBrutoTextBox.Enabled = Not bStatus
                VlrDescTextBox.Enabled = Not bStatus
                VlrRepasseTextBox.Enabled = Not bStatus
                VlrLiquidoTextBox.Enabled = Not bStatus
                DescGeralTextBox.Enabled = Not bStatus
                RetidoTextBox.Enabled = Not bStatus
                VlrSubsTextBox.Enabled = Not bStatus
                SubstituidoTextBox.Enabled = Not bStatus
                VlrIPITextBox.Enabled = Not bStatus
                ModeloFreteTextBox.Enabled = Not bStatus
                FreteNotaTextBox.Enabled = Not bStatus
                VlrOutrosTextBox.Enabled = Not bStatus
                DanfeTextBox.Enabled = Not bStatus

                ' The relation field and the entry/exit direction radio buttons are opened only
                ' for a new note, and the direction buttons never for a store transfer.
                If _bNovo Then

                    RelacionadoTextBox.Enabled = Not bStatus
                    If Not LojaRadioButton.Checked Then
                        SaidaContaRadioButton.Enabled = Not bStatus
                        EntradaRadioButton.Enabled = Not bStatus
                    End If
                End If

            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Limpatela", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Zeroes only the tax and value fields of the product panel. Quantity, description and the
    ''' grid are left as they are.
    ''' </summary>
    Private Sub LimpaInfo()
        Try

            BaseTextBox.Text = objAUX.FormatDec("0", iCasasVlr, True)
            PercTextBox.Text = objAUX.FormatDec("0", iCasasVlr, True)
            IPITextBox.Text = objAUX.FormatDec("0", iCasasVlr, True)
            OutrosTextBox.Text = objAUX.FormatDec("0", iCasasVlr, True)
            IsentoTextBox.Text = objAUX.FormatDec("0", iCasasVlr, True)
            SubstituicaoTextBox.Text = objAUX.FormatDec("0", iCasasVlr, True)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaInfo", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Function InserirNota() As Boolean

        Dim sData As String = String.Empty
        Dim sSql As String = String.Empty
        Dim sErro As String = String.Empty

        Try
            InserirNota = False
            ' Combines the typed date with the current time of day.
            sData = _oData.CToS(DataMaskedTextBox.Text) & " " & _oData.DToHS(Date.Now)

            ' Any earlier alert window is closed before a new one is created. The Finally block
            ' closes this one on every path, including the early exit on empty SQL and any
            ' exception.
            Call FechaShow(_oMsg)
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Gravando Arquivo de Nota ..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Show(Me)
            _oMsg.Refresh()


            sSql = CommandSped.InserirNota

            ' An empty command text from CommandSped counts as a failure and nothing is executed.
            If sSql = String.Empty Then
                InserirNota = False
                Exit Function
            End If

            ' The product lines are handled by AddProdNota before the command text is set from
            ' sSql and executed.
            Call AddProdNota(sSql)

            _oComando.CommandText = sSql
            ' The return value is simply the outcome of the generic non-query call.
            If _adoSql.GenericExecSqlNonQuery(_oComando, False, False, True, True) Then
                InserirNota = True
            Else
                InserirNota = False
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro InserirNota", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            InserirNota = False
        Finally
            Call FechaShow(_oMsg)
        End Try

    End Function

    ''' <summary>
    ''' Looks up _drProduto in the item grid by code. On a match it applies the typed quantity to
    ''' that line and recomputes the line's values and taxes. iPosicao returns the matched row, -1
    ''' when the code is absent. Returns False when the code is absent, when the XML path finds no
    ''' line with that CFOP, or when the user opts for a new CFOP line.
    ''' </summary>
    Private Function Encontrou(ByRef dqtd As Decimal, ByRef iPosicao As Integer, ByVal bXml As Boolean, ByVal sCfop As String) As Boolean

        Dim dRetido As Decimal = 0
        Dim dVlrPro As Decimal = 0
        Dim oTxtProduto As New TextBox
        Dim dtGrade As New DataTable
        Dim DrGrade As DataRow = Nothing
        Dim iLin As Integer = -1

        Try

            ' These outputs are reset first, so a caller sees "not found" and no CFOP request when
            ' no row matches.
            iPosicao = -1

            _bCfop = False

            Encontrou = False

            If ProdutoNotaDataGridView.RowCount > 0 Then

                For ii = 0 To ProdutoNotaDataGridView.RowCount - 1

                    If Trim(_drProduto.Item("COD_PRODUTO")) = Trim(ProdutoNotaDataGridView.Rows(ii).Cells("CODIGO").Value) Then

                        iPosicao = ii

                        ' For XML input a line matches only when the CFOP is equal too. A
                        ' same-code line with another CFOP is skipped, and the search continues.
                        If bXml Then

                            If sCfop = Trim(ProdutoNotaDataGridView.Rows(ii).Cells("CFOP").Value) Then
                                Encontrou = True
                                Exit Function
                            End If

                            Continue For

                        Else

                            ' Converts comma-decimal text to a number: "1.234,5" loses its
                            ' thousands dots and becomes "1234.5", which is 1234.5. The question
                            ' is asked only when both the typed and the already received
                            ' quantities are positive.
                            If Val(RecebidoTextBox.Text.Replace(".", "").Replace(",", ".")) > 0 AndAlso ProdutoNotaDataGridView.Rows(ii).Cells("RECEBIDO").Value > 0 Then

                                Dim sMens = String.Concat(Space(15), "Produto Já Informado !", vbCrLf,
                                                    " Adicionar  Registro Com CFOP  Diferente ?")

                                If MessageBox.Show(sMens, "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then

                                    _frmCfop = New FormCfop001

                                    _frmCfop.ShowDialog()

                                    If Trim(_frmCfop.CfopTextBox.Text) <> String.Empty Then
                                        ' _bCfop becomes True when VerificaCfopB returns False for
                                        ' the chosen CFOP. The loop then ends with Encontrou False
                                        ' and iPosicao set, so the caller can add a separate line.
                                        _bCfop = Not VerificaCfopB(Trim(_drProduto.Item("cod_produto")),
                                                                       Trim(_frmCfop.CfopTextBox.Text), -1)
                                    End If

                                End If
                            End If

                            If _bCfop Then Exit For

                        End If

                        ' Collects every grid line with this product code (this line and any later
                        ' ones). When there is more than one, the user chooses which CFOP line
                        ' receives the change.
                        If dtGrade.Columns.Count = 0 Then

                            With dtGrade.Columns
                                .Add("DSC_PRODUTO")
                                .Add("CFOP")
                                .Add("CODIGO")
                            End With

                        End If

                        dtGrade.Rows.Add(ProdutoNotaDataGridView.Rows(ii).Cells("DESCRICAO").Value, ProdutoNotaDataGridView.Rows(ii).Cells("CFOP").Value,
                                         ProdutoNotaDataGridView.Rows(ii).Cells("CODIGO").Value)

                        For ik = ii + 1 To ProdutoNotaDataGridView.RowCount - 1
                            If Trim(_drProduto.Item("cod_produto")) = Trim(ProdutoNotaDataGridView.Rows(ik).Cells("CODIGO").Value) Then
                                dtGrade.Rows.Add(ProdutoNotaDataGridView.Rows(ik).Cells("DESCRICAO").Value, ProdutoNotaDataGridView.Rows(ik).Cells("CFOP").Value,
                                                                             ProdutoNotaDataGridView.Rows(ik).Cells("CODIGO").Value)
                            End If
                        Next

                        If Val(RecebidoTextBox.Text.Replace(".", "").Replace(",", ".")) > 0 Then

                            If dtGrade.Rows.Count > 1 Then

                                _oBrowser = New Almevik.FormbrowsePrd

                                DrGrade = _oBrowser.BrowseTable(dtGrade, "Produto", "X", False, False, False, True, True, False, False)

                                If Not DrGrade Is Nothing Then

                                    For jj = 0 To ProdutoNotaDataGridView.Rows.Count - 1
                                        If Trim(DrGrade.Item("CODIGO")) = Trim(ProdutoNotaDataGridView.Rows(jj).Cells("CODIGO").Value) Then
                                            If Trim(DrGrade.Item("CFOP")) = Trim(ProdutoNotaDataGridView.Rows(jj).Cells("CFOP").Value) Then

                                                ' Redirects the outer loop index to the chosen line.
                                                ' All updates below then target that row, and Exit
                                                ' For at the end stops the scan.
                                                ii = jj

                                                Exit For

                                            End If
                                        End If
                                    Next

                                End If

                            End If

                            ' The line's previous net value is kept so that only the difference is
                            ' added to _dDigitado.
                            dRetido = ProdutoNotaDataGridView.Rows(ii).Cells("LIQUIDO").Value

                            ' A line that had no received quantity now starts counting toward
                            ' _dItens.
                            If ProdutoNotaDataGridView.Rows(ii).Cells("RECEBIDO").Value = 0 Then _dItens += 1

                            ' Adds the typed quantity to what the line already had. For example,
                            ' with RECEBIDO 2, typed 3, UNITARIO 10 and LIQUIDO 20, RECEBIDO
                            ' becomes 5, the value becomes 50, and _dDigitado grows by 30.
                            dVlrPro = Val(RecebidoTextBox.Text.Replace(".", "").Replace(",", ".")) + ProdutoNotaDataGridView.Rows(ii).Cells("RECEBIDO").Value

                            _quantity += Val(RecebidoTextBox.Text.Replace(".", "").Replace(",", "."))

                            oTxtProduto.Text = dVlrPro

                            ' The sum is formatted to iCasasQtd places in a scratch TextBox. The
                            ' formatted text is what goes to dqtd and the grid cell.
                            Auxiliares.FormatVal.Valor(Nothing, oTxtProduto, True, iCasasQtd)

                            dqtd = Convert.ToDecimal(oTxtProduto.Text)

                            ProdutoNotaDataGridView.Rows(ii).Cells("RECEBIDO").Value = Convert.ToDecimal(oTxtProduto.Text)

                            dVlrPro = ProdutoNotaDataGridView.Rows(ii).Cells("RECEBIDO").Value * ProdutoNotaDataGridView.Rows(ii).Cells("UNITARIO").Value

                            dRetido = dVlrPro - dRetido

                            _dDigitado += dRetido

                        Else

                            ' A typed quantity of zero clears the line. Its old net value is
                            ' subtracted from _dDigitado and its old received quantity from
                            ' _quantity, and it stops counting in _dItens.
                            If Val(RecebidoTextBox.Text.Replace(".", "").Replace(",", ".")) = 0 Then

                                If dtGrade.Rows.Count > 1 Then

                                    _oBrowser = New Almevik.FormbrowsePrd

                                    DrGrade = _oBrowser.BrowseTable(dtGrade, "Produto", "X", False, False, False, True, True, False, False)

                                    If Not DrGrade Is Nothing Then

                                        For jj = 0 To ProdutoNotaDataGridView.Rows.Count - 1
                                            If Trim(DrGrade.Item("CODIGO")) = Trim(ProdutoNotaDataGridView.Rows(jj).Cells("CODIGO").Value) Then
                                                If Trim(DrGrade.Item("CFOP")) = Trim(ProdutoNotaDataGridView.Rows(jj).Cells("CFOP").Value) Then

                                                    ii = jj

                                                    Exit For

                                                End If
                                            End If
                                        Next

                                    End If
                                End If

                                dRetido = ProdutoNotaDataGridView.Rows(ii).Cells("LIQUIDO").Value
                                dVlrPro = 0
                                _dItens -= 1
                                _quantity -= ProdutoNotaDataGridView.Rows(ii).Cells("RECEBIDO").Value
                                dqtd = 0
                                ProdutoNotaDataGridView.Rows(ii).Cells("RECEBIDO").Value = Convert.ToDecimal(objAUX.FormatDec("0,000", iCasasQtd, True))
                                ProdutoNotaDataGridView.Rows(ii).Cells("VALOR").Value = Convert.ToDecimal(objAUX.FormatDec("0,000", iCasasVlr, True))
                                ProdutoNotaDataGridView.Rows(ii).Cells("ICMS").Value = Convert.ToDecimal(objAUX.FormatDec("0,000", iCasasVlr, True))
                                ProdutoNotaDataGridView.Rows(ii).Cells("IPI").Value = Convert.ToDecimal(objAUX.FormatDec("0,000", iCasasVlr, True))
                                ProdutoNotaDataGridView.Rows(ii).Cells("LIQUIDO").Value = Convert.ToDecimal(objAUX.FormatDec("0,000", iCasasVlr, True))
                                _dDigitado -= dRetido

                            End If

                        End If
                        ' Taxes are recalculated only for a positive value on a line marked "T".
                        ' For example, a value of 50 with TRIBUTACAO 18 gives an ICMS of 9. These
                        ' amounts are rounded to 3 places rather than iCasasVlr.
                        If dVlrPro > 0 Then
                            If ProdutoNotaDataGridView.Rows(ii).Cells("TRIBUTADO").Value = "T" Then

                                dRetido = dVlrPro * ProdutoNotaDataGridView.Rows(ii).Cells("TRIBUTACAO").Value / 100

                                ProdutoNotaDataGridView.Rows(ii).Cells("ICMS").Value = Convert.ToDecimal(objAUX.FormatDec(dRetido, 3, True))

                                dRetido = dVlrPro * ProdutoNotaDataGridView.Rows(ii).Cells("PIPI").Value / 100

                                ProdutoNotaDataGridView.Rows(ii).Cells("IPI").Value = Convert.ToDecimal(objAUX.FormatDec(dRetido, 3, True))

                                ' Substitution uses the note-wide percentage, and only while the
                                ' line has a received quantity.
                                If _strNota.dPerSubs > 0 And ProdutoNotaDataGridView.Rows(ii).Cells("RECEBIDO").Value > 0 Then

                                    dRetido = dVlrPro * _strNota.dPerSubs / 100

                                    ProdutoNotaDataGridView.Rows(ii).Cells("SUBSTITUICAO").Value = Convert.ToDecimal(objAUX.FormatDec(dRetido, 3, True))

                                End If
                            End If

                            ProdutoNotaDataGridView.Rows(ii).Cells("VALOR").Value = Convert.ToDecimal(objAUX.FormatDec(dVlrPro, iCasasVlr, True))

                        End If

                        ' LIQUIDO is set for every matched row, including the cleared case, where
                        ' it is 0. The next call uses it as the old value when computing the
                        ' difference.
                        ProdutoNotaDataGridView.Rows(ii).Cells("LIQUIDO").Value = Convert.ToDecimal(objAUX.FormatDec(dVlrPro, iCasasVlr, True))

                        ProdutoNotaDataGridView.Rows(ii).Cells("ESTOQUE").Value = _drProduto.Item("QTA_ESTOQUE")

                        ProdutoNotaDataGridView.Rows(ii).Cells("PMU").Value = _drProduto.Item("VALOR_PMU")

                        ProdutoNotaDataGridView.Rows(ii).Cells("VENDA").Value = _drProduto.Item("VALOR_VENDA")

                        ' Replaces the IPI amount computed above with the product's own IPI value.
                        ProdutoNotaDataGridView.Rows(ii).Cells("IPI").Value = Convert.ToDecimal(objAUX.FormatDec(_drProduto.Item("VALOR_IPI"), iCasasVlr, True))

                        ProdutoNotaDataGridView.Rows(ii).Cells("EMBALAGEM").Value = _drProduto.Item("QTA_EMBALAGEM")

                        ProdutoNotaDataGridView.Rows(ii).Cells("ALTERNATIVO").Value = _drProduto.Item("COD_ALTERNATIVO").ToString

                        Encontrou = True

                        iLin = ii

                        ' The grid row is handed to AtualizaGridNota only after all of its cells
                        ' have been updated.
                        Call AtualizaGridNota(iLin)

                        Exit For

                    End If

                Next

            End If

        Catch ex As Exception
            ' On an exception the result is False, but iPosicao may already hold the index of a
            ' matched row.
            Encontrou = False
            MessageBox.Show(Me, ex.Message, "Erro Encontrou", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Function


#End Region

#Region "Funcoes"


#End Region

End Class
