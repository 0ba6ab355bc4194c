' Drives keyboard entry on the fiscal note form: pressing Enter in any listed field moves focus to
' the next field in a fixed chain, and some fields also do work before moving. The product field
' runs a product query and loads the chosen row into _drProduto. The quantity field then adds that
' product to the grid through PreencherGrid. The related-party field loads _drRelacionado, looks
' up an interstate ICMS row into _drIcmsMov, and sets _relatedCode, which later product searches
' pass to CommandSped.SelectProduto. All queries share _oComando and _adoSql, so each branch
' resets CommandText and Parameters before reading.
Imports Almevik
Imports Almevik.ProPublicas
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Conexao

Partial Public Class FormSped001

    ''' <summary>
    ''' One handler serves every listed control. It branches on the sender's name, so a renamed
    ''' control needs its Case string changed too, or Enter stops advancing from it.
    ''' </summary>
    Private Sub Enter_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles ModTransTextBox.KeyDown, FreteTransTextBox.KeyDown, PesoBrutoTextBox.KeyDown,
                PesoLiquidoTextBox.KeyDown, NumeroTextBox.KeyDown, MarcaTextBox.KeyDown, EspecieTextBox.KeyDown,
                RazaoTransTextBox.KeyDown, QtdeTextBox.KeyDown, PlacaTextBox.KeyDown, CnpjCpfTransTextBox.KeyDown,
                DadosTextBox.KeyDown, InscricaoTransTextBox.KeyDown, EndTransTextBox.KeyDown, MunTransTextBox.KeyDown,
                UfVeiculoComboBox.KeyDown, UfEndComboBox.KeyDown, CfopTextBox.KeyDown, ModeloFreteTextBox.KeyDown,
                FreteNotaTextBox.KeyDown, VlrIPITextBox.KeyDown, VlrOutrosTextBox.KeyDown, VlrLiquidoTextBox.KeyDown,
                VlrRepasseTextBox.KeyDown, VlrBrutoTextBox.KeyDown, VlrSubsTextBox.KeyDown, DescGeralTextBox.KeyDown,
                RetidoTextBox.KeyDown, NotaTextBox.KeyDown, ModeloTextBox.KeyDown, SerieTextBox.KeyDown,
                InscricaoTextBox.KeyDown, TaxIdBox.KeyDown, RelacionadoTextBox.KeyDown, RecebidoTextBox.KeyDown,
                DscProdutoTextBox.KeyDown, SubstituidoTextBox.KeyDown, VlrDescTextBox.KeyDown,
                EmissaoMaskedTextBox.KeyDown, DataMaskedTextBox.KeyDown, UFComboBox.KeyDown, DanfeTextBox.KeyDown

        Dim oDt As New DataTable
        Dim bTemIcmsMov As Boolean = False
        ' Starts at zero and is not changed here before it is passed to PreencherGrid in the
        ' quantity branch.
        Dim dSoma As New Decimal()
        dSoma = 0
        Dim oTipoRel As New String(String.Empty)
        Dim sTipo As New String(String.Empty)
        Dim oAux As New Auxiliar

        Try
            ' Key value 13 is Enter; every other key passes through untouched and is not
            ' suppressed.
            If e.KeyValue = 13 Then

                ' Both the sender name and the Case labels are upper-case, so the match does not
                ' depend on how the control names are capitalised.
                Select Case sender.Name.ToString.ToUpper
                    Case "CFOPTEXTBOX"
                        If CfopTextBox.Text = String.Empty Then

                            ' The default is written before the question is asked, so answering No
                            ' still leaves 1102 in the field and only puts focus back on it.
                            CfopTextBox.Text = "1102"

                            If MessageBox.Show(Me, "Confirma CFOP 1102 para Geração do Sintegra ?", "Atenção",
                                               MessageBoxButtons.YesNo, MessageBoxIcon.Information,
                                               MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then

                                CfopTextBox.Select()
                                ' Exit Select jumps to the SuppressKeyPress line, so the Enter is
                                ' still swallowed.
                                Exit Select
                            Else
                                MessageBox.Show(Me,
                                                "Certifique-se Que o CFOP Informado Está Cadastrado Para Todos os Produtos da Nota !",
                                                "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                                ' When the series field is disabled, focus stays where it is.
                                If SerieTextBox.Enabled = True Then SerieTextBox.Select()
                                Exit Select
                            End If
                        Else
                            MessageBox.Show(Me,
                                            "Certifique-se Que o CFOP Informado Está Cadastrado Para Todos os Produtos da Nota !",
                                            "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                            If SerieTextBox.Enabled = True Then SerieTextBox.Select()

                        End If
                    Case "CNPJCPFTRANSTEXTBOX"
                        EndTransTextBox.Select()

                    Case "TAXIDBOX"
                        ' The state registration field is skipped as a target when it is disabled.
                        If InscricaoTextBox.Enabled Then InscricaoTextBox.Select()
                    Case "DADOSTEXTBOX"
                        F6Button.Select()
                    Case "DANFETEXTBOX"
                        ' With the insert button disabled, the form is switched into item entry:
                        ' fields are enabled, the related field and radio buttons are locked, and
                        ' focus goes to the product description. Otherwise focus goes to
                        ' F7DadosButton.
                        If F4InserirButton.Enabled = False Then
                            Habilita(True, True)

                            RelacionadoTextBox.Enabled = False
                            AtivaRadion(False)

                            DscProdutoTextBox.Select()
                        Else
                            F7DadosButton.Select()
                        End If

                    Case "DATAMASKEDTEXTBOX"
                        CfopTextBox.Select()

                    Case "DESCGERALTEXTBOX" : RetidoTextBox.Select()

                    Case "DSCPRODUTOTEXTBOX"

                        ' Items can only be added to a new note or to an empty grid. This Exit Sub
                        ' skips SuppressKeyPress, but the Finally block still runs.
                        If ProdutoNotaDataGridView.Rows.Count > 0 Then
                            If Not _bNovo Then
                                MessageBox.Show(Me, "Não é Possivel Adicionar Produto em Uma Nota já Existente !",
                                                "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                DscProdutoTextBox.Text = String.Empty
                                Exit Sub
                            End If
                        End If

                        If VerificaPesquisa(Trim(DscProdutoTextBox.Text)) Then

                            ' The only difference between the two calls is the third argument,
                            ' chosen by _f2Active. Both pass _relatedCode, which the related-party
                            ' branch sets.
                            If Not _f2Active Then

                                _oComando.CommandText = CommandSped.SelectProduto(Publicas.drEmpresa("COD_LOJA"),
                                                                                  DscProdutoTextBox.Text, False, _relatedCode,
                                                                                  "")

                            Else
                                _oComando.CommandText = CommandSped.SelectProduto(Publicas.drEmpresa("COD_LOJA"),
                                                                                  DscProdutoTextBox.Text, True, _relatedCode,
                                                                                  "")

                            End If

                            _oComando.Parameters.Clear()
                            oDt = New DataTable
                            ' Cleared before the query so that a failed or empty search cannot
                            ' leave an older product selected; the Nothing check further down
                            ' depends on this.
                            _drProduto = Nothing
                            ' A wait window is shown during the query and closed on each outcome.
                            ' The Finally block closes it again if it is still visible.
                            _oMsg = New FrmShowAlert
                            _oMsg.lblMSG.Text = "Aguarde..."
                            _oMsg.Show(Me)
                            _oMsg.lblMSG.Refresh()
                            _oMsg.Refresh()

                            ' AndAlso means the row count is only read when the query reports
                            ' success.
                            If _adoSql.GenericReadSql(oDt, _oComando, "Produto") AndAlso oDt.Rows.Count > 0 Then

                                If _oMsg.Visible = True Then _oMsg.Close()

                                If oDt.Rows.Count = 1 Then
                                    _drProduto = oDt.Rows(0)
                                ElseIf oDt.Rows.Count > 1 Then
                                    ' With several matches, the user picks one in the browser. The
                                    ' fields below are only filled when a row comes back.
                                    _drProduto = _oBrowser.BrowseTable(oDt, "Produtos", "P")
                                End If

                                ' Called before the description and stock labels are written
                                ' below, so those values are set after it runs.
                                Limpatela()
                            Else
                                If _oMsg.Visible = True Then _oMsg.Close()

                                MessageBox.Show("Produto não Localizado.", "Atenção", MessageBoxButtons.OK,
                                                MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                DscProdutoTextBox.Text = String.Empty
                                DscProdutoTextBox.Select()
                            End If

                            If Not _drProduto Is Nothing Then
                                DscProdutoTextBox.Text = _drProduto("DSC_PRODUTO")

                                ' Stock and package quantities are shown with three decimals.
                                EstLabel.Text = objAUX.FormatDec(_drProduto("QTA_ESTOQUE").ToString, 3)
                                EmbLabel.Text = objAUX.FormatDec(_drProduto("QTA_EMBALAGEM").ToString, 3)

                                RecebidoTextBox.Select()
                            End If
                        End If

                    Case "EMISSAOMASKEDTEXTBOX"
                        If DataMaskedTextBox.Enabled Then

                            ' The masked text with its slashes removed is empty when no digits
                            ' were typed; in that case the company billing date is used as the
                            ' default.
                            If Trim(DataMaskedTextBox.Text.Replace("/", "")) = String.Empty Then
                                DataMaskedTextBox.Text = _oData.DToC(Publicas.drEmpresa("DTA_FATURAMENTO"), True)
                            End If

                            DataMaskedTextBox.Select()
                            DataMaskedTextBox.SelectionStart = 0
                        End If

                    Case "ENDTRANSTEXTBOX" : MunTransTextBox.Select()

                    Case "ESPECIETEXTBOX" : MarcaTextBox.Select()

                    Case "FRETENOTATEXTBOX"

                        ' Same default as for the entry date: an empty emission date takes the
                        ' company billing date before focus moves there.
                        If Trim(EmissaoMaskedTextBox.Text.Replace("/", "")) = String.Empty Then
                            EmissaoMaskedTextBox.Text = _oData.DToC(Publicas.drEmpresa("DTA_FATURAMENTO"), True)
                        End If

                        EmissaoMaskedTextBox.Select()
                        EmissaoMaskedTextBox.SelectionStart = 0
                    Case "FRETETRANSTEXTBOX"
                        DadosTextBox.Select()
                    Case "INSCRICAOTEXTBOX" : VlrBrutoTextBox.Select()
                    Case "INSCRICAOTRANSTEXTBOX" : QtdeTextBox.Select()
                    Case "NOTATEXTBOX"
                        ' Focus stays on the note number until something is typed.
                        If NotaTextBox.Text <> String.Empty Then DanfeTextBox.Select()

                    Case "MARCATEXTBOX" : NumeroTextBox.Select()
                    Case "MODELOTEXTBOX"
                        UFComboBox.Select()
                    Case "MODTRANSTEXTBOX" : FreteTransTextBox.Select()
                    Case "MUNTRANSTEXTBOX" : UfEndComboBox.Select()
                    Case "NUMEROTEXTBOX" : PesoLiquidoTextBox.Select()
                    Case "PESOBRUTOTEXTBOX" : ModTransTextBox.Select()
                    Case "PESOLIQUIDOTEXTBOX" : PesoBrutoTextBox.Select()
                    Case "PLACATEXTBOX" : UfVeiculoComboBox.Select()
                    Case "QTDETEXTBOX" : EspecieTextBox.Select()
                    Case "RAZAOTRANSTEXTBOX" : PlacaTextBox.Select()
                    Case "RECEBIDOTEXTBOX"
                        If Not _drProduto Is Nothing Then

                            ' Text that is not numeric makes Convert.ToDecimal throw, and the
                            ' Catch shows the message. A zero quantity is rejected, and Exit Sub
                            ' keeps the selected product so the user can retype.
                            If Convert.ToDecimal(RecebidoTextBox.Text) = 0 Then
                                MessageBox.Show("É Necessário Informar Quantidade !", "Atenção", MessageBoxButtons.OK,
                                                MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                RecebidoTextBox.Select()
                                RecebidoTextBox.SelectAll()
                                Exit Sub
                            End If

                            ' The grid is enabled only while PreencherGrid runs and is disabled
                            ' again right after.
                            ProdutoNotaDataGridView.Enabled = True

                            PreencherGrid(dSoma)

                            ProdutoNotaDataGridView.Enabled = False

                        Else
                            MessageBox.Show("É Necessário Selecionar Produto !", "Atenção", MessageBoxButtons.OK,
                                            MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        End If

                        ' The quantity is reset to zero formatted with iCasasQtd decimals. The
                        ' string uses a comma separator, and Convert.ToDecimal parses it with the
                        ' current culture.
                        RecebidoTextBox.Text =
                            Convert.ToDecimal(objAUX.FormatDec("0,000", iCasasQtd))

                        ' Runs whether or not a product was selected; the product is cleared and
                        ' focus returns to the description, ready for the next item.
                        Limpatela()
                        _drProduto = Nothing
                        DscProdutoTextBox.Select()
                    Case "RELACIONADOTEXTBOX"

                        ' Reset before the search so that a failed lookup leaves no ICMS row from
                        ' an earlier related party.
                        _drIcmsMov = Nothing

                        If VerificaPesquisa(Trim(RelacionadoTextBox.Text)) Then
                            _oComando.CommandText = CommandSped.SelectRelaciona(_sTipoRel, Trim(RelacionadoTextBox.Text))
                            _oComando.Parameters.Clear()
                            oDt = New DataTable

                            ' sTipo names the kind of record for the "not found" messages below.
                            Select Case _sTipoRel
                                Case "F" : sTipo = "Fabricante"
                                Case "L" : sTipo = "Loja"
                                Case "C" : sTipo = "Cliente"
                            End Select

                            ' Tax ID and registration are cleared only when the query returns
                            ' rows; a failed search leaves them as they were.
                            If _adoSql.GenericReadSql(oDt, _oComando, "Relacionado") AndAlso oDt.Rows.Count > 0 Then

                                TaxIdBox.Text = String.Empty
                                InscricaoTextBox.Text = String.Empty

                                If oDt.Rows.Count > 1 Then

                                    ' The related type is passed to the browser along with the
                                    ' rows, so the list matches the kind of party being searched.
                                    _drRelacionado = _oBrowser.BrowseTable(oDt, "Relacionado", _sTipoRel)

                                ElseIf oDt.Rows.Count = 1 Then
                                    _drRelacionado = oDt.Rows(0)
                                Else
                                    MessageBox.Show(sTipo & " Não Localizado !", "Atenção", MessageBoxButtons.OK,
                                                    MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                    _drRelacionado = Nothing
                                    RelacionadoTextBox.Text = String.Empty
                                    RelacionadoTextBox.Select()
                                End If
                            Else
                                MessageBox.Show(sTipo & " Não Localizado !", "Atenção", MessageBoxButtons.OK,
                                                MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                _drRelacionado = Nothing
                                RelacionadoTextBox.Text = String.Empty
                                RelacionadoTextBox.Select()
                            End If

                            If Not _drRelacionado Is Nothing Then
                                _drIcmsMov = Nothing

                                If Not Publicas.drEmpresa Is Nothing Then
                                    ' Only the company UF is upper-cased. A related UF stored in
                                    ' lowercase therefore counts as different and triggers the
                                    ' interstate lookup.
                                    If Trim(_drRelacionado("UF").ToString) <>
                                       Trim(Publicas.drEmpresa("UF").ToString.ToUpper) Then
                                        _oComando.CommandText = Almevik.StringConexao.Inter_Estadual
                                        Dim param = _oComando.Parameters
                                        param.Clear()
                                        param.AddWithValue("@CODLOJA", _sCodLoja)
                                        param.AddWithValue("@CODINTERESTADUAL",
                                                           Trim(_drRelacionado("UF").ToString))
                                        ' If neither radio button is checked, no
                                        ' @FLAGINTERESTADUAL parameter is added to the query.
                                        If EntradaRadioButton.Checked Then
                                            param.AddWithValue("@FLAGINTERESTADUAL", "E")

                                        ElseIf SaidaContaRadioButton.Checked Then
                                            param.AddWithValue("@FLAGINTERESTADUAL", "S")
                                        End If

                                        ' This only drops the local reference; the parameters stay
                                        ' on _oComando for the read below.
                                        param = Nothing
                                        oDt = New DataTable

                                        If _adoSql.GenericReadSql(oDt, _oComando, "ICMS") Then
                                            If oDt.Rows.Count > 0 Then
                                                _drIcmsMov = oDt.Rows(0)
                                            End If
                                        End If

                                        If Not _drIcmsMov Is Nothing Then
                                            ' A rate row with PER_ALIQUOTA above zero suppresses
                                            ' the warning. A missing row or a rate of zero or less
                                            ' sets bTemIcmsMov, and the message below is shown.
                                            If _drIcmsMov("PER_ALIQUOTA") > 0 Then
                                                bTemIcmsMov = False
                                            Else
                                                bTemIcmsMov = True
                                            End If
                                        Else
                                            bTemIcmsMov = True
                                        End If

                                        If bTemIcmsMov Then
                                            MessageBox.Show(
                                                "ICMS de Entrada Para " & _drRelacionado("UF").ToString &
                                                " Não Cadastrada," & vbCrLf & "Sistema Utilizará Aliquota Cadastrada do Produto !",
                                                "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information,
                                                MessageBoxDefaultButton.Button1)
                                        End If
                                    End If
                                End If

                                ' sTipo is reused here: it held the label for messages and now
                                ' holds the key column name for the related type.
                                Select Case _sTipoRel
                                    Case "C" : sTipo = "COD_CLIENTE"
                                    Case "F" : sTipo = "COD_FABRICANTE"
                                    Case "L" : sTipo = "COD_LOJA"
                                End Select

                                ' Stored for the product queries above, which pass it to
                                ' CommandSped.SelectProduto.
                                _relatedCode = _drRelacionado(sTipo).ToString

                                ' The search text is replaced by the found party's trade name, so
                                ' pressing Enter again searches by that name.
                                RelacionadoTextBox.Text = _drRelacionado("DSC_FANTASIA").ToString
                                InscricaoTextBox.Text = _drRelacionado("INSCRICAO_ESTADUAL").ToString
                                TaxIdBox.Text = _drRelacionado("NRO_CNPJ").ToString

                                TaxIdBox.Focus()
                                TaxIdBox.Select()
                            End If
                        End If

                    Case "RETIDOTEXTBOX" : VlrSubsTextBox.Select()
                    Case "SERIETEXTBOX" : ModeloTextBox.Select()
                    Case "SUBSTITUIDOTEXTBOX"
                        VlrOutrosTextBox.Select()
                    Case "UFCOMBOBOX" : NotaTextBox.Select()
                    Case "UFENDCOMBOBOX" : InscricaoTransTextBox.Select()
                    Case "UFVEICULOCOMBOBOX"
                        CnpjCpfTransTextBox.Select()
                    Case "VLRBRUTOTEXTBOX" : VlrDescTextBox.Select()
                    Case "VLRDESCTEXTBOX" : VlrRepasseTextBox.Select()
                    Case "VLRREPASSETEXTBOX" : VlrLiquidoTextBox.Select()
                    Case "VLRLIQUIDOTEXTBOX" : DescGeralTextBox.Select()
                    Case "VLRSUBSTEXTBOX" : SubstituidoTextBox.Select()
                    Case "VLROUTROSTEXTBOX" : VlrIPITextBox.Select()
                    Case "VLRIPITEXTBOX"
                        ModeloFreteTextBox.Select()
                    Case "MODELOFRETETEXTBOX" : FreteNotaTextBox.Select()
                End Select

                ' Swallowing the Enter keeps the control from also processing the key once focus
                ' has been moved.
                e.SuppressKeyPress = True
            End If

        Catch ex As Exception
            ' The sender's name is added to the caption so the message shows which field's branch
            ' failed.
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown" & sender.name, MessageBoxButtons.OK,
                            MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            ' Runs on every exit path, including the Exit Sub branches, so the wait window does
            ' not stay open after an error or an early return.
            If _oMsg.Visible = True Then _oMsg.Close()

        End Try

    End Sub

End Class
