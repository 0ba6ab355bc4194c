' Drives keyboard and validation events for the form that takes in an incoming invoice from a
' manufacturer, its header values and its item lines. One shared KeyDown handler moves focus from
' field to field on Enter. At the supplier and product fields it runs lookups through the shared
' oComando and _adoSql and fills drFabricante, drIcmsEnt and drProduto, which later steps read.
' Entering the received quantity for a selected product calls PreencherGrid, may open the
' lot/expiry dialog, and then clears the product so the next item starts fresh. Grid events block
' edits to fixed columns and record the first taxation edit in sSubs/bSubs. Validated handlers
' format money fields and then recompute the net total with CalcLiquido.
Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik
Imports Auxiliares
Imports Produto_Etiqueta

Partial Public Class FormCpa011
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Dispatch is on the sender's Name in upper case, so a control renamed in the designer falls
    ''' out of its case. Most cases only move focus. The header chain runs Emissao, Data, Serie,
    ''' Modelo, UF, Nota and then the F7 button. The values chain runs Cnpj, Inscricao, VlrBruto,
    ''' VlrDesc, VlrRepasse, VlrLiquido, DescGeral, Retido, VlrSubs, Substituido, VlrOutros, VlrIPI,
    ''' ModeloFrete, FreteNota and wraps back to Emissao.
    ''' </summary>
    Private Sub Enter_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ModeloFreteTextBox.KeyDown, FreteNotaTextBox.KeyDown, _
                                                                                                                    VlrIPITextBox.KeyDown, VlrOutrosTextBox.KeyDown, VlrLiquidoTextBox.KeyDown, VlrRepasseTextBox.KeyDown, VlrBrutoTextBox.KeyDown, _
                                                                                                                    VlrSubsTextBox.KeyDown, DescGeralTextBox.KeyDown, RetidoTextBox.KeyDown, NotaTextBox.KeyDown, ModeloTextBox.KeyDown, _
                                                                                                                    SerieTextBox.KeyDown, InscricaoTextBox.KeyDown, CnpjTextBox.KeyDown, FabricanteTextBox.KeyDown, RecebidoTextBox.KeyDown, _
                                                                                                                    DscProdutoTextBox.KeyDown, SubstituidoTextBox.KeyDown, EmissaoMaskedTextBox.KeyDown, DataMaskedTextBox.KeyDown, UFComboBox.KeyDown, VlrDescTextBox.KeyDown
        ' Serves as the result table for every lookup made during this key press.
        Dim dtGrade As New DataTable
        ' Set when no usable entry-ICMS row exists for the supplier's state; it only controls the
        ' warning message.
        Dim bVldIcms As Boolean = False
        ' Passed to PreencherGrid and read back afterwards. It starts at zero, so the lot dialog
        ' opens only if that call leaves it positive.
        Dim dQtd As Decimal = 0.0
        Try

            ' Returning from inside the Try still runs the Finally block, so FechaShow(oMsg) is
            ' called on every key.
            If e.KeyValue <> Keys.Enter Then
                Return
            End If

            Select Case sender.Name.ToString.ToUpper
                Case "CNPJTEXTBOX"
                    If InscricaoTextBox.Enabled = True Then InscricaoTextBox.Select()
                Case "DATAMASKEDTEXTBOX"
                    SerieTextBox.Select()
                Case "EMISSAOMASKEDTEXTBOX"
                    If DataMaskedTextBox.Enabled = True Then
                        With DataMaskedTextBox
                            ' Slashes are stripped before the empty test because the mask always
                            ' shows them. An untouched date field is prefilled with the store's
                            ' DTA_FATURAMENTO, and the caret goes to the start.
                            If Trim(DataMaskedTextBox.Text.Replace("/", "")) = String.Empty Then DataMaskedTextBox.Text = oData.SToC(Publicas.drEmpresa.Item("DTA_FATURAMENTO"), True)
                            .Select()
                            .SelectionStart = 0
                        End With
                    End If
                Case "FABRICANTETEXTBOX"

                    ' Cleared first so the interstate rate of an earlier supplier cannot carry
                    ' over to this one.
                    drIcmsEnt = Nothing
                    ' VerificaPesquisa decides whether the typed text is worth searching. When it
                    ' is not, nothing is queried and focus stays where it is.
                    If Not CBool(VerificaPesquisa(Trim(FabricanteTextBox.Text))) Then
                        Exit Select
                    End If

                    oComando.CommandText = Almevik.StringConexao.Fabricante(Trim(FabricanteTextBox.Text), "S", "", True, False, False)

                    ' oComando is shared by every lookup in the form, so parameters from an
                    ' earlier query are cleared before this read.
                    oComando.Parameters.Clear()

                    dtGrade = New DataTable
                    ' The lookup counts as found only when the read returns True and at least one
                    ' row came back. Otherwise the else branch below reports the failure and
                    ' empties the field.
                    If _adoSql.GenericReadSql(dtGrade, oComando, "Fabricante", Nothing, True) AndAlso dtGrade.Rows.Count > 0 Then

                        CnpjTextBox.Text = String.Empty
                        InscricaoTextBox.Text = String.Empty

                        ' Several matches open the browser grid, and the row picked there becomes
                        ' drFabricante. The check after the If stops the case if nothing is set.
                        If dtGrade.Rows.Count > 1 Then
                            drFabricante = oBrowser.BrowseTable(dtGrade, "Fabricante", "F", False, False, False, True, True, False, False)
                        Else
                            If dtGrade.Rows.Count = 1 Then
                                drFabricante = dtGrade.Rows(0)
                            Else
                                MessageBox.Show("Fabricante Não Localizado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                drFabricante = Nothing
                                FabricanteTextBox.Text = String.Empty
                                FabricanteTextBox.Select()
                            End If
                        End If
                    Else
                        MessageBox.Show("Fabricante / Loja Não Localizado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        drFabricante = Nothing
                        FabricanteTextBox.Text = String.Empty
                        FabricanteTextBox.Select()
                    End If

                    ' Without a supplier row the fields below would fail on Item access, so the
                    ' case ends here.
                    If drFabricante Is Nothing Then Exit Select

                    If Publicas.drEmpresa IsNot Nothing Then
                        ' The entry-ICMS lookup runs only for interstate purchases. For example, a
                        ' supplier with UF "SP" and a company with UF "MG" differ, so the query
                        ' runs with @CODINTERESTADUAL = "SP" and @FLGINTERESTADUAL = "E".
                        If Trim(drFabricante.Item("UF").ToString) <> Trim(Publicas.drEmpresa.Item("UF").ToString) Then

                            oComando.CommandText = Almevik.StringConexao.Inter_Estadual
                            With oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                                .AddWithValue("@FLGINTERESTADUAL", "E")
                                .AddWithValue("@CODINTERESTADUAL", Trim(drFabricante.Item("UF")))
                            End With

                            If _adoSql.GenericReadSql(dtGrade, oComando, "ICMS", Nothing, True) Then
                                If dtGrade.Rows.Count > 0 Then
                                    drIcmsEnt = dtGrade.Rows(0)
                                End If
                            End If
                            ' The warning is raised both when no row is found and when the row's
                            ' cd_aux1 is empty. In either case the message says the product's own
                            ' rate will be used.
                            If drIcmsEnt IsNot Nothing Then
                                If drIcmsEnt.Item("cd_aux1") = String.Empty Then
                                    bVldIcms = True
                                End If
                            Else
                                If drIcmsEnt Is Nothing Then
                                    bVldIcms = True
                                End If
                            End If

                            If bVldIcms Then
                                MessageBox.Show("ICMS de Entrada Para " & drFabricante.Item("UF").ToString & " Não Cadastrada!" & vbNewLine & _
                                                "Sistema Utilizará Aliquota Cadastrada do Produto", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            End If

                        End If
                    End If

                    ' The typed search text is replaced by the supplier's trade name, and its CNPJ
                    ' and state registration are copied in.
                    FabricanteLabel.Text = "Fabricante"
                    FabricanteTextBox.Text = drFabricante.Item("DSC_FANTASIA").ToString
                    CnpjTextBox.Text = drFabricante.Item("CNPJCPF").ToString
                    InscricaoTextBox.Text = drFabricante.Item("INSCRICAO_ESTADUAL").ToString

                    ' Focus moves to CnpjTextBox, so leaving that box later raises its Validated
                    ' event and runs CNPJ().
                    CnpjTextBox.Focus()
                    CnpjTextBox.Select()

                Case "INSCRICAOTEXTBOX"
                    ' A state registration needs a chosen supplier. With CNPJ empty, the F7 data
                    ' button's click handler runs instead. Exit Sub skips SuppressKeyPress,
                    ' although the Finally block still runs.
                    If CnpjTextBox.Text = String.Empty Then
                        MessageBox.Show("Por Favor Selecione um Fornecedor.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        Call F7DadosButton_Click(sender, New System.EventArgs)
                        Exit Sub
                    End If
                    VlrBrutoTextBox.Select()


                Case "NOTATEXTBOX"
                    F7DadosButton.Select()
                Case "MODELOTEXTBOX"
                    UFComboBox.Select()
                Case "SERIETEXTBOX"
                    ModeloTextBox.Select()
                Case "UFCOMBOBOX"
                    NotaTextBox.Select()
                Case "DSCPRODUTOTEXTBOX"

                    If Not CBool(VerificaPesquisa(Trim(DscProdutoTextBox.Text))) Then
                        Exit Select
                    End If

                    ' _f2Pressed selects the third argument to RecProduto, which changes the query
                    ' built for the same description and _manufacturerCode.
                    If _f2Pressed = False Then
                        oComando.CommandText = CommandManutencao.RecProduto(Publicas.drEmpresa.Item("COD_LOJA"), DscProdutoTextBox.Text, False, _manufacturerCode, "")
                    Else
                        oComando.CommandText = CommandManutencao.RecProduto(Publicas.drEmpresa.Item("COD_LOJA"), DscProdutoTextBox.Text, True, _manufacturerCode, "")
                    End If

                    oComando.Parameters.Clear()
                    dtGrade = New DataTable

                    drProduto = Nothing

                    ' A wait notice stays on screen during the product query. Both branches close
                    ' it, and the Finally block closes it again if the query throws.
                    oMsg = New FrmShowAlert
                    oMsg.lblMSG.Text = "Aguarde..."
                    oMsg.Show(Me)
                    oMsg.lblMSG.Refresh()
                    oMsg.Refresh()

                    If _adoSql.GenericReadSql(dtGrade, oComando, "Produto", Nothing, True) AndAlso dtGrade.Rows.Count > 0 Then
                        Auxiliar.FechaShow(oMsg)

                        If dtGrade.Rows.Count = 1 Then
                            drProduto = dtGrade.Rows(0)
                        Else
                            If dtGrade.Rows.Count > 1 Then
                                drProduto = oBrowser.BrowseTable(dtGrade, "Produtos", "P", False, False, False, True, True, False, False)
                            End If
                        End If

                        ' Limpatela(False) runs after any successful read, before the chosen
                        ' product is written to the screen.
                        Call Limpatela(False)

                    Else
                        Auxiliar.FechaShow(oMsg)
                        MessageBox.Show("Produto não Localizado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        ProdutoTextBox.Text = String.Empty
                        ProdutoTextBox.Select()
                    End If

                    ' A browser closed without a choice leaves drProduto as Nothing, so the fields
                    ' below are skipped.
                    If drProduto Is Nothing Then Exit Select

                    DscProdutoTextBox.Text = drProduto.Item("DSC_PRODUTO")
                    ' Stock and package quantities are shown with three decimals.
                    EstLabel.Text = Publicas.objAUX.FormatDec(drProduto.Item("QTA_ESTOQUE").ToString, 3, True)
                    EmbLabel.Text = Publicas.objAUX.FormatDec(drProduto.Item("QTA_EMBALAGEM").ToString, 3, True)
                    RecebidoTextBox.Select()

                Case "RECEBIDOTEXTBOX"

                    ' The grid is enabled only while PreencherGrid adds the line and is disabled
                    ' again, so the user cannot edit it directly from here.
                    If Not drProduto Is Nothing Then

                        ProdutoNotaDataGridView.Enabled = True
                        Call PreencherGrid(dQtd)
                        ProdutoNotaDataGridView.Enabled = False

                        ' The lot dialog opens when expiry tracking is ticked or the product's
                        ' FLAG_CONTROLE is "S" (a stored "s" also matches, after ToUpper), and
                        ' only if a positive quantity was entered.
                        If (VencimentoCheckBox.Checked OrElse drProduto.Item("FLAG_CONTROLE").ToString.ToUpper = "S") AndAlso dQtd > 0 Then

                            oVenc = New Almevik.FormPrVcto

                            If drProduto.Item("FLAG_CONTROLE").ToString.ToUpper = "S" Then
                                oVenc.bPsicotropico = True
                            End If

                            oVenc.sCodProd = drProduto.Item("COD_PRODUTO")
                            ' CInt rounds to even. A quantity of 2.5 reaches the dialog as 2, and
                            ' 3.5 reaches it as 4.
                            oVenc.dQtd = CInt(dQtd)
                            oVenc.dsLote = dsLote

                            oVenc.ShowDialog()

                            ' The lots are taken from oVenc.dtLote before Dispose, because that
                            ' table belongs to the dialog instance.
                            Call AdicionaLote(oVenc.dtLote, False, "", "")
                            oVenc.Dispose()

                        End If

                    Else
                        MessageBox.Show("Por Favor Selecione um Produto.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End If

                    ' The quantity is reset to a zero formatted with iCasasQtd decimals, whether
                    ' or not a product was selected.
                    RecebidoTextBox.Text = Convert.ToDecimal(Publicas.objAUX.FormatDec("0,000", ProPublicas.iCasasQtd, True))

                    Call Limpatela(False)

                    ' drProduto is cleared so another Enter on the quantity without a new lookup
                    ' shows the select-a-product message instead of adding the item again.
                    drProduto = Nothing
                    DscProdutoTextBox.Select()

                Case "VLRBRUTOTEXTBOX"
                    VlrDescTextBox.Select()
                Case "VLRDESCTEXTBOX"
                    VlrRepasseTextBox.Select()
                Case "VLRREPASSETEXTBOX"
                    VlrLiquidoTextBox.Select()
                Case "VLRLIQUIDOTEXTBOX"
                    DescGeralTextBox.Select()
                Case "DESCGERALTEXTBOX"
                    RetidoTextBox.Select()
                Case "RETIDOTEXTBOX"
                    VlrSubsTextBox.Select()
                Case "VLRSUBSTEXTBOX"
                    SubstituidoTextBox.Select()
                Case "SUBSTITUIDOTEXTBOX"
                    VlrOutrosTextBox.Select()
                Case "VLROUTROSTEXTBOX"
                    VlrIPITextBox.Select()
                Case "VLRIPITEXTBOX"
                    ModeloFreteTextBox.Select()
                Case "MODELOFRETETEXTBOX"
                    FreteNotaTextBox.Select()
                Case "FRETENOTATEXTBOX"
                    ' The last value field loops focus back to the emission date and fills it the
                    ' same way as the date case above.
                    With EmissaoMaskedTextBox
                        If Trim(EmissaoMaskedTextBox.Text.Replace("/", "")) = String.Empty Then EmissaoMaskedTextBox.Text = oData.SToC(Publicas.drEmpresa.Item("DTA_FATURAMENTO"), True)
                        .Select()
                        .SelectionStart = 0
                    End With

            End Select

            ' Reached after every handled case, including those left by Exit Select. It stops the
            ' Enter key from passing on to the control as a key press.
            e.SuppressKeyPress = True

        Catch myException As Exception
            ' The caption includes the sender's name, which tells which field's Enter raised the
            ' error.
            MessageBox.Show(myException.Message, "Erro Enter_KeyDown Rec001 " & sender.name, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            Auxiliar.FechaShow(oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Only digits and control characters such as Backspace get through. Any other character is
    ''' marked handled and is never inserted.
    ''' </summary>
    Private Sub ModeloTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ModeloTextBox.KeyPress
        Try
            If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        Catch myException As Exception
            MessageBox.Show(myException.Message, "Erro ModeloTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Code, description, received quantity and order columns can never be edited in the grid.
    ''' </summary>
    Private Sub ProdutoNotaDataGridView_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles ProdutoNotaDataGridView.CellBeginEdit
        Try

            If e.ColumnIndex = Coluns.CODIGO OrElse e.ColumnIndex = Coluns.DESCRICAO OrElse e.ColumnIndex = Coluns.RECEBIDO OrElse e.ColumnIndex = Coluns.ORDEM Then
                e.Cancel = True
            Else
                ' Only the first TRIBUTADO edit is recorded, as "row;old value;". For example, row
                ' 3 holding X gives "3;X;". While bSubs stays True, later edits leave sSubs
                ' unchanged.
                If e.ColumnIndex = Coluns.TRIBUTADO AndAlso bSubs = False Then
                    sSubs = CStr(e.RowIndex) & ";" & ProdutoNotaDataGridView.Rows(e.RowIndex).Cells("TRIBUTADO").Value & ";"
                    bSubs = True
                End If
            End If
        Catch myException As Exception
            MessageBox.Show(myException.Message, "Erro ProdutoNotaDataGridView_CellBeginEdit", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Only ComboBox editors are adjusted here. Every other cell editor passes through untouched.
    ''' </summary>
    Private Sub ProdutoNotaDataGridView_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles ProdutoNotaDataGridView.EditingControlShowing
        Try
            ' Mono opens the taxation box of a list-bound column on its first (empty) item instead
            ' of the cell's value, which leaving the cell would then keep.
            If TypeOf e.Control Is ComboBox Then CType(e.Control, ComboBox).SelectedItem = ProdutoNotaDataGridView.CurrentCell.Value
        Catch myException As Exception
            MessageBox.Show(myException.Message, "Erro ProdutoNotaDataGridView_EditingControlShowing", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Marking Enter as handled stops the grid from processing that character as input.
    ''' </summary>
    Private Sub ProdutoNotaDataGridView_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ProdutoNotaDataGridView.KeyPress
        Try
            If e.KeyChar = ChrW(Keys.Enter) Then
                e.Handled = True
            End If
        Catch myException As Exception
            MessageBox.Show(myException.Message, "Erro ProdutoNotaDataGridView_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Validated fires only after the box's validation passes, so CNPJ() runs each time focus
    ''' leaves a validated CNPJ field.
    ''' </summary>
    Private Sub CnpjTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles CnpjTextBox.Validated
        Try

            Call CNPJ()

        Catch myException As Exception
            MessageBox.Show(myException.Message, "Erro CnpjTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Each money field is reformatted to iCasasVlr decimals first, and CalcLiquido then recomputes
    ''' from the formatted text. The Case list matches the Handles list one to one.
    ''' </summary>
    Private Sub Validacao(ByVal sender As Object, ByVal e As System.EventArgs) Handles DescGeralTextBox.Validated, FreteNotaTextBox.Validated, VlrBrutoTextBox.Validated, VlrDescTextBox.Validated, VlrIPITextBox.Validated, VlrLiquidoTextBox.Validated, VlrOutrosTextBox.Validated, VlrRepasseTextBox.Validated, VlrSubsTextBox.Validated, SubstituidoTextBox.Validated, RetidoTextBox.Validated
        Dim bCalc As Boolean = True
        Dim oTxt As New TextBox
        Try
            Select Case sender.name.ToUpper
                Case "VLRBRUTOTEXTBOX"
                    FormatVal.Valor(Nothing, VlrBrutoTextBox, True, ProPublicas.iCasasVlr)
                Case "VLRDESCTEXTBOX"
                    FormatVal.Valor(Nothing, VlrDescTextBox, True, ProPublicas.iCasasVlr)
                Case "VLRREPASSETEXTBOX"
                    FormatVal.Valor(Nothing, VlrRepasseTextBox, True, ProPublicas.iCasasVlr)
                Case "VLRLIQUIDOTEXTBOX"
                    FormatVal.Valor(Nothing, VlrLiquidoTextBox, True, ProPublicas.iCasasVlr)
                Case "DESCGERALTEXTBOX"
                    FormatVal.Valor(Nothing, DescGeralTextBox, True, ProPublicas.iCasasVlr)
                Case "VLRSUBSTEXTBOX"
                    FormatVal.Valor(Nothing, VlrSubsTextBox, True, ProPublicas.iCasasVlr)
                Case "SUBSTITUIDOTEXTBOX"
                    FormatVal.Valor(Nothing, SubstituidoTextBox, True, ProPublicas.iCasasVlr)
                Case "VLROUTROSTEXTBOX"
                    FormatVal.Valor(Nothing, VlrOutrosTextBox, True, ProPublicas.iCasasVlr)
                Case "VLRIPITEXTBOX"
                    FormatVal.Valor(Nothing, VlrIPITextBox, True, ProPublicas.iCasasVlr)
                Case "FRETENOTATEXTBOX"
                    FormatVal.Valor(Nothing, FreteNotaTextBox, True, ProPublicas.iCasasVlr)
                Case "RETIDOTEXTBOX"
                    FormatVal.Valor(Nothing, RetidoTextBox, True, ProPublicas.iCasasVlr)
            End Select

            If bCalc Then CalcLiquido()

        Catch myException As Exception
            MessageBox.Show(myException.Message, "Erro Validação", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

End Class
