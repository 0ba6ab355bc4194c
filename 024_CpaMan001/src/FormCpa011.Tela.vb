' Resets and fills the screen of a purchase-invoice entry form, prepares the invoice update
' command, and adds product lines to the invoice grid. IniciaTela returns the whole form and its
' flags and counters to a starting state. Limpatela clears either only the current-item fields or
' also the invoice header and totals. LimpaInfo zeroes just the item's value fields.
' ParametrosNota copies the header fields, the order row drPedido and the first grid row into
' oComando's parameters. PreencherGrid prices the product held in drProduto, appends a grid row
' when Encontrou returns False, and updates iSeq, _totalQuantity and dItens.
Imports Almevik
Imports Auxiliares
Imports Auxiliares.Publicas

Partial Public Class FormCpa011
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every amount field gets a formatted zero, using ProPublicas.iCasasQtd decimals for
    ''' quantities and iCasasVlr decimals for money. Any exception is only shown in a message box,
    ''' so a failure partway through leaves the later fields and flags as they were.
    ''' </summary>
    Private Sub IniciaTela()
        Try
            Me.FabricanteLabel.Text = "Fabricante"
            Me.FabricanteTextBox.Text = String.Empty
            Me.CnpjTextBox.Text = String.Empty
            Me.InscricaoTextBox.Text = String.Empty
            Me.SerieTextBox.Text = String.Empty
            Me.ModeloTextBox.Text = String.Empty
            Me.UFComboBox.Text = String.Empty
            Me.NotaTextBox.Text = String.Empty
            Me.DataMaskedTextBox.Clear()

            Me.ProdutoTextBox.Text = String.Empty
            Me.RecebidoTextBox.Text = objAUX.FormatDec("0,000", ProPublicas.iCasasQtd, True)
            Me.BaseTextBox.Text = objAUX.FormatDec("0,000", ProPublicas.iCasasVlr, True)
            Me.PercTextBox.Text = objAUX.FormatDec("0,000", ProPublicas.iCasasVlr, True)
            Me.IPITextBox.Text = objAUX.FormatDec("0,000", ProPublicas.iCasasVlr, True)
            Me.OutrosTextBox.Text = objAUX.FormatDec("0,000", ProPublicas.iCasasVlr, True)
            Me.IsentoTextBox.Text = objAUX.FormatDec("0,000", ProPublicas.iCasasVlr, True)
            Me.SubstituicaoTextBox.Text = objAUX.FormatDec("0,000", ProPublicas.iCasasVlr, True)
            Me.TotalLabel.Text = objAUX.FormatDec("0,000", ProPublicas.iCasasVlr, True)

            EstLabel.Text = objAUX.FormatDec("0,000", ProPublicas.iCasasQtd, True)
            EmbLabel.Text = objAUX.FormatDec("0,000", ProPublicas.iCasasQtd, True)
            ' Only the rows are removed and the columns stay. Limpatela(True), by contrast, also
            ' removes the columns, which makes PreencherGrid rebuild them through DesenharNota.
            Me.ProdutoNotaDataGridView.Rows.Clear()
            Habilita(False, False)
            Me.FabricanteTextBox.Select()
            dDigitado = 0
            _isNetValue = False
            bCalc = False
            _exitRequested = False
            _isF8Pressed = False
            _f2Pressed = False
            _hasSelection = False
            _isNetValue = False
            bRec = False
            bAdicPed = False
            bDuplicado = False
            sDiretorio = String.Empty
            sArquivo = String.Empty
            ' Starting at 0 means the first row PreencherGrid adds gets sequence 1, because it
            ' increments iSeq before using it.
            iSeq = 0
            _totalQuantity = 0
            dItens = 0
            ' ParametrosNota reads drPedido.Item("IDE_PEDIDO"), and PreencherGrid reads
            ' drPedido("NRO_CFOP") when bCfop is False. Either call raises an exception here until
            ' an order row is assigned again, and their handlers only show it.
            drPedido = Nothing
        Catch Ex As Exception
            MessageBox.Show(Ex.Message, "Erro Inicia Tela", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Only the six value fields of the current item are zeroed. The product, the received
    ''' quantity, the grid and the header are left untouched.
    ''' </summary>
    Private Sub LimpaInfo()
        Try
            Me.BaseTextBox.Text = objAUX.FormatDec("0", ProPublicas.iCasasVlr, True)
            Me.PercTextBox.Text = objAUX.FormatDec("0", ProPublicas.iCasasVlr, True)
            Me.IPITextBox.Text = objAUX.FormatDec("0", ProPublicas.iCasasVlr, True)
            Me.OutrosTextBox.Text = objAUX.FormatDec("0", ProPublicas.iCasasVlr, True)
            Me.IsentoTextBox.Text = objAUX.FormatDec("0", ProPublicas.iCasasVlr, True)
            Me.SubstituicaoTextBox.Text = objAUX.FormatDec("0", ProPublicas.iCasasVlr, True)

        Catch Ex As Exception
            MessageBox.Show(Ex.Message, "Erro LimpaInfo", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' With bInicia True it wipes the grid (columns included), the header and all invoice totals,
    ''' and then the item area. With False only the item area from the If block onward is reset, so
    ''' the lines already entered survive.
    ''' </summary>
    Private Sub Limpatela(ByVal bInicia As Boolean)
        Try
            If bInicia = True Then
                Me.ProdutoNotaDataGridView.Columns.Clear()
                Me.ProdutoNotaDataGridView.Rows.Clear()
                Me.FabricanteTextBox.Text = String.Empty
                Me.CnpjTextBox.Text = String.Empty
                Me.InscricaoTextBox.Text = String.Empty
                Me.EmissaoMaskedTextBox.Text = String.Empty
                Me.DataMaskedTextBox.Text = String.Empty
                Me.NotaTextBox.Text = String.Empty
                Me.SerieTextBox.Text = String.Empty
                Me.ModeloTextBox.Text = String.Empty
                Me.UFComboBox.Text = String.Empty
                Me.RetidoTextBox.Text = String.Empty
                Me.ModeloFreteTextBox.Text = String.Empty
                Me.ItensLabel.Text = String.Empty
                Me.QtdeLabel.Text = String.Empty
                Me.DescGeralTextBox.Text = objAUX.FormatDec("0", ProPublicas.iCasasVlr, True)
                Me.FreteNotaTextBox.Text = objAUX.FormatDec("0", ProPublicas.iCasasVlr, True)
                Me.RetidoTextBox.Text = objAUX.FormatDec("0", ProPublicas.iCasasVlr, True)
                Me.VlrBrutoTextBox.Text = objAUX.FormatDec("0", ProPublicas.iCasasVlr, True)
                Me.VlrDescTextBox.Text = objAUX.FormatDec("0", ProPublicas.iCasasVlr, True)
                Me.VlrIPITextBox.Text = objAUX.FormatDec("0", ProPublicas.iCasasVlr, True)
                Me.VlrLiquidoTextBox.Text = objAUX.FormatDec("0", ProPublicas.iCasasVlr, True)
                Me.VlrOutrosTextBox.Text = objAUX.FormatDec("0", ProPublicas.iCasasVlr, True)
                Me.VlrRepasseTextBox.Text = objAUX.FormatDec("0", ProPublicas.iCasasVlr, True)
                Me.VlrSubsTextBox.Text = objAUX.FormatDec("0", ProPublicas.iCasasVlr, True)
                Me.VlrTotalLabel.Text = objAUX.FormatDec("0", ProPublicas.iCasasVlr, True)
                Me.SubstituidoTextBox.Text = objAUX.FormatDec("0", ProPublicas.iCasasVlr, True)

            End If
            ' This part runs in both modes and clears the item being typed, along with its stock
            ' and package labels.
            Me.QtdProdLabel.Text = String.Empty
            Me.VlrProdLabel.Text = String.Empty
            Me.DscProdutoTextBox.Text = String.Empty
            Me.RecebidoTextBox.Text = objAUX.FormatDec("0", ProPublicas.iCasasQtd, True)
            Me.BaseTextBox.Text = objAUX.FormatDec("0", ProPublicas.iCasasVlr, True)
            Me.IPITextBox.Text = objAUX.FormatDec("0", ProPublicas.iCasasVlr, True)
            Me.OutrosTextBox.Text = objAUX.FormatDec("0", ProPublicas.iCasasVlr, True)
            Me.IsentoTextBox.Text = objAUX.FormatDec("0", ProPublicas.iCasasVlr, True)
            Me.SubstituicaoTextBox.Text = objAUX.FormatDec("0", ProPublicas.iCasasVlr, True)
            EstLabel.Text = objAUX.FormatDec("0", ProPublicas.iCasasQtd, True)
            EmbLabel.Text = objAUX.FormatDec("0", ProPublicas.iCasasQtd, True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Limpatela", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub ParametrosNota(ByVal sNroNota As String, ByVal sCNPJ As String, ByVal sCodRel As String, ByVal bPedido As Boolean)
        Try
            With Me.oComando.Parameters
                ' The shared command object is reused, so old parameters are removed first;
                ' otherwise AddWithValue would add duplicate names.
                .Clear()
                .AddWithValue("@IDEPEDIDO", CInt(drPedido.Item("IDE_PEDIDO")))
                .AddWithValue("@CODRELACIONA", sCodRel)
                .AddWithValue("@NROCNPJ", CnpjTextBox.Text.Trim)
                ' CType parses the field text as Decimal in the current culture, and Val then
                ' turns it into a Double. A blank field throws InvalidCastException, which is
                ' caught below, leaving the parameter list half built.
                .AddWithValue("@VLRIPI", Val(CType(VlrIPITextBox.Text.Trim, Decimal)))
                .AddWithValue("@VLRBRUTO", Val(CType(VlrBrutoTextBox.Text.Trim, Decimal)))
                .AddWithValue("@VLRREPASSE", Val(CType(VlrRepasseTextBox.Text, Decimal)))
                .AddWithValue("@VLRLIQUIDO", Val(CType(VlrLiquidoTextBox.Text, Decimal)))
                .AddWithValue("@VLRDESCONTO", Val(CType(VlrDescTextBox.Text, Decimal)))
                .AddWithValue("@VLRICMS", Val(CType(RetidoTextBox.Text, Decimal)))
                .AddWithValue("@VLRSUBSTITUICAO", Val(CType(VlrSubsTextBox.Text, Decimal)))
                .AddWithValue("@VLRSUBSTITUIDO", Val(CType(SubstituidoTextBox.Text, Decimal)))
                .AddWithValue("@VLROUTROS", Val(CType(VlrOutrosTextBox.Text, Decimal)))
                .AddWithValue("@CODFRETE", ModeloFreteTextBox.Text.Trim)
                .AddWithValue("@VLRFRETE", Val(CType(FreteNotaTextBox.Text, Decimal)))
                .AddWithValue("@DTAEMISSAO", oData.CToS(EmissaoMaskedTextBox.Text.Trim))
                .AddWithValue("@DTAHRANOTA", oData.CToS(DataMaskedTextBox.Text.Trim))
                .AddWithValue("@NRONOTA", NotaTextBox.Text.Trim)
                .AddWithValue("@NROSERIE", SerieTextBox.Text.Trim)
                .AddWithValue("@NROMODELO", ModeloTextBox.Text.Trim)
                .AddWithValue("@UFNOTA", UFComboBox.Text.Trim)
                ' @IDENOTA comes from the first grid row's IDENOTA cell, so the grid must hold at
                ' least one line; an empty grid throws ArgumentOutOfRangeException.
                .AddWithValue("@IDENOTA", ProdutoNotaDataGridView.Rows.Item(0).Cells("IDENOTA").Value)
                ' After Limpatela(True) both QtdeLabel and ItensLabel are empty, so these
                ' conversions throw until the labels are filled again.
                .AddWithValue("@QTAITENS", Val(CType(CType(QtdeLabel.Text.Trim, Decimal), Decimal)))
                .AddWithValue("@CODUSUARIO", ProPublicas.sUser)
                .AddWithValue("@QTAPRODUTO", CDec(ItensLabel.Text.Trim))
                .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                ' UpDateNota receives the invoice number, _manufacturerCode and bPedido. The
                ' parameter names added above must match the ones in the text it returns.
                Me.oComando.CommandText = CommandManutencao.UpDateNota(sNroNota, _manufacturerCode, bPedido)
                Me.strProd.sCodProd = String.Empty
            End With
        Catch Ex As Exception
            MessageBox.Show(Ex.Message, "Erro AtualizaNota", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub


    ''' <summary>
    ''' dQtd is ByRef, so it hands the received quantity back to the caller. If drProduto is Nothing
    ''' the method leaves at once and dQtd keeps the caller's value.
    ''' </summary>
    Private Sub PreencherGrid(ByRef dQtd As Decimal)
        Dim dComissao As Decimal = 0
        Dim dVlrTab As Decimal = 0
        Dim dVlrIPI As Decimal = 0
        Dim dVlrSub As Decimal = 0
        Dim dPerc As Decimal = 0
        Dim sTribu As String = New String(String.Empty)
        Dim sCfop As String = New String(String.Empty)
        Dim sPerc As String = New String(String.Empty)
        Dim iPos As Integer = -1
        Try
            If drProduto Is Nothing Then
                Exit Try
            End If
            'Criação das colunas da DataGrid
            If Me.ProdutoNotaDataGridView.ColumnCount = 0 Then
                DesenharNota()
                Me.ProdutoNotaDataGridView.Rows.Clear()
            End If
            ' dQtd is set before Encontrou is called, because Encontrou receives it together with
            ' iPos to handle a product that is already in the grid.
            dQtd = CDec(objAUX.FormatDec(RecebidoTextBox.Text, ProPublicas.iCasasQtd, True))
            PercLabel.Text = objAUX.FormatDec(CStr(drProduto("TRIBUTACAO")), 2, True) & "%"
            Me.BaseTextBox.Text = objAUX.FormatDec("0,00", ProPublicas.iCasasVlr, True)
            Me.PercTextBox.Text = objAUX.FormatDec("0,00", ProPublicas.iCasasVlr, True)
            'Verificar se o produto ja foi digitado e liberado a soma
            If Not Encontrou(dQtd, iPos, False, String.Empty) Then
                If bCfop Then
                    ' The CFOP comes from the CFOP form's text when bCfop is set; otherwise it
                    ' comes from the order row's NRO_CFOP.
                    sCfop = Trim(frmCfop.CfopTextBox.Text)
                Else
                    sCfop = CStr(Trim(drPedido("NRO_CFOP"))).ToString()
                End If

                ' _totalQuantity counts grid lines, while dItens sums received quantities. Both
                ' change only after the row is added below.
                sPerc = "0,00"
                dComissao = CDec(drProduto("valor_compra"))
                ' The line cost is received quantity × purchase price. The text is converted from
                ' Brazilian format for Val: "1.234,500" loses the dots to give "1234,500", the
                ' comma becomes a point to give "1234.500", and Val reads 1234.5. With
                ' valor_compra 10 the cost is 12345, formatted to iCasasVlr decimals.
                dComissao = CDec(objAUX.FormatDec(CStr(Val((RecebidoTextBox.Text).Replace(".", "").Replace(",", ".")) * CDec(dComissao)), ProPublicas.iCasasVlr, True))
                ' ICMS is computed only for code "T" as an exact, case-sensitive match. The rate
                ' comes from drIcmsEnt's CD_AUX1 when that row exists and the field is filled;
                ' otherwise it is the product's TRIBUTACAO.
                If drProduto("COD_TRIBUTACAO").ToString = "T" Then
                    If Not drIcmsEnt Is Nothing Then
                        If drIcmsEnt("CD_AUX1") <> String.Empty Then
                            dPerc = CType(Val(drIcmsEnt("CD_AUX1")) / 100, Decimal)
                            dVlrTab = (dComissao * dPerc)
                        Else
                            dPerc = CDec(drProduto("TRIBUTACAO"))
                            dVlrTab = (dComissao * dPerc)
                        End If
                    Else
                        dPerc = CDec(drProduto("TRIBUTACAO"))
                        dVlrTab = (dComissao * dPerc)
                    End If
                    ' The cost × rate product is divided by 100 once for every branch. For
                    ' example, cost 1000 with TRIBUTACAO 18 gives 18000 / 100 = 180.
                    dVlrTab = CDec(dVlrTab / 100)
                    ' The base is the line cost, the same value BaseTextBox shows below.
                    PercTextBox.Text = objAUX.FormatDec(CStr((dComissao * drProduto("TRIBUTACAO")) / 100), ProPublicas.iCasasVlr, True)
                    FormatVal.Valor(Nothing, PercTextBox, True, ProPublicas.iCasasVlr)
                Else
                    ' Any code other than "T" carries no ICMS. For code "F" the substitution value
                    ' is cost × strNota.dPerSubs / 100, so cost 500 at 10% gives 50; with no
                    ' percentage it is 0.
                    dVlrTab = 0
                    PercTextBox.Text = CStr(CDec(objAUX.FormatDec(0, ProPublicas.iCasasVlr, True)))
                    If drProduto("COD_TRIBUTACAO").ToString = "F" Then
                        If strNota.dPerSubs > 0 Then
                            dVlrSub = CDec((dComissao * strNota.dPerSubs) / 100)
                        Else
                            dVlrSub = 0
                        End If
                    Else
                        dVlrSub = 0
                    End If
                End If
                ' IPI is cost × VALOR_IPI / 100, so 1000 at 5% gives 50. It uses the cost before
                ' the general discount below.
                If drProduto("VALOR_IPI") > 0 Then
                    dVlrIPI = CDec(dComissao * drProduto("VALOR_IPI"))
                    dVlrIPI = CDec(dVlrIPI / 100)
                Else
                    dVlrIPI = 0
                End If
                ' The invoice-wide discount strNota.dPercGeral is applied after ICMS, IPI and
                ' substitution, so those taxes stay on the undiscounted cost; 1000 at 10% becomes
                ' 900. sPerc is stored in the row, and it stays "0,00" when there is no discount.
                If strNota.dPercGeral > 0 Then
                    sPerc = objAUX.FormatDec(CStr(strNota.dPercGeral), 2, True)
                    dComissao = CDec(dComissao - ((dComissao * Val((sPerc).Replace(".", "").Replace(",", "."))) / 100))
                End If
                ' This match upper-cases the code before picking the label written to the row; an
                ' unknown code gives an empty label.
                Select Case drProduto("COD_TRIBUTACAO").ToString.ToUpper
                    Case "F"
                        sTribu = "SUBSTITUIÇÃO - FONTE"
                    Case "I"
                        sTribu = "ISENTO"
                    Case "N"
                        sTribu = "NÃO TRIBUTADO"
                    Case "S"
                        sTribu = "ISS"
                    Case "T"
                        sTribu = "TRIBUTADO"
                    Case Else
                        sTribu = ""
                End Select
                ' A negative iSeq restarts from the current row count. For example, -1 with 3 rows
                ' becomes 3, and the increment makes this row 4.
                If iSeq < 0 Then iSeq = Me.ProdutoNotaDataGridView.Rows.Count
                iSeq += 1
                'Cod.Barra, Descricao, Qtde, Perc/Desc, Custo C., Custo L., Sequencia, Trib, Perc, 
                ' Emb, Uni Compra, Cod. Sit., Tabela, ICMS, IPI, CFOP, Subst., Cod Fab., N. Itens, PMU
                ' Vlr Tabela, Perc ICMS, Perc Estadual, Controla, Base Icms, IdeNota, IdeItem, PosFisc
                Me.ProdutoNotaDataGridView.Enabled = True
                ' The values must follow the column order created by DesenharNota. The discounted
                ' line cost and the purchase price each fill two columns. The note id is taken
                ' from dtNotaProd's first row, so that table must hold at least one row.
                Me.ProdutoNotaDataGridView.Rows.Add(drProduto("cod_produto"), _
                                                     drProduto("DSC_PRODUTO"), _
                                                     CDec(objAUX.FormatDec(RecebidoTextBox.Text, ProPublicas.iCasasQtd, True)), _
                                                     CDec(sPerc), _
                                                     CDec(objAUX.FormatDec(CStr(drProduto("VALOR_COMPRA")), ProPublicas.iCasasVlr, True)), _
                                                     CDec(objAUX.FormatDec(CStr(dComissao), ProPublicas.iCasasVlr, True)), _
                                                     iSeq, _
                                                     sTribu, _
                                                     CDec(objAUX.FormatDec(CStr(drProduto("TRIBUTACAO")), 2, True)), _
                                                     CDec(objAUX.FormatDec(drProduto("QTA_EMBALAGEM").ToString, ProPublicas.iCasasQtd, True)), _
                                                     drProduto("COD_UNIDADE").ToString, _
                                                     objSTR.PadL(drProduto("COD_SITUACAO").ToString, 3, "0"c), _
                                                     CDec(objAUX.FormatDec(CStr(dComissao), ProPublicas.iCasasVlr, True)), _
                                                     CDec(objAUX.FormatDec(CStr(dVlrTab), ProPublicas.iCasasVlr, True)), _
                                                     CDec(objAUX.FormatDec(CStr(dVlrIPI), ProPublicas.iCasasVlr, True)), _
                                                     CDec(objAUX.FormatDec(CStr(drProduto("VALOR_IPI")), ProPublicas.iCasasVlr, True)), _
                                                     sCfop, _
                                                     CDec(objAUX.FormatDec(CStr(dVlrSub), ProPublicas.iCasasVlr, True)), _
                                                     drProduto("COD_ALTERNATIVO").ToString, _
                                                     CDec(objAUX.FormatDec(CStr(drProduto("QTA_ESTOQUE")), ProPublicas.iCasasQtd, True)), _
                                                     drProduto("VALOR_PMU"), _
                                                     CDec(objAUX.FormatDec(CStr(drProduto("VALOR_VENDA")), ProPublicas.iCasasVlr, True)), _
                                                     CDec(objAUX.FormatDec(CStr(drProduto("PER_INTER_ESTADUAL")), ProPublicas.iCasasVlr, True)), _
                                                     CDec(objAUX.FormatDec(CStr(drProduto("PER_ESTADUAL")), ProPublicas.iCasasVlr, True)), _
                                                     drProduto("FLAG_CONTROLE").ToString, _
                                                     CDec(objAUX.FormatDec(CStr(drProduto("VALOR_COMPRA")), ProPublicas.iCasasVlr, True)), _
                                                     dtNotaProd.Rows(0)("IDE_NOTA"), _
                                                     "N")
                ' The counters change only after Rows.Add succeeds, so a failed add leaves them
                ' unchanged.
                _totalQuantity += 1
                dItens += CDec(objAUX.FormatDec(RecebidoTextBox.Text, ProPublicas.iCasasQtd, True))
                Me.ProdutoNotaDataGridView.Enabled = False
                ' BaseTextBox shows quantity × purchase price recomputed from the text, without
                ' the general discount. For example, 2 × 10 gives 20.
                Me.BaseTextBox.Text = objAUX.FormatDec(CStr((Val(RecebidoTextBox.Text.Replace(".", "").Replace(",", "."))) * drProduto("VALOR_COMPRA")), ProPublicas.iCasasVlr, True)
                FormatVal.Valor(Nothing, BaseTextBox, True, ProPublicas.iCasasVlr)
                If drProduto("VALOR_IPI") > 0 Then
                    ' The field accumulates: its current value plus this item's IPI. A field
                    ' showing 50,00, plus 2 × 100 × 5 / 100 = 10, becomes 60,00. It keeps growing
                    ' until LimpaInfo, Limpatela or IniciaTela zeroes it.
                    IPITextBox.Text = objAUX.FormatDec(CStr(Val(IPITextBox.Text.Replace(".", "").Replace(",", ".")) + (((Val(RecebidoTextBox.Text.Replace(".", "").Replace(",", "."))) * drProduto("VALOR_COMPRA") * drProduto("VALOR_IPI")) / 100)), ProPublicas.iCasasVlr, True)
                    FormatVal.Valor(Nothing, IPITextBox, True, ProPublicas.iCasasVlr)
                End If
            End If
        Catch ex As Exception
            ' Errors are only displayed. A failure after Rows.Add leaves the new row and the
            ' updated counters in place.
            MessageBox.Show(ex.Message, "Erro PreencheGrid", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

End Class
