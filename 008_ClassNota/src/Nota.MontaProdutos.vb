' Builds the product section of the back-office integration text for a note. Each usable item in
' strProduto becomes one "10" record, part fixed-width and part semicolon-delimited, appended to
' sArquivo. The note totals in strNota, the sale and COO lists in sNroVda and sCoo, and dOutras
' are updated through ByRef parameters. A run of consecutive items with the same code, discounts,
' prices and lot is folded forward, so only the last item of the run is written, carrying the
' summed quantity. After the loop, an optional "04" record and "15" NFC-e reference lines are
' appended, and a summary is returned in sMsg.
Imports System.Text
Imports Auxiliares

Partial Public Class Nota

#Region "Rotinas da Integração com a retaguarda"

    ''' <summary>
    ''' Items are read and written back by index, so strProduto is changed for the caller: CR/LF is
    ''' stripped, empty fields get defaults, merged amounts move into later items and descriptions
    ''' are cleaned. sArquivo, sCoo and sNroVda are only appended to, so any content passed in is
    ''' kept. dOutras is reset to zero here. bReferencia can only be switched from True to False.
    ''' </summary>
    Private Shared Sub MontaProdutos(ByRef sArquivo As String, ByRef strProduto As List(Of Nota.NotaProduto), ByVal strDadosNota As Nota.DadosNota, ByRef sNroVda As String, ByRef sCoo As String, ByVal iDescricao As Integer, ByVal sCodCfop As String, ByVal sDesCfop As String, ByVal sUsuario As String, ByRef oMsg As FrmShowAlert, ByRef strNota As Nota.Db_Nota, ByVal sOperacao As String, ByRef dOutras As Decimal, ByRef bReferencia As Boolean, dOutrosPagto As Decimal, Optional ByRef sMsg As String = "")
        Dim nProduto As NotaProduto
        Dim nProd As New NotaProduto
        Dim sReferenciaNFCe As New StringBuilder()
        Dim bGrava As Boolean
        ' Local copy of the other-payments amount; the "04" record is written from it after the
        ' loop.
        Dim dOutrosPgto As Decimal = 0
        Dim dDesCab As Decimal = 0
        Dim dValPro As Decimal = 0
        ' Running quantity of the current merge run: a merged item adds its dQtde here, and the
        ' total is used and cleared only when a record is written.
        Dim dTotqtd As Decimal = 0
        ' Quantity of the record being written, copied from dTotqtd; it is also added to the
        ' summary quantity.
        Dim sTxtaux As Decimal = 0
        Dim dValLqdo As Decimal = 0
        Dim dtotDescon As Decimal = 0
        ' Sum of dProdUf over written items; the summary shows it on the "Liquido" line.
        Dim sVlDev As Decimal = 0
        Dim dAcresPro As Decimal = 0
        Dim dQtdeProdutos As Decimal = 0
        Dim sTributacao As String
        ' Set to an empty string at the start of Try and used as the filler for every missing text
        ' field of an item.
        Dim sCrm As Object = New Object
        Dim sCodClassif As New String(String.Empty)
        ' Semicolon-terminated list of six-digit COO numbers already handled, so each coupon gets
        ' at most one "15" reference line.
        Dim sCOOs As New String(String.Empty)
        Dim sMaquina As New String(String.Empty)
        ' Not cleared between items, so an item with neither dCoo nor a sale number reuses the
        ' previous item's value; the sCOOs check then stops a duplicate line.
        Dim sCoo_noNumSerie As New String(String.Empty)

        Try
            sCrm = [String].Empty
            bGrava = False
            dOutras = 0
            dOutrosPgto = dOutrosPagto
            For i = 0 To strProduto.Count - 1 Step +1
                ' Repaints the alert window on every item so it stays visible during a long loop.
                oMsg.lblMSG.Refresh()
                oMsg.Refresh()
                sMaquina = [String].Empty
                ' Cleans the next item's product code before comparing it below, so a trailing
                ' CR/LF cannot stop two equal items from merging.
                If i + 1 <= strProduto.Count - 1 AndAlso strProduto(i + 1).sCodProduto IsNot Nothing Then
                    nProduto = strProduto(i + 1)
                    nProduto.sCodProduto = nProduto.sCodProduto.ToString.Replace(vbCr, "").Replace(vbLf, "")
                    strProduto(i + 1) = nProduto
                End If
                nProduto = strProduto(i)
                If nProduto.sCodProduto IsNot Nothing Then nProduto.sCodProduto = nProduto.sCodProduto.ToString().Replace(vbCr, "").Replace(vbLf, "")
                strProduto(i) = nProduto

                ' Items with no code, description or taxation flag are skipped entirely: no record
                ' is written and their quantity is not counted.
                If strProduto(i).sCodProduto IsNot Nothing AndAlso strProduto(i).sDscProduto IsNot Nothing AndAlso strProduto(i).sTributado IsNot Nothing Then
                    ' cria registro dos itens
                    nProduto.smotDesICMS = EmptyIfNullDbNull(nProduto.smotDesICMS, "")
                    nProduto.sinfAdProd = EmptyIfNullDbNull(nProduto.sinfAdProd, "")

                    ' A missing tax situation code stops the whole build; the Catch below rethrows
                    ' the message with the method-name prefix.
                    If nProduto.sCodSituacao Is Nothing Then Throw New Exception("MontaProduto" & ControlChars.CrLf & "Não Há Código de Situação Tributária Para o Produto" & nProduto.sDscProduto & "!")
                    If nProduto.sTributado Is Nothing Then Throw New Exception("MontaProduto" & ControlChars.CrLf & "Produto " & nProduto.sDscProduto & " Sem Tributação !")
                    ' Nothing and DBNull fields become empty strings, so the later ToString calls
                    ' and padding do not fail on Nothing. The origin defaults to "0" and the
                    ' operation defaults to the sOperacao argument.
                    If nProduto.sCdCrm Is Nothing OrElse nProduto.sCdCrm Is DBNull.Value Then nProduto.sCdCrm = sCrm
                    If nProduto.sCdMaq Is Nothing OrElse nProduto.sCdMaq Is DBNull.Value Then nProduto.sCdMaq = sCrm
                    If nProduto.sCdRcta Is Nothing OrElse nProduto.sCdRcta Is DBNull.Value Then nProduto.sCdRcta = sCrm
                    If nProduto.sCfop Is Nothing OrElse nProduto.sCfop Is DBNull.Value Then nProduto.sCfop = sCrm
                    If nProduto.sDscCfop Is Nothing OrElse nProduto.sDscCfop Is DBNull.Value Then nProduto.sDscCfop = sCrm
                    If nProduto.sCdUsu Is Nothing OrElse nProduto.sCdUsu Is DBNull.Value Then nProduto.sCdUsu = sCrm
                    If nProduto.sCodBarra Is Nothing OrElse nProduto.sCodBarra Is DBNull.Value Then nProduto.sCodBarra = sCrm
                    If nProduto.sCodClassificacao Is Nothing OrElse nProduto.sCodClassificacao Is DBNull.Value Then nProduto.sCodClassificacao = sCrm
                    If nProduto.sCodProduto Is Nothing OrElse nProduto.sCodProduto Is DBNull.Value Then nProduto.sCodProduto = sCrm
                    If nProduto.sCodSituacao Is Nothing OrElse nProduto.sCodSituacao Is DBNull.Value Then nProduto.sCodSituacao = sCrm
                    If nProduto.sCodTipoProduto Is Nothing OrElse nProduto.sCodTipoProduto Is DBNull.Value Then nProduto.sCodTipoProduto = sCrm
                    If nProduto.sDesVen Is Nothing OrElse nProduto.sDesVen Is DBNull.Value Then nProduto.sDesVen = sCrm
                    If nProduto.sDscClassificacao Is Nothing OrElse nProduto.sDscClassificacao Is DBNull.Value Then nProduto.sDscClassificacao = sCrm
                    If nProduto.sDscProduto Is Nothing OrElse nProduto.sDscProduto Is DBNull.Value Then nProduto.sDscProduto = sCrm
                    If nProduto.sDtFab Is Nothing OrElse nProduto.sDtFab Is DBNull.Value Then nProduto.sDtFab = sCrm
                    If nProduto.sDtRcta Is Nothing OrElse nProduto.sDtRcta Is DBNull.Value Then nProduto.sDtRcta = sCrm
                    If nProduto.sDtVal Is Nothing OrElse nProduto.sDtVal Is DBNull.Value Then nProduto.sDtVal = sCrm
                    If nProduto.sNroLote Is Nothing OrElse nProduto.sNroLote Is DBNull.Value Then nProduto.sNroLote = sCrm
                    If nProduto.sNroVenda Is Nothing OrElse nProduto.sNroVenda Is DBNull.Value Then nProduto.sNroVenda = sCrm
                    If nProduto.sTributado Is Nothing OrElse nProduto.sTributado Is DBNull.Value Then nProduto.sTributado = sCrm
                    If nProduto.sCdSecao Is Nothing OrElse nProduto.sCdSecao Is DBNull.Value Then nProduto.sCdSecao = sCrm
                    If nProduto.sCdOrigem Is Nothing OrElse nProduto.sCdOrigem Is DBNull.Value Then nProduto.sCdOrigem = "0"
                    If nProduto.sControle Is Nothing OrElse nProduto.sControle Is DBNull.Value Then nProduto.sControle = sCrm
                    If nProduto.sCdUnidade Is Nothing OrElse nProduto.sCdUnidade Is DBNull.Value Then nProduto.sCdUnidade = sCrm
                    If nProduto.sOperacao Is Nothing OrElse nProduto.sOperacao Is DBNull.Value Then nProduto.sOperacao = sOperacao
                    If nProduto.sCEST Is Nothing OrElse nProduto.sCEST Is DBNull.Value Then nProduto.sCEST = sCrm
                    If nProduto.sCodAlt Is Nothing OrElse nProduto.sCodAlt Is DBNull.Value Then nProduto.sCodAlt = sCrm
                    ' Assume the item will be written unless it is merged into the next one below.
                    bGrava = True

                    ' A non-blank CFOP passed by the caller overrides each item's own CFOP and
                    ' description.
                    If sCodCfop IsNot Nothing AndAlso sCodCfop.Trim <> [String].Empty Then
                        nProduto.sCfop = sCodCfop
                        nProduto.sDscCfop = sDesCfop
                    End If

                    ' Merge case for a following item that is not the last. Code, the three unit
                    ' discounts, the cashier discount, and the sale and purchase prices must all
                    ' match. The lot must match too, or be Nothing on both items, as tested
                    ' inside. The current item's UF amount, expenses, freight and lot quantity are
                    ' added into the next item, and bGrava is cleared, so the next item writes the
                    ' combined line.
                    If i + 1 < (strProduto.Count - 1) AndAlso strProduto(i + 1).sCodProduto IsNot Nothing AndAlso strProduto(i + 1).sDscProduto IsNot Nothing AndAlso strProduto(i + 1).sTributado IsNot Nothing AndAlso nProduto.sCodProduto = strProduto(i + 1).sCodProduto AndAlso nProduto.dDesc1 = strProduto(i + 1).dDesc1 AndAlso nProduto.dDesc2 = strProduto(i + 1).dDesc2 AndAlso nProduto.dDesc3 = strProduto(i + 1).dDesc3 AndAlso nProduto.dDescCx = strProduto(i + 1).dDescCx AndAlso nProduto.dVlrVda = strProduto(i + 1).dVlrVda AndAlso nProduto.dVlrCpa = strProduto(i + 1).dVlrCpa Then
                        If (nProduto.sNroLote IsNot Nothing AndAlso strProduto(i + 1).sNroLote IsNot Nothing AndAlso nProduto.sNroLote = strProduto(i + 1).sNroLote) OrElse (strProduto(i).sNroLote Is Nothing AndAlso strProduto(i + 1).sNroLote Is Nothing) Then
                            nProd = New NotaProduto
                            nProd = strProduto(i + 1)
                            nProd.dProdUf += nProduto.dProdUf
                            nProd.dDespesas += nProduto.dDespesas
                            nProd.dFrete += nProduto.dFrete
                            nProd.dQtLot += nProduto.dQtLot
                            strProduto(i + 1) = nProd
                            bGrava = False
                        End If
                    ElseIf i + 1 = (strProduto.Count - 1) AndAlso strProduto(i + 1).sCodProduto IsNot Nothing AndAlso strProduto(i + 1).sDscProduto IsNot Nothing AndAlso strProduto(i + 1).sTributado IsNot Nothing AndAlso strProduto(i + 1).sNroLote IsNot Nothing AndAlso nProduto.sCodProduto = strProduto(i + 1).sCodProduto AndAlso nProduto.dDesc1 = strProduto(i + 1).dDesc1 AndAlso nProduto.dDesc2 = strProduto(i + 1).dDesc2 AndAlso nProduto.dDesc3 = strProduto(i + 1).dDesc3 AndAlso nProduto.dDescCx = strProduto(i + 1).dDescCx AndAlso nProduto.dVlrVda = strProduto(i + 1).dVlrVda AndAlso nProduto.dVlrCpa = strProduto(i + 1).dVlrCpa AndAlso nProduto.sNroLote = strProduto(i + 1).sNroLote.ToString Then
                        ' Same merge when the next item is the last one, except that this branch
                        ' also requires the next item's lot to be present and equal.
                        If (nProduto.sNroLote IsNot Nothing AndAlso strProduto(i + 1).sNroLote IsNot Nothing AndAlso nProduto.sNroLote = strProduto(i + 1).sNroLote) OrElse (nProduto.sNroLote Is Nothing AndAlso strProduto(i + 1).sNroLote Is Nothing) Then
                            nProd = New NotaProduto
                            nProd = strProduto(i + 1)
                            nProd.dProdUf += nProduto.dProdUf
                            nProd.dDespesas += nProduto.dDespesas
                            nProd.dFrete += nProduto.dFrete
                            nProd.dQtLot += nProduto.dQtLot
                            strProduto(i + 1) = nProd
                            bGrava = False
                        End If
                    End If
                    ' Quantity is accumulated even for a merged item, so the written item's record
                    ' shows the whole run. For example, 1 + 2 + 3 units produce one line with
                    ' quantity 6.
                    dTotqtd = dTotqtd + nProduto.dQtde
                    ' sNroVda holds keys made of the sale number followed by the COO, each ending
                    ' in ";". Prefixing ";" lets the first key match too. For example, sale "123"
                    ' with COO 0 gives key "1230", which is searched as ";1230;".
                    If (";" & sNroVda).IndexOf(";" & nProduto.sNroVenda & nProduto.dCoo.ToString & ";") < 0 Then
                        If nProduto.dCoo > 0 Then
                            sCoo += nProduto.dCoo.ToString & " " 'refere-se às vendas digitadas sem o ECF
                        ElseIf nProduto.sNroVenda IsNot Nothing Then
                            sCoo &= nProduto.sNroVenda & " " 'refere-se a cupons digitados com o ECF
                        End If
                        sNroVda &= nProduto.sNroVenda & nProduto.dCoo.ToString & ";"
                    End If
                    ' Only items that were not merged forward reach this point; everything below
                    ' writes the record and updates the totals.
                    If bGrava Then
                        ' _sValor picks the unit price: V for sale price, C for purchase price, U
                        ' for dVlPmc. Any other value keeps the existing dVlrUnit.
                        Select Case _sValor.ToUpper
                            Case "V" : nProduto.dVlrUnit = nProduto.dVlrVda
                            Case "C" : nProduto.dVlrUnit = nProduto.dVlrCpa
                            Case "U" : nProduto.dVlrUnit = nProduto.dVlPmc
                        End Select
                        sTxtaux = dTotqtd
                        dTotqtd = 0
                        ' dDesc1 and dDesc3 are per-unit discounts and are multiplied by the
                        ' quantity. For example, quantity 2, unit 10.00, dDesc1 0.50 and dDesc3
                        ' 0.25 give dDesCab 1.50, dValPro 20.00 and dVlPro 18.50.
                        dDesCab = sTxtaux * (nProduto.dDesc1 + nProduto.dDesc3)
                        dValPro = sTxtaux * nProduto.dVlrUnit
                        sTributacao = Trim(nProduto.sTributado.ToString())

                        nProduto.dVldscPro = dDesCab
                        nProduto.dVlPro = dValPro - nProduto.dVldscPro

                        ' The dDesc2 discount is also per unit and kept separately. dDescCx is
                        ' treated as a line amount and is subtracted unmultiplied in the net
                        ' value.
                        nProduto.dVlDscTv = sTxtaux * nProduto.dDesc2
                        nProduto.dVlrLiquido = dValPro - (nProduto.dVldscPro + nProduto.dVlDscTv + nProduto.dDescCx)

                        ' Note gross total adds the undiscounted line value. Net and discount
                        ' totals include the cashier discount but leave out the dDesc2 portion.
                        strNota.dVlBrt += dValPro
                        strNota.dVlLiq += nProduto.dVlPro - nProduto.dDescCx
                        strNota.dVlDsc += nProduto.dDescCx + dDesCab

                        ' The line's net value goes into the exempt, substitution or ICMS bucket
                        ' according to the flag I, F or T; any other flag adds to none of them.
                        If nProduto.sTributado.ToString() = "I" Then
                            strNota.dVlIsento += nProduto.dVlPro - nProduto.dDescCx
                        ElseIf nProduto.sTributado.ToString() = "F" Then
                            strNota.dVlrSubst += nProduto.dVlPro - nProduto.dDescCx
                        ElseIf nProduto.sTributado.ToString() = "T" Then
                            strNota.dVlIcms += nProduto.dVlPro - nProduto.dDescCx
                        End If

                        ' REGISTRO 10
                        nProduto.sDscProduto = Publicas.objAUX.TiraCaracter(nProduto.sDscProduto.ToString()).Trim()
                        strProduto(i) = nProduto
                        ' Fixed-width start of record "10": type, code (16), description (width
                        ' iDescricao), a constant "0", flag, unit, then quantity with 3 decimals,
                        ' unit value, header discount and discounted value, each zero-padded.
                        sArquivo += "10" & _
                                    Publicas.objSTR.PadL(Trim(nProduto.sCodProduto.ToString()), 16, " "c) & _
                                    Publicas.objSTR.PadR(Trim(nProduto.sDscProduto.ToString()), iDescricao, " "c) & _
                                    "0" & _
                                    Publicas.objSTR.PadR(nProduto.sTributado.ToString(), 2, " "c) & _
                                    Publicas.objSTR.PadR(Trim(nProduto.sCdUnidade.ToString()), 2, " "c) & _
                                    Publicas.objSTR.PadL(Publicas.objSTR.SetPoint(Publicas.objAUX.FormatDec(sTxtaux, 3, True), 3, 0, " "c), 9, "0"c) & _
                                    Publicas.objSTR.PadL(Publicas.objSTR.SetPoint(Publicas.objAUX.FormatDec(nProduto.dVlrUnit, 2, True), 2, 0, " "c), 12, "0"c) & _
                                    Publicas.objSTR.PadL(Publicas.objSTR.SetPoint(Publicas.objAUX.FormatDec(dDesCab, 2, True), 2, 0, " "c), 12, "0"c) & _
                                    Publicas.objSTR.PadL(Publicas.objSTR.SetPoint(Publicas.objAUX.FormatDec((dValPro - dDesCab), 2, True), 2, 0, " "c), 12, "0"c)

                        ' The tax rate is written only for taxed ("T") items with a positive rate;
                        ' otherwise a 4-character zero field keeps the width.
                        If nProduto.dTributacao > 0 AndAlso nProduto.sTributado.ToString = "T" Then
                            sArquivo += Publicas.objSTR.PadR(Publicas.objSTR.SetPoint(Publicas.objAUX.FormatDec(nProduto.dTributacao, 2, True), 2, 0, " "c), 4, " "c)
                        Else
                            sArquivo += Publicas.objSTR.PadR("0000", 4, " "c)
                        End If
                        sArquivo += "0000" & _
                                    Publicas.objSTR.PadL(sUsuario, 5, " "c) & _
                                    Publicas.objSTR.PadL(nProduto.sDesVen.ToString(), 20, " "c) & _
                                    Publicas.objSTR.PadL(nProduto.sCdCrm.ToString(), 20, " "c) & _
                                    Publicas.objSTR.PadL(nProduto.sCdUsu.ToString(), 20, " "c) & _
                                    Publicas.objSTR.PadL(nProduto.sCdRcta.ToString(), 20, " "c) & _
                                    Publicas.objSTR.PadL(nProduto.sDtRcta.ToString(), 8, " "c) & _
                                    Publicas.objSTR.PadR(nProduto.sDscClassificacao.ToString(), 10, " "c)


                        ' The parameter CFOP takes precedence over the item's CFOP, matching the
                        ' override applied earlier.
                        If sCodCfop Is Nothing OrElse sCodCfop.ToString = [String].Empty Then
                            sArquivo += Publicas.objSTR.PadL(nProduto.sCfop.ToString(), 4, " "c)
                        Else
                            sArquivo += Publicas.objSTR.PadL(sCodCfop, 4, " "c)
                        End If

                        If sDesCfop Is Nothing OrElse sDesCfop.ToString = [String].Empty Then
                            sArquivo += Publicas.objSTR.PadR(nProduto.sDscCfop, 20, " "c)
                        Else
                            sArquivo += Publicas.objSTR.PadR(sDesCfop, 20, " "c)
                        End If

                        ' From the "|" onward the record becomes semicolon-delimited. Fields
                        ' follow the fixed part in this order: manufacture and expiry dates, lot
                        ' quantity, PMC, and the discounted, header-discount and dDesc2 amounts.
                        sArquivo += Publicas.objSTR.PadL(nProduto.sCodSituacao.ToString(), 3, " "c) & _
                                    Space(2) & _
                                    Publicas.objSTR.PadL(sTributacao, 1, " "c) & _
                                    Publicas.objSTR.PadL(Publicas.objSTR.SetPoint(Publicas.objAUX.FormatDec(nProduto.dVlrIpi, 2, True), 2, 0, " "c), 4, "0"c) & _
                                    " " & _
                                    Publicas.objSTR.PadR(nProduto.sNroLote.ToString(), 30, " "c) & _
                                    Publicas.objSTR.PadL(nProduto.sCodProduto.ToString(), 16, " "c) & _
                                    Publicas.objSTR.PadL(nProduto.sCodBarra.ToString(), 16, " "c) & _
                                    "|" & nProduto.sDtFab.ToString & _
                                    ";" & nProduto.sDtVal.ToString & _
                                    ";" & Publicas.objSTR.PadL(Publicas.objSTR.SetPoint(Publicas.objAUX.FormatDec(nProduto.dQtLot, 0, True), 3, 0, " "c), 9, "0"c) & _
                                    ";" & Publicas.objSTR.PadL(Publicas.objSTR.SetPoint(Publicas.objAUX.FormatDec(nProduto.dVlPmc, 2, True), 2, 0, " "c), 9, "0"c) & _
                                    ";" & Trim(Publicas.objSTR.SetPoint(Publicas.objAUX.FormatDec(nProduto.dVlPro, 2, True), 2, 0, " "c)) & _
                                    ";" & Trim(Publicas.objSTR.SetPoint(Publicas.objAUX.FormatDec(nProduto.dVldscPro, 2, True), 2, 0, " "c)) & _
                                    ";" & Trim(Publicas.objSTR.SetPoint(Publicas.objAUX.FormatDec(nProduto.dVlDscTv, 2, True), 2, 0, " "c)) & ";"

                        ' The substitution rate field carries dTributacao only for "F" items;
                        ' other items get a zero field.
                        If nProduto.sTributado.ToString() = "F" Then
                            sArquivo += Publicas.objSTR.PadR(Publicas.objSTR.SetPoint(Publicas.objAUX.FormatDec(nProduto.dTributacao, 2, True), 2, 0, " "c), 4, "0"c) & ";"
                        Else
                            sArquivo += Publicas.objSTR.PadR("0", 4, "0"c) & ";"
                        End If

                        sArquivo += Trim(Publicas.objSTR.SetPoint(Publicas.objAUX.FormatDec(nProduto.dVlrUnit, 4, True), 4, 0, " "c)) & ";" & Trim(Publicas.objSTR.PadL(nProduto.sCdOrigem.ToString(), 1, " "c)) & ";"
                        ' The company flag FLG_ARREDONDAMENTO = "S" selects rounding the line
                        ' value to 2 decimals; any other value truncates it.
                        If Publicas.drEmpresa.Item("FLG_ARREDONDAMENTO").ToString = "S" Then
                            sArquivo += Trim(Publicas.objSTR.SetPoint(Publicas.objAUX.FormatDec(Publicas.objAUX.Arred(dValPro, 2), 2, True), 2, 0, " "c)) & ";"
                        Else
                            sArquivo += Trim(Publicas.objSTR.SetPoint(Publicas.objAUX.FormatDec(Publicas.objAUX.Trunca(dValPro, 2), 2, True), 2, 0, " "c)) & ";"
                        End If

                        'ALTERAÇÃO DO PIS E COFINS
                        sArquivo &= nProduto.sCdPis & _
                                    ";" & Publicas.objSTR.PadL(Publicas.objSTR.SetPoint(Publicas.objAUX.FormatDec(nProduto.dPerPis, 2, True), 2, 0, " "c), 5, "0"c) & _
                                    ";" & nProduto.sCdCofins & _
                                    ";" & Publicas.objSTR.PadL(Publicas.objSTR.SetPoint(Publicas.objAUX.FormatDec(nProduto.dPerCofins, 2, True), 2, 0, " "c), 5, "0"c) & ";"
                        ' Reduction percentage with 4 decimals, trimmed, followed by a fixed
                        ' "0000" placeholder field.
                        sArquivo &= Publicas.objSTR.SetPoint(Publicas.objAUX.FormatDec(nProduto.dPER_REDUCAO, 4, True), 4, 0, " "c).Trim() & ";"

                        sArquivo &= "0000;"

                        'TOTAL DE DESPESAS ACESSORIAS DO PRODUTO
                        sArquivo += Publicas.objSTR.SetPoint(Publicas.objAUX.FormatDec(Math.Round(nProduto.dDespesas, 2), 2, True), 2, 0, " "c) & ";"
                        ' Order number and fiscal sequence are concatenated as they are, without
                        ' padding.
                        sArquivo &= nProduto.sNroPedido & ";"
                        sArquivo += nProduto.iSeqFis & ";"

                        'CÓDIGO DE BARRAS ALTERNATIVO
                        sArquivo &= nProduto.sCodAlt & ";"
                        sArquivo &= nProduto.sCEST & ";"

                        'PROD_UF
                        sArquivo += Publicas.objAUX.FormatDec(nProduto.dProdUf, 2, True).Replace(",", "").Replace(".", "") & ";"

                        'ICMS_UF
                        sArquivo += Publicas.objAUX.FormatDec(nProduto.dIcmsUf, 4, True).Replace(",", "").Replace(".", "") & ";"

                        'INTER_EST
                        sArquivo += Publicas.objAUX.FormatDec(nProduto.dInterEst, 4, True).Replace(",", "").Replace(".", "") & ";"

                        'INTER_PART
                        sArquivo += Publicas.objAUX.FormatDec(nProduto.dInterPart, 4, True).Replace(",", "").Replace(".", "") & ";"

                        'VALOR_ICMS_REM
                        sArquivo += Publicas.objAUX.FormatDec(nProduto.dValorIcmsRem, 2, True).Replace(",", "").Replace(".", "") & ";"

                        'VALOR_ICMS_UF
                        sArquivo += Publicas.objAUX.FormatDec(nProduto.dValorIcmsUf, 2, True).Replace(",", "").Replace(".", "") & ";"

                        'FCP_UF
                        sArquivo += Publicas.objAUX.FormatDec(nProduto.dFCPUF, 4, True).Replace(",", "").Replace(".", "") & ";"

                        'VALOR_FCP_UF
                        sArquivo += Publicas.objAUX.FormatDec(nProduto.dValorFCPUF, 2, True).Replace(",", "").Replace(".", "") & ";"

                        'BASE ST
                        sArquivo += Publicas.objAUX.FormatDec(nProduto.dBaseSt, 4, True).Replace(",", "").Replace(".", "") & ";"

                        'LEI DO BEM
                        sArquivo += Publicas.objAUX.FormatDec("0", 4, True).Replace(",", "").Replace(".", "") & ";"

                        'RESERVADO
                        sArquivo += ";"

                        'CODPRODANI
                        sArquivo += If(nProduto.scProdANVISA, "").ToString().Trim() & ";"

                        ' A second "|" opens the last group: MVA percentage, placeholders,
                        ' situation percentage, the ICMS exemption reason and additional product
                        ' information.
                        sArquivo &= "|"
                        sArquivo &= Publicas.objSTR.PadR(Publicas.objSTR.SetPoint(Publicas.objAUX.FormatDec(nProduto.dPerMva, 4, True), 4, 0, " "c), 6, " "c) & ";"

                        sArquivo &= "00000;"
                        sArquivo &= Publicas.objAUX.FormatDec(nProduto.dPerSituacao, 4, True).Replace(",", "").Replace(".", "") & ";"
                        sArquivo &= ";"
                        sArquivo &= ";"
                        sArquivo &= Publicas.objAUX.FormatDec("0", 2, True).Replace(",", "").Replace(".", "") & ";"

                        sArquivo &= Publicas.objAUX.FormatDec("0", 4, True).Replace(",", "").Replace(".", "") & ";" &
                              Publicas.objAUX.FormatDec("0", 4, True).Replace(",", "").Replace(".", "") & ";" &
                              nProduto.smotDesICMS.Trim() & ";" &
                              Publicas.objAUX.FormatDec("0", 4, True).Replace(",", "").Replace(".", "") & ";" &
                              Publicas.objAUX.FormatDec("0", 4, True).Replace(",", "").Replace(".", "") & ";" &
                              nProduto.sinfAdProd.Trim() & ";" &
                              Publicas.objAUX.FormatDec("0", 4, True).Replace(",", "").Replace(".", "") & ";"
                        ' Each record ends in a newline, so sArquivo holds one product per line.
                        sArquivo += vbNewLine
                        ' The ByRef dOutras returns the sum of rounded expenses for written items.
                        dOutras += Math.Round(nProduto.dDespesas, 2)

                        dValLqdo += dValPro
                        dAcresPro += Math.Round(nProduto.dDespesas, 2)
                        ' The summary discount sums the unit discount values and the cashier
                        ' discount, without multiplying by quantity.
                        dtotDescon += nProduto.dDesc1 + nProduto.dDesc2 + nProduto.dDesc3 + nProduto.dDescCx
                        sVlDev += nProduto.dProdUf
                        dQtdeProdutos += sTxtaux
                        sTxtaux = 0

                        'REGISTRO 15
                        If nProduto.dCoo > 0 Then
                            ' COO numbers are preferred, with the sale number as fallback, as a
                            ' six-digit code. Convert.ToInt32 throws on a non-numeric sale number,
                            ' which ends the build through the Catch.
                            sCoo_noNumSerie = Publicas.objSTR.PadL((Convert.ToInt32(nProduto.dCoo)), 6, "0")
                        ElseIf Not String.IsNullOrEmpty(nProduto.sNroVenda.ToString().Trim()) Then
                            sCoo_noNumSerie = Publicas.objSTR.PadL(Convert.ToInt32(nProduto.sNroVenda), 6, "0")
                        End If

                        ' Only the first item of each coupon is checked for a reference, using the
                        ' sCOOs list.
                        If sCoo_noNumSerie <> [String].Empty AndAlso sCOOs.IndexOf(sCoo_noNumSerie & ";") < 0 Then
                            sCOOs += sCoo_noNumSerie & ";"

                            'CCF solicitado pela Receita em 16/11/2018
                            If nProduto.sCfop <> [String].Empty AndAlso nProduto.sCfop.ToString.Substring(1, 3) = "929" Then


                                ' An empty or zero machine code defaults to "1".
                                If nProduto.sCdMaq.ToString = [String].Empty OrElse (nProduto.sCdMaq.ToString <> [String].Empty AndAlso Convert.ToInt32(nProduto.sCdMaq) = 0) Then
                                    sMaquina = "1"
                                Else
                                    sMaquina = nProduto.sCdMaq.ToString
                                End If

                                ' The reference line holds the fixed prefix, the machine padded to
                                ' 3 and the coupon padded to 6, separated by "|".
                                sReferenciaNFCe.AppendLine("15B20J=2D|" & Publicas.objSTR.PadL(sMaquina, 3, "0"c) & "|" & Publicas.objSTR.PadL(Convert.ToInt32(sCoo_noNumSerie), 6, "0"c) & "|")
                            ElseIf bReferencia = True Then
                                ' A coupon whose CFOP is not x929 clears the caller's reference
                                ' flag.
                                bReferencia = False
                            End If
                        End If


                    End If

                End If
            Next
            ' Other payments produce a single "04" record after all products, with the amount
            ' padded to 12 characters.
            If dOutrosPgto > 0 Then
                sArquivo += "04" & Publicas.objSTR.PadL(Publicas.objSTR.SetPoint(dOutrosPgto, 2, 0, " "c), 12, "0"c) & vbNewLine
            End If

            ' NFC-e reference lines are added only when the note carries no explicit reference
            ' numbers in lstNrRef.
            If strDadosNota.lstNrRef Is Nothing OrElse strDadosNota.lstNrRef.Count < 1 Then
                If sReferenciaNFCe.ToString() <> [String].Empty Then
                    sArquivo &= sReferenciaNFCe.ToString()
                End If
            End If


            ' The summary text is set only when some line value was written, so sMsg keeps its
            ' earlier content otherwise.
            If dValLqdo > 0 Then
                sMsg = " TOTAL = " & dValLqdo.ToString & vbCrLf & _
                " Desconto = " & dtotDescon.ToString & vbCrLf & _
                " Despesas = " & dAcresPro.ToString & vbCrLf & _
                " Liquido = " & sVlDev.ToString & vbCrLf & _
                " Quantidade = " & dQtdeProdutos.ToString
            End If

        Catch ex As Exception
            ' Only the message is carried into the new exception, prefixed with the method name.
            Throw New Exception("MontaProdutos - " & vbNewLine & ex.Message)
        End Try
    End Sub

#End Region

End Class
