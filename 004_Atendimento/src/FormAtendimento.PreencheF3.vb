' Loads a saved quote row into the attendance form so that it can be reopened as the current sale.
' The quote's header goes into _strOrcamento, and into _strOrcPbm when the PBM columns exist. The
' quote's status is then changed through AlteraStsOrcamento, and the PBM, delivery, seller,
' client, dependent and item rows are read from their tables. Client and dependent rows come
' through a remote command; every other query goes through _oComandoLocal. Items are rebuilt in
' ProdutoDataGridView and copied into _dtF3, and the grid is then recalculated. The fields filled
' here are the ones LimpaTela resets, and _sVenda and the quote number and date set here are what
' LimpaTela later passes to FuncoesClass.AlteraStsOrcamento.
Imports System.Data.SqlClient
Imports System.IO.Ports
Imports System.Drawing.Printing
Imports Cliente = TorneRia.publica

Imports Conexao.ADOSeven.ADOSeven
Imports Conexao.MSG
Imports Conexao
Imports Atendimento.Auxiliares
Imports Auxiliares.Publicas
Imports Auxiliares.Funcoes
Imports Auxiliares.MsgBoxEstilo

Imports PBM.ClassPBM

Imports Atendimento.ClassNFyCupom
Imports Atendimento.ClassImprimir
Imports Almevik.ClassFrmAuxCampos
Imports ClassPrint
Imports Conexao.ADOSeven
Imports Almevik.ClassEstrutura
Imports Administracao
Imports Almevik

Partial Public Class FormAtendimento
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True only when every step completes. An early Exit Function or an exception returns
    ''' False, and any fields and grid rows filled up to that point stay as they are.
    ''' </summary>
    Private Function PreencheF3(ByVal drOrc As DataRow) As Boolean

        ' Each table receives one query's rows: dtOrcament holds the client row, dtPrincipal the
        ' dependent row, dtParcela the delivery row and dtPbm the PBM row.
        Dim dtParcela As DataTable = New DataTable
        Dim dtPrincipal As DataTable = New DataTable
        Dim dtOrcament As DataTable = New DataTable
        Dim dtItensOrc As DataTable = New DataTable
        Dim dtPbm As DataTable = New DataTable
        ' Holds the result for the current item only: trade rows set it to True, other rows take
        ' PreencheProdutoGridF3's result, and it goes back to False after each cloned row.
        Dim blnInclui As Boolean = True
        ' Turns True once any item has status "T", and is then passed to VerificaGrid.
        Dim blnTroca As Boolean = False
        ' Sums each item's QTD_PEDIDO after Convert.ToInt32, which rounds halves to even;
        ' quantities 1, 2.5 and 3 give 1 + 2 + 3 = 6.
        Dim iItens As Integer = 0

        ' Connected by ConectarRemoto before the client and dependent queries, which are the only
        ' queries run through it.
        Dim oCmd2seven As New GenericCommand


        Try

            ' Set first so that every Exit Function below returns False.
            PreencheF3 = False

            ' Set at the start and not put back on any failure path in this function.
            _bCarregado = True

            With drOrc

                ' Replaces the billing date and time that LimpaTela writes with the quote's own
                ' date.
                DataLabel.Text = _oData.DToCT(CType(.Item("DTA_ORCAMENTO"), Date))
                ' The quote status is kept in _sVenda, which LimpaTela later sends back when it
                ' releases the quote.
                _sVenda = Trim(.Item("STS_ORCAMENTO").ToString)

                NroVendaTextBox.Text = .Item("NRO_ORCAMENTO")

                _strOrcamento.sSTS_ORCAMENTO = Trim(.Item("STS_ORCAMENTO").ToString)

                _strOrcamento.sNRO_ORCAMENTO = .Item("NRO_ORCAMENTO")
                ' The date is kept as a string from DToST(..., False); the delivery keys below use
                ' the same form.
                _strOrcamento.sDTA_ORCAMENTO = _oData.DToST(CType(.Item("DTA_ORCAMENTO"), Date), False)
                ' The store comes from the current store sCodLoja, not from the quote row.
                _strOrcamento.sCOD_LOJA = sCodLoja
                _strOrcamento.sDSC_OBSERVACAO = Trim(.Item("DSC_OBSERVACAO").ToString)
                _strOrcamento.sCOD_ENTREGADOR = Trim(.Item("COD_ENTREGADOR").ToString)
                _strOrcamento.sCOD_ATENDENTE = Trim(.Item("COD_VENDEDOR").ToString)
                ' These CType conversions throw when the column holds DBNull, which ends in the
                ' Catch block and returns False.
                _strOrcamento.dPER_DESCONTO = CType(.Item("PER_DESCONTO"), Decimal)
                _strOrcamento.sCOD_PBM = Trim(.Item("COD_PBM").ToString)
                _strOrcamento.sNRO_AUTORIZACAO = Trim(.Item("NRO_AUTORIZACAO").ToString)
                _strOrcamento.sNRO_CARTAO = Trim(.Item("NRO_CARTAO_PBM").ToString)
                _strOrcamento.sFLG_EXPEDICAO = Trim(.Item("FLG_EXPEDICAO").ToString)
                _strOrcamento.sDSC_OBSERVACAO = Trim(.Item("DSC_OBSERVACAO").ToString)

                _strOrcamento.dPER_SERVICO = CType(.Item("PER_SERVICO"), Decimal)
                _strOrcamento.dVLR_SERVICO = CType(.Item("VLR_SERVICO"), Decimal)
                _strOrcamento.dVLR_FRETE = CType(.Item("VLR_FRETE"), Decimal)
                ' The FLG_TIPO_SERVICO column is stored in sFLG_TIPO_ACRESCIMO.
                _strOrcamento.sFLG_TIPO_ACRESCIMO = Trim(.Item("FLG_TIPO_SERVICO").ToString)

                _strOrcamento.sCOD_TIPO_FRETE = Trim(.Item("COD_TIPO_FRETE").ToString)
                _strOrcamento.sDSC_TIPO_FRETE = Trim(.Item("DSC_TIPO_FRETE").ToString)
                _strOrcamento.iNRO_DIAS_PRAZO = CType(.Item("NRO_DIAS_PRAZO"), Integer)
                _strOrcamento.iNRO_DIAS_ENTREGA = CType(.Item("NRO_DIAS_ENTREGA"), Integer)

                'Dados do PBM
                If drOrc.Table.Columns.IndexOf("FLG_FIDELIDADE") >= 0 Then
                    ' This block runs only when the row has a FLG_FIDELIDADE column, and it then
                    ' also expects FLG_PROGRAMA, FLG_SENHA and QTD_PONTOS. The PBM keys are copied
                    ' from _strOrcamento rather than read again.
                    _strOrcPbm.sNRO_ORCAMENTO = _strOrcamento.sNRO_ORCAMENTO
                    _strOrcPbm.sDTA_ORCAMENTO = _strOrcamento.sDTA_ORCAMENTO
                    _strOrcPbm.sCOD_LOJA = _strOrcamento.sCOD_LOJA
                    _strOrcPbm.sCOD_PBM = _strOrcamento.sCOD_PBM
                    _strOrcPbm.sNRO_AUTORIZACAO = _strOrcamento.sNRO_AUTORIZACAO
                    _strOrcPbm.sNRO_CARTAO = _strOrcamento.sNRO_CARTAO

                    _strOrcPbm.sFLG_FIDELIDADE = Trim(.Item("FLG_FIDELIDADE").ToString)
                    _strOrcPbm.sFLG_PROGRAMA = Trim(.Item("FLG_PROGRAMA").ToString)
                    _strOrcPbm.sFLG_SENHA = Trim(.Item("FLG_SENHA").ToString)
                    ' A null point count leaves dQTD_PONTOS with whatever value it already had.
                    If .Item("QTD_PONTOS") IsNot DBNull.Value Then _strOrcPbm.dQTD_PONTOS = CType(.Item("QTD_PONTOS"), Decimal)
                End If

                ' Checked separately from the fidelity columns, so the agreement code is loaded
                ' even when those columns are absent.
                If drOrc.Table.Columns.IndexOf("COD_CONVENIO") >= 0 Then
                    _strOrcPbm.sCOD_CONVENIO = Trim(.Item("COD_CONVENIO").ToString)
                End If

                ' The status is changed before anything else is read. If the change fails, the
                ' function returns False with only the header fields filled.
                If Not AlteraStsOrcamento("U", _strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sDTA_ORCAMENTO, False, _sComanda, False, sUser) Then Exit Function

                If _strOrcamento.sCOD_PBM <> String.Empty Then

                    ' The PBM code is wrapped in single quotes because it is passed into the SQL
                    ' text as a literal.
                    _oComandoLocal.CommandText = SelectPbm("'" & _strOrcamento.sCOD_PBM & "'", False)

                    If _oAdo.GenericReadSql(dtPbm, _oComandoLocal, "TB_PBM") AndAlso dtPbm.Rows.Count > 0 Then

                        ' A new _strPbmAut is created only when TB_PBM returns a row. Otherwise
                        ' the label below uses whatever _strPbmAut already holds.
                        _strPbmAut = New PBM.ClassPBM.ConfirmacaoAutorizacao

                        _strPbmAut.sNroAutorizacao = _strOrcamento.sNRO_AUTORIZACAO
                        _strPbmAut.sCodPbm = _strOrcamento.sCOD_PBM
                        _strPbmAut.sDscPbm = Trim(dtPbm.Rows(0)("DSC_PBM").ToString)
                        _strPbmAut.sCartao = _strOrcamento.sNRO_CARTAO

                        ' These flags are copied from _strOrcPbm and are filled only when the
                        ' quote row had the fidelity columns.
                        _strPbmAut.strDadosPadrao.sFLG_FIDELIDADE = _strOrcPbm.sFLG_FIDELIDADE
                        _strPbmAut.strDadosPadrao.sFLG_PROGRAMA = _strOrcPbm.sFLG_PROGRAMA
                        _strPbmAut.strDadosPadrao.sFLG_SENHA = _strOrcPbm.sFLG_SENHA
                        _strPbmAut.strDadosPadrao.dQTD_PONTOS = _strOrcPbm.dQTD_PONTOS
                        _strPbmAut.strDadosPadrao.sCOD_CONVENIO = _strOrcPbm.sCOD_CONVENIO

                    End If
                    ' The label shows "description - authorization". The button is highlighted
                    ' like the other options that are set, but disabled for the loaded quote.
                    PbmLabel.Text = _strPbmAut.sDscPbm & " - " & _strPbmAut.sNroAutorizacao
                    PbmButton.ForeColor = Color.MediumBlue
                    PbmButton.FlatStyle = FlatStyle.Popup
                    PbmButton.Enabled = False
                End If


                ' The delivery is looked up by quote number, date string and store, and only the
                ' first row returned is used.
                _oComandoLocal.CommandText = SelectEntregas(_strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sDTA_ORCAMENTO, _strOrcamento.sCOD_LOJA)


                If _oAdo.GenericReadSql(dtParcela, _oComandoLocal, "TB_ENTREGAS") AndAlso dtParcela.Rows.Count > 0 Then

                    With dtParcela.Rows(0)

                        _strEntrega.sCOD_LOJA = Trim(.Item("COD_LOJA").ToString)
                        _strEntrega.sDSC_BAIRRO = Trim(.Item("DSC_BAIRRO").ToString)
                        _strEntrega.sDSC_COMPLEMENTO = Trim(.Item("DSC_COMPLEMENTO").ToString)
                        _strEntrega.sDSC_ENDERECO = Trim(.Item("DSC_ENDERECO").ToString)
                        _strEntrega.sDSC_MUNICIPIO = Trim(.Item("DSC_MUNICIPIO").ToString)
                        _strEntrega.sDSC_REFERENCIA = Trim(.Item("DSC_REFERENCIA").ToString)
                        _strEntrega.sDSC_VEICULO = Trim(.Item("DSC_VEICULO").ToString)
                        _strEntrega.sNRO_CEP = Trim(.Item("NRO_CEP").ToString)
                        _strEntrega.sNRO_DDD = Trim(.Item("NRO_DDD").ToString)
                        _strEntrega.sNRO_TELEFONE = Trim(.Item("NRO_TELEFONE").ToString)
                        _strEntrega.sNRO_IMOVEL = Trim(.Item("NRO_IMOVEL").ToString)
                        _strEntrega.sNRO_CELULAR = Trim(.Item("NRO_CELULAR").ToString)
                        _strEntrega.sUF = Trim(.Item("UF").ToString)

                        ' The delivery date is set only when it is not null.
                        If .Item("DTA_ENTREGA") IsNot DBNull.Value Then _strEntrega.sDTA_ENTREGA = _oData.DToST(CType(.Item("DTA_ENTREGA"), Date), False)
                    End With 'dtParcela.Rows(0)

                    ' The quote keys are taken from drOrc itself, so they match the row being
                    ' loaded.
                    _strEntrega.sDTA_ORCAMENTO = _oData.DToST(CType(drOrc.Item("DTA_ORCAMENTO"), Date), False)
                    _strEntrega.sNRO_ORCAMENTO = Trim(drOrc.Item("NRO_ORCAMENTO").ToString)

                End If

                ' A seller already held in _drVendedor is kept. Only when none is held is the
                ' quote's COD_ATENDENTE looked up.
                If _drVendedor Is Nothing Then
                    If _strOrcamento.sCOD_ATENDENTE <> String.Empty Then
                        ' _drVendedor is read right after a True result, so FuncoesClass.Vendedor
                        ' is expected to fill it and _bF7.
                        If FuncoesClass.Vendedor(Trim(_strOrcamento.sCOD_ATENDENTE), _oComandoLocal, _drVendedor, , _bF7) Then
                            F7Button.Enabled = _bF7
                            VendedorTextBox.Text = DirectCast(_drVendedor.Item("COD_USUARIO_SISTEMA").ToString, String).Trim
                            DscVendedorLabel.Text = DirectCast(_drVendedor.Item("DSC_USUARIO_SISTEMA").ToString, String).Trim
                        End If
                    End If
                Else
                    ' This path shows the seller already selected, so the quote's own seller code
                    ' is ignored.
                    F7Button.Enabled = _bF7
                    VendedorTextBox.Text = DirectCast(_drVendedor.Item("COD_USUARIO_SISTEMA").ToString, String).Trim
                    DscVendedorLabel.Text = DirectCast(_drVendedor.Item("DSC_USUARIO_SISTEMA").ToString, String).Trim
                End If

                ConectarRemoto(oCmd2seven)

                ' The client is queried only when COD_CLIENTE is not blank; .trim is a late-bound
                ' call on the column's value.
                If .Item("COD_CLIENTE").ToString.Trim <> String.Empty Then
                    oCmd2seven.CommandText = SelectCliente(.Item("COD_CLIENTE").trim)
                    If _oAdo.GenericReadSql(dtOrcament, oCmd2seven, "TB_CLIENTE") AndAlso dtOrcament.Rows.Count > 0 Then

                        publica.oCliDataRow = dtOrcament.Rows(0)
                        ' Runs after oCliDataRow is set, so it works from the client row just
                        ' read.
                        DadosCliente()

                        ' The dependent is queried only when the client was found and
                        ' COD_CONSUMIDOR is not blank.
                        If .Item("COD_CONSUMIDOR").ToString.Trim <> String.Empty Then
                            oCmd2seven.CommandText = SelectDependente(.Item("COD_CLIENTE").trim, .Item("COD_CONSUMIDOR").trim)
                            If _oAdo.GenericReadSql(dtPrincipal, oCmd2seven, "TB_CONSUMIDOR_PRINC") AndAlso dtPrincipal.Rows.Count > 0 Then
                                publica.oDepDataRow = dtPrincipal.Rows(0)
                            End If
                        End If

                    ElseIf Not _drPromocao Is Nothing Then
                        ' Reached only when a client code exists but no client row came back and a
                        ' promotion row is held.
                        PromoLabel.Text = Trim(_drPromocao.Item("DSC_PROMOCAO").ToString)
                    End If
                End If

                ' The number and date are passed as quoted SQL literals. The date goes through
                ' ToString, then back to Date, then DToST, in the same form used for
                ' _strOrcamento.sDTA_ORCAMENTO.
                _oComandoLocal.CommandText = SelectItensOrc(sCodLoja, "'" & drOrc("NRO_ORCAMENTO").ToString & "'", "'" & _oData.DToST(CType(drOrc.Item("DTA_ORCAMENTO").ToString, Date), False) & "'", drEmpresa("UF").ToString)

                If _oAdo.GenericReadSql(dtItensOrc, _oComandoLocal, "TB_ITENS_ORCAMENTO") AndAlso dtItensOrc.Rows.Count > 0 Then

                    ' _dtF3 is cleared before the loop, so after the loop it holds only this
                    ' quote's cloned items.
                    _dtF3 = Nothing

                    For [iF] As Integer = 0 To dtItensOrc.Rows.Count - 1
                        With dtItensOrc.Rows([iF])


                            ' Reset for each item before that item is added.
                            _bAutori = False

                            If .Item("IDE_RECEITA").ToString <> String.Empty Then
                                ' Only items that have an IDE_RECEITA add their prescription data
                                ' to _dtReceita.
                                PreencheDadosReceita(dtItensOrc.Rows([iF]), _dtReceita)
                            End If

                            ' Items with status "C" are skipped entirely: no grid row, no refund,
                            ' no count and no copy in _dtF3.
                            If .Item("STS_ITEM_ORCAMENTO") <> "C" Then
                                If .Item("STS_ITEM_ORCAMENTO") = "T" Then
                                    ' The net value is negated before it is added, so an item with
                                    ' VLR_LIQUIDO of -15.50 adds 15.50 to dVLR_TROCA, rounded to
                                    ' iCasasVlr places.
                                    _strOrcamento.dVLR_TROCA += objAUX.FormatDec(.Item("VLR_LIQUIDO") * -1, iCasasVlr)

                                    _bTroca = True
                                    blnTroca = True
                                    _bCalcTroca = True

                                    ' Positions must match the grid's column order. Index 7 holds
                                    ' "T", 14 the quantity, 15 the net value and 30 the net value
                                    ' at 2 places, which are the columns LabelTotais aligns its
                                    ' totals under (14, 15 and 30).
                                    Call ProdutoDataGridView.Rows.Add(New Object() {.Item("IDE_SEQFIS"), _
                                                                                    .Item("COD_TIPO_PRODUTO").ToString, .Item("COD_PRODUTO"), _
                                                                                    .Item("DSC_PRODUTO").ToString, .Item("COD_UNIDADE").ToString, _
                                                                                    .Item("COD_TRIBUTACAO").ToString, "", "T", .Item("QTA_ESTOQUE"), .Item("QTA_EMBALAGEM"), _
                                                                                    .Item("VALOR_PMU"), .Item("VALOR_COMPRA"), _
                                                                                    Convert.ToDecimal(objAUX.FormatDec(.Item("VALOR_VENDA"), iCasasVlr)), _
                                                                                    Convert.ToDecimal(objAUX.FormatDec(.Item("VALOR_VENDA"), iCasasVlr)), _
                                                                                    Convert.ToDecimal(objAUX.FormatDec(.Item("QTD_PEDIDO"), iCasasQtd)), _
                                                                                    Convert.ToDecimal(objAUX.FormatDec(.Item("VLR_LIQUIDO"), iCasasVlr)), _
                                                                                    "", "", "", "", "", "", "", .Item("IDE_SEQFIS"), _
                                                                                    Convert.ToDecimal(.Item("PER_DESC_1")), _
                                                                                    Convert.ToDecimal(.Item("PER_DESC_2")), _
                                                                                    Convert.ToDecimal(.Item("PER_DESC_3")), _
                                                                                    Convert.ToDecimal(.Item("VLR_DESC_1")), _
                                                                                    Convert.ToDecimal(.Item("VLR_DESC_2")), _
                                                                                    Convert.ToDecimal(.Item("VLR_DESC_3")), _
                                                                                    Convert.ToDecimal(objAUX.FormatDec(.Item("VLR_LIQUIDO"), 2)), .Item("COD_VENDEDOR").ToString, "", _
                                                                                    0, _
                                                                                    .Item("COD_CFOP").ToString.Trim, "", _
                                                                                    Convert.ToDecimal(.Item("VLR_IPI")), _
                                                                                    Convert.ToDecimal(.Item("PER_TRIBUTACAO")), _
                                                                                    .Item("COD_SITUACAO").ToString, _
                                                                                    Convert.ToDecimal(.Item("PER_SITUACAO")), _
                                                                                    .Item("DSC_CLASSIFICACAO").ToString, _
                                                                                    0, 0, 0, "", _
                                                                                    "", _
                                                                                    .Item("COD_ORIGEM").ToString, _
                                                                                    .Item("COD_MVA").ToString, _
                                                                                    0, _
                                                                                    .Item("COD_PIS").ToString, _
                                                                                    .Item("PER_PIS").ToString, _
                                                                                    .Item("COD_COFINS").ToString, _
                                                                                    .Item("PER_COFINS").ToString, "", _
                                                                                    .Item("FLAG_KIT").ToString, "", _
                                                                                    0, _
                                                                                    0, "", _
                                                                                    0, _
                                                                                    .Item("FLAG_CONTROLE").ToString, _
                                                                                    "", "", _
                                                                                    .Item("COD_LINHA_PRODUTO").ToString, _
                                                                                    .Item("CURVA_ABCQ").ToString, _
                                                                                    .Item("CURVA_ABCV").ToString, _
                                                                                    .Item("CURVA_RANKQ").ToString, _
                                                                                    .Item("CURVA_RANKV").ToString, _
                                                                                    .Item("COD_ENDERECO_PRODUTO").ToString, _
                                                                                    Convert.ToDecimal(.Item("PER_MARGEM")), _
                                                                                    .Item("NRO_TROCA").ToString, _
                                                                                    0, _
                                                                                    0, "", _
                                                                                    .Item("NRO_LOTE"), _
                                                                                    "", "", "", "", "", _
                                                                                    "", "", "", "", "", _
                                                                                    "", "", "", "", "", _
                                                                                    "", "", "", "", "", _
                                                                                    "", "", "", "", "", _
                                                                                    "", "", _
                                                                                    .Item("COD_LOJA").ToString, "", "", "", "", .Item("QTD_IMPRIME"), .Item("NRO_MOVIMENTACAO").ToString, .Item("DTA_MOVIMENTACAO").ToString, .Item("DSC_TECNICO").ToString, String.Empty})

                                    ' Trade rows are added directly and always count as included.
                                    blnInclui = True

                                Else
                                    ' Other items are added by PreencheProdutoGridF3. A False
                                    ' result ends the function after this item's refund and
                                    ' quantity have already been summed.
                                    blnInclui = PreencheProdutoGridF3(dtItensOrc.Rows([iF]), ProdutoDataGridView, .Item("IDE_SEQFIS"))
                                End If

                                ' Adds the refund of every item that is not cancelled, trade rows
                                ' included, into the PBM authorization total.
                                _strPbmAut.dVlrPbm += .Item("VLR_REEMBOLSO")

                                iItens += Convert.ToInt32(.Item("QTD_PEDIDO"))
                                If Not blnInclui Then Exit Function

                                ' Only items that reach this line are copied into _dtF3, each with
                                ' its row index iF.
                                MyClone(dtItensOrc, _dtF3, [iF])
                                blnInclui = False

                            End If

                        End With
                    Next

                    ' Shows the rounded quantity sum, not the number of grid rows.
                    ItensLabel.Text = CStr(iItens)

                    If ProdutoDataGridView.Rows.Count = 0 Then
                        If _dgvTroca.Rows.Count > 0 Then

                            ' When no rows were added but the trade grid has rows, the form's grid
                            ' reference is pointed at _dgvTroca.
                            ProdutoDataGridView = _dgvTroca

                        End If
                    End If

                End If

                If Not _dtReceita Is Nothing Then
                    If _dtReceita.Rows.Count > 0 Then
                        ' Prescription data gathered from the items highlights F10 and sets
                        ' _bReceitaIde.
                        F10Button.ForeColor = Color.MediumBlue
                        F10Button.FlatStyle = FlatStyle.Popup

                        _bReceitaIde = True

                    End If
                End If

                If Not _strOrcamento.sCOD_ENTREGADOR Is Nothing AndAlso _strOrcamento.sCOD_ENTREGADOR <> String.Empty Then
                    ' The highlight depends on the quote's delivery-person code, not on whether a
                    ' delivery row was found.
                    EntregaButton.ForeColor = Color.MediumBlue
                    EntregaButton.FlatStyle = FlatStyle.Popup
                End If

                If Not _strOrcamento.sCOD_PBM Is Nothing AndAlso _strOrcamento.sCOD_PBM <> String.Empty Then
                    PbmButton.ForeColor = Color.MediumBlue
                    PbmButton.FlatStyle = FlatStyle.Popup

                    ' Overwrites the earlier label text, now using the authorization number from
                    ' _strOrcamento.
                    PbmLabel.Text = _strPbmAut.sDscPbm & " - " & _strOrcamento.sNRO_AUTORIZACAO

                End If

            End With 'drOrec

            ' Recalculation, trade handling and scrolling run only when the grid has rows.
            If ProdutoDataGridView.Rows.Count > 0 Then

                Call IniciaTelaOrcamento(False)  'false pq ainda esta carregando a venda e nao eh necessario aguardar para os calculos
                If _bCalcTroca Then
                    ' The trade is first undone and then applied again with the value summed from
                    ' the "T" items.
                    Call DesfazTroca(True)
                    Call Troca(_strOrcamento.dVLR_TROCA)
                End If

                ' blnTroca tells VerificaGrid whether any trade item was loaded.
                Call VerificaGrid(False, , blnTroca)

                ' Scrolls the grid back to its first row and clears the selection on the current
                ' cell.
                ProdutoDataGridView.FirstDisplayedScrollingRowIndex = 0

                ProdutoDataGridView.CurrentCell.Selected = False

            End If

            ' Fields are enabled even when the quote brought no items.
            Call AtivaCampos(True)

            ProdutoTextBox.Select()

            ' Only this path returns True and sets _bExiste.
            PreencheF3 = True
            _bExiste = True

        Catch ex As Exception
            ' Any exception is only shown, and the caller gets False with the form partly filled.
            PreencheF3 = False
            MessageBox.Show(Me, ex.Message, "Erro PreencheF3", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

End Class
