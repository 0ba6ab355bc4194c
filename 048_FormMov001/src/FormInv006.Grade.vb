' Fills the product movement grid of an inventory movement form from one of three sources, chosen
' by cTipo: a stock-transfer query, the product held in _drProduto, or the lot tables in _dsLote.
' The rows it builds draw on form state set elsewhere: _drOcor for the occurrence type, _drTrans
' for a selected transfer, plus _drProduto, _drLoja, _drEmpresa and _sLoja. It also reads the
' price, expenses, quantity and lot text boxes. Every row is added by position, so each value list
' must follow the grid's column order. On every path, the action buttons are enabled only when the
' grid ends up empty.
Imports Conexao
Imports Almevik
Imports Auxiliares.Publicas

Partial Public Class FormInv006
    Inherits System.Windows.Forms.Form

#Region "Grid"

    ''' <summary>
    ''' cTipo "D" means direct, "T" means transfer, and any other value takes the default path. With
    ''' "T", sAux "S" plus a loaded _drTrans loads every item of that transfer at once; otherwise a
    ''' single product is added. Errors are shown in a message box instead of being raised, and rows
    ''' added before an error stay in the grid.
    ''' </summary>
    Private Function AdicGridView(ByVal cTipo As String, Optional ByVal sAux As String = "") As Boolean
        ' cFlag starts as "N" and is changed to "S" only by the destination-status check of an "S"
        ' occurrence. cFabricacao and cVencimento stay empty unless a lot lookup sets them.
        Dim cValidade As String = String.Empty,
            cFabricacao As String = String.Empty,
            cVencimento As String = String.Empty,
            sDescricao As String = String.Empty,
            cFlag As String = "N"
        ' nPVenda is assigned only in the default branch, so the transfer query path passes it
        ' while it still holds 0.
        Dim nPMU As Decimal, nPVenda As Decimal, nQtd As Decimal, nQtdDev As Decimal, nVlr As Decimal, nDespesas As Decimal
        ' lAltera records that this call enabled a grid that was disabled, so the grid can be
        ' disabled again afterwards. A grid that was already enabled is left alone. iIndex starts
        ' at -1, which the default branch reads as "no lot table found".
        Dim lAltera As Boolean = False, iIndex As Integer = -1
        Try
            Select Case cTipo
                Case "D" 'MOVIMENTO DIRETO
                    ' For "D", only the missing case does anything. When Existe() returns False,
                    ' the user is told the product is not on the note in CodigoTextBox and the
                    ' method leaves; when it returns True, no row is added here. Exit Function
                    ' still runs the Finally block, so the buttons are updated either way.
                    If Not Existe() Then 'SE NAO LOCALIZOU REPASSA MENSAGEM E ABANDONA
                        MessageBox.Show(Me, "Produto Não Localizado na Nota " & CodigoTextBox.Text & ".", "Atenção",
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Function

                    End If
                Case "T" 'MOVIMENTO TRANSFERENCIA
                    ' The bulk load needs both the "S" request and a transfer header row; without
                    ' them the Else branch adds the single product in _drProduto instead.
                    If sAux = "S" AndAlso _drTrans IsNot Nothing Then
                        ' The query text depends on the occurrence type and the company's state
                        ' (UF). _oComando is a shared command, so its parameter list is cleared
                        ' before this call's values are added.
                        _oComando.CommandText =
                            StringConexao.TransLojaProd(_drOcor("TIP_OCORRENCIA_ESTOQUE").ToString, "D", "S",
                                          Auxiliares.Publicas.drEmpresa("UF").ToString)
                        With _oComando.Parameters
                            .Clear()
                            .AddWithValue("@CODLOJA", _sLoja)

                            .AddWithValue("@NROTRANSLOJA", _drTrans("NRO_TRANSLOJA").ToString)
                            ' "T" is passed as the movement flag, which tags these items as a
                            ' transfer movement.
                            .AddWithValue("@FLGMOVIMENTACAO", "T")
                            .AddWithValue("@DTAPEDIDO", _drTrans("DTA_PEDIDO"))
                            .AddWithValue("@DTAATENDIDO", _drTrans("DTA_ATENDIDO"))
                            .AddWithValue("@DTARECEBIDO", _drTrans("DTA_RECEBIDO"))
                            ' The movement date depends on the occurrence type. For "E" it is the
                            ' served date, or the received date when that is null; if both are
                            ' null the parameter is not added at all. For "P" it is always the
                            ' order date, even when null. For any other type it is the first
                            ' non-null of the order, served and received dates; for example, a
                            ' null order date with a served date set gives the served date.
                            If _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString.ToUpper = "E" Then
                                If _drTrans("DTA_ATENDIDO") IsNot DBNull.Value Then
                                    .AddWithValue("@DTAMOVIMENTACAO", _drTrans("DTA_ATENDIDO"))
                                Else
                                    If _drTrans("DTA_RECEBIDO") IsNot DBNull.Value Then
                                        .AddWithValue("@DTAMOVIMENTACAO", _drTrans("DTA_RECEBIDO"))
                                    End If
                                End If
                            Else
                                If _drOcor("TIP_OCORRENCIA_ESTOQUE").ToString.ToUpper = "P" Then
                                    .AddWithValue("@DTAMOVIMENTACAO", _drTrans("DTA_PEDIDO"))
                                Else
                                    If _drTrans("DTA_PEDIDO") IsNot DBNull.Value Then
                                        .AddWithValue("@DTAMOVIMENTACAO", _drTrans("DTA_PEDIDO"))
                                    Else
                                        If _drTrans("DTA_ATENDIDO") IsNot DBNull.Value Then
                                            .AddWithValue("@DTAMOVIMENTACAO", _drTrans("DTA_ATENDIDO"))
                                        Else
                                            .AddWithValue("@DTAMOVIMENTACAO", _drTrans("DTA_RECEBIDO"))
                                        End If
                                    End If
                                End If
                            End If
                        End With


                        ' A new table is created on each call so that rows from an earlier query
                        ' do not mix with this transfer's items.
                        _dtAux = New DataTable
                        Dim oErro As Exception = Nothing
                        ' When the read returns False, nothing is added and oErro is not shown
                        ' here; an empty result also adds nothing.
                        If _oAdo.GenericReadSql(_dtAux, _oComando, "Transferencia", oErro, True) Then
                            If _dtAux.Rows.Count > 0 Then
                                ' The grid is briefly enabled while rows go in, and disabled again
                                ' at the end only if it started that way.
                                If ProdMovDataGridView.Enabled = False Then
                                    lAltera = True
                                    ProdMovDataGridView.Enabled = True
                                End If
                                For iIndex = 0 To _dtAux.Rows.Count - 1
                                    ' The validity column shows a blank date mask unless the
                                    ' transfer has an order date, which then replaces the mask
                                    ' after formatting with DToC.
                                    cValidade = "__/__/____"
                                    If _drTrans("DTA_PEDIDO") IsNot DBNull.Value Then
                                        cValidade = _oData.DToC(_drTrans("DTA_PEDIDO"))
                                    End If
                                    nQtdDev = 0
                                    nQtd = 0
                                    ' For an "E" occurrence, nQtdDev and nQtd both take the served
                                    ' quantity. For any other type, nQtdDev takes the served
                                    ' quantity and nQtd the received one. Example: served 10 and
                                    ' received 8 on an "S" transfer gives 10 and 8.
                                    If _drOcor("TIP_OCORRENCIA_ESTOQUE").ToUpper = "E" Then
                                        nQtd =
                                            Convert.ToDecimal(objAUX.FormatDec(_dtAux.Rows(iIndex)("QTE_ATENDIDO"),
                                                                               ProPublicas.iCasasQtd, True))
                                        nQtdDev = Convert.ToDecimal(objAUX.FormatDec(_dtAux.Rows(iIndex)("QTE_ATENDIDO"),
                                                                               ProPublicas.iCasasQtd, True))
                                    Else
                                        nQtd =
                                           Convert.ToDecimal(objAUX.FormatDec(_dtAux.Rows(iIndex)("QTE_RECEBIDO"),
                                                                                  ProPublicas.iCasasQtd, True))
                                        nQtdDev = Convert.ToDecimal(objAUX.FormatDec(_dtAux.Rows(iIndex)("QTE_ATENDIDO"),
                                                                              ProPublicas.iCasasQtd, True))
                                    End If

                                    'PRECO PREENCHIDO NA ALTERA
                                    If PrecoTextBox.Enabled Then
                                        ' An editable price box overrides stored prices. A blank
                                        ' or non-numeric entry makes Convert.ToDecimal throw,
                                        ' which ends the loop in the Catch block while keeping the
                                        ' rows added so far. With the box disabled, the loaded
                                        ' product's purchase price is used, and the item's own
                                        ' purchase value only when no product is loaded.
                                        nVlr = Convert.ToDecimal(PrecoTextBox.Text)
                                    Else
                                        If _drProduto IsNot Nothing Then
                                            nVlr = _drProduto("VALOR_COMPRA")
                                        Else
                                            nVlr = _dtAux.Rows(iIndex)("VLR_COMPRA")
                                        End If
                                    End If
                                    'Despesas
                                    nDespesas = 0
                                    ' Expenses are read again for each item, so every row of the
                                    ' transfer gets the same value; a disabled or blank box gives
                                    ' 0.
                                    If DespesasTextBox.Enabled Then
                                        If DespesasTextBox.Text.Trim <> String.Empty Then
                                            nDespesas = Convert.ToDecimal(DespesasTextBox.Text)
                                        End If
                                    End If

                                    With ProdMovDataGridView.Rows
                                        ' _bTecnica switches the description between technical and
                                        ' commercial text; every branch repeats the same choice.
                                        If _bTecnica Then
                                            sDescricao = _dtAux.Rows(iIndex)("DSC_TECNICO")
                                        Else
                                            sDescricao = _dtAux.Rows(iIndex)("DSC_PRODUTO")
                                        End If
                                        ' Values are placed by position, with the order, served
                                        ' and received quantities in the third to fifth places.
                                        ' The sequence value is Rows.Count + 1, read before the
                                        ' row is added, so the first row gets 1 and each later row
                                        ' the next number.
                                        .Add(_dtAux.Rows(iIndex)("COD_PRODUTO"),
                                             sDescricao,
                                             Convert.ToDecimal(objAUX.FormatDec(_dtAux.Rows(iIndex)("QTE_PEDIDO"),
                                                                               ProPublicas.iCasasQtd, True)),
                                             nQtdDev, nQtd,
                                             _drTrans("COD_LOJA_ORIGEM"),
                                             _drTrans("COD_LOJA_DESTINO"),
                                             cValidade, _drTrans("NRO_TRANSLOJA").ToString, ProdMovDataGridView.Rows.Count + 1,
                                             _dtAux.Rows(iIndex)("QTA_ESTOQUE"), nVlr, _dtAux.Rows(iIndex)("VALOR_PMU"), nPVenda,
                                             _dtAux.Rows(iIndex)("COD_FABRICANTE"),
                                             _dtAux.Rows(iIndex)("FLAG_CONTROLE"),
                                             cFlag, _dtAux.Rows(iIndex)("NRO_LOTE"),
                                             Convert.ToDecimal(objAUX.FormatDec(_dtAux.Rows(iIndex)("QTA_EMBALAGEM"),
                                                                               ProPublicas.iCasasQtd, True)),
                                             Convert.ToDecimal(objAUX.FormatDec(nDespesas, ProPublicas.iCasasVlr, True)),
                                             _dtAux.Rows(iIndex)("FLAG_KIT").ToString,
                                             _oData.DToS(_dtAux.Rows(iIndex)("DTA_FABRICACAO")),
                                             _oData.DToS(_dtAux.Rows(iIndex)("DTA_VENCIMENTO")),
                                             cFlag)
                                    End With


                                Next
                                ' The disabled state is restored only when this call was the one
                                ' that enabled the grid.
                                If lAltera Then
                                    ProdMovDataGridView.Enabled = False
                                End If
                            End If
                        End If
                    Else
                        ' Single-product path: when no product is loaded, nothing is added.
                        If _drProduto IsNot Nothing Then
                            If Not Existe() Then
                                ' If a transfer is selected and the grid already has rows, a
                                ' product for which Existe() returns False is refused with a
                                ' warning and the method leaves. With an empty grid, the product
                                ' is added normally.
                                If _drTrans IsNot Nothing Then
                                    If ProdMovDataGridView.RowCount > 0 Then
                                        MessageBox.Show(Me, "Produto Não Localizado Na Movimentação Selecionada!",
                                                        "Atenção",
                                                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                        Exit Function
                                    End If
                                End If
                                ' The same temporary enabling applies as on the transfer path,
                                ' undone after the row is added.
                                If ProdMovDataGridView.Enabled = False Then
                                    lAltera = True
                                    ProdMovDataGridView.Enabled = True
                                End If
                                'PRECO PREENCHIDO NA ALTERA
                                If PrecoTextBox.Enabled Then
                                    ' The price comes from the box when it is editable, otherwise
                                    ' from the product's purchase price; a blank box throws and is
                                    ' reported by the Catch block.
                                    nVlr = Convert.ToDecimal(PrecoTextBox.Text)
                                Else
                                    nVlr = _drProduto("VALOR_COMPRA")
                                End If
                                'Despesas
                                nDespesas = 0
                                If DespesasTextBox.Enabled Then
                                    If DespesasTextBox.Text.Trim <> String.Empty Then
                                        nDespesas = Convert.ToDecimal(DespesasTextBox.Text)
                                    End If
                                End If
                                ' Lot dates are looked up only when a lot is typed and lot tables
                                ' exist; they start at the "19000101" placeholder. The table must
                                ' be named exactly after the product code. With no lot typed, both
                                ' dates stay empty strings.
                                If LoteTextBox.Text.Trim <> String.Empty AndAlso _dsLote.Tables.Count > 0 Then
                                    cFabricacao = "19000101"
                                    cVencimento = "19000101"
                                    For iIndex = 0 To _dsLote.Tables.Count - 1
                                        If _drProduto("COD_PRODUTO") = _dsLote.Tables(iIndex).TableName Then
                                            For I = 0 To _dsLote.Tables(iIndex).Rows.Count - 1
                                                If _dsLote.Tables(iIndex).Rows(I)("LOTE") = LoteTextBox.Text.Trim Then
                                                    cFabricacao = _dsLote.Tables(iIndex).Rows(I)("FABRICACAO")
                                                    ' The scan does not stop at a match, so when several
                                                    ' rows share the lot number, the dates of the last
                                                    ' one are kept.
                                                    cVencimento = _dsLote.Tables(iIndex).Rows(I)("VENCIMENTO")
                                                End If
                                            Next
                                        End If
                                    Next
                                End If

                                With ProdMovDataGridView.Rows
                                    ' The typed quantity goes into the column matching the
                                    ' occurrence type, using the same positions as the transfer
                                    ' load. "P" fills the order column, "S" the served column and
                                    ' "E" the received column; the other two get 0. Any other type
                                    ' adds no row.
                                    Select Case _drOcor("TIP_OCORRENCIA_ESTOQUE")
                                        Case "E" 'ENTRADA
                                            If _bTecnica Then
                                                sDescricao = _drProduto("DSC_TECNICO")
                                            Else
                                                sDescricao = _drProduto("DSC_PRODUTO")
                                            End If
                                            ' Origin is the current store _sLoja and destination
                                            ' is the store in _drLoja. The date is the company's
                                            ' billing date and the transfer number is 0, since no
                                            ' transfer record exists yet.
                                            .Add(_drProduto("COD_PRODUTO"),
                                                 sDescricao,
                                                 Convert.ToDecimal(objAUX.FormatDec("0,00",
                                                                                   ProPublicas.iCasasQtd, True)),
                                                 Convert.ToDecimal(objAUX.FormatDec("0,00",
                                                                                   ProPublicas.iCasasQtd, True)),
                                                 Convert.ToDecimal(objAUX.FormatDec(QtdeTextBox.Text,
                                                                                   ProPublicas.iCasasQtd, True)),
                                                 _sLoja,
                                                 _drLoja("COD_LOJA").ToString,
                                                 _oData.DToC(_drEmpresa("DTA_FATURAMENTO")),
                                                 0, ProdMovDataGridView.Rows.Count + 1,
                                                 _drProduto("QTA_ESTOQUE"), nVlr, _drProduto("VALOR_PMU"),
                                                 _drProduto("VALOR_VENDA"),
                                                 _drProduto("COD_FABRICANTE"),
                                                 _drProduto("FLAG_CONTROLE"),
                                                 "S", LoteTextBox.Text.Trim,
                                                 Convert.ToDecimal(objAUX.FormatDec(_drProduto("QTA_EMBALAGEM"),
                                                                                   ProPublicas.iCasasQtd, True)),
                                                 nDespesas, _drProduto("FLG_KIT").ToString,
                                                 cFabricacao, cVencimento, cFlag)
                                        Case "P"
                                            If _bTecnica Then
                                                sDescricao = _drProduto("DSC_TECNICO")
                                            Else
                                                sDescricao = _drProduto("DSC_PRODUTO")
                                            End If
                                            .Add(_drProduto("COD_PRODUTO"),
                                                 sDescricao,
                                                 Convert.ToDecimal(objAUX.FormatDec(QtdeTextBox.Text,
                                                                                   ProPublicas.iCasasQtd, True)),
                                                 Convert.ToDecimal(objAUX.FormatDec("0,00",
                                                                                   ProPublicas.iCasasQtd, True)),
                                                 Convert.ToDecimal(objAUX.FormatDec("0,00",
                                                                                   ProPublicas.iCasasQtd, True)),
                                                 _sLoja,
                                                 _drLoja("COD_LOJA").ToString,
                                                 _oData.DToC(_drEmpresa("DTA_FATURAMENTO")),
                                                 0, ProdMovDataGridView.Rows.Count + 1,
                                                 _drProduto("QTA_ESTOQUE"), nVlr, _drProduto("VALOR_PMU"),
                                                 _drProduto("VALOR_VENDA"),
                                                 _drProduto("COD_FABRICANTE"),
                                                 _drProduto("FLAG_CONTROLE"),
                                                 "S", LoteTextBox.Text.Trim,
                                                 Convert.ToDecimal(objAUX.FormatDec(_drProduto("QTA_EMBALAGEM"),
                                                                                   ProPublicas.iCasasQtd, True)),
                                                 nDespesas, _drProduto("FLG_KIT").ToString,
                                                 cFabricacao, cVencimento, cFlag)
                                        Case "S"
                                            If _bTecnica Then
                                                sDescricao = _drProduto("DSC_TECNICO")
                                            Else
                                                sDescricao = _drProduto("DSC_PRODUTO")
                                            End If
                                            If _drProduto IsNot Nothing Then
                                                ' IndexOf returns -1 when the product row has no
                                                ' STATUS_DESTINO column, so the activation check is
                                                ' skipped for such rows, as it is for a product the
                                                ' destination store has no stock row of (NULL).
                                                If _drProduto.Table.Columns.IndexOf("STATUS_DESTINO") >= 0 Then
                                                    ' AndAlso keeps the comparison with "A" from running
                                                    ' on a null status. Any other status is announced to
                                                    ' the user and cFlag becomes "S", which travels in
                                                    ' the row's last position. The earlier flag position
                                                    ' is always "S" on this path.
                                                    If _drProduto("STATUS_DESTINO") IsNot DBNull.Value AndAlso _drProduto("STATUS_DESTINO") <> "A" Then
                                                        MessageBox.Show(Me,
                                                                        "Produto " & _drProduto("COD_PRODUTO") & " " & sDescricao & "." & vbNewLine & "Será ATIVADO Para Receber a Transferência de Estoque !",
                                                                        "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                        cFlag = "S"
                                                    End If
                                                End If
                                            End If

                                            .Add(_drProduto("COD_PRODUTO"),
                                                 sDescricao,
                                                 Convert.ToDecimal(objAUX.FormatDec("0,00",
                                                                                   ProPublicas.iCasasQtd, True)),
                                                 Convert.ToDecimal(objAUX.FormatDec(QtdeTextBox.Text,
                                                                                   ProPublicas.iCasasQtd, True)),
                                                 Convert.ToDecimal(objAUX.FormatDec("0,00",
                                                                                   ProPublicas.iCasasQtd, True)),
                                                 _sLoja,
                                                 _drLoja("COD_LOJA").ToString,
                                                 _oData.DToC(_drEmpresa("DTA_FATURAMENTO")),
                                                 0, ProdMovDataGridView.Rows.Count + 1,
                                                 _drProduto("QTA_ESTOQUE"), nVlr, _drProduto("VALOR_PMU"),
                                                 _drProduto("VALOR_VENDA"),
                                                 _drProduto("COD_FABRICANTE"),
                                                 _drProduto("FLAG_CONTROLE"),
                                                 "S", LoteTextBox.Text.Trim,
                                                 Convert.ToDecimal(objAUX.FormatDec(_drProduto("QTA_EMBALAGEM"),
                                                                                   ProPublicas.iCasasQtd, True)),
                                                 nDespesas, _drProduto("FLG_KIT").ToString,
                                                 cFabricacao, cVencimento, cFlag)
                                    End Select
                                End With
                                If lAltera Then
                                    ProdMovDataGridView.Enabled = False
                                End If
                            End If
                        End If

                    End If
                ' Default path: when Existe() returns False, a single product becomes one or more
                ' rows in the wide layout, which carries prices, margins, discounts, tax fields
                ' and stock value.
                Case Else
                    If Not Existe() Then
                        ' A null validity date leaves cValidade as an empty string.
                        If _drProduto("DTA_VALIDADE") IsNot DBNull.Value Then
                            cValidade = _oData.DToC(_drProduto("DTA_VALIDADE"))
                        End If
                        ' The same temporary enabling is used here and undone after the rows are
                        ' added.
                        If ProdMovDataGridView.Enabled = False Then
                            lAltera = True
                            ProdMovDataGridView.Enabled = True
                        End If
                        ' nPMU comes from the purchase price and nPVenda from the sale price, both
                        ' rounded to ProPublicas.iCasasVlr decimals. The sale price also becomes
                        ' the row price unless the price box is editable.
                        nPMU = Convert.ToDecimal(objAUX.FormatDec(_drProduto("VALOR_COMPRA"),
                                                                   ProPublicas.iCasasVlr, True))
                        nPVenda = Convert.ToDecimal(objAUX.FormatDec(_drProduto("VALOR_VENDA"),
                                                                                    ProPublicas.iCasasVlr, True))
                        'PRECO PREENCHIDO NA ALTERA
                        If PrecoTextBox.Enabled Then
                            nVlr = Convert.ToDecimal(PrecoTextBox.Text)
                        Else
                            nVlr = nPVenda
                        End If
                        'Despesas
                        nDespesas = 0
                        If DespesasTextBox.Enabled Then
                            If DespesasTextBox.Text.Trim <> String.Empty Then
                                nDespesas = Convert.ToDecimal(DespesasTextBox.Text)
                            End If
                        End If
                        ' This finds a lot table whose name contains the product code as a
                        ' substring. The loop does not stop early, so the last matching index is
                        ' kept; for example, tables "123" and "12" with code "12" both match, and
                        ' iIndex ends at "12".
                        If _dsLote.Tables.Count > 0 Then
                            For I = 0 To _dsLote.Tables.Count - 1
                                If _dsLote.Tables(I).TableName.IndexOf(_drProduto("COD_PRODUTO")) >= 0 Then
                                    iIndex = I
                                End If
                            Next
                        End If
                        With ProdMovDataGridView.Rows
                            ' When a lot table is found, one row is added per lot row, each with
                            ' that lot's number, quantity (QTD) and dates; the quantity box is
                            ' ignored on this path.
                            If iIndex >= 0 Then
                                For I = 0 To _dsLote.Tables(iIndex).Rows.Count - 1
                                    cFabricacao = "19000101"
                                    cVencimento = "19000101"
                                    cFabricacao = _dsLote.Tables(iIndex).Rows(I)("FABRICACAO").ToString
                                    cVencimento = _dsLote.Tables(iIndex).Rows(I)("VENCIMENTO").ToString
                                    If _bTecnica Then
                                        sDescricao = _drProduto("DSC_TECNICO")
                                    Else
                                        sDescricao = _drProduto("DSC_PRODUTO")
                                    End If
                                    ' The stock value position holds the sale price times the
                                    ' stock, rounded to iCasasVlr; for example, 2.50 with 4 in
                                    ' stock gives 10.00. VALOR_PMU keeps 8 decimals, PER_CONVERSOR
                                    ' keeps 1, and margin and discount percentages keep 2.
                                    .Add(_drProduto("COD_PRODUTO"),
                                         sDescricao,
                                         _drProduto("DSC_ATRIBUTO_1"),
                                         _drProduto("DSC_ATRIBUTO_2"),
                                         _drProduto("DSC_FANTASIA"),
                                         _drProduto("DSC_TIPO_PRODUTO"),
                                         _drProduto("DSC_ENDERECO_PRODUTO"),
                                         nPMU,
                                         Convert.ToDecimal(objAUX.FormatDec(_drProduto("QTA_EMBALAGEM"),
                                                                                   ProPublicas.iCasasQtd, True)),
                                         Convert.ToDecimal(objAUX.FormatDec(_drProduto("PER_CONVERSOR"),
                                                                                   1, True)),
                                         Convert.ToDecimal(objAUX.FormatDec(_drProduto("PER_MARGEM"), 2, True)),
                                         nVlr, nPVenda,
                                         Convert.ToDecimal(objAUX.FormatDec(_drProduto("PORCENTO_DESCONTO"), 2, True)),
                                         Convert.ToDecimal(objAUX.FormatDec(_drProduto("VALOR_DESCONTO_1"),
                                                                           ProPublicas.iCasasVlr, True)),
                                         cValidade,
                                         Convert.ToDecimal(objAUX.FormatDec(_drProduto("DESCONTO_MAXIMO"), 2, True)),
                                         Convert.ToDecimal(objAUX.FormatDec(_drProduto("QTA_ESTOQUE"),
                                                                                   ProPublicas.iCasasQtd, True)),
                                         Convert.ToDecimal(objAUX.FormatDec(nPVenda * _drProduto("QTA_ESTOQUE"),
                                                                           ProPublicas.iCasasVlr, True)),
                                         _drOcor("FLAG_OPERACAO"),
                                         _drOcor("TIP_OCORRENCIA_ESTOQUE"),
                                         Convert.ToDecimal(objAUX.FormatDec(Convert.ToDecimal(_dsLote.Tables(iIndex).Rows(I)("QTD")).ToString,
                                                                           ProPublicas.iCasasQtd, True)),
                                         Convert.ToDecimal(objAUX.FormatDec(_drProduto("VALOR_PMU"), 8, True)),
                                         _drProduto("COD_FABRICANTE"),
                                         _drProduto("FLAG_CONTROLE"), _drProduto("TRIBUTACAO"),
                                         _drProduto("COD_TRIBUTACAO"), _drProduto("VALOR_IPI"),
                                         _drProduto("COD_SITUACAO"), _drProduto("COD_UNIDADE"),
                                         _dsLote.Tables(iIndex).Rows(I)("LOTE").ToString,
                                         nDespesas, _drProduto("FLG_KIT").ToString,
                                         cFabricacao, cVencimento)
                                Next
                            Else
                                'Verifica lote
                                If LoteTextBox.Text.Trim <> String.Empty AndAlso _dsLote.Tables.Count > 0 Then
                                    ' Without a lot table, a single row uses the typed lot and
                                    ' quantity. Its dates are "19000101" when a lot is typed and
                                    ' lot tables exist, and stay empty otherwise.
                                    cFabricacao = "19000101"
                                    cVencimento = "19000101"
                                    For iIndex = 0 To _dsLote.Tables.Count - 1
                                        If _drProduto("COD_PRODUTO") = _dsLote.Tables(iIndex).TableName Then
                                            For x = 0 To _dsLote.Tables(iIndex).Rows.Count - 1
                                                If _dsLote.Tables(iIndex).Rows(x)("LOTE") = LoteTextBox.Text.Trim Then
                                                    cFabricacao = _dsLote.Tables(iIndex).Rows(x)("FABRICACAO")
                                                    cVencimento = _dsLote.Tables(iIndex).Rows(x)("VENCIMENTO")
                                                End If
                                            Next
                                        End If
                                    Next
                                End If
                                If _bTecnica Then
                                    sDescricao = _drProduto("DSC_TECNICO")
                                Else
                                    sDescricao = _drProduto("DSC_PRODUTO")
                                End If
                                ' The column order is the same as for the per-lot rows. The
                                ' quantity comes from QtdeTextBox, so blank text throws and is
                                ' reported by the Catch block.
                                .Add(_drProduto("COD_PRODUTO"),
                                     sDescricao,
                                     _drProduto("DSC_ATRIBUTO_1"),
                                     _drProduto("DSC_ATRIBUTO_2"),
                                     _drProduto("DSC_FANTASIA"),
                                     _drProduto("DSC_TIPO_PRODUTO"),
                                     _drProduto("DSC_ENDERECO_PRODUTO"),
                                     nPMU,
                                     Convert.ToDecimal(objAUX.FormatDec(_drProduto("QTA_EMBALAGEM"),
                                                                               ProPublicas.iCasasQtd, True)),
                                     Convert.ToDecimal(objAUX.FormatDec(_drProduto("PER_CONVERSOR"),
                                                                               1, True)),
                                     Convert.ToDecimal(objAUX.FormatDec(_drProduto("PER_MARGEM"), 2, True)),
                                     nVlr, nPVenda,
                                     Convert.ToDecimal(objAUX.FormatDec(_drProduto("PORCENTO_DESCONTO"), 2, True)),
                                     Convert.ToDecimal(objAUX.FormatDec(_drProduto("VALOR_DESCONTO_1"),
                                                                           ProPublicas.iCasasVlr, True)),
                                     cValidade,
                                     Convert.ToDecimal(objAUX.FormatDec(_drProduto("DESCONTO_MAXIMO"), 2, True)),
                                     Convert.ToDecimal(objAUX.FormatDec(_drProduto("QTA_ESTOQUE"),
                                                                               ProPublicas.iCasasQtd, True)),
                                     Convert.ToDecimal(objAUX.FormatDec(nPVenda * _drProduto("QTA_ESTOQUE"),
                                                                           ProPublicas.iCasasVlr, True)),
                                     _drOcor("FLAG_OPERACAO"),
                                     _drOcor("TIP_OCORRENCIA_ESTOQUE"), Convert.ToDecimal(objAUX.FormatDec(Convert.ToDecimal(QtdeTextBox.Text).ToString,
                                                                           ProPublicas.iCasasQtd, True)),
                                     Convert.ToDecimal(objAUX.FormatDec(_drProduto("VALOR_PMU"), 8, True)),
                                     _drProduto("COD_FABRICANTE"), _drProduto("FLAG_CONTROLE"),
                                     _drProduto("TRIBUTACAO"), _drProduto("COD_TRIBUTACAO"),
                                     _drProduto("VALOR_IPI"),
                                     _drProduto("COD_SITUACAO"), _drProduto("COD_UNIDADE"),
                                     LoteTextBox.Text.Trim,
                                     nDespesas, _drProduto("FLG_KIT").ToString,
                                     cFabricacao, cVencimento
                                     )
                            End If
                        End With
                        ' The grid is disabled again only if this call enabled it.
                        If lAltera Then
                            ProdMovDataGridView.Enabled = False
                        End If
                    End If
            End Select
        Catch ex As Exception
            ' Any exception ends up here as a message box and is not rethrown, so callers see no
            ' failure.
            MessageBox.Show(Me, ex.Message, "Erro AdicionaGrid", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        Finally
            ' This runs after every path, including Exit Function and caught exceptions.
            ' HabilitaBotoes receives False while the grid has rows and True when it is empty.
            If ProdMovDataGridView.Rows.Count > 0 Then
                HabilitaBotoes(False)
            Else
                HabilitaBotoes(True)
            End If

        End Try

    End Function

#End Region
End Class
