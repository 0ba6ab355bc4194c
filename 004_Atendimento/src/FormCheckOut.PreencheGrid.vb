' Adds a product to the checkout grid in two stages that share the form's product and promotion
' rows. PreencheTela runs when a product is chosen. It checks stock, resolves which promotion row
' applies and handles scale weight and prescription rules for controlled drugs, then moves focus
' to the quantity, value or discount box, or commits through PreencheProduto. PreencheProdutoGrid
' takes the resolved _drProd and _drPrdPromo and works out the line and loyalty discounts, the
' sequence number and the gross, discount and net values. It then sends the item to the fiscal
' printer with a retry prompt and appends the row through AlimentaGridItens. Failure paths in
' PreencheTela clear _drProd, and sometimes _drPrdPromo, so a rejected product is not carried into
' the next step.
Imports ApoDesconto = Almevik.Desconto
Imports Almevik.ClassEstrutura
Imports Almevik.ProPublicas
Imports TorneRia.publica
Imports Atendimento.FuncoesClass
Imports Auxiliares
Imports Auxiliares.Publicas
Imports clsBalanca.Balanca

Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False when the price is invalid, the margin check refuses the discount or the user
    ''' declines a printer retry. Any other error is rethrown. dVlrFinal and iSeq are written back
    ''' to the caller. When bEncontrou is True, values are still computed and printed, but no new
    ''' row is added.
    ''' </summary>
    Private Function PreencheProdutoGrid(ByRef dQtd As Decimal, dQtdReceita As Decimal, sViaApli As String, ByRef dQtdApli As Decimal, _
                                         strLote As TB_LOTE, ByRef dVlrFinal As Decimal, ByRef iSeq As Integer, _
                                         dUtilizacaoDia As Decimal, Optional bEncontrou As Boolean = False) As Boolean

        Dim dPerDesc As Decimal
        Dim dValorITem As Decimal
        Dim dVlrVenda As Decimal
        Dim dVlrDes As Decimal
        Dim dPercVlrOri As Decimal
        Dim dPerDescPromocao As Decimal
        Dim dVlrDescPromocao As Decimal
        Dim dPerDesPro As Decimal
        Dim dVlrMaxDesc As Decimal
        Dim dVlrDesPro As Decimal
        ' Percentage returned by the franchising loyalty service; zero or less means that no
        ' loyalty discount applies.
        Dim dDescontoVendaOeste As Decimal
        Dim sPreco As String = ""
        Dim sRetorno As String = ""
        Dim sTipo As String = ""
        Dim Estado As String = ""
        Dim bCancel As Boolean
        Dim bDescontoLinhaValidado As Boolean
        Dim sFlgArredondamento As Boolean
        Dim Segmento As String = String.Empty
        ' Request structure for the loyalty service; the product data in dPercProd is attached to
        ' it before the call.
        Dim dPercOeste As New Integracao.ClassFranchisingBrasil.DadosDesconto
        Dim dPercProd As New Integracao.ClassFranchisingBrasil.DescProd

        Try
            ' Set first so that every Exit Function below, including the declined printer retry,
            ' reports False.
            PreencheProdutoGrid = False

            ' A zero or negative sale price is rejected before any discount is calculated.
            If _drProd.Item("VALOR_VENDA") <= 0 Then
                MessageBox.Show(Me, "Valor de Produto Inválido!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Function
            End If

            ' Non-numeric text throws here, and the outer Catch rethrows it with the method name
            ' prefixed.
            dPerDesc = Convert.ToDecimal(PerDescTextBox.Text)

            ' dValorITem is read later as the per-unit discount value; it is assigned only by this
            ' call or zeroed by the loyalty branch.
            FuncoesClass.PreencheDescontoItem(dPerDesc, dValorITem, sPreco, _drProd, _drPrdPromo, dQtd, bDescontoLinhaValidado, _EnumTipoDesconto, _
                                              oCliDataRow, _drVendedor)

            ' The margin rule can refuse the discount percentage; the item is then not added and
            ' nothing is printed.
            If Not FuncoesClass.DescontoMargem(Me, False, _oComandoLocal, NroVendaTextBox.Text.Trim, _
                                               dPerDesc, _bDescCusto, _dDescMargem, _sDescLinha, _drProd) Then
                Return False
            End If

            ' The inner Try means a failed loyalty lookup only shows a warning and the sale
            ' continues with the normal discount; the Finally always closes the waiting alert.
            Try

                ' The lookup needs all of these: sale type other than "D", a product flagged "S"
                ' in FLAG_FIDELIDADE, a customer with a CPF/CNPJ, and the loyalty discount form
                ' configured.
                If _sVenda <> "D" AndAlso _drProd.Table.Columns.Contains("FLAG_FIDELIDADE") AndAlso _drProd.Item("FLAG_FIDELIDADE") = "S" Then
                    If Not oCliDataRow Is Nothing Then
                        If oCliDataRow.Item("CNPJ_CPF") <> String.Empty Then

                            If _strFidel.sTipo = Integracao.ClassFranchisingBrasil.FormaDesconto.Fidelidade Then
                                Auxiliar.FechaShow(_oMsg)
                                _oMsg = New FrmShowAlert
                                _oMsg.lblMSG.Text = "Verificando Desconto Fidelidade!"
                                _oMsg.Show(Me)
                                _oMsg.lblMSG.Refresh()
                                _oMsg.Refresh()

                                dPercOeste.strComunicacao.sApi = _strFidel.sUrl

                                dPercProd = New Integracao.ClassFranchisingBrasil.DescProd

                                ' The card flag is 1 only when the customer has a non-blank
                                ' external code, which is also sent as the card number.
                                If Not oCliDataRow.Item("COD_EXTERNO") Is DBNull.Value AndAlso oCliDataRow.Item("COD_EXTERNO").ToString.Trim <> String.Empty Then
                                    dPercProd.ifidelidade = 1
                                Else
                                    dPercProd.ifidelidade = 0
                                End If

                                dPercProd.sCpf = oCliDataRow.Item("CNPJ_CPF")
                                dPercProd.sCartao = Convert.ToString(oCliDataRow.Item("COD_EXTERNO"))
                                dPercProd.sEan = _drProd.Item("COD_PRODUTO")
                                dPercProd.Dvenda = _drProd.Item("VALOR_VENDA")
                                dPercProd.dDesconto = dPerDesc

                                dPercOeste.strProd = dPercProd
                                dDescontoVendaOeste = Integracao.ClassFranchisingBrasil.Desconto(dPercOeste)

                                ' A positive loyalty percentage goes into the promotion fields and
                                ' the line discount is zeroed. For example, a price of 20.00 at
                                ' 15% gives dVlrDescPromocao 3.00, while the fiscal discount and
                                ' net value below are then computed from a zero per-unit discount.
                                If dDescontoVendaOeste > 0 Then
                                    sTipo = "*"
                                    dPercVlrOri = CDec(objAUX.FormatDec(_drProd.Item("VALOR_VENDA"), iCasasVlr, True))
                                    dPerDescPromocao = dDescontoVendaOeste
                                    dVlrDescPromocao = (dPerDescPromocao * dPercVlrOri) / 100
                                    PercPromoLabel.Text = objAUX.FormatDec(dPerDescPromocao, 2, True) & "%"

                                    dPerDesc = 0
                                    dValorITem = 0
                                    ' Estado is filled only here and is later written into cell
                                    ' 100 of the new row.
                                    Estado = "Fidelidade Rede Parceira " & objAUX.FormatDec(dDescontoVendaOeste, 2, True) & "%"
                                End If

                            End If

                        End If
                    End If

                End If

            Catch ex As Exception
                MessageBox.Show(Me, "Não Foi Possivel Verificar Desconto Fidelidade!",
                                                       "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                Auxiliar.FechaShow(_oMsg)
            End Try

            'NovoDesconto
            If Not bDescontoLinhaValidado Then
                sTipo = "*"
                dPerDescPromocao = dPerDesc
                dVlrDescPromocao = dValorITem
                PercPromoLabel.Text = objAUX.FormatDec(dPerDescPromocao, 2, True)
            Else
                dPerDesPro = dPerDesc
                dVlrDes = dValorITem

            End If

            'NovoDesconto

            dVlrMaxDesc = dPerDesc


            ' The rounding flag counts as on for every value except "N"; it is used as the
            ' FormatDec argument when formatting the gross value.
            sFlgArredondamento = (Publicas.drEmpresa("FLG_ARREDONDAMENTO").ToString <> "N")

            ' A new sequence is computed only when there are no card items: the highest value in
            ' column 23 plus one. Rows holding 1, 3 and 2 give 4, and an empty grid gives 1.
            ' Otherwise the caller's iSeq is kept.
            If _dtICartao.Rows.Count <= 0 Then
                iSeq = 0
                For liCont As Integer = 0 To ProdutoDataGridView.RowCount - 1
                    With ProdutoDataGridView.Rows(liCont)
                        If iSeq < .Cells.Item(23).Value Then
                            iSeq = .Cells.Item(23).Value
                        End If
                    End With
                Next
                iSeq = iSeq + 1
            End If
            ' Total discount is the per-unit discount times the quantity. The Arredondar result on
            ' the next line replaces the formatted value, so 1.50 with a quantity of 2 gives 3.00
            ' under that routine's rounding.
            dVlrDesPro = CDec(objAUX.FormatDec((dValorITem * dQtd), iCasasVlr, True))
            dVlrDesPro = Arredondar("V", dValorITem, dQtd, "", "S"c)

            ' The unit price is fixed to iCasasVlr decimals before the gross value is derived from
            ' it through Arredondar.
            dPercVlrOri = CDec(objAUX.FormatDec(_drProd.Item("VALOR_VENDA"), iCasasVlr, True))
            dVlrVenda = CDec(objAUX.FormatDec((dQtd * dPercVlrOri), 2, Not sFlgArredondamento))
            dVlrVenda = Arredondar("V", dPercVlrOri, dQtd, "", "S"c)

            ' Net equals gross minus total discount at 2 decimals. For example, 2 x 10.00 = 20.00,
            ' and a 3.00 discount gives 17.00.
            dVlrFinal = CDec(objAUX.FormatDec((dVlrVenda - dVlrDesPro), 2, True))

            ' Printing happens only for a fiscal printer and sale types other than "D". The
            ' description packs CEST, classification and product name separated by "#", and the
            ' discount is sent as an amount ("$").
            If _bEcf AndAlso _sVenda <> "D" Then

                With _drProd
                    _strPrdFiscal = New ImpressoraFiscal.Fiscal.Item
                    _strPrdFiscal.sCodigo = .Item("COD_PRODUTO")
                    _strPrdFiscal.sCodTributacao = .Item("COD_TRIBUTACAO").ToString
                    _strPrdFiscal.sDescricao = "#" & .Item("DSC_CEST").ToString.Trim & _
                                               "#" & .Item("DSC_CLASSIFICACAO").ToString.Trim & "#" & .Item("DSC_PRODUTO").ToString.Trim

                    _strPrdFiscal.sQuantidade = objAUX.FormatDec(dQtd, iCasasQtd, True)
                    _strPrdFiscal.sTipoDesconto = "$"
                    _strPrdFiscal.sTributacao = .Item("PER_TRIBUTACAO")
                    _strPrdFiscal.sUnidade = .Item("COD_UNIDADE").ToString
                    _strPrdFiscal.sUnitario = objAUX.FormatDec(dPercVlrOri, iCasasVlr, True)
                    _strPrdFiscal.sVlDesconto = objAUX.FormatDec(dVlrDesPro, 2, True)
                    _strPrdFiscal.iSisCsDcQt = iCasasQtd
                    _strPrdFiscal.iSisCsDcVl = iCasasVlr

                    _strPrdFiscal.sVlAcrescimo = "0"
                    _strPrdFiscal.sFlgArredondamento = Trim(.Item("FLAG_ARREDONDAMENTO").ToString)
                    _strEstPrdFiscal = New ImpressoraFiscal.Fiscal.EstProduto
                    _strEstPrdFiscal.sCodigo = .Item("COD_PRODUTO")
                    ' The fiscal sequence is the next grid position, computed before the row is
                    ' added.
                    _strEstPrdFiscal.sSeqFis = ProdutoDataGridView.Rows.Count + 1
                    _strEstPrdFiscal.sLiquido = objAUX.FormatDec(dVlrFinal, iCasasVlr, True)

                End With

                ' ImprimeItemVenda returns True on success, which ends the loop. Its last argument
                ' is True only for the first item of the sale. On failure the printer message is
                ' shown and the user may retry; answering No returns False and adds no row.
                While Not bCancel
                    bCancel = ImprimeItemVenda(_drCaixa.Item("COD_IMPRESSORA_FISCAL").ToString.ToUpper, sRetorno, _strPrdFiscal, _
                                               _strEstPrdFiscal, ProdutoDataGridView.Rows.Count = 0)
                    If Not bCancel Then
                        If Not sRetorno = String.Empty Then
                            MessageBox.Show(Me, sRetorno, "Erro Imprimir Item", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                        If MessageBox.Show(Me, "Tenta Novamente ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.No Then
                            bCancel = True
                            Exit Function
                        End If
                    End If

                    ' After a successful print _bErro is False; after a failed attempt that the
                    ' user retries, it stays True.
                    _bErro = Not bCancel
                End While
            End If

            ' With bEncontrou True, the caller gets dVlrFinal and iSeq back but no row is appended
            ' here.
            If bEncontrou = False Then

                Call FuncoesClass.AlimentaGridItens(dQtd, dPerDescPromocao, dVlrDescPromocao, _
                                                    dPerDesPro, dVlrDes, dVlrFinal, sTipo, dVlrVenda, iSeq, sPreco, _
                                                    strLote, sViaApli, dQtdApli, dUtilizacaoDia, dQtdReceita, dVlrMaxDesc, _
                                                    dVlrDesPro, _sVenda, _bReceitaIde, _drProd, _drPrdPromo, _dtReceita, _
                                                    ProdutoDataGridView, ItensLabel, VendedorTextBox.Text.Trim, True)

                ' Cell 100 is written on the last grid row, on the assumption that
                ' AlimentaGridItens has just appended the new item there.
                If Estado <> String.Empty Then
                    ProdutoDataGridView.Rows.Item(ProdutoDataGridView.RowCount - 1).Cells.Item(100).Value = Estado
                End If
            End If

            PreencheProdutoGrid = True

        Catch ex As Exception

            ' Callers receive the method name followed by the original message.
            Throw New Exception("PreencheProdutoGrid - " & vbCrLf & ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Errors are shown in a message box and not rethrown. Exit paths that reject the product clear
    ''' _drProd and return focus to the product box.
    ''' </summary>
    Private Sub PreencheTela()
        Dim sAltera As String = New String(String.Empty)
        Dim sSeq As New String(String.Empty)
        Dim sCodPromocao As String = New String(String.Empty)
        Dim sCodPromocao1 As String = New String(String.Empty)
        Dim dtFracao As New DataTable
        Dim dtEstoqueTemp As New DataTable
        Dim bProdCalc As Boolean
        Dim bProdTabela As Boolean = False
        Dim bValorAlterado As Boolean = False
        Dim bLeitura As Boolean
        Dim bCancelarLeitura As Boolean = False
        Dim bReceitaPbm As Boolean
        Dim dValorITem As Decimal
        Dim dQtdEstoqueAtual As Decimal

        Try
            ProdutoTextBox.Text = _drProd.Item("DSC_PRODUTO")
            bProdTabela = False
            bValorAlterado = False
            bLeitura = False

            ' sAltera "S" tells VerificaValor that price alteration is enabled.
            If _bAlteracaoValor Then
                sAltera = "S"
            End If

            ' Quantity of this product already in the grid; the stock check asks for that plus
            ' one, so 2 units already listed means 3 are checked.
            dQtdEstoqueAtual = FuncoesClass.VerificaQtdProd(ProdutoDataGridView, _drProd.Item("COD_PRODUTO"))

            ' The check runs unless stockless sales are allowed, but it always runs for controlled
            ' products. It is skipped in F6 mode and for sale types "D" and "C".
            If Not _bSemEstoque OrElse _drProd.Item("FLAG_CONTROLE").ToString.Trim = "S" Then
                If Not _bF6 AndAlso _sVenda <> "D" AndAlso _sVenda <> "C" AndAlso Not VerificaEstoque(1 + dQtdEstoqueAtual, _
                                                                                                      _drCaixa.Item("COD_USUARIO_SISTEMA").ToString.Trim, _
                                                                                                      NroVendaTextBox.Text.Trim, _
                                                                                                      _drProd, _oComandoLocal, True, _bSemEstPsi, _bAutori) Then
                    _drProd = Nothing
                    ProdutoTextBox.Focus()
                    ProdutoTextBox.Select()
                    ProdutoTextBox.SelectAll()
                    Exit Sub
                End If

            End If


            ' Reset so that a promotion row from the previous product cannot carry over.
            _drPrdPromo = Nothing

            ' Precedence: the form's selected promotion (FLAG_TABELA "L" marks a table promotion),
            ' then the company's default table found by PesquisaPromocao, whose code goes to
            ' sCodPromocao1, else none.
            If Not _drPromocao Is Nothing Then
                sCodPromocao = _drPromocao.Item("COD_PROMOCAO").ToString.Trim
                bProdTabela = _drPromocao.Item("FLAG_TABELA").ToString.ToUpper = "L"
            ElseIf Publicas.drEmpresa("COD_TABELA_PADRAO").ToString() <> String.Empty AndAlso Publicas.drEmpresa("COD_TABELA_PADRAO").ToString.Trim <> "0" Then

                _drPrdPromo = PesquisaPromocao(Publicas.drEmpresa("COD_TABELA_PADRAO").ToString.Trim, _oComandoLocal)

                If Not _drPrdPromo Is Nothing Then
                    sCodPromocao1 = _drPrdPromo.Item("COD_PROMOCAO").ToString.Trim
                Else
                    sCodPromocao = String.Empty
                End If
            Else
                sCodPromocao = String.Empty
            End If

            ' With card items and _sInfProd "S", the product is checked against them.
            ' PromocaoProduto runs only when the check fails; a product that belongs keeps
            ' whatever _drPrdPromo was set above.
            If _sInfProd.ToUpper = "S" AndAlso _dtICartao.Rows.Count > 0 Then

                If Not VerificaProdCartao(False, _drProd.Item("COD_PRODUTO").ToString, 0, 0, True, dValorITem, "", "", "", "", "") Then
                    _bVerificou = True
                    ' With "S" the warning is only informative and processing continues. A
                    ' controlled product with "N" is refused and the method exits.
                    If _sProdutoPertenceOrcamento = "S" Then
                        MessageBox.Show(Me, "Produto " & _drProd.Item("DSC_PRODUTO").ToString & ", não Pertence ao Orçamento !", _
                                        "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                    ElseIf _sProdutoPertenceOrcamento.ToUpper = "N" AndAlso _
                           _drProd.Item("FLAG_CONTROLE").ToString.ToUpper = "S" Then
                        MessageBox.Show(Me, "Produto " & _drProd.Item("DSC_PRODUTO").ToString & ", Controlado não Pertence ao Orçamento !", _
                                        "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        ProdutoTextBox.Select()
                        ProdutoTextBox.SelectAll()
                        Exit Sub
                    End If

                    _drPrdPromo = FuncoesClass.PromocaoProduto(_oComandoLocal, _drProd, sCodPromocao, bProdTabela, _
                                                               Me, bValorAlterado, sCodPromocao1)
                End If
            Else
                _drPrdPromo = FuncoesClass.PromocaoProduto(_oComandoLocal, _drProd, sCodPromocao, bProdTabela, _
                                                           Me, bValorAlterado, sCodPromocao1)
            End If

            ' When bValorAlterado is True, the whole entry flow is skipped and the Else at the end
            ' clears the product.
            If Not bValorAlterado Then
                ValorTextBox.Text = objAUX.FormatDec(_drProd.Item("VALOR_VENDA"), iCasasVlr, True)
                ' The value box is editable when VerificaValor allows it, given the F8 mode,
                ' sAltera, the seller's permission and whether the price is zero.
                ValorTextBox.Enabled = (VerificaValor(_bF8, sAltera, _drVendedor.Item("ID_ALTERA_VALORES").ToString.ToUpper, Convert.ToDecimal(ValorTextBox.Text) = 0))

                ' bProdCalc marks an already calculated price. That means either a promotion row
                ' whose FLAG_TABELA is not "Q", or a product validity date on or after the billing
                ' date combined with a percentage or value discount.
                If Not _drPrdPromo Is Nothing AndAlso _drPrdPromo.Item("FLAG_TABELA") <> "Q" Then
                    bProdCalc = True
                ElseIf _drProd.Item("DTA_VALIDADE").ToString <> String.Empty AndAlso _
                        _oData.DToDT(_drProd.Item("DTA_VALIDADE")) >= _oData.DToDT(Publicas.drEmpresa("DTA_FATURAMENTO").ToString) Then

                    If _drProd.Item("PORCENTO_DESCONTO") > 0 OrElse _drProd.Item("VALOR_DESCONTO_1") > 0 Then
                        bProdCalc = True
                    End If
                End If

                ' bLeitura means the barcode data refers to this same product, so the scale is
                ' skipped and the barcode quantity is used.
                If Not _strBarra.sCodProd Is Nothing AndAlso _strBarra.sCodProd.ToString = _drProd.Item("COD_PRODUTO").ToString Then
                    bLeitura = True
                Else
                    bLeitura = False
                End If

                'Balanca
                If _drProd.Item("COD_TIPO_PRODUTO").ToString = "P" AndAlso Not String.IsNullOrEmpty(_drCaixa.Item("COD_BALANCA").ToString.Trim) AndAlso Not bLeitura Then

                    If Not BuscarPesoBalanca(_drCaixa.Item("COD_BALANCA").ToString.Trim, _
                                             _drCaixa.Item("DSC_BALANCA").ToString.Trim, _
                                             _drCaixa.Item("FLG_PADRAO_BALANCA").ToString.Trim, _
                                             _drCaixa.Item("IDE_PORTA_BALANCA").ToString.Trim, _
                                             _drCaixa.Item("DSC_AUXILIAR_BALANCA").ToString.Trim, _
                                             _drCaixa.Item("COD_TERMINAL").ToString.Trim, _
                                             ValorTextBox.Text, "S") Then
                        _drProd = Nothing
                        ProdutoTextBox.Focus()
                        ProdutoTextBox.Select()
                        ProdutoTextBox.SelectAll()
                        Exit Sub
                    End If

                    QtdTextBox.Text = objAUX.FormatDec(_Peso, iCasasQtd, True)
                    _bPopKeyAll = False
                    Enter_KeyDown(QtdTextBox, New KeyEventArgs(Keys.Enter))
                    Exit Sub
                End If

                ' Applies to the pharmacy branch ("M") unless the seller may sell controlled
                ' products without a prescription. An identified prescription is validated against
                ' the last row of _dtReceita.
                If Trim(Publicas.drEmpresa("COD_RAMO").ToString.ToUpper) = "M" AndAlso _drVendedor.Item("FLG_CONTROLADOS_SEM_RECEITA").ToString.Trim <> "S" Then
                    'Drogarias
                    If _bReceitaIde Then
                        _iRec = _dtReceita.Rows.Count - 1
                        bCancelarLeitura = Not FuncoesClass.Drogaria(Me, _drProd, _dtReceita.Rows(_iRec))

                    ElseIf _drProd.Item("FLAG_CONTROLE").ToString.Trim = "S" Then

                        ' A controlled product without a prescription is blocked by default. If a
                        ' PBM authorization code exists, _bPbmReceita decides, so a code with
                        ' _bPbmReceita False lets the sale continue.
                        bReceitaPbm = True
                        If Not _strPbmAut.sCodPbm Is Nothing AndAlso _strPbmAut.sCodPbm <> String.Empty Then
                            bReceitaPbm = _bPbmReceita
                        End If

                        If bReceitaPbm Then
                            bCancelarLeitura = True
                            MessageBox.Show(Me, _drProd.Item("DSC_PRODUTO") & vbCrLf & "Controlado SEM Identificação de Cliente e/ou Receita !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If

                    End If

                    If bCancelarLeitura Then
                        ' The F10 button handler is invoked as if the button had been clicked.
                        Call F10Button_Click(F10Button, New System.EventArgs)
                    End If

                    ' Only a blocked controlled product without an identified prescription is
                    ' cleared here. After Drogaria's checks the flow continues.
                    If Not _bReceitaIde AndAlso _drProd.Item("FLAG_CONTROLE").ToString.Trim = "S" Then
                        If bReceitaPbm Then
                            _drPrdPromo = Nothing
                            _drProd = Nothing
                            Exit Sub
                        End If
                    End If
                End If

                ' VB compares a Nothing string as empty, so only a real barcode read fills the
                ' quantity and simulates Enter.
                If _strBarra.sCodProd <> String.Empty Then
                    QtdTextBox.Text = objAUX.FormatDec(_strBarra.dQtd, iCasasQtd, True)
                    _bPopKeyAll = False
                    Enter_KeyDown(QtdTextBox, New KeyEventArgs(Keys.Enter))
                Else

                    ' Focus chain: the quantity box if it is enabled; otherwise the value box if
                    ' editing is allowed; a zero price is refused; otherwise the discount box or a
                    ' direct commit.
                    If QtdTextBox.Enabled Then
                        QtdTextBox.Focus()
                        QtdTextBox.SelectAll()

                    Else

                        If VerificaValor(_bF8, sAltera, _drVendedor.Item("ID_ALTERA_VALORES").ToString.ToUpper, Convert.ToDecimal(ValorTextBox.Text) = 0) Then
                            If Not ValorTextBox.Enabled Then
                                ValorTextBox.Enabled = True
                            End If
                            ValorTextBox.Select()
                            ValorTextBox.SelectAll()

                        ElseIf Convert.ToDecimal(ValorTextBox.Text) = 0 Then
                            MessageBox.Show(Me, "Sistema Não Permite Venda de Produto Sem Valor !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            ProdutoTextBox.Focus()
                            ProdutoTextBox.SelectAll()

                        Else
                            If PerDescTextBox.Enabled AndAlso _drProd.Item("FLAG_MAXIMO").ToString <> "N" AndAlso _
                                _drProd.Item("FLAG_DESCONTO").ToString <> "N" Then

                                'NovoDesconto
                                If (bProdCalc AndAlso _EnumTipoDesconto <> ApoDesconto.TipoDesconto.FixoBruto) OrElse Not bProdCalc Then
                                    PerDescTextBox.Focus()
                                    PerDescTextBox.SelectAll()

                                Else
                                    'NovoDesconto
                                    If IsNumeric(ValorTextBox.Text) AndAlso Convert.ToDecimal(ValorTextBox.Text) > 0 Then
                                        PreencheProduto()
                                    Else
                                        MessageBox.Show(Me, "Valor Inválido !", _
                                                        "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                        ProdutoTextBox.Focus()
                                        ProdutoTextBox.SelectAll()
                                        ProdutoTextBox.Select()
                                    End If
                                End If
                            Else
                                'NovoDesconto
                                If IsNumeric(ValorTextBox.Text) AndAlso Convert.ToDecimal(ValorTextBox.Text) > 0 Then
                                    PreencheProduto()
                                Else
                                    MessageBox.Show(Me, "Valor Inválido !", _
                                                    "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                    ProdutoTextBox.Focus()
                                    ProdutoTextBox.SelectAll()
                                    ProdutoTextBox.Select()
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                ' Reached when the promotion lookup altered the value; both rows are cleared so
                ' that nothing from this product remains.
                ProdutoTextBox.Focus()
                ProdutoTextBox.SelectAll()
                _drPrdPromo = Nothing
                _drProd = Nothing

            End If

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro PreencheTela", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub
End Class
