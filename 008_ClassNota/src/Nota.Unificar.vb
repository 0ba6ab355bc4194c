' Prepares the product lines of an electronic invoice and updates the status of a stored invoice.
' UnificarProdutosNFe checks and normalizes each product and enriches it from the shared sale XML
' (oXMLVenda) and the shared ST differential data (oDiferencalST). It then applies the pricing
' mode in _sValor and merges lines that share product code, lot and unit value into a new list. It
' also fills the 15B20J text and the COO list for CFOP x929 items. UpdateNota runs the
' AtualizaNota command with the shared user sUser and reports failures, including one left in the
' shared _exResult, as an exception prefixed with its name.
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports ClassNota.Invoicy
Imports Almevik.ProPublicas
Imports Conexao


Partial Public Class Nota

 
    ''' <summary>
    ''' Returns the merged list. strProdutos is walked by index, and each accepted item is written
    ''' back normalized at its position. sb15B20J is always replaced by a new builder, even when the
    ''' call then fails, while sCOODados is only appended to. Non-empty sCodCFOP and sDesCFOP
    ''' override the CFOP of every accepted item. If any item is invalid, a dialog lists them and an
    ''' exception is thrown, so no partial list is returned.
    ''' </summary>
    Private Shared Function UnificarProdutosNFe(ByRef strProdutos As List(Of Nota.NotaProduto), ByRef sb15B20J As Text.StringBuilder,
                                        ByRef sCOODados As String, ByVal sCodCFOP As String, ByVal sDesCFOP As String) As List(Of Nota.NotaProduto)
        Dim oProduto As Nota.NotaProduto
        Dim strFilIndices As List(Of Nota.NotaProduto) = Nothing
        Dim oMsg As FormMsg = Nothing
        Dim sChvNotasVec As String
        Dim iIdxExt As Integer
        Dim iIdx As Integer

        sb15B20J = New Text.StringBuilder

        Try
            sCodCFOP = (sCodCFOP & "").Trim
            sDesCFOP = (sDesCFOP & "").Trim

            ' Holds the sale/COO keys already reported, each wrapped in semicolons so that IndexOf
            ' on ";key;" matches whole keys only. For example, after an empty sale number with COO
            ' 123 it holds ";123;".
            sChvNotasVec = ";"
            Dim sDesproLote As String = "N"
            Auxiliares.Publicas.objINI.VarInis("Gerais", "Todos Produtos com Lote", sDesproLote, IO.Path.Combine(CurDir(), "notas.ini"), "RW")
            sDesproLote = (sDesproLote & "").Trim.ToUpper()

            For iIdxExt = 0 To strProdutos.Count - 1
                oProduto = strProdutos(iIdxExt)
                ' The product code loses CR and LF as well as surrounding spaces, because it is
                ' the merge key below.
                oProduto.sCodProduto = EmptyIfNullDbNull(oProduto.sCodProduto, "").ToString.Replace(Chr(13), "").Replace(Chr(10), "").Trim
                oProduto.sDscProduto = EmptyIfNullDbNull(oProduto.sDscProduto, "").ToString.Trim
                oProduto.sTributado = EmptyIfNullDbNull(oProduto.sTributado, "").ToString.Trim
                oProduto.sCodSituacao = EmptyIfNullDbNull(oProduto.sCodSituacao, "").ToString.Trim
                oProduto.sDtFab = EmptyIfNullDbNull(oProduto.sDtFab, "").ToString.Trim
                oProduto.sDtVal = EmptyIfNullDbNull(oProduto.sDtVal, "").ToString.Trim
                oProduto.sNroLote = EmptyIfNullDbNull(oProduto.sNroLote, "").ToString.Trim

                ' An item is accepted only when code, description, tax flag and tax situation are
                ' set, plus the lot fields when the lot setting is S. Any other item goes to the
                ' error report and is never merged.
                If oProduto.sCodProduto <> "" And
                   oProduto.sDscProduto <> "" And
                   oProduto.sTributado <> "" And
                   oProduto.sCodSituacao <> "" And
                   (sDesproLote <> "S" Or (sDesproLote = "S" And oProduto.sDtFab <> "" And oProduto.sDtVal <> "" And oProduto.sNroLote <> "")) Then
                    oProduto.sDscClassificacao = EmptyIfNullDbNull(oProduto.sDscClassificacao, "").ToString.Trim
                    oProduto.sNroLote = EmptyIfNullDbNull(oProduto.sNroLote, "").ToString.Trim
                    oProduto.smotDesICMS = EmptyIfNullDbNull(oProduto.smotDesICMS, "").ToString.Trim
                    oProduto.sinfAdProd = EmptyIfNullDbNull(oProduto.sinfAdProd, "").ToString.Trim
                    oProduto.sNroVenda = EmptyIfNullDbNull(oProduto.sNroVenda, "").ToString.Trim
                    oProduto.sCdCrm = EmptyIfNullDbNull(oProduto.sCdCrm, "").ToString.Trim
                    oProduto.sCdMaq = EmptyIfNullDbNull(oProduto.sCdMaq, "").ToString.Trim
                    oProduto.sCdRcta = EmptyIfNullDbNull(oProduto.sCdRcta, "").ToString.Trim
                    oProduto.sCfop = EmptyIfNullDbNull(oProduto.sCfop, "").ToString.Trim
                    oProduto.sDscCfop = EmptyIfNullDbNull(oProduto.sDscCfop, "").ToString.Trim
                    oProduto.sCdUsu = EmptyIfNullDbNull(oProduto.sCdUsu, "").ToString.Trim
                    oProduto.sCodBarra = EmptyIfNullDbNull(oProduto.sCodBarra, "").ToString.Trim
                    oProduto.sCodClassificacao = EmptyIfNullDbNull(oProduto.sCodClassificacao, "").ToString.Trim
                    oProduto.sCodTipoProduto = EmptyIfNullDbNull(oProduto.sCodTipoProduto, "").ToString.Trim
                    oProduto.sDesVen = EmptyIfNullDbNull(oProduto.sDesVen, "").ToString.Trim
                    oProduto.sDtFab = EmptyIfNullDbNull(oProduto.sDtFab, "").ToString.Trim
                    oProduto.sDtRcta = EmptyIfNullDbNull(oProduto.sDtRcta, "").ToString.Trim
                    oProduto.sDtVal = EmptyIfNullDbNull(oProduto.sDtVal, "").ToString.Trim
                    oProduto.sCdSecao = EmptyIfNullDbNull(oProduto.sCdSecao, "").ToString.Trim
                    oProduto.sCdOrigem = EmptyIfNullDbNull(oProduto.sCdOrigem, "").ToString.Trim
                    oProduto.sControle = EmptyIfNullDbNull(oProduto.sControle, "").ToString.Trim
                    oProduto.sCdUnidade = EmptyIfNullDbNull(oProduto.sCdUnidade, "").ToString.Trim
                    oProduto.sOperacao = EmptyIfNullDbNull(oProduto.sOperacao, "").ToString.Trim
                    oProduto.sCEST = EmptyIfNullDbNull(oProduto.sCEST, "").ToString.Trim
                    oProduto.sCodAlt = EmptyIfNullDbNull(oProduto.sCodAlt, "").ToString.Trim

                    Dim iIdxIniDet As Integer = -1

                    Dim oDet As EnvioDetItem = Nothing
                    ' The sale XML is used only when it has exactly one det per product, so det(i)
                    ' is paired with item i by position.
                    If oXMLVenda IsNot Nothing AndAlso oXMLVenda.det IsNot Nothing AndAlso oXMLVenda.det.Count > 0 AndAlso oXMLVenda.det.Count() = strProdutos.Count Then
                        oDet = oXMLVenda.det(iIdxExt)
                        oDet.prod.cProd = If(oDet.prod.cProd, "")
                        oDet.prod.cEAN = If(oDet.prod.cEAN, "")

                        ' The det is kept only if its cProd or cEAN equals the item's code or
                        ' barcode, its quantity, NCM (compared with sDscClassificacao) and unit
                        ' sale value also match, and it carries an ICMS desoneration above zero.
                        ' Any other det is dropped.
                        If (oDet.prod.cProd = oProduto.sCodProduto Or oDet.prod.cProd = oProduto.sCodBarra Or oDet.prod.cEAN = oProduto.sCodProduto Or oDet.prod.cEAN = oProduto.sCodBarra) And
                            (oDet.prod.qCOM = oProduto.dQtde And oDet.prod.NCM = oProduto.sDscClassificacao And oDet.prod.vUnCom = oProduto.dVlrVda) Then
                            'E não tem Diferencial, então não considera
                            If oDet.imposto.ICMS.vICMSDeson <= 0 Then
                                oDet = Nothing
                            End If
                        Else
                            oDet = Nothing
                        End If
                    End If

                    If Not oDiferencalST Is Nothing AndAlso oDiferencalST.oProdutos IsNot Nothing AndAlso oDiferencalST.oProdutos.Count > 0 Then
                        ' ST data is linked by SeqItem equal to the zero-based position in
                        ' strProdutos, not by product code.
                        iIdxIniDet = oDiferencalST.oProdutos.FindIndex(Function(f) f.SeqItem = iIdxExt)
                    End If

                    oProduto.sDscProduto = objAUX.TiraCaracter(oProduto.sDscProduto)
                    ' V, C and U pick the sale, purchase or PMC value as the unit price; any other
                    ' mode keeps dVlrUnit as received.
                    Select Case _sValor.ToUpper
                        Case "V"
                            oProduto.dVlrUnit = oProduto.dVlrVda
                        Case "C"
                            oProduto.dVlrUnit = oProduto.dVlrCpa
                        Case "U"
                            oProduto.dVlrUnit = oProduto.dVlPmc
                    End Select

                    ' Desc1 to Desc3 arrive per unit and become line totals, while DescCx is used
                    ' as a line total. For example, unit 10, qty 3 and dDesc1 0.5 give dDesc1 1.5
                    ' and dVlrLiquido 30 - 1.5 = 28.5.
                    oProduto.dDesc1 = oProduto.dDesc1 * oProduto.dQtde
                    oProduto.dDesc2 = oProduto.dDesc2 * oProduto.dQtde
                    oProduto.dDesc3 = oProduto.dDesc3 * oProduto.dQtde
                    oProduto.dDescCx = oProduto.dDescCx
                    oProduto.dVlrLiquido = (oProduto.dVlrUnit * oProduto.dQtde) - oProduto.dDesc1 - oProduto.dDesc2 - oProduto.dDesc3 - oProduto.dDescCx

                    If Not oDet Is Nothing Then
                        oProduto.sinfAdProd = If(oDet.infADProd, "").Trim
                        oProduto.smotDesICMS = clsEnum.ToNameXmlAttrNameFromEnum(oDet.imposto.ICMS.motDesICMS)
                        oProduto.dvICMSDeson = oDet.imposto.ICMS.vICMSDeson
                    End If

                    ' ST data overrides CFOP, CST and the tax flag. It fills both the regular ST
                    ' fields and the dDiferencial* fields that feed the additional-info text at
                    ' the end, and pST and vBCST each go to two fields.
                    If iIdxIniDet > -1 Then
                        oProduto.sCfop = oDiferencalST.oProdutos(iIdxIniDet).CFOP
                        oProduto.sCodSituacao = oDiferencalST.oProdutos(iIdxIniDet).CST
                        oProduto.sTributado = oDiferencalST.oProdutos(iIdxIniDet).Tributado
                        oProduto.dSituacao = oDiferencalST.oProdutos(iIdxIniDet).pST
                        oProduto.dPerSituacao = oDiferencalST.oProdutos(iIdxIniDet).pST
                        oProduto.dProdUf = oDiferencalST.oProdutos(iIdxIniDet).vBCST
                        oProduto.dBaseSt = oDiferencalST.oProdutos(iIdxIniDet).vBCST
                        oProduto.dValorIcmsRem = oDiferencalST.oProdutos(iIdxIniDet).vST
                        oProduto.dDiferencialvBCST = oDiferencalST.oProdutos(iIdxIniDet).vBCST
                        oProduto.dDiferencialvFCP = oDiferencalST.oProdutos(iIdxIniDet).vFCP
                        oProduto.dDiferencialvST = oDiferencalST.oProdutos(iIdxIniDet).vST
                    End If

                    ' The caller's CFOP wins over both the item and the ST data because it is
                    ' applied last.
                    If sCodCFOP <> "" Then oProduto.sCfop = sCodCFOP
                    If sDesCFOP <> "" Then oProduto.sDscCfop = sDesCFOP
                    ' Compares digits 2 to 4 of the CFOP padded to four digits, so "5929" and
                    ' "6929" both match.
                    If oProduto.sCfop.ToString.PadLeft(4, "0").Substring(1, 3) = "929" Then
                        ' A blank machine number, or one below 1, becomes 1, so the 3-digit
                        ' machine field is at least 001.
                        If oProduto.sCdMaq.ToString = "" OrElse Convert.ToInt32(oProduto.sCdMaq.ToString) < 1 Then
                            oProduto.sCdMaq = "1"
                        End If

                        ' Each sale/COO pair is reported once. A positive COO is preferred;
                        ' otherwise a non-empty sale number is used, and with neither nothing is
                        ' appended. For example, machine 2 with COO 45 gives
                        ' "15B20J=2D|002|000045|" and adds "45 " to sCOODados.
                        If sChvNotasVec.IndexOf(";" & oProduto.sNroVenda & oProduto.dCoo.ToString & ";") < 0 Then
                            sChvNotasVec &= oProduto.sNroVenda & oProduto.dCoo.ToString & ";"
                            If oProduto.dCoo > 0 Then
                                sCOODados &= oProduto.dCoo.ToString & " "
                                sb15B20J.AppendLine("15B20J=2D|" & objSTR.PadL(oProduto.sCdMaq, 3, "0") & "|" & objSTR.PadL(Convert.ToInt32(oProduto.dCoo), 6, "0") & "|")
                            ElseIf oProduto.sNroVenda <> "" Then
                                sCOODados &= oProduto.sNroVenda & " "
                                sb15B20J.AppendLine("15B20J=2D|" & objSTR.PadL(oProduto.sCdMaq, 3, "0") & "|" & objSTR.PadL(Convert.ToInt32(oProduto.sNroVenda), 6, "0") & "|")
                            End If
                        End If
                    End If

                    If strFilIndices Is Nothing Then strFilIndices = New List(Of Nota.NotaProduto)

                    ' Items merge when code, lot and unit value are all equal. The inner check
                    ' repeats the lot and value test, so a found index always merges.
                    iIdx = strFilIndices.FindIndex(Function(f) f.sCodProduto = oProduto.sCodProduto And f.sNroLote = oProduto.sNroLote And f.dVlrUnit = oProduto.dVlrUnit)
                    If iIdx > -1 Then
                        If strFilIndices(iIdx).dVlrUnit = oProduto.dVlrUnit And strFilIndices(iIdx).sNroLote = oProduto.sNroLote Then
                            Dim olista As NotaProduto = Nothing
                            olista = strFilIndices(iIdx)
                            ' Quantities, discounts, freight, expenses, net value, desoneration
                            ' and ST amounts are summed. Other fields, such as dValorIcmsRem and
                            ' sinfAdProd, keep the values of the first item.
                            olista.dProdUf += oProduto.dProdUf
                            olista.dDespesas += oProduto.dDespesas
                            olista.dFrete += oProduto.dFrete
                            olista.dQtLot += oProduto.dQtLot
                            olista.dQtde += oProduto.dQtde
                            olista.dDesc1 += oProduto.dDesc1
                            olista.dDesc2 += oProduto.dDesc2
                            olista.dDesc3 += oProduto.dDesc3
                            olista.dDescCx += oProduto.dDescCx
                            olista.dVlrLiquido += oProduto.dVlrLiquido
                            olista.dvICMSDeson += oProduto.dvICMSDeson

                            olista.dBaseSt += oProduto.dBaseSt
                            olista.dDiferencialvBCST += oProduto.dDiferencialvBCST
                            olista.dDiferencialvFCP += oProduto.dDiferencialvFCP
                            olista.dDiferencialvST += oProduto.dDiferencialvST
                            strFilIndices(iIdx) = olista
                            strProdutos(iIdxExt) = oProduto
                            ' 9999 marks the item as merged so the add below is skipped; -1 means
                            ' it starts a new aggregate line.
                            iIdx = 9999
                        Else
                            iIdx = -1
                        End If
                    End If

                    If iIdx < 0 Then
                        strFilIndices.Add(oProduto)
                        strProdutos(iIdxExt) = oProduto
                    End If
                Else
                    If oMsg Is Nothing Then
                        oMsg = New FormMsg
                        oMsg.rtMensagem.Text = "Dados Inválidos nos Produtos, Verifique !" & vbCrLf & "-----------------------------------------" & vbCrLf
                    End If
                    ' Each invalid item is listed with its 1-based position padded to 3 digits and
                    ' at most 30 description characters, followed by the missing fields.
                    oMsg.rtMensagem.Text &= (iIdxExt + 1).ToString.PadLeft(3, "0") & " " & oProduto.sCodProduto & If(oProduto.sDscProduto <> "", " - " & oProduto.sDscProduto.ToString.PadRight(300).Substring(0, 30).Trim, "") & vbCrLf
                    If oProduto.sDscProduto = "" Then oMsg.rtMensagem.Text &= "   . Sem Descrição" & vbCrLf
                    If oProduto.sTributado = "" Then oMsg.rtMensagem.Text &= "   . Sem Tributação" & vbCrLf
                    If oProduto.sCodSituacao = "" Then oMsg.rtMensagem.Text &= "   . Sem Situação Tributária" & vbCrLf
                    If sDesproLote = "S" And (oProduto.sDtFab = "" Or oProduto.sDtVal = "" Or oProduto.sNroLote = "") Then oMsg.rtMensagem.Text &= "   . Obrigatório Informar Lote" & vbCrLf
                    oMsg.rtMensagem.Text &= vbCrLf
                End If
            Next

            ' The dialog is shown only after all items are checked, so every problem is listed at
            ' once before the call aborts.
            If Not oMsg Is Nothing AndAlso oMsg.rtMensagem.Text.Trim <> "" Then
                oMsg.ShowDialog()
                Throw New Exception("Verifique os Dados Informados !")
            End If

            ' Runs on the merged lines, so the appended text shows the summed ST base, ST value
            ' and FCP value of all merged items, formatted with 2 decimals and separated from
            ' existing text by ". ".
            If Not oDiferencalST Is Nothing AndAlso oDiferencalST.oProdutos IsNot Nothing AndAlso oDiferencalST.oProdutos.Count > 0 Then
                For iIdx = 0 To strFilIndices.Count - 1
                    oProduto = strFilIndices(iIdx)
                    If oProduto.dDiferencialvBCST > 0 Then
                        oProduto.sinfAdProd = If(oProduto.sinfAdProd, "")
                        oProduto.sinfAdProd &= If(oProduto.sinfAdProd.Trim() <> "", ". ", "") & "Base ST: " & objAUX.FormatDec(oProduto.dDiferencialvBCST.ToString, 2, True) & " - Valor ICMS ST: " & objAUX.FormatDec(oProduto.dDiferencialvST.ToString, 2, True) & " - Valor FECP: " & objAUX.FormatDec(oProduto.dDiferencialvFCP.ToString, 2, True)
                        strFilIndices(iIdx) = oProduto
                    End If
                Next
            End If

        Catch ex As Exception
            ' Clearing the list makes the Finally assignment yield Nothing, while Throw keeps the
            ' original exception and its stack.
            strFilIndices = Nothing
            Throw
        Finally
            UnificarProdutosNFe = strFilIndices
        End Try
    End Function

    ''' <summary>
    ''' Sets the status flag of one invoice, identified by store and note id, and records sUser as
    ''' the system user. Returns the result of ExecuteSQL. Any exception is rethrown with
    ''' "UpdateNota - " prefixed to its message, and only that message is kept.
    ''' </summary>
    Public Shared Function UpdateNota(ByVal sCodLoja As String, ByVal sIdeNota As String, ByVal sStsSituacao As String, ByVal oConexao As Object, ByVal eOnline As TipoConexao) As Boolean
        Dim oCmdSql As New GenericCommand
        Try
            oCmdSql.Connection = oConexao
            oCmdSql.CommandText = ClassComando.AtualizaNota()
            With oCmdSql.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", sCodLoja)
                .AddWithValue("@IDENOTA", sIdeNota)
                .AddWithValue("@FLAGSITUACAO", sStsSituacao)
                .AddWithValue("@CODUSUARIOSISTEMA", sUser)
            End With

            UpdateNota = ExecuteSQL(oCmdSql, eOnline)

            ' An error stored in _exResult after the call is turned into an exception here, so a
            ' failed update does not pass unnoticed.
            If _exResult IsNot Nothing Then
                Throw _exResult
            End If
        Catch ex As Exception
            Throw New Exception("UpdateNota - " & vbCrLf & ex.Message)
        End Try
    End Function

End Class
