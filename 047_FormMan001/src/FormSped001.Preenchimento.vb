' Fills the note-entry form. PreencherGrid adds the current product in _drProduto to
' ProdutoNotaDataGridView as a new row with its line total, tax amounts and labels, and updates
' running counters and totals held in class fields. PreencheNota copies one stored note row into
' the header, totals and transport controls. Both show any exception in a message box instead of
' rethrowing it. Decimal text throughout uses "," as the decimal mark, and "." as a thousands mark
' that is stripped before Val.
Imports Auxiliares.Publicas
Imports Almevik

Partial Public Class FormSped001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' dQtd is written back to the caller as the formatted received quantity, even when no row is
    ''' added.
    ''' </summary>
    Private Sub PreencherGrid(ByRef dQtd As Decimal)
        Dim dIpi As Decimal = 0
        Dim dBase As Decimal = 0
        Dim dSubs As Decimal = 0
        Dim dIcms As Decimal = 0
        Dim dPerDesc As Decimal = 0
        Dim dValor As Decimal = 0
        Dim sSit As String = New String(String.Empty)
        Dim sCfop As String = New String(String.Empty)
        Dim sPercDesc As String = New String(String.Empty)

        Try
            Dim iPos As Integer = -1
            If Not _drProduto Is Nothing Then
                ' A grid with no columns is taken as not yet built, so Desenhar runs once before
                ' the first row; the ALTERNATIVO column is shown only for _sTipoOper "R".
                If ProdutoNotaDataGridView.ColumnCount = 0 Then
                    Call Desenhar()
                    ProdutoNotaDataGridView.Rows.Clear()

                    If _sTipoOper <> "R" Then ProdutoNotaDataGridView.Columns("ALTERNATIVO").Visible = False

                End If

                dQtd = Convert.ToDecimal(objAUX.FormatDec(RecebidoTextBox.Text, ProPublicas.iCasasQtd, True))
                PercLabel.Text = objAUX.FormatDec(_drProduto("TRIBUTACAO"), 2, True) & "%"
                BaseTextBox.Text = objAUX.FormatDec("0,00", ProPublicas.iCasasVlr, True)
                PercTextBox.Text = objAUX.FormatDec("0,00", ProPublicas.iCasasVlr, True)
                ' A new row is added only when Encontrou returns False; otherwise only the
                ' quantity and item labels below are refreshed.
                If Not Encontrou(dQtd, iPos, False, "") Then
                    If _bCfop Then
                        sCfop = Trim(_frmCfop.CfopTextBox.Text)
                    Else
                        sCfop = CfopTextBox.Text.Trim
                    End If

                    ' _dItens and _quantity are running totals across added rows, shown in
                    ' ItensLabel and QtdeLabel.
                    _dItens += 1
                    _quantity += Convert.ToDecimal(objAUX.FormatDec(RecebidoTextBox.Text, ProPublicas.iCasasQtd, True))
                    sPercDesc = "0,00"
                    dPerDesc = _drProduto("valor_compra")
                    ' dPerDesc becomes the line total, quantity times unit purchase price.
                    ' Example: "1.234,50" becomes "1234.50", so Val gives 1234.5, and at a price
                    ' of 2 the total is 2469.
                    dPerDesc = Convert.ToDecimal(objAUX.FormatDec(Val(RecebidoTextBox.Text.Replace(".", "").Replace(",", ".")) * dPerDesc, ProPublicas.iCasasVlr, True))

                    If _drProduto("COD_TRIBUTACAO").ToString = "T" Then
                        ' A non-empty CD_AUX1 rate is divided by 100 here and again below.
                        ' Example: "1800" gives 18, and on a total of 200 that is 200*18/100 = 36.
                        ' Without CD_AUX1, the product's TRIBUTACAO percent is used directly.
                        If Not _drIcmsMov Is Nothing AndAlso _drIcmsMov("CD_AUX1") <> String.Empty Then
                            dIcms = Val(_drIcmsMov("CD_AUX1")) / 100
                            dIpi = (dPerDesc * dIcms)
                        Else
                            dIcms = CDec(_drProduto("TRIBUTACAO"))
                            dIpi = (dPerDesc * dIcms)
                        End If

                        dIpi = dIpi / 100

                        PercTextBox.Text = objAUX.FormatDec(dIpi, ProPublicas.iCasasVlr, True)
                        Auxiliares.FormatVal.Valor(Nothing, PercTextBox, True, ProPublicas.iCasasVlr)
                    Else
                        ' Non-"T" products carry no computed tax. Substitution applies only to
                        ' code "F" with a positive dPerSubs, for example 200 at 12 percent gives
                        ' 24.
                        dIpi = 0
                        PercTextBox.Text = Convert.ToDecimal(objAUX.FormatDec(0, ProPublicas.iCasasVlr, True))

                        If _drProduto("COD_TRIBUTACAO").ToString = "F" AndAlso _strNota.dPerSubs > 0 Then
                            dSubs = (dPerDesc * _strNota.dPerSubs / 100)
                        Else
                            dSubs = 0
                        End If

                    End If

                    ' dBase is VALOR_IPI percent of the line total, for example 200 at 10 percent
                    ' gives 20. dIpi, dSubs and dBase are all taken before the general discount
                    ' below, so they use the undiscounted total.
                    If _drProduto("VALOR_IPI") > 0 Then
                        dBase = (dPerDesc * _drProduto("VALOR_IPI"))
                        dBase = dBase / 100
                    Else
                        dBase = 0
                    End If

                    ' The general discount percent is rounded to 2 places and then applied, for
                    ' example 200 at 5 percent leaves 190. sPercDesc stays "0,00" when there is no
                    ' discount, and it fills the discount column either way.
                    If _strNota.dPercGeral > 0 Then
                        sPercDesc = objAUX.FormatDec(_strNota.dPercGeral, 2, True)
                        dPerDesc = dPerDesc - ((dPerDesc * Val(sPercDesc.Replace(".", "").Replace(",", "."))) / 100)
                    End If

                    ' Maps the tax code to the situation text stored in the row; unknown codes
                    ' give an empty string.
                    Select Case _drProduto("COD_TRIBUTACAO").ToString.ToUpper
                        Case "F"
                            sSit = "SUBSTITUIÇÃO - FONTE"
                        Case "I"
                            sSit = "ISENTO"
                        Case "N"
                            sSit = "NÃO TRIBUTADO"
                        Case "S"
                            sSit = "ISS"
                        Case "T"
                            sSit = "TRIBUTADO"
                        Case Else
                            sSit = ""
                    End Select

                    ' Any negative _iSeq restarts numbering at 1, so the first row after a reset
                    ' gets sequence 1.
                    If _iSeq < 0 Then
                        _iSeq = 1
                    Else
                        _iSeq += 1
                    End If

                    ' The price column shows the sale price when ClienteRadioButton is checked and
                    ' the purchase price otherwise, but the line total always uses the purchase
                    ' price.
                    If ClienteRadioButton.Checked Then
                        dValor = Convert.ToDecimal(objAUX.FormatDec(_drProduto("VALOR_VENDA"), ProPublicas.iCasasVlr, True))
                    Else
                        dValor = Convert.ToDecimal(objAUX.FormatDec(_drProduto("VALOR_COMPRA"), ProPublicas.iCasasVlr, True))
                    End If

                    ' Rows.Add fills cells by position, so this argument order must match the
                    ' grid's column order. The discounted total appears in two positions.
                    ProdutoNotaDataGridView.Enabled = True
                    ProdutoNotaDataGridView.Rows.Add(_drProduto("COD_PRODUTO"), _drProduto("DSC_PRODUTO"), Convert.ToDecimal(objAUX.FormatDec(RecebidoTextBox.Text, ProPublicas.iCasasQtd, True)), Convert.ToDecimal(sPercDesc), dValor, Convert.ToDecimal(objAUX.FormatDec(dPerDesc, ProPublicas.iCasasVlr, True)), _iSeq, sSit, Convert.ToDecimal(objAUX.FormatDec(_drProduto("TRIBUTACAO"), 2, True)), Convert.ToDecimal(objAUX.FormatDec(_drProduto("QTA_EMBALAGEM").ToString, ProPublicas.iCasasQtd, True)), _drProduto("COD_UNIDADE").ToString, objSTR.PadL(_drProduto("COD_SITUACAO").ToString, 3, "0"c), Convert.ToDecimal(objAUX.FormatDec(dPerDesc, ProPublicas.iCasasVlr, True)), Convert.ToDecimal(objAUX.FormatDec(dIpi, ProPublicas.iCasasVlr, True)), Convert.ToDecimal(objAUX.FormatDec(dBase, ProPublicas.iCasasVlr, True)), Convert.ToDecimal(objAUX.FormatDec(_drProduto("VALOR_IPI"), ProPublicas.iCasasVlr, True)), sCfop, Convert.ToDecimal(objAUX.FormatDec(dSubs, ProPublicas.iCasasVlr, True)), Convert.ToDecimal(objAUX.FormatDec(_drProduto("QTA_ESTOQUE"), ProPublicas.iCasasQtd, True)), _drProduto("VALOR_PMU"), Convert.ToDecimal(objAUX.FormatDec(_drProduto("VALOR_VENDA"), ProPublicas.iCasasVlr, True)), Convert.ToDecimal(objAUX.FormatDec(_drProduto("PER_INTER_ESTADUAL"), ProPublicas.iCasasVlr, True)), Convert.ToDecimal(objAUX.FormatDec(_drProduto("PER_ESTADUAL"), ProPublicas.iCasasVlr, True)), _drProduto("FLAG_CONTROLE").ToString, Convert.ToDecimal(objAUX.FormatDec(_drProduto("VALOR_COMPRA"), ProPublicas.iCasasVlr, True)), String.Empty, _drProduto("COD_CLASSIFICACAO").ToString, _drProduto("COD_ALTERNATIVO").ToString)
                    ProdutoNotaDataGridView.Enabled = False

                    ' BaseTextBox shows only this item's undiscounted purchase total, replacing
                    ' any earlier value.
                    BaseTextBox.Text = objAUX.FormatDec(Val(RecebidoTextBox.Text.Replace(".", "").Replace(",", ".")) * _drProduto("VALOR_COMPRA"), ProPublicas.iCasasVlr, True)
                    Auxiliares.FormatVal.Valor(Nothing, BaseTextBox, True, ProPublicas.iCasasVlr)

                    If _drProduto("VALOR_IPI") > 0 Then
                        ' IPITextBox accumulates. Each added product with VALOR_IPI adds
                        ' quantity*price*VALOR_IPI/100 to the amount already shown.
                        IPITextBox.Text = objAUX.FormatDec(Val(IPITextBox.Text.Replace(".", "").Replace(",", ".")) + (Val(RecebidoTextBox.Text.Replace(".", "").Replace(",", ".")) * _drProduto("VALOR_COMPRA") * _drProduto("VALOR_IPI") / 100), ProPublicas.iCasasVlr, True)
                        Auxiliares.FormatVal.Valor(Nothing, IPITextBox, True, ProPublicas.iCasasVlr)
                    End If
                End If
                QtdeLabel.Text = _quantity
                ItensLabel.Text = _dItens
            End If
        Catch oErro As Exception
            ' Errors end the method here, so counters incremented before the failure are kept even
            ' if no row was added.
            MessageBox.Show(Me, oErro.Message, "Erro PreencheGrid", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub PreencheNota(ByVal _drNota As DataRow)
        Try
            With _drNota
                ' The related code is kept in _previousRelatedCode, and the related field is
                ' disabled so it cannot be edited while a loaded note is shown.
                _previousRelatedCode = .Item("COD_RELACIONA").ToString

                RelacionadoTextBox.Text = .Item("DESCRICAO").ToString
                RelacionadoTextBox.Enabled = False
                ' Only DTA_HRA_NOTA and INSCRICAO_ESTADUAL are tested for DBNull. A null
                ' DTA_EMISSAO makes CDate fail, so control jumps to the catch and the fields after
                ' it stay unfilled.
                If .Item("DTA_HRA_NOTA") Is DBNull.Value Then
                    DataMaskedTextBox.Text = String.Empty
                Else
                    DataMaskedTextBox.Text = _oData.DToC(CDate(.Item("DTA_HRA_NOTA").ToString), True)
                End If

                If .Item("INSCRICAO_ESTADUAL") Is DBNull.Value Then
                    InscricaoTextBox.Text = String.Empty
                Else
                    InscricaoTextBox.Text = .Item("INSCRICAO_ESTADUAL").ToString
                End If

                EmissaoMaskedTextBox.Text = _oData.DToC(CDate(.Item("DTA_EMISSAO").ToString), True)
                NotaTextBox.Text = .Item("NRO_NOTA").ToString
                SerieTextBox.Text = .Item("NRO_SERIE").ToString
                ModeloTextBox.Text = .Item("NRO_MODELO").ToString

                UFComboBox.Text = .Item("UF_NOTA").ToString

                TaxIdBox.Text = .Item("NRO_CNPJ").ToString
                ' Money fields are formatted with ProPublicas.iCasasVlr decimals. The transport
                ' quantities and weights further down are copied as raw text.
                RetidoTextBox.Text = objAUX.FormatDec(.Item("VLR_BASE_RETIDA"), ProPublicas.iCasasVlr, True)
                VlrBrutoTextBox.Text = objAUX.FormatDec(.Item("VLR_BRUTO"), ProPublicas.iCasasVlr, True)
                VlrDescTextBox.Text = objAUX.FormatDec(.Item("VLR_DESCONTO"), ProPublicas.iCasasVlr, True)
                VlrRepasseTextBox.Text = objAUX.FormatDec(.Item("VLR_REPASSE"), ProPublicas.iCasasVlr, True)
                DescGeralTextBox.Text = objAUX.FormatDec(.Item("VLR_DESCONTO_GERAL"), ProPublicas.iCasasVlr, True)
                VlrLiquidoTextBox.Text = objAUX.FormatDec(.Item("VLR_LIQUIDO"), ProPublicas.iCasasVlr, True)
                VlrSubsTextBox.Text = objAUX.FormatDec(.Item("VLR_SUBSTITUICAO"), ProPublicas.iCasasVlr, True)
                SubstituidoTextBox.Text = objAUX.FormatDec(.Item("VLR_SUBSTITUIDO"), ProPublicas.iCasasVlr, True)
                VlrOutrosTextBox.Text = objAUX.FormatDec(.Item("VLR_OUTROS"), ProPublicas.iCasasVlr, True)
                VlrIPITextBox.Text = objAUX.FormatDec(.Item("VLR_IPI"), ProPublicas.iCasasVlr, True)
                ' COD_FRETE fills both ModeloFreteTextBox and ModTransTextBox.
                ModeloFreteTextBox.Text = .Item("COD_FRETE").ToString
                FreteNotaTextBox.Text = objAUX.FormatDec(.Item("VLR_FRETE"), ProPublicas.iCasasVlr, True)

                RazaoTransTextBox.Text = .Item("DSC_FANTASIA_TRANS").ToString
                PlacaTextBox.Text = .Item("PLC_VEICULO").ToString
                UfVeiculoComboBox.Text = .Item("UF_TRANS").ToString
                CnpjCpfTransTextBox.Text = .Item("NRO_CNPJ_TRANS").ToString
                EndTransTextBox.Text = .Item("DSC_ENDERECO_TRANS").ToString
                MunTransTextBox.Text = .Item("DSC_MUNICIPIO_TRANS").ToString
                UfEndComboBox.Text = .Item("UF_ENDERECO").ToString
                InscricaoTransTextBox.Text = .Item("DSC_INSCRICAO_TRANS").ToString
                QtdeTextBox.Text = .Item("QTA_TRANS").ToString
                ' EspecieTextBox is always cleared because no note column is read for it.
                EspecieTextBox.Text = String.Empty
                MarcaTextBox.Text = .Item("DSC_MARCA_TRANS").ToString
                NumeroTextBox.Text = .Item("NRO_TRANS").ToString
                PesoLiquidoTextBox.Text = .Item("QTA_PESO_LIQUIDO").ToString
                PesoBrutoTextBox.Text = .Item("QTA_PESO_BRUTO").ToString
                ModTransTextBox.Text = .Item("COD_FRETE").ToString
                FreteTransTextBox.Text = .Item("VLR_FRETE_TRANS").ToString
                DadosTextBox.Text = .Item("DSC_ADICIONAL").ToString
                DanfeTextBox.Text = .Item("KEY_ELETRONICA").ToString
            End With
        Catch oErro As Exception
            MessageBox.Show(Me, oErro.Message, "Erro PreencheNota ", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
End Class
