' Builds the product section of the NFe text file. MontaProdutos first merges the incoming items
' through UnificarProdutosNFe. For each merged item it works out the gross value, discount and net
' value, and adds them into the totals on strNota. It then appends one record line to sArquivo,
' which the caller passes in and which is only ever added to. Each line is a fixed-width block
' that starts with "10", followed by semicolon-separated groups divided by "|". Extra text from
' the merge is appended after all item lines only when the note has no reference numbers.
Imports Auxiliares.Publicas

Partial Public Class Nota
    'PRIVATE
    Private Shared Sub MontaProdutos(ByRef sArquivo As String, ByRef strProduto As List(Of NotaProduto),
                                     ByRef strProdUnico As List(Of NotaProduto), strDadosNota As DadosNota,
                                     ByRef strNota As Db_Nota, ByRef sCoo As String,
                                     ByVal iDescricao As Int32, ByVal sCodCfop As String, ByVal sDesCfop As String,
                                     sUsuario As String, ByRef dOutras As Decimal)
        'Sub para montar o arquivo TXT para NFe

        Dim dVlBrt As Decimal = 0
        Dim dTotBrt As Decimal = 0
        Dim dVlDsc As Decimal = 0
        Dim dVlLiq As Decimal = 0
        Dim dTotOutras As Decimal = 0
        Dim dTotQtde As Decimal = 0
        Dim ItemProd As NotaProduto

        Try
            ' sAdicional starts as Nothing and is passed to the merge, so the check at the end
            ' guards both the Nothing case and the empty-text case before appending it.
            Dim sAdicional As System.Text.StringBuilder = Nothing
            ' dOutras is reset here, so any value the caller passed in is discarded. It then
            ' gathers the rounded dDespesas of every merged item.
            dOutras = 0

            ' From here on, strProdUnico holds the merged list. Every total and every record below
            ' comes from merged items, not from strProduto.
            strProdUnico = UnificarProdutosNFe(strProduto, sAdicional, sCoo, sCodCfop, sDesCfop)

            For i As Int32 = 0 To strProdUnico.Count - 1

                ItemProd = strProdUnico(i)

                ' Gross value of the line, taken from unit price and quantity through Arredondar
                ' in mode "V". It feeds the note totals, the net value and the gross field near
                ' the end of the record.
                dVlBrt = Almevik.ProPublicas.Arredondar("V", ItemProd.dVlrUnit, ItemProd.dQtde, "", "S"c)

                ' The item discount is the sum of the four discount fields. With dDesc1 5, dDesc2
                ' 0, dDesc3 0 and dDescCx 2, dVldscPro is 7.
                ItemProd.dVldscPro = ItemProd.dDesc1 + ItemProd.dDesc2 + ItemProd.dDesc3 + ItemProd.dDescCx
                ' dVlDscTv is forced to zero, so the field written for it in the lot group always
                ' shows a zero amount.
                ItemProd.dVlDscTv = 0
                ItemProd.dVlPro = dVlBrt - ItemProd.dVldscPro

                strNota.dVlBrt = strNota.dVlBrt + dVlBrt
                ' The totals take dVlPro and dVldscPro as they are. For example, gross 100, dDesc1 5 and
                ' dDescCx 2 give dVlPro 93, net 93 and discount 7.
                strNota.dVlLiq = strNota.dVlLiq + ItemProd.dVlPro
                strNota.dVlDsc = strNota.dVlDsc + ItemProd.dVldscPro

                ' The net value is added into exactly one bucket, chosen by the tax code: "I" goes
                ' to dVlIsento, "F" to dVlrSubst and "T" to dVlIcms. Any other code adds to none
                ' of them, but it still counts in dVlLiq.
                If ItemProd.sTributado.ToString = "I" Then
                    strNota.dVlIsento = strNota.dVlIsento + ItemProd.dVlPro
                ElseIf ItemProd.sTributado.ToString = "F" Then
                    strNota.dVlrSubst = strNota.dVlrSubst + ItemProd.dVlPro
                ElseIf ItemProd.sTributado.ToString = "T" Then
                    strNota.dVlIcms = strNota.dVlIcms + ItemProd.dVlPro
                End If

                ' Writes the item back into the list so the computed dVldscPro, dVlDscTv and
                ' dVlPro are stored in strProdUnico.
                strProdUnico(i) = ItemProd

                ' Produtos
                sArquivo = sArquivo + "10"
                ' Fixed-width block: every field is padded to a set width, so field order and
                ' widths must not change. The description width comes from iDescricao.
                sArquivo = sArquivo + objSTR.PadL(Trim(ItemProd.sCodProduto.ToString), 16, " "c)
                sArquivo = sArquivo + objSTR.PadR(Trim(ItemProd.sDscProduto.ToString), iDescricao, " "c)
                sArquivo = sArquivo + "0"
                sArquivo = sArquivo + objSTR.PadR(ItemProd.sTributado.ToString, 2, " "c)
                sArquivo = sArquivo + objSTR.PadR(Trim(ItemProd.sCdUnidade.ToString), 2, " "c)
                ' Quantity is formatted with three decimals, passed through SetPoint and
                ' left-padded with zeros to 9 characters. The money fields after it use two
                ' decimals and 12 characters.
                sArquivo = sArquivo + objSTR.PadL(objSTR.SetPoint(objAUX.FormatDec(ItemProd.dQtde, 3, True), 3, 0, " "c), 9, "0"c)
                sArquivo = sArquivo + objSTR.PadL(objSTR.SetPoint(objAUX.FormatDec(ItemProd.dVlrUnit, 2, True), 2, 0, " "c), 12, "0"c)
                sArquivo = sArquivo + objSTR.PadL(objSTR.SetPoint(objAUX.FormatDec(ItemProd.dVldscPro, 2, True), 2, 0, " "c), 12, "0"c)
                ' Net value is recomputed here as gross minus discount, which is the same amount
                ' stored in dVlPro.
                sArquivo = sArquivo + objSTR.PadL(objSTR.SetPoint(objAUX.FormatDec(dVlBrt - ItemProd.dVldscPro, 2, True), 2, 0, " "c), 12, "0"c)
                ' The rate is written only when it is positive and the item code is "T". Every
                ' other case fills the 4-character slot with "0000".
                If ItemProd.dTributacao > 0 Then
                    If ItemProd.sTributado.ToString = "T" Then
                        sArquivo = sArquivo + objSTR.PadR(objSTR.SetPoint(objAUX.FormatDec(ItemProd.dTributacao, 2, True), 2, 0, " "c), 4, " "c)
                    Else
                        sArquivo = sArquivo + objSTR.PadR("0000", 4, " "c)
                    End If
                Else
                    sArquivo = sArquivo + objSTR.PadR("0000", 4, " "c)
                End If

                sArquivo = sArquivo + "0000"
                ' sUsuario is left-padded to 5 characters.
                sArquivo = sArquivo + objSTR.PadL(sUsuario, 5, " "c)
                sArquivo = sArquivo + objSTR.PadL(ItemProd.sDesVen.ToString, 20, " "c)
                sArquivo = sArquivo + objSTR.PadL(ItemProd.sCdCrm.ToString, 20, " "c)
                'Receitas
                sArquivo = sArquivo + objSTR.PadL(ItemProd.sCdUsu.ToString, 20, " "c)
                sArquivo = sArquivo + objSTR.PadL(ItemProd.sCdRcta.ToString, 20, " "c) 'CODIGO DA RECEITA MEDICO
                sArquivo = sArquivo + objSTR.PadL(ItemProd.sDtRcta.ToString, 8, " "c)
                sArquivo = sArquivo + objSTR.PadR(ItemProd.sDscClassificacao.ToString, 10, " "c)
                sArquivo = sArquivo + objSTR.PadL(ItemProd.sCfop.ToString, 4, " "c)
                sArquivo = sArquivo + objSTR.PadR(ItemProd.sDscCfop.ToString, 20, " "c)
                sArquivo = sArquivo + objSTR.PadL(ItemProd.sCodSituacao.ToString, 3, " "c)
                ' Two blanks fill a fixed slot between the situation code and the one-character
                ' tax code.
                sArquivo = sArquivo + Space(2)
                sArquivo = sArquivo + objSTR.PadL(ItemProd.sTributado.ToString.Trim, 1, " "c)
                sArquivo = sArquivo + objSTR.PadL(objSTR.SetPoint(objAUX.FormatDec(ItemProd.dVlrIpi, 2, True), 2, 0, " "c), 4, "0"c)
                sArquivo = sArquivo + " "
                sArquivo = sArquivo + objSTR.PadR(ItemProd.sNroLote.ToString, 30, " "c)
                sArquivo = sArquivo + objSTR.PadL(ItemProd.sCodProduto.ToString, 16, " "c)
                'Outros
                sArquivo = sArquivo + objSTR.PadL(ItemProd.sCodBarra.ToString, 16, " "c)
                ' This "|" ends the fixed-width block. The fields that follow are separated by ";"
                ' and are not all padded.
                sArquivo = sArquivo + "|"
                'Lotes
                sArquivo = sArquivo + ItemProd.sDtFab.ToString + ";"
                sArquivo = sArquivo + ItemProd.sDtVal.ToString + ";"
                sArquivo = sArquivo + objSTR.PadL(objSTR.SetPoint(objAUX.FormatDec(ItemProd.dQtLot, 0, True), 3, 0, " "c), 9, "0"c) + ";"
                sArquivo = sArquivo + objSTR.PadL(objSTR.SetPoint(objAUX.FormatDec(ItemProd.dVlPmc, 2, True), 2, 0, " "c), 9, "0"c) + ";"
                sArquivo = sArquivo + Trim(objSTR.SetPoint(objAUX.FormatDec(ItemProd.dVlPro, 2, True), 2, 0, " "c)) + ";"
                sArquivo = sArquivo + Trim(objSTR.SetPoint(objAUX.FormatDec(ItemProd.dVldscPro, 2, True), 2, 0, " "c)) + ";"
                sArquivo = sArquivo + Trim(objSTR.SetPoint(objAUX.FormatDec(ItemProd.dVlDscTv, 2, True), 2, 0, " "c)) + ";"

                'Tributo
                If ItemProd.sTributado.ToString = "F" Then
                    sArquivo = sArquivo + objSTR.PadR(objSTR.SetPoint(objAUX.FormatDec(ItemProd.dTributacao, 2, True), 2, 0, " "c), 4, "0"c) + ";"
                Else
                    sArquivo = sArquivo + objSTR.PadR("0", 4, "0"c) + ";"
                End If

                sArquivo = sArquivo + Trim(objSTR.SetPoint(objAUX.FormatDec(ItemProd.dVlrUnit, 4, True), 4, 0, " "c)) + ";"
                sArquivo = sArquivo + Trim(objSTR.PadL(ItemProd.sCdOrigem.ToString, 1, " "c)) + ";"

                ' When the company flag FLG_ARREDONDAMENTO is "S", the gross value is written
                ' through objAUX.Arred. Otherwise it goes through objAUX.Trunca, both to two
                ' decimals.
                If drEmpresa("FLG_ARREDONDAMENTO").ToString = "S" Then
                    sArquivo = sArquivo + Trim(objSTR.SetPoint(objAUX.FormatDec(objAUX.Arred(dVlBrt, 2), 2, True), 2, 0, " "c)) + ";"
                Else
                    sArquivo = sArquivo + Trim(objSTR.SetPoint(objAUX.FormatDec(objAUX.Trunca(dVlBrt, 2), 2, True), 2, 0, " "c)) + ";"
                End If

                ' PIS and COFINS codes are written as they stand. Their rates are formatted to two
                ' decimals and left-padded with zeros to 5 characters.
                sArquivo = sArquivo & ItemProd.sCdPis & ";" &
                                      objSTR.PadL(objSTR.SetPoint(objAUX.FormatDec(ItemProd.dPerPis, 2, True), 2, 0, " "c), 5, "0"c) & ";" &
                                      ItemProd.sCdCofins & ";" &
                                      objSTR.PadL(objSTR.SetPoint(objAUX.FormatDec(ItemProd.dPerCofins, 2, True), 2, 0, " "c), 5, "0"c) & ";"
                sArquivo = sArquivo + objSTR.SetPoint(objAUX.FormatDec(ItemProd.dPER_REDUCAO, 4, True), 4, 0, " "c).Trim() + ";"
                sArquivo = sArquivo + "0000;"

                ' This rounded dDespesas is the same amount added into dOutras at the end of the
                ' loop, so the file and the caller's total agree.
                sArquivo = sArquivo + objSTR.SetPoint(objAUX.FormatDec(Math.Round(ItemProd.dDespesas, 2), 2, True), 2, 0, " "c) + ";" 'III - OUTRAS DESPESAS ACESSORIAS P N PIS NEM PARA A COFINS
                sArquivo = sArquivo & ItemProd.sNroPedido & ";" 'IV Nº PEDIDO
                sArquivo = sArquivo & ItemProd.iSeqFis & ";" ' V Nº SEQUENCIA DO ITEM NO PEDIDO DE VENDA
                sArquivo = sArquivo & ItemProd.sCodAlt & ";" ' VI - CODIGO DE BARRAS EAN P PRODUTOS VINCUADOS A ST
                sArquivo = sArquivo & ItemProd.sCEST & ";" 'XV - CÓDIGO ESPECIFICADOR DA SUBSTITUICAO TRIBUTARIA
                ' These amounts keep their decimals as implied digits: after formatting, both
                ' comma and point are stripped. For example, 12.5 with two decimals becomes
                ' "1250".
                sArquivo = sArquivo + objAUX.FormatDec(ItemProd.dProdUf, 2, True).Replace(",", "").Replace(".", "") + ";"
                sArquivo = sArquivo + objAUX.FormatDec(ItemProd.dIcmsUf, 4, True).Replace(",", "").Replace(".", "") + ";"

                sArquivo = sArquivo + objAUX.FormatDec(ItemProd.dInterEst, 4, True).Replace(",", "").Replace(".", "") + ";"

                sArquivo = sArquivo + objAUX.FormatDec(ItemProd.dInterPart, 4, True).Replace(",", "").Replace(".", "") + ";"

                sArquivo = sArquivo + objAUX.FormatDec(ItemProd.dValorIcmsRem, 2, True).Replace(",", "").Replace(".", "") + ";"

                sArquivo = sArquivo + objAUX.FormatDec(ItemProd.dValorIcmsUf, 2, True).Replace(",", "").Replace(".", "") + ";"

                sArquivo = sArquivo + objAUX.FormatDec(ItemProd.dFCPUF, 4, True).Replace(",", "").Replace(".", "") + ";"
                sArquivo = sArquivo + objAUX.FormatDec(ItemProd.dValorFCPUF, 2, True).Replace(",", "").Replace(".", "") + ";"

                sArquivo = sArquivo + objAUX.FormatDec(ItemProd.dBaseSt, 4, True).Replace(",", "").Replace(".", "") + ";"

                ' Constant zero values hold field positions that this routine does not fill.
                sArquivo = sArquivo + objAUX.FormatDec("0", 4, True).Replace(",", "").Replace(".", "") + ";"

                sArquivo = sArquivo + ";"

                ' If() turns a Nothing ANVISA code into an empty field instead of failing on
                ' ToString.
                sArquivo = sArquivo + If(ItemProd.scProdANVISA, "").ToString.Trim + ";" '- Código de Produto da ANVISA cProdANVISA

                ' A second "|" opens the last group, which starts with the MVA percentage.
                sArquivo = sArquivo + "|"

                sArquivo = sArquivo + objSTR.PadR(objSTR.SetPoint(objAUX.FormatDec(ItemProd.dPerMva, 4, True), 4, 0, " "c), 6, " "c) + ";" 'MVA%
                ' The substitution base slot here is always written as zeros. The base value
                ' itself, dBaseSt, is written in the previous group.
                sArquivo = sArquivo + "00000;" 'BSE SUBSTITUICAO TRIBUTARIA

                sArquivo = sArquivo + objAUX.FormatDec(ItemProd.dPerSituacao, 4, True).Replace(",", "").Replace(".", "") + ";"
                sArquivo = sArquivo + ";"
                sArquivo = sArquivo + ";"
                sArquivo = sArquivo + objAUX.FormatDec("0", 2, True).Replace(",", "").Replace(".", "") + ";"

                ' smotDesICMS and sinfAdProd are trimmed directly, without the Nothing guard used
                ' for the ANVISA code.
                sArquivo = sArquivo & objAUX.FormatDec("0", 4, True).Replace(",", "").Replace(".", "") + ";" +
                                      objAUX.FormatDec("0", 4, True).Replace(",", "").Replace(".", "") + ";" &
                                      ItemProd.smotDesICMS.Trim & ";" &
                                      objAUX.FormatDec(ItemProd.dvICMSDeson, 4, True).Replace(",", "").Replace(".", "") & ";" &
                                      objAUX.FormatDec("0", 4, True).Replace(",", "").Replace(".", "") & ";" &
                                      ItemProd.sinfAdProd.Trim & ";" &
                                      objAUX.FormatDec(ItemProd.dFrete, 4, True).Replace(",", "").Replace(".", "") & ";"

                ' Each merged item ends with a line break, giving one text line per item.
                sArquivo = sArquivo + vbNewLine
                dOutras = dOutras + Math.Round(ItemProd.dDespesas, 2)
                dTotBrt = dTotBrt + dVlBrt
                dTotOutras = dTotOutras + Math.Round(ItemProd.dDespesas, 2)
                dVlDsc = dVlDsc + ItemProd.dDesc1 + ItemProd.dDesc2 + ItemProd.dDesc3 + ItemProd.dDescCx
                dVlLiq = dVlLiq + ItemProd.dProdUf
                dTotQtde = dTotQtde + ItemProd.dQtde
            Next

            ' The extra text is appended only when lstNrRef is Nothing or empty. With any
            ' reference number present, it is dropped.
            If strDadosNota.lstNrRef Is Nothing OrElse strDadosNota.lstNrRef.Count < 1 Then
                If sAdicional IsNot Nothing AndAlso sAdicional.ToString <> String.Empty Then sArquivo = sArquivo + sAdicional.ToString
            End If

        Catch ex As Exception
            ' Any failure is rethrown as a new Exception that carries only "MontaProdutos - " plus
            ' the original message. By then sArquivo and strNota may already hold part of the
            ' work.
            Throw New Exception("MontaProdutos - " + vbNewLine + ex.Message)
        End Try

    End Sub

End Class
