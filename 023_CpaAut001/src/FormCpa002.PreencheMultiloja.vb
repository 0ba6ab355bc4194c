' Fills a multi-store purchase grid in which each store has its own set of columns, named by a
' base name plus the store code. With bPesquisa False it walks _dtProduto, where each row is one
' product in one store. Each row goes through CalcularSugestaoCompra, and consecutive rows of the
' same product merge into one row of the staging table _dtGrid with running quantity and value
' totals. Qualifying staging rows are then copied into ProdutosDataGridView. With bPesquisa True
' it queries stock for the single product in _drProduto across the stores in _arrCodLoja and
' writes one grid row directly. In both modes a non-empty sLinha carries 'NAME-VALUE' pairs
' separated by ';' that override computed cells, while a wait dialog held in _oMsg stays open
' until the Finally block.
Imports Conexao.ADOSeven
Imports ZenreRa
Imports System.Windows.Forms
Imports Auxiliares
Imports Almevik


Partial Public Class FormCpa002
    Inherits System.Windows.Forms.Form

#Region "Preencher_Multiloja"

    ''' <summary>
    ''' bPesquisa picks the mode and sLinha carries the overrides. Exceptions raised inside the Try
    ''' are shown in a message box instead of reaching the caller.
    ''' </summary>
    Private Sub Preencher_Multiloja(ByVal bPesquisa As Boolean, ByVal sLinha As String)
        'bPesquisa ... se verdadeiro a pesquisa é pelo Cod Produto senão Cod Laboratorio ou Todos, são os valores que devem ser apresentados no grid sem processamento algum

        Dim dtProdLoja As New DataTable
        ' dTotalCompras and dtotalQTD accumulate the value and quantity suggested for one product
        ' across its stores, while dTotatPreco is the value for the current store only.
        Dim dTotalCompras As Decimal = 0
        Dim dTotatPreco As Decimal = 0
        Dim dtotalQTD As Decimal = 0
        Dim dSugestao As Decimal = 0
        Dim dSugestaoTotal As Decimal = 0
        Dim dPendente As Decimal = 0
        Dim dEstMin As Decimal = 0
        Dim dDemInf As Decimal = 0
        Dim dDemCalc As Decimal = 0
        Dim dPrecoUnit As Decimal = 0
        Dim sDtUCompra As String = New String(System.String.Empty)
        Dim sDtUVenda As String = New String(System.String.Empty)
        Dim sResto As String = New String(System.String.Empty)
        Dim sCodProd As String = New String(System.String.Empty)
        Dim sTempo As String = New String(System.String.Empty)
        Dim sDescProduto As String = New String(System.String.Empty)
        ' Set to zero below. It is passed to CalcularSugestaoCompra and used as the decimal places
        ' for the COMPRA cells.
        Dim iCasasDec As Integer
        ' Remembers that the grid was disabled on entry and had to be enabled while rows were
        ' added.
        Dim bDesativa As Boolean = False
        Try
            iCasasDec = 0
            ' When the grid has no columns yet, Desenhar runs first so the per-store columns exist
            ' before any cell is addressed by name. This reuses whatever form _oMsg already refers
            ' to, so _oMsg must not be Nothing here.
            If Me.ProdutosDataGridView.Columns.Count = 0 Then
                _oMsg.lblMSG.Text = "Atualizando Dados da Tela..."
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                Call Desenhar()
                Call FechaShow(_oMsg)
            End If
            ' A fresh wait dialog replaces the one closed above and stays open until the Finally
            ' block closes it.
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()
            _oMsg.Show(Me)
            Dim oCalcSug As Almevik.ProPublicas.CalcSugestao
            ' Batch mode: everything is rebuilt from _dtProduto.
            If bPesquisa = False Then 'Não volta para tela
                dTotalCompras = 0
                ' Clearing _dtGrid keeps rows from a previous call from being merged with the
                ' current batch.
                _dtGrid.Rows.Clear()
                _bGravou = True
                ' VerificaProdLoja runs before _dtProduto is read, with the wait dialog passed in.
                Call VerificaProdLoja(_oMsg)
                For J = 0 To _dtProduto.Rows.Count - 1
                    ' J is zero-based, so for 10 rows the label runs from 'Produto 0 De 9' to
                    ' 'Produto 9 De 9'.
                    _oMsg.lblMSG.Text = "Produto " & J & " De " & _dtProduto.Rows.Count - 1
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()
                    _sProd = _dtProduto.Rows(J)("COD_PRODUTO").ToString
                    ' A row whose product equals the CODIGO of the last staging row is merged into
                    ' that row instead of starting a new one. Rows of one product therefore merge
                    ' only when they are adjacent in _dtProduto. With an empty _dtGrid, _bGravou
                    ' keeps its True value and a row is added.
                    If _dtGrid.Rows.Count > 0 Then
                        _dtGrid.Select()
                        If _dtGrid.Rows.Item(_dtGrid.Rows.Count - 1)("CODIGO") = _sProd Then
                            _bGravou = False
                        Else
                            _bGravou = True
                        End If
                    End If
                    dTotatPreco = 0
                    dSugestaoTotal = 0
                    ' A new CalcSugestao per row keeps one store's values from carrying into the
                    ' next. CDec throws on a DBNull in any of these columns, which ends the whole
                    ' fill through the Catch.
                    oCalcSug = New Almevik.ProPublicas.CalcSugestao
                    oCalcSug.dEstoque = CDec(_dtProduto.Rows(J)("QTA_ESTOQUE"))
                    oCalcSug.dEmbalagem = CDec(_dtProduto.Rows(J)("QTA_EMBALAGEM"))
                    oCalcSug.dPendente = CDec(_dtProduto.Rows(J)("QTA_PENDENTE"))
                    oCalcSug.sCodUnidade = _dtProduto.Rows(J)("COD_UNIDADE").ToString
                    oCalcSug.iDias = CInt(_dtProduto.Rows(J)("NRO_DIAS"))
                    oCalcSug.dQtdVenda = CDec(_dtProduto.Rows(J)("QTD_VENDA"))
                    oCalcSug.dQtdOrcamento = CDec(_dtProduto.Rows(J)("QTD_ORCAMENTO"))
                    oCalcSug.dDemCalc = CDec(_dtProduto.Rows(J)("QTA_DEMANDA_CALCULADA"))
                    oCalcSug.dEstMin = CDec(_dtProduto.Rows(J)("QTA_ESTOQUE_MINIMO"))
                    oCalcSug.dDemInf = CDec(_dtProduto.Rows(J)("QTA_DEMANDA_INFORMADA"))
                    CalcularSugestaoCompra(oCalcSug, iCasasDec, _bFalta, False, _sSugestao)
                    ' Minimum stock, demands and pending are read back from oCalcSug after the
                    ' call, so the grid shows them as CalcularSugestaoCompra left them rather than
                    ' as read from the row.
                    dSugestao = oCalcSug.dSugestao
                    dEstMin = oCalcSug.dEstMin
                    dDemInf = oCalcSug.dDemInf
                    dDemCalc = oCalcSug.dDemCalc
                    dPendente = oCalcSug.dPendente
                    dSugestaoTotal = dSugestao
                    Dim dQTDVenda As Decimal = CDec(_dtProduto.Rows(J)("QTD_VENDA"))
                    Dim dQTDOrcamento As Decimal = CDec(_dtProduto.Rows(J)("QTD_ORCAMENTO"))
                    dPrecoUnit = CDec(_dtProduto.Rows(J)("VALOR_COMPRA"))
                    ' The store value is unit purchase price times suggestion. For example,
                    ' VALOR_COMPRA 2.50 and a suggestion of 4 give 10.00.
                    dTotatPreco = dPrecoUnit * dSugestao
                    ' Dates become text through objDATA.DToCT. A null date becomes an empty
                    ' string, so the DTCOMPRA and DTVENDA cells stay blank.
                    If Not _dtProduto.Rows(J)("DTA_ULTIMA_COMPRA") Is DBNull.Value Then
                        sDtUCompra = objDATA.DToCT(CDate(_dtProduto.Rows(J)("DTA_ULTIMA_COMPRA")))
                    Else
                        sDtUCompra = String.Empty
                    End If
                    If Not _dtProduto.Rows(J)("DTA_ULTIMA_VENDA") Is DBNull.Value Then
                        sDtUVenda = objDATA.DToCT(CDate(_dtProduto.Rows(J)("DTA_ULTIMA_VENDA")))
                    Else
                        sDtUVenda = String.Empty
                    End If
                    ' Only the first store row of a product creates the staging row. Later store
                    ' rows of the same product just fill their own store columns on it.
                    If _bGravou Then 'alteração no grid
                        ' The technical description is used only when _bTecnica is set and the
                        ' product has one; otherwise the normal description is used.
                        If _bTecnica AndAlso _dtProduto.Rows(J)("DSC_TECNICO").ToString <> String.Empty Then
                            sDescProduto = _dtProduto.Rows(J)("DSC_TECNICO").ToString
                        Else
                            sDescProduto = _dtProduto.Rows(J)("DSC_PRODUTO").ToString
                        End If
                        ' Values are positional and must follow the column order of _dtGrid. The
                        ' seventh is a sequence number counting rows already in the grid and
                        ' already staged, so 5 grid rows and 2 staged rows give 8.
                        _dtGrid.Rows.Add(_dtProduto.Rows(J)("COD_PRODUTO").ToString, sDescProduto,
                                _dtProduto.Rows(J)("DSC_LINHA_PRODUTO").ToString, _dtProduto.Rows(J)("DSC_FANTASIA").ToString,
                                 _dtProduto.Rows(J)("DSC_ATRIBUTO_1").ToString, _dtProduto.Rows(J)("DSC_ATRIBUTO_2").ToString, ProdutosDataGridView.Rows.Count + _dtGrid.Rows.Count + 1,
                                 _dtProduto.Rows(J)("NRO_DIAS").ToString)
                    End If

                    ' sCodProd tracks the product whose totals are being accumulated. When the
                    ' product changes, the accumulators are reset so the new product's totals
                    ' start from its first store.
                    If sCodProd = String.Empty Then
                        sCodProd = _dtProduto.Rows(J)("COD_PRODUTO").ToString
                    ElseIf sCodProd <> _dtProduto.Rows(J)("COD_PRODUTO").ToString Then
                        sCodProd = _dtProduto.Rows(J)("COD_PRODUTO").ToString
                        _dtGrid.Rows(_dtGrid.Rows.Count - 1)("QTDTOTAL") = Convert.ToDecimal(objAUX.FormatDec(dtotalQTD, ProPublicas.iCasasQtd, True))
                        _dtGrid.Rows(_dtGrid.Rows.Count - 1)("VALORTOTAL") = Convert.ToDecimal(objAUX.FormatDec(dTotalCompras, ProPublicas.iCasasVlr, True))
                        _dtGrid.Rows(_dtGrid.Rows.Count - 1)("SEL") = _dtGrid.Rows(0)("VALORTOTAL") > 0
                        dTotalCompras = 0
                        dtotalQTD = 0
                    End If
                    ' For a product in stores 01 and 02 with suggestions 4 at 2.50 and 6 at 3.00,
                    ' the totals reach 10 units and 28.00 after the second store row.
                    dTotalCompras += dTotatPreco
                    dtotalQTD += dSugestao
                    ' When sLinha holds a COMPRA entry for this store, that quantity replaces the
                    ' computed suggestion in the COMPRA cell. The totals above still use the
                    ' computed suggestion.
                    If sLinha <> String.Empty AndAlso sLinha.IndexOf("COMPRA" & _dtProduto.Rows(J)("COD_LOJA")) >= 0 Then 'Laboratorio não traz os outros campos da loja somente a soma
                        sResto = sLinha
                        ' Cuts sLinha from the matching 'COMPRA' plus store code to its end, so
                        ' 'TOTAL01-12;COMPRA01-5;UNITARIO01-2' becomes 'COMPRA01-5;UNITARIO01-2'.
                        sResto = sLinha.Substring(sLinha.IndexOf("COMPRA" & _dtProduto.Rows(J)("COD_LOJA")), sLinha.Length - sLinha.IndexOf("COMPRA" & _dtProduto.Rows(J)("COD_LOJA")))
                        ' Keeps the first ';' piece, which is 'COMPRA01-5' in the example.
                        sResto = objSTR.RetString(sResto, ";", 1)
                        ' Keeps the second '-' piece, the value '5'.
                        sResto = objSTR.RetString(sResto, "-", 2)
                        _dtGrid.Rows(_dtGrid.Rows.Count - 1)("COMPRA" & _dtProduto.Rows(J)("COD_LOJA")) = Convert.ToDecimal(objAUX.FormatDec(sResto, iCasasDec, True))
                    Else
                        ' Without an override the COMPRA cell shows the suggestion with iCasasDec
                        ' (zero) decimal places.
                        _dtGrid.Rows(_dtGrid.Rows.Count - 1)("COMPRA" & _dtProduto.Rows(J)("COD_LOJA")) = Convert.ToDecimal(objAUX.FormatDec(dSugestao, iCasasDec, True))
                    End If

                    ' Every cell from here on is named by a base name plus the store code, such as
                    ' PENDENTE01 for store 01. _dtGrid therefore needs one such column for each
                    ' store that appears in _dtProduto, because the DataRow indexer throws on a
                    ' missing column name.
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("PENDENTE" & _dtProduto.Rows(J)("COD_LOJA")) = Convert.ToDecimal(objAUX.FormatDec(dPendente, ProPublicas.iCasasQtd, True))
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("ESTOQUE" & _dtProduto.Rows(J)("COD_LOJA")) = objAUX.FormatDec(CStr(_dtProduto.Rows(J)("QTA_ESTOQUE")), ProPublicas.iCasasQtd, True)
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("MINIMO" & _dtProduto.Rows(J)("COD_LOJA")) = objAUX.FormatDec(dEstMin, ProPublicas.iCasasQtd, True)
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("INFORMADA" & _dtProduto.Rows(J)("COD_LOJA")) = objAUX.FormatDec(dDemInf, ProPublicas.iCasasQtd, True)
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("CALCULADA" & _dtProduto.Rows(J)("COD_LOJA")) = objAUX.FormatDec(dDemCalc, ProPublicas.iCasasQtd, True)
                    ' ATENDIDO starts at zero for every store.
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("ATENDIDO" & _dtProduto.Rows(J)("COD_LOJA")) = Convert.ToDecimal(objAUX.FormatDec("0,00", ProPublicas.iCasasQtd, True))
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("UNITARIO" & _dtProduto.Rows(J)("COD_LOJA")) = Convert.ToDecimal(objAUX.FormatDec(dPrecoUnit, ProPublicas.iCasasVlr, True))
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("TOTAL" & _dtProduto.Rows(J)("COD_LOJA")) = Convert.ToDecimal(objAUX.FormatDec(dTotatPreco, ProPublicas.iCasasVlr, True))
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("EMBALAGEM" & _dtProduto.Rows(J)("COD_LOJA")) = Convert.ToDecimal(objAUX.FormatDec(_dtProduto.Rows(J)("QTA_EMBALAGEM"), ProPublicas.iCasasQtd, True))
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("SUGESTAO" & _dtProduto.Rows(J)("COD_LOJA")) = Convert.ToDecimal(objAUX.FormatDec(dSugestao, ProPublicas.iCasasQtd, True))

                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("TRIBUTACAO" & _dtProduto.Rows(J)("COD_LOJA")) = _dtProduto.Rows(J)("TRIBUTACAO")
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("MARGEM" & _dtProduto.Rows(J)("COD_LOJA")) = _dtProduto.Rows(J)("PER_MARGEM")
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("ABCQTD" & _dtProduto.Rows(J)("COD_LOJA")) = _dtProduto.Rows(J)("CURVA_ABCQ").ToString
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("ABCVALOR" & _dtProduto.Rows(J)("COD_LOJA")) = _dtProduto.Rows(J)("CURVA_ABCV").ToString
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("RANKQTD" & _dtProduto.Rows(J)("COD_LOJA")) = _dtProduto.Rows(J)("CURVA_RANKQ").ToString
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("RANKVALOR" & _dtProduto.Rows(J)("COD_LOJA")) = _dtProduto.Rows(J)("CURVA_RANKV").ToString
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("DTCOMPRA" & _dtProduto.Rows(J)("COD_LOJA")) = sDtUCompra
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("DTVENDA" & _dtProduto.Rows(J)("COD_LOJA")) = sDtUVenda
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("VCOMPRA" & _dtProduto.Rows(J)("COD_LOJA")) = Convert.ToDecimal(objAUX.FormatDec(_dtProduto.Rows(J)("VALOR_COMPRA"), ProPublicas.iCasasVlr, True))
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("VVENDA" & _dtProduto.Rows(J)("COD_LOJA")) = Convert.ToDecimal(objAUX.FormatDec(_dtProduto.Rows(J)("VALOR_VENDA"), ProPublicas.iCasasVlr, True))
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("TRIBUTADO" & _dtProduto.Rows(J)("COD_LOJA")) = _dtProduto.Rows(J)("COD_TRIBUTACAO")
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("FALTAS" & _dtProduto.Rows(J)("COD_LOJA")) = objAUX.FormatDec(_dtProduto.Rows(J)("QTA_FALTA"), ProPublicas.iCasasQtd, True)
                    ' SUGAUX and CalcSug keep the suggestion as returned, without passing it
                    ' through FormatDec as the SUGESTAO cell does. SUGAUX also helps decide below
                    ' whether the row reaches the grid.
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("SUGAUX" & _dtProduto.Rows(J)("COD_LOJA")) = dSugestaoTotal
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("CalcSug" & _dtProduto.Rows(J)("COD_LOJA")) = dSugestaoTotal
                    ' Marks that this store has the product. Columns of stores without a row for
                    ' the product stay DBNull, and the copy loop turns those into zeros.
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("EXISTE" & _dtProduto.Rows(J)("COD_LOJA")) = True

                    ' Totals are rewritten on every store row, so after the product's last store
                    ' the staging row holds the full sum.
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("QTDTOTAL") = Convert.ToDecimal(objAUX.FormatDec(dtotalQTD, ProPublicas.iCasasQtd, True))
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("VALORTOTAL") = Convert.ToDecimal(objAUX.FormatDec(dTotalCompras, ProPublicas.iCasasVlr, True))
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("COD_UNIDADE") = _dtProduto.Rows(J)("COD_UNIDADE").ToString
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("SEL") = _dtGrid.Rows(0)("VALORTOTAL") > 0
                    ' The per-day demand columns use four decimal places instead of
                    ' ProPublicas.iCasasQtd.
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("INFORMADA" & _dtProduto.Rows(J)("COD_LOJA") & "DIA") = objAUX.FormatDec(CStr(_dtProduto.Rows(J)("QTA_DEMANDA_INFORMADA_DIA")), 4, True)
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("CALCULADA" & _dtProduto.Rows(J)("COD_LOJA") & "DIA") = objAUX.FormatDec(CStr(_dtProduto.Rows(J)("QTA_DEMANDA_CALCULADA")), 4, True)
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("QTAESTOQUEMINIMO" & _dtProduto.Rows(J)("COD_LOJA")) = objAUX.FormatDec(CStr(_dtProduto.Rows(J)("QTA_ESTOQUE_MINIMO")), ProPublicas.iCasasQtd, True)
                    ' VENDA is product-level, so each store row overwrites it and the last store's
                    ' value stays. A value of 'S' lets the row reach the grid even with no
                    ' suggested quantity.
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("VENDA") = _dtProduto.Rows(J)("VENDA")
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("orcamento" & _dtProduto.Rows(J)("COD_LOJA")) = objAUX.FormatDec(dQTDOrcamento, ProPublicas.iCasasQtd, True)
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("venda" & _dtProduto.Rows(J)("COD_LOJA")) = objAUX.FormatDec(dQTDVenda, ProPublicas.iCasasQtd, True)
                    ' Order quantities are shown only when _bFalta is set; otherwise the cell gets
                    ' zero.
                    _dtGrid.Rows(_dtGrid.Rows.Count - 1)("QTD_ENCOMENDA" & _dtProduto.Rows(J)("COD_LOJA")) = If(_bFalta, _dtProduto.Rows(J)("QTD_ENCOMENDA"), 0)
                Next

                ' Copy phase: staging rows are moved into the visible grid.
                If _dtGrid.Rows.Count > 0 Then
                    If Me.ProdutosDataGridView.Enabled = False Then
                        Me.ProdutosDataGridView.Enabled = True
                        bDesativa = True
                    End If
                    For J = 0 To _dtGrid.Rows.Count - 1
                        ' A row is shown when its total quantity is positive, when the SUGAUX of
                        ' the store in the first _dtProduto row is positive, or when VENDA is 'S'.
                        ' AndAlso binds tighter than OrElse, so the DBNull check guards only the
                        ' SUGAUX comparison. _dtProduto.Rows(0) exists here because _dtGrid only
                        ' has rows when _dtProduto had some.
                        If _dtGrid.Rows(J)("QTDTOTAL") > 0 OrElse _dtGrid.Rows(J)("SUGAUX" & _dtProduto.Rows(0)("COD_LOJA")) IsNot DBNull.Value AndAlso _dtGrid.Rows(J)("SUGAUX" & _dtProduto.Rows(0)("COD_LOJA")) > 0 OrElse _dtGrid.Rows.Item(J)("VENDA") = "S" Then 'Q VEIO DA OUTRA FILIAL NORMAL UM É VENDA VAI TER QUE VER
                            ' A grid row is added only when VerificaProduto returns False for the
                            ' trimmed code.
                            If VerificaProduto(False, _dtGrid.Rows(J)("CODIGO").ToString.Trim) = False Then
                                ' The new row is the last one, and every cell write below
                                ' addresses it.
                                ProdutosDataGridView.Rows.Add("")
                                For I = 0 To _dtGrid.Columns.Count - 1
                                    ' VENDA and SUGAUX columns stay in staging and are not copied.
                                    ' Every other staging column needs a grid column of the same
                                    ' name.
                                    If _dtGrid.Columns(I).ColumnName <> "VENDA" Then 'COLUNA VENDA É CONTROLE DE PRODUTO SE VAI PESQUISAR QUALQUER LOJA
                                        If _dtGrid.Columns(I).ColumnName.ToUpper.IndexOf("SUGAUX") < 0 Then
                                            If ProdutosDataGridView.Rows(ProdutosDataGridView.Rows.Count - 1).Cells(_dtGrid.Columns(I).ColumnName).ValueType = GetType(System.Decimal) Then
                                                ' A DBNull in a decimal cell means this store has no
                                                ' row for the product. Such cells get zero, with
                                                ' quantity decimals when the name contains QTD,
                                                ' COMPRA or EMBALAGEM and value decimals otherwise;
                                                ' TOTAL02, for example, gets ProPublicas.iCasasVlr
                                                ' places.
                                                If _dtGrid.Rows(J)(I) Is DBNull.Value Then 'este é um caso GENERICO: Loja1=Produto Loja2 Não
                                                    If _dtGrid.Columns(I).ColumnName.ToUpper.IndexOf("QTD") >= 0 OrElse _dtGrid.Columns(I).ColumnName.ToUpper.IndexOf("COMPRA") >= 0 OrElse _dtGrid.Columns(I).ColumnName.ToUpper.IndexOf("EMBALAGEM") >= 0 Then
                                                        ProdutosDataGridView.Rows(ProdutosDataGridView.Rows.Count - 1).Cells(_dtGrid.Columns(I).ColumnName).Value = Convert.ToDecimal(objAUX.FormatDec("0", ProPublicas.iCasasQtd, True))
                                                    Else
                                                        ProdutosDataGridView.Rows(ProdutosDataGridView.Rows.Count - 1).Cells(_dtGrid.Columns(I).ColumnName).Value = Convert.ToDecimal(objAUX.FormatDec("0", ProPublicas.iCasasVlr, True))
                                                    End If
                                                Else
                                                    ProdutosDataGridView.Rows(ProdutosDataGridView.Rows.Count - 1).Cells(_dtGrid.Columns(I).ColumnName).Value = _dtGrid.Rows(J)(I)
                                                End If
                                            Else
                                                ' Non-decimal cells receive text, and a DBNull
                                                ' becomes an empty string through ToString.
                                                ProdutosDataGridView.Rows(ProdutosDataGridView.Rows.Count - 1).Cells(_dtGrid.Columns(I).ColumnName).Value = _dtGrid.Rows(J)(I).ToString
                                            End If
                                            ' SEL and every EXISTE column are then overwritten
                                            ' from QTDTOTAL. A row with zero total quantity
                                            ' therefore shows them unchecked even where a store
                                            ' was marked as existing.
                                            If _dtGrid.Columns(I).ColumnName.ToUpper.IndexOf("SEL") >= 0 OrElse _dtGrid.Columns(I).ColumnName.ToUpper.IndexOf("EXISTE") >= 0 Then
                                                If _dtGrid.Rows(J)("QTDTOTAL") > 0 Then
                                                    ProdutosDataGridView.Rows(ProdutosDataGridView.Rows.Count - 1).Cells(_dtGrid.Columns(I).ColumnName).Value = True
                                                Else
                                                    ProdutosDataGridView.Rows(ProdutosDataGridView.Rows.Count - 1).Cells(_dtGrid.Columns(I).ColumnName).Value = False
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                    ' Restores the disabled state; the Finally block disables the grid in any
                    ' case.
                    If bDesativa Then Me.ProdutosDataGridView.Enabled = False
                End If
            Else 'Volta para tela
                ' Single-product mode: one row for _drProduto is added unless
                ' VerificaProduto(True, ...) returns True.
                If VerificaProduto(True, _drProduto("COD_PRODUTO").ToString) = False Then
                    dTotalCompras = 0
                    ' The query text from CommandAutomatico.CompraAutomatica is cut before its
                    ' first WHERE, so its own filters are dropped in favour of a product filter.
                    ' The base text must contain WHERE, or Substring receives length -1 and
                    ' throws.
                    _oComando.CommandText = CommandAutomatico.CompraAutomatica(True, 1, False)
                    _oComando.CommandText = _oComando.CommandText.Substring(0, _oComando.CommandText.IndexOf("WHERE"))
                    ' Single quotes are doubled so the product code and store codes stay inside
                    ' their SQL string literals.
                    _oComando.CommandText += " WHERE  TB_PRODUTO_ESTOQUE.COD_PRODUTO = '" & _drProduto("COD_PRODUTO").ToString.Replace("'", "''") & "' "
                    ' With stores 01 and 02 the filter ends in " AND TB_PRODUTO_ESTOQUE.COD_LOJA
                    ' IN ('01', '02' )". With no stores no store filter is added, and nothing is
                    ' written below.
                    If _arrCodLoja.Count > 0 Then
                        _oComando.CommandText += " AND TB_PRODUTO_ESTOQUE.COD_LOJA IN ("
                        For J = 0 To _arrCodLoja.Count - 1
                            _oComando.CommandText += "'" & _arrCodLoja.Item(J).ToString.Replace("'", "''") & "'"
                            If J < _arrCodLoja.Count - 1 Then
                                _oComando.CommandText += ", "
                            End If
                        Next
                        _oComando.CommandText += " )"
                    End If
                    dtProdLoja = New DataTable
                    ' Nothing is added when the read returns False.
                    If _oAdo.GenericReadSql(dtProdLoja, _oComando, "ProdLoja", Nothing, True) Then
                        If _arrCodLoja.Count > 0 Then
                            If Me.ProdutosDataGridView.Enabled = False Then
                                Me.ProdutosDataGridView.Enabled = True
                                bDesativa = True
                            End If
                            If _bTecnica AndAlso _drProduto("DSC_TECNICO").ToString <> String.Empty Then
                                sDescProduto = _drProduto("DSC_TECNICO").ToString
                            Else
                                sDescProduto = _drProduto("DSC_PRODUTO").ToString
                            End If
                            ' The row goes straight into the grid, not through _dtGrid. Its
                            ' sequence number is the grid's row count plus one before adding, and
                            ' the days column is 0.
                            ProdutosDataGridView.Rows.Add(_drProduto("COD_PRODUTO").ToString, sDescProduto,
         _drProduto("DSC_LINHA_PRODUTO").ToString, _drProduto("DSC_FANTASIA").ToString,
          _drProduto("DSC_ATRIBUTO_1").ToString, _drProduto("DSC_ATRIBUTO_2").ToString, ProdutosDataGridView.Rows.Count + 1, 0)

                            With ProdutosDataGridView.Rows(ProdutosDataGridView.Rows.Count - 1)

                                ' Query rows are paired with _arrCodLoja by position only. The
                                ' store columns written come from each query row's COD_LOJA, and
                                ' the loop stops early when the query returned fewer rows than
                                ' there are stores.
                                For J = 0 To _arrCodLoja.Count - 1
                                    If J > (dtProdLoja.Rows.Count - 1) Then Exit For
                                    dTotatPreco = 0
                                    oCalcSug = New Almevik.ProPublicas.CalcSugestao
                                    oCalcSug.dEstoque = CDec(dtProdLoja.Rows(J)("QTA_ESTOQUE"))
                                    oCalcSug.dEmbalagem = CDec(dtProdLoja.Rows(J)("QTA_EMBALAGEM"))
                                    oCalcSug.dPendente = CDec(dtProdLoja.Rows(J)("QTA_PENDENTE"))
                                    oCalcSug.sCodUnidade = dtProdLoja.Rows(J)("COD_UNIDADE").ToString
                                    ' The suggestion here covers one day with no sales or budgets,
                                    ' unlike batch mode, which passes NRO_DIAS, QTD_VENDA and
                                    ' QTD_ORCAMENTO.
                                    oCalcSug.iDias = 1
                                    oCalcSug.dQtdVenda = 0
                                    oCalcSug.dQtdOrcamento = 0
                                    oCalcSug.dDemCalc = CDec(dtProdLoja.Rows(J)("QTA_DEMANDA_CALCULADA"))
                                    oCalcSug.dEstMin = CDec(dtProdLoja.Rows(J)("QTA_ESTOQUE_MINIMO"))
                                    oCalcSug.dDemInf = CDec(dtProdLoja.Rows(J)("QTA_DEMANDA_INFORMADA"))
                                    CalcularSugestaoCompra(oCalcSug, iCasasDec, _bFalta, False, _sSugestao)
                                    dSugestao = oCalcSug.dSugestao
                                    dEstMin = oCalcSug.dEstMin
                                    dDemInf = oCalcSug.dDemInf
                                    dDemCalc = oCalcSug.dDemCalc
                                    dPendente = oCalcSug.dPendente
                                    dPrecoUnit = CDec(dtProdLoja.Rows(J)("VALOR_COMPRA"))
                                    dTotatPreco = dPrecoUnit * dSugestao

                                    ' Totals accumulate over the store rows of this one product
                                    ' and are written after the loop.
                                    dTotalCompras += dTotatPreco
                                    dtotalQTD += dSugestao

                                    ' Dates go through ToString before CDate here, so the round
                                    ' trip depends on the current culture's date format.
                                    If Not dtProdLoja.Rows(J)("DTA_ULTIMA_COMPRA") Is DBNull.Value Then
                                        sDtUCompra = objDATA.DToCT(CDate(dtProdLoja.Rows(J)("DTA_ULTIMA_COMPRA").ToString))
                                    Else
                                        sDtUCompra = String.Empty
                                    End If
                                    If Not dtProdLoja.Rows(J)("DTA_ULTIMA_VENDA") Is DBNull.Value Then
                                        sDtUVenda = objDATA.DToCT(CDate(dtProdLoja.Rows(J)("DTA_ULTIMA_VENDA").ToString))
                                    Else
                                        sDtUVenda = String.Empty
                                    End If

                                    .Cells("COMPRA" & dtProdLoja.Rows(J)("COD_LOJA")).VALUE = Convert.ToDecimal(objAUX.FormatDec(dSugestao, iCasasDec, True))
                                    .Cells("PENDENTE" & dtProdLoja.Rows(J)("COD_LOJA")).VALUE = Convert.ToDecimal(objAUX.FormatDec(dPendente, ProPublicas.iCasasQtd, True))
                                    .Cells("ESTOQUE" & dtProdLoja.Rows(J)("COD_LOJA")).VALUE = objAUX.FormatDec(CStr(dtProdLoja.Rows(J)("QTA_ESTOQUE")), ProPublicas.iCasasQtd, True)
                                    ' MINIMO shows the stored minimum with three decimals rather
                                    ' than oCalcSug.dEstMin. INFORMADA and CALCULADA show the
                                    ' per-day columns with four decimals.
                                    .Cells("MINIMO" & dtProdLoja.Rows(J)("COD_LOJA")).VALUE = objAUX.FormatDec(CStr(dtProdLoja.Rows(J)("QTA_ESTOQUE_MINIMO")), 3, True)
                                    .Cells("INFORMADA" & dtProdLoja.Rows(J)("COD_LOJA")).VALUE = objAUX.FormatDec(CStr(dtProdLoja.Rows(J)("QTA_DEMANDA_INFORMADA_DIA")), 4, True)
                                    .Cells("CALCULADA" & dtProdLoja.Rows(J)("COD_LOJA")).VALUE = objAUX.FormatDec(CStr(dtProdLoja.Rows(J)("QTA_DEMANDA_CALCULADA_DIA")), 4, True)
                                    .Cells("ATENDIDO" & dtProdLoja.Rows(J)("COD_LOJA")).VALUE = Convert.ToDecimal(objAUX.FormatDec("0,00", ProPublicas.iCasasQtd, True))
                                    .Cells("UNITARIO" & dtProdLoja.Rows(J)("COD_LOJA")).VALUE = Convert.ToDecimal(objAUX.FormatDec(dPrecoUnit, ProPublicas.iCasasVlr, True))
                                    .Cells("TOTAL" & dtProdLoja.Rows(J)("COD_LOJA")).VALUE = Convert.ToDecimal(objAUX.FormatDec(dTotatPreco, ProPublicas.iCasasVlr, True))
                                    ' Packaging comes from _drProduto, so it is the same for every
                                    ' store.
                                    .Cells("EMBALAGEM" & dtProdLoja.Rows(J)("COD_LOJA")).VALUE = Convert.ToDecimal(objAUX.FormatDec(_drProduto("QTA_EMBALAGEM"), ProPublicas.iCasasQtd, True))
                                    .Cells("SUGESTAO" & dtProdLoja.Rows(J)("COD_LOJA")).VALUE = Convert.ToDecimal(objAUX.FormatDec(dSugestao, ProPublicas.iCasasQtd, True))

                                    .Cells("TRIBUTACAO" & dtProdLoja.Rows(J)("COD_LOJA")).VALUE = dtProdLoja.Rows(J)("TRIBUTACAO")
                                    .Cells("MARGEM" & dtProdLoja.Rows(J)("COD_LOJA")).VALUE = dtProdLoja.Rows(J)("PER_MARGEM")
                                    .Cells("ABCQTD" & dtProdLoja.Rows(J)("COD_LOJA")).VALUE = dtProdLoja.Rows(J)("CURVA_ABCQ").ToString
                                    .Cells("ABCVALOR" & dtProdLoja.Rows(J)("COD_LOJA")).VALUE = dtProdLoja.Rows(J)("CURVA_ABCV").ToString
                                    .Cells("RANKQTD" & dtProdLoja.Rows(J)("COD_LOJA")).VALUE = dtProdLoja.Rows(J)("CURVA_RANKQ").ToString
                                    .Cells("RANKVALOR" & dtProdLoja.Rows(J)("COD_LOJA")).VALUE = dtProdLoja.Rows(J)("CURVA_RANKV").ToString
                                    .Cells("DTCOMPRA" & dtProdLoja.Rows(J)("COD_LOJA")).VALUE = sDtUCompra
                                    .Cells("DTVENDA" & dtProdLoja.Rows(J)("COD_LOJA")).VALUE = sDtUVenda
                                    .Cells("VCOMPRA" & dtProdLoja.Rows(J)("COD_LOJA")).VALUE = objAUX.FormatDec(dtProdLoja.Rows(J)("VALOR_COMPRA"), ProPublicas.iCasasVlr, True)
                                    .Cells("VVENDA" & dtProdLoja.Rows(J)("COD_LOJA")).VALUE = objAUX.FormatDec(dtProdLoja.Rows(J)("VALOR_VENDA"), ProPublicas.iCasasVlr, True)
                                    .Cells("TRIBUTADO" & dtProdLoja.Rows(J)("COD_LOJA")).VALUE = dtProdLoja.Rows(J)("COD_TRIBUTACAO")
                                    .Cells("EXISTE" & dtProdLoja.Rows(J)("COD_LOJA")).VALUE = True 'existe pelo menos uma loja cadastrada

                                    ' The per-day cells use three decimal places in this mode.
                                    .Cells("INFORMADA" & dtProdLoja.Rows(J)("COD_LOJA") & "DIA").VALUE = objAUX.FormatDec(CStr(dtProdLoja.Rows(J)("QTA_DEMANDA_INFORMADA_DIA")), 3, True)
                                    .Cells("CALCULADA" & dtProdLoja.Rows(J)("COD_LOJA") & "DIA").VALUE = objAUX.FormatDec(CStr(dtProdLoja.Rows(J)("QTA_DEMANDA_CALCULADA")), 3, True)
                                    .Cells("QTAESTOQUEMINIMO" & dtProdLoja.Rows(J)("COD_LOJA")).VALUE = objAUX.FormatDec(CStr(dtProdLoja.Rows(J)("QTA_ESTOQUE_MINIMO")), ProPublicas.iCasasQtd, True)
                                    .Cells("QTD_ENCOMENDA" & dtProdLoja.Rows(J)("COD_LOJA")).VALUE = If(_bFalta, dtProdLoja.Rows(J)("QTD_ENCOMENDA"), 0)
                                Next

                                ' After all stores, the totals are written; SEL is checked only
                                ' when the total quantity is positive.
                                .Cells("QTDTOTAL").VALUE = Convert.ToDecimal(objAUX.FormatDec(dtotalQTD, ProPublicas.iCasasQtd, True))
                                .Cells("VALORTOTAL").VALUE = Convert.ToDecimal(objAUX.FormatDec(dTotalCompras, ProPublicas.iCasasVlr, True))
                                .Cells("COD_UNIDADE").VALUE = _drProduto("COD_UNIDADE").ToString
                                .Cells("SEL").VALUE = dtotalQTD > 0
                            End With
                            If bDesativa Then Me.ProdutosDataGridView.Enabled = False

                            ' The sLinha pairs then override cells of the row just added.
                            If sLinha <> String.Empty Then 'PROCURAR OS PRODUTOS FILTRADOS SE NÃO EXISTIR A LOJA ENTÃO SOMA TUDO E COLOCA NUMA LINHA SÓ
                                ' Visits pieces 1 up to the count that objSTR.Occurs reports for
                                ' ';'. Each piece is split on '-' into a column name and a value.
                                For J = 1 To objSTR.Occurs(sLinha, ";")
                                    sTempo = objSTR.RetString(sLinha, ";", J)
                                    ' Only pieces whose name contains UNITARIO, TOTAL or COMPRA
                                    ' are applied; others are ignored.
                                    If sTempo.ToUpper.IndexOf("UNITARIO") >= 0 OrElse sTempo.ToUpper.IndexOf("TOTAL") >= 0 OrElse sTempo.ToUpper.IndexOf("COMPRA") >= 0 Then
                                        ' The value is written as text into the cell with that
                                        ' name, so the name must match a grid column.
                                        ProdutosDataGridView.Rows(ProdutosDataGridView.RowCount - 1).Cells(objSTR.RetString(sTempo, "-", 1)).VALUE = objSTR.RetString(sTempo, "-", 2)
                                        ' Values of TOTAL columns add to dTotalCompras, and values
                                        ' of COMPRA quantity columns add to dtotalQTD. Both add on
                                        ' top of the totals already accumulated from the computed
                                        ' suggestions, so a computed QTDTOTAL of 10 plus
                                        ' 'COMPRA01-3' gives 13.
                                        If sTempo.ToUpper.IndexOf("TOTAL") >= 0 Then
                                            dTotalCompras += ProdutosDataGridView.Rows(ProdutosDataGridView.RowCount - 1).Cells(objSTR.RetString(sTempo, "-", 1)).VALUE
                                        Else
                                            ' VCOMPRA and DTCOMPRA also contain COMPRA but hold a
                                            ' price and a date, so they are kept out of the
                                            ' quantity total.
                                            If sTempo.ToUpper.IndexOf("VCOMPRA") < 0 AndAlso sTempo.ToUpper.IndexOf("DTCOMPRA") < 0 AndAlso sTempo.ToUpper.IndexOf("COMPRA") >= 0 Then 'É CAMPO DE COMPRA
                                                dtotalQTD += ProdutosDataGridView.Rows(ProdutosDataGridView.RowCount - 1).Cells(objSTR.RetString(sTempo, "-", 1)).VALUE
                                            End If
                                        End If
                                    End If
                                Next
                                ' Totals and SEL are rewritten so they include the sLinha values.
                                ProdutosDataGridView.Rows(ProdutosDataGridView.RowCount - 1).Cells("QTDTOTAL").VALUE = Convert.ToDecimal(objAUX.FormatDec(dtotalQTD, ProPublicas.iCasasQtd, True))
                                ProdutosDataGridView.Rows(ProdutosDataGridView.RowCount - 1).Cells("VALORTOTAL").VALUE = Convert.ToDecimal(objAUX.FormatDec(dTotalCompras, ProPublicas.iCasasVlr, True))
                                ProdutosDataGridView.Rows(ProdutosDataGridView.RowCount - 1).Cells("SEL").VALUE = dtotalQTD > 0
                            End If

                        End If
                    End If

                End If
            End If
            ' Leaving here still runs the Finally block.
            Exit Sub
        Catch ex As Exception
            ' Any failure in either mode ends the fill and is reported with the exception message
            ' only.
            MessageBox.Show(Me, ex.Message, "Erro Preencher_Multiloja", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on success and on error: the wait dialog is closed and the grid is left
            ' disabled.
            Call FechaShow(_oMsg)
            If Me.ProdutosDataGridView.Enabled Then Me.ProdutosDataGridView.Enabled = False
        End Try
    End Sub

#End Region

End Class
