' Assembles two outputs for the checkout form: a 40-column plain-text delivery slip built from the
' form's delivery, quote and sale state, and a payment bundle that lists the same tendered money
' once per fiscal output format (ECF, generic fiscal, NFC-e, NF-e, SAT). Payment sources are
' walked in a fixed order: card rows, TEF results, then the other tender rows. Card and TEF money
' becomes one consolidated ECF/fiscal entry but stays itemised in the NFC-e, NF-e and SAT lists.
' Refund card rows are totalled apart and later folded into an "other" payment, or into a
' synthetic one, so paid amounts balance. Both methods rethrow failures prefixed with their own
' name.
Imports Auxiliares.Publicas
Imports ImpressoraFiscal
Imports ClassSAT
Imports ClassNota
Imports Almevik.ProPublicas

Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

#Region "Variaveis"

#End Region

#Region "Função"

    ''' <summary>
    ''' Builds the slip as one string of lines joined by vbLf. It reads _strEntrega for the address,
    ''' the form's total and discount controls, _strOrcamento for freight and service, and _strVenda
    ''' for change. The final line has no trailing vbLf.
    ''' </summary>
    Private Function MontaLayOutEntrega() As String
        MontaLayOutEntrega = ""
        Try
            With _strEntrega
                ' Nothing values become empty strings so the CStr and PadR calls below always
                ' receive a string. The normalised values are written back into _strEntrega
                ' itself.
                .sDSC_ENDERECO = IIf(IsNothing(.sDSC_ENDERECO), String.Empty, .sDSC_ENDERECO)
                .sNRO_IMOVEL = IIf(IsNothing(.sNRO_IMOVEL), String.Empty, .sNRO_IMOVEL)
                .sDSC_COMPLEMENTO = IIf(IsNothing(.sDSC_COMPLEMENTO), String.Empty, .sDSC_COMPLEMENTO)
                .sDSC_BAIRRO = IIf(IsNothing(.sDSC_BAIRRO), String.Empty, .sDSC_BAIRRO)
                .sDSC_MUNICIPIO = IIf(IsNothing(.sDSC_MUNICIPIO), String.Empty, .sDSC_MUNICIPIO)
                .sDSC_REFERENCIA = IIf(IsNothing(.sDSC_REFERENCIA), String.Empty, .sDSC_REFERENCIA)
                .sDSC_VEICULO = IIf(IsNothing(.sDSC_VEICULO), String.Empty, .sDSC_VEICULO)
                .sNRO_CELULAR = IIf(IsNothing(.sNRO_CELULAR), String.Empty, .sNRO_CELULAR)

                ' The header is centred in 40 characters and followed by a blank 40-space line.
                MontaLayOutEntrega += objSTR.PadC("******** CUPOM DE ENTREGA ********", 40, " "c) + vbLf
                MontaLayOutEntrega += objSTR.PadR(String.Empty, 40, " "c) + vbLf

                ' Detail lines share one width budget: a label dotted out to 9, then ": " (2),
                ' then a value padded to 29, giving the same 40 as the header. The name line is
                ' printed only when a name is set.
                If .sDSC_NOME IsNot Nothing AndAlso .sDSC_NOME <> String.Empty Then MontaLayOutEntrega += objSTR.PadR("Nome", 9, "."c) + ": " + objSTR.PadR(.sDSC_NOME, 29, " "c) + vbLf
                ' Street and house number share the 29-character value. The street is padded to 23
                ' and trimmed, the number is padded to 5 and trimmed, and the two are joined by
                ' one space. So "Rua A" and "12" become "Rua A 12" before the final padding.
                MontaLayOutEntrega += objSTR.PadR("Rua", 9, "."c) + ": " + objSTR.PadR(objSTR.PadR(CStr(.sDSC_ENDERECO), 23, " "c).Trim() + " " + objSTR.PadR(CStr(.sNRO_IMOVEL), 5, " "c).Trim(), 29, " "c) + vbLf
                MontaLayOutEntrega += objSTR.PadR("Compl", 9, "."c) + ": " + objSTR.PadR(CStr(.sDSC_COMPLEMENTO), 29, " "c) + vbLf
                ' CEP is not among the fields normalised above; it is passed to CStr as it stands.
                MontaLayOutEntrega += objSTR.PadR("CEP", 9, "."c) + ": " + objSTR.PadR(CStr(.sNRO_CEP), 29, " "c) + vbLf

                MontaLayOutEntrega += objSTR.PadR("Bairro", 9, "."c) + ": " + objSTR.PadR(CStr(.sDSC_BAIRRO), 29, " "c) + vbLf
                MontaLayOutEntrega += objSTR.PadR("Cidade", 9, "."c) + ": " + objSTR.PadR(CStr(.sDSC_MUNICIPIO), 29, " "c) + vbLf

                ' The phone line is printed only for a non-blank number. The DDD is wrapped in
                ' parentheses, so DDD 11 with number 12345678 prints "(11) 12345678".
                If .sNRO_TELEFONE IsNot Nothing AndAlso .sNRO_TELEFONE.ToString().Trim() <> String.Empty Then MontaLayOutEntrega += objSTR.PadR("Fone", 9, "."c) + ": " + objSTR.PadR("(" + CStr(.sNRO_DDD) + ") " + CStr(.sNRO_TELEFONE), 29, " "c) + vbLf
                If .sNRO_CELULAR IsNot Nothing AndAlso .sNRO_CELULAR.ToString().Trim() <> String.Empty Then MontaLayOutEntrega += objSTR.PadR("Cel", 9, "."c) + ": " + objSTR.PadR(CStr(.sNRO_CELULAR), 29, " "c) + vbLf
                ' The reference line is always printed, even when it is empty.
                MontaLayOutEntrega += objSTR.PadR("Ref", 9, "."c) + ": " + objSTR.PadR(CStr(.sDSC_REFERENCIA), 29, " "c) + vbLf

                'VALOR DA COMPRA COM TODOS OS ACRÉSCIMOS E DESCONTOS
                Dim dVlrCupomEnt As Decimal = Convert.ToDecimal(TotalFinalLabel.Text) - Convert.ToDecimal(VlrDescCxTextBox.Text)

                ' Freight is added to the amount due only when it is positive and its type code is
                ' "0"; a positive service charge is always added. Example: total 100, cashier
                ' discount 5, freight 10 of type "0" and service 2 give 107. With any other
                ' freight type the result is 97.
                If _strOrcamento.dVLR_FRETE > 0 AndAlso _strOrcamento.sCOD_TIPO_FRETE IsNot Nothing AndAlso _strOrcamento.sCOD_TIPO_FRETE = "0" Then dVlrCupomEnt += _strOrcamento.dVLR_FRETE
                If _strOrcamento.dVLR_SERVICO > 0 Then dVlrCupomEnt += _strOrcamento.dVLR_SERVICO

                ' The amount due uses iCasasVlr decimal places.
                MontaLayOutEntrega += objSTR.PadR("Valor", 9, "."c) + ": " + objSTR.PadR(objAUX.FormatDec(dVlrCupomEnt, iCasasVlr, True), 29, " "c) + vbLf
                If _strOrcamento.dVLR_FRETE > 0 Then MontaLayOutEntrega += objSTR.PadR("Frete", 9, "."c) + ": " + objSTR.PadR(objAUX.FormatDec(_strOrcamento.dVLR_FRETE, 2, True), 29, " "c) + vbLf
                ' When change was given, Pagamento shows the amount due plus the change. For
                ' example, 107 due with 3 change prints Pagamento 110 and Troco 3. Both lines are
                ' omitted when there is no change.
                If _strVenda.dVLR_TROCO > 0 Then MontaLayOutEntrega += objSTR.PadR("Pagamento", 9, "."c) + ": " + objSTR.PadR(objAUX.FormatDec(dVlrCupomEnt + _strVenda.dVLR_TROCO, iCasasVlr, True), 29, " "c) + vbLf
                If _strVenda.dVLR_TROCO > 0 Then MontaLayOutEntrega += objSTR.PadR("Troco", 9, "."c) + ": " + objSTR.PadR(objAUX.FormatDec(_strVenda.dVLR_TROCO, iCasasVlr, True), 29, " "c) + vbLf

                ' The e-commerce order number is trimmed but not padded, so this line can be
                ' shorter or longer than 40 characters.
                If Not String.IsNullOrEmpty(_strOrcamento.sNRO_ECOMMERCE_PEDIDO) Then MontaLayOutEntrega += objSTR.PadR("ECOMMERCE", 9, "."c) + ": " + _strOrcamento.sNRO_ECOMMERCE_PEDIDO.Trim() + vbLf

                ' The footer is a 40-dash rule followed by the centred notice.
                MontaLayOutEntrega += objSTR.PadR(String.Empty, 40, "-"c) + vbLf + objSTR.PadC("** NAO E DOCUMENTO FISCAL **", 40, " "c)
            End With

        Catch ex As Exception
            ' Any failure is rethrown as a new exception whose message starts with the method
            ' name; only the original message is carried over.
            Throw New Exception("MontaLayOutEntrega: " + vbLf + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds strPagamento from three sources taken in order: card rows in dtCartao, TEF results
    ''' in _lstTEFRET, then tender rows in dtPagamento. It fills five parallel lists. Before each
    ''' step a step name is appended to sMsg. Because sMsg is ByRef, the caller's variable shows how
    ''' far the build got if an exception escapes.
    ''' </summary>
    Private Sub MontaPagamento(ByRef strPagamento As clsFormasPagamentoCFCFe, dtCartao As DataTable, dtPagamento As DataTable, ByRef sMsg As String)

        ' This runs before the Try, so the caller's reference is replaced by a fresh bundle even
        ' when a later step fails.
        strPagamento = New clsFormasPagamentoCFCFe

        Try
            'No caso das vendas para emissão do CF-e é preciso de todas as formas de pagamento disponíveis
            strPagamento.ECF = New List(Of Fiscal.Pagamento)
            ' Fiscal and ECF receive consolidated entries, with one entry for all card and TEF
            ' money. NFCe, NFe and SAT receive one entry per card row, TEF transaction or accepted
            ' tender row.
            strPagamento.Fiscal = New List(Of clsFormasPagamentoCFCFe.PagamentoGeral)
            strPagamento.NFCe = New List(Of Nfce.PagamentoNFCe)
            strPagamento.NFe = New List(Of Nota.FormaPagamentoNFe)
            strPagamento.SAT = New List(Of SAT.PagamentoSat)


            ' dTotalTEF and dTotalCartao feed the consolidated card entry. dTotalReembolso holds
            ' refund money not yet matched to a payment and is zeroed once that money has been
            ' absorbed.
            Dim dTotalTEF As Decimal = 0
            Dim dTotalCartao As Decimal = 0
            Dim dTotalReembolso As Decimal = 0
            Dim sTefCartao As String = "CARTAO"

            sMsg = ""

            'LÊ DO ARQUIVO INI A PALAVRA QUE IDENTIFICA O PAGAMENTO EM CARTÃO
            objINI.VarIni("CheckOut", "ECF_CARTAO", sTefCartao, CurDir() + "\online.ini", "R")
            ' The card keyword is read from section CheckOut, key ECF_CARTAO, of online.ini in the
            ' current directory. A blank value falls back to "CARTAO".
            If sTefCartao.Trim() = String.Empty Then sTefCartao = "CARTAO"

            ' One PagamentoGeral is reused by the card and TEF loops, and each loop reassigns
            ' every field it uses on each row. After both loops the same instance is overwritten
            ' with totals and added to Fiscal.
            Dim PagamentoGeral As New clsFormasPagamentoCFCFe.PagamentoGeral
            Dim ecfPgto As New Fiscal.Pagamento

            '************************************************************************************************************************************************************************************
            '************************************************************************************************************************************************************************************
            '---- ESSES CARTÕES SÃO DE CARGA PARA O MOVIMENTO DO CAIXA EM DINHEIRO
            If dtCartao IsNot Nothing AndAlso dtCartao.Rows.Count > 0 Then

                sMsg += "Cartão" + vbNewLine

                ' Each card row produces one NFCe, one NFe and one SAT entry, refund rows
                ' included. Only non-refund rows count toward dTotalCartao.
                For i As Integer = 0 To dtCartao.Rows.Count - 1

                    Dim ecfPgtoNFCe As New Nfce.PagamentoNFCe

                    Dim nfePgto As New Nota.FormaPagamentoNFe

                    Dim satPgto As New SAT.PagamentoSat

                    With dtCartao.Rows.Item(i)

                        ecfPgtoNFCe = New Nfce.PagamentoNFCe
                        nfePgto = New Nota.FormaPagamentoNFe
                        satPgto = New SAT.PagamentoSat

                        sMsg += "Valor" + vbNewLine
                        PagamentoGeral.dValor = CDec(.Item("VLR_CARTAO"))

                        sMsg += "Offline" + vbNewLine
                        ' Card-table rows are always integration type 2, with no authorization and
                        ' no card administrator. TEF rows use type 1 whenever a CNPJ is present.
                        PagamentoGeral.sTipoIntegracao = 2

                        sMsg += "AdmC" + vbNewLine
                        PagamentoGeral.sAdmC = String.Empty

                        PagamentoGeral.sAutorizacao = String.Empty

                        sMsg += "NRO_CGCPF" + vbNewLine
                        PagamentoGeral.sCNPJ = .Item("NRO_CGCPF").ToString.Trim

                        sMsg += "ValorStr" + vbNewLine
                        ' The value string uses iCasasVlr decimals, with the decimal comma swapped
                        ' for a dot.
                        PagamentoGeral.sVlrPgto = objAUX.FormatDec(PagamentoGeral.dValor, iCasasVlr, True).Replace(",", ".")

                        sMsg += "CdFPSis" + vbNewLine
                        PagamentoGeral.iCdFPSis = 3

                        sMsg += "Pagamento" + vbNewLine
                        PagamentoGeral.sPagamento = sTefCartao

                        sMsg += "IDE_TRANSACAO" + vbNewLine
                        ' A missing, DBNull or blank IDE_TRANSACAO is overwritten with "0" in the
                        ' DataRow itself, so the caller's table is changed. A value of "0" later
                        ' selects credit.
                        If .Item("IDE_TRANSACAO") Is Nothing OrElse .Item("IDE_TRANSACAO") Is DBNull.Value OrElse
                           .Item("IDE_TRANSACAO").ToString.Trim = String.Empty Then .Item("IDE_TRANSACAO") = "0"

                        sMsg += "DSC_CARTAO" + vbNewLine

                        'SE FOR REEMBOLSO
                        If .Item("DSC_CARTAO").IndexOf("CARTAO-") >= 0 Then

                            ' Refund rows are recognised by "CARTAO-" in DSC_CARTAO. They get "99"
                            ' as type, brand and NF-e brand (PadL pads to two digits, so 4 would
                            ' become "04"). They also set the bundle's PBM codes: "5" for ECF and
                            ' "99" for CF-e. The tender loop later compares against the CF-e code.
                            PagamentoGeral.sTpPgto = Auxiliares.Publicas.objSTR.PadL(CStr(99), 2, "0"c)
                            PagamentoGeral.sBandeira = Auxiliares.Publicas.objSTR.PadL(CStr(99), 2, "0"c)
                            PagamentoGeral.sBandeiraNFe = Auxiliares.Publicas.objSTR.PadL(CStr(99), 2, "0"c)
                            strPagamento.sCodPBMECF = CStr(5)
                            strPagamento.sCodPBMCFe = CStr(99)

                            strPagamento.sDescricaoPBM = .Item("DSC_CARTAO")
                            ' dValorReembolso keeps only the last refund row, while
                            ' dTotalReembolso accumulates all of them. The local copy tracks what
                            ' is still to be reconciled.
                            strPagamento.dValorReembolso = PagamentoGeral.dValor
                            strPagamento.dTotalReembolso += strPagamento.dValorReembolso
                            dTotalReembolso = strPagamento.dTotalReembolso
                        Else 'CASO NÃO SEJA REEMBOLSO
                            ' Only non-refund rows add to the card total. The type code is "04"
                            ' when IDE_TRANSACAO is "0" and "03" otherwise.
                            dTotalCartao += PagamentoGeral.dValor

                            'tpag
                            If .Item("IDE_TRANSACAO") = "0" Then
                                'cartao de credito
                                PagamentoGeral.sTpPgto = Auxiliares.Publicas.objSTR.PadL(CStr(4), 2, "0"c)
                            Else
                                'cartao de debito
                                PagamentoGeral.sTpPgto = Auxiliares.Publicas.objSTR.PadL(CStr(3), 2, "0"c)
                            End If

                            ' Brand codes are looked up from the card description, once in NFC-e
                            ' form and once in NF-e form.
                            PagamentoGeral.sBandeira = Nfce.RetCodBandeiraCA(.Item("DSC_CARTAO").ToString)
                            PagamentoGeral.sBandeiraNFe = Nota.RetCodBandeiraCANFe(.Item("DSC_CARTAO").ToString)
                        End If

                        ' The NFCe entry copies from PagamentoGeral, and the NFe and SAT entries
                        ' copy from the NFCe entry. Card rows always send an empty NF-e
                        ' authorization and indPag_pag 0.
                        With PagamentoGeral
                            ecfPgtoNFCe.dValor = .dValor
                            ecfPgtoNFCe.sAutorizacao = .sAutorizacao
                            ecfPgtoNFCe.sBandeira = .sBandeira
                            ecfPgtoNFCe.sCNPJ = .sCNPJ
                            ecfPgtoNFCe.sTipoIntegracao = .sTipoIntegracao
                            ecfPgtoNFCe.sVlrPgto = .sVlrPgto
                            ecfPgtoNFCe.sTpPgto = .sTpPgto

                            nfePgto.cAut = String.Empty
                            nfePgto.CNPJ_pag = ecfPgtoNFCe.sCNPJ
                            nfePgto.indPag_pag = 0
                            nfePgto.vPag = ecfPgtoNFCe.dValor
                            nfePgto.tBand = .sBandeiraNFe
                            nfePgto.tpIntegra = CInt(ecfPgtoNFCe.sTipoIntegracao)
                            nfePgto.tPag = ecfPgtoNFCe.sTpPgto

                            satPgto.sAdmC = .sAdmC
                            satPgto.sFormaPgt = ecfPgtoNFCe.sTpPgto
                            satPgto.dValor = ecfPgtoNFCe.dValor
                            satPgto.sValorPgt = ecfPgtoNFCe.sVlrPgto
                        End With

                        ' Each row's three entries are appended together, so the NFCe, NFe and SAT
                        ' lists stay index-aligned.
                        strPagamento.NFCe.Add(ecfPgtoNFCe)
                        strPagamento.NFe.Add(nfePgto)
                        strPagamento.SAT.Add(satPgto)
                    End With
                Next
            End If
            '************************************************************************************************************************************************************************************
            '************************************************************************************************************************************************************************************
            If _lstTEFRET IsNot Nothing AndAlso _lstTEFRET.Count > 0 Then

                sMsg += "TEF" + vbNewLine

                ' Each TEF result produces one entry per NFCe, NFe and SAT list, and all of them
                ' are counted in dTotalTEF.
                For i As Integer = 0 To _lstTEFRET.Count - 1
                    Dim ecfPgtoNFCe As New Nfce.PagamentoNFCe

                    Dim nfePgto As New Nota.FormaPagamentoNFe

                    Dim satPgto As New SAT.PagamentoSat

                    With _lstTEFRET(i)

                        ecfPgtoNFCe = New Nfce.PagamentoNFCe
                        nfePgto = New Nota.FormaPagamentoNFe
                        satPgto = New SAT.PagamentoSat

                        sMsg += "Valor" + vbNewLine
                        PagamentoGeral.dValor = ._dVlrTrn

                        sMsg += "ValorStr" + vbNewLine
                        PagamentoGeral.sVlrPgto = objAUX.FormatDec(PagamentoGeral.dValor, iCasasVlr, True).Replace(",", ".")

                        sMsg += "AdmC" + vbNewLine
                        PagamentoGeral.sAdmC = String.Empty

                        sMsg += "CdFPSis" + vbNewLine
                        PagamentoGeral.iCdFPSis = 3

                        sMsg += "Pagamento" + vbNewLine
                        PagamentoGeral.sPagamento = sTefCartao

                        dTotalTEF += PagamentoGeral.dValor

                        sMsg += "TipoIntegracao" + vbNewLine
                        ' A present administrator CNPJ marks the payment as integrated (1); the
                        ' authorization code is carried and brands are looked up from the
                        ' administrator name. Otherwise it is type 2, with CNPJ, authorization and
                        ' brands empty.
                        If Not String.IsNullOrEmpty(._TEFCNPJCartaoOuAdministradora) Then
                            PagamentoGeral.sTipoIntegracao = 1

                            sMsg += "CNPJ" + vbNewLine
                            PagamentoGeral.sCNPJ = ._TEFCNPJCartaoOuAdministradora

                            sMsg += "Autorizacao" + vbNewLine
                            PagamentoGeral.sAutorizacao = ._TEFCodigoAutorizacao

                            sMsg += "Bandeira" + vbNewLine
                            PagamentoGeral.sBandeira = Nfce.RetCodBandeiraCA(._TEFNomeCartaoOuAdministradora)
                            PagamentoGeral.sBandeiraNFe = Nota.RetCodBandeiraCANFe(._TEFNomeCartaoOuAdministradora)

                            nfePgto.indPag_pag = 0
                        Else
                            PagamentoGeral.sTipoIntegracao = 2

                            sMsg += "CNPJ" + vbNewLine
                            PagamentoGeral.sCNPJ = ""

                            sMsg += "Autorizacao" + vbNewLine
                            PagamentoGeral.sAutorizacao = ""

                            sMsg += "Bandeira" + vbNewLine
                            PagamentoGeral.sBandeira = ""
                            PagamentoGeral.sBandeiraNFe = ""

                            nfePgto.indPag_pag = 0
                        End If

                        sMsg += "SistemaDebCredAdm" + vbNewLine
                        ' "1" means debit ("03") and anything else means credit ("04"). Card-table
                        ' rows decide this from IDE_TRANSACAO instead.
                        If ._SistemaDebCredAdm = "1" Then
                            'cartao de debito
                            PagamentoGeral.sTpPgto = Auxiliares.Publicas.objSTR.PadL(CStr(3), 2, "0"c)
                        Else
                            'cartao de credito
                            PagamentoGeral.sTpPgto = Auxiliares.Publicas.objSTR.PadL(CStr(4), 2, "0"c)
                        End If

                        With PagamentoGeral
                            ecfPgtoNFCe.dValor = .dValor
                            ecfPgtoNFCe.sVlrPgto = .sVlrPgto
                            ecfPgtoNFCe.sTipoIntegracao = .sTipoIntegracao
                            ecfPgtoNFCe.sCNPJ = .sCNPJ
                            ecfPgtoNFCe.sAutorizacao = .sAutorizacao
                            ecfPgtoNFCe.sBandeira = .sBandeira
                            ecfPgtoNFCe.sTpPgto = .sTpPgto

                            ' Unlike card-table rows, the NF-e entry here carries the TEF
                            ' authorization code.
                            nfePgto.cAut = ecfPgtoNFCe.sAutorizacao
                            nfePgto.CNPJ_pag = ecfPgtoNFCe.sCNPJ
                            nfePgto.vPag = ecfPgtoNFCe.dValor
                            nfePgto.tBand = .sBandeiraNFe
                            nfePgto.tpIntegra = CInt(ecfPgtoNFCe.sTipoIntegracao)
                            nfePgto.tPag = ecfPgtoNFCe.sTpPgto

                            satPgto.sAdmC = .sAdmC
                            satPgto.sFormaPgt = ecfPgtoNFCe.sTpPgto
                            satPgto.dValor = ecfPgtoNFCe.dValor
                            satPgto.sValorPgt = ecfPgtoNFCe.sVlrPgto
                        End With

                        strPagamento.NFCe.Add(ecfPgtoNFCe)
                        strPagamento.NFe.Add(nfePgto)
                        strPagamento.SAT.Add(satPgto)
                    End With
                Next
            End If

            '************************************************************************************************************************************************************************************
            '************************************************************************************************************************************************************************************

            If dTotalTEF + dTotalCartao > 0 Then

                ' When any card or TEF money exists, it becomes a single ECF entry and a single
                ' Fiscal entry for the combined amount. For example, a card row of 30 plus a TEF
                ' of 50 gives one entry of 80 here, while NFCe, NFe and SAT keep 30 and 50
                ' separate.
                ecfPgto.iCdFPSis = 3

                ecfPgto.sPagamento = sTefCartao

                ecfPgto.dValor = dTotalTEF + dTotalCartao
                ' Like the per-row strings, the consolidated values here and below swap
                ' FormatDec's comma for a dot.
                ecfPgto.sValor = objAUX.FormatDec(ecfPgto.dValor, iCasasVlr, True).Replace(",", ".")

                ' PagamentoGeral is reused for the totals. Fields not reassigned here, such as
                ' type code, brands, CNPJ and authorization, keep the values of the last card or
                ' TEF row processed.
                PagamentoGeral.iCdFPSis = 3
                PagamentoGeral.sPagamento = sTefCartao

                PagamentoGeral.dValor = dTotalTEF + dTotalCartao

                ' The TEF code and description are set only when TEF money exists. dTotalTEF
                ' receives the combined amount, card rows included, so it is 80 in the example
                ' above.
                If dTotalTEF > 0 Then
                    strPagamento.sCodigoTEF = "3" 'o tipo de pagamento em si e não a bandeira ou modelo do cartao
                    strPagamento.sDescricaoTEF = PagamentoGeral.sPagamento
                    strPagamento.dTotalTEF = PagamentoGeral.dValor
                End If

                PagamentoGeral.sVlrPgto = objAUX.FormatDec(PagamentoGeral.dValor, iCasasVlr, True).Replace(",", ".")
                'e incluido na listagem
                strPagamento.Fiscal.Add(PagamentoGeral)
                strPagamento.ECF.Add(ecfPgto)
            End If

            '************************************************************************************************************************************************************************************
            '************************************************************************************************************************************************************************************

            If dtPagamento IsNot Nothing AndAlso dtPagamento.Rows.Count > 0 Then

                sMsg += "DEMAIS PAGAMENTOS" + vbNewLine

                For i As Integer = 0 To dtPagamento.Rows.Count - 1
                    ' Every tender row starts from new objects, so nothing carries over from the
                    ' card or TEF loops or from earlier rows.
                    ecfPgto = New Fiscal.Pagamento
                    PagamentoGeral = Nothing
                    Dim ecfPgtoNFCe As New Nfce.PagamentoNFCe
                    Dim nfePgto As New Nota.FormaPagamentoNFe
                    Dim satPgto As New SAT.PagamentoSat

                    With dtPagamento.Rows.Item(i)

                        ecfPgto = New Fiscal.Pagamento
                        PagamentoGeral = New clsFormasPagamentoCFCFe.PagamentoGeral
                        ecfPgtoNFCe = New Nfce.PagamentoNFCe
                        nfePgto = New Nota.FormaPagamentoNFe
                        satPgto = New SAT.PagamentoSat

                        sMsg += "AdmC" + vbNewLine
                        PagamentoGeral.sAdmC = String.Empty

                        sMsg += "CdFPSis" + vbNewLine
                        ' The system payment code is taken directly from COD_MEIO_PAGAMENTO.
                        PagamentoGeral.iCdFPSis = CInt(.Item("COD_MEIO_PAGAMENTO"))

                        ' indPag_pag defaults to 0 and becomes 1 only for the term-payment case
                        ' below.
                        nfePgto.indPag_pag = 0

                        sMsg += "sTpPgto" + vbNewLine
                        'SE FOR CARTÃO DEBITO OU CREDITO IRA SER MODIFICADO DE ACORDO COM O PAGAMENTO
                        Select Case .Item("COD_MEIO_PAGAMENTO")
                            ' COD_MEIO_PAGAMENTO is compared with MeioPagamentoSeven. Dinheiro
                            ' maps to "01", Cheque to "02", Outros to "99" and Pix to "17", each
                            ' described by its upper-cased enum name.
                            Case MeioPagamentoSeven.Dinheiro
                                PagamentoGeral.sTpPgto = Auxiliares.Publicas.objSTR.PadL(CStr(1), 2, "0"c)

                                sMsg += "Pagamento" + vbNewLine
                                PagamentoGeral.sPagamento = MeioPagamentoSeven.Dinheiro.ToString().ToUpper

                            Case MeioPagamentoSeven.Cheque
                                PagamentoGeral.sTpPgto = Auxiliares.Publicas.objSTR.PadL(CStr(2), 2, "0"c)

                                sMsg += "Pagamento" + vbNewLine
                                PagamentoGeral.sPagamento = MeioPagamentoSeven.Cheque.ToString().ToUpper

                            Case MeioPagamentoSeven.Convenio, MeioPagamentoSeven.Crediario, MeioPagamentoSeven.ContaCorrente
                                ' Convenio, Crediario and ContaCorrente share code "05" and the
                                ' Prazo description. They add their value to dTotalPrazo and mark
                                ' the NF-e entry with indPag_pag 1.
                                PagamentoGeral.sTpPgto = Auxiliares.Publicas.objSTR.PadL(CStr(5), 2, "0"c)

                                sMsg += "Pagamento" + vbNewLine
                                PagamentoGeral.sPagamento = MeioPagamentoSeven.Prazo.ToString().ToUpper

                                'soma total de a prazo
                                strPagamento.dTotalPrazo += Convert.ToDecimal(.Item("VLR_PAGAMENTO"))

                                nfePgto.indPag_pag = 1

                            Case MeioPagamentoSeven.Outros
                                PagamentoGeral.sTpPgto = Auxiliares.Publicas.objSTR.PadL(CStr(99), 2, "0"c)

                                sMsg += "Pagamento" + vbNewLine
                                PagamentoGeral.sPagamento = MeioPagamentoSeven.Outros.ToString().ToUpper
                            Case MeioPagamentoSeven.Pix
                                PagamentoGeral.sTpPgto = Auxiliares.Publicas.objSTR.PadL(CStr(17), 2, "0"c)

                                sMsg += "Pagamento" + vbNewLine
                                PagamentoGeral.sPagamento = MeioPagamentoSeven.Pix.ToString().ToUpper
                        End Select

                        ' Codes with no matching Case leave sTpPgto empty, so that row is skipped
                        ' and appears in no list.
                        If Not String.IsNullOrEmpty(PagamentoGeral.sTpPgto) Then

                            sMsg += "Valor" + vbNewLine
                            PagamentoGeral.dValor = CDec(.Item("VLR_PAGAMENTO"))

                            sMsg += "ValorStr" + vbNewLine
                            PagamentoGeral.sVlrPgto = objAUX.FormatDec(PagamentoGeral.dValor, iCasasVlr, True).Replace(",", ".")

                            ' The NFCe, NFe and SAT entries are copied here, before the refund
                            ' adjustment below, so they keep the row's own amount.
                            With PagamentoGeral
                                ecfPgtoNFCe.dValor = .dValor
                                ecfPgtoNFCe.sVlrPgto = .sVlrPgto
                                ecfPgtoNFCe.sTpPgto = .sTpPgto

                                nfePgto.tPag = .sTpPgto
                                nfePgto.vPag = .dValor

                                satPgto.sAdmC = .sAdmC
                                satPgto.sFormaPgt = ecfPgtoNFCe.sTpPgto
                                satPgto.dValor = ecfPgtoNFCe.dValor
                                satPgto.sValorPgt = ecfPgtoNFCe.sVlrPgto

                                'SE O PAGAMENTO REALIZADO FOR REEMBOLSO
                                If .sTpPgto = strPagamento.sCodPBMCFe AndAlso dTotalReembolso > 0 Then
                                    'como o resto ja faz parte do valor pago do reembolso incluo ele
                                    strPagamento.dTotalReembolso += .dValor

                                    'igualo o total a pagar com o reembolso
                                    .dValor += dTotalReembolso
                                    'revalorizo o total a pagar
                                    .sVlrPgto = objAUX.FormatDec(.dValor, iCasasVlr, True).Replace(",", ".")
                                    ' Zeroing the pending amount means only the first matching row
                                    ' absorbs the refund. Matching needs sTpPgto equal to
                                    ' sCodPBMCFe, which is "99" after a refund row, so only Outros
                                    ' rows qualify. Example: a refund card of 20 and an Outros row
                                    ' of 5 give strPagamento.dTotalReembolso 25 and ECF and Fiscal
                                    ' entries of 25. The NFCe, NFe and SAT entries stay at 5.
                                    dTotalReembolso = 0
                                End If
                            End With

                            With PagamentoGeral
                                ' The ECF entry mirrors PagamentoGeral after any refund
                                ' adjustment.
                                ecfPgto.iCdFPSis = .iCdFPSis
                                ecfPgto.sPagamento = .sPagamento
                                ecfPgto.dValor = .dValor
                                ecfPgto.sValor = .sVlrPgto
                            End With

                            ' One entry is appended to each of the five lists, so per-tender
                            ' entries stay aligned across formats.
                            strPagamento.ECF.Add(ecfPgto)
                            strPagamento.Fiscal.Add(PagamentoGeral)
                            strPagamento.NFCe.Add(ecfPgtoNFCe)
                            strPagamento.NFe.Add(nfePgto)
                            strPagamento.SAT.Add(satPgto)

                        End If

                    End With
                Next

            End If

            'CASO COM O REEMBOLSO NAO TENHA SIDO ACERTADO - POR ACONTECER TAMBEM COM TEF
            '- CRIO UM ITENS QUE VAI PARA PAGAMENTO EM OUTROS PARA QUE OS VALORES FIQUEM EQUIVALENTES VALOR PAGAR X VALORES PAGOS
            If dTotalReembolso > 0 Then
                ' Refund money that no Outros row absorbed becomes a synthetic Outros entry, with
                ' code 5 and type "99", in Fiscal and ECF only. For example, a refund of 20 paid
                ' alongside cash alone adds an OUTROS entry of 20.
                PagamentoGeral = New clsFormasPagamentoCFCFe.PagamentoGeral
                ecfPgto = New Fiscal.Pagamento

                sMsg += "AdmC" + vbNewLine
                PagamentoGeral.sAdmC = String.Empty

                sMsg += "CdFPSis" + vbNewLine
                PagamentoGeral.iCdFPSis = 5

                sMsg += "sTpPgto" + vbNewLine
                PagamentoGeral.sTpPgto = Auxiliares.Publicas.objSTR.PadL(CStr(99), 2, "0"c)

                sMsg += "Pagamento" + vbNewLine
                PagamentoGeral.sPagamento = MeioPagamentoSeven.Outros.ToString().ToUpper

                sMsg += "Valor" + vbNewLine
                PagamentoGeral.dValor = dTotalReembolso

                ' The pending amount is cleared after it has been copied into dValor, so the
                ' formatting below still sees the full value.
                dTotalReembolso = 0

                sMsg += "ValorStr" + vbNewLine
                PagamentoGeral.sVlrPgto = objAUX.FormatDec(PagamentoGeral.dValor, iCasasVlr, True).Replace(",", ".")

                With PagamentoGeral
                    ecfPgto.iCdFPSis = .iCdFPSis
                    ecfPgto.sPagamento = .sPagamento
                    ecfPgto.dValor = .dValor
                    ecfPgto.sValor = .sVlrPgto
                End With

                strPagamento.Fiscal.Add(PagamentoGeral)
                strPagamento.ECF.Add(ecfPgto)
            End If

            '************************************************************************************************************************************************************************************
            '************************************************************************************************************************************************************************************

        Catch ex As Exception
            ' Failures are rethrown with the method name as a prefix. The caller's sMsg still
            ' holds the last step name reached.
            Throw New Exception("MontaPagamento: " + ex.Message)
        End Try

    End Sub

#End Region

End Class
