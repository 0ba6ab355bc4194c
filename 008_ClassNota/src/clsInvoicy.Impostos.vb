' Copies the tax block of one item of a parsed NF-e document into the matching item of an
' Invoicy.Envio document. Enum values are translated through their XML attribute names, and
' decimal strings are converted after the point is swapped for a comma. PutDadosImpostosFromXML
' works in a fixed order: the destination-state ICMS share, then ICMS and IPI, whose bases come
' from the destination's product values, then COFINS and PIS. The destination item must already
' hold its product values (vProd, vDesc, qTrib, vOutro_item) and ide.finNFe, because these are
' read here. Blank ICMS strings are rewritten to "0" on the source object itself, so the caller's
' source document changes, and once an ICMS group is found CalcularImpostos runs over the whole
' destination.
Imports ClassNota.NFeSefaz

Partial Public Class clsInvoicy


    ''' <summary>
    ''' Fills oXMLDestino.det(iItem).imposto from oXMLOrigem.infNFe.det(iItem) and does nothing when
    ''' the source item has no imposto. The same iItem indexes both det arrays, so it must be valid
    ''' in both or an IndexOutOfRangeException is raised. ICMSUFDest and ICMS are always replaced
    ''' with new objects, but COFINS and PIS are written only while still Nothing, so calling twice
    ''' for one item leaves those two as the first call set them.
    ''' </summary>
    Public Shared Sub PutDadosImpostosFromXML(ByRef oXMLDestino As Invoicy.Envio, _
                                              ByVal oXMLOrigem As NFeSefaz.TNFe, ByVal iItem As Integer)

        If Not oXMLOrigem.infNFe.det(iItem).imposto Is Nothing Then

            ' Position of the rate inside the parallel ItemsElementName/Items arrays of the COFINS
            ' and PIS "Outr" groups; IndexOf gives -1 when the rate is absent.
            Dim iOrdem As Short

            ' Preencher as informações de PIS da nota origem 
            Dim oPISOrig As TNFeInfNFeDetImpostoPIS = oXMLOrigem.infNFe.det(iItem).imposto.PIS

            ' Preencher as informações de COFINS da nota origem 
            Dim oCOFINSOrig As TNFeInfNFeDetImpostoCOFINS = oXMLOrigem.infNFe.det(iItem).imposto.COFINS

            ' Stays 0 unless the source carries ICMSUFDest; when it is non-zero it later replaces
            ' the ICMS rate taken from GetDadosImposto.
            Dim dAliqICMSInter As Decimal = 0
            If Not oXMLOrigem.infNFe.det(iItem).imposto.ICMSUFDest Is Nothing Then
                ' The destination imposto may still be Nothing, so it is created before the first
                ' group is attached; the same check appears before ICMS, COFINS and PIS because
                ' any of them may run first.
                If oXMLDestino.det(iItem).imposto Is Nothing Then
                    oXMLDestino.det(iItem).imposto = New Invoicy.EnvioDetItemImposto
                End If

                oXMLDestino.det(iItem).imposto.ICMSUFDest = New Invoicy.EnvioDetItemImpostoICMSUFDest

                ' pICMSInter is an enum, so its XML attribute name supplies the rate text. The
                ' point is swapped for a comma before the implicit conversion to Decimal, which
                ' follows the current culture: "12.00" becomes "12,00" and then 12 under a
                ' comma-decimal culture.
                dAliqICMSInter = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(oXMLOrigem.infNFe.det(iItem).imposto.ICMSUFDest.pICMSInter).Replace(".", ",")
                ' Each source string gets the same point-to-comma swap before it is assigned, so
                ' these conversions depend on the current culture in the same way.
                oXMLDestino.det(iItem).imposto.ICMSUFDest.pFCPUFDest = oXMLOrigem.infNFe.det(iItem).imposto.ICMSUFDest.pFCPUFDest.Replace(".", ",")
                oXMLDestino.det(iItem).imposto.ICMSUFDest.pICMSInter = dAliqICMSInter
                oXMLDestino.det(iItem).imposto.ICMSUFDest.pICMSInterPart = oXMLOrigem.infNFe.det(iItem).imposto.ICMSUFDest.pICMSInterPart.Replace(".", ",")
                oXMLDestino.det(iItem).imposto.ICMSUFDest.pICMSUFDest = oXMLOrigem.infNFe.det(iItem).imposto.ICMSUFDest.pICMSUFDest.Replace(".", ",")
                oXMLDestino.det(iItem).imposto.ICMSUFDest.vBCUFDest = oXMLOrigem.infNFe.det(iItem).imposto.ICMSUFDest.vBCUFDest.Replace(".", ",")

                oXMLDestino.det(iItem).imposto.ICMSUFDest.vFCPUFDest = oXMLOrigem.infNFe.det(iItem).imposto.ICMSUFDest.vFCPUFDest.Replace(".", ",")
                oXMLDestino.det(iItem).imposto.ICMSUFDest.vICMSUFDest = oXMLOrigem.infNFe.det(iItem).imposto.ICMSUFDest.vICMSUFDest.Replace(".", ",")
                oXMLDestino.det(iItem).imposto.ICMSUFDest.vICMSUFRemet = oXMLOrigem.infNFe.det(iItem).imposto.ICMSUFDest.vICMSUFRemet.Replace(".", ",")
            End If

            ' ICMS sempre esta no primeiro Item - Tem 2 ocorrencias
            If Not oXMLOrigem.infNFe.det(iItem).imposto.Items Is Nothing Then
                ' Items holds the source's ICMS and IPI groups as objects of mixed types; an empty
                ' array skips ICMS, IPI and CalcularImpostos entirely.
                If oXMLOrigem.infNFe.det(iItem).imposto.Items.Count > 0 Then
                    If oXMLDestino.det(iItem).imposto Is Nothing Then
                        oXMLDestino.det(iItem).imposto = New Invoicy.EnvioDetItemImposto
                    End If
                    ' A fresh ICMS object each time, so nothing set by an earlier call for this
                    ' item survives.
                    oXMLDestino.det(iItem).imposto.ICMS = New Invoicy.EnvioDetItemImpostoICMS

                    ' Pegar informações de ICMS
                    Dim oICMS As TNFeInfNFeDetImpostoICMS = oXMLOrigem.infNFe.det(iItem).imposto.Items.
                        FirstOrDefault(Function(oItem) oItem.GetType Is GetType(NFeSefaz.TNFeInfNFeDetImpostoICMS))
                    Dim oIPI As TIpi = oXMLOrigem.infNFe.det(iItem).imposto.Items.
                        FirstOrDefault(Function(oItem) oItem.GetType Is GetType(TIpi))

                    ' The fields read below (sCST, sorig, smodBC, smodBCST, dvIPI, dpICMS) hold
                    ' the values produced by GetDadosImposto from the source imposto.
                    Dim oImpostos As New Nota.strDadosImposto
                    ' Running base value: product minus discount, then plus IPI and other charges
                    ' when ICMS applies, or 0 when it does not.
                    Dim dVlrProd As Decimal = 0
                    Dim dAliq As Decimal = 0

                    ' Funções para trazer informações referente a IPI e ICMS
                    Nota.GetDadosImposto(oImpostos, oXMLOrigem.infNFe.det(iItem).imposto)

                    ' CST and orig are set first from oImpostos; the type-specific cases further
                    ' down may overwrite them.
                    oXMLDestino.det(iItem).imposto.ICMS.CST = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioDetItemImpostoICMSCST)(oImpostos.sCST)
                    oXMLDestino.det(iItem).imposto.ICMS.orig = oImpostos.sorig
                    ' modBC is a value type, so XmlSerializer writes it only when modBCSpecified
                    ' is True; with an empty smodBC both keep their defaults and the element is
                    ' left out.
                    If Not String.IsNullOrEmpty(oImpostos.smodBC) Then
                        oXMLDestino.det(iItem).imposto.ICMS.modBC = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioDetItemImpostoICMSModBC)(oImpostos.smodBC)
                        oXMLDestino.det(iItem).imposto.ICMS.modBCSpecified = True
                    End If
                    ' Same pattern for modBCST and its Specified flag.
                    If Not String.IsNullOrEmpty(oImpostos.smodBCST) Then
                        oXMLDestino.det(iItem).imposto.ICMS.modBCST = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioDetItemImpostoICMSModBCST)(oImpostos.smodBCST)
                        oXMLDestino.det(iItem).imposto.ICMS.modBCSTSpecified = True
                    End If

                    ' Calcular o Valor do produto menos o desconto X aliq
                    dVlrProd = (oXMLDestino.det(iItem).prod.vProd - oXMLDestino.det(iItem).prod.vDesc)

                    ' Verificar se tem IPI e calcular a aliquota
                    If oImpostos.dvIPI > 0 Then
                        ' The rate is the IPI value over the net product value, times 100: vProd
                        ' 1000, vDesc 100 and dvIPI 45 give 45 / 900 * 100 = 5. When vProd equals
                        ' vDesc the Decimal division throws DivideByZeroException.
                        dAliq = dVlrProd

                        dAliq = (oImpostos.dvIPI / dAliq) * 100
                        ' The rounded rate is written both to pIPI and, for finNFe "4", to pDevol.
                        dAliq = Almevik.ProPublicas.Arredondar("V", 1, dAliq, "", "S")

                        oXMLDestino.det(iItem).imposto.IPI = New Invoicy.EnvioDetItemImpostoIPI
                        oXMLDestino.det(iItem).imposto.IPI.CSTIPI = New Invoicy.EnvioDetItemImpostoIPICSTIPI
                        ' The IPI group always goes out with the Item99 CST member and the
                        ' computed rate, whatever CST the source IPI group holds.
                        oXMLDestino.det(iItem).imposto.IPI.CSTIPI.CST_IPI = Invoicy.EnvioDetItemImpostoIPICSTIPICST_IPI.Item99
                        oXMLDestino.det(iItem).imposto.IPI.CSTIPI.pIPI = dAliq
                        oXMLDestino.det(iItem).imposto.IPI.CSTIPI.pIPISpecified = True
                        ' Quantity comes from the destination's qTrib, and the base is the net
                        ' product value before IPI is added to it.
                        oXMLDestino.det(iItem).imposto.IPI.CSTIPI.qUnid_IPI = oXMLDestino.det(iItem).prod.qTrib
                        oXMLDestino.det(iItem).imposto.IPI.CSTIPI.qUnid_IPISpecified = True
                        oXMLDestino.det(iItem).imposto.IPI.CSTIPI.vBC_IPI = dVlrProd
                        oXMLDestino.det(iItem).imposto.IPI.CSTIPI.vBC_IPISpecified = True
                        oXMLDestino.det(iItem).imposto.IPI.CSTIPI.vIPI = oImpostos.dvIPI
                        oXMLDestino.det(iItem).imposto.IPI.CSTIPI.vIPISpecified = True
                        ' False keeps vUnid_IPI out of the serialized XML.
                        oXMLDestino.det(iItem).imposto.IPI.CSTIPI.vUnid_IPISpecified = False

                        ' finNFe is compared by its XML attribute name; only "4" adds
                        ' impostoDevol, reusing the IPI rate as pDevol and the IPI value as
                        ' vIPIDevol.
                        If Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(oXMLDestino.ide.finNFe) = "4" Then
                            oXMLDestino.det(iItem).impostoDevol = New Invoicy.EnvioDetItemImpostoDevol
                            oXMLDestino.det(iItem).impostoDevol.IPIDevol = New Invoicy.EnvioDetItemImpostoDevolIPIDevol
                            oXMLDestino.det(iItem).impostoDevol.pDevol = dAliq

                            oXMLDestino.det(iItem).impostoDevol.IPIDevol.vIPIDevol = oImpostos.dvIPI

                        End If

                        ' Acumular o valor do IPI com o produto
                        dVlrProd += oImpostos.dvIPI

                    End If

                    ' The ICMS base is built only when a rate exists. With the numbers above, 900
                    ' net plus 45 IPI plus 20 in vOutro_item gives vBC 965.
                    If oImpostos.dpICMS > 0 Then

                        ' Verificar se existe ICMS Inter
                        If dAliqICMSInter > 0 Then
                            ' The interstate rate from ICMSUFDest takes precedence over the rate
                            ' from GetDadosImposto.
                            oImpostos.dpICMS = dAliqICMSInter
                        End If

                        ' O Item - Acerta o valor de produto
                        If oXMLDestino.det(iItem).prod.vOutro_item > 0 Then
                            ' Other charges are added only when positive.
                            dVlrProd += oXMLDestino.det(iItem).prod.vOutro_item
                        End If
                        oXMLDestino.det(iItem).imposto.ICMS.vBC = dVlrProd
                        oXMLDestino.det(iItem).imposto.ICMS.pICMS = oImpostos.dpICMS
                    Else
                        ' With no rate, vBC and pICMS on the new ICMS object keep their default
                        ' values.
                        dVlrProd = 0
                    End If


                    ' Dados extras dos Impostos
                    ' Depois checar de acordo com o tipo (00, 10, 40...
                    If Not oICMS Is Nothing Then
                        ' Matches the exact runtime type of the ICMS choice; a type not listed
                        ' leaves CST, orig, vBC and pICMS as set above.
                        Select Case oICMS.Item.GetType
                            Case GetType(TNFeInfNFeDetImpostoICMSICMS00)
                                Dim oImp As TNFeInfNFeDetImpostoICMSICMS00 = oICMS.Item

                                ' Blank strings become "0" on the source object itself. This keeps
                                ' the later Replace and CDec calls from failing: Replace on
                                ' Nothing throws NullReferenceException and CDec("") throws
                                ' InvalidCastException.
                                oImp.pFCP = IIf(String.IsNullOrEmpty(oImp.pFCP), "0", oImp.pFCP)
                                oImp.pICMS = IIf(String.IsNullOrEmpty(oImp.pICMS), "0", oImp.pICMS)
                                oImp.vBC = IIf(String.IsNullOrEmpty(oImp.vBC), "0", oImp.vBC)
                                oImp.vFCP = IIf(String.IsNullOrEmpty(oImp.vFCP), "0", oImp.vFCP)
                                oImp.vICMS = IIf(String.IsNullOrEmpty(oImp.vICMS), "0", oImp.vICMS)

                                ' The CST is set by a round trip: source CST enum member, then its
                                ' XML attribute name, then the destination enum member bearing
                                ' that name.
                                oXMLDestino.det(iItem).imposto.ICMS.CST = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioDetItemImpostoICMSCST)(Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(TNFeInfNFeDetImpostoICMSICMS00CST.Item00))
                                ' For CST 00 the source's own modBC, pICMS and vBC replace the
                                ' values computed from the product values above.
                                oXMLDestino.det(iItem).imposto.ICMS.modBC = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioDetItemImpostoICMSModBC)(Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(oImp.modBC))
                                oXMLDestino.det(iItem).imposto.ICMS.modBCSpecified = True
                                oXMLDestino.det(iItem).imposto.ICMS.orig = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(oImp.orig)
                                oXMLDestino.det(iItem).imposto.ICMS.pFCP = oImp.pFCP.Replace(".", ",")
                                oXMLDestino.det(iItem).imposto.ICMS.pICMS = oImp.pICMS.Replace(".", ",")
                                oXMLDestino.det(iItem).imposto.ICMS.vBC = oImp.vBC.Replace(".", ",")
                                oXMLDestino.det(iItem).imposto.ICMS.vFCP = oImp.vFCP.Replace(".", ",")

                            ' For CST 10, 20, 30 and 90 only CST and orig change; vBC and pICMS
                            ' keep the values derived from dVlrProd and oImpostos, although blank
                            ' source fields are still set to "0".
                            Case GetType(TNFeInfNFeDetImpostoICMSICMS10)
                                Dim oImp As TNFeInfNFeDetImpostoICMSICMS10 = oICMS.Item

                                oImp.pFCP = IIf(String.IsNullOrEmpty(oImp.pFCP), "0", oImp.pFCP)
                                oImp.pFCPST = IIf(String.IsNullOrEmpty(oImp.pFCPST), "0", oImp.pFCPST)
                                oImp.pICMS = IIf(String.IsNullOrEmpty(oImp.pICMS), "0", oImp.pICMS)
                                oImp.pICMSST = IIf(String.IsNullOrEmpty(oImp.pICMSST), "0", oImp.pICMSST)
                                oImp.pMVAST = IIf(String.IsNullOrEmpty(oImp.pMVAST), "0", oImp.pMVAST)
                                oImp.pRedBCST = IIf(String.IsNullOrEmpty(oImp.pRedBCST), "0", oImp.pRedBCST)
                                oImp.vBC = IIf(String.IsNullOrEmpty(oImp.vBC), "0", oImp.vBC)
                                oImp.vBCFCP = IIf(String.IsNullOrEmpty(oImp.vBCFCP), "0", oImp.vBCFCP)
                                oImp.vBCFCPST = IIf(String.IsNullOrEmpty(oImp.vBCFCPST), "0", oImp.vBCFCPST)
                                oImp.vBCST = IIf(String.IsNullOrEmpty(oImp.vBCST), "0", oImp.vBCST)
                                oImp.vFCP = IIf(String.IsNullOrEmpty(oImp.vFCP), "0", oImp.vFCP)
                                oImp.vFCPST = IIf(String.IsNullOrEmpty(oImp.vFCPST), "0", oImp.vFCPST)
                                oImp.vICMS = IIf(String.IsNullOrEmpty(oImp.vICMS), "0", oImp.vICMS)
                                oImp.vICMSST = IIf(String.IsNullOrEmpty(oImp.vICMSST), "0", oImp.vICMSST)

                                oXMLDestino.det(iItem).imposto.ICMS.CST = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioDetItemImpostoICMSCST)(Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(TNFeInfNFeDetImpostoICMSICMS10CST.Item10))
                                oXMLDestino.det(iItem).imposto.ICMS.orig = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(oImp.orig)

                            Case GetType(TNFeInfNFeDetImpostoICMSICMS20)
                                Dim oImp As TNFeInfNFeDetImpostoICMSICMS20 = oICMS.Item

                                oImp.pFCP = IIf(String.IsNullOrEmpty(oImp.pFCP), "0", oImp.pFCP)

                                oXMLDestino.det(iItem).imposto.ICMS.CST = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioDetItemImpostoICMSCST)(Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(TNFeInfNFeDetImpostoICMSICMS20CST.Item20))
                                oXMLDestino.det(iItem).imposto.ICMS.orig = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(oImp.orig)

                            Case GetType(TNFeInfNFeDetImpostoICMSICMS30)
                                Dim oImp As TNFeInfNFeDetImpostoICMSICMS30 = oICMS.Item

                                oImp.pFCPST = IIf(String.IsNullOrEmpty(oImp.pFCPST), "0", oImp.pFCPST)
                                oImp.pICMSST = IIf(String.IsNullOrEmpty(oImp.pICMSST), "0", oImp.pICMSST)
                                oImp.pMVAST = IIf(String.IsNullOrEmpty(oImp.pMVAST), "0", oImp.pMVAST)
                                oImp.pRedBCST = IIf(String.IsNullOrEmpty(oImp.pRedBCST), "0", oImp.pRedBCST)
                                oImp.vBCFCPST = IIf(String.IsNullOrEmpty(oImp.vBCFCPST), "0", oImp.vBCFCPST)
                                oImp.vBCST = IIf(String.IsNullOrEmpty(oImp.vBCST), "0", oImp.vBCST)
                                oImp.vFCPST = IIf(String.IsNullOrEmpty(oImp.vFCPST), "0", oImp.vFCPST)
                                oImp.vICMSDeson = IIf(String.IsNullOrEmpty(oImp.vICMSDeson), "0", oImp.vICMSDeson)
                                oImp.vICMSST = IIf(String.IsNullOrEmpty(oImp.vICMSST), "0", oImp.vICMSST)

                                oXMLDestino.det(iItem).imposto.ICMS.CST = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioDetItemImpostoICMSCST)(Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(TNFeInfNFeDetImpostoICMSICMS30CST.Item30))
                                oXMLDestino.det(iItem).imposto.ICMS.orig = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(oImp.orig)

                            ' For CST 40 only the CST changes; orig keeps the value from
                            ' oImpostos.sorig.
                            Case GetType(TNFeInfNFeDetImpostoICMSICMS40)
                                Dim oImp As TNFeInfNFeDetImpostoICMSICMS40 = oICMS.Item

                                oXMLDestino.det(iItem).imposto.ICMS.CST = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioDetItemImpostoICMSCST)(Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(TNFeInfNFeDetImpostoICMSICMS40CST.Item40))

                            Case GetType(TNFeInfNFeDetImpostoICMSICMS90)
                                Dim oImp As TNFeInfNFeDetImpostoICMSICMS90 = oICMS.Item

                                oImp.pFCP = IIf(String.IsNullOrEmpty(oImp.pFCP), "0", oImp.pFCP)
                                oImp.pFCPST = IIf(String.IsNullOrEmpty(oImp.pFCPST), "0", oImp.pFCPST)
                                oImp.pICMS = IIf(String.IsNullOrEmpty(oImp.pICMS), "0", oImp.pICMS)
                                oImp.pICMSST = IIf(String.IsNullOrEmpty(oImp.pICMSST), "0", oImp.pICMSST)
                                oImp.pMVAST = IIf(String.IsNullOrEmpty(oImp.pMVAST), "0", oImp.pMVAST)
                                oImp.pRedBC = IIf(String.IsNullOrEmpty(oImp.pRedBC), "0", oImp.pRedBC)
                                oImp.pRedBCST = IIf(String.IsNullOrEmpty(oImp.pRedBCST), "0", oImp.pRedBCST)
                                oImp.vBC = IIf(String.IsNullOrEmpty(oImp.vBC), "0", oImp.vBC)
                                oImp.vBCFCP = IIf(String.IsNullOrEmpty(oImp.vBCFCP), "0", oImp.vBCFCP)
                                oImp.vBCFCPST = IIf(String.IsNullOrEmpty(oImp.vBCFCPST), "0", oImp.vBCFCPST)
                                oImp.vBCST = IIf(String.IsNullOrEmpty(oImp.vBCST), "0", oImp.vBCST)
                                oImp.vFCP = IIf(String.IsNullOrEmpty(oImp.vFCP), "0", oImp.vFCP)
                                oImp.vFCPST = IIf(String.IsNullOrEmpty(oImp.vFCPST), "0", oImp.vFCPST)
                                oImp.vICMS = IIf(String.IsNullOrEmpty(oImp.vICMS), "0", oImp.vICMS)
                                oImp.vICMSDeson = IIf(String.IsNullOrEmpty(oImp.vICMSDeson), "0", oImp.vICMSDeson)
                                oImp.vICMSST = IIf(String.IsNullOrEmpty(oImp.vICMSST), "0", oImp.vICMSST)

                                oXMLDestino.det(iItem).imposto.ICMS.CST = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioDetItemImpostoICMSCST)(Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(TNFeInfNFeDetImpostoICMSICMS90CST.Item90))
                                oXMLDestino.det(iItem).imposto.ICMS.orig = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(oImp.orig)

                            ' The CSOSN member's XML name is looked up in the destination CST
                            ' enum, so both enums must share that name for the conversion to
                            ' succeed.
                            Case GetType(TNFeInfNFeDetImpostoICMSICMSSN500)
                                Dim oImp As TNFeInfNFeDetImpostoICMSICMSSN500 = oICMS.Item

                                oImp.pFCPSTRet = IIf(String.IsNullOrEmpty(oImp.pFCPSTRet), "0", oImp.pFCPSTRet)
                                oImp.pICMSEfet = IIf(String.IsNullOrEmpty(oImp.pICMSEfet), "0", oImp.pICMSEfet)
                                oImp.pRedBCEfet = IIf(String.IsNullOrEmpty(oImp.pRedBCEfet), "0", oImp.pRedBCEfet)
                                oImp.pST = IIf(String.IsNullOrEmpty(oImp.pST), "0", oImp.pST)

                                oImp.vBCEfet = IIf(String.IsNullOrEmpty(oImp.vBCEfet), "0", oImp.vBCEfet)
                                oImp.vBCFCPSTRet = IIf(String.IsNullOrEmpty(oImp.vBCFCPSTRet), "0", oImp.vBCFCPSTRet)
                                oImp.vBCSTRet = IIf(String.IsNullOrEmpty(oImp.vBCSTRet), "0", oImp.vBCSTRet)
                                oImp.vFCPSTRet = IIf(String.IsNullOrEmpty(oImp.vFCPSTRet), "0", oImp.vFCPSTRet)
                                oImp.vICMSEfet = IIf(String.IsNullOrEmpty(oImp.vICMSEfet), "0", oImp.vICMSEfet)
                                oImp.vICMSSTRet = IIf(String.IsNullOrEmpty(oImp.vICMSSTRet), "0", oImp.vICMSSTRet)
                                oImp.vICMSSubstituto = IIf(String.IsNullOrEmpty(oImp.vICMSSubstituto), "0", oImp.vICMSSubstituto)

                                oXMLDestino.det(iItem).imposto.ICMS.CST = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioDetItemImpostoICMSCST)(Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(TNFeInfNFeDetImpostoICMSICMSSN500CSOSN.Item500))
                                oXMLDestino.det(iItem).imposto.ICMS.orig = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(oImp.orig)

                                ' Botar icms igual ao efetivo, caso da erro
                                oXMLDestino.det(iItem).imposto.ICMS.pICMS = CDec(oImp.pICMSEfet.Replace(".", ","))
                                ' Because blanks were set to "0" above, each missing value here
                                ' converts to 0.
                                oXMLDestino.det(iItem).imposto.ICMS.pRedBC = CDec(oImp.pRedBCEfet.Replace(".", ","))
                                oXMLDestino.det(iItem).imposto.ICMS.vBCST = CDec(oImp.vBCSTRet.Replace(".", ","))
                                oXMLDestino.det(iItem).imposto.ICMS.pFCPST = CDec(oImp.pFCPSTRet.Replace(".", ","))

                            ' For CSOSN 900 the raw source strings go through IXROVELStrToFloat
                            ' and New Decimal without the blank-to-"0" step, and they replace vBC
                            ' and pICMS from above.
                            Case GetType(TNFeInfNFeDetImpostoICMSICMSSN900)
                                Dim oImp As TNFeInfNFeDetImpostoICMSICMSSN900 = oICMS.Item

                                ' False keeps motDesICMS out of the serialized XML.
                                oXMLDestino.det(iItem).imposto.ICMS.motDesICMSSpecified = False

                                oXMLDestino.det(iItem).imposto.ICMS.pCredSN = New Decimal(Auxiliares.Publicas.objAUX.IXROVELStrToFloat(oImp.pCredSN))
                                oXMLDestino.det(iItem).imposto.ICMS.pFCPST = New Decimal(Auxiliares.Publicas.objAUX.IXROVELStrToFloat(oImp.pFCPST))
                                oXMLDestino.det(iItem).imposto.ICMS.pICMS = New Decimal(Auxiliares.Publicas.objAUX.IXROVELStrToFloat(oImp.pICMS))
                                oXMLDestino.det(iItem).imposto.ICMS.pICMSST = New Decimal(Auxiliares.Publicas.objAUX.IXROVELStrToFloat(oImp.pICMSST))
                                oXMLDestino.det(iItem).imposto.ICMS.pMVAST = New Decimal(Auxiliares.Publicas.objAUX.IXROVELStrToFloat(oImp.pMVAST))

                                oXMLDestino.det(iItem).imposto.ICMS.pRedBC = New Decimal(Auxiliares.Publicas.objAUX.IXROVELStrToFloat(oImp.pRedBC))
                                oXMLDestino.det(iItem).imposto.ICMS.pRedBCST = New Decimal(Auxiliares.Publicas.objAUX.IXROVELStrToFloat(oImp.pRedBCST))
                                oXMLDestino.det(iItem).imposto.ICMS.vBC = New Decimal(Auxiliares.Publicas.objAUX.IXROVELStrToFloat(oImp.vBC))
                                oXMLDestino.det(iItem).imposto.ICMS.vBCFCPST = New Decimal(Auxiliares.Publicas.objAUX.IXROVELStrToFloat(oImp.vBCFCPST))
                                oXMLDestino.det(iItem).imposto.ICMS.vBCST = New Decimal(Auxiliares.Publicas.objAUX.IXROVELStrToFloat(oImp.vBCST))
                                oXMLDestino.det(iItem).imposto.ICMS.vCredICMSSN = New Decimal(Auxiliares.Publicas.objAUX.IXROVELStrToFloat(oImp.vCredICMSSN))

                                oXMLDestino.det(iItem).imposto.ICMS.vFCPST = New Decimal(Auxiliares.Publicas.objAUX.IXROVELStrToFloat(oImp.vFCPST))
                                oXMLDestino.det(iItem).imposto.ICMS.vICMS_icms = New Decimal(Auxiliares.Publicas.objAUX.IXROVELStrToFloat(oImp.vICMS))
                                oXMLDestino.det(iItem).imposto.ICMS.vICMSST_icms = New Decimal(Auxiliares.Publicas.objAUX.IXROVELStrToFloat(oImp.vICMSST))
                        End Select

                        If oXMLDestino.det(iItem).imposto.ICMS.pICMS > 0 Then
                            With oXMLDestino.det(iItem).imposto.ICMS
                                dVlrProd = oXMLDestino.det(iItem).prod.vProd - oXMLDestino.det(iItem).prod.vDesc
                            End With
                        End If

                        ' Receives the whole destination document rather than item iItem, and is
                        ' reached only when an ICMS group was found in Items.
                        CalcularImpostos(oXMLDestino)

                    End If
                End If
            End If

            ' COFINS
            If Not oCOFINSOrig Is Nothing Then
                ' A COFINS choice must be present; the group is written only when the destination
                ' has none yet.
                If Not oCOFINSOrig.Item Is Nothing Then
                    If oXMLDestino.det(iItem).imposto Is Nothing Then
                        oXMLDestino.det(iItem).imposto = New Invoicy.EnvioDetItemImposto
                    End If
                    If oXMLDestino.det(iItem).imposto.COFINS Is Nothing Then
                        oXMLDestino.det(iItem).imposto.COFINS = New Invoicy.EnvioDetItemImpostoCOFINS
                        ' Exact-type match on the COFINS choice; an unlisted type leaves the new
                        ' COFINS object with its default values.
                        Select Case oCOFINSOrig.Item.GetType

                            Case GetType(TNFeInfNFeDetImpostoCOFINSCOFINSAliq)
                                Dim oCOFINSAliq As TNFeInfNFeDetImpostoCOFINSCOFINSAliq = CType(oCOFINSOrig.Item, TNFeInfNFeDetImpostoCOFINSCOFINSAliq)

                                oXMLDestino.det(iItem).imposto.COFINS.CST_cofins = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioDetItemImpostoCOFINSCST_cofins)(Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(oCOFINSAliq.CST))

                                ' The rate string is converted after the comma swap, under the
                                ' current culture; a blank pCOFINS throws InvalidCastException
                                ' here.
                                oXMLDestino.det(iItem).imposto.COFINS.pCOFINS = CType(oCOFINSAliq.pCOFINS.Replace(".", ","), Decimal)

                            Case GetType(TNFeInfNFeDetImpostoCOFINSCOFINSNT)
                                Dim oCOFINSSemTrib As TNFeInfNFeDetImpostoCOFINSCOFINSNT = CType(oCOFINSOrig.Item, TNFeInfNFeDetImpostoCOFINSCOFINSNT)
                                ' The non-taxed group carries only a CST, so no rate is set.
                                oXMLDestino.det(iItem).imposto.COFINS.CST_cofins = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioDetItemImpostoCOFINSCST_cofins)(Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(oCOFINSSemTrib.CST))

                            Case GetType(TNFeInfNFeDetImpostoCOFINSCOFINSOutr)
                                Dim oCOFINSOutr As TNFeInfNFeDetImpostoCOFINSCOFINSOutr = CType(oCOFINSOrig.Item, TNFeInfNFeDetImpostoCOFINSCOFINSOutr)
                                oXMLDestino.det(iItem).imposto.COFINS.CST_cofins = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioDetItemImpostoCOFINSCST_cofins)(Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(oCOFINSOutr.CST))

                                If oCOFINSOutr.ItemsElementName IsNot Nothing Then
                                    ' ItemsElementName names each entry of Items at the same
                                    ' position, so the index of pCOFINS there locates its text in
                                    ' Items: names {vBC, pCOFINS} give iOrdem 1 and read Items(1).
                                    iOrdem = oCOFINSOutr.ItemsElementName.ToList.IndexOf(NFeSefaz.ItemsChoiceType3.pCOFINS)
                                    If iOrdem > -1 Then
                                        oXMLDestino.det(iItem).imposto.COFINS.pCOFINS = CType(oCOFINSOutr.Items(iOrdem).Replace(".", ","), Decimal)
                                    End If
                                End If

                        End Select
                    End If
                End If
            End If

            ' Pis
            If Not oPISOrig Is Nothing Then
                ' PIS follows the same rules as COFINS: a choice must be present, and an existing
                ' destination PIS is kept untouched.
                If Not oPISOrig.Item Is Nothing Then
                    If oXMLDestino.det(iItem).imposto Is Nothing Then
                        oXMLDestino.det(iItem).imposto = New Invoicy.EnvioDetItemImposto
                    End If
                    If oXMLDestino.det(iItem).imposto.PIS Is Nothing Then
                        oXMLDestino.det(iItem).imposto.PIS = New Invoicy.EnvioDetItemImpostoPIS
                        ' Exact-type match on the PIS choice; an unlisted type leaves the new PIS
                        ' object with its default values.
                        Select Case oPISOrig.Item.GetType

                            Case GetType(TNFeInfNFeDetImpostoPISPISAliq)
                                Dim oPISAliq As TNFeInfNFeDetImpostoPISPISAliq = CType(oPISOrig.Item, TNFeInfNFeDetImpostoPISPISAliq)

                                oXMLDestino.det(iItem).imposto.PIS.CST_pis = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioDetItemImpostoPISCST_pis)(Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(oPISAliq.CST))


                                ' Same culture-dependent conversion as pCOFINS; a blank pPIS
                                ' throws InvalidCastException.
                                oXMLDestino.det(iItem).imposto.PIS.pPIS = CType(oPISAliq.pPIS.Replace(".", ","), Decimal)


                            Case GetType(TNFeInfNFeDetImpostoPISPISNT)

                                Dim oPISNT As TNFeInfNFeDetImpostoPISPISNT = CType(oPISOrig.Item, TNFeInfNFeDetImpostoPISPISNT)
                                ' Only the CST is copied for the non-taxed group.
                                oXMLDestino.det(iItem).imposto.PIS.CST_pis = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioDetItemImpostoPISCST_pis)(Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(oPISNT.CST))


                            Case GetType(TNFeInfNFeDetImpostoPISPISOutr)
                                Dim oPISOutr As TNFeInfNFeDetImpostoPISPISOutr = CType(oPISOrig.Item, TNFeInfNFeDetImpostoPISPISOutr)
                                oXMLDestino.det(iItem).imposto.PIS.CST_pis = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioDetItemImpostoPISCST_pis)(Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(oPISOutr.CST))


                                If oPISOutr.ItemsElementName IsNot Nothing Then
                                    ' Looks up pPIS in the parallel names array the same way as
                                    ' pCOFINS above; when it is absent the rate keeps its default.
                                    iOrdem = oPISOutr.ItemsElementName.ToList.IndexOf(NFeSefaz.ItemsChoiceType1.pPIS)
                                    If iOrdem > -1 Then
                                        oXMLDestino.det(iItem).imposto.PIS.pPIS = CType(oPISOutr.Items(iOrdem).Replace(".", ","), Decimal)
                                    End If
                                End If
                        End Select
                    End If
                End If
            End If
        End If

    End Sub


End Class
