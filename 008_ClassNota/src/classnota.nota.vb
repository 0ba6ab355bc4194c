' Reads the tax block of one NF-e item detail, as the generated NFeSefaz classes expose it, and
' copies its ICMS, IPI, destination-state ICMS, COFINS and PIS data into a flat
' Nota.strDadosImposto structure passed by reference. All the work happens in one shared method. A
' loop over the mixed tax items picks a branch by the runtime type of each entry. Separate blocks
' then read the destination-state, COFINS and PIS groups, and a closing pass replaces missing
' strings with defaults and looks up the base-calculation mode descriptions. Numbers arrive as XML
' text and become Decimal after their dot is turned into a comma; enum values are turned back into
' their XML names.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization
Imports ZenreRa
Imports System.Security.Cryptography.X509Certificates
Imports System.ServiceModel
Imports System.Xml.XPath
Imports System.Data.SqlClient
Imports Apoio
Imports System.Security.Cryptography

Partial Public Class Nota


#Region "METODOS"

    ''' <summary>
    ''' Fills strImp in place from oImp. A branch writes only the fields it handles, and every other
    ''' field keeps whatever value the caller passed in. A reused structure can therefore carry
    ''' values over from an earlier item: for example, dpICMSST is left as it was when the item is
    ''' ICMS00. When oImp is Nothing, only the default pass at the end runs. A CDec conversion error
    ''' is not caught here and reaches the caller.
    ''' </summary>
    Public Shared Sub GetDadosImposto(ByRef strImp As Nota.strDadosImposto, oImp As NFeSefaz.TNFeInfNFeDetImposto)
        If oImp Is Nothing = False Then
            ' oICMS holds each entry of oImp.Items as a plain Object, so every use below casts it
            ' again to the type matched by the Select Case.
            Dim oICMS As Object
            ' inx is shared by the COFINS and PIS blocks. It holds the position of the rate inside
            ' their parallel name/value arrays, and -1 means the rate was not found.
            Dim inx As Integer

            ' Items may hold several tax groups. A null or empty list skips straight to the
            ' ICMSUFDest, COFINS and PIS checks.
            If oImp.Items Is Nothing = False AndAlso oImp.Items.Count > 0 Then
                ' Entries are handled in list order, so if more than one ICMS entry is present,
                ' the last one wins for every field it writes.
                For Each oICMS In oImp.Items
                    ' Dispatch compares exact runtime types. Any entry whose type is not listed,
                    ' including a subclass of a listed type, matches no Case and is silently
                    ' skipped.
                    Select Case oICMS.GetType()
                        Case GetType(NFeSefaz.TNFeInfNFeDetImpostoICMS)
                            ' The origin is read from the ICMS wrapper before its inner item is
                            ' inspected. sorig is therefore filled for every ICMS variant, even
                            ' one that the inner Select does not recognise.
                            strImp.sorig = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(CType(DirectCast(oICMS, NFeSefaz.TNFeInfNFeDetImpostoICMS).Item.orig, NFeSefaz.Torig))
                            ' The wrapper's Item holds one variant class. Its concrete type
                            ' decides which numeric fields are read, which Nota.enumCodigosICMS
                            ' description is stored, and which tax letter is written to
                            ' sCodTributacao.
                            Select Case DirectCast(oICMS, NFeSefaz.TNFeInfNFeDetImpostoICMS).Item.GetType()
                                Case GetType(NFeSefaz.TNFeInfNFeDetImpostoICMSICMS00)
                                    Dim otmp As New NFeSefaz.TNFeInfNFeDetImpostoICMSICMS00
                                    otmp = DirectCast(DirectCast(oICMS, NFeSefaz.TNFeInfNFeDetImpostoICMS).Item, NFeSefaz.TNFeInfNFeDetImpostoICMSICMS00)

                                    ' Optional XML elements deserialize as Nothing. Defaulting
                                    ' them to "0" lets the conversions below produce 0 instead of
                                    ' throwing on Replace.
                                    otmp.pICMS = If(otmp.pICMS, "0")
                                    otmp.pFCP = If(otmp.pFCP, "0")

                                    ' CST is an enum; the helper returns its XML attribute name,
                                    ' and that code text is what sCST keeps.
                                    strImp.sCST = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS00CST)(otmp.CST)
                                    ' The description comes from the Nota.enumCodigosICMS member
                                    ' fixed for this branch, not from the CST value read from the
                                    ' XML.
                                    strImp.sCSTDesc = Auxiliares.clsEnum.ToDescriptionFromEnum(Nota.enumCodigosICMS.ICMS00)
                                    strImp.sCodTributacao = "T"
                                    ' The dot in the XML text is swapped for a comma before CDec,
                                    ' which parses with the current culture. For example, "18.00"
                                    ' becomes "18,00" and reads as 18 where the comma is the
                                    ' decimal separator.
                                    strImp.dpICMS = CDec(otmp.pICMS.Replace(".", ","))

                                    ' smodBC receives only the XML name of the mode; its readable
                                    ' description is looked up at the end of the method.
                                    strImp.smodBC = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS00ModBC)(otmp.modBC)
                                    strImp.dpFCP = CDec(otmp.pFCP.Replace(".", ","))
                                Case GetType(NFeSefaz.TNFeInfNFeDetImpostoICMSICMS10)
                                    Dim otmp As New NFeSefaz.TNFeInfNFeDetImpostoICMSICMS10
                                    otmp = DirectCast(DirectCast(oICMS, NFeSefaz.TNFeInfNFeDetImpostoICMS).Item, NFeSefaz.TNFeInfNFeDetImpostoICMSICMS10)

                                    ' ICMS10 carries both the own-rate fields and the ST-suffixed
                                    ' fields, so every optional numeric read below is defaulted
                                    ' first.
                                    otmp.pICMS = If(otmp.pICMS, "0")
                                    otmp.pICMSST = If(otmp.pICMSST, "0")
                                    otmp.pMVAST = If(otmp.pMVAST, "0")
                                    otmp.pRedBCST = If(otmp.pRedBCST, "0")
                                    otmp.vBCST = If(otmp.vBCST, "0")
                                    otmp.vICMSST = If(otmp.vICMSST, "0")
                                    otmp.pRedBCST = If(otmp.pRedBCST, "0")
                                    otmp.pFCP = If(otmp.pFCP, "0")

                                    otmp.pFCPST = If(otmp.pFCPST, "0")

                                    strImp.sCST = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS10CST)(otmp.CST)
                                    strImp.sCSTDesc = Auxiliares.clsEnum.ToDescriptionFromEnum(Nota.enumCodigosICMS.ICMS10)
                                    strImp.sCodTributacao = "T"
                                    strImp.dpICMS = CDec(otmp.pICMS.Replace(".", ","))
                                    strImp.dpICMSST = CDec(otmp.pICMSST.Replace(".", ","))
                                    strImp.dpMVAST = CDec(otmp.pMVAST.Replace(".", ","))
                                    strImp.dpRedBCST = CDec(otmp.pRedBCST.Replace(".", ","))
                                    strImp.dvBCST = CDec(otmp.vBCST.Replace(".", ","))
                                    strImp.dvICMSST = CDec(otmp.vICMSST.Replace(".", ","))

                                    ' Each variant declares its own modBC and modBCST enum types,
                                    ' so every call needs the matching generic type argument to
                                    ' resolve the XML name.
                                    strImp.smodBC = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS10ModBC)(otmp.modBC)
                                    strImp.smodBCST = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS10ModBCST)(otmp.modBCST)
                                    strImp.dpFCP = CDec(otmp.pFCP.Replace(".", ","))
                                    strImp.dpFCPST = CDec(otmp.pFCPST.Replace(".", ","))
                                Case GetType(NFeSefaz.TNFeInfNFeDetImpostoICMSICMS20)
                                    Dim otmp As New NFeSefaz.TNFeInfNFeDetImpostoICMSICMS20
                                    otmp = DirectCast(DirectCast(oICMS, NFeSefaz.TNFeInfNFeDetImpostoICMS).Item, NFeSefaz.TNFeInfNFeDetImpostoICMSICMS20)

                                    otmp.pICMS = If(otmp.pICMS, "0")
                                    ' ICMS20 adds a base reduction percentage, stored in dpRedBC.
                                    ' It has no ST fields, so the ST members of strImp keep their
                                    ' incoming values.
                                    otmp.pRedBC = If(otmp.pRedBC, "0")
                                    otmp.pFCP = If(otmp.pFCP, "0")

                                    strImp.sCST = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS20CST)(otmp.CST)
                                    strImp.sCSTDesc = Auxiliares.clsEnum.ToDescriptionFromEnum(Nota.enumCodigosICMS.ICMS20)
                                    strImp.sCodTributacao = "T"
                                    strImp.dpICMS = CDec(otmp.pICMS.Replace(".", ","))
                                    strImp.dpRedBC = CDec(otmp.pRedBC.Replace(".", ","))

                                    strImp.smodBC = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS20ModBC)(otmp.modBC)
                                    strImp.dpFCP = CDec(otmp.pFCP.Replace(".", ","))
                                Case GetType(NFeSefaz.TNFeInfNFeDetImpostoICMSICMS30)
                                    Dim otmp As New NFeSefaz.TNFeInfNFeDetImpostoICMSICMS30
                                    otmp = DirectCast(DirectCast(oICMS, NFeSefaz.TNFeInfNFeDetImpostoICMS).Item, NFeSefaz.TNFeInfNFeDetImpostoICMSICMS30)

                                    otmp.pICMSST = If(otmp.pICMSST, "0")
                                    otmp.pMVAST = If(otmp.pMVAST, "0")
                                    otmp.pRedBCST = If(otmp.pRedBCST, "0")
                                    otmp.vBCST = If(otmp.vBCST, "0")
                                    otmp.vICMSST = If(otmp.vICMSST, "0")

                                    otmp.pFCPST = If(otmp.pFCPST, "0")

                                    strImp.sCST = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS30CST)(otmp.CST)
                                    strImp.sCSTDesc = Auxiliares.clsEnum.ToDescriptionFromEnum(Nota.enumCodigosICMS.ICMS30)
                                    ' ICMS30 stores N and forces dpICMS to 0, because this branch
                                    ' reads no own rate. Only the ST-suffixed values and modBCST
                                    ' are read, so smodBC keeps its incoming value.
                                    strImp.sCodTributacao = "N"
                                    strImp.dpICMS = 0.0
                                    strImp.dpICMSST = CDec(otmp.pICMSST.Replace(".", ","))
                                    strImp.dpMVAST = CDec(otmp.pMVAST.Replace(".", ","))
                                    strImp.dpRedBCST = CDec(otmp.pRedBCST.Replace(".", ","))
                                    strImp.dvBCST = CDec(otmp.vBCST.Replace(".", ","))
                                    strImp.dvICMSST = CDec(otmp.vICMSST.Replace(".", ","))

                                    strImp.smodBCST = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS30ModBCST)(otmp.modBCST)
                                    strImp.dpFCPST = CDec(otmp.pFCPST.Replace(".", ","))
                                Case GetType(NFeSefaz.TNFeInfNFeDetImpostoICMSICMS40)
                                    Dim otmp As New NFeSefaz.TNFeInfNFeDetImpostoICMSICMS40
                                    otmp = DirectCast(DirectCast(oICMS, NFeSefaz.TNFeInfNFeDetImpostoICMS).Item, NFeSefaz.TNFeInfNFeDetImpostoICMSICMS40)

                                    strImp.sCST = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS40CST)(otmp.CST)
                                    strImp.sCSTDesc = Auxiliares.clsEnum.ToDescriptionFromEnum(Nota.enumCodigosICMS.ICMS40)
                                    strImp.sCodTributacao = "I"
                                    strImp.dpICMS = 0.0

                                    ' One ICMS40 class serves three CST values. Item40 keeps the
                                    ' ICMS40 description and I. Item41 switches to the ICMS41
                                    ' description and N. Item50 switches only the description and
                                    ' keeps I. Any other value keeps the ICMS40 settings.
                                    Select Case DirectCast(DirectCast(oICMS, NFeSefaz.TNFeInfNFeDetImpostoICMS).Item, NFeSefaz.TNFeInfNFeDetImpostoICMSICMS40).CST
                                        Case NFeSefaz.TNFeInfNFeDetImpostoICMSICMS40CST.Item40
                                        Case NFeSefaz.TNFeInfNFeDetImpostoICMSICMS40CST.Item41
                                            strImp.sCSTDesc = Auxiliares.clsEnum.ToDescriptionFromEnum(Nota.enumCodigosICMS.ICMS41)
                                            strImp.sCodTributacao = "N"
                                        Case NFeSefaz.TNFeInfNFeDetImpostoICMSICMS40CST.Item50
                                            strImp.sCSTDesc = Auxiliares.clsEnum.ToDescriptionFromEnum(Nota.enumCodigosICMS.ICMS50)
                                    End Select
                                Case GetType(NFeSefaz.TNFeInfNFeDetImpostoICMSICMS51)
                                    Dim otmp As New NFeSefaz.TNFeInfNFeDetImpostoICMSICMS51
                                    otmp = DirectCast(DirectCast(oICMS, NFeSefaz.TNFeInfNFeDetImpostoICMS).Item, NFeSefaz.TNFeInfNFeDetImpostoICMSICMS51)

                                    otmp.pICMS = If(otmp.pICMS, "0")
                                    ' ICMS51 adds pDif, stored in dpDif, next to the rate and the
                                    ' base reduction; no ST field is touched.
                                    otmp.pDif = If(otmp.pDif, "0")
                                    otmp.pRedBC = If(otmp.pRedBC, "0")

                                    otmp.pFCP = If(otmp.pFCP, "0")

                                    strImp.sCST = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS51CST)(otmp.CST)
                                    strImp.sCSTDesc = Auxiliares.clsEnum.ToDescriptionFromEnum(Nota.enumCodigosICMS.ICMS51)
                                    strImp.sCodTributacao = "T"
                                    strImp.dpICMS = CDec(otmp.pICMS.Replace(".", ","))
                                    strImp.dpDif = CDec(otmp.pDif.Replace(".", ","))
                                    strImp.dpRedBC = CDec(otmp.pRedBC.Replace(".", ","))

                                    strImp.smodBC = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS51ModBC)(otmp.modBC)
                                    strImp.dpFCP = CDec(otmp.pFCP.Replace(".", ","))
                                Case GetType(NFeSefaz.TNFeInfNFeDetImpostoICMSICMS60)
                                    Dim otmp As New NFeSefaz.TNFeInfNFeDetImpostoICMSICMS60
                                    otmp = DirectCast(DirectCast(oICMS, NFeSefaz.TNFeInfNFeDetImpostoICMS).Item, NFeSefaz.TNFeInfNFeDetImpostoICMSICMS60)

                                    ' ICMS60 reads no own-rate fields. Instead, pICMSEfet fills
                                    ' dpICMS, pRedBCEfet fills dpRedBC and pFCPSTRet fills
                                    ' dpFCPST, and the letter is F.
                                    otmp.pICMSEfet = If(otmp.pICMSEfet, "0")
                                    otmp.pRedBCEfet = If(otmp.pRedBCEfet, "0")

                                    otmp.pFCPSTRet = If(otmp.pFCPSTRet, "0")

                                    strImp.sCST = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS60CST)(otmp.CST)
                                    strImp.sCSTDesc = Auxiliares.clsEnum.ToDescriptionFromEnum(Nota.enumCodigosICMS.ICMS60)
                                    strImp.sCodTributacao = "F"
                                    strImp.dpICMS = CDec(otmp.pICMSEfet.Replace(".", ","))
                                    strImp.dpRedBC = CDec(otmp.pRedBCEfet.Replace(".", ","))

                                    strImp.dpFCPST = CDec(otmp.pFCPSTRet.Replace(".", ","))
                                Case GetType(NFeSefaz.TNFeInfNFeDetImpostoICMSICMS70)
                                    Dim otmp As New NFeSefaz.TNFeInfNFeDetImpostoICMSICMS70
                                    otmp = DirectCast(DirectCast(oICMS, NFeSefaz.TNFeInfNFeDetImpostoICMS).Item, NFeSefaz.TNFeInfNFeDetImpostoICMSICMS70)

                                    ' ICMS70 reads the full set: the own rate and reduction, every
                                    ' ST-suffixed value, both mode names and both FCP rates.
                                    otmp.pICMS = If(otmp.pICMS, "0")
                                    otmp.pICMSST = If(otmp.pICMSST, "0")
                                    otmp.pMVAST = If(otmp.pMVAST, "0")
                                    otmp.pRedBC = If(otmp.pRedBC, "0")
                                    otmp.pRedBCST = If(otmp.pRedBCST, "0")
                                    otmp.vBCST = If(otmp.vBCST, "0")
                                    otmp.vICMSST = If(otmp.vICMSST, "0")

                                    otmp.pFCP = If(otmp.pFCP, "0")
                                    otmp.pFCPST = If(otmp.pFCPST, "0")

                                    strImp.sCST = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS70CST)(otmp.CST)
                                    strImp.sCSTDesc = Auxiliares.clsEnum.ToDescriptionFromEnum(Nota.enumCodigosICMS.ICMS70)
                                    strImp.sCodTributacao = "T"
                                    strImp.dpICMS = CDec(otmp.pICMS.Replace(".", ","))
                                    strImp.dpICMSST = CDec(otmp.pICMSST.Replace(".", ","))
                                    strImp.dpMVAST = CDec(otmp.pMVAST.Replace(".", ","))
                                    strImp.dpRedBC = CDec(otmp.pRedBC.Replace(".", ","))
                                    strImp.dpRedBCST = CDec(otmp.pRedBCST.Replace(".", ","))
                                    strImp.dvBCST = CDec(otmp.vBCST.Replace(".", ","))
                                    strImp.dvICMSST = CDec(otmp.vICMSST.Replace(".", ","))

                                    strImp.smodBC = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS70ModBC)(otmp.modBC)
                                    strImp.smodBCST = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS70ModBCST)(otmp.modBCST)
                                    strImp.dpFCP = CDec(otmp.pFCP.Replace(".", ","))
                                    strImp.dpFCPST = CDec(otmp.pFCPST.Replace(".", ","))
                                Case GetType(NFeSefaz.TNFeInfNFeDetImpostoICMSICMS90)
                                    Dim otmp As New NFeSefaz.TNFeInfNFeDetImpostoICMSICMS90
                                    otmp = DirectCast(DirectCast(oICMS, NFeSefaz.TNFeInfNFeDetImpostoICMS).Item, NFeSefaz.TNFeInfNFeDetImpostoICMSICMS90)

                                    ' ICMS90 reads the same fields as ICMS70; only the enum types
                                    ' and the stored description differ.
                                    otmp.pICMS = If(otmp.pICMS, "0")
                                    otmp.pICMSST = If(otmp.pICMSST, "0")
                                    otmp.pMVAST = If(otmp.pMVAST, "0")
                                    otmp.pRedBC = If(otmp.pRedBC, "0")
                                    otmp.pRedBCST = If(otmp.pRedBCST, "0")
                                    otmp.vBCST = If(otmp.vBCST, "0")
                                    otmp.vICMSST = If(otmp.vICMSST, "0")

                                    otmp.pFCP = If(otmp.pFCP, "0")
                                    otmp.pFCPST = If(otmp.pFCPST, "0")

                                    strImp.sCST = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS90CST)(otmp.CST)
                                    strImp.sCSTDesc = Auxiliares.clsEnum.ToDescriptionFromEnum(Nota.enumCodigosICMS.ICMS90)
                                    strImp.sCodTributacao = "T"
                                    strImp.dpICMS = CDec(otmp.pICMS.Replace(".", ","))
                                    strImp.dpICMSST = CDec(otmp.pICMSST.Replace(".", ","))
                                    strImp.dpMVAST = CDec(otmp.pMVAST.Replace(".", ","))
                                    strImp.dpRedBC = CDec(otmp.pRedBC.Replace(".", ","))
                                    strImp.dpRedBCST = CDec(otmp.pRedBCST.Replace(".", ","))
                                    strImp.dvBCST = CDec(otmp.vBCST.Replace(".", ","))
                                    strImp.dvICMSST = CDec(otmp.vICMSST.Replace(".", ","))

                                    strImp.smodBC = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS90ModBC)(otmp.modBC)
                                    strImp.smodBCST = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMS90ModBCST)(otmp.modBCST)
                                    strImp.dpFCP = CDec(otmp.pFCP.Replace(".", ","))
                                    strImp.dpFCPST = CDec(otmp.pFCPST.Replace(".", ","))
                                Case GetType(NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN101)
                                    Dim otmp As New NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN101
                                    otmp = DirectCast(DirectCast(oICMS, NFeSefaz.TNFeInfNFeDetImpostoICMS).Item, NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN101)

                                    ' The SN variants carry a CSOSN rather than a CST, but the
                                    ' code stores it in sCST, so callers read both kinds of code
                                    ' from the same field.
                                    strImp.sCST = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN101CSOSN)(otmp.CSOSN)
                                    strImp.sCSTDesc = Auxiliares.clsEnum.ToDescriptionFromEnum(Nota.enumCodigosICMS.ICMSSN101)
                                    strImp.sCodTributacao = "T"
                                    ' SN101 reads no numeric fields; dpICMS is forced to 0 while
                                    ' the letter stays T.
                                    strImp.dpICMS = 0.0
                                Case GetType(NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN102)
                                    Dim otmp As New NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN102
                                    otmp = DirectCast(DirectCast(oICMS, NFeSefaz.TNFeInfNFeDetImpostoICMS).Item, NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN102)

                                    strImp.sCST = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN102CSOSN)(otmp.CSOSN)
                                    strImp.sCSTDesc = Auxiliares.clsEnum.ToDescriptionFromEnum(Nota.enumCodigosICMS.ICMSSN102)
                                    strImp.sCodTributacao = "T"
                                    strImp.dpICMS = 0.0

                                    ' One SN102 class covers four CSOSN values. Item102 keeps the
                                    ' SN102 description and T. Item103 sets the SN103 description
                                    ' and I. Item300 sets only the SN300 description and keeps T.
                                    ' Item400 sets the SN400 description and N.
                                    Select Case DirectCast(DirectCast(oICMS, NFeSefaz.TNFeInfNFeDetImpostoICMS).Item, NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN102).CSOSN
                                        Case NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN102CSOSN.Item102
                                        Case NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN102CSOSN.Item103
                                            strImp.sCSTDesc = Auxiliares.clsEnum.ToDescriptionFromEnum(Nota.enumCodigosICMS.ICMSSN103)
                                            strImp.sCodTributacao = "I"
                                        Case NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN102CSOSN.Item300
                                            strImp.sCSTDesc = Auxiliares.clsEnum.ToDescriptionFromEnum(Nota.enumCodigosICMS.ICMSSN300)
                                        Case NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN102CSOSN.Item400
                                            strImp.sCSTDesc = Auxiliares.clsEnum.ToDescriptionFromEnum(Nota.enumCodigosICMS.ICMSSN400)
                                            strImp.sCodTributacao = "N"
                                    End Select
                                Case GetType(NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN201)
                                    Dim otmp As New NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN201
                                    otmp = DirectCast(DirectCast(oICMS, NFeSefaz.TNFeInfNFeDetImpostoICMS).Item, NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN201)

                                    ' SN201 reads only ST-suffixed values and modBCST, fixes
                                    ' dpICMS at 0, and leaves smodBC and dpFCP untouched.
                                    otmp.pICMSST = If(otmp.pICMSST, "0")
                                    otmp.pMVAST = If(otmp.pMVAST, "0")
                                    otmp.pRedBCST = If(otmp.pRedBCST, "0")
                                    otmp.vBCST = If(otmp.vBCST, "0")
                                    otmp.vICMSST = If(otmp.vICMSST, "0")

                                    otmp.pFCPST = If(otmp.pFCPST, "0")

                                    strImp.sCST = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN201CSOSN)(otmp.CSOSN)
                                    strImp.sCSTDesc = Auxiliares.clsEnum.ToDescriptionFromEnum(Nota.enumCodigosICMS.ICMSSN201)
                                    strImp.sCodTributacao = "T"
                                    strImp.dpICMS = 0.0
                                    strImp.dpICMSST = CDec(otmp.pICMSST.Replace(".", ","))
                                    strImp.dpMVAST = CDec(otmp.pMVAST.Replace(".", ","))
                                    strImp.dpRedBCST = CDec(otmp.pRedBCST.Replace(".", ","))
                                    strImp.dvBCST = CDec(otmp.vBCST.Replace(".", ","))
                                    strImp.dvICMSST = CDec(otmp.vICMSST.Replace(".", ","))

                                    strImp.smodBCST = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN201ModBCST)(otmp.modBCST)
                                    strImp.dpFCPST = CDec(otmp.pFCPST.Replace(".", ","))
                                Case GetType(NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN202)
                                    Dim otmp As New NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN202
                                    otmp = DirectCast(DirectCast(oICMS, NFeSefaz.TNFeInfNFeDetImpostoICMS).Item, NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN202)

                                    otmp.pICMSST = If(otmp.pICMSST, "0")
                                    otmp.pMVAST = If(otmp.pMVAST, "0")
                                    otmp.pRedBCST = If(otmp.pRedBCST, "0")
                                    otmp.vBCST = If(otmp.vBCST, "0")
                                    otmp.vICMSST = If(otmp.vICMSST, "0")

                                    otmp.pFCPST = If(otmp.pFCPST, "0")

                                    strImp.sCST = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN202CSOSN)(otmp.CSOSN)
                                    strImp.sCSTDesc = Auxiliares.clsEnum.ToDescriptionFromEnum(Nota.enumCodigosICMS.ICMSSN202)
                                    strImp.sCodTributacao = "T"
                                    ' Only Item203 changes the SN202 result, switching to the
                                    ' SN203 description and I; any other CSOSN keeps the SN202
                                    ' description and T.
                                    Select Case DirectCast(DirectCast(oICMS, NFeSefaz.TNFeInfNFeDetImpostoICMS).Item, NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN202).CSOSN
                                        Case NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN202CSOSN.Item203
                                            strImp.sCSTDesc = Auxiliares.clsEnum.ToDescriptionFromEnum(Nota.enumCodigosICMS.ICMSSN203)
                                            strImp.sCodTributacao = "I"
                                    End Select

                                    strImp.dpICMS = 0.0
                                    strImp.dpICMSST = CDec(otmp.pICMSST.Replace(".", ","))
                                    strImp.dpMVAST = CDec(otmp.pMVAST.Replace(".", ","))
                                    strImp.dpRedBCST = CDec(otmp.pRedBCST.Replace(".", ","))
                                    strImp.dvBCST = CDec(otmp.vBCST.Replace(".", ","))
                                    strImp.dvICMSST = CDec(otmp.vICMSST.Replace(".", ","))

                                    strImp.smodBCST = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN202ModBCST)(otmp.modBCST)
                                    strImp.dpFCPST = CDec(otmp.pFCPST.Replace(".", ","))
                                Case GetType(NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN500)
                                    Dim otmp As New NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN500
                                    otmp = DirectCast(DirectCast(oICMS, NFeSefaz.TNFeInfNFeDetImpostoICMS).Item, NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN500)

                                    ' SN500 follows ICMS60 and also defaults the retained base and
                                    ' value fields, which fill dvBCST and dvICMSST.
                                    otmp.pICMSEfet = If(otmp.pICMSEfet, "0")
                                    otmp.pRedBCEfet = If(otmp.pRedBCEfet, "0")
                                    otmp.vBCSTRet = If(otmp.vBCSTRet, "0")
                                    otmp.vICMSSTRet = If(otmp.vICMSSTRet, "0")

                                    otmp.pFCPSTRet = If(otmp.pFCPSTRet, "0")

                                    strImp.sCST = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN500CSOSN)(otmp.CSOSN)
                                    strImp.sCSTDesc = Auxiliares.clsEnum.ToDescriptionFromEnum(Nota.enumCodigosICMS.ICMSSN500)
                                    strImp.sCodTributacao = "F"
                                    strImp.dpICMS = CDec(otmp.pICMSEfet.Replace(".", ","))
                                    strImp.dpRedBC = CDec(otmp.pRedBCEfet.Replace(".", ","))
                                    strImp.dvBCST = CDec(otmp.vBCSTRet.Replace(".", ","))
                                    strImp.dvICMSST = CDec(otmp.vICMSSTRet.Replace(".", ","))

                                    strImp.dpFCPST = CDec(otmp.pFCPSTRet.Replace(".", ","))
                                Case GetType(NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN900)
                                    Dim otmp As New NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN900
                                    otmp = DirectCast(DirectCast(oICMS, NFeSefaz.TNFeInfNFeDetImpostoICMS).Item, NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN900)

                                    ' SN900 reads the rate, reduction and ST fields like ICMS90,
                                    ' but it takes no pFCP, so dpFCP keeps its incoming value.
                                    otmp.pICMS = If(otmp.pICMS, "0")
                                    otmp.pICMSST = If(otmp.pICMSST, "0")
                                    otmp.pMVAST = If(otmp.pMVAST, "0")
                                    otmp.pRedBC = If(otmp.pRedBC, "0")
                                    otmp.pRedBCST = If(otmp.pRedBCST, "0")
                                    otmp.vBCST = If(otmp.vBCST, "0")
                                    otmp.vICMSST = If(otmp.vICMSST, "0")

                                    otmp.pFCPST = If(otmp.pFCPST, "0")

                                    strImp.sCST = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN900CSOSN)(otmp.CSOSN)
                                    strImp.sCSTDesc = Auxiliares.clsEnum.ToDescriptionFromEnum(Nota.enumCodigosICMS.ICMSSN900)
                                    strImp.sCodTributacao = "T"
                                    strImp.dpICMS = CDec(otmp.pICMS.Replace(".", ","))
                                    strImp.dpICMSST = CDec(otmp.pICMSST.Replace(".", ","))
                                    strImp.dpMVAST = CDec(otmp.pMVAST.Replace(".", ","))
                                    strImp.dpRedBC = CDec(otmp.pRedBC.Replace(".", ","))
                                    strImp.dpRedBCST = CDec(otmp.pRedBCST.Replace(".", ","))
                                    strImp.dvBCST = CDec(otmp.vBCST.Replace(".", ","))
                                    strImp.dvICMSST = CDec(otmp.vICMSST.Replace(".", ","))

                                    strImp.smodBC = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN900ModBC)(otmp.modBC)
                                    strImp.smodBCST = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSICMSSN900ModBCST)(otmp.modBCST)
                                    strImp.dpFCPST = CDec(otmp.pFCPST.Replace(".", ","))
                            End Select
                        ' TIpi entries sit in the same Items list as ICMS; only the TIpiIPITrib
                        ' variant yields a value.
                        Case GetType(NFeSefaz.TIpi)
                            Select Case DirectCast(oICMS, NFeSefaz.TIpi).Item.GetType()
                                Case GetType(NFeSefaz.TIpiIPITrib)
                                    ' vIPI is read without the "0" fallback used for the ICMS
                                    ' fields, so it must be present in the XML.
                                    strImp.dvIPI = CDec(DirectCast(DirectCast(oICMS, NFeSefaz.TIpi).Item, NFeSefaz.TIpiIPITrib).vIPI.Replace(".", ","))
                                ' This variant writes nothing, so dvIPI stays as the caller passed
                                ' it.
                                Case GetType(NFeSefaz.TIpiIPINT)
                            End Select
                    End Select
                Next
            End If

            ' The destination-state group is optional. Once it is present, all eight values are
            ' converted directly with no "0" fallback, so each one must exist in the XML.
            If oImp.ICMSUFDest Is Nothing = False Then
                strImp.dpFCPUFDest = CDec(oImp.ICMSUFDest.pFCPUFDest.Replace(".", ","))
                ' pICMSInter is an enum rather than text. Its XML name is taken first and then
                ' converted like the other decimals.
                strImp.dpICMSInter = CDec(Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoICMSUFDestPICMSInter)(oImp.ICMSUFDest.pICMSInter).Replace(".", ","))
                strImp.dpICMSInterPart = CDec(oImp.ICMSUFDest.pICMSInterPart.Replace(".", ","))
                strImp.dpICMSUFDest = CDec(oImp.ICMSUFDest.pICMSUFDest.Replace(".", ","))
                strImp.dvBCUFDest = CDec(oImp.ICMSUFDest.vBCUFDest.Replace(".", ","))
                strImp.dvFCPUFDest = CDec(oImp.ICMSUFDest.vFCPUFDest.Replace(".", ","))
                strImp.dvICMSUFDest = CDec(oImp.ICMSUFDest.vICMSUFDest.Replace(".", ","))
                strImp.dvICMSUFRemet = CDec(oImp.ICMSUFDest.vICMSUFRemet.Replace(".", ","))
            End If

            ' COFINS holds one variant in Item. If the group or its item is missing, sCSTCOFINS is
            ' left to the final empty-string default.
            If oImp.COFINS Is Nothing = False AndAlso oImp.COFINS.Item Is Nothing = False Then
                Select Case oImp.COFINS.Item.GetType()
                    Case GetType(NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSAliq)
                        ' The Aliq variant supplies both the CST and a pCOFINS rate, read directly
                        ' without a null fallback.
                        strImp.sCSTCOFINS = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSAliqCST)(DirectCast(oImp.COFINS.Item, NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSAliq).CST)
                        strImp.dpCOFINS = CDec(DirectCast(oImp.COFINS.Item, NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSAliq).pCOFINS.Replace(".", ","))
                    Case GetType(NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSNT)
                        ' The NT variant carries only a CST, so dpCOFINS is not written.
                        strImp.sCSTCOFINS = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSNTCST)(DirectCast(oImp.COFINS.Item, NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSNT).CST)
                    Case GetType(NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSOutr)
                        strImp.sCSTCOFINS = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSOutrCST)(DirectCast(oImp.COFINS.Item, NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSOutr).CST)
                        ' In the Outr variant, the values sit in Items, and the parallel
                        ' ItemsElementName array names each one. The rate is found by locating
                        ' pCOFINS among the names: if pCOFINS is the second name, inx is 1, and
                        ' Items(1), say "7.60", becomes 7.6.
                        If DirectCast(oImp.COFINS.Item, NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSOutr).ItemsElementName Is Nothing = False Then
                            inx = DirectCast(oImp.COFINS.Item, NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSOutr).ItemsElementName.ToList().IndexOf(NFeSefaz.ItemsChoiceType3.pCOFINS)
                            ' When pCOFINS is not among the names, inx is -1 and dpCOFINS keeps
                            ' its incoming value.
                            If inx > -1 Then
                                strImp.dpCOFINS = CDec(DirectCast(oImp.COFINS.Item, NFeSefaz.TNFeInfNFeDetImpostoCOFINSCOFINSOutr).Items(inx).Replace(".", ","))
                            End If
                        End If
                End Select
            End If

            ' PIS follows the same three-variant pattern as COFINS, with ItemsChoiceType1 used to
            ' locate pPIS in the Outr variant.
            If oImp.PIS Is Nothing = False AndAlso oImp.PIS.Item Is Nothing = False Then
                Select Case oImp.PIS.Item.GetType()
                    Case GetType(NFeSefaz.TNFeInfNFeDetImpostoPISPISAliq)
                        strImp.sCSTPIS = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoPISPISAliqCST)(DirectCast(oImp.PIS.Item, NFeSefaz.TNFeInfNFeDetImpostoPISPISAliq).CST)
                        strImp.dpPIS = CDec(DirectCast(oImp.PIS.Item, NFeSefaz.TNFeInfNFeDetImpostoPISPISAliq).pPIS.Replace(".", ","))
                    Case GetType(NFeSefaz.TNFeInfNFeDetImpostoPISPISNT)
                        strImp.sCSTPIS = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoPISPISNTCST)(DirectCast(oImp.PIS.Item, NFeSefaz.TNFeInfNFeDetImpostoPISPISNT).CST)
                    Case GetType(NFeSefaz.TNFeInfNFeDetImpostoPISPISOutr)
                        strImp.sCSTPIS = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(Of NFeSefaz.TNFeInfNFeDetImpostoPISPISOutrCST)(DirectCast(oImp.PIS.Item, NFeSefaz.TNFeInfNFeDetImpostoPISPISOutr).CST)
                        If DirectCast(oImp.PIS.Item, NFeSefaz.TNFeInfNFeDetImpostoPISPISOutr).ItemsElementName Is Nothing = False Then
                            ' inx is reassigned here, so a position found in the COFINS block is
                            ' never reused for PIS.
                            inx = DirectCast(oImp.PIS.Item, NFeSefaz.TNFeInfNFeDetImpostoPISPISOutr).ItemsElementName.ToList().IndexOf(NFeSefaz.ItemsChoiceType1.pPIS)
                            If inx > -1 Then
                                strImp.dpPIS = CDec(DirectCast(oImp.PIS.Item, NFeSefaz.TNFeInfNFeDetImpostoPISPISOutr).Items(inx).Replace(".", ","))
                            End If
                        End If
                End Select
            End If

        End If

        ' This pass runs even when oImp is Nothing, so every string member listed leaves the
        ' method non-null. sCodTributacao falls back to T, sorig falls back to "0", and the rest
        ' fall back to an empty string.
        strImp.sCodTributacao = If(strImp.sCodTributacao, "T")
        strImp.sCST = If(strImp.sCST, "")
        strImp.sCSTDesc = If(strImp.sCSTDesc, "")

        strImp.sCSTCOFINS = If(strImp.sCSTCOFINS, "")
        strImp.sCSTPIS = If(strImp.sCSTPIS, "")

        strImp.smodBC = If(strImp.smodBC, "")
        ' The description fields are replaced only when they are Nothing. A non-null description
        ' passed in by the caller is kept whenever the matching mode name ends up empty.
        strImp.smodBCDesc = If(strImp.smodBCDesc, "")
        strImp.smodBCST = If(strImp.smodBCST, "")
        strImp.smodBCSTDesc = If(strImp.smodBCSTDesc, "")

        strImp.sorig = If(strImp.sorig, "0")

        ' The enum member name is built by prefixing "mod" to the stored XML name: a mode name of
        ' 3 would look up mod3, and that member's description becomes smodBCDesc. This relies on
        ' enumModalidadeBCICMS having a member for every name the XML enums can produce.
        If strImp.smodBC <> String.Empty Then
            strImp.smodBCDesc = Auxiliares.Publicas.EnumDescription(Auxiliares.clsEnum.ToEnumFromString(Of Nota.enumModalidadeBCICMS)("mod" & strImp.smodBC))
        End If

        If strImp.smodBCST <> String.Empty Then
            ' The ST mode uses the same "mod" prefix lookup, against enumModalidadeBCICMSST.
            strImp.smodBCSTDesc = Auxiliares.Publicas.EnumDescription(Auxiliares.clsEnum.ToEnumFromString(Of Nota.enumModalidadeBCICMSST)("mod" & strImp.smodBCST))
        End If

    End Sub

#End Region

End Class
