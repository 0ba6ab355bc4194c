' Runs the checks the checkout form makes around a sale, using the form's local connection
' (_oComandoLocal), the _oAdo reader/executor, the till row _drCaixa and the _oData date
' formatter. VerificaQuitacao warns before a second settlement for the same client on the
' company's billing date. VerificaSeqFis and VerificaTroca number and load exchange items.
' VerificaVenda, when the fiscal printer still has an open receipt, cancels it and stores the
' pending budget as a cancelled sale in one command batch. Vias sets the copy counts _iVias and
' _iViasTrn from configuration and the till flags; every method rethrows failures as a new
' Exception whose text starts with its own name.
Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True when the settlement may go ahead. It starts from Almevik.ProPublicas.VerBancos
    ''' and returns that value at once when it is False, without querying. If GenericReadSql returns
    ''' False, the result keeps the True it got from VerBancos.
    ''' </summary>
    Private Function VerificaQuitacao(ByVal oTitulo As TorneRia.Publicas.Titulo) As Boolean
        Dim _oCmd As New Conexao.GenericCommand
        Dim _dt As New DataTable
        Try
            ' Assigning the function name sets the return value up front, so the early Exit
            ' Function on the next line returns it.
            VerificaQuitacao = Almevik.ProPublicas.VerBancos
            If Not VerificaQuitacao Then Exit Function

            _oCmd.Connection = _oComandoLocal.Connection
            ' The search date is the company's DTA_FATURAMENTO, converted by DToS, not the machine
            ' clock.
            _oCmd.CommandText = ComandoClass.VerificaQuitacao(oTitulo.codCliente, _oData.DToS(CDate(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))))

            If _oAdo.GenericReadSql(_dt, _oCmd, "Quitacao") Then
                If _dt.Rows.Count > 0 Then
                    ' Only the first returned settlement is reported, even when the query returns
                    ' several.
                    With _dt.Rows(0)
                        ' Button2 (No) is the default, so pressing Enter declines the second
                        ' settlement and the function returns False.
                        VerificaQuitacao = (MessageBox.Show(Me, "Já Existe uma Quitação Para Esse Cliente Hoje no Valor de R$ " & Auxiliares.Publicas.objAUX.FormatDec(.Item("VLR_MOVCAIXA"), Almevik.ProPublicas.iCasasVlr) _
                                            & " Feito No Caixa " & .Item("COD_CAIXA").ToString & ", Confirma Mesmo Assim?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.Yes)
                        If VerificaQuitacao Then
                            ' Only a confirmed second settlement is logged: the user code from the
                            ' till row, the client, the time from PegaData formatted by DToST, and
                            ' the store code passed in two argument positions.
                            Conexao.Util.Registra_Ocor("Usuário " & _drCaixa("COD_USUARIO_SISTEMA") & " Aceitou Segunda Quitação do Cliente " & oTitulo.codCliente & " !", _oData.DToST(Conexao.Util.PegaData), Almevik.ProPublicas.sCodLoja, "K", Almevik.ProPublicas.sCodLoja, _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, _oComandoLocal.Connection)
                        End If
                    End With
                Else
                    ' No settlement found for the client on that date, so the operation proceeds
                    ' without asking.
                    VerificaQuitacao = True
                End If
            End If

        Catch ex As Exception
            ' Only the message text is carried into the new exception; the original exception type
            ' and stack are not attached as an inner exception.
            Throw New Exception("Erro VerificaQuitação" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes the next fiscal sequence number into iSeq. When _dtICartao has rows, the result is
    ''' one past the larger of the highest IDE_SEQFIS in the grid and the card's row count. Example:
    ''' grid seqs 1, 2, 5 and 3 card rows give 5 + 1 = 6; grid seqs 1, 2 and 3 card rows give 3 + 1
    ''' = 4.
    ''' </summary>
    Private Sub VerificaSeqFis(ByRef iSeq As Integer)
        ' Starting at 1 means an empty grid with one card row still yields iSeq = 2.
        Dim iSeqIC As Integer = 1
        Try
            If _dtICartao.Rows.Count > 0 Then
                'Verifica maior seq fis dos produtos jah lancados
                'Eh uma troca q eu to fazendo sobre os productos jah lancados
                'O operador n apertou "INS". Apenas eh um item extra na nota de devolucao
                If ProdutoDataGridView.RowCount > 0 Then
                    For iL As Integer = 0 To ProdutoDataGridView.RowCount - 1
                        With ProdutoDataGridView.Rows(iL)
                            ' The raw cell Value is compared late-bound against the Integer, and
                            ' only the assignment converts it with CInt.
                            If iSeqIC < .Cells("IDE_SEQFIS").Value Then
                                iSeqIC = CInt(.Cells("IDE_SEQFIS").Value)
                            End If
                        End With
                    Next
                End If

                'Se a seq do item for menor q o total de itens do cartao,
                'pega o total de itens do cartao para lancar corretamente
                If iSeqIC < _dtICartao.Rows.Count Then
                    ' Raises the base to the card's item count so the new item is numbered after
                    ' every card item, even when the grid holds lower sequence numbers.
                    iSeqIC = _dtICartao.Rows.Count
                End If

                iSeq = iSeqIC + 1
            Else
                ' With no card rows, the number comes only from the grid's row count and ignores
                ' the IDE_SEQFIS values. Example: 4 rows give iSeq = 5.
                iSeq = ProdutoDataGridView.RowCount + 1
            End If

        Catch ex As Exception
            Throw New Exception("Erro VerificaSeqFis" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Appends the exchange items of budget sNroOrc/sDtOrc to dgvAux without clearing it. It
    ''' returns True whenever the read succeeds, even when no rows come back, and False when
    ''' GenericReadSql fails.
    ''' </summary>
    Private Function VerificaTroca(ByVal sNroVda As String, ByVal sDtVda As String, ByVal sNroOrc As String, ByVal sDtOrc As String, ByRef dgvAux As DataGridView) As Boolean
        Dim _dt As New DataTable
        Dim _oCmd As New Conexao.GenericCommand
        Try
            ' Stays False if GenericReadSql fails, because the True below is only reached inside
            ' its success branch.
            VerificaTroca = False

            _oCmd.Connection = _oComandoLocal.Connection
            ' The exchange query is filtered by the store code, the budget number and the budget
            ' date.
            _oCmd.CommandText = ComandoClass.SelectTroca(Almevik.ProPublicas.sCodLoja, sNroOrc, sDtOrc)

            'Chama classe que vai desenhar o grid
            If dgvAux.ColumnCount <= 0 Then
                ' Rows.Add below fills cells by column position, so the values must follow the
                ' layout drawn by FuncoesClass.Desenhar. The grid is drawn only when it has no
                ' columns yet.
                FuncoesClass.Desenhar(dgvAux, True)
            End If

            If _oAdo.GenericReadSql(_dt, _oCmd, "Troca") Then
                If _dt.Rows.Count > 0 Then
                    For iC As Integer = 0 To _dt.Rows.Count - 1
                        With _dt.Rows(iC)
                            ' The first cell numbers the line by continuing from the grid's
                            ' current row count. Unit price goes in two cells and the discount
                            ' total in two cells. Line total is VALOR_VENDA × QTD_PEDIDO, e.g.
                            ' 2.50 × 3 = 7.50, and the discount total is (VLR_DESC_1 + VLR_DESC_2
                            ' + VLR_DESC_3) × QTD_PEDIDO, e.g. (0.10 + 0 + 0.20) × 3 = 0.90. Both
                            ' are formatted to iCasasVlr decimals and converted back to Decimal.
                            ' An asterisk marks rows with VLR_DESC_3 > 0, and the constant 0 and
                            ' String.Empty values fill the columns the exchange query does not
                            ' supply.
                            dgvAux.Rows.Add(dgvAux.Rows.Count + 1, _
                                            .Item("COD_TIPO_PRODUTO").ToString.ToUpper, _
                                            .Item("COD_PRODUTO"), _
                                            .Item("DSC_PRODUTO").ToString.ToUpper, _
                                            .Item("COD_UNIDADE").ToString, _
                                            .Item("COD_TRIBUTACAO").ToString, _
                                            String.Empty, _
                                            .Item("STS_ITEM_ORCAMENTO"), _
                                            .Item("QTA_ESTOQUE"), _
                                            .Item("QTA_EMBALAGEM"), _
                                            .Item("VALOR_PMU"), _
                                            .Item("VALOR_COMPRA"), _
                                            Convert.ToDecimal(Auxiliares.Publicas.objAUX.FormatDec(.Item("VALOR_VENDA"), Almevik.ProPublicas.iCasasVlr)), _
                                            Convert.ToDecimal(Auxiliares.Publicas.objAUX.FormatDec(.Item("VALOR_VENDA"), Almevik.ProPublicas.iCasasVlr)), _
                                            Convert.ToDecimal(Auxiliares.Publicas.objAUX.FormatDec(.Item("QTD_PEDIDO"), Almevik.ProPublicas.iCasasQtd)), _
                                            Convert.ToDecimal(Auxiliares.Publicas.objAUX.FormatDec(.Item("VALOR_VENDA") * .Item("QTD_PEDIDO"), Almevik.ProPublicas.iCasasVlr)), _
                                            IIf(.Item("VLR_DESC_3") > 0, "*", String.Empty), _
                                            .Item("COD_PROMOCAO").ToString.Trim, _
                                            .Item("FLAG_TABELA").ToString.Trim, _
                                            0, _
                                            0, _
                                            Convert.ToDecimal(Auxiliares.Publicas.objAUX.FormatDec((.Item("VLR_DESC_1") + .Item("VLR_DESC_2") + .Item("VLR_DESC_3")) * .Item("QTD_PEDIDO"), Almevik.ProPublicas.iCasasVlr)), _
                                            Convert.ToDecimal(Auxiliares.Publicas.objAUX.FormatDec((.Item("VLR_DESC_1") + .Item("VLR_DESC_2") + .Item("VLR_DESC_3")) * .Item("QTD_PEDIDO"), Almevik.ProPublicas.iCasasVlr)), _
                                            .Item("IDE_SEQFIS"), _
                                            .Item("PER_DESC_1"), _
                                            .Item("PER_DESC_2"), _
                                            .Item("PER_DESC_3"), _
                                            .Item("VLR_DESC_1"), _
                                            .Item("VLR_DESC_2"), _
                                            .Item("VLR_DESC_3"), _
                                            Convert.ToDecimal(Auxiliares.Publicas.objAUX.FormatDec(.Item("VLR_LIQUIDO"), Almevik.ProPublicas.iCasasVlr)), _
                                            .Item("COD_VENDEDOR").ToString.Trim, _
                                            .Item("COD_ADMINISTRADOR").ToString.Trim, _
                                            .Item("VLR_REEMBOLSO"), _
                                            .Item("COD_CFOP").ToString.Trim, _
                                            .Item("DSC_CFOP").ToString.Trim, _
                                            .Item("VLR_IPI"), _
                                            .Item("PER_TRIBUTACAO"), _
                                            .Item("COD_SITUACAO").ToString, _
                                            .Item("PER_SITUACAO"), _
                                            .Item("DSC_CLASSIFICACAO").ToString, _
                                            0, _
                                            0, _
                                            0, _
                                            String.Empty, _
                                            String.Empty, _
                                            String.Empty, _
                                            String.Empty, _
                                            0, _
                                            String.Empty, _
                                            0, _
                                            String.Empty, _
                                            0, _
                                            String.Empty, _
                                            .Item("FLAG_KIT").ToString, _
                                            .Item("FLAG_MAXIMO").ToString, _
                                            .Item("DESCONTO_MAXIMO"), _
                                            .Item("PORCENTO_DESCONTO"), _
                                            String.Empty, _
                                            0, _
                                            String.Empty, _
                                            String.Empty, _
                                            String.Empty, _
                                            .Item("COD_LINHA_PRODUTO").ToString, _
                                            .Item("CURVA_ABCQ").ToString, _
                                            .Item("CURVA_ABCV").ToString, _
                                            .Item("CURVA_RANKQ").ToString, _
                                            .Item("CURVA_RANKV").ToString, _
                                            .Item("COD_ENDERECO_PRODUTO").ToString, _
                                            .Item("PER_MARGEM"), _
                                            .Item("NRO_TROCA").ToString, _
                                            0, _
                                            0, _
                                            String.Empty, _
                                            .Item("NRO_LOTE").ToString, _
                                            .Item("DTA_VENCIMENTO").ToString, _
                                            .Item("DTA_FABRICACAO").ToString, _
                                            String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, _
                                            String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, _
                                            String.Empty, String.Empty, String.Empty, _
                                            0, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, _
                                            String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, _
                                            String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, _
                                            0, String.Empty, String.Empty, .Item("DSC_TECNICO").ToString, 0)
                        End With
                    Next
                End If
                ' Success means the query ran, not that any item was added.
                VerificaTroca = True
            End If
        Catch ex As Exception
            ' Wraps any failure, including a value that does not convert during Rows.Add, with the
            ' method name prefixed.
            Throw New Exception("Erro VerificaTroca" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the fiscal receipt is already closed, or when the recovery batch executes
    ''' successfully. It returns False when no connection can be opened, no open budget or matching
    ''' items are found, CancelaCupom fails, or the read fails. Recovery cancels the open receipt
    ''' and then sends one batch: the sale with status "C", one movement row per item, and a single
    ''' payment for the budget total.
    ''' </summary>
    Private Function VerificaVenda() As Boolean
        Dim dSomaServico As Decimal, dSomaFrete As Decimal
        Dim _oCmd As New Conexao.GenericCommand
        Dim _dstmp As New DataSet
        Dim _drMovi() As DataRow = Nothing
        Dim vNro_CRM As String = String.Empty
        Dim vNro_Vendedor As String = String.Empty

        ' Passed to CancelaCupom and read afterward for the sCCF and sCOO values stored on the
        ' sale.
        Dim _Cupom As New ImpressoraFiscal.Fiscal.DadosCupom
        Dim tbItem As New Almevik.ClassEstrutura.TB_ITENS_MOVIMENTACAO
        Dim tbVenda As New Almevik.ClassEstrutura.TB_VENDAS

        ' Alert shown during the check; the Finally block closes it on every exit path, including
        ' the early Exit Function.
        Dim _FrmShow As New Auxiliares.FrmShowAlert
        Dim _transacao_conexao As Boolean

        Try
            ' Default result for every path below that does not set it.
            VerificaVenda = False
            _transacao_conexao = False

            _FrmShow.lblMSG.Text = "Verificando Vendas Pendente"
            _FrmShow.Show(Me)
            _FrmShow.Refresh()

            'Se não estiver Fechado
            If Not ImpressoraFiscal.Fiscal.CupomFechado(_drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper) Then
                ' Any exception while reading the connection state is swallowed, leaving
                ' _transacao_conexao False so a fresh connect is attempted.
                Try
                    _transacao_conexao = (_oComandoLocal.Connection.state <> ConnectionState.Closed)
                Catch ex As Exception
                End Try
                If Not _transacao_conexao Then
                    ' FuncoesClass.ConectarLocal is handed _oComandoLocal, and its Boolean result
                    ' decides whether the recovery continues.
                    _transacao_conexao = FuncoesClass.ConectarLocal(_oComandoLocal)
                End If
                ' Without a connection the method returns False and nothing is cancelled.
                If Not _transacao_conexao Then Exit Function

                _oCmd.Connection = _oComandoLocal.Connection

                'Pego o Nro da Ultima Venda deste Caixa
                _oCmd.CommandText = ComandoClass.OrcamentoAberto(Almevik.ProPublicas.sCodLoja, _
                                                                _oData.DToS(CDate(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))), _
                                                                _drCaixa("COD_USUARIO_SISTEMA").ToString, _
                                                                NroVendaTextBox.Text)

                ' The result set is read as two tables: Tables(0) holds the budget header, of
                ' which only the first row is used, and Tables(1) holds the items.
                If _oAdo.GenericReadSql(_dstmp, _oCmd, "Orcamento") Then
                    If _dstmp.Tables(0).Rows.Count > 0 Then

                        ' Picks the items of that header by budget number and store, and only
                        ' those whose STS_ITEM_ORCAMENTO equals the header's STS_ORCAMENTO.
                        _drMovi = _dstmp.Tables(1).Select("NRO_ORCAMENTO = '" & _dstmp.Tables(0).Rows(0).Item("NRO_ORCAMENTO").ToString _
                                                          & "' AND COD_LOJA = '" & _dstmp.Tables(0).Rows(0).Item("COD_LOJA").ToString _
                                                          & "' AND STS_ITEM_ORCAMENTO = '" & _dstmp.Tables(0).Rows(0)("STS_ORCAMENTO").ToString & "'")

                        ' With no matching items the printer receipt is left untouched and the
                        ' method returns False.
                        If _drMovi.Length > 0 Then
                            'Cancelo a Venda Anterior
                            If ImpressoraFiscal.Fiscal.CancelaCupom(_drCaixa("COD_IMPRESSORA_FISCAL"), _
                                                                    _drCaixa("COD_TERMINAL").ToString, _
                                                                    vNro_CRM, _
                                                                    _Cupom) Then

                                ' The sale is stored as cancelled ("C") with 100% invoiced and no
                                ' exchange or change amount. Both sNRO_VENDA and sNRO_ORCAMENTO
                                ' take the budget number, and both dates come from DTA_ORCAMENTO.
                                With tbVenda
                                    .dPER_DSC_CAIXA = 0
                                    .dPER_FATURA = 100
                                    .dVLR_TROCA = 0
                                    .dVLR_TROCO = 0
                                    .dVLR_VENDA = _dstmp.Tables(0).Rows(0)("VLR_ORCAMENTO")
                                    .sCCF = _Cupom.sCCF
                                    .sCOD_CAIXA = _dstmp.Tables(0).Rows(0).Item("COD_ATENDENTE").ToString
                                    .sCOD_ENTREGADOR = String.Empty
                                    .sCOD_LOJA = Almevik.ProPublicas.sCodLoja
                                    .sCOD_TERMINAL = _drCaixa("COD_TERMINAL").ToString
                                    .sCOD_TIPO_ORCAMENTO = "V"
                                    .sCOO = _Cupom.sCOO
                                    .sDTA_HRA_VENDA = _oData.DToST(CDate(_dstmp.Tables(0).Rows(0).Item("DTA_ORCAMENTO")))
                                    .sDTA_LIBERADO = String.Empty
                                    .sDTA_ORCAMENTO = _oData.DToST(CDate(_dstmp.Tables(0).Rows(0).Item("DTA_ORCAMENTO")))
                                    .sDTA_RECEBIDO = String.Empty
                                    .sFLG_COMISSAO = String.Empty
                                    .sFLG_NOTA = String.Empty
                                    .sFLG_TIPO = String.Empty
                                    .sIDE_NOTA = String.Empty
                                    .sNRO_ORCAMENTO = _dstmp.Tables(0).Rows(0).Item("NRO_ORCAMENTO")
                                    .sNRO_VENDA = _dstmp.Tables(0).Rows(0).Item("NRO_ORCAMENTO")
                                    .sSTS_DEVOLUCAO = String.Empty
                                    .sSTS_VENDA = "C"

                                    .sCOD_TIPO_FRETE = _dstmp.Tables(0).Rows(0)("COD_TIPO_FRETE").ToString
                                    .sFLG_TIPO_SERVICO = _dstmp.Tables(0).Rows(0)("FLG_TIPO_ACRESCIMO").ToString
                                    ' Freight and service values are copied only when not DBNull;
                                    ' otherwise the fields keep whatever the new TB_VENDAS
                                    ' instance held.
                                    If _dstmp.Tables(0).Rows(0)("VLR_FRETE") IsNot DBNull.Value Then .dVLR_FRETE = _dstmp.Tables(0).Rows(0)("VLR_FRETE")
                                    If _dstmp.Tables(0).Rows(0)("PER_SERVICO") IsNot DBNull.Value Then .dPER_SERVICO = _dstmp.Tables(0).Rows(0)("PER_SERVICO")
                                    If _dstmp.Tables(0).Rows(0)("VLR_SERVICO") IsNot DBNull.Value Then .dVLR_SERVICO = _dstmp.Tables(0).Rows(0)("VLR_SERVICO")
                                End With

                                'Insere informacoes na TB_VENDAS
                                _oCmd.CommandText = ComandoClass.InsertVenda2(tbVenda)

                                'Insere informacoes na TB_ITENS_MOVIMENTACAO
                                For iCont As Integer = 0 To _drMovi.Length - 1
                                    ' The InsertVenda2 text assigned above starts the batch; each
                                    ' item appends its own insert to the same CommandText.
                                    With _drMovi(iCont)
                                        ' A fresh instance per item keeps values from the previous
                                        ' row from leaking into fields this loop does not set.
                                        tbItem = New Almevik.ClassEstrutura.TB_ITENS_MOVIMENTACAO
                                        tbItem.dPER_COFINS = 0
                                        tbItem.dPER_DESC_1 = .Item("PER_DESC_1")
                                        tbItem.dPER_DESC_2 = .Item("PER_DESC_2")
                                        tbItem.dPER_DESC_3 = .Item("PER_DESC_3")
                                        tbItem.dPER_PIS = 0
                                        tbItem.dPER_SITUACAO = 0
                                        tbItem.dPER_TRIBUTACAO = 0
                                        tbItem.dPER_SITUACAO = 0
                                        tbItem.dQTD_ATENDIDO = 0
                                        tbItem.dQTD_EMBALAGEM = 1
                                        tbItem.dQTD_ESTOQUE = 0
                                        tbItem.dQTD_ESTOQUE_ANTERIOR = 0
                                        tbItem.dQTD_PEDIDO = .Item("QTD_PEDIDO")
                                        tbItem.dQTD_RECEBIDO = 0
                                        ' Base and purchase value are both taken from the item's
                                        ' VLR_ITEM.
                                        tbItem.dVLR_BASE = .Item("VLR_ITEM")
                                        tbItem.dVLR_COMPRA = .Item("VLR_ITEM")
                                        tbItem.dVLR_DESC_1 = .Item("VLR_DESC_1")
                                        tbItem.dVLR_DESC_2 = .Item("VLR_DESC_2")
                                        tbItem.dVLR_DESC_3 = .Item("VLR_DESC_3")
                                        tbItem.dVLR_DESC_CAIXA = 0
                                        ' Total discount is the sum of the three per-item discount
                                        ' values, e.g. 0.10 + 0 + 0.20 = 0.30.
                                        tbItem.dVLR_DESC_TOTAL = .Item("VLR_DESC_1") + .Item("VLR_DESC_2") + .Item("VLR_DESC_3")
                                        tbItem.dVLR_ICMS = 0
                                        tbItem.dVLR_IPI = 0
                                        tbItem.dVLR_ITEM = .Item("VLR_ITEM")
                                        tbItem.dVLR_LIQUIDO = .Item("VLR_LIQUIDO")
                                        tbItem.dVLR_MVA = 0
                                        tbItem.dVLR_PMU = 0
                                        tbItem.dVLR_SUBSTITUICAO = 0
                                        tbItem.dVLR_TROCA = 0
                                        tbItem.iDIA_DURACAO = 0
                                        tbItem.sCOD_ADMINISTRADOR = .Item("COD_ADMINISTRADOR").ToString
                                        tbItem.sCOD_COFINS = String.Empty
                                        tbItem.sCOD_ENDERECO_PRODUTO = String.Empty
                                        tbItem.sCOD_LINHA_PRODUTO = String.Empty
                                        tbItem.sCOD_LOJA = Almevik.ProPublicas.sCodLoja
                                        tbItem.sCOD_MVA = String.Empty
                                        tbItem.sCOD_OCORRENCIA_ESTOQUE = String.Empty
                                        tbItem.sCOD_ORIGEM = "1"
                                        tbItem.sCOD_PIS = String.Empty
                                        tbItem.sCOD_PRODUTO = .Item("COD_PRODUTO")
                                        tbItem.sCOD_PROMOCAO = String.Empty
                                        tbItem.sCOD_SITUACAO = String.Empty
                                        tbItem.sCOD_TRIBUTACAO = String.Empty
                                        tbItem.sCOD_UNIDADE = "UN"
                                        tbItem.sCOD_VENDEDOR = .Item("COD_VENDEDOR")
                                        ' The first item's seller becomes the seller recorded on
                                        ' the payment below.
                                        If vNro_Vendedor = String.Empty Then vNro_Vendedor = .Item("COD_VENDEDOR")
                                        tbItem.sCURVA_ABCQ = String.Empty
                                        tbItem.sCURVA_ABCV = String.Empty
                                        tbItem.sCURVA_RANKQ = String.Empty
                                        tbItem.sCURVA_RANKV = String.Empty
                                        tbItem.sDSC_CFOP = String.Empty
                                        tbItem.sDSC_CLASSIFICACAO = String.Empty
                                        tbItem.sDSC_OBSERVACAO = String.Empty
                                        tbItem.sDSC_OPERACAO = String.Empty
                                        tbItem.sDSC_PRODUTO = .Item("DSC_PRODUTO")
                                        tbItem.sDTA_DURACAO = String.Empty
                                        tbItem.sDTA_MOVIMENTACAO = _oData.DToST(CDate(.Item("DTA_ORCAMENTO")))
                                        tbItem.sFLG_CGCPF = String.Empty
                                        tbItem.sFLG_COFINS = String.Empty
                                        tbItem.sFLG_CONTROLE = String.Empty
                                        tbItem.sFLG_KIT = String.Empty
                                        tbItem.sFLG_MOVIMENTACAO = "V"
                                        tbItem.sFLG_OPERACAO = "E"
                                        tbItem.sFLG_PIS = String.Empty
                                        tbItem.sFLG_PREMIO = String.Empty
                                        tbItem.sFLG_PRIMEIRO = String.Empty
                                        tbItem.sFLG_TROCA = String.Empty
                                        tbItem.sIDE_MAQUINA = String.Empty
                                        ' This is the one-based position in _drMovi: three items
                                        ' get 1, 2 and 3.
                                        tbItem.sIDE_SEQFIS = iCont + 1
                                        tbItem.sNRO_CFOP = String.Empty
                                        tbItem.sNRO_CGCPF = String.Empty
                                        tbItem.sNRO_CRM = String.Empty
                                        tbItem.sNRO_LOTE = String.Empty
                                        tbItem.sNRO_MOVIMENTACAO = .Item("NRO_ORCAMENTO")
                                        tbItem.sSTS_ITEM_MOVIMENTACAO = "C"
                                        ' Receives dSomaServico and dSomaFrete, which start at
                                        ' zero, plus a flag that is True only for the last item of
                                        ' _drMovi.
                                        DistribuirServicoProduto(tbItem, dSomaServico, dSomaFrete, iCont = _drMovi.Length - 1)
                                        ' The True argument is passed to InsertItemMovimentacao2
                                        ' together with the item, and the returned text is
                                        ' appended to the batch.
                                        _oCmd.CommandText &= ComandoClass.InsertItemMovimentacao2(tbItem, True)
                                    End With
                                Next

                                'Insere informacoes na TB_PAGAMENTOS
                                _oCmd.CommandText &= ComandoClass.InsertPagamento2("1", _
                                                                                  "C", _
                                                                                  1, _
                                                                                  _dstmp.Tables(0).Rows(0).Item("VLR_ORCAMENTO"), _
                                                                                  String.Empty, _
                                                                                  String.Empty, _
                                                                                  tbVenda.sNRO_VENDA, _
                                                                                  Almevik.ProPublicas.sCodLoja, _
                                                                                  tbVenda.sDTA_HRA_VENDA, _
                                                                                  vNro_Vendedor)

                                'Inicia Transacao de Comandos
                                VerificaVenda = _oAdo.GenericExecSqlNonQuery(_oCmd)

                            End If
                        End If
                    End If
                End If
            Else
                ' Receipt already closed, so nothing is pending and checkout can continue.
                VerificaVenda = True
            End If
        Catch ex As Exception
            ' Any failure, including one from the printer calls, surfaces as an exception rather
            ' than as a False result.
            Throw New Exception("Erro VerificaVenda" & vbNewLine & ex.Message)
        Finally
            ' Runs after both success and failure, so the alert never stays open.
            Auxiliares.Auxiliar.FechaShow(_FrmShow)
        End Try
    End Function

    ''' <summary>
    ''' Sets _iVias, the fiscal receipt copies for credit sales, and _iViasTrn, the transaction
    ''' receipt copies. For printer codes "M" and "N", _iVias stays 2. Otherwise "QT CUPOM PRZ" is
    ''' read: empty gives 0 and a non-integer gives 1. Example: "3" with a No answer gives 0, and
    ''' "-2" gives 2 without asking.
    ''' </summary>
    Private Sub Vias()
        Dim sQtd As String = New String("")
        Try
            ' Default kept as-is when the till's printer code is "M" or "N".
            _iVias = 2
            If _
                _drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper <> "M" AndAlso _
                _drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper <> "N" Then
                ' sQtd is preloaded with "2" before Configuracao and read back after the call.
                sQtd = "2"
                Almevik.ProPublicas.Configuracao(Me, "GERAL", "QT CUPOM PRZ", sQtd, Almevik.ProPublicas.ConfiguracaoEnum.Texto, String.Empty, Almevik.ProPublicas.sCodLoja)
                ' An empty setting becomes "0", which turns off credit-sale copies.
                If String.IsNullOrEmpty(sQtd) Then sQtd = "0"
                If Auxiliares.Publicas.objAUX.TestNumeroInt(sQtd) Then
                    _iVias = Convert.ToInt32(sQtd)
                Else
                    _iVias = 1
                End If

                ' Only tills with FLG_CONTA_CORRENTE = "S" print credit-sale copies; every other
                ' till gets 0.
                If _drCaixa("FLG_CONTA_CORRENTE").ToString.ToUpper = "S" Then
                    ' Math.Abs(...) > 0 just tests for a non-zero count; zero skips both the
                    ' question and the sign change.
                    If Math.Abs(_iVias) > 0 Then
                        ' A positive setting asks the operator each time, while a negative one
                        ' skips the question.
                        If _iVias > 0 Then
                            If MessageBox.Show(Me, "Imprime Via de Cupom Para Vendas a Prazo ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                                _iVias = 0
                            End If
                        End If
                        ' A negative setting becomes its positive count, e.g. -2 → 2, and a No
                        ' answer has already set 0.
                        _iVias = Math.Abs(_iVias)
                    End If
                Else
                    _iVias = 0
                End If
            End If

            ' The transaction receipt count is read for every printer type, again preloaded with
            ' "2".
            sQtd = "2"
            Almevik.ProPublicas.Configuracao(Me, "TRANSACTION", "QTD COMPROVANTE", sQtd, Almevik.ProPublicas.ConfiguracaoEnum.Texto, String.Empty, Almevik.ProPublicas.sCodLoja)
            ' Empty and non-integer values both give 0 here, unlike the credit-sale count, which
            ' falls back to 1.
            If String.IsNullOrEmpty(sQtd) Then sQtd = "0"
            If Auxiliares.Publicas.objAUX.TestNumeroInt(sQtd) Then
                _iViasTrn = Convert.ToInt32(sQtd)
            Else
                _iViasTrn = 0
            End If

        Catch ex As Exception
            ' Keeps only the message text, prefixed with "Vias - ".
            Throw New Exception("Vias - " & vbNewLine & ex.Message())
        End Try
    End Sub
End Class
