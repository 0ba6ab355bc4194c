' Builds the fiscal-note product lines for checkout and spreads order-level charges across them.
' AlimentaProdutosNota reads the form's current item state (_strItensMov, _strItensOrc,
' _strItensRec, _strItensCtrl, plus the cashier and seller rows) into one Nota.NotaProduto. It
' looks up interstate ICMS rates for the client's state and appends the finished line to
' _strProdutoNota. DistribuirServicoNota then works over the accumulated list and adds
' proportional shares of the quote's service and freight values to each line's dDespesas and
' dFrete. The item fields must be loaded before each AlimentaProdutosNota call, and every line
' must exist before the distribution runs, because shares depend on each line's dProdUf.
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports Almevik
Imports TorneRia
Imports ClassNota

Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

#Region "Emissão"
    ''' <summary>
    ''' Returns True only after the line is added to _strProdutoNota. On any exception it shows a
    ''' message box, returns False and adds nothing. dVlrFreteProd is ByRef so the caller's freight
    ''' is consumed by the first line that reaches the interstate branch.
    ''' </summary>
    Private Function AlimentaProdutosNota(sCodTipoPrd As String, ByRef dVlrFreteProd As Decimal _
                                        , Optional sNroPedido As String = "" _
                                        , Optional sCodAlternativo As String = "" _
                                        , Optional sSeqFis As String = "" _
                                        , Optional sUnidade As String = "") As Boolean
        Dim objNoF As New Nota.NotaProduto
        Dim dtTable As New DataTable

        Try

            AlimentaProdutosNota = False

            ' Each optional argument, when non-empty, overrides the value taken from the current
            ' movement item.
            If sNroPedido <> String.Empty Then objNoF.sNroPedido = sNroPedido

            If sCodAlternativo <> String.Empty Then objNoF.sCodProduto = sCodAlternativo Else objNoF.sCodProduto = _strItensMov.sCOD_PRODUTO

            If sSeqFis <> String.Empty Then objNoF.iSeqFis = sSeqFis Else objNoF.iSeqFis = _strItensMov.sIDE_SEQFIS

            If sUnidade <> String.Empty Then objNoF.sCdUnidade = sUnidade Else objNoF.sCdUnidade = _strItensMov.sCOD_UNIDADE

            objNoF.sCdMaq = _drCaixa.Item("COD_TERMINAL").ToString()

            objNoF.dDesc1 = _strItensMov.dVLR_DESC_1
            objNoF.dDesc2 = _strItensMov.dVLR_DESC_2
            objNoF.dDesc3 = _strItensMov.dVLR_DESC_3
            objNoF.dDescCx = _strItensMov.dVLR_DESC_CAIXA
            objNoF.dQtde = _strItensMov.dQTD_PEDIDO
            objNoF.dVlrCpa = _strItensMov.dVLR_COMPRA
            objNoF.dVlrVda = _strItensMov.dVLR_ITEM
            objNoF.sDscProduto = If(_bTecnica, _strItensMov.sDSC_TECNICO, _strItensMov.sDSC_PRODUTO)
            objNoF.sNroVenda = _strItensMov.sNRO_MOVIMENTACAO
            objNoF.sCdCofins = _strItensMov.sCOD_COFINS
            objNoF.sCdCrm = _strItensMov.sNRO_CRM
            objNoF.sCdOrigem = _strItensMov.sCOD_ORIGEM
            objNoF.sCdPis = _strItensMov.sCOD_PIS
            ' A non-blank integration CFOP takes precedence over the item's regular CFOP.
            If If(_strItensMov.sNRO_CFOP_INTEGRACAO, "").Trim <> "" Then
                objNoF.sCfop = _strItensMov.sNRO_CFOP_INTEGRACAO
            Else
                objNoF.sCfop = _strItensMov.sNRO_CFOP
            End If

            objNoF.sCodBarra = _strItensMov.sCOD_PRODUTO
            objNoF.sCodSituacao = _strItensMov.sCOD_SITUACAO
            objNoF.sControle = _strItensMov.sFLG_CONTROLE
            objNoF.sDscClassificacao = _strItensMov.sDSC_CLASSIFICACAO
            objNoF.sOperacao = _strItensMov.sFLG_OPERACAO
            objNoF.sTributado = _strItensMov.sCOD_TRIBUTACAO
            objNoF.dEmbalagem = _strItensMov.dQTD_EMBALAGEM
            objNoF.dSituacao = _strItensMov.dPER_SITUACAO
            objNoF.dSubs = _strItensMov.dVLR_SUBSTITUICAO
            objNoF.dTributacao = _strItensMov.dPER_TRIBUTACAO
            objNoF.sDtFab = _strItensOrc.sDTA_FABRICACAO
            objNoF.sDtVal = _strItensOrc.sDTA_VENCIMENTO
            objNoF.sNroLote = _strItensOrc.sNRO_LOTE
            objNoF.dVlPmc = _strItensMov.dVLR_PMU
            objNoF.dVlrCpa = _strItensMov.dVLR_COMPRA

            ' Lot quantity is the full ordered quantity when a lot number exists, otherwise zero.
            If objNoF.sNroLote <> String.Empty Then
                objNoF.dQtLot = _strItensMov.dQTD_PEDIDO
            Else
                objNoF.dQtLot = 0
            End If

            objNoF.sCdUsu = _drVendedor("COD_USUARIO_SISTEMA")
            objNoF.sDesVen = _drVendedor("DSC_USUARIO_SISTEMA")

            ' Prescription data is copied only when a prescription date is present.
            If Convert.ToString(_strItensRec.sDTA_RECEITA) <> String.Empty Then
                objNoF.sCdRcta = _strItensRec.sDSC_NOTIFICACAO
                objNoF.sDtRcta = _strItensRec.sDTA_RECEITA
            End If

            objNoF.dVlrIpi = _strItensMov.dVLR_IPI
            objNoF.sDscCfop = _strItensMov.sDSC_CFOP
            objNoF.dPerCofins = _strItensMov.dPER_COFINS
            objNoF.dPerPis = _strItensMov.dPER_PIS
            objNoF.dDespesas = 0
            objNoF.dVlrUnit = objNoF.dVlrVda

            ' Line base is the unit sale price minus all four discounts, combined with the
            ' quantity by Arredondar. DistribuirServicoNota later weighs each line by this value.
            objNoF.dProdUf = ProPublicas.Arredondar("V", objNoF.dVlrVda - (objNoF.dDesc1 + objNoF.dDesc2 + objNoF.dDesc3 + objNoF.dDescCx), objNoF.dQtde, "", "S")

            objNoF.dFCPUF = _strItensMov.dPER_FCP
            objNoF.dValorFCPUF = _strItensMov.dVLR_FCP

            objNoF.sCEST = _strItensMov.sDSC_CEST
            objNoF.dPerSituacao = _strItensMov.dPER_SITUACAO
            objNoF.dPER_REDUCAO = _strItensMov.dPER_REDUCAO
            objNoF.scProdANVISA = If(_strItensCtrl.sCOD_MS, "").ToString.Trim
            objNoF.dPerMva = _strItensMov.dPER_MVA

            ' The item's NF-e message is appended after a space to any text already in sinfAdProd.
            If If(_strItensMov.sDSC_NFE_MENSAGEM, "").Trim <> "" Then
                objNoF.sinfAdProd = If(objNoF.sinfAdProd, "") & " " & _strItensMov.sDSC_NFE_MENSAGEM.Trim
            End If

            objNoF.dIcmsRetido = _strItensMov.dVALOR_ICMS_RETIDA
            objNoF.dIcmsSubstituto = _strItensMov.dVALOR_ICMS_SUBSTITUTO
            objNoF.dSubsRetido = _strItensMov.dVALOR_SUBSTITUICAO_RETIDA

            With _oComandoLocal

                ' Query parameters are cleared first so values from an earlier item on the shared
                ' command are not reused.
                .CommandText = ComandoClass.InterEstadual

                With .Parameters
                    .Clear()
                    .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                    .AddWithValue("@UF", publica.oCliDataRow.Item("UF").ToString().ToUpper())
                    .AddWithValue("@FLGOPERACAO", _strItensMov.sFLG_OPERACAO)
                    .AddWithValue("@PERORIGEM", _strItensMov.dPER_TRIBUTACAO)
                    .AddWithValue("@CODPRODUTO", _strItensMov.sCOD_PRODUTO)
                End With

            End With

            ' When the lookup fails or returns no row, the line keeps its movement-derived values
            ' and any pending freight stays unconsumed.
            If _oAdo.GenericReadSql(dtTable, _oComandoLocal, "TB_INTER_ESTADUAL") Then

                With objNoF
                    If dtTable.Rows.Count > 0 Then

                        .dIcmsUf = CType(dtTable.Rows(0).Item("PER_DESTINO"), Decimal)
                        ' Origin codes 1, 2, 3 and 8 force a fixed 4% interstate rate instead of
                        ' the table's PER_INTER.
                        If objNoF.sCdOrigem = "1" OrElse _
                           objNoF.sCdOrigem = "2" OrElse _
                           objNoF.sCdOrigem = "3" OrElse _
                           objNoF.sCdOrigem = "8" Then
                            .dInterEst = 4
                        Else
                            .dInterEst = CType(dtTable.Rows(0).Item("PER_INTER"), Decimal)
                        End If


                        ' Freight is folded into this line's base once, then zeroed so later lines
                        ' built with the same variable do not receive it again.
                        If dVlrFreteProd > 0 Then
                            .dProdUf = .dProdUf + dVlrFreteProd
                            dVlrFreteProd = 0
                        End If

                        ' Rate-difference amount between destination and interstate rates on the
                        ' base. Example: base 100, destination 18, interstate 12 gives |18 - 12| =
                        ' 6.
                        Dim dAliquotaST As Decimal = Math.Abs((.dIcmsUf * .dProdUf / 100) - (.dInterEst * .dProdUf / 100))

                        ' The difference is split by the origin and destination share percentages.
                        ' Example: PER_IORIGEM 0 and PER_IDESTINO 100 on 6 give 0 and 6. CInt
                        ' rounds each share to a whole number first.
                        .dValorIcmsUf = dAliquotaST * CInt((dtTable.Rows(0).Item("PER_IORIGEM"))) / 100
                        .dValorIcmsRem = dAliquotaST * CInt((dtTable.Rows(0).Item("PER_IDESTINO"))) / 100

                        dAliquotaST = ProPublicas.Arredondar("V", 1, dAliquotaST, "", "S")
                        .dValorIcmsUf = ProPublicas.Arredondar("V", 1, .dValorIcmsUf, "", "S")
                        .dValorIcmsRem = ProPublicas.Arredondar("V", 1, .dValorIcmsRem, "", "S")

                        ' The destination share percentage is recorded only when a destination
                        ' rate applies.
                        If .dIcmsUf > 0 Then
                            .dInterPart = CInt((dtTable.Rows(0).Item("PER_IDESTINO")))
                        Else
                            .dInterPart = 0
                        End If

                        ' The table's reduction percentage replaces the one copied from the
                        ' movement item.
                        .dPER_REDUCAO = dtTable.Rows(0).Item("PER_REDUCAO")

                    End If
                End With

            End If

            objNoF.dVlDscTv = 0


            _strProdutoNota.Add(objNoF)
            AlimentaProdutosNota = True

        Catch ex As Exception
            AlimentaProdutosNota = False
            MessageBox.Show(Me, ex.Message, "Erro AlimentaProdutosNota", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function
    ''' <summary>
    ''' Mutates the list entries in place. A line with a blank product code receives no share, and
    ''' nothing happens when the sale total is zero.
    ''' </summary>
    Private Sub DistribuirServicoNota(ByRef strProdutoNota As List(Of Nota.NotaProduto))

        Dim objNotaProduto As New Nota.NotaProduto
        Dim dPercentual As Decimal
        Dim dValorBase As Decimal
        Dim dValorParcial As Decimal
        
        Try

            'Distribui serviço
            If _strOrcamento.dVLR_SERVICO > 0 AndAlso _strVenda.dVLR_VENDA > 0 Then
                For iCont As Integer = 0 To strProdutoNota.Count - 1
                    If (If(strProdutoNota(iCont).sCodProduto, "").ToString.Trim <> "") Then
                        objNotaProduto = New Nota.NotaProduto
                        objNotaProduto = strProdutoNota(iCont)
                        ' Each share percentage is the line's dProdUf over the sale total,
                        ' formatted to two decimals, and then applied to the service value.
                        dPercentual = CDec(Auxiliares.Publicas.objAUX.FormatDec(((objNotaProduto.dProdUf * 100) / _strVenda.dVLR_VENDA), 2, True))
                        dValorBase = CDec(Auxiliares.Publicas.objAUX.FormatDec(((_strOrcamento.dVLR_SERVICO * dPercentual) / 100), 2, True))
                        dValorParcial += dValorBase
                        ' The rounding remainder goes to the last index only. Example: service 10
                        ' over three equal lines gives 3.33 each, totalling 9.99, so the last line
                        ' gets 3.34. No top-up happens if that last entry has a blank code or if
                        ' the shares already meet or exceed the service value.
                        If iCont = strProdutoNota.Count - 1 AndAlso _strOrcamento.dVLR_SERVICO > dValorParcial Then
                            dValorBase += _strOrcamento.dVLR_SERVICO - dValorParcial
                            dValorParcial += _strOrcamento.dVLR_SERVICO - dValorParcial
                        End If

                        objNotaProduto.dDespesas += dValorBase
                        ' Writing the entry back keeps the change whether NotaProduto is a value
                        ' type or a reference type.
                        strProdutoNota(iCont) = objNotaProduto
                    End If
                Next
            End If

            ' Accumulators are reset so the freight distribution starts its running total from
            ' zero.
            dValorBase = 0
            dValorParcial = 0

            'Distribui frete 
            If _strOrcamento.dVLR_FRETE > 0 AndAlso _strVenda.dVLR_VENDA > 0 Then
                For iCont As Integer = 0 To strProdutoNota.Count - 1
                    If (If(strProdutoNota(iCont).sCodProduto, "").ToString.Trim <> "") Then
                        objNotaProduto = New Nota.NotaProduto
                        objNotaProduto = strProdutoNota(iCont)
                        dPercentual = CDec(Auxiliares.Publicas.objAUX.FormatDec(((objNotaProduto.dProdUf * 100) / _strVenda.dVLR_VENDA), 2, True))
                        dValorBase = CDec(Auxiliares.Publicas.objAUX.FormatDec(((_strOrcamento.dVLR_FRETE * dPercentual) / 100), 2, True))
                        dValorParcial += dValorBase
                        If iCont = strProdutoNota.Count - 1 AndAlso _strOrcamento.dVLR_FRETE > dValorParcial Then
                            dValorBase += _strOrcamento.dVLR_FRETE - dValorParcial
                            dValorParcial += _strOrcamento.dVLR_FRETE - dValorParcial
                        End If

                        ' The same proportional split and last-line remainder rule as the service
                        ' pass, added to dFrete.
                        objNotaProduto.dFrete += dValorBase
                        strProdutoNota(iCont) = objNotaProduto
                    End If
                Next
            End If


        Catch ex As Exception
            ' Failures are rethrown with the original message, leaving the caller to handle or
            ' display them.
            Throw New Exception("Erro DsitribuirServicoNota" & ControlChars.NewLine & ex.Message)
        End Try


    End Sub
#End Region

End Class
