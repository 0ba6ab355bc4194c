' Appends one payment entry for a sale to the sale structure passed by reference, and for "CA",
' "CR", "CH" and "RE" payments also appends financial title entries built from rows that
' ClassCaixa.BuscaCxc returns. Each call grows strVda.strPag by exactly one slot, so the order of
' calls sets each payment's sequence number. The payment is filled first because the title rows
' reuse its number, sequence and possibly negated value. Any exception is rethrown with
' "Pagamento" in front of the original message.
Imports System.Net.Mail
Imports Auxiliares.Publicas
Imports TorneRia
Imports Almevik.Produto.Item
Imports Conexao.Util

Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

#Region "DECLARA OBJETOS"
#End Region

#Region "MONTA/DECOMPOE"
    ''' <summary>
    ''' sPagto is the raw payment code that drives every branch, dValor is written only when
    ''' positive, sMvcx equal to "S" (any case) flips the sign, and sStamp is passed through
    ''' unchanged to BuscaCxc.
    ''' </summary>
    Private Function Pagamento(ByVal sUser As String, ByVal sPagto As String, ByVal dValor As Decimal, ByVal sMvcx As String, ByVal sStamp As String, ByRef strVda As ClassEstrutura.Dados) As Boolean
        Dim dtTmp As New DataTable

        Dim sCLI As New String(String.Empty)
        Dim sCONS As New String(String.Empty)

        Try
            Pagamento = Nothing

            ' ReDim to the current Length adds exactly one slot, because VB array bounds are upper
            ' indexes (a 2-element array becomes 3), so the new payment is always the last
            ' element.
            If strVda.strPag Is Nothing Then
                ReDim strVda.strPag(0)
            Else
                ReDim Preserve strVda.strPag(strVda.strPag.Length)
            End If

            ' Resetting the new slot to Nothing gives every field its default, so dVLR_PAGAMENTO
            ' stays 0 when dValor is not positive.
            strVda.strPag(strVda.strPag.Length - 1) = Nothing
            With strVda.strPag(strVda.strPag.Length - 1)
                .sNRO_PAGAMENTO = strVda.strVenda.sNRO_VENDA
                .sDTA_HRA_MOVIMENTACAO = strVda.strVenda.sDTA_HRA_VENDA
                .sCOD_USUARIO_SISTEMA = sUser
                .sCOD_MEIO_PAGAMENTO = VerificaPagto(sPagto)

                ' A cash ("DN") payment is marked settled ("Q") unless the sale status is "D" or
                ' "C", in which case it copies the sale status like every other payment code.
                If sPagto = "DN" Then
                    If strVda.strVenda.sSTS_VENDA <> "D" AndAlso strVda.strVenda.sSTS_VENDA <> "C" Then
                        .sSTS_PAGAMENTO = "Q"
                    Else
                        .sSTS_PAGAMENTO = strVda.strVenda.sSTS_VENDA
                    End If
                Else
                    .sSTS_PAGAMENTO = strVda.strVenda.sSTS_VENDA
                End If
                .sCOD_CONSUMIDOR = String.Empty
                .sCOD_CLIENTE = String.Empty
                .sCOD_LOJA = strVda.strVenda.sCOD_LOJA

                ' Takes the client and consumer codes from the first strDados entry whose client
                ' code is not empty; a Nothing code compares equal to String.Empty in VB, so such
                ' entries are skipped as well.
                If strVda.strDados IsNot Nothing Then
                    For i As Integer = 0 To strVda.strDados.Length - 1
                        If strVda.strDados(i).sCOD_CLIENTE <> String.Empty Then
                            .sCOD_CONSUMIDOR = strVda.strDados(i).sCOD_CONSUMIDOR
                            .sCOD_CLIENTE = strVda.strDados(i).sCOD_CLIENTE
                            Exit For
                        End If
                    Next
                End If

                ' Sequence is the 1-based position of this payment, e.g. the third payment of a
                ' sale gets 3.
                .iIDE_SEQFIS = strVda.strPag.Length
                If dValor > 0 Then
                    .dVLR_PAGAMENTO = dValor
                End If
                ' Sign is flipped after the assignment, so dValor 50 with sMvcx "s" stores -50,
                ' and dValor 0 stays 0.
                If (sMvcx.ToUpper = "S") Then
                    .dVLR_PAGAMENTO = .dVLR_PAGAMENTO * -1
                End If
            End With

            If sPagto = "CA" OrElse sPagto = "CR" OrElse sPagto = "CH" OrElse sPagto = "RE" Then
                ' "RE" titles need the client and consumer codes in local variables so they can be
                ' copied into both strTitVda and the title's related-party code below.
                If sPagto = "RE" Then
                    For i As Integer = 0 To strVda.strDados.Length - 1
                        If strVda.strDados(i).sCOD_CLIENTE IsNot Nothing AndAlso strVda.strDados(i).sCOD_CLIENTE <> String.Empty Then
                            sCLI = strVda.strDados(i).sCOD_CLIENTE
                            sCONS = strVda.strDados(i).sCOD_CONSUMIDOR
                            Exit For
                        End If
                    Next
                End If

                dtTmp = New DataTable

                ' Cash-register titles are looked up only for sales whose status is neither "D"
                ' nor "C"; otherwise dtTmp stays empty and no titles are added.
                If strVda.strVenda.sSTS_VENDA <> "D" AndAlso strVda.strVenda.sSTS_VENDA <> "C" Then
                    Try
                        ' The last argument pair tells BuscaCxc whether this is an "RE" lookup and
                        ' passes the stamp through; the amount passed is the payment value already
                        ' signed above.
                        dtTmp = ClassCaixa.BuscaCxc(strVda.strVenda.sDTA_HRA_VENDA, strVda.strVenda.sNRO_VENDA, sPagto, strVda.strVenda.sCOD_CAIXA, strVda.strPag(strVda.strPag.Length - 1).dVLR_PAGAMENTO, sPagto = "RE", sStamp)
                    Catch ex As Exception
                        ' A lookup failure is shown to the user instead of aborting, and
                        ' processing continues with the empty table, so the payment entry is kept
                        ' without titles.
                        Dim sMes As String = String.Empty
                        sMes = "Pagamento (" & strVda.strVenda.sNRO_VENDA & "- " & strVda.strVenda.sDTA_HRA_VENDA & ")" & Chr(13) & Chr(10)
                        sMes &= ex.Message

                        Mensagem(sMes, False)
                    End Try
                End If

                If dtTmp.Rows.Count > 0 Then
                    ' One title entry is appended to strTitulo per returned row, using the same
                    ' grow-by-one pattern as the payment array.
                    For i As Integer = 0 To dtTmp.Rows.Count - 1
                        '30/04/2018 Preencher array com titulos financeiros
                        If strVda.strTitulo Is Nothing Then
                            ReDim strVda.strTitulo(0)
                        Else
                            ReDim Preserve strVda.strTitulo(strVda.strTitulo.Length)
                        End If

                        strVda.strTitulo(strVda.strTitulo.Length - 1) = Nothing
                        With strVda.strTitulo(strVda.strTitulo.Length - 1)
                            ' Card titles take the card description from the NR_FONE column and
                            ' the card type from TP_CAR; the open status and zero value set here
                            ' are replaced further down once the row's value is known.
                            If sPagto = "CA" OrElse sPagto = "CR" Then
                                If strVda.strTitVda Is Nothing Then
                                    ReDim strVda.strTitVda(0)
                                Else
                                    ReDim Preserve strVda.strTitVda(strVda.strTitVda.Length)
                                End If

                                .sCOD_RELACIONADO = String.Empty
                                .sNRO_TELEFONE = String.Empty
                                .sDDD_TELEFONE = String.Empty
                                .sDSC_CARTAO = dtTmp.Rows(i)("NR_FONE").ToString
                                .sFLG_CARTAO = dtTmp.Rows(i)("TP_CAR").ToString
                                .sFLG_TITULO_FINANCEIRO = "A"
                                .sSTS_TITULO_FINANCEIRO = "A"
                                .dVLR_PAGAMENTO = 0
                                .sDTA_PAGAMENTO = String.Empty
                                .sNRO_CHEQUE = String.Empty

                                ' Card titles share the sequence number of the payment they belong
                                ' to.
                                .iIDE_SEQFIS = strVda.strPag(strVda.strPag.Length - 1).iIDE_SEQFIS
                                .sNRO_TITULO_FINANCEIRO = String.Empty
                            ElseIf sPagto = "CH" Then
                                If strVda.strTitVda Is Nothing Then
                                    ReDim strVda.strTitVda(0)
                                Else
                                    ReDim Preserve strVda.strTitVda(strVda.strTitVda.Length)
                                End If

                                .sCOD_RELACIONADO = String.Empty
                                ' Cheque titles store the phone, area code and cheque number
                                ' (NR_DOC2) from the row.
                                .sNRO_TELEFONE = dtTmp.Rows(i)("NR_FONE").ToString
                                .sDDD_TELEFONE = dtTmp.Rows(i)("NR_DDD").ToString
                                .sDSC_CARTAO = String.Empty
                                .sFLG_CARTAO = String.Empty
                                .sFLG_TITULO_FINANCEIRO = "H"
                                .sNRO_CHEQUE = dtTmp.Rows(i)("NR_DOC2").ToString
                                ' A cheque dated on or before the company's billing date in
                                ' drEmpresa is treated as already paid: status "Q", payment date
                                ' and value from the row, with value 0 when VL_DOC is empty. A
                                ' later-dated cheque stays open with no payment.
                                If (oData.CToD(dtTmp.Rows(i)("DT_AUX").ToString) <= drEmpresa("DTA_FATURAMENTO")) Then
                                    .sSTS_TITULO_FINANCEIRO = "Q"
                                    .sDTA_PAGAMENTO = oData.CToS(dtTmp.Rows(i)("DT_AUX").ToString)

                                    If dtTmp.Rows(i)("VL_DOC").ToString <> String.Empty Then
                                        .dVLR_PAGAMENTO = Convert.ToDecimal(dtTmp.Rows(i)("VL_DOC"))
                                    Else
                                        .dVLR_PAGAMENTO = 0
                                    End If
                                Else
                                    .sSTS_TITULO_FINANCEIRO = "A"
                                    .dVLR_PAGAMENTO = 0
                                    .sDTA_PAGAMENTO = String.Empty
                                End If

                                ' A numeric HR_STAMP overrides the cheque title's sequence;
                                ' otherwise the payment's sequence is reused.
                                If dtTmp.Rows(i)("HR_STAMP").ToString <> String.Empty AndAlso objAUX.TestNumero(dtTmp.Rows(i)("HR_STAMP").ToString) Then
                                    .iIDE_SEQFIS = dtTmp.Rows(i)("HR_STAMP").ToString
                                Else
                                    .iIDE_SEQFIS = strVda.strPag(strVda.strPag.Length - 1).iIDE_SEQFIS
                                End If
                                .sNRO_TITULO_FINANCEIRO = String.Empty
                            Else
                                ' For "RE", a matching sale-title link is appended to strTitVda
                                ' holding the document number, client, store, sale number and sale
                                ' date, and the same document number becomes the title number; the
                                ' consumer code is written only when one was found.
                                If sPagto = "RE" Then
                                    If strVda.strTitVda Is Nothing Then
                                        ReDim strVda.strTitVda(0)
                                    Else
                                        ReDim Preserve strVda.strTitVda(strVda.strTitVda.Length)
                                    End If
                                    With strVda.strTitVda(strVda.strTitVda.Length - 1)
                                        .sNRO_TITULO = dtTmp.Rows(i)("NR_DOC").ToString
                                        .sCOD_CLIENTE = sCLI
                                        If sCONS <> String.Empty Then
                                            .sCOD_CONSUMIDOR = sCONS
                                        End If
                                        .sCOD_LOJA = strVda.strVenda.sCOD_LOJA
                                        .sDTA_GERACAO_TITULO = strVda.strVenda.sDTA_HRA_VENDA
                                        .sDTA_HRA_VENDA = strVda.strVenda.sDTA_HRA_VENDA
                                        .sNRO_VENDA = strVda.strVenda.sNRO_VENDA
                                    End With

                                    strVda.strTitulo(strVda.strTitulo.Length - 1).sNRO_TITULO_FINANCEIRO = dtTmp.Rows(i)("NR_DOC").ToString
                                End If

                                .sNRO_TELEFONE = String.Empty
                                .sDDD_TELEFONE = String.Empty
                                .sDSC_CARTAO = String.Empty
                                .sFLG_CARTAO = String.Empty
                                ' These titles (every code other than "CA", "CR" and "CH", which
                                ' in practice means "RE") are flagged "C", stay open, and use the
                                ' 0-based row index as sequence.
                                .sFLG_TITULO_FINANCEIRO = "C"
                                .sSTS_TITULO_FINANCEIRO = "A"
                                .dVLR_PAGAMENTO = 0
                                .sDTA_PAGAMENTO = String.Empty
                                .sNRO_CHEQUE = String.Empty

                                .sCOD_RELACIONADO = sCLI
                                .iIDE_SEQFIS = i
                            End If

                            .sCOD_BAIXA = String.Empty
                            '02/10/2013
                            If dtTmp.Rows(i)("cd_bco").ToString.Trim.Length = 4 Then
                                .sCOD_BANCO = dtTmp.Rows(i)("cd_bco").ToString.Trim.Substring(1, 3)
                            Else
                                .sCOD_BANCO = dtTmp.Rows(i)("cd_bco").ToString.Trim
                            End If
                            .sCOD_CAIXA = strVda.strVenda.sCOD_CAIXA
                            .sCOD_ESTADO_TITULO = "T"
                            .sCOD_LOJA = strVda.strVenda.sCOD_LOJA
                            .sCOD_MOTIVO_ESTORNO = String.Empty
                            .sCOD_PLANO_CONTAS = String.Empty
                            .sCOD_SALDO = String.Empty
                            .sCOD_TIPO_DOCUMENTO = dtTmp.Rows(i)("TP_DOC").ToString
                            .sDSC_OBSERVACAO = String.Empty
                            .sDTA_EMISSAO = strVda.strVenda.sDTA_HRA_VENDA
                            .sDTA_HRA_MOVIMENTACAO = strVda.strVenda.sDTA_HRA_VENDA
                            .sDTA_PAGAMENTO_ANTERIOR = String.Empty
                            .sFLG_CTA = "R"
                            ' The title keeps the raw payment code, so readers of strTitulo can
                            ' tell card, cheque and "RE" titles apart.
                            .sFLG_SERVICO = sPagto
                            .sDTA_TITULO_FINANCEIRO = strVda.strVenda.sDTA_HRA_VENDA
                            '30/06/2015
                            If dtTmp.Rows(i)("DT_AUX").ToString.Trim <> String.Empty Then
                                .sDTA_VENCIMENTO = oData.CToS(dtTmp.Rows(i)("DT_AUX"))
                            Else
                                .sDTA_VENCIMENTO = dtTmp.Rows(i)("DT_VENC")
                            End If
                            .sFLG_DATA_FIXA = "N"
                            .sFLG_PAGAMENTO = String.Empty
                            .sNRO_AGENCIA = dtTmp.Rows(i)("NR_AGEN").ToString
                            .sNRO_AUTORIZACAO = dtTmp.Rows(i)("NR_AUT").ToString
                            .sNRO_CGCPF = dtTmp.Rows(i)("NR_CGCPF").ToString
                            .sNRO_CONTA = String.Empty
                            .sNRO_CONTROLE = String.Empty
                            .sNRO_DOCUMENTO = dtTmp.Rows(i)("NR_DOC").ToString
                            .sNRO_DOCUMENTO_PAGO = String.Empty
                            .sNRO_PAGAMENTO = strVda.strPag(strVda.strPag.Length - 1).sNRO_PAGAMENTO
                            .sNRO_PEDIDO = String.Empty
                            .sNRO_PRACA = dtTmp.Rows(i)("PRACA").ToString
                            .sNRO_TITULO_BANCARIO = String.Empty
                            .sNRO_TITULO_GERADO = String.Empty

                            .dVLR_ACRESCIMO = 0
                            .dVLR_DESCONTO = 0
                            .dVLR_ENCARGOS = 0
                            .dVLR_JUROS = 0
                            .dVLR_PEDIDO = 0
                            ' Title value is set only when VL_DOC is not empty; otherwise it keeps
                            ' the default from the reset above.
                            If dtTmp.Rows(i)("VL_DOC").ToString <> String.Empty Then
                                .dVLR_TITULO = Convert.ToDecimal(dtTmp.Rows(i)("VL_DOC"))
                            End If

                            ' Card titles are settled at once: paid value equals title value,
                            ' payment date equals the sale date, and status becomes "Q", replacing
                            ' the "A" set earlier.
                            If sPagto = "CA" OrElse sPagto = "CR" Then
                                .dVLR_PAGAMENTO = .dVLR_TITULO
                                .sDTA_PAGAMENTO = .sDTA_TITULO_FINANCEIRO
                                .sSTS_TITULO_FINANCEIRO = "Q"
                            End If

                            If dtTmp.Rows(i)("QT_PARC").ToString <> String.Empty Then
                                .iNRO_PARCELA = Convert.ToInt32(dtTmp.Rows(i)("QT_PARC"))
                            End If
                            ' The current installment is taken from HR_STAMP only when it is an
                            ' integer, otherwise 0, while QT_PARC gives the total installment
                            ' count.
                            If objAUX.TestNumeroInt(dtTmp.Rows(i)("HR_STAMP").ToString) Then
                                .iNRO_PARCELA_ATUAL = Convert.ToInt32(dtTmp.Rows(i)("HR_STAMP"))
                            Else
                                .iNRO_PARCELA_ATUAL = 0
                            End If

                            .iNRO_PERIODO = 0
                            If strVda.strVenda.sSTS_VENDA = "C" Then
                                .sSTS_TITULO_FINANCEIRO = "C"
                            End If
                        End With
                    Next
                End If
            End If

        Catch ex As Exception
            ' The original exception is wrapped, so only its message reaches the caller, prefixed
            ' by the function name and a line break.
            Throw New Exception("Pagamento" & Chr(13) & Chr(10) _
                                & ex.Message)
        End Try
    End Function

#End Region

End Class
