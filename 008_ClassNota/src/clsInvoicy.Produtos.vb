' Fills the outgoing Invoicy.Envio document from three sources: product lines from a TNFe XML,
' payment entries from a payment list, and carrier data from a Nota.Transportador.
' PutDadosProdutosFromXML builds the det array and passes the summed net line value to
' RatearValores, which spreads the invoice discount and freight over the lines. It then fills
' taxes for each line and sums the ICMStot totals into vNF. PutDadosPagamentosFromStruct reads
' that vNF when it must invent a payment for finNFe "1", so it belongs after the product load. The
' routines grow arrays with ReDim Preserve and write straight into the Envio object passed in.
Imports ClassNota.NFeSefaz

Partial Public Class clsInvoicy

#Region "PUT (Carga)"

    ''' <summary>
    ''' Appends payment entries to oEnvio.pag, growing the array one slot at a time so entries
    ''' already present are kept. Because lstPagamento is ByRef, the caller's variable ends up
    ''' pointing at the sorted list built here.
    ''' </summary>
    Public Shared Sub PutDadosPagamentosFromStruct(ByVal oEnvio As Invoicy.Envio, ByRef lstPagamento As System.Collections.Generic.List(Of Nota.FormaPagamentoNFe), ByVal strDadosNota As Nota.DadosNota)

        Dim nCnt As Int32 = 0

        If Not lstPagamento Is Nothing AndAlso lstPagamento.Count > 0 Then
            ' Orders payments by value, ascending, so the smallest payment becomes the first new
            ' pag entry.
            lstPagamento = lstPagamento.OrderBy(Function(x) x.vPag).ToList

            For Each item As Nota.FormaPagamentoNFe In lstPagamento
                If Not oEnvio.pag Is Nothing Then
                    ' nCnt is the current length, which becomes the index of the new slot after
                    ' the ReDim below; when pag is Nothing it keeps its previous value, 0 on the
                    ' first pass.
                    nCnt = oEnvio.pag.Count
                End If

                ReDim Preserve oEnvio.pag(nCnt)
                oEnvio.pag(nCnt) = New Invoicy.EnvioPagItem

                ' Both card types are sent under code "03"; every other code is passed to the enum
                ' lookup as it is.
                If item.tPag = 3 OrElse item.tPag = 4 Then '3 = Cartão Crédito; 4 = Cartão Débito
                    oEnvio.pag(nCnt).tPag = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioPagItemTPag)("03")
                Else
                    oEnvio.pag(nCnt).tPag = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioPagItemTPag)(item.tPag)
                End If

                oEnvio.pag(nCnt).vPag = Auxiliares.Publicas.objAUX.FormatDec(item.vPag.ToString, 2, True)
                oEnvio.pag(nCnt).card = New Invoicy.EnvioPagItemCard    'Não preenchido

            Next

            ' Change is set once, after all payments are added, and only on this branch, when the
            ' list had entries.
            oEnvio.vTroco = strDadosNota.vTroco
        Else
            ' This branch is reached only when lstPagamento is Nothing or empty, which makes the
            ' first two tests of this condition true, so a single fallback entry is appended here.
            If lstPagamento Is Nothing OrElse lstPagamento.Count <= 0 OrElse
               Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of Invoicy.EnvioIdeFinNFe)(oEnvio.ide.finNFe) = "2" OrElse
               Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of Invoicy.EnvioIdeFinNFe)(oEnvio.ide.finNFe) = "3" OrElse
               Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of Invoicy.EnvioIdeFinNFe)(oEnvio.ide.finNFe) = "4" Then

                If Not oEnvio.pag Is Nothing Then
                    nCnt = oEnvio.pag.Count
                End If

                ReDim Preserve oEnvio.pag(nCnt)
                oEnvio.pag(nCnt) = New Invoicy.EnvioPagItem

                ' Code "90" is used for the fallback entry whatever finNFe holds.
                oEnvio.pag(nCnt).tPag = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioPagItemTPag)(90.ToString)
                ' For finNFe "1" the fallback pays the whole note: vNF, as summed at the end of
                ' PutDadosProdutosFromXML, is rounded and formatted to two decimals. Any other
                ' purpose sends 0.
                If Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of Invoicy.EnvioIdeFinNFe)(oEnvio.ide.finNFe) = "1" Then
                    oEnvio.pag(nCnt).vPag = Auxiliares.Publicas.objAUX.FormatDec(oEnvio.total.ICMStot.vNF.Arredondar, 2, True)
                Else
                    oEnvio.pag(nCnt).vPag = 0
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Copies every det line of oXMLOrigem into oXMLDestino.det at the same index, then prorates,
    ''' computes taxes and accumulates totals. Any exception is logged and rethrown with the method
    ''' name prefixed, so a validation failure surfaces as one message carrying the product code and
    ''' description.
    ''' </summary>
    Public Shared Sub PutDadosProdutosFromXML(ByRef oXMLDestino As Invoicy.Envio, oXMLOrigem As TNFe, ByVal strCfgAdic As NotaParceiros.strCfgAdicionais, ByRef strProdutos As System.Collections.Generic.List(Of Nota.NotaProduto), ByRef strDadosNota As Nota.DadosNota, ByRef strNota As Nota.Db_Nota, ByRef strTrans As Nota.Transportador, dDescontoTotal As Decimal)

        Try
            ' Running sum of each line's vProd - vDesc; it is the denominator RatearValores uses
            ' to split the invoice-level discount and freight.
            Dim dBaseMedAux As Decimal = 0
            Dim sMsg As String = ""

            sMsg = ""
            If (Not oXMLOrigem.infNFe.det Is Nothing AndAlso oXMLOrigem.infNFe.det.Count > 0) Then

                For i As Integer = 0 To oXMLOrigem.infNFe.det.Count - 1

                    ' ReDim Preserve with index i grows det to i + 1 entries, keeping the lines
                    ' filled in earlier iterations.
                    ReDim Preserve oXMLDestino.det(i)
                    oXMLDestino.det(i) = New Invoicy.EnvioDetItem
                    oXMLDestino.det(i).prod = New Invoicy.EnvioDetItemProd


                    ' cProd briefly holds the source cEAN so GetGTIN can derive cEAN from it; the
                    ' next lines copy that GTIN to cEANTrib and then overwrite cProd with the real
                    ' product code.
                    oXMLDestino.det(i).prod.cProd = oXMLOrigem.infNFe.det(i).prod.cEAN
                    oXMLDestino.det(i).prod.cEAN = ClassPublicas.GetGTIN(oXMLDestino.det(i).prod.cProd, strCfgAdic)
                    oXMLDestino.det(i).prod.cEANTrib = oXMLDestino.det(i).prod.cEAN
                    oXMLDestino.det(i).prod.cProd = oXMLOrigem.infNFe.det(i).prod.cProd
                    oXMLDestino.det(i).prod.xProd = oXMLOrigem.infNFe.det(i).prod.xProd.Trim

                    ' sMsg identifies the current line and is appended to the validation errors
                    ' thrown below.
                    sMsg = "Cod Produto: " & oXMLDestino.det(i).prod.cProd & vbCrLf & "Dsc Produto: " & oXMLDestino.det(i).prod.xProd.Trim & vbCrLf
                    ' The taxable unit, quantity and unit price are copied from the commercial
                    ' ones, so both sets always match.
                    oXMLDestino.det(i).prod.uTrib = oXMLOrigem.infNFe.det(i).prod.uCom
                    oXMLDestino.det(i).prod.uCOM = oXMLOrigem.infNFe.det(i).prod.uCom

                    ' Dots are swapped for commas before assignment, so the dot-decimal XML text
                    ' is converted as comma-decimal text, e.g. "2.5000" becomes "2,5000".
                    oXMLDestino.det(i).prod.qTrib = oXMLOrigem.infNFe.det(i).prod.qCom.Replace(".", ",")
                    oXMLDestino.det(i).prod.qCOM = oXMLOrigem.infNFe.det(i).prod.qCom.Replace(".", ",")

                    oXMLDestino.det(i).prod.vUnTrib = oXMLOrigem.infNFe.det(i).prod.vUnCom.Replace(".", ",")
                    oXMLDestino.det(i).prod.vUnCom = oXMLOrigem.infNFe.det(i).prod.vUnCom.Replace(".", ",")
                    oXMLDestino.det(i).prod.vUnTribSpecified = oXMLDestino.det(i).prod.vUnTrib > 0

                    ' Example: qTrib 3 and vUnTrib 1,3333 give vProd 3,9999.
                    oXMLDestino.det(i).prod.vProd = oXMLDestino.det(i).prod.qTrib * oXMLDestino.det(i).prod.vUnTrib 'Regra definida pela Invoicy, afim de que seja apresentado na INTERFACE um valor sem arredondamento...

                    ' This is the line's own discount; RatearValores later adds the invoice-level
                    ' discount on top of it.
                    oXMLDestino.det(i).prod.vDesc = oXMLOrigem.infNFe.det(i).prod.vDesc.Replace(".", ",")
                    oXMLDestino.det(i).prod.vDescSpecified = oXMLOrigem.infNFe.det(i).prod.vDesc > 0
                    ' Item0 is the default; it changes to Item2 only when a medicine group with a
                    ' cProdANVISA is found below.
                    oXMLDestino.det(i).prod.nTipoItem = Invoicy.EnvioDetItemProdNTipoItem.Item0

                    If oXMLOrigem.infNFe.det(i).prod.Items IsNot Nothing Then
                        ' Only the first medicine entry among the source Items is used, and it
                        ' becomes the single Items(0), holding one medItem.
                        Dim prodMed = oXMLOrigem.infNFe.det(i).prod.Items.OfType(Of TNFeInfNFeDetProdMed).FirstOrDefault()
                        If prodMed IsNot Nothing AndAlso Not String.IsNullOrEmpty(prodMed.cProdANVISA) Then
                            Dim med = New Invoicy.EnvioDetItemProdMedMedItem
                            ReDim Preserve oXMLDestino.det(i).prod.Items(0)
                            oXMLDestino.det(i).prod.Items(0) = New Invoicy.EnvioDetItemProdMed
                            med.cProdANVISA = prodMed.cProdANVISA
                            med.vPMC = prodMed.vPMC.Replace(".", ",")
                            med.xMotivoIsencao = prodMed.xMotivoIsencao
                            ' CType gives access to medItem on the EnvioDetItemProdMed object just
                            ' stored in Items(0).
                            ReDim Preserve CType(oXMLDestino.det(i).prod.Items(0), Invoicy.EnvioDetItemProdMed).medItem(0)
                            CType(oXMLDestino.det(i).prod.Items(0), Invoicy.EnvioDetItemProdMed).medItem(0) = med
                            oXMLDestino.det(i).prod.nTipoItem = Invoicy.EnvioDetItemProdNTipoItem.Item2
                        End If
                    End If
                    oXMLDestino.det(i).prod.dProd = Invoicy.EnvioDetItemProdDProd.Item1

                    ' Lines of notes with finNFe "2" or "3" get indTot Item0; every other purpose
                    ' gets Item1.
                    If Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of Invoicy.EnvioIdeFinNFe)(oXMLDestino.ide.finNFe) = "2" OrElse
                       Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of Invoicy.EnvioIdeFinNFe)(oXMLDestino.ide.finNFe) = "3" Then

                        oXMLDestino.det(i).prod.indTot = Invoicy.EnvioDetItemProdIndTot.Item0
                    Else
                        oXMLDestino.det(i).prod.indTot = Invoicy.EnvioDetItemProdIndTot.Item1
                    End If

                    oXMLDestino.det(i).prod.CFOP = oXMLOrigem.infNFe.det(i).prod.CFOP
                    oXMLDestino.det(i).prod.CEST = oXMLOrigem.infNFe.det(i).prod.CEST
                    oXMLDestino.det(i).prod.NCM = oXMLOrigem.infNFe.det(i).prod.NCM
                    ' vOutro is parsed with IXROVELStrToFloat and flagged as present only when it
                    ' is nonzero in either sign; its absolute value is rounded later, in the tax
                    ' loop.
                    oXMLDestino.det(i).prod.vOutro_item = Auxiliares.Publicas.objAUX.IXROVELStrToFloat(oXMLOrigem.infNFe.det(i).prod.vOutro)
                    oXMLDestino.det(i).prod.vOutro_itemSpecified = Math.Abs(oXMLDestino.det(i).prod.vOutro_item) > 0

                    ' CFOP, CEST and NCM are checked only for finNFe "1" and "4". The minimum
                    ' lengths are 4, 2 and 8 characters, and the first failure aborts the whole
                    ' load.
                    If Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of Invoicy.EnvioIdeFinNFe)(oXMLDestino.ide.finNFe) = "1" OrElse
                       Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of Invoicy.EnvioIdeFinNFe)(oXMLDestino.ide.finNFe) = "4" Then

                        If String.IsNullOrEmpty(oXMLDestino.det(i).prod.CFOP) OrElse
                           oXMLDestino.det(i).prod.CFOP.Count < 4 Then
                            Throw New Exception("CFOP Inválido !" & vbCrLf & sMsg)
                        End If
                        If String.IsNullOrEmpty(oXMLDestino.det(i).prod.CEST) OrElse
                            oXMLDestino.det(i).prod.CEST.Count < 2 Then
                            Throw New Exception("CEST Inválido !" & vbCrLf & sMsg)
                        End If
                        If String.IsNullOrEmpty(oXMLDestino.det(i).prod.NCM) OrElse
                            oXMLDestino.det(i).prod.NCM.Count < 8 Then
                            Throw New Exception("NCM Inválido !" & vbCrLf & sMsg)
                        End If
                    End If

                    oXMLDestino.det(i).infADProd = ""

                    ' vDesc was already set from the source line, so the base excludes the line's
                    ' own discount; e.g. vProd 100 and vDesc 10 add 90.
                    dBaseMedAux += oXMLDestino.det(i).prod.vProd - oXMLDestino.det(i).prod.vDesc 'Base Med

                Next

                ' Runs once, after all lines exist, because each line's share needs the full
                ' dBaseMedAux total. It adds to vDesc and vFrete before taxes and totals read
                ' them.
                RatearValores(oXMLDestino, strTrans, dBaseMedAux, dDescontoTotal)

                'Impostos
                For k As Integer = 0 To oXMLOrigem.infNFe.det.Count - 1
                    ' Taxes are filled for each line only after prorating, so they see that line's
                    ' final vDesc and vFrete.
                    PutDadosImpostosFromXML(oXMLDestino, oXMLOrigem, k)

                    If Not oXMLDestino.det(k).imposto Is Nothing AndAlso Not oXMLDestino.det(k).imposto.ICMS Is Nothing Then
                        ' cBenef is looked up from the XML name of the ICMS CST, and only when an
                        ' ICMS group was created for the line.
                        oXMLDestino.det(k).prod.cBenef = ClassPublicas.GetcBenef(Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of Invoicy.EnvioDetItemImpostoICMSCST)(oXMLDestino.det(k).imposto.ICMS.CST), strCfgAdic)
                    End If

                    MontarMensagensAdicionais(oXMLDestino.det(k), strCfgAdic, strTrans)

                    ' vOutro_item is made positive and rounded before it is added to the vOutro
                    ' total.
                    oXMLDestino.det(k).prod.vOutro_item = Math.Abs(oXMLDestino.det(k).prod.vOutro_item).Arredondar()

                    ' These totals are added with +=, so they start from whatever ICMStot already
                    ' holds. Tax totals such as vST_ttlnfe and vIPI_ttlnfe are read below but not
                    ' summed in this loop.
                    oXMLDestino.total.ICMStot.vDesc_ttlnfe += oXMLDestino.det(k).prod.vDesc
                    oXMLDestino.total.ICMStot.vFrete_ttlnfe += oXMLDestino.det(k).prod.vFrete
                    oXMLDestino.total.ICMStot.vOutro += oXMLDestino.det(k).prod.vOutro_item
                    oXMLDestino.total.ICMStot.vProd_ttlnfe += oXMLDestino.det(k).prod.vProd

                Next

                ' Example: vProd_ttlnfe 100, vFrete_ttlnfe 10, vDesc_ttlnfe 5 and every other term
                ' 0 give vNF 105.
                oXMLDestino.total.ICMStot.vNF = oXMLDestino.total.ICMStot.vProd_ttlnfe +
                                                oXMLDestino.total.ICMStot.vST_ttlnfe +
                                                oXMLDestino.total.ICMStot.vFCPST_ttlnfe +
                                                oXMLDestino.total.ICMStot.vFrete_ttlnfe +
                                                oXMLDestino.total.ICMStot.vSeg_ttlnfe +
                                                oXMLDestino.total.ICMStot.vOutro +
                                                oXMLDestino.total.ICMStot.vII_ttlnfe +
                                                oXMLDestino.total.ICMStot.vIPI_ttlnfe +
                                                oXMLDestino.total.ICMStot.vIPIDevol_ttlnfe -
                                                (oXMLDestino.total.ICMStot.vDesc_ttlnfe +
                                                 oXMLDestino.total.ICMStot.vICMSDeson_ttlnfe)

            End If
        Catch ex As Exception
            ' The full exception goes to the log with a timestamp and the terminal; the rethrown
            ' exception carries only the message.
            CriaLog("*** Exception (" & _oData.DToCT(Date.Now) & ")" & vbCrLf & "   " & ex.ToString & vbCrLf, _sTerminal)
            Throw New Exception("clsInvoicy.PutDadosProdutosFromXML: " & vbCrLf & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds oXMLDestino.transp from the carrier data. The carrier, vehicle and volume groups
    ''' are written only when both sRazao and sCnpj are filled.
    ''' </summary>
    Public Shared Sub PutDadosTransportadorFromStruct(ByRef oXMLDestino As Invoicy.Envio, strTrans As Nota.Transportador)

        Dim nCntVol As Integer = 0
        Dim nCntLac As Integer = 0

        oXMLDestino.transp = New Invoicy.EnvioTransp
        oXMLDestino.transp.modFrete = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioTranspModFrete)(9.ToString) 'Default modFrete Sem ocorrência de transporte
        If Not String.IsNullOrEmpty(strTrans.sFreteModalidade) Then
            ' The mode code is the piece of sFreteModalidade that RetString returns for separator
            ' " - " and index 1, trimmed and then mapped through the enum's XML names.
            oXMLDestino.transp.modFrete = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioTranspModFrete)(Auxiliares.Publicas.objSTR.RetString(strTrans.sFreteModalidade, " - ", 1).Trim)
        End If
        ' Falls back to "9" again when the lookup above left modFrete empty.
        If String.IsNullOrEmpty(oXMLDestino.transp.modFrete) Then
            oXMLDestino.transp.modFrete = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioTranspModFrete)(9.ToString) 'Default modFrete Sem ocorrência de transporte
        End If

        If Not String.IsNullOrEmpty(strTrans.sRazao) AndAlso
           Not String.IsNullOrEmpty(strTrans.sCnpj) Then
            oXMLDestino.transp.transporta = New Invoicy.EnvioTranspTransporta
            ' Dots, dashes and slashes are stripped, and the character count picks the tag:
            ' "123.456.789-01" leaves 11 characters and gives CPF, while "12.345.678/0001-90"
            ' leaves 14 and gives CNPJ.
            oXMLDestino.transp.transporta.Item = strTrans.sCnpj.Replace(".", "").Replace("-", "").Replace("/", "")
            If oXMLDestino.transp.transporta.Item.Length <= 11 Then
                oXMLDestino.transp.transporta.ItemElementName = Invoicy.ItemChoiceType6.CPF_transp
            Else
                oXMLDestino.transp.transporta.ItemElementName = Invoicy.ItemChoiceType6.CNPJ_transp
            End If
            oXMLDestino.transp.transporta.IE_transp = strTrans.sInscricao
            oXMLDestino.transp.transporta.UF_transp = Auxiliares.clsEnum.ToEnumFromString(Of Invoicy.EnvioTranspTransportaUF_transp)(strTrans.sUf.ToString)
            oXMLDestino.transp.transporta.xEnder = strTrans.sEndereco
            oXMLDestino.transp.transporta.xMun_transp = strTrans.sMunicipio
            oXMLDestino.transp.transporta.xNome_transp = strTrans.sRazao

            ' Spaces are removed from the plate before the emptiness test, so a plate made only of
            ' spaces adds no vehicle group.
            strTrans.strTranspVeiculo.sPlaca = strTrans.strTranspVeiculo.sPlaca.Replace(" ", "")
            If Not String.IsNullOrEmpty(strTrans.strTranspVeiculo.sPlaca) Then
                oXMLDestino.transp.veicTransp = New Invoicy.EnvioTranspVeicTransp
                oXMLDestino.transp.veicTransp.placa = strTrans.strTranspVeiculo.sPlaca
                oXMLDestino.transp.veicTransp.RNTC = strTrans.strTranspVeiculo.srNTC
                ' The vehicle UF is converted with CInt, so sUF must hold numeric text.
                oXMLDestino.transp.veicTransp.UF_veictransp = CInt(strTrans.strTranspVeiculo.sUF)
            End If

            ' A volume is written only when the parsed quantity is positive, and only one: vol is
            ' sized to a single element, so nCntVol is 0.
            If Auxiliares.Publicas.objAUX.IXROVELStrToFloat(strTrans.strTranspVolume.sQuantidade) > 0 Then
                ReDim Preserve oXMLDestino.transp.vol(0)
                nCntVol = oXMLDestino.transp.vol.Count - 1
                oXMLDestino.transp.vol(nCntVol) = New Invoicy.EnvioTranspVolItem
                oXMLDestino.transp.vol(nCntVol).esp = strTrans.strTranspVolume.sEspecie
                oXMLDestino.transp.vol(nCntVol).marca = strTrans.strTranspVolume.sMarca
                oXMLDestino.transp.vol(nCntVol).nVol = strTrans.strTranspVolume.sNumero
                oXMLDestino.transp.vol(nCntVol).qVol = strTrans.strTranspVolume.sQuantidade
                oXMLDestino.transp.vol(nCntVol).pesoB_transp = strTrans.strTranspVolume.dPesoBruto
                ' Weights are flagged as present only when positive, so weights of 0 are left out.
                oXMLDestino.transp.vol(nCntVol).pesoB_transpSpecified = oXMLDestino.transp.vol(nCntVol).pesoB_transp > 0
                oXMLDestino.transp.vol(nCntVol).pesoL_transp = strTrans.strTranspVolume.dPesoLiquido
                oXMLDestino.transp.vol(nCntVol).pesoL_transpSpecified = oXMLDestino.transp.vol(nCntVol).pesoL_transp > 0

                If Not strTrans.strTranspVolume.lstLacres Is Nothing AndAlso strTrans.strTranspVolume.lstLacres.Count > 0 Then
                    For Each lacre As String In strTrans.strTranspVolume.lstLacres
                        ' Each seal is appended at the current length of lacres, starting from 0
                        ' when the array is still Nothing.
                        If oXMLDestino.transp.vol(nCntVol).lacres Is Nothing Then
                            nCntLac = 0
                        Else
                            nCntLac = oXMLDestino.transp.vol(nCntVol).lacres.Count
                        End If

                        ReDim Preserve oXMLDestino.transp.vol(nCntVol).lacres(nCntLac)
                        oXMLDestino.transp.vol(nCntVol).lacres(nCntLac) = New Invoicy.EnvioTranspVolItemLacresItem
                        oXMLDestino.transp.vol(nCntVol).lacres(nCntLac).nLacre = lacre

                    Next
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Spreads dDescontoTotal and strTrans.dFreteValor over the lines in proportion to each line's
    ''' vProd - vDesc against dTotalNFLiquido, which PutDadosProdutosFromXML passes as the sum of
    ''' those bases. A first pass gives each line its rounded share, and a second pass puts the
    ''' leftover of each amount on a single line.
    ''' </summary>
    Public Shared Sub RatearValores(ByRef oXMLDestino As Invoicy.Envio, ByRef strTrans As Nota.Transportador, dTotalNFLiquido As Decimal, dDescontoTotal As Decimal)

        Dim dValorBase As Decimal = 0
        Dim dDescAplicar As Decimal = 0
        Dim dDescApli As Decimal = 0
        Dim dFreteAplicar As Decimal = 0
        Dim dFreteApli As Decimal = 0

        ' With neither a discount nor freight to spread, the lines are left untouched.
        If dDescontoTotal > 0 OrElse strTrans.dFreteValor > 0 Then
            For Each item As Invoicy.EnvioDetItem In oXMLDestino.det

                dValorBase = item.prod.vProd - item.prod.vDesc

                If dDescontoTotal > 0 Then
                    ' Example: a discount of 10 over bases 30 and 70, with dTotalNFLiquido 100,
                    ' gives shares of 3 and 7 before rounding.
                    dDescAplicar = (dDescontoTotal * dValorBase) / dTotalNFLiquido 'RATEAR DESCONTO
                    dDescAplicar = Almevik.ProPublicas.Arredondar("V", 1, dDescAplicar, "", "S")
                    ' A share is added only if it is positive and leaves the line's base above
                    ' zero; a skipped share stays in the remainder.
                    If dDescAplicar > 0 AndAlso dValorBase - dDescAplicar > 0 Then
                        item.prod.vDesc += dDescAplicar
                        item.prod.vDescSpecified = item.prod.vDesc > 0
                        dDescApli += dDescAplicar
                    End If
                End If

                If strTrans.dFreteValor > 0 Then
                    ' Freight uses the same base but is not checked against it, so every line
                    ' takes its share.
                    dFreteAplicar = (strTrans.dFreteValor * dValorBase) / dTotalNFLiquido 'RATEAR FRETE
                    dFreteAplicar = Almevik.ProPublicas.Arredondar("V", 1, dFreteAplicar, "", "S")
                    item.prod.vFrete += dFreteAplicar
                    item.prod.vFreteSpecified = item.prod.vFrete > 0
                    dFreteApli += dFreteAplicar
                End If

            Next

            'DESCONTO
            ' This is the remainder left by rounding and by items skipped above. The second
            ' pass places it.
            dDescAplicar = dDescontoTotal - dDescApli

            'FRETE
            dFreteAplicar = strTrans.dFreteValor - dFreteApli

            If dDescAplicar <> 0 OrElse dFreteAplicar <> 0 Then
                For Each item As Invoicy.EnvioDetItem In oXMLDestino.det

                    ' Each leftover is placed on the first line that accepts it, and the loop
                    ' stops once both are placed.
                    If dDescAplicar = 0 AndAlso dFreteAplicar = 0 Then
                        Exit For
                    End If

                    ' This base includes the discount added in the first pass.
                    dValorBase = (item.prod.vProd - item.prod.vDesc)

                    'DESCONTO
                    If dDescAplicar <> 0 AndAlso dValorBase - dDescAplicar > 0 Then
                        ' A negative leftover is taken only by a line that already has a discount
                        ' to reduce; e.g. shares summing to 10,01 for a discount of 10 leave
                        ' -0,01, which lowers the first discounted line.
                        If dDescAplicar > 0 OrElse (dDescAplicar < 0 AndAlso item.prod.vDesc > 0) Then
                            item.prod.vDesc += dDescAplicar
                            item.prod.vDescSpecified = item.prod.vDesc > 0

                            ' Zeroing the leftover sends it to one line only.
                            dDescAplicar = 0
                        End If
                    End If

                    'FRETE
                    If dFreteAplicar <> 0 Then
                        ' Freight follows the same rule: a negative leftover goes only to a line
                        ' that already carries freight.
                        If dFreteAplicar > 0 OrElse (dFreteAplicar < 0 AndAlso item.prod.vFrete > 0) Then
                            item.prod.vFrete += dFreteAplicar
                            item.prod.vFreteSpecified = item.prod.vFrete > 0

                            dFreteAplicar = 0
                        End If
                    End If

                Next
            End If
        Else
            'Não precisam ser ratiados
        End If

    End Sub

#End Region


End Class
