' Builds, as one concatenated SQL text, the commands that close a sale: the quote update, the sale
' and its titles, customer data, per-item movement, stock, lot, prescription, controlled-item and
' commission commands, then trade-in returns, orders, deliveries and the payment text. The
' Alimenta* helpers fill form-level structures (_strVenda, _strItensMov, _strItensOrc,
' _strItensRec, _strItensCtrl) that the ComandoClass builders then read, so each helper must run
' before the builders that use its structure. Rows of ProdutoDataGridView are walked in order, and
' the fiscal item lists for the note, SAT and NFC-e paths are rebuilt on every call. When a
' checked helper returns False the function exits with an empty string, and any exception is
' rethrown with the function name in front of its message.
Imports Almevik.ClassEstrutura
Imports TorneRia
Imports Integracao.Sci
Imports System.xml
Imports System.Drawing
Imports Auxiliares.FuncoesGlobais

Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

#Region "Declaração de Variaveis"
    ' The prescriptions' values that StringFinalizaVenda's text names, for the sale's command.
    Private _oParReceita As New Conexao.GenericParameter
#End Region

#Region "STRING finaliza venda"

    ''' <summary>
    ''' Returns the whole command batch for the sale, or an empty string when a checked step fails.
    ''' dTroco and bSaidaTroco control the change movement, each title in strTitVda is stamped with
    ''' the new sale number and date, sCodCartao goes to the commission builder, and sPagamento is
    ''' appended last. dVlrImpTotal is ByRef and is added to, not reset, once per processed item.
    ''' sDEspecial equal to "S" (any case) opens the sequence dialog when the register has no fiscal
    ''' printer.
    ''' </summary>
    Private Function StringFinalizaVenda(ByVal dTroco As Decimal, ByVal sPagamento As String, ByVal sCodCartao As String,
                                         ByRef sMsgCompl As String, ByRef sError As String, ByRef dVlrImpTotal As Decimal,
                                         ByVal strTitVda As List(Of TB_TITULO_VENDA), ByVal bSaidaTroco As Boolean,
                                         ByVal sDEspecial As String) As String

        'Declarando variaveis para montar o comando sql
        Dim sComando As New String(String.Empty)
        ' Holds the lot command built for a trade-in row, which is appended only when it is not
        ' empty.
        Dim sCmdNota As New String(String.Empty)
        Dim sPesFis As New String(String.Empty)
        Dim sTrib As New String(String.Empty)
        Dim sTipoVenda As New String(String.Empty)
        Dim sCodHosGeral As New String(String.Empty)
        Dim sCodCartaoItem As New String(String.Empty)
        Dim sNroPedFaceis As New String(String.Empty)
        Dim sCodAlternativo As New String(String.Empty)
        Dim sIdeSeqNota As New String(String.Empty)
        Dim sCodUnidade As New String(String.Empty)
        Dim sFLG_MILHAGEM As New String(String.Empty)
        Dim iSequencia As Integer = 0
        Dim dValIcms As Decimal = 0
        Dim dValPis As Decimal = 0
        Dim dVlrLiq As Decimal = 0
        Dim dVlrUnit As Decimal = 0
        Dim dValDesconto As Decimal = 0
        Dim dValPisCofins As Decimal = 0
        Dim dPercIcms As Decimal = 0
        Dim dValCofins As Decimal = 0
        Dim dValAcrescimoCompraVenda As Decimal = 0
        Dim dValAcrServico As Decimal = 0
        Dim strLote As TB_LOTE


        ' Passed to Encomenda for each item with a registered customer; its rows become order
        ' commands after both loops.
        Dim dtLote As New DataTable
        Dim bEstoque As Boolean = False
        Dim bEcf As Boolean = False
        Dim bExecutar As Boolean = False
        Dim rowSequencial As DataRow()
        ' Created on every call but shown only in the no-printer special case; the Finally block
        ' disposes it either way.
        Dim Sequencial As TorneRia.FormSequencial = New TorneRia.FormSequencial
        Dim dValorFreteItens As Decimal
        Dim strTitVdaFinalizaVenda As TB_TITULO_VENDA = Nothing


        'Esta função é responsavel por FINALIZAR a venda, dando BAIXA no estoque  e na receita, limpando COMANDA
        'e registrando dados da VENDA
        Try
            'Inicialização de Objetos e variaveis
            StringFinalizaVenda = String.Empty
            ' Recreated here so items from an earlier call are not sent again to the note, SAT or
            ' NFC-e routines.
            _strProdutoNota = New List(Of ClassNota.Nota.NotaProduto)
            _strProdutoSat = New List(Of ClassSAT.SAT.ProdutoSat)
            _strProdutoNfcE = New List(Of ImpressoraFiscal.Nfce.ProdutoNfcE)
            ' Cleared so UpdateReceitaItem starts with no prescription parameters left over from
            ' an earlier call.
            _oParReceita.Clear()

            ' Any sale type other than "D", including an empty one, is treated as "Q".
            If _sVenda = "D" Then
                sTipoVenda = "D"
            Else
                sTipoVenda = "Q"
            End If

            'Alimentando struct de Orçamento
            If AlimentaStructOrcamento(_strOrcamento, sTipoVenda) = False Then
                ' The function value was set to empty above, so leaving here returns an empty
                ' batch to the caller.
                Exit Function
            Else
                ' The quote update is the first command of the batch, ahead of the sale insert.
                sComando = sComando & ComandoClass.UpdateOrcamentoFinaliza(_strOrcamento)
            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'Alimentando struct de vendas e montando comando sql de insert
            If AlimentaStructVenda(_sVenda, dTroco, bSaidaTroco) = False Then
                Exit Function
            Else
                ' The sale row is only inserted when the fiscal printer code is not "N", compared
                ' case-insensitively.
                If _drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper <> "N" Then
                    sComando = sComando & ComandoClass.InsertVenda(_strVenda)
                End If

                'Orçamento que não exite na venda não será criado movimento de caixa
                'Venda sem troco nao sera criado movimento de caixa
                If dTroco > 0 Then
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    'Caso exista saldo negativo será definido que será feito uma saida no caixa como sangria
                    If bSaidaTroco AndAlso Not (_strCaixa.sNRO_MOVCAIXA Is Nothing) AndAlso _strCaixa.sNRO_MOVCAIXA <> String.Empty Then
                        ' A cash movement is added only when there is positive change, bSaidaTroco
                        ' is set and the cash movement number is not empty or Nothing.
                        sComando = sComando & ComandoClass.InsertMovimentacaoCaixa(_strCaixa)
                    End If
                End If

            End If
            ' AlimentaStructVenda must already have run, because every title takes the sale's
            ' number and date from _strVenda.
            If strTitVda.Count > 0 Then
                For i As Integer = 0 To strTitVda.Count - 1
                    strTitVdaFinalizaVenda = New TB_TITULO_VENDA
                    strTitVdaFinalizaVenda = strTitVda(i)
                    strTitVdaFinalizaVenda.sDTA_HRA_VENDA = _strVenda.sDTA_HRA_VENDA
                    strTitVdaFinalizaVenda.sNRO_VENDA = _strVenda.sNRO_VENDA
                    sComando = sComando & ComandoClass.InsertTituloVenda(strTitVdaFinalizaVenda)
                Next
            End If
            If publica.oCliDataRow IsNot Nothing OrElse Not _drCgCpf Is Nothing Then

                With _strDadosVda
                    _strDadosVda = Nothing

                    .sSTS_VENDA = _strVenda.sSTS_VENDA

                    ' A CPF/CNPJ typed at checkout gives a row with flag "N"; a registered
                    ' customer gives a second row with flag "I" and the CPF field cleared, so both
                    ' rows are inserted when both are present.
                    If Not _drCgCpf Is Nothing Then
                        .sFLG_DADOS_VENDAS = "N"
                        .sNRO_CGCPF = _drCgCpf("CNPJ_CPF").TRIM
                        sComando = sComando & ComandoClass.InsertDadosVendas(_strDadosVda)
                    End If
                    If Not (publica.oCliDataRow Is Nothing) Then

                        .sNRO_CGCPF = String.Empty
                        .sFLG_DADOS_VENDAS = "I"
                        .sCOD_CLIENTE = publica.oCliDataRow("COD_CLIENTE")

                        ' The mileage flag is taken from the most specific row: a dependent's
                        ' dependent overrides a dependent, which overrides the customer.
                        sFLG_MILHAGEM = publica.oCliDataRow("FLAG_MILHAGEM").ToString.ToUpper
                        If Not publica.oDepDepDataRow Is Nothing Then
                            .sCOD_CONSUMIDOR = publica.oDepDepDataRow("COD_CONSUMIDOR")
                            sFLG_MILHAGEM = publica.oDepDepDataRow("FLAG_MILHAGEM").ToString.ToUpper
                        ElseIf Not publica.oDepDataRow Is Nothing Then
                            .sCOD_CONSUMIDOR = publica.oDepDataRow("COD_CONSUMIDOR")
                            sFLG_MILHAGEM = publica.oDepDataRow("FLAG_MILHAGEM").ToString.ToUpper
                        End If
                        sComando = sComando & ComandoClass.InsertDadosVendas(_strDadosVda)
                    End If

                    ' The gift command uses the customer and consumer codes left in _strDadosVda
                    ' and the sale's value, number, date, store and status.
                    If _bMesmoBco AndAlso sFLG_MILHAGEM = "S" Then 'SE O BANCO E O MESMO, O TEF VAI GRAVAR ESSA TABELA
                        sComando = sComando & ComandoClass.Brinde(.sCOD_CLIENTE, .sCOD_CONSUMIDOR, _strVenda.dVLR_VENDA, _
                                                              _strVenda.sNRO_VENDA, _strVenda.sDTA_HRA_VENDA, _strVenda.sCOD_LOJA, _strVenda.sSTS_VENDA)
                    End If
                End With
            End If
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'Finaliza as estruturas para notas e o comando sql de movimento e update de estoque
            sPesFis = "N"
            ' These defaults stay when there is no registered customer, or when the customer's
            ' document or UF is blank.
            sTrib = "D"
            'Colocado o trim da string para validar o proprietario

            If Not publica.oCliDataRow Is Nothing Then
                If publica.oCliDataRow("CNPJ_CPF").ToString.Trim <> String.Empty Then

                    ' More than 11 characters after trimming gives "S": a 14-digit CNPJ gives "S",
                    ' an 11-digit CPF gives "N".
                    If publica.oCliDataRow("CNPJ_CPF").trim.length > 11 Then
                        sPesFis = "S"
                    Else
                        sPesFis = "N"
                    End If

                End If

                If publica.oCliDataRow("UF").ToString.Trim <> String.Empty Then
                    ' A customer in the same UF as the company gives "D", any other UF gives "F".
                    If publica.oCliDataRow("UF").trim = Auxiliares.Publicas.drEmpresa("UF").ToString Then
                        sTrib = "D"
                    Else
                        sTrib = "F"
                    End If
                End If

            End If
            '''''''''''''COMANDO CHAMA FORMULARIO OBTENÇÃO DE NUMERO SEQUENCIAL DA NOTA PARA AUTOPEças
            dValIcms = 0
            ' The tax totals start from zero before the item loop, which passes them to
            ' AlimentaStructItemVenda for each row.
            dValPis = 0
            dValCofins = 0

            If _drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper = "N" Then

                ' The sequence dialog opens only for a register with code "N" and sDEspecial "S",
                ' with the customer's supplier code filled in when there is one.
                If sDEspecial.ToUpper = "S" Then
                    Sequencial._sNroPedido = _strVenda.sNRO_VENDA
                    Sequencial._ProdGrid = ProdutoDataGridView
                    Sequencial._bCheck = True

                    If Not publica.oCliDataRow Is Nothing Then
                        If publica.oCliDataRow("COD_FORNECEDOR").ToString <> String.Empty Then
                            Sequencial._sCodFor = publica.oCliDataRow("COD_FORNECEDOR").ToString
                        End If
                    End If

                    'Caso seja definido que não tem um cod de fornecedor padrão será solicitado ao operador qualfiornecedor
                    Sequencial.ShowDialog(Me)
                End If
            End If

            ' Freight is passed on to the note items only when the quote has a carrier description
            ' and a positive freight value; otherwise zero is passed.
            If _strOrcamento.sDSC_ECOMMERCE_TRANSPORTADORA <> String.Empty AndAlso CDec(_strOrcamento.dVLR_FRETE) > 0 Then
                dValorFreteItens = _strOrcamento.dVLR_FRETE
            Else
                dValorFreteItens = 0
            End If

            'Criando for para montar as strings
            For i As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                Dim Row As DataGridViewRow = ProdutoDataGridView.Rows(i)

                ' bExecutar is True for the last row, or when every later row has "C" in column 7.
                ' Example: with rows A, B and C where only C is "C", B gets True and A gets False.
                ' This flags the last item that is actually processed for AlimentaStructItemVenda
                ' and DistribuirServicoProduto.
                bExecutar = (i = (ProdutoDataGridView.Rows.Count - 1))

                If Not bExecutar Then
                    For ii As Integer = i + 1 To ProdutoDataGridView.RowCount - 1
                        If ProdutoDataGridView.Rows(ii).Cells(7).Value = "C" Then
                            bExecutar = True
                        Else
                            bExecutar = False
                            Exit For
                        End If
                    Next
                End If

                ' A row is fully processed only when column 14 is not blank, is above zero, and
                ' column 7 is not "C" in any case. Other rows only get their quote item backup
                ' updated.
                If Not (Convert.ToString(Row.Cells(14).Value) = String.Empty) AndAlso Convert.ToDecimal(Row.Cells(14).Value) > 0 AndAlso Not Row.Cells(7).Value.ToString.ToUpper = "C" Then


                    'Armazena itens de controle no orçamento caso seja uma transferencia entre lojas
                    If FuncoesClass.AlimentaStructItemOrcamento(i, ProdutoDataGridView, _strOrcamento, _strItensOrc,
                                                   _strPbmAut) = False Then Exit Function

                    'Alimenta itens da movimentação
                    If AlimentaStructItemVenda(i, ProdutoDataGridView, sTrib, sPesFis, False,
                                           dValIcms, dValPis, dValCofins, bExecutar) = False Then Exit Function
                    'Alimentando  Itens de receita
                    If FuncoesClass.AlimentaStructItemReceita(i, ProdutoDataGridView, _strItensOrc, _strItensRec) _
                        = False Then Exit Function

                    'Alimentando itens de controlados
                    If AlimentaStructItemControlado(i, ProdutoDataGridView) = False Then Exit Function

                    ' The two accumulators are passed on every call and are shared by this loop
                    ' and the trade-in loop below.
                    DistribuirServicoProduto(_strItensMov, dValAcrescimoCompraVenda, dValAcrServico,
                                             bExecutar)


                    'Se tabela de preço diferenciada ja está alimentada, aqui consultamos a ultima linha com desconto preenchido
                    If sCodHosGeral = String.Empty OrElse sCodCartaoItem = String.Empty Then

                        ' Both codes are overwritten from each row until neither is empty, and
                        ' after that they keep their values.
                        sCodCartaoItem = Row.Cells(45).Value.trim
                        sCodHosGeral = Row.Cells(44).Value.trim


                    End If


                    ' Columns 41 to 43 hold percentages applied to the item's net value. For
                    ' example, a net value of 50 and 1.65 in column 41 give 0.825. After the loop
                    ' these variables hold only the last processed row's values, which go into the
                    ' "4" message.
                    dVlrUnit = _strItensMov.dVLR_LIQUIDO * Row.Cells(41).Value / 100
                    dVlrLiq = _strItensMov.dVLR_LIQUIDO * Row.Cells(42).Value / 100
                    dValDesconto = _strItensMov.dVLR_LIQUIDO * Row.Cells(43).Value / 100
                    dValPisCofins = dVlrUnit + dVlrLiq + dValDesconto
                    dVlrImpTotal = dVlrImpTotal + dValPisCofins

                    'Alimentando struct de lote, caso exista um lote escolhido
                    strLote = New TB_LOTE
                    ' The lot data comes from the row's cells, so it may be empty when no lot was
                    ' chosen.
                    strLote.sCOD_LOJA = Almevik.ProPublicas.sCodLoja
                    strLote.sNRO_LOTE = Convert.ToString(Row.Cells(74).Value).Trim
                    strLote.sDTA_FABRICACAO = Convert.ToString(Row.Cells(76).Value).Trim
                    strLote.sDTA_VENCIMENTO = Convert.ToString(Row.Cells(75).Value).Trim
                    strLote.sCOD_PRODUTO = Convert.ToString(Row.Cells(2).Value).Trim
                    strLote.sNRO_MOVIMENTACAO = Convert.ToString(Row.Cells(108).Value).Trim
                    strLote.sDTA_MOVIMENTACAO = Convert.ToString(Row.Cells(109).Value).Trim

                    'Devemos mudar e colocar a informação BAIXA DE ESTOQUE vindo do orçamento
                    If _strOrcamento.sFLG_BAIXA_ESTOQUE Is Nothing Then _strOrcamento.sFLG_BAIXA_ESTOQUE = String.Empty
                    If _bManual = False AndAlso _strOrcamento.sFLG_BAIXA_ESTOQUE.ToString.ToUpper <> "N" Then
                        ' Each lot command gets a tag of "V" plus the row index, for example "V3"
                        ' for row 3. It is built only when the sale is not manual and the quote's
                        ' stock flag is not "N".
                        sComando = sComando & StringLote(_strItensMov.dQTD_PEDIDO, strLote,
                                                     _strItensMov.sFLG_OPERACAO, "V" & i)
                    End If

                    'Aplica os dados de movimentação no lote
                    If Convert.ToString(Row.Cells(74).Value).Trim = String.Empty AndAlso strLote.sNRO_LOTE <> String.Empty Then
                        _strItensMov.sNRO_LOTE = strLote.sNRO_LOTE
                        _strItensOrc.sNRO_LOTE = strLote.sNRO_LOTE
                        _strItensOrc.sDTA_FABRICACAO = strLote.sDTA_FABRICACAO
                        _strItensOrc.sDTA_VENCIMENTO = strLote.sDTA_VENCIMENTO

                        _strItensCtrl.sNRO_LOTE = strLote.sNRO_LOTE
                    End If

                    ' The fiscal item lists are filled only when _bEcf is False. A printer code
                    ' other than "N", "0" or "M" leaves bEcf as the previous row set it, and bEcf
                    ' starts as False.
                    If Not _bEcf Then
                        Select Case _drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper
                            Case "N"

                                ' When the sequence dialog was not used, or Sequencial._bF9 is
                                ' set, the four sequence fields are cleared so no values carry
                                ' over from an earlier row.
                                If sDEspecial.ToUpper = "S" AndAlso Not Sequencial._bF9 Then

                                    ' The dialog's table is filtered by product code and the
                                    ' column 23 value, both quoted into the filter text, and only
                                    ' the first match is used.
                                    rowSequencial = Sequencial._dtSeq.Select("COD_PRODUTO = '" & Row.Cells(2).Value & "' AND " &
                                                                             "IDE_SEQFIS = '" & Row.Cells(23).Value & "'")


                                    If Not (rowSequencial Is Nothing) AndAlso rowSequencial.Count > 0 Then
                                        'Se sequencial.bf9 for false significa que o operador escolheu um sequencial

                                        sNroPedFaceis = rowSequencial(0).Item("NRO_PEDIDO").ToString
                                        sCodAlternativo = rowSequencial(0).Item("COD_ALTERNATIVO").ToString
                                        sIdeSeqNota = rowSequencial(0).Item("IDE_SEQNOTA").ToString
                                        sCodUnidade = rowSequencial(0).Item("COD_UNIDADE").ToString
                                        ' The screen order number is taken from the match only
                                        ' when the quote has none yet and the match's value is not
                                        ' blank.
                                        If (_strOrcamento.sNRO_PEDIDO_TELA Is Nothing OrElse _strOrcamento.sNRO_PEDIDO_TELA = String.Empty) _
                                            AndAlso rowSequencial(0).Item("NRO_PEDIDO_TELA").ToString.Trim <> String.Empty Then
                                            _strOrcamento.sNRO_PEDIDO_TELA = rowSequencial(0).Item("NRO_PEDIDO_TELA").ToString
                                        End If
                                    End If

                                Else
                                    sNroPedFaceis = String.Empty
                                    sCodAlternativo = String.Empty
                                    sIdeSeqNota = String.Empty
                                    sCodUnidade = String.Empty
                                End If

                                bEcf = AlimentaProdutosNota(Row.Cells(1).Value, dValorFreteItens, sNroPedFaceis, sCodAlternativo, sIdeSeqNota, sCodUnidade)

                            Case "0"
                                ' A blank ICMS cell counts as 0 percent.
                                If Row.Cells(21).Value Is Nothing OrElse Convert.ToString(Row.Cells(21).Value).Trim = String.Empty Then
                                    dPercIcms = 0
                                Else
                                    dPercIcms = Convert.ToDecimal(Row.Cells(21).Value)
                                End If

                                ' For printer code "0", a terminal flag of "S" sends the item to
                                ' the SAT list, and any other flag sends it to the NFC-e list.
                                If _drCaixa("FLG_TIPO_TERMINAL").ToString.Trim.ToUpper = "S" Then

                                    bEcf = AlimentaProdutosSat(dValPisCofins,
                                                           Convert.ToString(Row.Cells(53).Value).Trim, dPercIcms)

                                Else
                                    bEcf = AlimentaProdutosNfcE(
                                        Convert.ToString(Row.Cells(53).Value).Trim, dPercIcms)
                                End If


                            Case "M"
                                bEcf = True
                        End Select

                        ' A failed fiscal fill stops the whole batch and returns an empty string.
                        If Not bEcf Then Exit Function
                    End If

                    'Alimentando Movimentação só com os itens ja distribuidos

                    'Devemos mudar e colocar a informação BAIXA DE ESTOQUE vindo do orçamento
                    If _strOrcamento.sFLG_BAIXA_ESTOQUE Is Nothing Then _strOrcamento.sFLG_BAIXA_ESTOQUE = String.Empty
                    ' Stock is moved unless the sale is manual or the quote's stock flag is "N". A
                    ' Nothing flag is first turned into an empty string, which counts as moving
                    ' stock.
                    bEstoque = If(_bManual = True, False, If(_strOrcamento.sFLG_BAIXA_ESTOQUE.ToString.ToUpper <> "N",
                                                             True, False))

                    If _strItensMov.sFLG_KIT = "S" Then
                        sComando = sComando & ProdutoKit(_strItensMov.sCOD_PRODUTO, _strItensMov.dQTD_PEDIDO, _
                                                         _strItensMov.sFLG_OPERACAO, sTrib, sPesFis, iSequencia)
                        ' For kits, ProdutoKit adds the component commands, and the company's
                        ' FLG_KIT decides stock movement for the kit line instead of the quote
                        ' flag.
                        bEstoque = Trim(Auxiliares.Publicas.drEmpresa("FLG_KIT").ToString.ToUpper) <> "N"
                    End If

                    sComando = sComando & ComandoClass.InsertItemMovimentacao(_strItensMov, iSequencia, bEstoque)

                    If bEstoque Then
                        ' The stock update and the auxiliary product row are emitted only together
                        ' with a stock-moving item movement.
                        sComando = sComando & ComandoClass.UpdateEstoque(_strItensMov.dQTD_PEDIDO,
                                                                         _strItensMov.sCOD_PRODUTO, _
                                                                         _strItensMov.sFLG_OPERACAO, _strVenda.sDTA_HRA_VENDA)

                        'Alimentar tabela de produtos auxiliares
                        sComando = sComando & ComandoClass.ProdutoAuxiliar(_strItensMov.sCOD_LOJA, _strItensMov.sCOD_PRODUTO,
                                                                           _strItensMov.sDSC_CEST, _strItensMov.sDSC_CLASSIFICACAO,
                                                                           _strItensMov.dQTD_PEDIDO)
                    End If

                    sComando = sComando & ComandoClass.UpdateOrcamentoItem(_strItensOrc)
                    sComando = sComando & ComandoClass.UpdateReceitaItem(_strItensRec, _oParReceita)
                    ' A controlled-item row is added only when the controlled structure has a
                    ' prescription date.
                    If _strItensCtrl.sDTA_RECEITA <> String.Empty Then
                        sComando = sComando & ComandoClass.InsertItemControlado(_strItensCtrl)
                    End If
                    'FAZ OS INSERTS DE ENCOMENDAS SE QUANDHO FAZEMOS ATRIBUINDO A ENCOMENDAS

                    If Not (publica.oCliDataRow Is Nothing) AndAlso _strItensMov.dQTD_PEDIDO > 0 Then
                        Encomenda(i, dtLote)
                    End If

                    'Alimenta itens da COMISSAO
                    sComando = sComando & Comissao(i, _strDadosVda.sCOD_CLIENTE, sCodCartao)
                Else

                    'Armazena itens de controle no orçamento caso seja uma transferencia entre lojas
                    FuncoesClass.AlimentaStructItemOrcamento(i, ProdutoDataGridView, _strOrcamento,
                                                _strItensOrc, _strPbmAut)
                    'Alimentando backup dos itens do orçamento
                    sComando = sComando & ComandoClass.UpdateOrcamentoItem(_strItensOrc)
                End If

            Next

            'Alimenta msg geral- alimentação de borderos
            FuncoesClass.MsgGeralPromocional("0", _drCaixa, _drVendedor, _strOrcamento.sNRO_ORCAMENTO, "F")
            ' A manual note number adds a type "10" message and refreshes the progress label
            ' first.
            If _sManual <> String.Empty Then
                _oMsg.lblMSG.Text = "Menssagem Nota Manual..."
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                FuncoesClass.MsgGeralPromocional("10", Nothing, Nothing, _sManual, "F")
            End If
            ' The type "4" message packs four values separated by ';', for example
            ' "0.825;1.2;H1;C1".
            FuncoesClass.MsgGeralPromocional("4", Nothing, Nothing, dVlrUnit.ToString & ";" & dVlrLiq.ToString & ";" &
                        sCodHosGeral & ";" & sCodCartaoItem, "F")

            'LIMPA VARIAVEL DE DESCONTOS
            _dPDescCaixa = 0
            ' Both checkout discount fields are zeroed so the next sale starts without them.
            _dVDescCaixa = 0

            If _strOrcamento.dVLR_TROCA < 0 Then
                ' A negative trade value is made positive, so -30 becomes 30.
                _strOrcamento.dVLR_TROCA = _strOrcamento.dVLR_TROCA * -1
            End If

            'Se houver troca deve gerar movimentação de caixa e gerenciamento do item de troca
            If _strOrcamento.dVLR_TROCA > 0 Then

                ' The trade grid is loaded only when it has no columns or no rows.
                If _dgvTroca.ColumnCount = 0 OrElse _dgvTroca.Rows.Count = 0 Then
                    VerificaTroca(_strVenda.sNRO_VENDA, _strVenda.sDTA_HRA_VENDA,
                                  _strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sDTA_ORCAMENTO, _dgvTroca)
                End If

                If _dgvTroca.Rows.Count > 0 Then
                    ' dValCofins is reset before the trade loop, which passes it to
                    ' AlimentaStructItemVenda.
                    dValCofins = 0
                    For i As Integer = 0 To _dgvTroca.Rows.Count - 1
                        ' Trade rows with Nothing or DBNull in column 2 are skipped.
                        If Not (_dgvTroca.Rows(i).Cells(2).Value Is Nothing) AndAlso Not (_dgvTroca.Rows(i).Cells(2).Value Is DBNull.Value) Then
                            'Alimenta itens da movimentação
                            bExecutar = (i = (_dgvTroca.Rows.Count - 1))
                            ' Trade rows are passed with empty sTrib and sPesFis and with True for
                            ' the trade argument.
                            If AlimentaStructItemVenda(i, _dgvTroca, String.Empty, String.Empty, True,
                                                       0, 0, dValCofins, bExecutar) = False Then Exit Function

                            'Armazena itens de controle no orçamento caso seja uma transferencia entre lojas
                            If FuncoesClass.AlimentaStructItemOrcamento(i, _dgvTroca, _strOrcamento, _strItensOrc,
                                                       _strPbmAut) = False Then Exit Function

                            DistribuirServicoProduto(_strItensMov, dValAcrescimoCompraVenda, dValAcrServico, i = (_dgvTroca.Rows.Count - 1))

                            If Not _strItensMov.sNRO_LOTE = String.Empty Then

                                strLote = New TB_LOTE
                                strLote.sNRO_LOTE = _strItensMov.sNRO_LOTE
                                strLote.sCOD_PRODUTO = _strItensMov.sCOD_PRODUTO
                                strLote.sCOD_LOJA = Almevik.ProPublicas.sCodLoja

                                strLote.sNRO_MOVIMENTACAO = Convert.ToString(_dgvTroca.Rows(i).Cells(108).Value).Trim
                                strLote.sDTA_MOVIMENTACAO = Convert.ToString(_dgvTroca.Rows(i).Cells(109).Value).Trim

                                'Devemos mudar e colocar a informação BAIXA DE ESTOQUE vindo do orçamento
                                If _strOrcamento.sFLG_BAIXA_ESTOQUE Is Nothing Then _strOrcamento.sFLG_BAIXA_ESTOQUE = String.Empty
                                If _bManual = False AndAlso _strOrcamento.sFLG_BAIXA_ESTOQUE.ToString.ToUpper <> "N" Then
                                    ' The returned quantity goes back as a negative amount with
                                    ' operation "E" and a tag of "T" plus the row index.
                                    sCmdNota = StringLote(-_strItensMov.dQTD_PEDIDO, strLote, "E", "T" & i)
                                End If

                                ' When no lot command was built, the movement's lot number is
                                ' cleared so the movement does not point to a lot that was not
                                ' touched.
                                If sCmdNota = String.Empty Then
                                    _strItensMov.sNRO_LOTE = String.Empty
                                Else
                                    sComando = sComando & sCmdNota
                                End If
                            End If

                            'Se esta inserindo lote é porque movimenta estoque
                            If _strOrcamento.sFLG_BAIXA_ESTOQUE Is Nothing Then _strOrcamento.sFLG_BAIXA_ESTOQUE = String.Empty
                            ' The stock argument here uses the same manual and stock-flag rule as
                            ' the update below.
                            sComando = sComando & ComandoClass.InsertItemMovimentacao(_strItensMov, iSequencia,
                                                                                      _bManual = False AndAlso _strOrcamento.sFLG_BAIXA_ESTOQUE.ToString.ToUpper <> "N")

                            'Devemos mudar e colocar a informação BAIXA DE ESTOQUE vindo do orçamento
                            If _strOrcamento.sFLG_BAIXA_ESTOQUE Is Nothing Then _strOrcamento.sFLG_BAIXA_ESTOQUE = String.Empty
                            If _bManual = False AndAlso _strOrcamento.sFLG_BAIXA_ESTOQUE.ToString.ToUpper <> "N" Then
                                ' Stock is returned as a negative quantity with operation "E" and
                                ' an empty date.
                                sComando = sComando & ComandoClass.UpdateEstoque(-_strItensMov.dQTD_PEDIDO,
                                                                                 _strItensMov.sCOD_PRODUTO,
                                                                                 "E", String.Empty)
                            End If

                            'atualiza o status da troca como finalizada
                            sComando = sComando & ComandoClass.UpdateAlteraStatusTROCA(_strItensOrc.sNRO_TROCA, _strItensOrc.sCOD_LOJA,
                                                                  _strItensOrc.sCOD_PRODUTO, i)
                            'Alimentando backup dos itens do orçamento
                            sComando = sComando & ComandoClass.UpdateOrcamentoItem(_strItensOrc)
                        End If
                    Next
                End If
            End If

            ' One order command is built for each row that Encomenda added, using that row's
            ' product, quantity and unit value.
            If dtLote.Rows.Count > 0 Then

                For i As Integer = 0 To dtLote.Rows.Count - 1
                    Dim Row As DataRow = dtLote.Rows(i)

                    sComando = sComando & AlimentaStructEncomenda(_strDadosVda.sCOD_CLIENTE, _strDadosVda.sCOD_CONSUMIDOR,
                                                          Row("COD_PRODUTO"), Row("QTD_PEDIDO"), Row("VLR_UNITARIO"))

                Next
            End If

            'Prepara update de entrega
            sComando = sComando & ComandoClass.UpdateEntregas(_strEntrega, _strOrcamento)
            ' The comanda is cleared after the delivery update, and the payment text supplied by
            ' the caller is appended last.
            sComando = sComando & ComandoClass.LimpaComanda()

            sComando = sComando & sPagamento

            StringFinalizaVenda = sComando

        Catch ex As Exception
            ' The original message is kept, with the function name added in front.
            Throw New Exception("StringFinalizaVenda - " & vbNewLine & ex.Message)
        Finally
            ' Disposed on every exit path, including the early Exit Function returns and
            ' exceptions.
            Sequencial.Dispose()
        End Try
    End Function

#End Region

End Class
