' Fills the product grid of FormCpa011, either with every item of the loaded order table dtProduto
' or with one searched product appended as a new line. Produto drives the search path: it shows a
' wait alert, runs PsqProduto, calls Preencher(True) to append the row, then calls AtualizaGrid,
' sorts again, triggers the F8 handler and repositions. Form fields shared with the rest of the
' class steer the work: drPedido decides which price and quantity columns feed each row, drProduto
' carries the searched product, and _purchaseHistoryData caches purchase history by product and
' store. Rows are added by position, so the grid's columns must exist first.
Imports System.ComponentModel
Imports Auxiliares.Publicas
Imports Almevik
Imports Almevik.ProPublicas

Partial Public Class FormCpa011
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds grid rows in one of two modes. With bPesquisa False it adds one row per dtProduto
    ''' row. With True it adds only drProduto, plus its last purchase note and, when enabled, its
    ''' cached history. Every row is added with the same positional argument list, so argument order
    ''' must match the columns made by Desenhar.
    ''' </summary>
    Private Sub Preencher(bPesquisa As Boolean)
        Dim nValor As Decimal = 0
        Dim nQta_Atendida As Decimal = 0
        Dim nCx As Decimal = 0
        Dim nUni As Decimal = 0
        Dim nVlrSubst As Decimal = 0
        Dim nVlrOutros As Decimal = 0
        Dim nVlrIpi As Decimal = 0
        Dim nFCP As Decimal = 0
        Dim nDesc As Decimal = 0
        Dim nQtdPed As Decimal = 0
        Dim dUltCompra As String = New String("")
        Dim dUltVenda As String = New String("")
        Dim sFantasia As String = New String("")
        Dim sPedido As String = New String("")
        Dim sData As String = New String("")
        Dim sDescProd As String = New String("")
        Dim dtTemp As New DataTable
        Dim dtValidade As DateTime
        Dim drProdPedido() As DataRow = Nothing
        Dim dsHisCpa As New DataSet
        Dim nLinha As Integer
        Try
            ' Rows.Add with values needs existing columns, so the layout is drawn on the first
            ' call only.
            If ProdutosDataGridView.Columns.Count = 0 Then
                Desenhar()
            End If

            With ProdutosDataGridView.Rows
                If Not bPesquisa Then
                    For x As Integer = 0 To dtProduto.Rows.Count - 1
                        ' A finished order ("F") shows what was actually served. With VLR_VENDA
                        ' 2.50 and QTA_ATENDIDA 3, nCx is 7.50.
                        If drPedido IsNot Nothing AndAlso drPedido("STATUS_PEDIDO").ToString.ToUpper = "F" Then
                            nQta_Atendida = dtProduto.Rows(x)("QTA_ATENDIDA")
                            nValor = dtProduto.Rows(x)("VLR_VENDA")
                            nCx = nValor * nQta_Atendida
                        Else
                            ' An open order prices at VLR_VENDA. With no order loaded,
                            ' VALOR_COMPRA is used instead.
                            If drPedido IsNot Nothing Then
                                nValor = dtProduto.Rows(x)("VLR_VENDA")
                            Else
                                nValor = dtProduto.Rows(x)("VALOR_COMPRA")
                            End If

                            ' Open orders and the no-order case use the requested quantity for
                            ' both the line total and nQta_Atendida. With VLR_VENDA 2.50 and
                            ' QTA_PEDIDA 4, nCx is 10.00 and nQta_Atendida is 4.
                            nCx = nValor * dtProduto.Rows(x)("QTA_PEDIDA")
                            nQta_Atendida = dtProduto.Rows(x)("QTA_PEDIDA")
                        End If

                        ' Reset on every row so a date from the previous row is not carried into a
                        ' row whose date is null.
                        dUltCompra = String.Empty
                        If dtProduto.Rows(x)("DTA_ULTIMA_COMPRA") IsNot DBNull.Value Then
                            dUltCompra = oData.DToCT(dtProduto.Rows(x)("DTA_ULTIMA_COMPRA"))
                        End If
                        dUltVenda = String.Empty
                        If dtProduto.Rows(x)("DTA_ULTIMA_VENDA") IsNot DBNull.Value Then
                            dUltVenda = oData.DToCT(dtProduto.Rows(x)("DTA_ULTIMA_VENDA"))
                        End If
                        Convert.ToDecimal(objAUX.FormatDec(dtProduto.Rows(x)("QTA_DEMANDA_CALCULADA"), 4, True))
                        ' A null DTA_HRA_NOTA leaves DateTime.MinValue in the validity slot rather
                        ' than the previous row's value.
                        dtValidade = New DateTime
                        If dtProduto.Rows(x)("DTA_HRA_NOTA") IsNot DBNull.Value Then
                            dtValidade = dtProduto.Rows(x)("DTA_HRA_NOTA")
                        End If
                        sData = String.Empty
                        If dtProduto.Rows(x)("DTA_NOTA_COMPRA") IsNot DBNull.Value Then
                            sData = oData.DToST(dtProduto.Rows(x)("DTA_NOTA_COMPRA"), False)
                        End If

                        ' The technical description replaces the normal one only when _bTecnica is
                        ' set and the row actually has one. Otherwise DSC_PRODUTO is shown.
                        If _bTecnica AndAlso dtProduto.Rows(x)("DSC_TECNICO").ToString <> String.Empty Then
                            sDescProd = dtProduto.Rows(x)("DSC_TECNICO").ToString
                        Else
                            sDescProd = dtProduto.Rows(x)("DSC_PRODUTO").ToString
                        End If

                        ' Quantities are rounded to iCasasQtd decimals and money values to
                        ' iCasasVlr through FormatDec before conversion to Decimal. Demand columns
                        ' always use 4 and margin uses 2. nQta_Atendida fills two separate slots.
                        ' The NRO_LINDT value goes through Val.
                        .Add(dtProduto.Rows(x)("COD_PRODUTO").ToString,
                            sDescProd,
                            Convert.ToDecimal(objAUX.FormatDec(dtProduto.Rows(x)("QTA_PENDENTE"), iCasasQtd, True)),
                            Convert.ToDecimal(objAUX.FormatDec(dtProduto.Rows(x)("QTA_PEDIDA"), iCasasQtd, True)),
                            Convert.ToDecimal(objAUX.FormatDec(dtProduto.Rows(x)("QTA_ESTOQUE"), iCasasQtd, True)),
                            Convert.ToDecimal(objAUX.FormatDec(dtProduto.Rows(x)("QTA_ESTOQUE_MINIMO"), iCasasQtd, True)),
                            Convert.ToDecimal(objAUX.FormatDec(dtProduto.Rows(x)("QTA_DEMANDA_INFORMADA"), 4, True)),
                            Convert.ToDecimal(objAUX.FormatDec(dtProduto.Rows(x)("QTA_DEMANDA_CALCULADA"), 4, True)),
                            Convert.ToDecimal(objAUX.FormatDec(dtProduto.Rows(x)("QTA_ATENDIDA"), iCasasQtd, True)),
                            Convert.ToDecimal(objAUX.FormatDec(nQta_Atendida, iCasasQtd, True)),
                            Convert.ToDecimal(objAUX.FormatDec(nValor, iCasasVlr, True)),
                            Convert.ToDecimal(objAUX.FormatDec(nCx, iCasasVlr, True)),
                            Convert.ToDecimal(objAUX.FormatDec(dtProduto.Rows(x)("QTA_EMBALAGEM"), iCasasQtd, True)),
                            Convert.ToDecimal(objAUX.FormatDec(nQta_Atendida, iCasasQtd, True)),
                            dtProduto.Rows(x)("DSC_LINHA_PRODUTO").ToString,
                            dtProduto.Rows(x)("DSC_FANTASIA").ToString,
                            dtProduto.Rows(x)("TRIBUTACAO"),
                            Convert.ToDecimal(objAUX.FormatDec(dtProduto.Rows(x)("PER_MARGEM"), 2, True)),
                            dtProduto.Rows(x)("DSC_ATRIBUTO_1").ToString,
                            dtProduto.Rows(x)("DSC_ATRIBUTO_2").ToString,
                            dtProduto.Rows(x)("CURVA_ABCQ").ToString,
                            dtProduto.Rows(x)("CURVA_ABCV").ToString,
                            dtProduto.Rows(x)("CURVA_RANKQ").ToString,
                            dtProduto.Rows(x)("CURVA_RANKV").ToString,
                            dUltCompra, dUltVenda,
                            Convert.ToDecimal(objAUX.FormatDec(dtProduto.Rows(x)("VALOR_COMPRA"), iCasasVlr, True)),
                            Convert.ToDecimal(objAUX.FormatDec(dtProduto.Rows(x)("VALOR_VENDA"), iCasasVlr, True)),
                            dtProduto.Rows(x)("COD_TRIBUTACAO"),
                            Val(dtProduto.Rows(x)("NRO_LINDT")),
                            Convert.ToDecimal(objAUX.FormatDec(dtProduto.Rows(x)("QTA_PENDENTE"), iCasasQtd, True)),
                            Convert.ToDecimal(objAUX.FormatDec(dtProduto.Rows(x)("VLR_VENDA"), iCasasVlr, True)),
                            Convert.ToDecimal(objAUX.FormatDec(dtProduto.Rows(x)("VLR_DESC1"), iCasasVlr, True)), dtProduto.Rows(x)("COD_ALTERNATIVO"),
                                dtProduto.Rows(x)("NRO_CFOP"), dtProduto.Rows(x)("NRO_NOTA"),
                                dtProduto.Rows(x)("DSC_FORNECEDOR"),
                                dtProduto.Rows(x)("FANTASIA_EMPRESA"), dtProduto.Rows(x)("DSC_GRUPO_PRODUTO"), dtProduto.Rows(x)("DSC_TECNICO"),
                                dtValidade, Convert.ToDecimal(objAUX.FormatDec(dtProduto.Rows(x)("QTD_ESTOQUE_ANTERIOR"), iCasasQtd, True)),
                                True, dtProduto.Rows(x)("COD_LINHA_PRODUTO"), dtProduto.Rows(x)("DSC_OBSERVACAO").ToString,
                                dtProduto.Rows(x)("DSC_UNIDADE_MEDIDA").ToString, dtProduto.Rows(x)("QTA_INFO"),
                                dtProduto.Rows(x)("QTD_DURACAO"), dtProduto.Rows(x)("VLR_VENDA"),
                                dtProduto.Rows(x)("DSC_FANTASIA_COMPRA").ToString, dtProduto.Rows(x)("NRO_NOTA_COMPRA").ToString, sData,
                                dtProduto.Rows(x)("VLR_ITEM_COMPRA"), dtProduto.Rows(x)("VLR_SUBSTITUICAO_COMPRA"),
                                dtProduto.Rows(x)("VLR_OUTROS_COMPRA"), dtProduto.Rows(x)("VLR_IPI_COMPRA"), dtProduto.Rows(x)("VLR_FCP_COMPRA"),
                                 dtProduto.Rows(x)("VLR_DESC1_COMPRA"), dtProduto.Rows(x)("QTD_PEDIDO_COMPRA"),
                                 dtProduto.Rows(x)("VLR_SUBSTITUICAO"), dtProduto.Rows(x)("VLR_OUTROS"), dtProduto.Rows(x)("VLR_IPI"), dtProduto.Rows(x)("VLR_FCP"))
                    Next
                Else
                    ' The searched product is added only when VerificaProd returns True. Otherwise
                    ' the grid is left unchanged.
                    If VerificaProd() Then
                        nValor = drProduto("VALOR_COMPRA")
                        nCx = 0
                        nQta_Atendida = 0
                        ' A new line starts with zero quantity and zero total, or with quantity 1
                        ' when _bForca is set. The total stays 0 in both cases.
                        If _bForca Then
                            nQta_Atendida = 1
                        End If
                        dUltCompra = String.Empty
                        If drProduto("DTA_ULTIMA_COMPRA") IsNot DBNull.Value Then
                            dUltCompra = oData.DToCT(drProduto("DTA_ULTIMA_COMPRA"))
                        End If
                        dUltVenda = String.Empty
                        If drProduto("DTA_ULTIMA_VENDA") IsNot DBNull.Value Then
                            dUltVenda = oData.DToCT(drProduto("DTA_ULTIMA_VENDA"))
                        End If
                        ' The last-purchase lookup is optional. Any error here is swallowed and
                        ' the row is still added with empty note text and zero values.
                        Try
                            dtTemp = New DataTable
                            sFantasia = String.Empty
                            sPedido = String.Empty
                            sData = String.Empty
                            nUni = 0
                            nVlrSubst = 0
                            nVlrOutros = 0
                            nVlrIpi = 0
                            nFCP = 0
                            nDesc = 0
                            nQtdPed = 0
                            oComando.CommandText = CommandManutencao.UltimaCompra(sCodLoja, drProduto("COD_PRODUTO").ToString, "R")
                            If _adoSql.GenericReadSql(dtTemp, oComando, "NOTA", Nothing, True) Then
                                ' Only the first returned row is read. An empty result keeps the
                                ' defaults set just above.
                                If dtTemp.Rows.Count > 0 Then
                                    sFantasia = dtTemp.Rows(0)("DSC_FANTASIA")
                                    sPedido = dtTemp.Rows(0)("NRO_NOTA")
                                    sData = oData.DToST(dtTemp.Rows(0)("DTA_HRA_NOTA"), False)
                                    nUni = dtTemp.Rows(0)("VLR_ITEM")
                                    nVlrSubst = dtTemp.Rows(0)("VLR_SUBSTITUICAO")
                                    nVlrOutros = dtTemp.Rows(0)("VLR_OUTROS")
                                    nVlrIpi = dtTemp.Rows(0)("VLR_IPI")
                                    nFCP = dtTemp.Rows(0)("VLR_FCP")
                                    nDesc = dtTemp.Rows(0)("VLR_DESC_1")
                                    nQtdPed = dtTemp.Rows(0)("QTD_PEDIDO")
                                End If
                            End If
                        Catch ex As Exception
                        End Try

                        If _bTecnica AndAlso drProduto("DSC_TECNICO").ToString <> String.Empty Then
                            sDescProd = drProduto("DSC_TECNICO").ToString
                        Else
                            sDescProd = drProduto("DSC_PRODUTO").ToString
                        End If
                        ' A searched product has no order line yet, so several slots are filled
                        ' with fixed values. The line number is .Count + 1 (with 12 rows the new
                        ' one gets 13). The CFOP slot gets "1102", the validity slot gets DBNull,
                        ' and the four trailing tax values are 0. The requested and served
                        ' quantities come from the text "0,000", and the sale value uses
                        ' VALOR_VENDA.
                        .Add(drProduto("COD_PRODUTO").ToString,
                            sDescProd,
                            Convert.ToDecimal(objAUX.FormatDec(drProduto("QTA_PENDENTE"), iCasasQtd, True)),
                            Convert.ToDecimal(objAUX.FormatDec("0,000", iCasasQtd, True)),
                            Convert.ToDecimal(objAUX.FormatDec(drProduto("QTA_ESTOQUE"), iCasasQtd, True)),
                            Convert.ToDecimal(objAUX.FormatDec(drProduto("QTA_ESTOQUE_MINIMO"), iCasasQtd, True)),
                            Convert.ToDecimal(objAUX.FormatDec(drProduto("QTA_DEMANDA_INFORMADA"), 4, True)),
                            Convert.ToDecimal(objAUX.FormatDec(drProduto("QTA_DEMANDA_CALCULADA"), 4, True)),
                            Convert.ToDecimal(objAUX.FormatDec("0,000", iCasasQtd, True)),
                            Convert.ToDecimal(objAUX.FormatDec(nQta_Atendida, iCasasQtd, True)),
                            Convert.ToDecimal(objAUX.FormatDec(nValor, iCasasVlr, True)),
                            Convert.ToDecimal(objAUX.FormatDec(nCx, iCasasVlr, True)),
                            Convert.ToDecimal(objAUX.FormatDec(drProduto("QTA_EMBALAGEM"), iCasasQtd, True)),
                            Convert.ToDecimal(objAUX.FormatDec(nQta_Atendida, iCasasQtd, True)),
                            drProduto("DSC_LINHA_PRODUTO").ToString,
                            drProduto("DSC_FANTASIA").ToString, drProduto("TRIBUTACAO"), drProduto("PER_MARGEM"),
                            drProduto("DSC_ATRIBUTO_1").ToString, drProduto("DSC_ATRIBUTO_2").ToString,
                            drProduto("CURVA_ABCQ").ToString, drProduto("CURVA_ABCV").ToString,
                            drProduto("CURVA_RANKQ").ToString, drProduto("CURVA_RANKV").ToString,
                            dUltCompra, dUltVenda,
                            Convert.ToDecimal(objAUX.FormatDec(drProduto("VALOR_COMPRA"), iCasasVlr, True)),
                            Convert.ToDecimal(objAUX.FormatDec(drProduto("VALOR_VENDA"), iCasasVlr, True)),
                            drProduto("COD_TRIBUTACAO"),
                            .Count + 1, 0, 0, 0, String.Empty, "1102", "", "", "", "", drProduto("DSC_TECNICO").ToString, DBNull.Value, 0, True,
                            drProduto("COD_LINHA_PRODUTO"), String.Empty, String.Empty, String.Empty, String.Empty,
                            Convert.ToDecimal(objAUX.FormatDec(drProduto("VALOR_VENDA"), iCasasVlr, True)),
                            sFantasia, sPedido, sData, nUni, nVlrSubst, nVlrOutros, nVlrIpi, nFCP, nDesc, nQtdPed, 0, 0, 0, 0)

                        ' With history on ("S"), the product's history is loaded into
                        ' _purchaseHistoryData unless that cache already holds it for this store.
                        If _sHist = "S" Then
                            If _purchaseHistoryData.Tables.Count > 0 AndAlso _purchaseHistoryData.Tables(0).Rows.Count > 0 Then
                                ' Filtered by both product code and store code, so the same
                                ' product in another store counts as a miss. drProdPedido stays
                                ' Nothing while the cache has no table or no rows.
                                drProdPedido = _purchaseHistoryData.Tables(0).Select("COD_PRODUTO = '" & drProduto("COD_PRODUTO").ToString & "'" _
                                                                        & " AND COD_LOJA = '" & sCodLoja & "'")
                            End If

                            ' On a miss, the query's two result tables are merged into the cache
                            ' instead of replacing it, so histories of earlier products are kept.
                            If drProdPedido Is Nothing OrElse drProdPedido.Count = 0 Then
                                _oComando.CommandText = StringConexao.Historico(sCodLoja, drProduto("COD_PRODUTO").ToString, String.Empty)
                                If _historyAdo.GenericReadSql(dsHisCpa, _oComando, "Historico", Nothing, True) Then
                                    If dsHisCpa.Tables.Count > 0 AndAlso dsHisCpa.Tables(0).Rows.Count > 0 Then
                                        ' Two tables are created on first use: table 0 gets one
                                        ' summary row per product, table 1 the detail rows.
                                        If _purchaseHistoryData.Tables.Count = 0 Then
                                            _purchaseHistoryData.Tables.Add()
                                            _purchaseHistoryData.Tables.Add()
                                        End If
                                        ' Columns are copied from the first result only. Later
                                        ' results are imported into that same schema.
                                        If _purchaseHistoryData.Tables(0).Columns.Count = 0 Then
                                            For x As Integer = 0 To dsHisCpa.Tables(0).Columns.Count - 1
                                                _purchaseHistoryData.Tables(0).Columns.Add(dsHisCpa.Tables(0).Columns(x).ColumnName, dsHisCpa.Tables(0).Columns(x).DataType)
                                            Next
                                        End If
                                        ' Only the first row of the summary table is imported,
                                        ' matching the one-row-per-product use of table 0.
                                        _purchaseHistoryData.Tables(0).ImportRow(dsHisCpa.Tables(0).Rows(0))

                                        If _purchaseHistoryData.Tables(1).Columns.Count = 0 Then
                                            For x As Integer = 0 To dsHisCpa.Tables(1).Columns.Count - 1
                                                _purchaseHistoryData.Tables(1).Columns.Add(dsHisCpa.Tables(1).Columns(x).ColumnName, dsHisCpa.Tables(1).Columns(x).DataType)
                                            Next
                                        End If

                                        ' All detail rows are imported, not just the first.
                                        For x As Integer = 0 To dsHisCpa.Tables(1).Rows.Count - 1
                                            _purchaseHistoryData.Tables(1).ImportRow(dsHisCpa.Tables(1).Rows(x))
                                        Next
                                    End If
                                End If
                            End If
                        End If

                        ' After the add, the grid is sorted by description, so the new row's index
                        ' must be found again by its product code.
                        If ProdutosDataGridView.RowCount > 0 Then
                            ProdutosDataGridView.Sort(ProdutosDataGridView.Columns(Colunas.Descricao), ListSortDirection.Ascending)
                            ' Linear scan comparing the Codigo cell with the product code. The
                            ' first match wins.
                            For nLinhas As Integer = 0 To ProdutosDataGridView.RowCount - 1
                                With ProdutosDataGridView.Rows(nLinhas)
                                    If drProduto("COD_PRODUTO").ToString = .Cells(Colunas.Codigo).Value Then
                                        nLinha = nLinhas
                                        Exit For
                                    End If
                                End With
                            Next
                            Try
                                ' Selection happens when the grid has more than one row. A
                                ' product that is not found leaves nLinha at 0, so the first
                                ' row is selected.
                                If ProdutosDataGridView.RowCount > 1 Then
                                    ' Moves the current cell to the Compra column of the found
                                    ' row, selects it and scrolls it to the top of the visible
                                    ' area. Errors here are ignored, because the row is already
                                    ' added.
                                    ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(nLinha).Cells(Colunas.Compra)
                                    ProdutosDataGridView.Rows(nLinha).Cells(Colunas.Compra).Selected = True
                                    ProdutosDataGridView.FirstDisplayedScrollingRowIndex = nLinha
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
            ' Any failure while filling is shown to the user and the method returns. Rows added
            ' before the failure stay in the grid.
            MessageBox.Show(ex.Message, "Erro Preencher", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Searches for the product typed in ProdutoTextBox and, if one is found, adds it to the grid
    ''' and prepares the text box for the next entry.
    ''' </summary>
    Private Sub Produto()
        Dim sFabr As String = String.Empty
        Dim bProdFora As Boolean = False
        Try
            ' The wait alert is shown and repainted before the search so it is visible during the
            ' blocking lookup. It is closed on both the normal path and the error path.
            oMsg = New Auxiliares.FrmShowAlert
            oMsg.lblMSG.Text = "Aguarde..."
            oMsg.Show(Me)
            oMsg.lblMSG.Refresh()
            oMsg.Refresh()

            ' bProd marks that a product search is in progress. It is set back to False after the
            ' found and not-found branches.
            bProd = True
            ' Cleared so a row from an earlier search cannot pass the check below as a hit.
            drProduto = Nothing
            ' The search is narrowed to a manufacturer only when one is selected. Otherwise an
            ' empty code is passed.
            If drFabricante IsNot Nothing Then
                sFabr = drFabricante("COD_FABRICANTE").ToString
            End If
            ' Reads drPedido("cod_loja") without a null check, so an order row must be loaded
            ' before Produto runs.
            PsqProduto(ProdutoTextBox.Text, sFabr, "A", oComando, drProduto, drPedido("cod_loja"), 1, bProdFora, True, "P1", False, False)

            ' Closed before any message box so the alert does not stay over the dialog.
            Auxiliares.Auxiliar.FechaShow(oMsg)
            If drProduto IsNot Nothing Then
                ProdutoTextBox.Text = drProduto("DSC_PRODUTO")

                ' Adds the found product in search mode, which also handles the last purchase, the
                ' history cache and positioning.
                Preencher(True)

                AtualizaGrid(False, True)

                ' The grid is sorted by the Descricao column again after AtualizaGrid, which runs
                ' after Preencher's own sort.
                ProdutosDataGridView.Sort(ProdutosDataGridView.Columns("Descricao"), ListSortDirection.Ascending)

                ProdutosDataGridView.Refresh()
                ' The F8 handler is invoked directly with a new Object as sender and empty event
                ' args.
                F8Button_Click(New Object, New System.EventArgs)

                VerificaPosicao(drProduto("cod_produto"))
                ' An editable box is emptied and focused so the next code can be typed straight
                ' away. A read-only box keeps the product description.
                If Not ProdutoTextBox.ReadOnly Then
                    ProdutoTextBox.Text = String.Empty
                    ProdutoTextBox.SelectAll()
                    ProdutoTextBox.Select()
                End If

            Else
                ' When bProdFora is set, the not-found message is not shown.
                If Not bProdFora Then
                    MessageBox.Show(Me, "Produto Não Localizado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
            bProd = False


        Catch ex As Exception
            ' Closes the alert and rethrows with "Produto" and a line break before the original
            ' message, so the caller sees where the error came from.
            Auxiliares.Auxiliar.FechaShow(oMsg)
            Throw New Exception("Produto" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form. Any exception raised while closing is ignored.
    ''' </summary>
    Private Sub Sair()
        Try
            Close()
        Catch ex As Exception
        End Try
    End Sub
End Class
