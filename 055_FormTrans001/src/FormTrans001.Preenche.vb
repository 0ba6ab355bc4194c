' Builds one store's stock-transfer suggestion table and handles the form's keyboard shortcuts.
' PreencheTable reads that store's products and works out each product's excess stock. It splits
' the excess among the needs that NecessidadeLojas puts in a DataTable, then adds the remainder as
' a "Descarte/Promoção" row. The finished table goes into _dsLoja, and MontaTela runs once _dsLoja
' holds at least two tables. PreencheTabPage copies a grid row into one tab page's labels, and
' Enter or Tab in that page's TransferirTextBox hands the quantity to Transferir. Shared state
' includes _bHabF12, which sets F12Button here and in VerificaLojas, plus _sLojaOrigem, _bAltera
' and _dAnterior.
Imports Auxiliares
Imports Conexao
Imports Almevik
Partial Public Class FormTrans001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills a fresh DataTable with transfer rows for the table at index iLojas of dsProduto. Each
    ''' product with positive stock and positive excess gives one row per store that takes a share,
    ''' then one row for the remainder.
    ''' </summary>
    Private Sub PreencheTable(dsProduto As DataSet, iLojas As Integer)
        Dim dPMU As Decimal = 0, dEmbalagem As Decimal = 0, dValCompra As Decimal = 0, dSugestao As Decimal = 0, dQtdLojaDest As Decimal = 0
        Dim dQtdAjuste As Decimal = 0, dQtdAjuste2 As Decimal = 0, dDemanda As Decimal = 0, dDemandaInformada As Decimal = 0, dDemandaDia As Decimal = 0
        Dim dDemandaInfDia As Decimal = 0, dEstoque As Decimal = 0, dMinimo As Decimal = 0, sDtCompra As String = New String(String.Empty), sCodProduto As String = New String(String.Empty)
        Dim sDtVenda As String = New String(String.Empty), dtProduto As DataTable = New DataTable, dtLoja As DataTable = New DataTable
        Dim dTransf As Decimal = 0, dValTransf As Decimal = 0, dExcesso As Decimal = 0, dExcesso2 As Decimal = 0
        Try
            ' Reset first, so a run that finds no store needs leaves F12 disabled and no origin
            ' store set.
            _sLojaOrigem = String.Empty
            _bHabF12 = False
            ' The progress alert is shown modeless and owned by the form; the Finally block closes
            ' it on success and on error.
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()
            _oMsg.Show(Me)
            ' Rows.Add below fills columns by position, so any change to the column order
            ' MontaTable builds must be mirrored in both Rows.Add argument lists.
            MontaTable(dtLoja)
            Dim iRowProduto As Integer = dtLoja.Rows.Count
            With dsProduto.Tables(iLojas)
                For l As Integer = 0 To .Rows.Count - 1
                    ' The counter is the zero-based row index, refreshed at once so the alert
                    ' updates inside this tight loop.
                    _oMsg.lblMSG.Text = "Produto " & l
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()
                    ' A DBNull stock value fails the implicit Decimal conversion and jumps to the
                    ' Catch, which abandons every remaining product.
                    dEstoque = .Rows(l).Item("QTA_ESTOQUE")
                    sCodProduto = .Rows(l).Item("COD_PRODUTO").ToString
                    ' Products with zero or negative stock produce no rows at all.
                    If dEstoque > 0 Then
                        ' Unit cost is pack price divided by pack size, e.g. 12.00 / 6 = 2.00. A
                        ' pack size of zero or less leaves the pack price, as NecessidadeLojas does.
                        If .Rows(l).Item("QTA_EMBALAGEM") > 0 Then
                            dPMU = .Rows(l).Item("VALOR_COMPRA") / .Rows(l).Item("QTA_EMBALAGEM")
                        Else
                            dPMU = .Rows(l).Item("VALOR_COMPRA")
                        End If
                        dEmbalagem = .Rows(l).Item("QTA_PENDENTE")
                        dQtdAjuste = .Rows(l).Item("QTA_DEMANDA_CALCULADA") - dEstoque
                        dQtdAjuste2 = .Rows(l).Item("QTA_DEMANDA_INFORMADA") - dEstoque
                        dMinimo = .Rows(l).Item("QTA_ESTOQUE_MINIMO")
                        ' A null date becomes an empty string; otherwise the value is turned into
                        ' a string, parsed back with CDate and formatted by _oData.DToC.
                        If .Rows(l).Item("DTA_ULTIMA_COMPRA") IsNot DBNull.Value Then
                            sDtCompra = _oData.DToC(CDate(.Rows(l).Item("DTA_ULTIMA_COMPRA").ToString))
                        Else
                            sDtCompra = String.Empty
                        End If
                        If .Rows(l).Item("DTA_ULTIMA_VENDA") IsNot DBNull.Value Then
                            sDtVenda = _oData.DToC(CDate(.Rows(l).Item("DTA_ULTIMA_VENDA").ToString))
                        Else
                            sDtVenda = String.Empty
                        End If
                        ' These demand figures feed the excess calculation and are written into
                        ' every row for this product, including the rows for other stores.
                        dDemanda = .Rows(l).Item("QTA_DEMANDA_CALCULADA")
                        dDemandaInformada = .Rows(l).Item("QTA_DEMANDA_INFORMADA")
                        dDemandaDia = .Rows(l).Item("QTA_DEMANDA_CALCULADA_DIA")
                        dDemandaInfDia = .Rows(l).Item("QTA_DEMANDA_INFORMADA_DIA")
                        ' Whole units, or a quantity precision of zero, round demands up, e.g. 2.1
                        ' becomes 3. Other units pass each demand to objAUX.Trunca with
                        ' ProPublicas.iCasasQtd places.
                        If ProPublicas.iCasasQtd = 0 OrElse .Rows(l).Item("COD_UNIDADE").ToString = "UN" Then
                            dDemanda = Math.Ceiling(dDemanda)
                            dDemandaInformada = Math.Ceiling(dDemandaInformada)
                            dDemandaDia = Math.Ceiling(dDemandaDia)
                            dDemandaInfDia = Math.Ceiling(dDemandaInfDia)
                        Else
                            dDemanda = objAUX.Trunca(dDemanda, ProPublicas.iCasasQtd)
                            dDemandaInformada = objAUX.Trunca(dDemandaInformada, ProPublicas.iCasasQtd)
                            dDemandaDia = objAUX.Trunca(dDemandaDia, ProPublicas.iCasasQtd)
                            dDemandaInfDia = objAUX.Trunca(dDemandaInfDia, ProPublicas.iCasasQtd)
                        End If
                        ' With a positive minimum, stock is kept up to the largest of calculated
                        ' demand, informed demand and minimum. For example, stock 50, demand 20,
                        ' informed 30 and minimum 25 leave an excess of 50 - 30 = 20.
                        If dMinimo > 0 Then
                            If dDemanda > dDemandaInformada Then
                                If dDemanda > dMinimo Then
                                    dExcesso = dEstoque - dDemanda
                                Else
                                    dExcesso = dEstoque - dMinimo
                                End If
                            ElseIf dDemanda <= dDemandaInformada Then
                                If dDemandaInformada > dMinimo Then
                                    dExcesso = dEstoque - dDemandaInformada
                                Else
                                    dExcesso = dEstoque - dMinimo
                                End If
                            End If
                        Else
                            ' Without a positive minimum, only the larger of the two demands is
                            ' kept; a tie uses the informed demand, which gives the same result.
                            If dDemanda > dDemandaInformada Then
                                dExcesso = dEstoque - dDemanda
                            Else
                                dExcesso = dEstoque - dDemandaInformada
                            End If
                        End If
                        ' Only a positive excess produces rows. dValTransf starts as the whole
                        ' excess at source unit cost and each store row takes its own share's
                        ' value; the final row values the excess left at source unit cost.
                        If dExcesso > 0 Then
                            dValTransf = dPMU * dExcesso
                            sCodProduto = .Rows(l).Item("COD_PRODUTO").ToString
                            ' dtProduto is the same DataTable object for every product, so the
                            ' loop reads whatever NecessidadeLojas leaves in it for this product
                            ' code.
                            NecessidadeLojas(dtProduto, iLojas, sCodProduto)
                            ' dSugestao keeps the full excess for every row of this product,
                            ' because dExcesso is decremented as stores take their shares.
                            dSugestao = dExcesso
                            If dtProduto.Rows.Count > 0 Then
                                ' F12 is enabled as soon as any store row comes back, even if no
                                ' row later gets a positive share.
                                _bHabF12 = True
                                For i As Integer = 0 To dtProduto.Rows.Count - 1
                                    ' Shares go greedily in dtProduto row order, each store taking
                                    ' the lesser of its need and what is left. With an excess of
                                    ' 20 and needs of 8 then 15, the first store gets 8 and the
                                    ' second gets 12, leaving 0.
                                    If dExcesso > dtProduto.Rows(i).Item("QTD_NECESSIDADE") Then
                                        dExcesso = dExcesso - dtProduto.Rows(i).Item("QTD_NECESSIDADE")
                                        dExcesso2 = dtProduto.Rows(i).Item("QTD_NECESSIDADE")
                                    Else
                                        dExcesso2 = dExcesso
                                        dExcesso = 0
                                    End If
                                    ' A share of zero, as happens once the excess is used up, adds
                                    ' no row for that store.
                                    If dExcesso2 > 0 Then
                                        dValTransf = dtProduto.Rows(i).Item("VALOR_COMPRA") * dExcesso2
                                        ' After the loop, the field holds the code of the last
                                        ' store that received a row.
                                        _sLojaOrigem = dtProduto.Rows(i).Item("COD_LOJA")
                                        ' The store row mixes values from the needing store's
                                        ' dtProduto row (stock, pending, minimum, daily demands,
                                        ' dates, PMU, pack size, cost) with the source product's
                                        ' demands and descriptive fields. dtLoja.Rows.Count + 1 is
                                        ' read before the Add, so rows are numbered 1, 2, 3 across
                                        ' the whole table.
                                        dtLoja.Rows.Add(.Rows(l).Item("COD_PRODUTO").ToString,
                                                    .Rows(l).Item("DSC_PRODUTO").ToString,
                                                    objAUX.FormatDec(dtProduto.Rows(i).Item("QTA_ESTOQUE"), ProPublicas.iCasasQtd),
                                                    objAUX.FormatDec(dtProduto.Rows(i).Item("QTA_PENDENTE"), ProPublicas.iCasasQtd),
                                                    objAUX.FormatDec(dtProduto.Rows(i).Item("QTA_ESTOQUE_MINIMO"), ProPublicas.iCasasQtd),
                                                    objAUX.FormatDec(dDemandaInformada, ProPublicas.iCasasQtd),
                                                    objAUX.FormatDec(dDemanda, ProPublicas.iCasasQtd),
                                                    objAUX.FormatDec(dtProduto.Rows(i).Item("QTA_DEMANDA_INFORMADA_DIA"), ProPublicas.iCasasQtd),
                                                    objAUX.FormatDec(dtProduto.Rows(i).Item("QTA_DEMANDA_CALCULADA_DIA"), ProPublicas.iCasasQtd),
                                                    dtProduto.Rows(i).Item("DTA_ULTIMA_COMPRA"),
                                                    dtProduto.Rows(i).Item("DTA_ULTIMA_VENDA"),
                                                    dtProduto.Rows(i).Item("PMU"),
                                                    dtProduto.Rows(i).Item("QTA_EMBALAGEM"),
                                                    dtProduto.Rows(i).Item("VALOR_COMPRA"),
                                                    objAUX.FormatDec(dExcesso2, ProPublicas.iCasasQtd),
                                                    _sLojaOrigem,
                                                    dSugestao,
                                                    objAUX.FormatDec(dtProduto.Rows(i).Item("VALOR_COMPRA"), ProPublicas.iCasasVlr),
                                                    Convert.ToDecimal(objAUX.FormatDec(dtProduto.Rows(i).Item("VALOR_COMPRA"), ProPublicas.iCasasVlr)),
                                                    Convert.ToDecimal(objAUX.FormatDec(dValTransf, ProPublicas.iCasasVlr)),
                                                    .Rows(l).Item("DSC_LINHA_PRODUTO").ToString,
                                                    .Rows(l).Item("DSC_FANTASIA").ToString,
                                                    .Rows(l).Item("TRIBUTACAO"),
                                                    .Rows(l).Item("DSC_ATRIBUTO_1").ToString,
                                                    .Rows(l).Item("DSC_ATRIBUTO_2").ToString,
                                                    .Rows(l).Item("CURVA_ABCQ").ToString,
                                                    .Rows(l).Item("CURVA_ABCV").ToString,
                                                    .Rows(l).Item("CURVA_RANKQ").ToString,
                                                    .Rows(l).Item("CURVA_RANKV").ToString,
                                                    objAUX.FormatDec(.Rows(l).Item("VALOR_COMPRA"), ProPublicas.iCasasVlr),
                                                    objAUX.FormatDec(.Rows(l).Item("VALOR_VENDA"), ProPublicas.iCasasVlr),
                                                    .Rows(l).Item("COD_TRIBUTACAO").ToString(),
                                                    dtLoja.Rows.Count + 1,
                                                    objAUX.FormatDec(.Rows(l).Item("QTA_FALTA"), ProPublicas.iCasasQtd),
                                                    objAUX.FormatDec(.Rows(l).Item("VALOR_PMU"), ProPublicas.iCasasVlr),
                                                    dDemandaInformada,
                                                    dDemanda,
                                                    dDemandaInfDia,
                                                    dDemandaDia,
                                                    _sLojaDestino,
                                                    objAUX.FormatDec(.Rows(l).Item("QTA_ESTOQUE"), ProPublicas.iCasasQtd),
                                                    objAUX.FormatDec(.Rows(l).Item("QTA_PENDENTE"), ProPublicas.iCasasQtd),
                                                    objAUX.FormatDec(.Rows(l).Item("PER_MARGEM"), ProPublicas.iCasasVlr),
                                                    Convert.ToDecimal(objAUX.FormatDec(.Rows(l).Item("QTA_EMBALAGEM"), ProPublicas.iCasasQtd)),
                                                    objAUX.FormatDec(.Rows(l).Item("QTA_ESTOQUE_MINIMO"), ProPublicas.iCasasQtd),
                                                    sDtCompra,
                                                    sDtVenda)

                                    End If
                                Next
                            End If
                            ' This remainder row is added for every product with positive excess,
                            ' even when the stores absorbed all of it; the quantity is then 0. It
                            ' carries the source store's own values, with "Descarte/Promoção"
                            ' where store rows carry the store code.
                            dtLoja.Rows.Add(.Rows(l).Item("COD_PRODUTO").ToString,
                                            .Rows(l).Item("DSC_PRODUTO").ToString,
                                            objAUX.FormatDec(.Rows(l).Item("QTA_ESTOQUE"), ProPublicas.iCasasQtd),
                                            objAUX.FormatDec(.Rows(l).Item("QTA_PENDENTE"), ProPublicas.iCasasQtd),
                                            objAUX.FormatDec(.Rows(l).Item("QTA_ESTOQUE_MINIMO"), ProPublicas.iCasasQtd),
                                            objAUX.FormatDec(dDemandaInformada, ProPublicas.iCasasQtd),
                                            objAUX.FormatDec(dDemanda, ProPublicas.iCasasQtd),
                                            objAUX.FormatDec(dDemandaInfDia, ProPublicas.iCasasQtd),
                                            objAUX.FormatDec(dDemandaDia, ProPublicas.iCasasQtd),
                                            sDtCompra,
                                            sDtVenda,
                                            objAUX.FormatDec(.Rows(l).Item("VALOR_PMU"), ProPublicas.iCasasVlr),
                                            Convert.ToDecimal(objAUX.FormatDec(.Rows(l).Item("QTA_EMBALAGEM"), ProPublicas.iCasasQtd)),
                                            objAUX.FormatDec(dPMU, ProPublicas.iCasasVlr),
                                            objAUX.FormatDec(dExcesso, ProPublicas.iCasasQtd),
                                            "Descarte/Promoção",
                                            dSugestao,
                                            objAUX.FormatDec(.Rows(l).Item("VALOR_COMPRA"), ProPublicas.iCasasVlr),
                                            Convert.ToDecimal(objAUX.FormatDec(.Rows(l).Item("VALOR_COMPRA"), ProPublicas.iCasasVlr)),
                                            Convert.ToDecimal(objAUX.FormatDec(dPMU * dExcesso, ProPublicas.iCasasVlr)),
                                            .Rows(l).Item("DSC_LINHA_PRODUTO").ToString,
                                            .Rows(l).Item("DSC_FANTASIA").ToString,
                                            .Rows(l).Item("TRIBUTACAO"),
                                            .Rows(l).Item("DSC_ATRIBUTO_1").ToString,
                                            .Rows(l).Item("DSC_ATRIBUTO_2").ToString,
                                            .Rows(l).Item("CURVA_ABCQ").ToString,
                                            .Rows(l).Item("CURVA_ABCV").ToString,
                                            .Rows(l).Item("CURVA_RANKQ").ToString,
                                            .Rows(l).Item("CURVA_RANKV").ToString,
                                            objAUX.FormatDec(.Rows(l).Item("VALOR_COMPRA"), ProPublicas.iCasasVlr),
                                            objAUX.FormatDec(.Rows(l).Item("VALOR_VENDA"), ProPublicas.iCasasVlr),
                                            .Rows(l).Item("COD_TRIBUTACAO").ToString(),
                                            dtLoja.Rows.Count + 1,
                                            objAUX.FormatDec(.Rows(l).Item("QTA_FALTA"), ProPublicas.iCasasQtd),
                                            objAUX.FormatDec(.Rows(l).Item("VALOR_PMU"), ProPublicas.iCasasVlr),
                                            dDemandaInformada,
                                            dDemanda,
                                            dDemandaInfDia,
                                            dDemandaDia,
                                            _sLojaDestino,
                                            objAUX.FormatDec(.Rows(l).Item("QTA_ESTOQUE"), ProPublicas.iCasasQtd),
                                            objAUX.FormatDec(.Rows(l).Item("QTA_PENDENTE"), ProPublicas.iCasasQtd),
                                            objAUX.FormatDec(.Rows(l).Item("PER_MARGEM"), ProPublicas.iCasasVlr),
                                            Convert.ToDecimal(objAUX.FormatDec(.Rows(l).Item("QTA_EMBALAGEM"), ProPublicas.iCasasQtd)),
                                            objAUX.FormatDec(.Rows(l).Item("QTA_ESTOQUE_MINIMO"), ProPublicas.iCasasQtd),
                                            sDtCompra,
                                            sDtVenda)
                        End If
                    End If

                Next
            End With
            ' An empty result is never added, so _dsLoja gains only tables with rows. MontaTela
            ' runs only once there are at least two tables.
            If dtLoja.Rows.Count > 0 Then
                _dsLoja.Tables.Add(dtLoja)
                If _dsLoja.Tables.Count > 1 Then
                    MontaTela()
                End If
            End If
            ' Applied only when the whole loop finished; an exception skips this and leaves the
            ' button as it was.
            F12Button.Enabled = _bHabF12
        Catch ex As Exception
            ' On any error the rows built so far are dropped, because dtLoja is never added to
            ' _dsLoja.
            MessageBox.Show(Me, ex.Message, "Erro PreencheTable", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            FechaShow(_oMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Copies grid row iSel into the named controls of tab page iPage, formatting quantities with
    ''' iCasasQtd places and values with iCasasVlr places. A missing control or cell name throws and
    ''' ends in the error message.
    ''' </summary>
    Private Sub PreencheTabPage(iSel As Integer, iPage As Integer, bGrid As Boolean)
        Try
            Dim dgvr As DataGridViewRow = ProdutosDataGridView.Rows(iSel)
            ' The grid is enabled while the labels fill and then left in the state bGrid asks for.
            ProdutosDataGridView.Enabled = True
            With LojaTabControl.TabPages.Item(iPage)
                .Controls("ProdutoLabel").Text = dgvr.Cells("DESCRICAO").Value.ToString
                .Controls("EstoqueLabel").Text = objAUX.FormatDec(dgvr.Cells("ESTOQUELOJADEST").Value, ProPublicas.iCasasQtd)
                .Controls("PendenteLabel").Text = objAUX.FormatDec(dgvr.Cells("PENDENTELOJADEST").Value, ProPublicas.iCasasQtd)
                .Controls("FabricanteLabel").Text = dgvr.Cells("FABRICANTE").Value.ToString
                ' Margin always shows two decimal places, whatever ProPublicas.iCasasVlr holds.
                .Controls("MargemLabel").Text = objAUX.FormatDec(dgvr.Cells("MARGEMLOJADEST").Value, 2)
                .Controls("Atributo1Label").Text = dgvr.Cells("ATRIBUTO1").Value.ToString
                .Controls("Atributo2Label").Text = dgvr.Cells("ATRIBUTO2").Value.ToString
                .Controls("DemandaLabel").Text = objAUX.FormatDec(dgvr.Cells("DEMANDACALCULADADIALOJADEST").Value, ProPublicas.iCasasQtd)
                .Controls("DemMultLabel").Text = objAUX.FormatDec(dgvr.Cells("DEMANDACALCULADALOJADEST").Value, ProPublicas.iCasasQtd)
                .Controls("LinhaLabel").Text = dgvr.Cells("LINHA").Value
                .Controls("EmbalagemLabel").Text = dgvr.Cells("EMBALAGEMLOJADEST").Value
                .Controls("AbcQtdLabel").Text = dgvr.Cells("ABCQTDLOJADEST").Value.ToString
                .Controls("RankQtdLabel").Text = dgvr.Cells("RANKINGQTDLOJADEST").Value.ToString
                .Controls("AbcVlrLabel").Text = dgvr.Cells("ABCVLRLOJADEST").Value.ToString
                .Controls("RankVlrLabel").Text = dgvr.Cells("RANKINGVLRLOJADEST").Value.ToString
                .Controls("InformadaLabel").Text = objAUX.FormatDec(dgvr.Cells("DEMANDAINFORMADADIALOJADEST").Value, ProPublicas.iCasasQtd)
                .Controls("MinimoLabel").Text = objAUX.FormatDec(dgvr.Cells("ESTOQUEMINIMOLOJADEST").Value, ProPublicas.iCasasQtd)
                .Controls("VlrCompraLabel").Text = objAUX.FormatDec(dgvr.Cells("VALORCOMPRALOJADEST").Value, ProPublicas.iCasasVlr)
                .Controls("VlrVendaLabel").Text = objAUX.FormatDec(dgvr.Cells("VALORVENDALOJADEST").Value, ProPublicas.iCasasVlr)
                .Controls("dtCompraLabel").Text = dgvr.Cells("ULTIMACOMPRALOJADEST").Value.ToString
                .Controls("dtVendaLabel").Text = dgvr.Cells("ULTIMAVENDALOJADEST").Value.ToString
                .Controls("ExcessoLabel").Text = objAUX.FormatDec(dgvr.Cells("EXCESSOLOJADEST").Value, ProPublicas.iCasasQtd)
                ' The editable transfer quantity starts from the row's QTD_PEDIDO cell.
                .Controls("TransferirTextBox").Text = objAUX.FormatDec(dgvr.Cells("QTD_PEDIDO").Value, ProPublicas.iCasasQtd)
                ' The destination caption comes from the row's LOJAOR cell.
                .Controls("DestinoLabel").Text = "Destino: " & dgvr.Cells("LOJAOR").Value.ToString
            End With
            ProdutosDataGridView.Enabled = bGrid
            dgvr = Nothing
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro PreencheTabPage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Any exception raised while the form closes is shown rather than propagated.
    ''' </summary>
    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when _arrLojas holds at least two entries, e.g. 1 entry gives False. F12 then
    ''' follows the result and _bHabF12 together.
    ''' </summary>
    Private Function VerificaLojas() As Boolean
        Try
            VerificaLojas = _arrLojas.Count >= 2
            If VerificaLojas = False Then
                ' With fewer than two stores F12 stays off even if PreencheTable found transfers.
                F12Button.Enabled = False
            Else
                F12Button.Enabled = _bHabF12
            End If
        Catch ex As Exception
            ' Rethrows with the method name and a line break in front of the original message, so
            ' callers see where it failed.
            Throw New Exception("Erro VerificaLojas" & vbNewLine & ex.Message)
        End Try
    End Function
#Region "Teclas de Função"

    ''' <summary>
    ''' The numbers are System.Windows.Forms.Keys values, and each routes to the matching button's
    ''' click handler with empty event args.
    ''' </summary>
    Private Sub FormTrans001_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case 118 'F7 Transferir
                    F7Button_Click(sender, New System.EventArgs)
                Case 119 'F8 Lista de motivo de não atendimento
                    F8Button_Click(sender, New System.EventArgs)
                ' 120 is F9.
                Case 120
                    F9Button_Click(sender, New System.EventArgs)
                ' 123 is F12; it calls the handler directly, so it runs whether or not F12Button
                ' is enabled.
                Case 123
                    F12Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormTrans001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Tab or Enter pressed while the current tab page's TransferirTextBox has focus commits that
    ''' quantity through Transferir.
    ''' </summary>
    Private Sub LojaTabControl_KeyDown(sender As Object, e As KeyEventArgs) Handles LojaTabControl.KeyDown
        Dim bOK As Boolean = False : Dim oText As New TextBox
        Try
            Select Case e.KeyValue
                ' 9 is Tab.
                Case 9
                    bOK = True
                ' 13 is Enter.
                Case 13
                    bOK = True
            End Select
            If bOK Then
                ' Keys pressed while any other control on the page has focus are ignored.
                If LojaTabControl.TabPages(LojaTabControl.SelectedIndex).Controls("TransferirTextBox").Focused Then
                    oText = CType(LojaTabControl.TabPages(LojaTabControl.SelectedIndex).Controls("TransferirTextBox"), TextBox)
                    If oText.Text = String.Empty Then
                        ' An empty box is set to 0 so the Decimal conversion below succeeds.
                        ' Non-numeric text still throws a FormatException, which the Catch shows.
                        oText.Text = 0
                    End If
                    ' _bAltera is only ever set to True here; a value equal to _dAnterior leaves
                    ' it as it was.
                    If _dAnterior <> Convert.ToDecimal(oText.Text) Then
                        _bAltera = True
                    End If
                    Transferir(oText, sender, e)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LojaTabControl", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub ProdutosDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles ProdutosDataGridView.KeyDown
        Try
            Select Case e.KeyValue
                ' 32 is Space and 116 is F5; both call Marcar with False.
                Case 32, 116 'Barra de Espaco
                    Marcar(False)
                Case 117 'F6
                    ' 117 is F6, the only key that calls Marcar with True.
                    Marcar(True)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ProdutosDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region
End Class
