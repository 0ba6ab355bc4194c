' Fills the recipient, emitter, billing and identification sections of an Invoicy Envio from the
' program's note structures and from a SEFAZ TNFe object. Each method assigns a new object to its
' section (dest, emit, cobr or ide), so calling it again discards what that section held before.
' PutDadosFaturaFromStruct copies ide.nNF into the invoice number, so PutDadosIdNfeFromXML must
' run first; otherwise reading ide throws. PutDadosIdNfeFromXML also returns, through slstCOO, a
' sentence listing the referenced fiscal coupon numbers.
Imports ClassNota.Invoicy
Imports Auxiliares
Imports Nota
Imports ClassNota.NFeSefaz

Partial Public Class clsInvoicy

    ''' <summary>
    ''' Builds the recipient block from a NotaCliente. sUFsContribIsentos is passed unchanged to
    ''' ClassPublicas.IndIEDest to choose indIEDest.
    ''' </summary>
    Public Shared Sub PutDadosDestinatarioFromStruct(ByRef oXMLDestino As Envio, _
                                             strCliente As Nota.NotaCliente, sUFsContribIsentos As String)
        oXMLDestino.dest = New EnvioDest

        ' The "isento" check ignores case, so "ISENTO" also produces an empty IE.
        If strCliente.sDscEstadual.ToString.ToLower = "isento" Then
            oXMLDestino.dest.IE_dest = ""
        Else
            oXMLDestino.dest.IE_dest = strCliente.sDscEstadual
        End If

        oXMLDestino.dest.Item = strCliente.sNroCnpj.Trim

        ' Counts every character left after Trim, including any punctuation. An 11-character value
        ' such as "12345678901" is sent as CPF, and a 14-digit value is sent as CNPJ.
        If oXMLDestino.dest.Item.Length <= 11 Then
            oXMLDestino.dest.ItemElementName = Invoicy.ItemChoiceType1.CPF_dest
        Else
            oXMLDestino.dest.ItemElementName = Invoicy.ItemChoiceType1.CNPJ_dest
        End If

        oXMLDestino.dest.xNome_dest = strCliente.sDscRazao

        oXMLDestino.dest.enderDest = New EnvioDestEnderDest
        oXMLDestino.dest.enderDest.xLgr_dest = strCliente.sDscEndereco
        ' A null or empty house number becomes "S/N".
        If Not String.IsNullOrEmpty(strCliente.sNroImovel) Then
            oXMLDestino.dest.enderDest.nro_dest = strCliente.sNroImovel
        Else
            oXMLDestino.dest.enderDest.nro_dest = "S/N"
        End If
        oXMLDestino.dest.enderDest.xCpl_dest = strCliente.sComplemento
        oXMLDestino.dest.enderDest.xBairro_dest = strCliente.sBairro
        oXMLDestino.dest.enderDest.cMun_dest = strCliente.cMunFg
        oXMLDestino.dest.enderDest.xMun_dest = strCliente.sMunicipio
        ' The UF text is converted to the enum by member name.
        oXMLDestino.dest.enderDest.UF_dest = Auxiliares.clsEnum.ToEnumFromString(Of EnvioDestEnderDestUF_dest)(strCliente.sUF.ToString)
        oXMLDestino.dest.enderDest.CEP_dest = strCliente.sNroCep
        ' The phone is the area code joined directly to the number, with no separator.
        oXMLDestino.dest.enderDest.fone_dest = strCliente.sNroDDD & strCliente.sNroTel
        oXMLDestino.dest.enderDest.cPais_dest = "1058"
        oXMLDestino.dest.enderDest.xPais_dest = "BRASIL"

        ' An empty phone becomes Nothing so the serializer omits the element instead of writing an
        ' empty one.
        If String.IsNullOrEmpty(oXMLDestino.dest.enderDest.fone_dest) Then oXMLDestino.dest.enderDest.fone_dest = Nothing
        If strCliente.sEmail.IndexOf("/", StringComparison.InvariantCultureIgnoreCase) > 0 Then
            oXMLDestino.dest.enderDest.xEmail_dest = Auxiliares.Publicas.objSTR.RetString(strCliente.sEmail, "/", 2).Trim
            If oXMLDestino.dest.enderDest.xEmail_dest.IndexOf("@", StringComparison.InvariantCultureIgnoreCase) <= 0 Then
                oXMLDestino.dest.enderDest.xEmail_dest = Auxiliares.Publicas.objSTR.RetString(strCliente.sEmail, "/", 1).Trim
            End If
        Else
            oXMLDestino.dest.enderDest.xEmail_dest = strCliente.sEmail.Trim
        End If

        oXMLDestino.dest.indIEDest = ClassPublicas.IndIEDest(strCliente, sUFsContribIsentos)

    End Sub

    ''' <summary>
    ''' Emitter counterpart of the recipient method. Here an empty phone is kept as an empty string,
    ''' and the email is copied without trimming or splitting.
    ''' </summary>
    Public Shared Sub PutDadosEmitenteFromStruct(ByRef oXMLDestino As Envio, _
                                         strLoja As Nota.NotaCliente)
        oXMLDestino.emit = New EnvioEmit
        oXMLDestino.emit.xNome = strLoja.sDscRazao
        oXMLDestino.emit.xFant = strLoja.xFant
        If strLoja.sDscEstadual.ToString.ToLower = "isento" Then
            oXMLDestino.emit.IE = ""
        Else
            oXMLDestino.emit.IE = strLoja.sDscEstadual
        End If
        ' CRT is matched against the enum's XML attribute names, not its member names.
        oXMLDestino.emit.CRT = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of EnvioEmitCRT)(strLoja.CRT)
        oXMLDestino.emit.Item = strLoja.sNroCnpj.Trim
        If oXMLDestino.emit.Item.Length <= 11 Then
            oXMLDestino.emit.ItemElementName = Invoicy.ItemChoiceType.CPF_emit
        Else
            oXMLDestino.emit.ItemElementName = Invoicy.ItemChoiceType.CNPJ_emit
        End If

        oXMLDestino.emit.enderEmit = New EnvioEmitEnderEmit
        oXMLDestino.emit.enderEmit.xLgr = strLoja.sDscEndereco
        If Not String.IsNullOrEmpty(strLoja.sNroImovel) Then
            oXMLDestino.emit.enderEmit.nro = strLoja.sNroImovel
        Else
            oXMLDestino.emit.enderEmit.nro = "S/N"
        End If

        oXMLDestino.emit.enderEmit.xCpl = strLoja.sComplemento
        oXMLDestino.emit.enderEmit.xBairro = strLoja.sBairro
        oXMLDestino.emit.enderEmit.cMun = strLoja.cMunFg
        oXMLDestino.emit.enderEmit.xMun = strLoja.sMunicipio
        oXMLDestino.emit.enderEmit.UF = Auxiliares.clsEnum.ToEnumFromString(Of EnvioEmitEnderEmitUF)(strLoja.sUF.ToString)
        oXMLDestino.emit.enderEmit.CEP = strLoja.sNroCep
        oXMLDestino.emit.enderEmit.fone = strLoja.sNroDDD & strLoja.sNroTel
        oXMLDestino.emit.enderEmit.Email = strLoja.sEmail
        oXMLDestino.emit.enderEmit.cPais = "1058"
        oXMLDestino.emit.enderEmit.xPais = "BRASIL"
    End Sub

    ''' <summary>
    ''' Builds the billing section, with one duplicate per Fatura and an invoice total summed from
    ''' them.
    ''' </summary>
    Public Shared Sub PutDadosFaturaFromStruct(ByRef oXMLDestino As ClassNota.Invoicy.Envio, strFatura As List(Of Nota.Fatura))
        Dim iFatura As Int32

        ' A null or empty list returns before creating cobr, so the existing billing section is
        ' left untouched.
        If strFatura Is Nothing OrElse strFatura.Count <= 0 Then Exit Sub

        oXMLDestino.cobr = New ClassNota.Invoicy.EnvioCobr

        oXMLDestino.cobr.fat = New ClassNota.Invoicy.EnvioCobrFat

        ' Array.Resize on a Nothing array creates a new array of the requested length.
        Array.Resize(oXMLDestino.cobr.dup, strFatura.Count)

        For iFatura = 0 To strFatura.Count - 1
            oXMLDestino.cobr.dup(iFatura) = New ClassNota.Invoicy.EnvioCobrDupDupItem
            ' The due-date text is converted by SToD. dVencSpecified is set so the date is always
            ' serialized.
            oXMLDestino.cobr.dup(iFatura).dVenc = Auxiliares.Publicas.objDATA.SToD(strFatura(iFatura).sDtaVenc)
            oXMLDestino.cobr.dup(iFatura).dVencSpecified = True
            ' The installment number is left-padded to three digits, so 2 becomes "002".
            oXMLDestino.cobr.dup(iFatura).nDup = strFatura(iFatura).iParcela.ToString.PadLeft(3, "0"c)
            oXMLDestino.cobr.dup(iFatura).vDup = strFatura(iFatura).dValor

            ' Accumulates the original value. Installments of 100.50 and 200 give vOrig = 300.50.
            oXMLDestino.cobr.fat.vOrig += strFatura(iFatura).dValor
        Next

        oXMLDestino.cobr.fat.nFat = oXMLDestino.ide.nNF
        ' The Specified flags are true only for positive totals, so a zero or negative sum leaves
        ' vOrig and vLiq out of the XML.
        oXMLDestino.cobr.fat.vOrigSpecified = (oXMLDestino.cobr.fat.vOrig > 0)
        oXMLDestino.cobr.fat.vLiq = oXMLDestino.cobr.fat.vOrig
        oXMLDestino.cobr.fat.vLiqSpecified = (oXMLDestino.cobr.fat.vLiq > 0)
        ' No discount is applied, so the net value always equals the original value.
        oXMLDestino.cobr.fat.vDesc_cob = 0
        oXMLDestino.cobr.fat.vDesc_cobSpecified = False
    End Sub

    ''' <summary>
    ''' Fills the identification block from the source TNFe, the note data and the emitter/recipient
    ''' UFs, and returns the ECF coupon summary in slstCOO.
    ''' </summary>
    Public Shared Sub PutDadosIdNfeFromXML(ByRef oXMLDestino As Envio, _
                                      oXMLOrigem As TNFe, _
                                      strDadosNota As Nota.DadosNota, _
                                      strLoja As Nota.NotaCliente, _
                                      strCliente As Nota.NotaCliente, ByRef slstCOO As String)
        Dim iTotECFRef As Int32
        Dim iTotNFRef As Int32
        ' The local UTC offset is taken at the current moment, so it reflects any daylight-saving
        ' change.
        Dim sTimeZone As System.TimeSpan = System.TimeZone.CurrentTimeZone.GetUtcOffset(DateTime.Now)
        Dim sECF As String

        ' Reset first, so slstCOO stays empty when there are no ECF references.
        slstCOO = ""
        oXMLDestino.ide = New ClassNota.Invoicy.EnvioIde
        oXMLDestino.ide.natOp = oXMLOrigem.infNFe.ide.natOp
        oXMLDestino.ide.cMunFg = strLoja.cMunFg
        oXMLDestino.ide.cUF = clsEnum.ToEnumFromXmlAttrName(Of EnvioIdeCUF)(strLoja.cUF)
        ' Emission combines the note's date text with the current short time. The same applies to
        ' the entry/exit date below.
        oXMLDestino.ide.dhEmi = _oData.SToDT(strDadosNota.sData & " " & DateTime.Now.ToShortTimeString)
        ' An empty entry/exit date yields DateTime.MinValue.
        oXMLDestino.ide.dhSaiEnt = If(strDadosNota.sDataEntradaSaida <> String.Empty, _oData.SToDT(strDadosNota.sDataEntradaSaida & " " & DateTime.Now.ToShortTimeString), DateTime.MinValue)
        ' Converts between the two finNFe enums through the shared XML attribute name.
        oXMLDestino.ide.finNFe = clsEnum.ToEnumFromXmlAttrName(Of EnvioIdeFinNFe)(clsEnum.ToNameXmlAttrNameFromEnum(Of TFinNFe)(oXMLOrigem.infNFe.ide.finNFe))
        oXMLDestino.ide.fusoHorario = sTimeZone.ToString
        ' Keeps only the first two colon-separated parts. "-03:00:00" becomes "-03:00", and a
        ' positive offset such as "02:00:00" becomes "02:00", with no plus sign.
        oXMLDestino.ide.fusoHorario = Auxiliares.Publicas.objSTR.RetString(oXMLDestino.ide.fusoHorario, ":", 1) & ":" & Auxiliares.Publicas.objSTR.RetString(oXMLDestino.ide.fusoHorario, ":", 2)
        oXMLDestino.ide.indFinal = EnvioIdeIndFinal.Item1
        oXMLDestino.ide.mod = oXMLOrigem.infNFe.ide.mod
        oXMLDestino.ide.nNF = strDadosNota.sNrNfe
        oXMLDestino.ide.serie = oXMLOrigem.infNFe.ide.serie
        oXMLDestino.ide.tpEmis = oXMLOrigem.infNFe.ide.tpEmis
        oXMLDestino.ide.tpImp = EnvioIdeTpImp.Item2
        oXMLDestino.ide.tpNf = oXMLOrigem.infNFe.ide.tpNF

        ' idDest is "2" when emitter and recipient UFs differ and "1" when they match.
        If strLoja.sUF <> strCliente.sUF Then
            oXMLDestino.ide.idDest = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of EnvioIdeIdDest)("2")
        Else
            oXMLDestino.ide.idDest = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of EnvioIdeIdDest)("1")
        End If

        oXMLDestino.ide.indPres = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of EnvioIdeIndPres)("1")
        oXMLDestino.ide.indIntermed = EnvioIdeIndIntermed.Item0
        oXMLDestino.ide.indIntermedSpecified = True

        ' An interstate operation with code "V" overrides the presence indicator from "1" to
        ' Item3.
        If strDadosNota.sCodOperacao = "V" AndAlso strLoja.sUF <> strCliente.sUF Then
            oXMLDestino.ide.indPres = ClassNota.Invoicy.EnvioIdeIndPres.Item3
        End If

        'NFRef
        If oXMLOrigem.infNFe.ide.NFref IsNot Nothing Then
            ' ECF and NFe references are appended to the same NFRef array in source order. The
            ' array grows by one per item, and other reference kinds are skipped.
            For Each oItem2 In oXMLOrigem.infNFe.ide.NFref
                Select Case oItem2.ItemElementName
                    Case NFeSefaz.ItemChoiceType1.refECF
                        If oXMLDestino.ide.NFRef Is Nothing Then
                            iTotECFRef = 0
                        Else
                            iTotECFRef = oXMLDestino.ide.NFRef.Count
                        End If
                        Array.Resize(oXMLDestino.ide.NFRef, iTotECFRef + 1)
                        oXMLDestino.ide.NFRef(iTotECFRef) = New ClassNota.Invoicy.EnvioIdeNFRefItem
                        sECF = DirectCast(oItem2.Item, ClassNota.NFeSefaz.TNFeInfNFeIdeNFrefRefECF).nECF
                        ' Keeps the text before " - ", so "5 - caixa" gives "5", which is then
                        ' padded to "005".
                        sECF = Auxiliares.Publicas.objSTR.RetString(sECF, " - ", 1).Trim
                        oXMLDestino.ide.NFRef(iTotECFRef).mod_refECF = DirectCast(oItem2.Item, ClassNota.NFeSefaz.TNFeInfNFeIdeNFrefRefECF).mod
                        oXMLDestino.ide.NFRef(iTotECFRef).mod_refECFSpecified = True
                        oXMLDestino.ide.NFRef(iTotECFRef).nECF_refECF = sECF.PadLeft(3, "0"c)
                        oXMLDestino.ide.NFRef(iTotECFRef).nCOO_refECF = DirectCast(oItem2.Item, ClassNota.NFeSefaz.TNFeInfNFeIdeNFrefRefECF).nCOO
                        ' Builds a comma-separated COO list, for example "123, 456".
                        slstCOO += If(slstCOO = String.Empty, "", ", ") & oXMLDestino.ide.NFRef(iTotECFRef).nCOO_refECF
                    Case NFeSefaz.ItemChoiceType1.refNFe
                        If oXMLDestino.ide.NFRef Is Nothing Then
                            iTotNFRef = 0
                        Else
                            iTotNFRef = oXMLDestino.ide.NFRef.Count
                        End If
                        Array.Resize(oXMLDestino.ide.NFRef, iTotNFRef + 1)
                        oXMLDestino.ide.NFRef(iTotNFRef) = New ClassNota.Invoicy.EnvioIdeNFRefItem
                        oXMLDestino.ide.NFRef(iTotNFRef).refNFe = oItem2.Item.ToString
                End Select
            Next

            ' The prefix is added only when at least one ECF reference was found.
            If slstCOO <> String.Empty Then slstCOO = "Nota Fiscal Referente aos Cupons Fiscais de Numero: " & slstCOO

        End If


    End Sub


End Class
