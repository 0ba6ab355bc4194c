' Handles the PBM button on the checkout form. It first checks that the sale is still empty and
' that this till may load PBM, then asks FuncoesClass.Pbm for an authorization. When the
' authorization comes back valid, each authorized item is turned into a product row. A Select Case
' on the authorization's PBM code decides how quantities, prices, discounts and refund values are
' mapped, because each code carries its items in a different structure. Every row is read from the
' product table by code, adjusted, and handed to PreenchePbm, and a missing product or a failed
' PreenchePbm stops the load. The Finally block always restyles the button from whether an
' authorization number ended up on the budget.
Imports Auxiliares.Publicas
Imports Conexao.ADOSeven
Imports ClassNota
Imports PBM
Imports Almevik.Produto
Imports System.Drawing.Imaging
Imports Almevik
Imports Auxiliares
Imports System.Linq
Imports Integracao

Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Everything runs synchronously on the UI thread. Any exception raised inside is shown in a
    ''' message box instead of leaving the handler.
    ''' </summary>
    Private Sub PbmButton_Click(sender As Object, e As EventArgs) Handles PbmButton.Click
        ' Starts empty. Only the T branch fills it, with the till user, a fixed marker and either
        ' the COO or the sale number, before writing it to the budget.
        Dim sCodSeq As New String(String.Empty.ToCharArray())
        Dim oComando As New Conexao.GenericCommand()
        Try
            If Not PbmButton.Enabled Then
                Exit Sub
            End If
            ' A budget that already carries a PBM code is not loaded again.
            If (_strOrcamento.sCOD_PBM IsNot Nothing) AndAlso (_strOrcamento.sCOD_PBM <> String.Empty) Then
                Exit Sub
            End If
            ' PBM items are only loaded into an empty sale. Any product already in the grid blocks
            ' the operation.
            If (ProdutoDataGridView.RowCount > 0) Then
                Exit Sub
            End If
            ' Disabled before the long work. The failure paths below re-enable it themselves, and
            ' Finally re-enables it when the budget has an authorization number.
            Me.PbmButton.Enabled = False
            Dim dtProdutosPbm As New DataTable
            Dim dtProdutosComNecessidadeDePrincipioAtivo As New DataTable
            Dim strPbmAutRetorno As New PBM.ClassPBM.ConfirmacaoAutorizacao

            Dim bCheckTerminal As Boolean = False
            Dim bCarregaPbm As Boolean = False
            If _bEcf = True OrElse _drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper() = "0" OrElse _drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper() = "N" Then
                bCarregaPbm = True
            End If
            If bCarregaPbm Then
                oComando.Connection = _oComandoLocal.Connection
                ' Runs the PBM exchange. Afterwards the code reads the authorization from
                ' strPbmAutRetorno and the products that still need an active-ingredient choice
                ' from dtProdutosComNecessidadeDePrincipioAtivo. A False result only re-enables
                ' the button.
                If FuncoesClass.Pbm(Me, ProdutoDataGridView, _dtReceita, _drCaixa("COD_TERMINAL").ToString().Trim, strPbmAutRetorno, True, dtProdutosComNecessidadeDePrincipioAtivo, _oComandoLocal, Nothing, NroVendaTextBox.Text.Trim, _drVendedor) Then
                    ' Items are mapped only when no product is waiting for an active-ingredient
                    ' choice. Exactly one such product goes to PreencheF3 instead; two or more
                    ' just re-enable the button.
                    If (dtProdutosComNecessidadeDePrincipioAtivo Is Nothing) OrElse (dtProdutosComNecessidadeDePrincipioAtivo.Rows.Count = 0) Then
                        ' Stored in the form field so the branches below and the Finally block all
                        ' read the same authorization.
                        _strPbmAut = strPbmAutRetorno
                        If _strPbmAut.bTrnOk Then
                            ' The progress window is shown modeless over the form. The Refresh
                            ' calls make it paint before the synchronous loading blocks the UI
                            ' thread, and Auxiliar.FechaShow in Finally closes it on every exit.
                            _oMsg = New FrmShowAlert
                            _oMsg.lblMSG.Text = "Carregando Venda..."
                            _oMsg.Show(Me)
                            _oMsg.lblMSG.Refresh()
                            _oMsg.Refresh()
                            ' Accumulators shared by all branches. dQtd sums the authorized
                            ' quantities, dVlrPbm sums the refund values, and the two Retorno
                            ' values go to every PreenchePbm call.
                            Dim dQtd As Integer = 0
                            Dim dVlrPbm As New Decimal
                            Dim dVlrReemb As New Decimal
                            Dim dVlrPbmRetorno As New Decimal
                            Dim dVlrReembRetorno As New Decimal

                            ' Each code keeps its items in its own structure: strEPharma,
                            ' strFuncionalCard, strItemPadrao, strPrevSaude, strItem or strDados.
                            ' So each branch repeats the same lookup-and-fill loop with its own
                            ' field mapping. An unknown code ends at Case Else.
                            Select Case _strPbmAut.sCodPbm
                                Case "E"
                                    '-----------------------------------------------CARREGO VENDA NO BANCO-----------------------------------------------------------------------------------

                                    _dtICartao.Rows.Clear()
                                    ' The status is set before any item is loaded, so it stays "V"
                                    ' even if a product lookup fails later in the loop.
                                    _strOrcamento.sSTS_ORCAMENTO = "V"
                                    ' The vendor comes from the authorization's attendant code. If
                                    ' the lookup fails, the text box keeps its previous value and
                                    ' is still locked on the lines below.
                                    If FuncoesClass.Vendedor(_strPbmAut.strEPharma.sCodAtendente, _oComandoLocal, _drVendedor, True, False) Then
                                        Me.VendedorTextBox.Text = _drVendedor("COD_USUARIO_SISTEMA").ToString().Trim()
                                        Me.DscVendedorLabel.Text = _drVendedor("DSC_USUARIO_SISTEMA").ToString()
                                    End If
                                    Me.VendedorTextBox.Enabled = False
                                    Me.PbmLabel.Text = _strPbmAut.sDscPbm & " - " & _strPbmAut.sNroAutorizacao
                                    ' Items are handled in authorization order. ff is zero-based
                                    ' and becomes the one-based IDE_SEQFIS.
                                    For ff As Integer = 0 To _strPbmAut.strEPharma.strItem.Count - 1

                                        Dim drItem As DataRow
                                        Dim dtValida As New DataTable
                                        ' Looks the product up by the item's EAN for the current
                                        ' store, with empty strings in the last two arguments. The
                                        ' T branch retries with the code in the third argument as
                                        ' well.
                                        _oComandoLocal.CommandText = ComandoClass.SelectItensPbm(ProPublicas.sCodLoja, _strPbmAut.strEPharma.strItem.Item(ff).strItemEpharma.sPRD_EAN, "", "")
                                        If _oAdo.GenericReadSql(dtValida, _oComandoLocal, "TB_PRODUTO_BASICO", Nothing, True) AndAlso (dtValida.Rows.Count > 0) Then
                                            ' drItem is the same DataRow object as
                                            ' dtValida.Rows(0). Every assignment below is
                                            ' therefore seen by the PreenchePbm call that receives
                                            ' dtValida.Rows(0).
                                            drItem = dtValida.Rows(0)
                                            ' Example: the first authorized item (ff = 0) gets
                                            ' sequence 1, and the third gets 3.
                                            drItem("IDE_SEQFIS") = ff + 1
                                            drItem("DTA_ORCAMENTO") = _strOrcamento.sDTA_ORCAMENTO
                                            drItem("NRO_ORCAMENTO") = _strOrcamento.sNRO_ORCAMENTO
                                            drItem("COD_VENDEDOR") = Me.VendedorTextBox.Text.Trim()
                                            drItem("COD_ADMINISTRADOR") = _strPbmAut.sCodPbm
                                            drItem("QTD_PEDIDO") = _strPbmAut.strEPharma.strItem.Item(ff).strItemEpharma.dPRD_QTD
                                            ' The unit transfer value is stored, then at once
                                            ' replaced by what ProPublicas.Arredondar returns for
                                            ' it and the quantity.
                                            drItem("VLR_REEMBOLSO") = _strPbmAut.strEPharma.strItem.Item(ff).strItemEpharma.dPRD_VREPASSE
                                            drItem("VLR_REEMBOLSO") = ProPublicas.Arredondar("V", drItem("VLR_REEMBOLSO"), drItem("QTD_PEDIDO"), "", "S")

                                            ' Here the sale price is the PMC sent by the PBM
                                            ' rather than the store's registered price. The net
                                            ' value is the PBM's discounted price.
                                            drItem("VALOR_VENDA") = _strPbmAut.strEPharma.strItem.Item(ff).strItemEpharma.dPRD_PMC
                                            drItem("VLR_LIQUIDO") = _strPbmAut.strEPharma.strItem.Item(ff).strItemEpharma.dPRD_DESC

                                            ' Discount percentage from sale price and net value.
                                            ' Example: VALOR_VENDA 50.00 and VLR_LIQUIDO 40.00
                                            ' give (50 - 40) / 50 * 100 = 20.
                                            drItem("PER_DESC_3") = ((drItem("VALOR_VENDA") - drItem("VLR_LIQUIDO")) / drItem("VALOR_VENDA")) * 100
                                            drItem("PER_DESC_3") = ProPublicas.Arredondar("V", 1, drItem("PER_DESC_3"), "", "S")

                                            Dim strPBM As New PBM.ClassPBM.Medicamento
                                            ' The authorization item is copied out, given the
                                            ' product description and net store price, and
                                            ' assigned back by index. That assignment is what
                                            ' keeps the change in the list if Medicamento is a
                                            ' value type.
                                            strPBM = _strPbmAut.strEPharma.strItem.Item(ff)
                                            strPBM.strItemEpharma.sDsPrd = drItem("DSC_PRODUTO")
                                            strPBM.strItemEpharma.dPRD_PLOJA = drItem("VLR_LIQUIDO")
                                            _strPbmAut.strEPharma.strItem.Item(ff) = strPBM

                                            ' Taken before VLR_LIQUIDO is replaced on the next
                                            ' line, so it is the unit price difference. Example:
                                            ' 50.00 - 40.00 = 10.00.
                                            drItem("VLR_DESC_3") = drItem("VALOR_VENDA") - drItem("VLR_LIQUIDO")
                                            drItem("VLR_LIQUIDO") = ProPublicas.Arredondar("V", drItem("VLR_LIQUIDO"), drItem("QTD_PEDIDO"), "", "S")

                                            ' Refund values are summed per item. The total only
                                            ' replaces _strPbmAut.dVlrPbm after the loop, and only
                                            ' when _sInfProd is not "S".
                                            dVlrPbm += drItem("VLR_REEMBOLSO")
                                            ' A False result ends the handler at once. The button
                                            ' stays disabled unless the budget already holds an
                                            ' authorization number when Finally runs.
                                            If Not PreenchePbm(dtValida.Rows(0), ff, dtProdutosPbm, dVlrPbmRetorno, dVlrReembRetorno) Then
                                                Exit Sub
                                            End If
                                            ' Clears only the local reference; the row is still
                                            ' held by dtValida.
                                            drItem = Nothing
                                            dQtd += _strPbmAut.strEPharma.strItem.Item(ff).strItemEpharma.dPRD_QTD
                                        Else
                                            ' A product missing from the database aborts the whole
                                            ' load. The label is cleared and the button
                                            ' re-enabled, but the status and _strPbmAut set above
                                            ' are not reset here, unlike the T branch.
                                            MessageBox.Show(Me, "Produto " & _strPbmAut.strEPharma.strItem.Item(ff).strItemEpharma.sPRD_EAN & " não Localizado no Banco de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                            Me.PbmLabel.Text = String.Empty
                                            Me.PbmButton.Enabled = True
                                            Exit Sub
                                        End If

                                    Next

                                    ' When _sInfProd is "S", the authorization keeps the dVlrPbm
                                    ' it arrived with. Otherwise it takes the sum built in the
                                    ' loop.
                                    If _sInfProd.ToString().Trim() <> "S" Then
                                        _strPbmAut.dVlrPbm = dVlrPbm
                                    End If
                                    ' Copying the authorization number to the budget is what makes
                                    ' the Finally block re-enable the button and mark it
                                    ' MediumBlue.
                                    _strOrcamento.sNRO_AUTORIZACAO = _strPbmAut.sNroAutorizacao
                                Case "N"
                                    '-----------------------------------------------CARREGO VENDA NO BANCO-----------------------------------------------------------------------------------

                                    _dtICartao.Rows.Clear()
                                    ' Running totals of sale value and discount for this branch.
                                    ' They are written through FuncionalCard.UpdateRetornoDecimal
                                    ' after the loop.
                                    Dim ValorCompra As Decimal = 0
                                    Dim Desconto As Decimal = 0
                                    _strOrcamento.sSTS_ORCAMENTO = "V"
                                    ' Same vendor lookup as the E branch, using the attendant from
                                    ' strFuncionalCard.
                                    If FuncoesClass.Vendedor(_strPbmAut.strFuncionalCard.sCodAtendente, _oComandoLocal, _drVendedor, True, False) Then
                                        Me.VendedorTextBox.Text = _drVendedor("COD_USUARIO_SISTEMA").ToString().Trim()
                                        Me.DscVendedorLabel.Text = _drVendedor("DSC_USUARIO_SISTEMA").ToString()
                                    End If
                                    Me.VendedorTextBox.Enabled = False
                                    Me.PbmLabel.Text = _strPbmAut.sDscPbm & " - " & _strPbmAut.sNroAutorizacao
                                    For ff As Integer = 0 To _strPbmAut.strFuncionalCard.strItem.Count - 1

                                        Dim drItem As DataRow
                                        Dim dtValida As New DataTable
                                        _oComandoLocal.CommandText = ComandoClass.SelectItensPbm(ProPublicas.sCodLoja, _strPbmAut.strFuncionalCard.strItem.Item(ff).strItemFuncionalCard.sPRD_EAN, "", "")
                                        If _oAdo.GenericReadSql(dtValida, _oComandoLocal, "TB_PRODUTO_BASICO", Nothing, True) AndAlso (dtValida.Rows.Count > 0) Then
                                            drItem = dtValida.Rows(0)
                                            drItem("IDE_SEQFIS") = ff + 1
                                            drItem("DTA_ORCAMENTO") = _strOrcamento.sDTA_ORCAMENTO
                                            drItem("NRO_ORCAMENTO") = _strOrcamento.sNRO_ORCAMENTO
                                            drItem("COD_VENDEDOR") = Me.VendedorTextBox.Text.Trim()
                                            drItem("COD_ADMINISTRADOR") = _strPbmAut.sCodPbm
                                            drItem("QTD_PEDIDO") = _strPbmAut.strFuncionalCard.strItem.Item(ff).strItemFuncionalCard.dPRD_QTD
                                            drItem("VLR_REEMBOLSO") = _strPbmAut.strFuncionalCard.strItem.Item(ff).strItemFuncionalCard.dPRD_VREPASSE


                                            If (drItem("VALOR_VENDA_CADASTRO") <= 0) OrElse (dtValida.Rows(0)("VALOR_VENDA_CADASTRO") < _strPbmAut.strFuncionalCard.strItem.Item(ff).strItemFuncionalCard.dPRD_DESC) Then
                                                drItem("VALOR_VENDA_CADASTRO") = _strPbmAut.strFuncionalCard.strItem.Item(ff).strItemFuncionalCard.dPRD_DESC
                                            End If

                                            drItem("VALOR_VENDA") = drItem("VALOR_VENDA_CADASTRO")
                                            drItem("VLR_LIQUIDO") = _strPbmAut.strFuncionalCard.strItem.Item(ff).strItemFuncionalCard.dPRD_DESC
                                            ' Example: VALOR_VENDA 30.00 and VLR_LIQUIDO 24.00
                                            ' give 20 percent. After Arredondar, that value is
                                            ' also stored on the authorization item as
                                            ' dPrd_DescPerc.
                                            drItem("PER_DESC_3") = ((drItem("VALOR_VENDA") - drItem("VLR_LIQUIDO")) / drItem("VALOR_VENDA")) * 100
                                            drItem("PER_DESC_3") = ProPublicas.Arredondar("V", 1, drItem("PER_DESC_3"), "", "S")
                                            Dim strPBM As New PBM.ClassPBM.Medicamento
                                            strPBM = _strPbmAut.strFuncionalCard.strItem.Item(ff)
                                            strPBM.strItemFuncionalCard.sDsPrd = drItem("DSC_PRODUTO")
                                            ' Unlike the E and S branches, the store price written
                                            ' back to the authorization item is VALOR_VENDA, not
                                            ' the net value.
                                            strPBM.strItemFuncionalCard.dPRD_PLOJA = drItem("VALOR_VENDA")
                                            strPBM.strItemFuncionalCard.dPrd_DescPerc = drItem("PER_DESC_3")
                                            _strPbmAut.strFuncionalCard.strItem.Item(ff) = strPBM
                                            drItem("VLR_DESC_3") = drItem("VALOR_VENDA") - drItem("VLR_LIQUIDO")
                                            ValorCompra += ProPublicas.Arredondar("V", drItem("VALOR_VENDA"), drItem("QTD_PEDIDO"), "", "S")
                                            Desconto += ProPublicas.Arredondar("V", drItem("VLR_DESC_3"), drItem("QTD_PEDIDO"), "", "S")
                                            drItem("VLR_LIQUIDO") = ProPublicas.Arredondar("V", drItem("VLR_LIQUIDO"), drItem("QTD_PEDIDO"), "", "S")

                                            ' Here the refund passes through Arredondar with
                                            ' quantity 1, while the S branch passes the item
                                            ' quantity.
                                            Dim dVlrR As Decimal = drItem("VLR_REEMBOLSO")
                                            dVlrPbm += ProPublicas.Arredondar("V", dVlrR, 1, "", "S")

                                            If Not PreenchePbm(dtValida.Rows(0), ff, dtProdutosPbm, dVlrPbmRetorno, dVlrReembRetorno) Then
                                                Exit Sub
                                            End If
                                            drItem = Nothing
                                            dQtd += _strPbmAut.strFuncionalCard.strItem.Item(ff).strItemFuncionalCard.dPRD_QTD
                                        Else
                                            MessageBox.Show(Me, "Produto " & _strPbmAut.strFuncionalCard.strItem.Item(ff).strItemFuncionalCard.sPRD_EAN & " não Localizado no Banco de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                            Me.PbmLabel.Text = String.Empty
                                            Me.PbmButton.Enabled = True
                                            Exit Sub
                                        End If

                                    Next

                                    If _sInfProd.ToString().Trim() <> "S" Then
                                        _strPbmAut.dVlrPbm = dVlrPbm
                                    End If
                                    _strOrcamento.sNRO_AUTORIZACAO = _strPbmAut.sNroAutorizacao

                                    'Grava Valor Compra e Total Desconto
                                    FuncionalCard.UpdateRetornoDecimal("ValorCompra", ValorCompra)
                                    ' The two totals are sent under the keys ValorCompra and
                                    ' TotalDesconto only after every item has loaded. An abort
                                    ' inside the loop skips both writes.
                                    FuncionalCard.UpdateRetornoDecimal("TotalDesconto", Desconto)

                                Case "C"
                                    '-----------------------------------------------CARREGO VENDA NO BANCO-----------------------------------------------------------------------------------

                                    _dtICartao.Rows.Clear()
                                    Dim vCompra As Decimal = 0
                                    Dim cDesconto As Decimal = 0
                                    _strOrcamento.sSTS_ORCAMENTO = "V"
                                    If FuncoesClass.Vendedor(_strPbmAut.sVendedor, _oComandoLocal, _drVendedor, True, False) Then
                                        Me.VendedorTextBox.Text = _drVendedor("COD_USUARIO_SISTEMA").ToString().Trim()
                                        Me.DscVendedorLabel.Text = _drVendedor("DSC_USUARIO_SISTEMA").ToString()
                                    End If
                                    Me.VendedorTextBox.Enabled = False
                                    Me.PbmLabel.Text = _strPbmAut.sDscPbm & " - " & _strPbmAut.sNroAutorizacao
                                    For ff As Integer = 0 To _strPbmAut.strItemPadrao.Count - 1

                                        Dim drItem As DataRow
                                        Dim dtValida As New DataTable
                                        _oComandoLocal.CommandText = ComandoClass.SelectItensPbm(ProPublicas.sCodLoja, _strPbmAut.strItemPadrao.Item(ff).sCodEAN, "", "")
                                        If _oAdo.GenericReadSql(dtValida, _oComandoLocal, "TB_PRODUTO_BASICO", Nothing, True) AndAlso (dtValida.Rows.Count > 0) Then
                                            drItem = dtValida.Rows(0)
                                            drItem("IDE_SEQFIS") = ff + 1
                                            drItem("DTA_ORCAMENTO") = _strOrcamento.sDTA_ORCAMENTO
                                            drItem("NRO_ORCAMENTO") = _strOrcamento.sNRO_ORCAMENTO
                                            drItem("COD_VENDEDOR") = Me.VendedorTextBox.Text.Trim()
                                            drItem("COD_ADMINISTRADOR") = _strPbmAut.sCodPbm
                                            drItem("QTD_PEDIDO") = _strPbmAut.strItemPadrao.Item(ff).dQtdAutorizada
                                            ' In this branch the authorization supplies unit
                                            ' price, net price, discount percentage and discount
                                            ' value directly. Nothing is derived from a PMC, and
                                            ' the refund per row is 0.
                                            drItem("VLR_REEMBOLSO") = 0
                                            ' VALOR_VENDA and VLR_ITEM both take the authorized
                                            ' unit price.
                                            drItem("VALOR_VENDA") = _strPbmAut.strItemPadrao.Item(ff).dVlrPrcAtUnit
                                            drItem("VLR_ITEM") = _strPbmAut.strItemPadrao.Item(ff).dVlrPrcAtUnit
                                            drItem("VLR_LIQUIDO") = _strPbmAut.strItemPadrao.Item(ff).dVlrPrdLiq
                                            drItem("PER_DESC_3") = _strPbmAut.strItemPadrao.Item(ff).dDescontoPercentual
                                            drItem("VLR_DESC_3") = _strPbmAut.strItemPadrao.Item(ff).dDescontoValorUnit
                                            vCompra += ProPublicas.Arredondar("V", drItem("VALOR_VENDA"), drItem("QTD_PEDIDO"), "", "S")
                                            cDesconto = ProPublicas.Arredondar("V", drItem("VLR_DESC_3"), drItem("QTD_PEDIDO"), "", "S")
                                            drItem("VLR_LIQUIDO") = ProPublicas.Arredondar("V", drItem("VLR_LIQUIDO"), drItem("QTD_PEDIDO"), "", "S")

                                            If Not PreenchePbm(dtValida.Rows(0), ff, dtProdutosPbm, dVlrPbmRetorno, dVlrReembRetorno) Then
                                                Exit Sub
                                            End If
                                            dQtd += _strPbmAut.strItemPadrao.Item(ff).dQtdAutorizada
                                            drItem = Nothing
                                        Else
                                            MessageBox.Show(Me, "Produto " & _strPbmAut.strItemPadrao.Item(ff).sCodEAN & " não Localizado no Banco de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                            Me.PbmLabel.Text = String.Empty
                                            Me.PbmButton.Enabled = True
                                            Exit Sub
                                        End If
                                    Next

                                    ' dVlrPbm is not built in this branch. The authorization's own
                                    ' dVlrPbm is passed through Arredondar with quantity 1 and
                                    ' kept, whatever _sInfProd holds.
                                    _strPbmAut.dVlrPbm = ProPublicas.Arredondar("V", _strPbmAut.dVlrPbm, 1, "", "S")
                                    _strOrcamento.sNRO_AUTORIZACAO = _strPbmAut.sNroAutorizacao

                                ' Unlike the E, N, C and T branches, this branch does not clear
                                ' _dtICartao.
                                Case "S"
                                    '-----------------------------------------------CARREGO VENDA NO BANCO-----------------------------------------------------------------------------------

                                    _strOrcamento.sSTS_ORCAMENTO = "V"
                                    If FuncoesClass.Vendedor(_strPbmAut.strPrevSaude.sCodAtendente, _oComandoLocal, _drVendedor, True, False) Then
                                        Me.VendedorTextBox.Text = _drVendedor("COD_USUARIO_SISTEMA").ToString().Trim()
                                        Me.DscVendedorLabel.Text = _drVendedor("DSC_USUARIO_SISTEMA").ToString()
                                    End If
                                    Me.VendedorTextBox.Enabled = False
                                    Me.PbmLabel.Text = _strPbmAut.sDscPbm & " - " & _strPbmAut.sNroAutorizacao
                                    For ff As Integer = 0 To _strPbmAut.strPrevSaude.strItem.Count - 1

                                        Dim drItem As DataRow
                                        Dim dtValida As New DataTable
                                        _oComandoLocal.CommandText = ComandoClass.SelectItensPbm(ProPublicas.sCodLoja, _strPbmAut.strPrevSaude.strItem.Item(ff).strItemPrevSaude.sCOD_EAN, "", "")
                                        If _oAdo.GenericReadSql(dtValida, _oComandoLocal, "TB_PRODUTO_BASICO", Nothing, True) AndAlso (dtValida.Rows.Count > 0) Then
                                            drItem = dtValida.Rows(0)
                                            drItem("IDE_SEQFIS") = ff + 1
                                            drItem("DTA_ORCAMENTO") = _strOrcamento.sDTA_ORCAMENTO
                                            drItem("NRO_ORCAMENTO") = _strOrcamento.sNRO_ORCAMENTO
                                            drItem("COD_VENDEDOR") = Me.VendedorTextBox.Text.Trim()
                                            drItem("COD_ADMINISTRADOR") = _strPbmAut.sCodPbm
                                            drItem("QTD_PEDIDO") = _strPbmAut.strPrevSaude.strItem.Item(ff).strItemPrevSaude.dQTDE
                                            drItem("VLR_REEMBOLSO") = _strPbmAut.strPrevSaude.strItem.Item(ff).strItemPrevSaude.dVALOR_REEMB
                                            drItem("VALOR_VENDA") = _strPbmAut.strPrevSaude.strItem.Item(ff).strItemPrevSaude.dPMC
                                            drItem("VLR_LIQUIDO") = _strPbmAut.strPrevSaude.strItem.Item(ff).strItemPrevSaude.dPRECO_VENDA
                                            drItem("PER_DESC_3") = ((drItem("VALOR_VENDA") - drItem("VLR_LIQUIDO")) / drItem("VALOR_VENDA")) * 100
                                            drItem("PER_DESC_3") = ProPublicas.Arredondar("V", 1, drItem("PER_DESC_3"), "", "S")
                                            Dim strPBM As New PBM.ClassPBM.Medicamento
                                            strPBM = _strPbmAut.strPrevSaude.strItem.Item(ff)
                                            strPBM.strItemPrevSaude.sDsPrd = drItem("DSC_PRODUTO")
                                            strPBM.strItemPrevSaude.dPRD_PLOJA = drItem("VLR_LIQUIDO")
                                            _strPbmAut.strPrevSaude.strItem.Item(ff) = strPBM
                                            drItem("VLR_DESC_3") = drItem("VALOR_VENDA") - drItem("VLR_LIQUIDO")
                                            drItem("VLR_LIQUIDO") = ProPublicas.Arredondar("V", drItem("VLR_LIQUIDO"), drItem("QTD_PEDIDO"), "", "S")
                                            ' The unit refund goes through Arredondar with the
                                            ' item quantity before being added to dVlrPbm.
                                            dVlrReemb = drItem("VLR_REEMBOLSO")
                                            dVlrPbm += ProPublicas.Arredondar("V", dVlrReemb, drItem("QTD_PEDIDO"), "", "S")
                                            If Not PreenchePbm(dtValida.Rows(0), ff, dtProdutosPbm, dVlrPbmRetorno, dVlrReembRetorno) Then
                                                Exit Sub
                                            End If
                                            drItem = Nothing
                                            dQtd += _strPbmAut.strPrevSaude.strItem.Item(ff).strItemPrevSaude.dQTDE
                                        Else
                                            MessageBox.Show(Me, "Produto " & _strPbmAut.strPrevSaude.strItem.Item(ff).strItemPrevSaude.sCOD_EAN & " não Localizado no Banco de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                            Me.PbmLabel.Text = String.Empty
                                            Me.PbmButton.Enabled = True
                                            Exit Sub
                                        End If
                                    Next

                                    If _sInfProd.ToString().Trim() <> "S" Then
                                        _strPbmAut.dVlrPbm = dVlrPbm
                                    End If
                                    _strOrcamento.sNRO_AUTORIZACAO = _strPbmAut.sNroAutorizacao
                                ' Like the S branch, this one leaves _dtICartao as it is.
                                Case "4"
                                    '-----------------------------------------------CARREGO VENDA NO BANCO-----------------------------------------------------------------------------------

                                    _strOrcamento.sSTS_ORCAMENTO = "V"
                                    If FuncoesClass.Vendedor(_strPbmAut.strVidaLink.s4Vendedor, _oComandoLocal, _drVendedor, True, False) Then
                                        Me.VendedorTextBox.Text = _drVendedor("COD_USUARIO_SISTEMA").ToString().Trim()
                                        Me.DscVendedorLabel.Text = _drVendedor("DSC_USUARIO_SISTEMA").ToString()
                                    End If
                                    Me.VendedorTextBox.Enabled = False
                                    Me.PbmLabel.Text = _strPbmAut.sDscPbm & " - " & _strPbmAut.sNroAutorizacao
                                    For ff As Integer = 0 To _strPbmAut.strItem.Count - 1
                                        Dim drItem As DataRow
                                        Dim dtValida As New DataTable
                                        ' Looks the product up by the item's sCodPrd instead of an
                                        ' EAN field inside a nested structure.
                                        _oComandoLocal.CommandText = ComandoClass.SelectItensPbm(ProPublicas.sCodLoja, _strPbmAut.strItem.Item(ff).sCodPrd, "", "")
                                        If _oAdo.GenericReadSql(dtValida, _oComandoLocal, "TB_PRODUTO_BASICO", Nothing, True) AndAlso (dtValida.Rows.Count > 0) Then
                                            drItem = dtValida.Rows(0)
                                            drItem("IDE_SEQFIS") = ff + 1
                                            drItem("DTA_ORCAMENTO") = _strOrcamento.sDTA_ORCAMENTO
                                            drItem("NRO_ORCAMENTO") = _strOrcamento.sNRO_ORCAMENTO
                                            drItem("QTD_PEDIDO") = _strPbmAut.strItem.Item(ff).dQtdAutorizada
                                            drItem("COD_VENDEDOR") = Me.VendedorTextBox.Text.Trim()
                                            drItem("COD_ADMINISTRADOR") = _strPbmAut.sCodPbm
                                            ' The refund is the sum of three item values, then
                                            ' passed through Arredondar with the quantity.
                                            ' Example: 5.00 + 1.00 + 2.00 gives 8.00 before that
                                            ' call.
                                            drItem("VLR_REEMBOLSO") = _strPbmAut.strItem.Item(ff).strItemVidaLink.d4VlrReembolso + _strPbmAut.strItem.Item(ff).strItemVidaLink.d4VlrPrazo + _strPbmAut.strItem.Item(ff).strItemVidaLink.d4VlrSubsidio
                                            drItem("VLR_REEMBOLSO") = ProPublicas.Arredondar("V", drItem("VLR_REEMBOLSO"), drItem("QTD_PEDIDO"), "", "S")
                                            ' The sale price is the nested item's PMC. The net
                                            ' value is dVlrPrecoVendaLiq, read from the outer
                                            ' item.
                                            drItem("VALOR_VENDA") = _strPbmAut.strItem.Item(ff).strItemVidaLink.d4VlrPMC
                                            drItem("VLR_LIQUIDO") = _strPbmAut.strItem.Item(ff).dVlrPrecoVendaLiq

                                            drItem("PER_DESC_3") = ((drItem("VALOR_VENDA") - drItem("VLR_LIQUIDO")) / drItem("VALOR_VENDA")) * 100
                                            ' Here the percentage goes through objAUX.Trunca with
                                            ' 2, not ProPublicas.Arredondar.
                                            drItem("PER_DESC_3") = objAUX.Trunca(drItem("PER_DESC_3"), 2)
                                            drItem("VLR_DESC_3") = drItem("VALOR_VENDA") - drItem("VLR_LIQUIDO")
                                            drItem("VLR_LIQUIDO") = ProPublicas.Arredondar("V", drItem("VLR_LIQUIDO"), drItem("QTD_PEDIDO"), "", "S")
                                            dVlrReemb = drItem("VLR_REEMBOLSO")
                                            dVlrPbm += dVlrReemb
                                            If Not PreenchePbm(dtValida.Rows(0), ff, dtProdutosPbm, dVlrPbmRetorno, dVlrReembRetorno) Then
                                                Exit Sub
                                            End If
                                            drItem = Nothing
                                            dQtd += _strPbmAut.strItem.Item(ff).dQtdAutorizada
                                        Else
                                            MessageBox.Show(Me, "Produto " & _strPbmAut.strItem.Item(ff).sCodPrd & " não Localizado no Banco de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                            Me.PbmLabel.Text = String.Empty
                                            Me.PbmButton.Enabled = True
                                            Exit Sub
                                        End If
                                    Next

                                    If _sInfProd.ToString().Trim() <> "S" Then
                                        _strPbmAut.dVlrPbm = dVlrPbm
                                    End If
                                    _strOrcamento.sNRO_AUTORIZACAO = _strPbmAut.sNroAutorizacao
                                ' This branch works from tagged fields in strDados. It prices
                                ' items from the store's own registration, compares the store's
                                ' best price with the PBM price, and writes the budget updates
                                ' itself.
                                Case "T"
                                    '-----------------------------------------------CARREGO VENDA NO BANCO-----------------------------------------------------------------------------------

                                    _dtICartao.Rows.Clear()
                                    _strOrcamento.sSTS_ORCAMENTO = "V"
                                    ' If the vendor lookup fails, a vendor already on the form is
                                    ' kept. If there is none, the user is asked to pick one and
                                    ' the handler exits.
                                    If FuncoesClass.Vendedor(_strPbmAut.sVendedor, _oComandoLocal, _drVendedor, True, False) Then
                                        Me.VendedorTextBox.Text = _drVendedor("COD_USUARIO_SISTEMA").ToString().Trim()
                                        Me.DscVendedorLabel.Text = _drVendedor("DSC_USUARIO_SISTEMA").ToString()
                                    ElseIf _drVendedor IsNot Nothing Then
                                        Me.VendedorTextBox.Text = _drVendedor("COD_USUARIO_SISTEMA").ToString().Trim()
                                        Me.DscVendedorLabel.Text = _drVendedor("DSC_USUARIO_SISTEMA").ToString()
                                    Else
                                        MessageBox.Show(Me, "Selecione um Vendedor !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                        Me.PbmButton.Enabled = True
                                        Exit Sub
                                    End If
                                    Me.VendedorTextBox.Enabled = False
                                    ' The label shows tag 012, because sNroAutorizacao is only
                                    ' filled from that tag after the loop.
                                    Me.PbmLabel.Text = _strPbmAut.sDscPbm & " - " & _strPbmAut.strDados.s012_000.ToString()
                                    If _strPbmAut.strDados.strProduto.Count > 0 Then
                                        For ff As Integer = 0 To _strPbmAut.strDados.strProduto.Count - 1

                                            Dim drItem As DataRow

                                            Dim dtValida As New DataTable

                                            ' The return value of GenericReadSql is not tested;
                                            ' only the row count decides. With no rows, a second
                                            ' lookup passes the same code in the third argument
                                            ' too.
                                            _oComandoLocal.CommandText = ComandoClass.SelectItensPbm(ProPublicas.sCodLoja, _strPbmAut.strDados.strProduto.Item(ff).s902_000.Trim, "", "")
                                            _oAdo.GenericReadSql(dtValida, _oComandoLocal, "TB_PRODUTO_BASICO", Nothing, True)

                                            If (dtValida.Rows.Count = 0) Then
                                                _oComandoLocal.CommandText = ComandoClass.SelectItensPbm(ProPublicas.sCodLoja, _strPbmAut.strDados.strProduto.Item(ff).s902_000.Trim, _strPbmAut.strDados.strProduto.Item(ff).s902_000.Trim, "")
                                                _oAdo.GenericReadSql(dtValida, _oComandoLocal, "TB_PRODUTO_BASICO", Nothing, True)
                                            End If

                                            If dtValida.Rows.Count > 0 Then
                                                drItem = dtValida.Rows(0)
                                                ' A registered price of 0 becomes 1. VALOR_VENDA,
                                                ' derived from it, is then not zero where it is used
                                                ' as a divisor below.
                                                If drItem("VALOR_VENDA_CADASTRO") = 0 Then
                                                    drItem("VALOR_VENDA_CADASTRO") = 1
                                                End If
                                                drItem("IDE_SEQFIS") = ff + 1
                                                drItem("DTA_ORCAMENTO") = _strOrcamento.sDTA_ORCAMENTO
                                                drItem("NRO_ORCAMENTO") = _strOrcamento.sNRO_ORCAMENTO

                                                ' The quantity comes from tag 905 through
                                                ' Convert.ToInt32. A non-numeric value throws and
                                                ' ends in the Catch message.
                                                drItem("QTD_PEDIDO") = Convert.ToInt32(_strPbmAut.strDados.strProduto.Item(ff).s905_000)
                                                drItem("COD_VENDEDOR") = Me.VendedorTextBox.Text.Trim()
                                                ' Sale price, item value and starting net value all
                                                ' come from the registered price, formatted to
                                                ' ProPublicas.iCasasVlr places.
                                                drItem("VALOR_VENDA") = objAUX.FormatDec(drItem("VALOR_VENDA_CADASTRO"), ProPublicas.iCasasVlr, True)
                                                drItem("VLR_ITEM") = objAUX.FormatDec(drItem("VALOR_VENDA_CADASTRO"), ProPublicas.iCasasVlr, True)
                                                drItem("VLR_LIQUIDO") = objAUX.FormatDec(drItem("VALOR_VENDA_CADASTRO"), ProPublicas.iCasasVlr, True)
                                                drItem("COD_ADMINISTRADOR") = _strPbmAut.sCodPbm
                                                ' Tag 909 is divided by 100, so "2500" gives 25. The
                                                ' next line uses it as a percentage of VALOR_VENDA.
                                                dVlrReemb = Convert.ToInt32(_strPbmAut.strDados.strProduto.Item(ff).s909_000) / 100

                                                ' dVlrReemb becomes the PBM price: VALOR_VENDA less
                                                ' that percentage. Example: 40.00 and 25 give 40 -
                                                ' 10 = 30.00. The last FormatDec argument is True
                                                ' when FLG_ARREDONDAMENTO is not "S".
                                                dVlrReemb = objAUX.FormatDec(drItem("VALOR_VENDA") - ((dVlrReemb * drItem("VALOR_VENDA")) / 100), ProPublicas.iCasasVlr, drEmpresa("FLG_ARREDONDAMENTO") <> "S")

                                                ' dValor is the store's own best price for the row.
                                                ' bCalcAtacado records whether it came from
                                                ' VLR_FINAL, which decides which discount columns
                                                ' are filled when the store price wins.
                                                Dim bCalcAtacado As Boolean = False
                                                Dim dValor As Decimal = 0
                                                Dim bDesconto As Decimal
                                                Dim dValorDesconto As Decimal

                                                ' A positive VLR_FINAL is used unless the
                                                ' PORCENTO_DESCONTO price is lower. Example:
                                                ' VALOR_VENDA 40.00, VLR_FINAL 35.00 and 15 percent
                                                ' give 34.00, so dValor is 34.00 and bCalcAtacado is
                                                ' False.
                                                If drItem("VLR_FINAL") > 0 Then
                                                    dValor = drItem("VLR_FINAL")
                                                    bCalcAtacado = True
                                                    If drItem("PORCENTO_DESCONTO") > 0 Then

                                                        dValorDesconto = drItem("PORCENTO_DESCONTO")
                                                        dValorDesconto = (dValorDesconto * drItem("VALOR_VENDA")) / 100
                                                        dValorDesconto = drItem("VALOR_VENDA") - dValorDesconto
                                                        If dValor > dValorDesconto Then
                                                            dValor = dValorDesconto
                                                            bCalcAtacado = False
                                                        End If
                                                    End If
                                                Else
                                                    ' Without VLR_FINAL, the registered price less
                                                    ' PORCENTO_DESCONTO percent is used, with the
                                                    ' discount formatted before it is subtracted.
                                                    ' Example: 40.00 and 10 percent give 36.00.
                                                    dValor = drItem("VALOR_VENDA")
                                                    bCalcAtacado = False

                                                    If drItem("PORCENTO_DESCONTO") > 0 Then
                                                        bDesconto = drItem("PORCENTO_DESCONTO")
                                                        bDesconto = objAUX.FormatDec(((bDesconto * dValor) / 100), ProPublicas.iCasasVlr, drEmpresa("FLG_ARREDONDAMENTO") <> "S")
                                                        dValor = dValor - bDesconto
                                                    End If
                                                End If

                                                ' The PBM price is lower than the store price, so
                                                ' dVlrReemb is turned into the discount amount and
                                                ' filled into the _3 columns. Example: VALOR_VENDA
                                                ' 40.00, PBM price 30.00 and dValor 36.00 give
                                                ' VLR_DESC_3 10.00, PER_DESC_3 25 and VLR_LIQUIDO
                                                ' 30.00.
                                                If dVlrReemb < dValor Then
                                                    dVlrReemb = drItem("VALOR_VENDA") - dVlrReemb
                                                    drItem("VLR_REEMBOLSO") = 0
                                                    drItem("PER_DESC_3") = (dVlrReemb * 100) / drItem("VALOR_VENDA")
                                                    drItem("PER_DESC_3") = objAUX.FormatDec(drItem("PER_DESC_3"), 2, True)
                                                    drItem("VLR_DESC_3") = dVlrReemb
                                                    drItem("VLR_DESC_3") = objAUX.FormatDec(drItem("VLR_DESC_3"), ProPublicas.iCasasVlr, drEmpresa("FLG_ARREDONDAMENTO") <> "S")
                                                    drItem("VLR_LIQUIDO") = objAUX.FormatDec(drItem("VALOR_VENDA") - drItem("VLR_DESC_3"), ProPublicas.iCasasVlr, drEmpresa("FLG_ARREDONDAMENTO") <> "S")
                                                    drItem("VLR_LIQUIDO") = ProPublicas.Arredondar("V", drItem("VLR_LIQUIDO"), drItem("QTD_PEDIDO"), "", "S")
                                                    ' VLR_REEMBOLSO is 0 here, so the running total
                                                    ' changes only through the Arredondar call with this
                                                    ' item's quantity.
                                                    dVlrPbm += drItem("VLR_REEMBOLSO")
                                                    dVlrPbm = ProPublicas.Arredondar("V", dVlrPbm, drItem("QTD_PEDIDO"), "", "S")
                                                Else
                                                    ' The store price is not above the PBM price, and
                                                    ' equal prices also land here. The row sells at
                                                    ' dValor with no refund. A VLR_FINAL-based price
                                                    ' records its discount in the _3 columns; any other
                                                    ' records it in the _1 columns.
                                                    drItem("VLR_REEMBOLSO") = 0
                                                    drItem("VLR_LIQUIDO") = objAUX.FormatDec(dValor, ProPublicas.iCasasVlr, drEmpresa("FLG_ARREDONDAMENTO") <> "S")
                                                    If (bCalcAtacado) Then
                                                        drItem("VLR_DESC_3") = drItem("VALOR_VENDA") - drItem("VLR_LIQUIDO")
                                                        drItem("VLR_DESC_3") = objAUX.FormatDec(drItem("VLR_DESC_3"), ProPublicas.iCasasVlr, drEmpresa("FLG_ARREDONDAMENTO") <> "S")
                                                        ' Example: VALOR_VENDA 40.00 and VLR_LIQUIDO 35.00
                                                        ' give VLR_DESC_3 5.00 and PER_DESC_3 12.5.
                                                        drItem("PER_DESC_3") = (drItem("VLR_DESC_3") * 100) / drItem("VALOR_VENDA")
                                                        drItem("PER_DESC_3") = objAUX.FormatDec(drItem("PER_DESC_3"), 2, True)
                                                    Else
                                                        drItem("VLR_DESC_1") = drItem("VALOR_VENDA") - drItem("VLR_LIQUIDO")
                                                        drItem("VLR_DESC_1") = objAUX.FormatDec(drItem("VLR_DESC_1"), ProPublicas.iCasasVlr, drEmpresa("FLG_ARREDONDAMENTO") <> "S")
                                                        drItem("PER_DESC_1") = (drItem("VLR_DESC_1") * 100) / drItem("VALOR_VENDA")
                                                        drItem("PER_DESC_1") = objAUX.FormatDec(drItem("PER_DESC_1"), 2, True)
                                                    End If
                                                    drItem("VLR_LIQUIDO") = ProPublicas.Arredondar("V", drItem("VLR_LIQUIDO"), drItem("QTD_PEDIDO"), "", "S")
                                                End If

                                                If Not PreenchePbm(dtValida.Rows(0), ff, dtProdutosPbm, dVlrPbmRetorno, dVlrReembRetorno) Then
                                                    Exit Sub
                                                End If

                                                drItem = Nothing
                                                dQtd += Convert.ToInt32(_strPbmAut.strDados.strProduto.Item(ff).s905_000)
                                            Else
                                                MessageBox.Show(Me, "Produto " & _strPbmAut.strDados.strProduto.Item(ff).s902_000.Trim & " não Localizado no Banco de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                                Me.PbmLabel.Text = String.Empty
                                                Me.PbmButton.Enabled = True
                                                ' Only this branch discards the authorization when a
                                                ' product is missing. The earlier branches keep
                                                ' _strPbmAut as loaded.
                                                _strPbmAut = New PBM.ClassPBM.ConfirmacaoAutorizacao
                                                Exit Sub
                                            End If

                                        Next

                                        ' Same rule as the other branches: the loop total replaces
                                        ' dVlrPbm only when _sInfProd is not "S".
                                        If _sInfProd.ToString().Trim() <> "S" Then
                                            _strPbmAut.dVlrPbm = dVlrPbm
                                        End If

                                        'Tag 012
                                        If _strPbmAut.strDados.s012_000 IsNot Nothing Then
                                            ' Tag 012 becomes the authorization number, the NSU
                                            ' and the budget's authorization number. When the tag
                                            ' is Nothing, the budget keeps whatever number it
                                            ' already had.
                                            _strPbmAut.sNroAutorizacao = _strPbmAut.strDados.s012_000
                                            _strPbmAut.sNsu = _strPbmAut.strDados.s012_000
                                            _strOrcamento.sNRO_AUTORIZACAO = _strPbmAut.strDados.s012_000
                                        End If

                                        'Tag 040
                                        If _strPbmAut.strDados.s040_000 IsNot Nothing Then
                                            ' Tags 040, 953 and 015 are copied to the operator
                                            ' description, card and movement date only when
                                            ' present. Absent tags leave the earlier values in
                                            ' place.
                                            _strPbmAut.sDscOperadora = _strPbmAut.strDados.s040_000
                                        End If

                                        'Tag 953
                                        If _strPbmAut.strDados.s953_000 IsNot Nothing Then
                                            _strPbmAut.sCartao = _strPbmAut.strDados.s953_000
                                        End If

                                        'Tag 015
                                        If _strPbmAut.strDados.s015_000 IsNot Nothing Then
                                            _strPbmAut.sDtMov = _strPbmAut.strDados.s015_000
                                        End If

                                        ' Example: till user "7" and sale number "1520" give
                                        ' "7-INICIADO PBM;1520". With _bEcf True, the COO is used
                                        ' instead of the sale number.
                                        sCodSeq = _drCaixa("COD_USUARIO_SISTEMA") & "-" & "INICIADO PBM" & ";"
                                        If _bEcf Then
                                            sCodSeq += _strEstFiscal.sCoo
                                        Else
                                            sCodSeq += NroVendaTextBox.Text
                                        End If
                                        oComando.CommandText += ComandoClass.UpdateOrcPbm(_strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sCOD_LOJA, _strPbmAut.sCodPbm, sCodSeq, _strOrcamento.sNRO_AUTORIZACAO, _strOrcamento.sDTA_ORCAMENTO)
                                        ' _strOrcPbm is filled from the budget and the
                                        ' authorization. The card number is set only when
                                        ' non-empty; otherwise the field keeps its earlier value.
                                        With _strOrcPbm
                                            .sCOD_LOJA = _strOrcamento.sCOD_LOJA
                                            .sNRO_ORCAMENTO = _strOrcamento.sNRO_ORCAMENTO
                                            .sDTA_ORCAMENTO = _strOrcamento.sDTA_ORCAMENTO
                                            .sNRO_AUTORIZACAO = _strOrcamento.sNRO_AUTORIZACAO
                                            .sCOD_PBM = _strPbmAut.sCodPbm
                                            If _strPbmAut.sCartao IsNot Nothing AndAlso _strPbmAut.sCartao <> String.Empty Then
                                                .sNRO_CARTAO = _strPbmAut.sCartao
                                            End If
                                        End With
                                        oComando.CommandText += ComandoClass.UpdateOrcamentoPbm(_strOrcPbm)
                                        _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True)
                                        ' Moves focus back to product entry once the budget rows
                                        ' are updated.
                                        Me.ProdutoTextBox.Focus()
                                        Me.ProdutoTextBox.Select()
                                    Else
                                        MessageBox.Show(Me, "Não Foi Possível Carregar o(s) Produto(s) Dessa Transação !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                        Me.PbmButton.Enabled = True
                                        Exit Sub
                                    End If
                                Case Else
                                    ' Any PBM code not handled above is refused with a message,
                                    ' and the button is re-enabled.
                                    MessageBox.Show(Me, "PBM Não Homologado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    Me.PbmButton.Enabled = True
                                    Exit Sub
                            End Select

                            If ProdutoDataGridView.RowCount > 0 Then
                                Me.IniciaTelaCheck(False, False)
                                VerificaGrid(False, False, False)

                            End If
                        Else
                            Me.PbmButton.Enabled = True
                        End If
                    ElseIf dtProdutosComNecessidadeDePrincipioAtivo.Rows.Count = 1 Then
                        ' The single product needing an active-ingredient choice is loaded through
                        ' PreencheF3. On failure the user is warned and a new budget is started;
                        ' if that succeeds, the screen is reset with IniciaTelaCheck(True, True).
                        If Not PreencheF3(dtProdutosComNecessidadeDePrincipioAtivo.Rows(0), True, False) Then
                            MessageBox.Show(Me, "Não Foi Possível Carregar Vendas Não Impressas / Orçamentos ." & vbCrLf, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            If IniciaOrcamento() Then
                                Me.IniciaTelaCheck(True, True)
                            End If
                            Exit Sub
                        End If
                    Else
                        Me.PbmButton.Enabled = True
                    End If
                Else
                    Me.PbmButton.Enabled = True
                End If
            Else
                MessageBox.Show(Me, "Terminal Inválido Para Essa Operação!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Hand)
                Me.PbmButton.Enabled = True
            End If

        Catch ex As Exception
            ' Any exception, including a FormatException from Convert.ToInt32 on a tag value, is
            ' shown with its message, and the button is re-enabled.
            MessageBox.Show(Me, ex.Message, "Erro PbmButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Me.PbmButton.Enabled = True
        Finally
            ' Finally runs on every exit, including each Exit Sub above. So the progress window is
            ' closed and the button restyled every time.
            Auxiliar.FechaShow(_oMsg)
            ' With an authorization number, the button is re-enabled, shown MediumBlue with Popup
            ' style, and the label is rebuilt from the PBM description and number. Without one, it
            ' returns to black Standard style, but its Enabled state stays as the path above left
            ' it.
            If (_strOrcamento.sNRO_AUTORIZACAO IsNot Nothing) AndAlso (_strOrcamento.sNRO_AUTORIZACAO <> String.Empty) Then
                PbmButton.Enabled = True
                Me.PbmButton.ForeColor = System.Drawing.Color.MediumBlue
                Me.PbmButton.FlatStyle = FlatStyle.Popup
                Me.PbmLabel.Text = _strPbmAut.sDscPbm & " - " & _strOrcamento.sNRO_AUTORIZACAO
            Else
                Me.PbmButton.ForeColor = System.Drawing.Color.Black
                Me.PbmButton.FlatStyle = FlatStyle.Standard
            End If
        End Try
    End Sub

End Class
