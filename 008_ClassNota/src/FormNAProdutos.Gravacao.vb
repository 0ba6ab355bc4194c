' Saves a single invoice item in the product-entry form and loads the form from database rows.
' Item data lives in the shared array _oProdutos, and _iPosProduto picks the item being edited; a
' negative index or an empty array means a new item is appended. ButtonF12_Click validates the
' fields, may offer to copy a changed CFOP or CST to every item, writes the controls into the
' item, calls GravarImposto, and then calls AlterarCSTs for the bulk CST change.
' AtualizarDadosTela stores a text snapshot of the controls in sGuardaDados, and Alterou later
' compares a fresh snapshot against it, so the snapshot must be taken first. AtualizarTelaProdutos
' fills the controls and sets sinfAdProd, which the save step copies into infAdProd.
Imports Almevik.ProPublicas
Imports Auxiliares.Publicas
Imports ClassNota.NFeSefaz

Partial Public Class FormNAProdutos
    Inherits Form


    ''' <summary>
    ''' Disables the button for the whole save. It is re-enabled only when validation fails or an
    ''' exception is caught; on success it stays disabled and the form returns DialogResult.Yes.
    ''' </summary>
    Private Sub ButtonF12_Click(sender As Object, e As EventArgs) Handles ButtonF12.Click
        Try
            ' A click that arrives while the button is already disabled does nothing.
            If ButtonF12.Enabled Then
                ButtonF12.Enabled = False

                ' The tab to select defaults to the product page. Only a failing tax-situation
                ' check that is also the first failure switches it to the taxes page.
                Dim oFirstControlGlobal As Control = TabPageProduto
                Dim sAlerta As String = ""
                Dim oFirstControl As Control = Nothing
                Dim sCSTs As String = ""

                'Faz Validações
                If TextBoxxProd.Text = String.Empty Then
                    ' Each failed check adds its message on a new line, and only the first failing
                    ' control is kept for focus. For example, an empty description and an empty
                    ' code give two lines, and focus goes to TextBoxxProd.
                    sAlerta &= If(sAlerta <> String.Empty, vbCrLf, "") & "Descrição Inválida"
                    oFirstControl = If(oFirstControl Is Nothing, TextBoxxProd, oFirstControl)
                End If

                If TextBoxcProd.Text = String.Empty Then
                    sAlerta &= If(sAlerta <> String.Empty, vbCrLf, "") & "Código Inválido"
                    oFirstControl = If(oFirstControl Is Nothing, TextBoxcProd, oFirstControl)
                End If

                'Testa CFOP
                If TextBoxCFOP.Text = String.Empty Then
                    sAlerta &= If(sAlerta <> String.Empty, vbCrLf, "") & "CFOP Inválido"
                    oFirstControl = If(oFirstControl Is Nothing, TextBoxCFOP, oFirstControl)
                End If
                ' The text is parsed as a number, so "0,000" or a negative quantity fails the same
                ' way an empty box does.
                If objAUX.IXROVELStrToFloat(TextBoxQuantidade.Text) <= 0 Then
                    sAlerta &= If(sAlerta <> String.Empty, vbCrLf, "") & "Quantidade Inválida"
                    oFirstControl = If(oFirstControl Is Nothing, TextBoxQuantidade, oFirstControl)
                End If
                If objAUX.IXROVELStrToFloat(TextBoxValorUnitario.Text) <= 0 Then
                    sAlerta &= If(sAlerta <> String.Empty, vbCrLf, "") & "Valor Unitário Inválido"
                    oFirstControl = If(oFirstControl Is Nothing, TextBoxValorUnitario, oFirstControl)
                End If
                ' Dashes are removed before trimming, so a value made only of "-" and spaces
                ' counts as empty.
                If TextBoxSituacaoTributaria.Text.Replace("-", "").Trim() = String.Empty Then
                    sAlerta &= If(sAlerta <> String.Empty, vbCrLf, "") & "Situação Tributária Inválida"
                    If oFirstControl Is Nothing Then
                        oFirstControlGlobal = TabPageTributos
                        oFirstControl = TextBoxSituacaoTributaria
                    End If
                End If

                ' All messages are shown at once, then the first bad field gets focus and the
                ' method returns without touching _oProdutos.
                If sAlerta <> String.Empty Then
                    MessageBox.Show(sAlerta, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)

                    If oFirstControl IsNot Nothing Then
                        Me.TabControlProduto.SelectedTab = oFirstControlGlobal
                        oFirstControl.Focus()
                    End If
                    ButtonF12.Enabled = True
                    Exit Sub
                End If

                ' Runs only when an existing item with prod data is being edited. The stored CFOP
                ' is compared with field 1 of the text split on "-", and the question is asked
                ' only when the values differ and there is more than one item. No is the default
                ' button.
                If _iPosProduto >= 0 AndAlso _oProdutos(_iPosProduto).prod IsNot Nothing Then
                    Dim k_s, k_b As String
                    k_b = _oProdutos(_iPosProduto).prod.CFOP
                    k_s = objSTR.RetString(TextBoxCFOP.Text, "-", 1).Trim()
                    If k_s <> k_b AndAlso _oProdutos.Count > 1 AndAlso MessageBox.Show(Me,
                                                                                     "Alterar Todos os CFOPs dos Produtos ?" & vbNewLine &
                                                                                     "De " & k_b & " Para " & k_s, "Atenção",
                                                                                     MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        ' Every item's CFOP is changed now, before the current item is rewritten;
                        ' the current item gets the same value again when its fields are copied
                        ' below.
                        _oProdutos.ToList.ForEach(Sub(x As NFeSefaz.TNFeInfNFeDet)
                                                      x.prod.CFOP = k_s
                                                  End Sub)
                    End If
                    If _oProdutos(_iPosProduto).imposto IsNot Nothing AndAlso
                        _oProdutos(_iPosProduto).imposto.Items IsNot Nothing AndAlso
                        _oProdutos(_iPosProduto).imposto.Items.Count > 0 Then
                        ' The old code comes from the stored taxes through Nota.GetCodigoCST, and
                        ' the new one from the tax-situation text. If the user accepts, the pair
                        ' is kept as "old|new" (for example "00|90") and applied by AlterarCSTs
                        ' after this item is saved.
                        k_b = Nota.GetCodigoCST(_oProdutos(_iPosProduto).imposto, "ICMS_SN")
                        k_s = objSTR.RetString(TextBoxSituacaoTributaria.Text, "-", 1).Trim()
                        If k_s <> k_b AndAlso _oProdutos.Count > 1 AndAlso MessageBox.Show(Me,
                                                                                         "Alterar Todos os CSTs dos Produtos ?" & vbNewLine &
                                                                                         "De " & k_b & " Para " & k_s, "Atenção",
                                                                                         MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                            sCSTs = k_b & "|" & k_s
                        End If
                    End If
                End If

                ' New-item path. A Nothing array grows to size 1, giving index 0 and nItem 1. An
                ' array of 3 with a negative index grows to 4, giving index 3 and nItem 4. An
                ' empty array grows to size 1.
                If _oProdutos Is Nothing OrElse _oProdutos.Count <= 0 OrElse _iPosProduto < 0 Then

                    If _oProdutos Is Nothing Then
                        _iPosProduto = 1
                    Else
                        _iPosProduto = _oProdutos.Count + 1
                    End If
                    Array.Resize(_oProdutos, _iPosProduto)
                    _iPosProduto = _oProdutos.Count - 1
                    _oProdutos(_iPosProduto) = New NFeSefaz.TNFeInfNFeDet
                    ' nItem is 1-based, so it is always one more than the array index.
                    _oProdutos(_iPosProduto).nItem = _iPosProduto + 1
                    _oProdutos(_iPosProduto).prod = New NFeSefaz.TNFeInfNFeDetProd
                    _oProdutos(_iPosProduto).imposto = New NFeSefaz.TNFeInfNFeDetImposto
                    _oProdutos(_iPosProduto).impostoDevol = New NFeSefaz.TNFeInfNFeDetImpostoDevol

                Else
                    ' When editing, existing sub-objects are kept and only missing ones are
                    ' created, so fields this method does not set keep their earlier values.
                    _oProdutos(_iPosProduto).prod = If(_oProdutos(_iPosProduto).prod, New NFeSefaz.TNFeInfNFeDetProd)
                    _oProdutos(_iPosProduto).imposto = If(_oProdutos(_iPosProduto).imposto, New NFeSefaz.TNFeInfNFeDetImposto)
                    _oProdutos(_iPosProduto).impostoDevol = If(_oProdutos(_iPosProduto).impostoDevol, New NFeSefaz.TNFeInfNFeDetImpostoDevol)
                End If

                ' cBenef is cleared on every save, and both EAN fields take the same text.
                _oProdutos(_iPosProduto).prod.cBenef = ""
                _oProdutos(_iPosProduto).prod.cEAN = TextBoxEAN.Text
                _oProdutos(_iPosProduto).prod.cEANTrib = TextBoxEAN.Text
                _oProdutos(_iPosProduto).prod.CEST = TextBoxCEST.Text
                _oProdutos(_iPosProduto).prod.CFOP = objSTR.RetString(TextBoxCFOP.Text, "-", 1).Trim()
                _oProdutos(_iPosProduto).prod.cProd = TextBoxcProd.Text
                _oProdutos(_iPosProduto).prod.NCM = TextBoxNCM.Text
                _oProdutos(_iPosProduto).prod.uCom = TextBoxUnidade.Text.Trim()
                _oProdutos(_iPosProduto).prod.xProd = TextBoxxProd.Text
                ' Decimal commas become dots in the text stored on the item, for quantity,
                ' discount, unit price and other expenses alike.
                _oProdutos(_iPosProduto).prod.qCom = TextBoxQuantidade.Text.Replace(",", ".")
                _oProdutos(_iPosProduto).prod.vDesc = TextBoxDesconto.Text.Replace(",", ".")
                _oProdutos(_iPosProduto).prod.vUnCom = TextBoxValorUnitario.Text.Replace(",", ".")
                ' For example, quantity 2,5 at 11,00 gives 27.5, with a dot as above.
                _oProdutos(_iPosProduto).prod.vProd = (objAUX.IXROVELStrToFloat(TextBoxQuantidade.Text) * objAUX.IXROVELStrToFloat(TextBoxValorUnitario.Text)).ToString().Replace(",", ".")
                _oProdutos(_iPosProduto).prod.vOutro = TextBoxOutrasDespesas.Text.Replace(",", ".")
                ' A positive other-expenses value gets a leading "-" when CheckBoxIncluirBC is
                ' unchecked. For example, 10,00 unchecked is stored as "-10.00", and checked as
                ' "10.00".
                If objAUX.IXROVELStrToFloat(_oProdutos(_iPosProduto).prod.vOutro) > 0 Then
                    _oProdutos(_iPosProduto).prod.vOutro = If(Not CheckBoxIncluirBC.Checked, "-", "") & _oProdutos(_iPosProduto).prod.vOutro
                End If
                ' sinfAdProd is built by AtualizarTelaProdutos. When it is empty, the item's
                ' existing infAdProd is left unchanged.
                If Not String.IsNullOrEmpty(sinfAdProd) Then
                    _oProdutos(_iPosProduto).infAdProd = sinfAdProd
                End If

                ' Lot data is written only when a lot number is filled in, and rastro is resized
                ' to exactly one entry. The masked dates are read as dd/mm/yyyy by character
                ' position and stored as yyyy-mm-dd, so text shorter than ten characters throws
                ' and is caught below.
                If TextBoxLoteNumero.Text <> String.Empty Then
                    Array.Resize(_oProdutos(_iPosProduto).prod.rastro, 1)
                    _oProdutos(_iPosProduto).prod.rastro(0) = New NFeSefaz.TNFeInfNFeDetProdRastro
                    _oProdutos(_iPosProduto).prod.rastro(0).nLote = TextBoxLoteNumero.Text
                    _oProdutos(_iPosProduto).prod.rastro(0).qLote = TextBoxLoteQuantidade.Text.Replace(",", ".")
                    _oProdutos(_iPosProduto).prod.rastro(0).dFab = MaskedTextBoxLoteDtFab.Text.Substring(6, 4) & "-" & MaskedTextBoxLoteDtFab.Text.Substring(3, 2) & "-" & MaskedTextBoxLoteDtFab.Text.Substring(0, 2)
                    _oProdutos(_iPosProduto).prod.rastro(0).dVal = MaskedTextBoxLoteDtVal.Text.Substring(6, 4) & "-" & MaskedTextBoxLoteDtVal.Text.Substring(3, 2) & "-" & MaskedTextBoxLoteDtVal.Text.Substring(0, 2)
                End If

                ' Here the CST text is split on " - " with spaces, unlike the plain "-" used for
                ' the CFOP and the bulk-change comparison.
                GravarImposto(_oProdutos(_iPosProduto).imposto, objSTR.RetString(TextBoxSituacaoTributaria.Text, " - ", 1).Trim())

                ' The bulk change runs only after the current item has been fully written.
                If sCSTs <> String.Empty Then
                    AlterarCSTs(sCSTs)
                End If

                ' Marks that items were changed, separately from the snapshot comparison done by
                ' Alterou.
                _bForcaQAlterou = True

                Sair("F")
                Me.DialogResult = DialogResult.Yes
            End If

        Catch ex As Exception
            ' The message carries the method name, and the button is re-enabled so the user can
            ' try again after fixing the input.
            MessageBox.Show(ex.Message, "Erro (ButtonF12_Click)", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            ButtonF12.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Splits "old|new" and visits every ICMS entry of every item. Any item whose current code
    ''' equals the old one has LerImpostos and then GravarImposto called on its taxes with the new
    ''' code. Items whose code differs are not touched.
    ''' </summary>
    Private Sub AlterarCSTs(sCSTs As String)
        Dim sOldCST, sNewCST As String, sCST As String = ""

        sOldCST = objSTR.RetString(sCSTs, "|", 1).Trim()
        sNewCST = objSTR.RetString(sCSTs, "|", 2).Trim()

        For Each oItemDet As NFeSefaz.TNFeInfNFeDet In _oProdutos
            ' Items holds mixed tax objects, so each one is typed as Object, and only entries
            ' whose exact type is the ICMS class are examined.
            For Each oItemImp As Object In oItemDet.imposto.Items
                If oItemImp.GetType() = GetType(NFeSefaz.TNFeInfNFeDetImpostoICMS) Then
                    Select Case CType(oItemImp, NFeSefaz.TNFeInfNFeDetImpostoICMS).Item.GetType
                        Case GetType(NFeSefaz.TNFeInfNFeDetImpostoICMSICMS00)
                            ' The CST enum value is turned into its XML attribute name, so it can
                            ' be compared as text with the code taken from the text box.
                            sCST = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS00CST)(CType(CType(oItemImp, NFeSefaz.TNFeInfNFeDetImpostoICMS).Item, NFeSefaz.TNFeInfNFeDetImpostoICMSICMS00).CST)
                        Case GetType(NFeSefaz.TNFeInfNFeDetImpostoICMSICMS90)
                            sCST = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS90CST)(CType(CType(oItemImp, NFeSefaz.TNFeInfNFeDetImpostoICMS).Item, NFeSefaz.TNFeInfNFeDetImpostoICMSICMS90).CST)
                        Case GetType(NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN900)
                            ' The Simples Nacional 900 group keeps its code in CSOSN rather than
                            ' CST.
                            sCST = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN900CSOSN)(CType(CType(oItemImp, NFeSefaz.TNFeInfNFeDetImpostoICMS).Item, NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN900).CSOSN)
                        Case Else
                            ' Any other ICMS group falls back to reading the code from the item's
                            ' whole tax object through Nota.GetCodigoCST.
                            sCST = Nota.GetCodigoCST(oItemDet.imposto, "ICMS_SN")
                    End Select
                    If sCST = sOldCST Then
                        LerImpostos(oItemDet.imposto)
                        GravarImposto(oItemDet.imposto, sNewCST)
                    End If
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Builds a fresh snapshot of all controls and returns True on any difference from
    ''' sGuardaDados. This is only meaningful after AtualizarDadosTela has stored the baseline.
    ''' </summary>
    Private Function Alterou() As Boolean
        Dim sDadosAtual As String = ""
        Alterou = False

        MontaStringConteudo(Me.Controls, sDadosAtual)
        Alterou = sGuardaDados <> sDadosAtual
    End Function

    ''' <summary>
    ''' Resets the baseline snapshot only for a TNFe that has infNFe; any other object leaves
    ''' sGuardaDados as it was.
    ''' </summary>
    Private Sub AtualizarDadosTela(oDados As Object)
        If oDados.GetType() Is GetType(NFeSefaz.TNFe) Then
            If oDados IsNot Nothing AndAlso CType(oDados, NFeSefaz.TNFe).infNFe IsNot Nothing Then
                sGuardaDados = ""
                MontaStringConteudo(Me.Controls, sGuardaDados)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the controls from the product row first. Tax fields are then overridden from drProdImp
    ''' and interstate rates are set from drProdInter when those rows are present. Finally, CFOP and
    ''' CST are normalised to autocomplete entries and the numeric boxes are formatted.
    ''' </summary>
    Private Sub AtualizarTelaProdutos(drProd As DataRow, drProdImp As DataRow, drProdInter As DataRow)
        Dim dValor_Tabela As Decimal
        Dim dQuantidade As Decimal
        Dim dValorTotal As Decimal
        Dim sSituacao As String
        Dim dPerImp, dPerIE As Decimal
        If drProd IsNot Nothing Then

            TextBoxxProd.Text = drProd.Item("DSC_PRODUTO").ToString
            TextBoxcProd.Text = drProd.Item("COD_PRODUTO").ToString
            ' The EAN box takes the product code, not a separate barcode column.
            TextBoxEAN.Text = TextBoxcProd.Text
            TextBoxCEST.Text = drProd.Item("DSC_CEST").ToString
            TextBoxCFOP.Text = drProd.Item("COD_CFOP").ToString
            TextBoxCOFINSCST.Text = drProd.Item("COD_COFINS").ToString
            TextBoxCOFINSPer.Text = drProd.Item("PER_COFINS").ToString
            TextBoxIPIPer.Text = drProd.Item("VLR_IPI").ToString
            TextBoxICMS.Text = drProd.Item("PER_TRIBUTACAO").ToString
            TextBoxpDif.Text = "0,00"
            TextBoxICMSST.Text = drProd.Item("PER_SITUACAO").ToString  'ICMS ST
            TextBoxNCM.Text = drProd.Item("DSC_CLASSIFICACAO").ToString
            TextBoxOrigem.Text = drProd.Item("COD_ORIGEM").ToString
            TextBoxPISCST.Text = drProd.Item("COD_PIS").ToString
            TextBoxPISPer.Text = drProd.Item("PER_PIS").ToString
            ' A quantity already above zero is kept, so reloading a product does not reset it;
            ' otherwise it becomes 1.
            TextBoxQuantidade.Text = If(objAUX.IXROVELStrToFloat(TextBoxQuantidade.Text) <= 0, "1", TextBoxQuantidade.Text)
            TextBoxSituacaoTributaria.Text = drProd.Item("COD_SITUACAO").ToString
            TextBoxUnidade.Text = drProd.Item("COD_UNIDADE").ToString
            sSituacao = drProd.Item("COD_TRIBUTACAO").ToString

            ' A return-type invoice (NFeDevolucaoRetorno) uses the purchase price and every other
            ' type uses the sale price.
            dValor_Tabela = If(_finNFe = Nota.enumfinNFe.NFeDevolucaoRetorno, drProd.Item("VALOR_COMPRA"), drProd.Item("VALOR_VENDA"))
            TextBoxValorUnitario.Text = dValor_Tabela.ToString
            Decimal.TryParse(TextBoxQuantidade.Text, dQuantidade)
            dValorTotal = dValor_Tabela * dQuantidade

            ' The tax row replaces only the tax-related fields. The description, code, NCM and
            ' unit still come from drProd.
            If Not drProdImp Is Nothing Then
                TextBoxCFOP.Text = drProdImp.Item("COD_CFOP").ToString.Trim
                TextBoxCOFINSCST.Text = drProdImp.Item("COD_COFINS").ToString
                TextBoxCOFINSPer.Text = drProdImp.Item("PER_COFINS").ToString
                TextBoxICMS.Text = drProdImp.Item("PER_TRIBUTACAO").ToString
                TextBoxpDif.Text = "0,00"
                TextBoxICMSST.Text = drProdImp.Item("PER_SITUACAO").ToString  'ICMS ST
                TextBoxIPIPer.Text = drProdImp.Item("VLR_IPI").ToString
                TextBoxOrigem.Text = drProdImp.Item("COD_ORIGEM").ToString
                TextBoxPISCST.Text = drProdImp.Item("COD_PIS").ToString
                TextBoxPISPer.Text = drProdImp.Item("PER_PIS").ToString
                TextBoxSituacaoTributaria.Text = drProdImp.Item("COD_SITUACAO").ToString
                sSituacao = drProdImp.Item("COD_TRIBUTACAO").ToString

                TextBoxFCPUFDestPer.Text = drProdImp.Item("FCP_DESTINO").ToString
            End If

            sinfAdProd = "Trib=" & sSituacao & "|" & TextBoxICMS.Text

            If Not drProdInter Is Nothing Then
                dPerImp = drProdInter.Item("PER_DESTINO")
                ' Origin codes 1, 2, 3 and 8 force an interstate rate of 4; any other origin reads
                ' PER_INTER from the row.
                If TextBoxOrigem.Text = "1" OrElse
                   TextBoxOrigem.Text = "2" OrElse
                   TextBoxOrigem.Text = "3" OrElse
                   TextBoxOrigem.Text = "8" Then
                    dPerIE = 4
                Else
                    dPerIE = drProdInter.Item("PER_INTER").ToString()
                End If
                TextBoxICMSUFDestPer.Text = dPerImp.ToString()
                TextBoxICMSInter.Text = dPerIE.ToString()
                ' The share percentage is read only when the destination rate is positive, and
                ' Convert.ToInt32 rounds it to a whole number; otherwise it is 0.
                If dPerImp > 0 Then
                    TextBoxICMSInterPart.Text = Convert.ToInt32(drProdInter.Item("PER_IDESTINO"))
                Else
                    TextBoxICMSInterPart.Text = 0
                End If
            End If

            If TextBoxCFOP.Text <> String.Empty Then
                ' The plain code from the row is replaced by the result of FindInAutoComplete over
                ' the box's autocomplete list.
                TextBoxCFOP.Text = FindInAutoComplete(TextBoxCFOP.AutoCompleteCustomSource, TextBoxCFOP.Text)
            End If

            'ICMS
            Dim wSit As Integer
            If TextBoxSituacaoTributaria.Text <> String.Empty AndAlso Int32.TryParse(TextBoxSituacaoTributaria.Text, wSit) Then
                ' Numeric codes are zero-padded to two digits below 100 and to three digits
                ' otherwise: 0 becomes "00", 5 becomes "05", and 101 stays "101". Text that is not
                ' numeric is left unchanged.
                sSituacao = If(wSit < 100, wSit.ToString.PadLeft(2, "0"c), wSit.ToString.PadLeft(3, "0"c))
                TextBoxSituacaoTributaria.Text = FindInAutoComplete(TextBoxSituacaoTributaria.AutoCompleteCustomSource, sSituacao)
            End If

            ' Percentages and values get two decimals, while quantity and unit price get four.
            TextBoxCOFINSPer.Text = objAUX.FormatDec(TextBoxCOFINSPer.Text, 2, True)
            TextBoxIPIPer.Text = objAUX.FormatDec(TextBoxIPIPer.Text, 2, True)
            TextBoxIPIVal.Text = objAUX.FormatDec(TextBoxIPIVal.Text, 2, True)
            TextBoxICMS.Text = objAUX.FormatDec(TextBoxICMS.Text, 2, True)
            TextBoxpDif.Text = objAUX.FormatDec(TextBoxpDif.Text, 2, True)
            TextBoxPISPer.Text = objAUX.FormatDec(TextBoxPISPer.Text, 2, True)
            TextBoxQuantidade.Text = objAUX.FormatDec(TextBoxQuantidade.Text, 4, True)
            TextBoxValorUnitario.Text = objAUX.FormatDec(TextBoxValorUnitario.Text, 4, True)
            TextBoxFCPUFDestPer.Text = objAUX.FormatDec(TextBoxFCPUFDestPer.Text, 2, True)
            TextBoxICMSUFDestPer.Text = objAUX.FormatDec(TextBoxICMSUFDestPer.Text, 2, True)
            TextBoxICMSInter.Text = objAUX.FormatDec(TextBoxICMSInter.Text, 2, True)
            TextBoxICMSInterPart.Text = objAUX.FormatDec(TextBoxICMSInterPart.Text, 2, True)
            TextBoxICMSUFDestVal.Text = objAUX.FormatDec(TextBoxICMSUFDestVal.Text, 2, True)
            TextBoxICMSUFRemet.Text = objAUX.FormatDec(TextBoxICMSUFRemet.Text, 2, True)
        End If
        ' Records the description even when drProd is Nothing, in which case it holds whatever the
        ' box already showed.
        sGuardaxProd = TextBoxxProd.Text
    End Sub

    ''' <summary>
    ''' Starts from the relative default "XML\Salvos", lets Configuracao supply the stored setting,
    ''' and combines the result with the current directory. The folder is created if it is missing.
    ''' Errors are rethrown with the method name prefixed.
    ''' </summary>
    Private Sub BuscarConfiguracao()
        Try
            sPathXMLSalvos = "XML\Salvos"
            Configuracao(Me, "XML", "PATH SALVOS", sPathXMLSalvos,
                                 ConfiguracaoEnum.PATHs, String.Empty, sCodLoja, Auxiliares.Auxiliar.TipoConexao.SqlServer, "R")
            sPathXMLSalvos = IO.Path.Combine(CurDir(), sPathXMLSalvos)
            If Not IO.Directory.Exists(sPathXMLSalvos) Then IO.Directory.CreateDirectory(sPathXMLSalvos)

        Catch ex As Exception
            Throw New Exception("BuscarConfiguracao: " & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the checkbox grid modally over a copy of dtDados, so the caller's table is not
    ''' changed. It returns True with a copy of the selected rows only when at least one row was
    ''' picked; no selection or any error gives False with dtSelecao left Nothing.
    ''' </summary>
    Private Function Browse(dtDados As DataTable, _lstColumn As List(Of Nota.clsColumnsVisible), ByRef dtSelecao As DataTable) As Boolean
        Dim _formGridCheckBox As New FormGridCheckBox
        Browse = False
        dtSelecao = Nothing

        Try
            _formGridCheckBox._objData = New DataTable
            _formGridCheckBox._objData = dtDados.Copy
            _formGridCheckBox._lstColumn = _lstColumn
            _formGridCheckBox.ShowDialog(Me)

            Browse = _formGridCheckBox._dtSel IsNot Nothing AndAlso _formGridCheckBox._dtSel.Rows.Count > 0
            If Browse Then
                dtSelecao = _formGridCheckBox._dtSel.Copy
            End If

        Catch ex As Exception
            Browse = False

        Finally
            If _formGridCheckBox IsNot Nothing Then _formGridCheckBox.Dispose()
            If _formGridCheckBox IsNot Nothing Then _formGridCheckBox.Refresh()
            _formGridCheckBox = Nothing

        End Try
    End Function

    ''' <summary>
    ''' "V" derives the IPI value from the percentage, and "P" derives the percentage from the
    ''' value. Each branch runs only when its input is above zero. Both use the base unit price ×
    ''' quantity − discount.
    ''' </summary>
    Private Sub CalcularIPI(sFuncao As String)
        Dim dBase As Decimal = 0
        Select Case sFuncao
            Case "V"
                If objAUX.IXROVELStrToFloat(TextBoxIPIPer.Text) > 0 Then
                    dBase = (objAUX.IXROVELStrToFloat(TextBoxValorUnitario.Text) *
                        objAUX.IXROVELStrToFloat(TextBoxQuantidade.Text)) - objAUX.IXROVELStrToFloat(TextBoxDesconto.Text)
                    ' The rounded base is also shown in TextBoxBCUFDest. For example, 10 × 3 − 5 =
                    ' 25 at 10% gives an IPI value of 2.5.
                    TextBoxBCUFDest.Text = Almevik.ProPublicas.Arredondar("V", 1, dBase, "", "S"c)
                    TextBoxIPIVal.Text = Almevik.ProPublicas.Arredondar("V", 1, dBase * objAUX.IXROVELStrToFloat(TextBoxIPIPer.Text) / 100, "", "S"c)
                End If

            Case "P"
                If objAUX.IXROVELStrToFloat(TextBoxIPIVal.Text) > 0 Then
                    dBase = (objAUX.IXROVELStrToFloat(TextBoxValorUnitario.Text) *
                        objAUX.IXROVELStrToFloat(TextBoxQuantidade.Text)) - objAUX.IXROVELStrToFloat(TextBoxDesconto.Text)
                    dBase = Almevik.ProPublicas.Arredondar("V", 1, dBase, "", "S"c)
                    ' This is the reverse of "V": a value of 2.5 over a rounded base of 25 gives
                    ' 2.5 / 25 × 100 = 10%.
                    TextBoxIPIPer.Text = Almevik.ProPublicas.Arredondar("V", 1, (objAUX.IXROVELStrToFloat(TextBoxIPIVal.Text / dBase) * 100), "", "S"c)
                End If

        End Select
    End Sub


End Class
