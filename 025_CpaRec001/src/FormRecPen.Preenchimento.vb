' Adds a received product to the FormRecPen receiving grid, or finds it if it is already listed,
' and refreshes the running totals shown on the form. PreencherGrid reads the selected product row
' (_drProduto) and the quantity typed in RecebidoTextBox. When an operation row (_drOperacao) is
' present, its tax, IPI and situation fields take the place of the product's own. It works out the
' line total, ICMS, ICMS-ST and IPI, appends one positional row to ProdutosDataGridView, then
' calls CalculaOutros, AtualizaGrid and Calcula_Digitado before updating the summary labels. The
' ByRef arguments hand the converted quantity, the row position and the order number back to the
' caller.
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Almevik

Partial Public Class FormRecPen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' dQtd is an output only: the value passed in is overwritten from RecebidoTextBox. iPosicao
    ''' and iOrdem are also returned by reference. dUnitario and dDesc override the product's
    ''' purchase price and the note's general discount only when they are greater than zero. sAltera
    ''' goes into the row as given, or as "N" when it is empty.
    ''' </summary>
    Private Sub PreencherGrid(ByRef dQtd As Decimal, ByVal bIgual As Boolean, ByVal sAltera As String, ByVal dDesc As Decimal, ByVal dUnitario As Decimal, ByRef iPosicao As Integer, ByRef iOrdem As Integer)
        Dim sTrib As String = New String(vbNullString)
        Dim sCfop As String = New String(vbNullString)
        Dim dIPI As Decimal = 0
        Dim dValorTotal As Decimal = 0
        Dim dValorIPI As Decimal = 0
        Dim sDesc As String = New String(vbNullString)
        Dim sValorUnitario As String = New String(vbNullString)
        Dim dValorTributo As Decimal = 0
        Dim dValorIcmsSt As Decimal = 0
        Dim dPerc As Decimal = 0
        Dim sSituacao As String = New String(vbNullString)
        Dim sProduto As String = New String(vbNullString)

        Try
            ' With no product row loaded, nothing runs, and every ByRef argument comes back
            ' unchanged.
            If Not _drProduto Is Nothing Then   'Se achou o produto...
                'Carrega as informacoes basicas do produto
                'Verifica se devera fazer o desenho do grid do recebimento
                If ProdutosDataGridView.ColumnCount = 0 Then
                    ' The columns are built only the first time, when the grid still has none.
                    ' Every row added below depends on that column layout.
                    Desenhar()
                    ProdutosDataGridView.Rows.Clear()
                End If

                ' The typed quantity always replaces whatever dQtd held on entry.
                dQtd = Convert.ToDecimal(objAUX.FormatDec(RecebidoTextBox.Text, ProPublicas.iCasasQtd, True))

                'se o token eh pre recebimento, eh gravado a quantidade em estoque e nao a quantidade de embalagens!
                If Not _drProduto Is Nothing Then
                    If _drProduto("PER_CONVERSOR") <= 0 Then
                        If _drProduto("QTA_EMBALAGEM") > 0 Then
                            ' The quantity is turned into packages only when the product has no
                            ' conversion factor. For example, 24 received with QTA_EMBALAGEM 12
                            ' gives dQtd = 2.
                            dQtd = dQtd / _drProduto("QTA_EMBALAGEM")
                        End If
                    End If
                End If


                ' The product's tax rate is shown, and the base and tax boxes are reset before any
                ' new value is computed.
                PercLabel.Text = objAUX.FormatDec(_drProduto("TRIBUTACAO"), 2, True) & "%"
                BaseTextBox.Text = objAUX.FormatDec("0,00", ProPublicas.iCasasVlr, True)
                PercTextBox.Text = objAUX.FormatDec("0,00", ProPublicas.iCasasVlr, True)


                ' A new row is built only when Encontrou does not report the product as already
                ' present in the grid.
                If Not Encontrou(dQtd, iOrdem, False, "", bIgual, dUnitario, String.Empty) Then     'primeiro valida se ja nao esta no grid
                    ' iOrdem is 1-based and iPosicao is the 0-based index of the row about to be
                    ' added. With 3 rows, iOrdem = 4 and iPosicao = 3.
                    iOrdem = ProdutosDataGridView.RowCount + 1
                    iPosicao = ProdutosDataGridView.RowCount

                    'logica para encontrar a cfop
                    If _bCfop Then
                        ' The CFOP is chosen in order of priority: the CFOP form when _bCfop is
                        ' set, then the operation's COD_CFOP, then this form's own CfopTextBox.
                        sCfop = Trim(_frmCfop.CfopTextBox.Text)
                    Else
                        If Not _drOperacao Is Nothing Then
                            sCfop = _drOperacao("COD_CFOP").ToString
                        Else
                            sCfop = Trim(CfopTextBox.Text)
                        End If

                    End If

                    ' _dQtde counts the distinct lines added, while _dItens adds up their
                    ' quantities.
                    _dQtde += 1
                    _dItens += Convert.ToDecimal(objAUX.FormatDec(dQtd, ProPublicas.iCasasQtd, True))
                    sDesc = "0,00"
                    'fim da logica para achar cfop

                    If dUnitario > 0 Then
                        dValorTotal = dUnitario
                    Else
                        dValorTotal = _drProduto("valor_compra")
                    End If
                    ' Line total before discount: 2 packages at 10,50 give 21,00.
                    dValorTotal = Convert.ToDecimal(objAUX.FormatDec(dQtd * dValorTotal, ProPublicas.iCasasVlr, True))
                    'logica para encontrar o tributo

                    If Not _drOperacao Is Nothing Then
                        ' For code "T", ICMS uses the operation's rate. At 18%, a total of 21,00
                        ' gives 21,00 × 18 / 100 = 3,78. For "F", only ICMS-ST is computed, from
                        ' the note's dPerSubs. Every other code leaves both at zero.
                        If _drOperacao("COD_TRIBUTACAO").ToString = "T" Then    'N/A,Isenta,Tributada,Outras,Substituto
                            dPerc = _drOperacao("PER_TRIBUTACAO")
                            dValorTributo = dValorTotal * dPerc
                            dValorTributo = dValorTributo / 100
                            PercTextBox.Text = objAUX.FormatDec(dValorTributo, ProPublicas.iCasasVlr, True)
                            FormatVal.Valor(Nothing, PercTextBox, True, ProPublicas.iCasasVlr)
                        Else
                            dValorTributo = 0
                            dPerc = 0
                            PercTextBox.Text = "0%"
                            If _drOperacao("COD_TRIBUTACAO").ToString = "F" Then
                                If _strNota.dPerSubs > 0 Then
                                    dValorIcmsSt = (dValorTotal * _strNota.dPerSubs) / 100
                                Else
                                    dValorIcmsSt = 0
                                End If
                            Else
                                dValorIcmsSt = 0

                            End If

                        End If

                        ' The IPI rate comes from the operation. At 10%, a total of 21,00 gives
                        ' 2,10. dIPI keeps the rate itself for its own grid column.
                        If _drOperacao("VLR_IPI") > 0 Then
                            dIPI = _drOperacao("VLR_IPI")
                            dValorIPI = dValorTotal * _drOperacao("VLR_IPI")
                            dValorIPI = dValorIPI / 100
                        Else
                            dValorIPI = 0
                        End If

                        _drTrib = Nothing
                        ' Looks up the tax description whose code matches the upper-cased code.
                        ' When nothing matches, sTrib stays empty.
                        _drTrib = _dtTrib.Select("COD_TRIBUTACAO='" & _drOperacao("COD_TRIBUTACAO").ToString.ToUpper & "'")
                        If _drTrib.Length > 0 Then
                            sTrib = _drTrib(0)("DSC_TRIBUTACAO").ToString.ToUpper
                        Else
                            sTrib = ""
                        End If

                        ' The situation code is later left-padded to three characters with "0", so
                        ' "60" becomes "060".
                        sSituacao = _drOperacao("COD_SITUACAO").ToString

                    Else        'caso nao tiver operacao) cadastrada
                        ' Without an operation, the rate comes from _drIcmsEnt PER_ALIQUOTA when
                        ' that is positive. Otherwise it falls back to the product's TRIBUTACAO.
                        ' All three paths divide by 100 once, below.
                        If _drProduto("COD_TRIBUTACAO").ToString = "T" Then    'N/A,Isenta,Tributada,Outras,Substituto
                            If Not _drIcmsEnt Is Nothing Then
                                If _drIcmsEnt("PER_ALIQUOTA") > 0 Then
                                    dPerc = _drIcmsEnt("PER_ALIQUOTA")
                                    dValorTributo = dValorTotal * dPerc
                                Else

                                    dPerc = _drProduto("TRIBUTACAO")
                                    dValorTributo = dValorTotal * dPerc
                                End If

                            Else
                                dPerc = _drProduto("TRIBUTACAO")
                                dValorTributo = dValorTotal * dPerc
                            End If
                            dValorTributo = dValorTributo / 100
                            PercTextBox.Text = objAUX.FormatDec(dValorTotal * _drProduto("TRIBUTACAO") / 100, ProPublicas.iCasasVlr, True)
                            FormatVal.Valor(Nothing, PercTextBox, True, ProPublicas.iCasasVlr)
                        Else
                            dValorTributo = 0
                            PercTextBox.Text = "0%"
                            ' ICMS-ST follows the same rule as the operation branch, using the
                            ' product's code instead.
                            If _drProduto("COD_TRIBUTACAO").ToString = "F" Then
                                If _strNota.dPerSubs > 0 Then
                                    dValorIcmsSt = (dValorTotal * _strNota.dPerSubs) / 100
                                Else
                                    dValorIcmsSt = 0
                                End If
                            Else
                                dValorIcmsSt = 0

                            End If
                        End If

                        ' IPI is read from the product's VALOR_IPI, because no operation row is
                        ' available here.
                        If _drProduto("VALOR_IPI") > 0 Then
                            dIPI = _drProduto("VALOR_IPI")
                            dValorIPI = dValorTotal * _drProduto("VALOR_IPI")
                            dValorIPI = dValorIPI / 100
                        Else
                            dValorIPI = 0
                        End If

                        _drTrib = Nothing
                        _drTrib = _dtTrib.Select("COD_TRIBUTACAO='" & _drProduto("COD_TRIBUTACAO").ToString.ToUpper & "'")
                        If _drTrib.Length > 0 Then
                            sTrib = _drTrib(0)("DSC_TRIBUTACAO").ToString.ToUpper
                        Else
                            sTrib = ""
                        End If

                        sSituacao = _drProduto("COD_SITUACAO").ToString

                    End If

                    ' The unit price text feeds both the grid cell and the base and IPI sums
                    ' computed after the row is added.
                    If dUnitario > 0 Then
                        sValorUnitario = objAUX.FormatDec(dUnitario, ProPublicas.iCasasVlr, True)
                    Else
                        sValorUnitario = objAUX.FormatDec(_drProduto("VALOR_COMPRA"), ProPublicas.iCasasVlr, True)
                    End If

                    ' The discount is chosen in order of priority: the dDesc argument, then the
                    ' note's dPercGeral, then the "0,00" set earlier.
                    If dDesc > 0 Then
                        sDesc = objAUX.FormatDec(dDesc, 2, True)
                    Else
                        If _strNota.dPercGeral > 0 Then
                            sDesc = objAUX.FormatDec(_strNota.dPercGeral, 2, True)
                        End If
                    End If

                    ' Dots are removed as thousands separators and the comma becomes a decimal
                    ' point so that Val can read it. "5,00" becomes 5, so a total of 100 drops to
                    ' 95.
                    dValorTotal = dValorTotal - (dValorTotal * Val(sDesc.Replace(".", "").Replace(",", ".")) / 100)

                    'altera o grid
                    ProdutosDataGridView.Enabled = True

                    ' _bTecnica decides whether the grid shows the technical description or the
                    ' commercial one.
                    If _bTecnica Then
                        sProduto = _drProduto("DSC_TECNICO").ToString.Trim
                    Else
                        sProduto = _drProduto("DSC_PRODUTO").ToString.Trim
                    End If

                    ' The values are positional and must follow the column order created by
                    ' Desenhar. The discounted total appears twice, the second and fourth quantity
                    ' columns start at zero, and the trailing zeros and empty strings fill columns
                    ' this method does not compute.
                    ProdutosDataGridView.Rows.Add(_drProduto("cod_produto"),
                                                  sProduto,
                                                  Convert.ToDecimal(objAUX.FormatDec("0,00", ProPublicas.iCasasQtd, True)),
                                                  Convert.ToDecimal(objAUX.FormatDec(dQtd, ProPublicas.iCasasQtd, True)),
                                                  Convert.ToDecimal(objAUX.FormatDec("0,00", ProPublicas.iCasasQtd, True)),
                                                  Convert.ToDecimal(sDesc),
                                                  Convert.ToDecimal(sValorUnitario),
                                                  Convert.ToDecimal(objAUX.FormatDec(dValorTotal, ProPublicas.iCasasVlr, True)),
                                                iOrdem,
                                                  sTrib,
                                                  Convert.ToDecimal(objAUX.FormatDec(dPerc, 2, True)),
                                                  Convert.ToDecimal(objAUX.FormatDec(dValorTributo, ProPublicas.iCasasVlr, True)),
                                                  Convert.ToDecimal(objAUX.FormatDec(dValorIcmsSt, ProPublicas.iCasasVlr, True)),
                                                  Convert.ToDecimal(objAUX.FormatDec(_drProduto("QTA_EMBALAGEM").ToString, ProPublicas.iCasasQtd, True)),
                                                  _drProduto("COD_UNIDADE").ToString,
                                                  objSTR.PadL(sSituacao, 3, "0"c),
                                                  Convert.ToDecimal(objAUX.FormatDec(dValorTotal, ProPublicas.iCasasVlr, True)), Convert.ToDecimal(objAUX.FormatDec(dValorIPI, ProPublicas.iCasasVlr, True)),
                                                  Convert.ToDecimal(objAUX.FormatDec(dIPI, ProPublicas.iCasasVlr, True)), sCfop, _drProduto("COD_ALTERNATIVO").ToString,
                                                  String.Empty,
                                                  Convert.ToDecimal(objAUX.FormatDec(_drProduto("QTA_ESTOQUE"), ProPublicas.iCasasQtd, True)),
                                                  _drProduto("VALOR_PMU"),
                                                  Convert.ToDecimal(objAUX.FormatDec(_drProduto("VALOR_VENDA"), ProPublicas.iCasasVlr, True)),
                                                  Convert.ToDecimal(objAUX.FormatDec(_drProduto("PER_INTER_ESTADUAL"), ProPublicas.iCasasVlr, True)),
                                                  Convert.ToDecimal(objAUX.FormatDec(_drProduto("PER_ESTADUAL"), ProPublicas.iCasasVlr, True)),
                                                  _drProduto("FLAG_CONTROLE").ToString,
                                                  _drProduto("FLG_MARGEM").ToString, Convert.ToDecimal(objAUX.FormatDec(_drProduto("VALOR_COMPRA"), ProPublicas.iCasasVlr, True)), _drProduto("FLG_KIT").ToString, _drProduto("PER_MARGEM"), 0, IIf(sAltera = String.Empty, "N", sAltera), String.Empty, 0, String.Empty,
                                                  0, String.Empty, 0, 0, 0, 0, 0, 0, 0, 0, 0,
                                                Convert.ToDecimal(objAUX.FormatDec(_drProduto("PER_CONVERSOR"), 2, True)))
                    ' The grid is enabled only while the row is added, then disabled again.
                    ProdutosDataGridView.Enabled = False

                    'faz contas (rateio/proporcao)
                    BaseTextBox.Text = objAUX.FormatDec((dQtd * Convert.ToDecimal(sValorUnitario)), ProPublicas.iCasasVlr, True)
                    FormatVal.Valor(Nothing, BaseTextBox, True, ProPublicas.iCasasVlr)

                    If Not _drOperacao Is Nothing Then
                        If _drOperacao("VLR_IPI") > 0 Then
                            ' The IPI box accumulates rather than being replaced. "1.000,00" plus
                            ' 2 × 10,50 × 10 / 100 gives 1.002,10.
                            IpiTextBox.Text = objAUX.FormatDec((Val(IpiTextBox.Text.Replace(".", "").Replace(",", ".")) + (dQtd * Convert.ToDecimal(sValorUnitario) * _drOperacao("VLR_IPI") / 100)), ProPublicas.iCasasVlr, True)
                            FormatVal.Valor(Nothing, IpiTextBox, True, ProPublicas.iCasasVlr)
                        End If
                    Else
                        If _drProduto("VALOR_IPI") > 0 Then
                            IpiTextBox.Text = objAUX.FormatDec((Val(IpiTextBox.Text.Replace(".", "").Replace(",", ".")) + (dQtd * Convert.ToDecimal(sValorUnitario) * _drProduto("VALOR_IPI") / 100)), ProPublicas.iCasasVlr, True)
                            FormatVal.Valor(Nothing, IpiTextBox, True, ProPublicas.iCasasVlr)
                        End If
                    End If


                    ' The follow-up calculations run only after the new row exists, so they see
                    ' it.
                    Call CalculaOutros()

                    AtualizaGrid(True)

                    ' _bMudou is True while Calcula_Digitado runs and is set back to False right
                    ' after it.
                    _bMudou = True
                    Me.Calcula_Digitado()
                    _bMudou = False

                Else
                    ' Here the value left in iOrdem is used as a row index. It becomes the
                    ' position, and iOrdem is then replaced by that row's ORDEM cell.
                    iPosicao = iOrdem
                    iOrdem = ProdutosDataGridView.Rows(iOrdem).Cells("ORDEM").Value
                End If


                DigitadoLabel.Text = objAUX.FormatDec(_dDigitado, ProPublicas.iCasasVlr, True)
                ' The difference is the net amount shown in LiquidoLabel minus _dDigitado. A net
                ' of 1.000,00 with 950,00 typed shows 50,00.
                DifLabel.Text = objAUX.FormatDec(Val(LiquidoLabel.Text.Replace(".", "").Replace(",", ".")) - _dDigitado, ProPublicas.iCasasVlr, True)
                QuantidadeLabel.Text = _dQtde
                ItensLabel.Text = _dItens
            End If
        Catch amError As Exception      ' trap the error
            ' On any exception a message box is shown, and the ByRef arguments keep whatever
            ' values they held at that moment.
            MessageBox.Show(Me, amError.Message, "Erro PreencheGrid", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

End Class
