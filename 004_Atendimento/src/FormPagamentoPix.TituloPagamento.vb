' Turns one payment row of the sale into financial title records and appends the text that
' ComandoClass.InsertTituloFinanceiro returns for each title to the caller's sSql, branching on
' COD_MEIO_PAGAMENTO for card, cheque, crediário, TEF and "Outros". Card, TEF and "Outros" entries
' are read from the head of _dtCartao, _lstTEFTIT and _dtPbm and then removed, so each call
' consumes one entry and the caller must call once per payment, in the order those entries were
' queued. Crediário titles come from the first of four sources that has data, and each one is also
' recorded in _strTitCrediario, _strTitVda and the _dtBoleto table. The ByRef iSeq carries the
' title sequence from one call to the next, and nothing is built while _bAtendimento is True.
Imports System.Data.SqlClient
Imports ClassPrint
Imports Auxiliares
Imports Auxiliares.Publicas
Imports PBM
Imports Boleto
Imports Almevik
Imports Almevik.ClassEstrutura
Imports TorneRia
Imports ClassSAT
Imports Integracao
Imports Atendimento.Venda
Imports ImpressoraFiscal
Imports Atendimento.VendaPBM
Imports ClassNota
Imports Atendimento.DadosRecibo
Imports GeraPaf
Imports PDVVUF
Imports clsBalanca
Imports ZenreRa
Imports Atendimento.Carrinho
Imports Atendimento.ModuloApoio
Imports Quitacao
Imports Atendimento.PagamentoQR

Partial Public Class FormPagamentoPix
    Inherits System.Windows.Forms.Form

#Region "Grava Pagamento Cartão"

    ''' <summary>
    ''' Returns True whenever it finishes. Any failure, including a bad conversion of a table cell,
    ''' reaches the caller as a new Exception whose message starts with "Erro TituloPagamento". sSql
    ''' is only appended to, never cleared. iSeq leaves the method holding the last sequence passed
    ''' to InsertTituloFinanceiro, or unchanged when no loop advances it.
    ''' </summary>
    Private Function TituloPagamento(ByVal drPag As DataRow, ByRef sSql As String, ByRef iSeq As Integer) As Boolean
        Dim sRetorno As Boolean = False
        Dim sAux As String = String.Empty
        Dim oData As New Auxiliares.Data
        Dim iContadorCrediario As Integer = 0
        Dim iCont = 0
        Dim iPeriodo As Integer = 0
        Dim dVlrParcela As Decimal = 0
        Dim dVlrUltParcela As Decimal = 0
        Dim dVlrFinal As Decimal = 0
        Dim dTmpData As Date = Nothing
        Dim dTmpDataUltima As Date = Nothing
        ' Link between the sale and a title, filled alongside each crediário installment and added
        ' to _strTitVda.
        Dim _strTitVenda As TB_TITULO_VENDA = Nothing

        Try
            ' _strTitPagamento is a form field. The card, TEF and "Outros" cases do not clear it
            ' themselves, so clearing it here keeps them from starting with the previous call's
            ' values. _strTitCrediario is recreated, so it lists only the crediário titles made by
            ' this call, while _strTitVda and _dtBoleto keep growing across calls.
            _strTitPagamento = Nothing
            _strTitCrediario = New List(Of TB_TITULO_FINANCEIRO)
            ' With _bAtendimento True the method skips everything, leaves sSql and iSeq untouched
            ' and still returns True.
            If Not _bAtendimento Then
                Select Case drPag("COD_MEIO_PAGAMENTO")
                    Case MeioPagamento.Cartao
                        ' Only the first row of _dtCartao is read. Cells are trimmed through late
                        ' binding, so a DBNull or a non-numeric text in a numeric column throws,
                        ' and the Catch rewraps the error.
                        _strTitPagamento.dVLR_DESCONTO = _dtCartao.Rows(0).Item("VLR_DESCONTO").trim()
                        _strTitPagamento.dVLR_TITULO = _dtCartao.Rows(0).Item("VLR_CARTAO").trim()
                        _strTitPagamento.sCOD_BANCO = _dtCartao.Rows(0).Item("COD_CARTAO").trim()
                        _strTitPagamento.sDSC_CARTAO = objSTR.PadL(_dtCartao.Rows(0).Item("DSC_CARTAO").ToString(), 15, " "c).Trim()
                        _strTitPagamento.sNRO_DOCUMENTO = _dtCartao.Rows(0).Item("NRO_CARTAO").trim()
                        _strTitPagamento.iNRO_PARCELA = _dtCartao.Rows(0).Item("QTD_PARCELA").trim()
                        _strTitPagamento.sNRO_AUTORIZACAO = _dtCartao.Rows(0).Item("NRO_AUTORIZA").ToString.Trim
                        ' Due date rule: a non-blank DTA_CARTAO is converted with CToS, and if
                        ' that yields an empty string the raw trimmed text is stored as is. A
                        ' blank DTA_CARTAO falls back to the company billing date in drEmpresa.
                        If _dtCartao.Rows(0).Item("DTA_CARTAO").trim() <> String.Empty Then
                            _strTitPagamento.sDTA_VENCIMENTO = oData.CToS(_dtCartao.Rows(0).Item("DTA_CARTAO").trim())
                            If _strTitPagamento.sDTA_VENCIMENTO = String.Empty Then
                                _strTitPagamento.sDTA_VENCIMENTO = _dtCartao.Rows(0).Item("DTA_CARTAO").trim()
                            End If
                        Else
                            _strTitPagamento.sDTA_VENCIMENTO = oData.DToS(drEmpresa("DTA_FATURAMENTO"))
                        End If
                        ' The card title takes the current iSeq unchanged, counts as installment 1
                        ' and uses NRO_DIAPRC as its period.
                        _strTitPagamento.iIDE_SEQFIS = iSeq
                        _strTitPagamento.iNRO_PARCELA_ATUAL = 1
                        _strTitPagamento.iNRO_PERIODO = _dtCartao.Rows(0).Item("NRO_DIAPRC").trim()
                        _strTitPagamento.sCOD_ESTADO_TITULO = "T"
                        _strTitPagamento.sFLG_CTA = "R"
                        _strTitPagamento.sFLG_DATA_FIXA = "N"
                        _strTitPagamento.sFLG_SERVICO = "CA"
                        _strTitPagamento.sFLG_TITULO_FINANCEIRO = "A"
                        _strTitPagamento.sCOD_CAIXA = _drCaixa("COD_USUARIO_SISTEMA")
                        ' Emission and title dates join the company's DTA_FATURAMENTO with the
                        ' current clock time, separated by Chr(32). The date part therefore
                        ' follows the business day set in drEmpresa even when the calendar day
                        ' differs.
                        _strTitPagamento.sDTA_EMISSAO = oData.DToS(drEmpresa("DTA_FATURAMENTO")) & Chr(32) & oData.DToHS(Date.Now)
                        _strTitPagamento.sDTA_TITULO_FINANCEIRO = oData.DToS(drEmpresa("DTA_FATURAMENTO")) & Chr(32) & oData.DToHS(Date.Now)

                        ' Deleting row 0 after reading it lets the next card payment find its own
                        ' entry at index 0. ADO.NET removes a row in the Added state outright, but
                        ' an accepted row stays in Rows, marked Deleted.
                        _dtCartao.Rows(0).Delete()
                        ' _sCarAut = "S" records the card title as already settled: status "Q",
                        ' with the paid value and payment date copied from the title value and
                        ' title date. Any other value leaves it open as "A".
                        If _sCarAut = "S" Then
                            _strTitPagamento.sSTS_TITULO_FINANCEIRO = "Q"
                            _strTitPagamento.dVLR_PAGAMENTO = _strTitPagamento.dVLR_TITULO
                            _strTitPagamento.sDTA_PAGAMENTO = _strTitPagamento.sDTA_TITULO_FINANCEIRO
                        Else
                            _strTitPagamento.sSTS_TITULO_FINANCEIRO = "A"
                        End If

                        sAux = ComandoClass.InsertTituloFinanceiro(_strTitPagamento, iSeq)

                    Case MeioPagamento.Cheque

                        ' Each cheque row becomes one title. Every title carries the row count as
                        ' its number of installments and its 1-based position as the current
                        ' installment, so three cheques become installments 1, 2 and 3 of 3. An
                        ' empty _dtCheque produces no title and adds nothing to sSql.
                        For iC As Integer = 0 To _dtCheque.Rows.Count - 1
                            _strTitPagamento = Nothing
                            _strTitPagamento.dVLR_TITULO = _dtCheque.Rows(iC).Item("VLR_CHEQUE").trim()
                            _strTitPagamento.sCOD_BANCO = _dtCheque.Rows(iC).Item("COD_BANCO").trim()
                            _strTitPagamento.sNRO_CGCPF = _dtCheque.Rows(iC).Item("NRO_CPFCNPJ").trim()

                            _strTitPagamento.iNRO_PARCELA = _dtCheque.Rows.Count
                            _strTitPagamento.sNRO_AGENCIA = _dtCheque.Rows(iC).Item("NRO_AGENCIA").trim()
                            _strTitPagamento.sNRO_CHEQUE = _dtCheque.Rows(iC).Item("NRO_CHEQUE").trim()
                            ' DTA_CHEQUE goes through CToS without the raw-text fallback that the
                            ' card branch uses.
                            _strTitPagamento.sDTA_VENCIMENTO = oData.CToS(_dtCheque.Rows(iC).Item("DTA_CHEQUE").trim())
                            _strTitPagamento.iIDE_SEQFIS = iSeq
                            _strTitPagamento.iNRO_PARCELA_ATUAL = iC + 1
                            _strTitPagamento.iNRO_PERIODO = 0
                            _strTitPagamento.sCOD_CAIXA = _drCaixa("COD_USUARIO_SISTEMA")
                            _strTitPagamento.sCOD_ESTADO_TITULO = "T"
                            ' The cheque title is tied to the COD_CLIENTE of its own row, not to
                            ' the client in publica.oCliDataRow that the crediário titles use.
                            _strTitPagamento.sCOD_RELACIONADO = _dtCheque.Rows(iC).Item("COD_CLIENTE").ToString.Trim

                            _strTitPagamento.sFLG_CTA = "R"
                            _strTitPagamento.sFLG_DATA_FIXA = "N"
                            _strTitPagamento.sFLG_SERVICO = "CH"
                            _strTitPagamento.sFLG_TITULO_FINANCEIRO = "H"
                            _strTitPagamento.sDTA_EMISSAO = oData.DToS(drEmpresa("DTA_FATURAMENTO")) & Chr(32) & oData.DToHS(Date.Now)
                            _strTitPagamento.sDTA_TITULO_FINANCEIRO = oData.DToS(drEmpresa("DTA_FATURAMENTO")) & Chr(32) & oData.DToHS(Date.Now)
                            ' A cheque dated on or before the billing date counts as paid on
                            ' emission: status "Q", payment date equal to the emission timestamp
                            ' and paid value equal to the face value. A later date leaves it open
                            ' as "A". With billing on the 10th, a cheque for the 10th is settled
                            ' and one for the 20th stays open.
                            If oData.SToDT(_strTitPagamento.sDTA_VENCIMENTO) <= drEmpresa("DTA_FATURAMENTO") Then
                                _strTitPagamento.sDTA_PAGAMENTO = _strTitPagamento.sDTA_EMISSAO
                                _strTitPagamento.sSTS_TITULO_FINANCEIRO = "Q"
                                _strTitPagamento.dVLR_PAGAMENTO = _strTitPagamento.dVLR_TITULO
                            Else
                                _strTitPagamento.sSTS_TITULO_FINANCEIRO = "A"
                            End If
                            ' Before each insert iSeq grows by the loop index, not by 1. Starting
                            ' from 5, three cheques get 5, 6 and 8, and iSeq ends at 8 for the
                            ' caller.
                            iSeq = iSeq + iC
                            sAux &= ComandoClass.InsertTituloFinanceiro(_strTitPagamento, iSeq)
                        Next
                    Case MeioPagamento.Crediario
                        ' iTipoOpe = 1 builds a single crediário title for the whole VLR_PAGAMENTO
                        ' of drPag. It has estado "S" instead of "T", no due date, and is
                        ' installment 1 of 1. Its document and title number is the sale number
                        ' followed by the padded installment 1. It adds nothing to
                        ' _strTitCrediario, _dtBoleto or _strTitVda.
                        If _strPgto.iTipoOpe = 1 Then
                            _strTitPagamento = Nothing
                            _strTitPagamento.dVLR_TITULO = CDec(drPag("VLR_PAGAMENTO"))
                            ' Every crediário title reads COD_CLIENTE from publica.oCliDataRow, so
                            ' a client row must be present. Without it the access throws and the
                            ' Catch rewraps the error.
                            _strTitPagamento.sCOD_RELACIONADO = publica.oCliDataRow("COD_CLIENTE")
                            _strTitPagamento.sCOD_LOJA = ProPublicas.sCodLoja
                            _strTitPagamento.sDTA_EMISSAO = _oData.DToS(drEmpresa("DTA_FATURAMENTO")) & Chr(32) & _oData.DToHS(Date.Now)
                            _strTitPagamento.sDTA_TITULO_FINANCEIRO = _oData.DToS(drEmpresa("DTA_FATURAMENTO")) & Chr(32) & _oData.DToHS(Date.Now)
                            _strTitPagamento.sCOD_CAIXA = _drCaixa("COD_USUARIO_SISTEMA")
                            _strTitPagamento.sSTS_TITULO_FINANCEIRO = "A"
                            _strTitPagamento.sCOD_ESTADO_TITULO = "S"
                            _strTitPagamento.sFLG_CTA = "R"
                            _strTitPagamento.sFLG_DATA_FIXA = "N"
                            _strTitPagamento.sFLG_SERVICO = "RE"
                            _strTitPagamento.sFLG_TITULO_FINANCEIRO = "C"
                            _strTitPagamento.iNRO_PARCELA = 1
                            _strTitPagamento.iNRO_PARCELA_ATUAL = 1
                            _strTitPagamento.iNRO_PERIODO = 0
                            ' Here iIDE_SEQFIS holds the installment number, 1, while the sequence
                            ' passed to InsertTituloFinanceiro is still the caller's iSeq.
                            _strTitPagamento.iIDE_SEQFIS = _strTitPagamento.iNRO_PARCELA_ATUAL
                            _strTitPagamento.sCOD_TIPO_DOCUMENTO = "PA"
                            _strTitPagamento.sNRO_DOCUMENTO = _strPgto.sNroVenda & objSTR.PadL(_strTitPagamento.iNRO_PARCELA_ATUAL, 2, "0"c)
                            _strTitPagamento.sNRO_TITULO_FINANCEIRO = _strTitPagamento.sNRO_DOCUMENTO

                            sAux = ComandoClass.InsertTituloFinanceiro(_strTitPagamento, iSeq)

                        Else
                            ' When the sale number is not an integer, a boleto number is drawn
                            ' from the "BOLETO"/"CAIXA SEQUENCIA" setting. The value is read ("R")
                            ' and replaced by 1 if it is not numeric, the next value is written
                            ' back ("W"), and the value read is prefixed with "1". For a stored 41
                            ' the setting becomes 42 and _sNroBoleto becomes "141".
                            If Not objAUX.TestNumeroInt(_strPgto.sNroVenda) Then
                                Call ProPublicas.Configuracao(Me, "BOLETO", "CAIXA SEQUENCIA", _sNroBoleto, ProPublicas.ConfiguracaoEnum.SISTEMA_PDV_EMPRESA, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SqlClient, "R")
                                If Not objAUX.TestNumeroInt(_sNroBoleto) Then _sNroBoleto = 1
                                Call ProPublicas.Configuracao(Me, "BOLETO", "CAIXA SEQUENCIA", Convert.ToInt32(_sNroBoleto) + 1, ProPublicas.ConfiguracaoEnum.SISTEMA_PDV_EMPRESA, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SqlClient, "W")
                                _sNroBoleto = "1" & _sNroBoleto
                            End If

                            ' The four columns are added only when the table has none, so later
                            ' calls reuse the same layout. Each crediário installment below adds
                            ' one row with its installment number, value, due date and title
                            ' number.
                            If _dtBoleto.Columns.Count = 0 Then
                                _dtBoleto.Columns.Add("QTD_PARCELA")
                                _dtBoleto.Columns.Add("VLR_TITULO")
                                _dtBoleto.Columns.Add("DTA_VENCIMENTO")
                                _dtBoleto.Columns.Add("NRO_TITULO")
                            End If

                            ' The crediário sources are tried in this order, and only the first
                            ' one with data is used: the oFatura invoice list, _drCrediario, the
                            ' first row of _dtCred, then the rows of oCrediarioAuxiliar. When none
                            ' has data, no title is made.
                            If Not oFatura Is Nothing AndAlso Not oFatura.ListaFaturas Is Nothing AndAlso oFatura.ListaFaturas.Any Then
                                iContadorCrediario = 0
                                ' Each invoice entry becomes one title. Its installment number,
                                ' due date and value come straight from the entry, and the total
                                ' installment count comes from oFatura.QuantidadeParcelas.
                                For Each oItemCrediario As FaturasCrediario In oFatura.ListaFaturas

                                    _strTitPagamento = Nothing
                                    _strTitVenda = Nothing
                                    _strTitPagamento.sCOD_LOJA = ProPublicas.sCodLoja
                                    _strTitPagamento.sDTA_EMISSAO = _oData.DToS(drEmpresa("DTA_FATURAMENTO")) & Chr(32) & _oData.DToHS(Date.Now)
                                    _strTitPagamento.sDTA_TITULO_FINANCEIRO = _oData.DToS(drEmpresa("DTA_FATURAMENTO")) & Chr(32) & _oData.DToHS(Date.Now)
                                    _strTitPagamento.sCOD_CAIXA = _drCaixa("COD_USUARIO_SISTEMA")
                                    _strTitPagamento.sCOD_RELACIONADO = publica.oCliDataRow("COD_CLIENTE")
                                    _strTitPagamento.iNRO_PARCELA = oFatura.QuantidadeParcelas
                                    _strTitPagamento.iIDE_SEQFIS = oItemCrediario.iParcela
                                    _strTitPagamento.sDTA_VENCIMENTO = oItemCrediario.sDtaVenc
                                    _strTitPagamento.dVLR_TITULO = oItemCrediario.dValor
                                    _strTitPagamento.iNRO_PERIODO = 0
                                    _strTitPagamento.iNRO_PARCELA_ATUAL = _strTitPagamento.iIDE_SEQFIS

                                    ' Numbering rule: an integer sale number is followed by the
                                    ' installment padded to two digits, so sale 1234, installment
                                    ' 3 gives "123403". Otherwise _sNroBoleto is zero-padded by
                                    ' PadL to six characters before the installment, so "141",
                                    ' installment 2 gives "00014102".
                                    If objAUX.TestNumeroInt(_strPgto.sNroVenda) Then
                                        _strTitPagamento.sNRO_DOCUMENTO = _strPgto.sNroVenda & objSTR.PadL(_strTitPagamento.iNRO_PARCELA_ATUAL, 2, "0"c)
                                        _strTitPagamento.sNRO_TITULO_FINANCEIRO = _strTitPagamento.sNRO_DOCUMENTO
                                    Else
                                        _strTitPagamento.sNRO_DOCUMENTO = objSTR.PadL(_sNroBoleto, 6, "0"c) & objSTR.PadL(_strTitPagamento.iNRO_PARCELA_ATUAL, 2, "0"c)
                                        _strTitPagamento.sNRO_TITULO_FINANCEIRO = _strTitPagamento.sNRO_DOCUMENTO
                                    End If

                                    _strTitPagamento.sSTS_TITULO_FINANCEIRO = "A"
                                    _strTitPagamento.sCOD_ESTADO_TITULO = "T"
                                    _strTitPagamento.sFLG_CTA = "R"
                                    _strTitPagamento.sFLG_DATA_FIXA = "N"
                                    _strTitPagamento.sFLG_SERVICO = "RE"
                                    _strTitPagamento.sFLG_TITULO_FINANCEIRO = "C"
                                    _strTitPagamento.sCOD_TIPO_DOCUMENTO = "PA"

                                    ' iContadorCrediario starts at 0 and is added to iSeq before
                                    ' it is incremented, so the offsets grow by 0, 1, 2 and so on.
                                    ' From iSeq 10, three invoices use 10, 11 and 13.
                                    iSeq = iSeq + iContadorCrediario
                                    iContadorCrediario += 1

                                    sAux &= ComandoClass.InsertTituloFinanceiro(_strTitPagamento, iSeq)
                                    ' Each installment adds one entry to _strTitCrediario, one row
                                    ' to _dtBoleto and one link to _strTitVda, all built from the
                                    ' same finished title.
                                    _strTitCrediario.Add(_strTitPagamento)

                                    _dtBoleto.Rows.Add(_strTitPagamento.iNRO_PARCELA_ATUAL,
                                                       _strTitPagamento.dVLR_TITULO,
                                                       _strTitPagamento.sDTA_VENCIMENTO,
                                                       _strTitPagamento.sNRO_TITULO_FINANCEIRO)

                                    ' The link record ties the title number to the sale number,
                                    ' sale date, store, client and consumer, and reuses the
                                    ' title's generation timestamp.
                                    _strTitVenda.sCOD_LOJA = ProPublicas.sCodLoja
                                    _strTitVenda.sDTA_GERACAO_TITULO = _strTitPagamento.sDTA_TITULO_FINANCEIRO
                                    _strTitVenda.sDTA_HRA_VENDA = _strPgto.sDtaVenda
                                    _strTitVenda.sNRO_VENDA = _strPgto.sNroVenda
                                    _strTitVenda.sNRO_TITULO = _strTitPagamento.sNRO_TITULO_FINANCEIRO

                                    _strTitVenda.sCOD_CLIENTE = publica.oCliDataRow("COD_CLIENTE")
                                    _strTitVenda.sCOD_CONSUMIDOR = _strPgto.sCodConsumidor
                                    _strTitVda.Add(_strTitVenda)
                                Next


                            ElseIf Not _drCrediario Is Nothing Then
                                ' Installment plan from _drCrediario: QTD_PARCELAS installments,
                                ' QTD_PERIODO days apart, the first due NRO_INICIAL days after the
                                ' billing date. With NRO_INICIAL 30, QTD_PERIODO 30 and three
                                ' installments, they fall due 30, 60 and 90 days after the billing
                                ' date.
                                With _drCrediario
                                    iPeriodo = .Item("QTD_PERIODO")
                                    iCont = .Item("QTD_PARCELAS")
                                    dVlrFinal = .Item("VLR_FINAL")
                                    dTmpData = _oData.DToDT(DateAdd(DateInterval.Day, .Item("NRO_INICIAL"), drEmpresa("DTA_FATURAMENTO")))
                                    dTmpDataUltima = dTmpData
                                    ' dVlrParcela is VLR_FINAL divided by the count and formatted
                                    ' to iCasasVlr places. The difference between count times that
                                    ' value and VLR_FINAL decides the adjusted value. If the
                                    ' difference is not zero, the adjusted value is VLR_FINAL
                                    ' minus the other installments: for 100.00 in 3 with a base of
                                    ' 33.33, it is 100.00 - 66.66 = 33.34. If the difference is
                                    ' zero, it equals the base. A zero QTD_PARCELAS makes the
                                    ' Decimal division throw.
                                    dVlrParcela = objAUX.FormatDec(dVlrFinal / iCont, ProPublicas.iCasasVlr, False)
                                    dVlrUltParcela = objAUX.FormatDec((dVlrParcela * iCont) - dVlrFinal, ProPublicas.iCasasVlr, True)
                                    If dVlrUltParcela <> 0 Then
                                        If dVlrUltParcela < 0 Then dVlrUltParcela = dVlrUltParcela * -1
                                        dVlrUltParcela = objAUX.FormatDec(dVlrFinal - (dVlrParcela * (iCont - 1)), ProPublicas.iCasasVlr, True)
                                    Else
                                        dVlrUltParcela = dVlrParcela
                                    End If

                                End With

                                For iC As Integer = 0 To iCont - 1
                                    _strTitPagamento = Nothing
                                    _strTitVenda = Nothing

                                    With _strTitPagamento
                                        ' The first installment receives the value in
                                        ' dVlrUltParcela and the first due date, so any rounding
                                        ' remainder lands on installment 1. Each later installment
                                        ' advances dTmpDataUltima by iPeriodo days and takes the
                                        ' base value.
                                        If iC = 0 Then
                                            .sDTA_VENCIMENTO = _oData.DToS(dTmpData)
                                            .dVLR_TITULO = dVlrUltParcela
                                        Else
                                            dTmpDataUltima = DateAdd(DateInterval.Day, iPeriodo, dTmpDataUltima)
                                            .dVLR_TITULO = dVlrParcela
                                            .sDTA_VENCIMENTO = _oData.DToS(dTmpDataUltima)
                                        End If
                                        .sCOD_RELACIONADO = publica.oCliDataRow("COD_CLIENTE")
                                        .sCOD_LOJA = ProPublicas.sCodLoja
                                        .sDTA_EMISSAO = _oData.DToS(drEmpresa("DTA_FATURAMENTO")) & Chr(32) & _oData.DToHS(Date.Now)
                                        .sDTA_TITULO_FINANCEIRO = _oData.DToS(drEmpresa("DTA_FATURAMENTO")) & Chr(32) & _oData.DToHS(Date.Now)
                                        .sCOD_CAIXA = _drCaixa("COD_USUARIO_SISTEMA")
                                        .sSTS_TITULO_FINANCEIRO = "A"
                                        .sCOD_ESTADO_TITULO = "T"
                                        .sFLG_CTA = "R"
                                        .sFLG_DATA_FIXA = "N"
                                        .sFLG_SERVICO = "RE"
                                        .sFLG_TITULO_FINANCEIRO = "C"
                                        .iNRO_PARCELA = iCont
                                        .iNRO_PARCELA_ATUAL = iC + 1
                                        .iNRO_PERIODO = iPeriodo
                                        ' In the installment loops iIDE_SEQFIS holds the
                                        ' installment number, separate from the running iSeq
                                        ' passed to InsertTituloFinanceiro.
                                        .iIDE_SEQFIS = .iNRO_PARCELA_ATUAL
                                        .sCOD_TIPO_DOCUMENTO = "PA"
                                        If objAUX.TestNumeroInt(_strPgto.sNroVenda) Then
                                            .sNRO_DOCUMENTO = _strPgto.sNroVenda & objSTR.PadL(.iNRO_PARCELA_ATUAL, 2, "0"c)
                                            .sNRO_TITULO_FINANCEIRO = .sNRO_DOCUMENTO
                                        Else
                                            .sNRO_DOCUMENTO = objSTR.PadL(_sNroBoleto, 6, "0"c) & objSTR.PadL(.iNRO_PARCELA_ATUAL, 2, "0"c)
                                            .sNRO_TITULO_FINANCEIRO = .sNRO_DOCUMENTO
                                        End If

                                        ' The loop index is added to iSeq, giving offsets of 0, 1,
                                        ' 3 and 6 from the starting value for four installments.
                                        iSeq = iSeq + iC
                                        sAux &= ComandoClass.InsertTituloFinanceiro(_strTitPagamento, iSeq)
                                        _strTitCrediario.Add(_strTitPagamento)

                                        _dtBoleto.Rows.Add(.iNRO_PARCELA_ATUAL,
                                                           .dVLR_TITULO,
                                                           .sDTA_VENCIMENTO,
                                                           .sNRO_TITULO_FINANCEIRO)
                                    End With

                                    ' Filled after the With block because it reads the finished
                                    ' title number and timestamp from _strTitPagamento.
                                    _strTitVenda.sNRO_TITULO = _strTitPagamento.sNRO_TITULO_FINANCEIRO
                                    _strTitVenda.sCOD_CLIENTE = publica.oCliDataRow("COD_CLIENTE")
                                    _strTitVenda.sCOD_CONSUMIDOR = _strPgto.sCodConsumidor
                                    _strTitVenda.sCOD_LOJA = ProPublicas.sCodLoja
                                    _strTitVenda.sDTA_GERACAO_TITULO = _strTitPagamento.sDTA_TITULO_FINANCEIRO
                                    _strTitVenda.sDTA_HRA_VENDA = _strPgto.sDtaVenda
                                    _strTitVenda.sNRO_VENDA = _strPgto.sNroVenda
                                    _strTitVda.Add(_strTitVenda)
                                Next

                            ElseIf _dtCred.Rows.Count > 0 Then
                                ' Plan taken from the first row of _dtCred, with NRO_PARCELA as
                                ' the count. Due dates follow the same rule as the _drCrediario
                                ' plan.
                                iPeriodo = _dtCred.Rows(0).Item("QTD_PERIODO")
                                iCont = _dtCred.Rows(0).Item("NRO_PARCELA")
                                dVlrFinal = _dtCred.Rows(0).Item("VLR_FINAL")
                                dTmpData = _oData.DToDT(DateAdd(DateInterval.Day, _dtCred.Rows(0).Item("NRO_INICIAL"), drEmpresa("DTA_FATURAMENTO")))
                                dTmpDataUltima = dTmpData
                                If dVlrUltParcela <> 0 Then
                                    If dVlrUltParcela < 0 Then dVlrUltParcela = dVlrUltParcela * -1
                                    dVlrUltParcela = objAUX.FormatDec(dVlrFinal - (dVlrParcela * (iCont - 1)), ProPublicas.iCasasVlr, True)
                                Else
                                    dVlrUltParcela = dVlrParcela
                                End If

                                ' Values here are formatted to two places, not iCasasVlr. The base
                                ' is VLR_FINAL divided by the count, and the first installment
                                ' gets the base plus the remainder. If the base for 100.00 in 3
                                ' comes to 33.33, the remainder 100.00 - 99.99 = 0.01 makes the
                                ' first installment 33.34. A zero NRO_PARCELA throws here.
                                dVlrParcela = objAUX.FormatDec(dVlrFinal / iCont, 2, True)
                                dVlrUltParcela = CDec(dVlrParcela + objAUX.FormatDec(dVlrFinal - (dVlrParcela * iCont), 2, True))

                                Dim dTmpValorTitulo As Double = 0

                                For iC As Integer = 0 To iCont - 1
                                    _strTitPagamento = Nothing
                                    _strTitVenda = Nothing

                                    With _strTitPagamento
                                        If iC = 0 Then
                                            .sDTA_VENCIMENTO = _oData.DToS(dTmpData)
                                            .dVLR_TITULO = dVlrUltParcela
                                        Else
                                            dTmpDataUltima = DateAdd(DateInterval.Day, iPeriodo, dTmpDataUltima)
                                            .dVLR_TITULO = dVlrParcela
                                            .sDTA_VENCIMENTO = _oData.DToS(dTmpDataUltima)
                                        End If
                                        .sCOD_RELACIONADO = publica.oCliDataRow("COD_CLIENTE")
                                        .sCOD_LOJA = ProPublicas.sCodLoja
                                        .sDTA_EMISSAO = _oData.DToS(drEmpresa("DTA_FATURAMENTO")) & Chr(32) & _oData.DToHS(Date.Now)
                                        .sDTA_TITULO_FINANCEIRO = _oData.DToS(drEmpresa("DTA_FATURAMENTO")) & Chr(32) & _oData.DToHS(Date.Now)
                                        .sCOD_CAIXA = _drCaixa("COD_USUARIO_SISTEMA")
                                        .sSTS_TITULO_FINANCEIRO = "A"
                                        .sCOD_ESTADO_TITULO = "T"
                                        .sFLG_CTA = "R"
                                        .sFLG_DATA_FIXA = "N"
                                        .sFLG_SERVICO = "RE"
                                        .sFLG_TITULO_FINANCEIRO = "C"
                                        .iNRO_PARCELA = iCont
                                        .iNRO_PARCELA_ATUAL = iC + 1
                                        .iNRO_PERIODO = iPeriodo
                                        .iIDE_SEQFIS = .iNRO_PARCELA_ATUAL
                                        .sCOD_TIPO_DOCUMENTO = "PA"
                                        If objAUX.TestNumeroInt(_strPgto.sNroVenda) Then
                                            .sNRO_DOCUMENTO = _strPgto.sNroVenda & objSTR.PadL(.iNRO_PARCELA_ATUAL, 2, "0"c)
                                            .sNRO_TITULO_FINANCEIRO = .sNRO_DOCUMENTO
                                        Else
                                            .sNRO_DOCUMENTO = objSTR.PadL(_sNroBoleto, 6, "0"c) & objSTR.PadL(.iNRO_PARCELA_ATUAL, 2, "0"c)
                                            .sNRO_TITULO_FINANCEIRO = .sNRO_DOCUMENTO
                                        End If

                                        ' Same iSeq growth as in the _drCrediario loop: offsets of
                                        ' 0, 1, 3 and 6 for four installments.
                                        iSeq = iSeq + iC
                                        sAux &= ComandoClass.InsertTituloFinanceiro(_strTitPagamento, iSeq)
                                        _strTitCrediario.Add(_strTitPagamento)

                                        _dtBoleto.Rows.Add(.iNRO_PARCELA_ATUAL,
                                                           .dVLR_TITULO,
                                                           .sDTA_VENCIMENTO,
                                                           .sNRO_TITULO_FINANCEIRO)
                                    End With

                                    _strTitVenda.sNRO_TITULO = _strTitPagamento.sNRO_TITULO_FINANCEIRO
                                    _strTitVenda.sCOD_CLIENTE = publica.oCliDataRow("COD_CLIENTE")
                                    _strTitVenda.sCOD_CONSUMIDOR = _strPgto.sCodConsumidor
                                    _strTitVenda.sCOD_LOJA = ProPublicas.sCodLoja
                                    _strTitVenda.sDTA_GERACAO_TITULO = _strTitPagamento.sDTA_TITULO_FINANCEIRO
                                    _strTitVenda.sDTA_HRA_VENDA = _strPgto.sDtaVenda
                                    _strTitVenda.sNRO_VENDA = _strPgto.sNroVenda
                                    _strTitVda.Add(_strTitVenda)

                                    dTmpValorTitulo += CDbl(dVlrParcela)
                                Next

                            ElseIf Not oCrediarioAuxiliar Is Nothing AndAlso oCrediarioAuxiliar.Rows.Count > 0 Then
                                iContadorCrediario = 0
                                For Each _row As DataRow In oCrediarioAuxiliar.Rows
                                    _strTitPagamento = Nothing
                                    _strTitVenda = Nothing

                                    ' Only rows whose cod_meio_pagamento equals 11 become titles.
                                    ' Other rows are skipped and do not advance
                                    ' iContadorCrediario. A value that does not convert to Double
                                    ' throws.
                                    If CDbl(_row("cod_meio_pagamento").ToString) = CDbl(11) Then
                                        iPeriodo = _row("QTD_PERIODO")
                                        _strTitPagamento.sCOD_LOJA = ProPublicas.sCodLoja
                                        _strTitPagamento.sDTA_EMISSAO = _oData.DToS(drEmpresa("DTA_FATURAMENTO")) & Chr(32) & _oData.DToHS(Date.Now)
                                        _strTitPagamento.sDTA_TITULO_FINANCEIRO = _oData.DToS(drEmpresa("DTA_FATURAMENTO")) & Chr(32) & _oData.DToHS(Date.Now)
                                        _strTitPagamento.sCOD_CAIXA = _drCaixa("COD_USUARIO_SISTEMA")
                                        _strTitPagamento.sCOD_RELACIONADO = publica.oCliDataRow("COD_CLIENTE")
                                        ' The installment count, installment number and value come
                                        ' as they are from QTD_PARCELAS, IDE_PARCELA and
                                        ' VLR_PARCELA of the row, with no division or adjustment.
                                        _strTitPagamento.iNRO_PARCELA = _row("QTD_PARCELAS")
                                        _strTitPagamento.iIDE_SEQFIS = _row("IDE_PARCELA")

                                        ' A positive QTD_PERIODO puts the due date that many days
                                        ' after the billing date. The count starts from the
                                        ' billing date for every row, not from the previous
                                        ' installment, so rows with the same period share a due
                                        ' date. Otherwise the row's DTA_VENCIMENTO is kept unless
                                        ' it is on or before the billing date, in which case it
                                        ' moves to the next day. With billing on the 10th, a row
                                        ' due on the 8th becomes the 11th.
                                        If iPeriodo > 0 Then
                                            dTmpData = _oData.DToDT(DateAdd(DateInterval.Day, iPeriodo, drEmpresa("DTA_FATURAMENTO")))
                                            _strTitPagamento.sDTA_VENCIMENTO = _oData.DToS(dTmpData)
                                        Else
                                            If _row("DTA_VENCIMENTO") <= drEmpresa("DTA_FATURAMENTO") Then
                                                dTmpData = _oData.DToDT(DateAdd(DateInterval.Day, 1, drEmpresa("DTA_FATURAMENTO")))
                                                _strTitPagamento.sDTA_VENCIMENTO = _oData.DToS(dTmpData)
                                            Else
                                                _strTitPagamento.sDTA_VENCIMENTO = _oData.DToS(_row("DTA_VENCIMENTO"))
                                            End If
                                        End If

                                        _strTitPagamento.dVLR_TITULO = _row("VLR_PARCELA")
                                        _strTitPagamento.iNRO_PERIODO = 0
                                        _strTitPagamento.iNRO_PARCELA_ATUAL = _strTitPagamento.iIDE_SEQFIS

                                        If objAUX.TestNumeroInt(_strPgto.sNroVenda) Then
                                            _strTitPagamento.sNRO_DOCUMENTO = _strPgto.sNroVenda & objSTR.PadL(_strTitPagamento.iNRO_PARCELA_ATUAL, 2, "0"c)
                                            _strTitPagamento.sNRO_TITULO_FINANCEIRO = _strTitPagamento.sNRO_DOCUMENTO
                                        Else
                                            _strTitPagamento.sNRO_DOCUMENTO = objSTR.PadL(_sNroBoleto, 6, "0"c) & objSTR.PadL(_strTitPagamento.iNRO_PARCELA_ATUAL, 2, "0"c)
                                            _strTitPagamento.sNRO_TITULO_FINANCEIRO = _strTitPagamento.sNRO_DOCUMENTO
                                        End If

                                        _strTitPagamento.sSTS_TITULO_FINANCEIRO = "A"
                                        _strTitPagamento.sCOD_ESTADO_TITULO = "T"
                                        _strTitPagamento.sFLG_CTA = "R"
                                        _strTitPagamento.sFLG_DATA_FIXA = "N"
                                        _strTitPagamento.sFLG_SERVICO = "RE"
                                        _strTitPagamento.sFLG_TITULO_FINANCEIRO = "C"
                                        _strTitPagamento.sCOD_TIPO_DOCUMENTO = "PA"
                                        ' Same offset pattern as the invoice loop, with
                                        ' iContadorCrediario counting only the rows that passed
                                        ' the filter.
                                        iSeq = iSeq + iContadorCrediario

                                        iContadorCrediario += 1

                                        sAux &= ComandoClass.InsertTituloFinanceiro(_strTitPagamento, iSeq)
                                        _strTitCrediario.Add(_strTitPagamento)

                                        _dtBoleto.Rows.Add(_strTitPagamento.iNRO_PARCELA_ATUAL,
                                                           _strTitPagamento.dVLR_TITULO,
                                                           _strTitPagamento.sDTA_VENCIMENTO,
                                                           _strTitPagamento.sNRO_TITULO_FINANCEIRO)

                                        _strTitVenda.sCOD_LOJA = ProPublicas.sCodLoja
                                        _strTitVenda.sDTA_GERACAO_TITULO = _strTitPagamento.sDTA_TITULO_FINANCEIRO
                                        _strTitVenda.sDTA_HRA_VENDA = _strPgto.sDtaVenda
                                        _strTitVenda.sNRO_VENDA = _strPgto.sNroVenda
                                        _strTitVenda.sNRO_TITULO = _strTitPagamento.sNRO_TITULO_FINANCEIRO
                                        _strTitVenda.sCOD_CLIENTE = publica.oCliDataRow("COD_CLIENTE")
                                        _strTitVenda.sCOD_CONSUMIDOR = _strPgto.sCodConsumidor
                                        _strTitVda.Add(_strTitVenda)
                                    End If
                                Next
                            End If
                        End If

                    Case MeioPagamento.TEF
                        ' A TEF entry without an administrator code produces no title but is still
                        ' removed from _lstTEFTIT. An empty list makes this index access throw,
                        ' and the Catch rewraps it.
                        If Not String.IsNullOrEmpty(_lstTEFTIT(0)._SistemaCodigoAdm) Then
                            ' The TEF title takes the administrator code, card name, card number,
                            ' installment count, authorization, amount and period from the head of
                            ' _lstTEFTIT. It is due on the billing date, carries no discount and
                            ' is left open as "A".
                            With _strTitPagamento
                                .sCOD_BANCO = _lstTEFTIT(0)._SistemaCodigoAdm
                                .sDSC_CARTAO = _lstTEFTIT(0)._TEFNomeCartaoOuAdministradora
                                .sNRO_DOCUMENTO = _lstTEFTIT(0)._TEFNumeroCartao
                                .iNRO_PARCELA = _lstTEFTIT(0)._TEFQtdeParcelas
                                .sNRO_AUTORIZACAO = _lstTEFTIT(0)._TEFCodigoAutorizacao
                                .dVLR_TITULO = _lstTEFTIT(0)._dVlrTrn
                                .dVLR_DESCONTO = 0
                                .sDTA_VENCIMENTO = oData.DToS(drEmpresa("DTA_FATURAMENTO"))
                                .iIDE_SEQFIS = iSeq
                                .iNRO_PARCELA_ATUAL = 1
                                .iNRO_PERIODO = _lstTEFTIT(0)._SistemaNrPeriodo
                                .sCOD_ESTADO_TITULO = "T"
                                .sFLG_CTA = "R"
                                .sFLG_DATA_FIXA = "N"
                                .sFLG_SERVICO = "CR"
                                .sFLG_TITULO_FINANCEIRO = "T"
                                .sCOD_CAIXA = _drCaixa("COD_USUARIO_SISTEMA")
                                .sDTA_EMISSAO = oData.DToS(drEmpresa("DTA_FATURAMENTO")) & Chr(32) & oData.DToHS(Date.Now)
                                .sDTA_TITULO_FINANCEIRO = oData.DToS(drEmpresa("DTA_FATURAMENTO")) & Chr(32) & oData.DToHS(Date.Now)
                                .sSTS_TITULO_FINANCEIRO = "A"
                            End With
                            ' The entry is removed before InsertTituloFinanceiro runs, since the
                            ' title already holds its values. In both branches, each TEF payment
                            ' row consumes exactly one list entry.
                            _lstTEFTIT.RemoveAt(0)
                            sAux = ComandoClass.InsertTituloFinanceiro(_strTitPagamento, iSeq)
                        Else
                            _lstTEFTIT.RemoveAt(0)
                        End If

                    ' "Outros" applies the card rules to the first row of _dtPbm, including the
                    ' service flag "CA", the due date fallback, the row deletion and the _sCarAut
                    ' settlement. With an empty _dtPbm no title is made.
                    Case MeioPagamento.Outros
                        If _dtPbm.Rows.Count > 0 Then
                            _strTitPagamento.dVLR_DESCONTO = _dtPbm.Rows(0).Item("VLR_DESCONTO").trim()
                            _strTitPagamento.dVLR_TITULO = _dtPbm.Rows(0).Item("VLR_CARTAO").trim()
                            _strTitPagamento.sCOD_BANCO = _dtPbm.Rows(0).Item("COD_CARTAO").trim()
                            _strTitPagamento.sDSC_CARTAO = objSTR.PadL(_dtPbm.Rows(0).Item("DSC_CARTAO").ToString(), 15, " "c).Trim()
                            _strTitPagamento.sNRO_DOCUMENTO = _dtPbm.Rows(0).Item("NRO_CARTAO").trim()
                            _strTitPagamento.iNRO_PARCELA = _dtPbm.Rows(0).Item("QTD_PARCELA").trim()
                            _strTitPagamento.sNRO_AUTORIZACAO = _dtPbm.Rows(0).Item("NRO_AUTORIZA").ToString.Trim
                            If _dtPbm.Rows(0).Item("DTA_CARTAO").trim() <> String.Empty Then
                                _strTitPagamento.sDTA_VENCIMENTO = oData.CToS(_dtPbm.Rows(0).Item("DTA_CARTAO").trim())
                                If _strTitPagamento.sDTA_VENCIMENTO = String.Empty Then
                                    _strTitPagamento.sDTA_VENCIMENTO = _dtPbm.Rows(0).Item("DTA_CARTAO").trim()
                                End If
                            Else
                                _strTitPagamento.sDTA_VENCIMENTO = oData.DToS(drEmpresa("DTA_FATURAMENTO"))
                            End If
                            _strTitPagamento.iIDE_SEQFIS = iSeq
                            _strTitPagamento.iNRO_PARCELA_ATUAL = 1
                            _strTitPagamento.iNRO_PERIODO = _dtPbm.Rows(0).Item("NRO_DIAPRC").trim()
                            _strTitPagamento.sCOD_ESTADO_TITULO = "T"
                            _strTitPagamento.sFLG_CTA = "R"
                            _strTitPagamento.sFLG_DATA_FIXA = "N"
                            _strTitPagamento.sFLG_SERVICO = "CA"
                            _strTitPagamento.sFLG_TITULO_FINANCEIRO = "A"
                            _strTitPagamento.sCOD_CAIXA = _drCaixa("COD_USUARIO_SISTEMA")
                            _strTitPagamento.sDTA_EMISSAO = oData.DToS(drEmpresa("DTA_FATURAMENTO")) & Chr(32) & oData.DToHS(Date.Now)
                            _strTitPagamento.sDTA_TITULO_FINANCEIRO = oData.DToS(drEmpresa("DTA_FATURAMENTO")) & Chr(32) & oData.DToHS(Date.Now)

                            _dtPbm.Rows(0).Delete()
                            If _sCarAut = "S" Then
                                _strTitPagamento.sSTS_TITULO_FINANCEIRO = "Q"
                                _strTitPagamento.dVLR_PAGAMENTO = _strTitPagamento.dVLR_TITULO
                                _strTitPagamento.sDTA_PAGAMENTO = _strTitPagamento.sDTA_TITULO_FINANCEIRO
                            Else
                                _strTitPagamento.sSTS_TITULO_FINANCEIRO = "A"
                            End If

                            sAux = ComandoClass.InsertTituloFinanceiro(_strTitPagamento, iSeq)
                        End If
                End Select
                ' Only the case that ran has written to sAux, and its text is appended to whatever
                ' sSql already held.
                sSql &= sAux
            End If
            ' sRetorno is set only here, so the method never returns False. Failures reach the
            ' caller through the exception below.
            sRetorno = True
        Catch ex As Exception
            ' The new Exception carries only the message of the original error.
            Throw New Exception("Erro TituloPagamento" & vbNewLine & ex.Message)
        End Try

        Return sRetorno
    End Function

#End Region

End Class
