' The SEFAZ NF-e layout's types (xsd style) that the notes' code reads and writes, with the members it uses.
Imports System.Xml.Serialization

Namespace NFeSefaz

    ''' <summary>
    ''' Issuer address. Because the type is anonymous, its element takes the name of the property
    ''' that holds it (enderEmit), not the class name. Strings left as Nothing are left out of the
    ''' XML. UF is an enum, a value type, so it is written even when never set.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TEnderEmi
        ''' <summary>
        ''' Street, number, complement and district are plain text. The serializer writes them
        ''' exactly as held, so trimming and length limits are the caller's job.
        ''' </summary>
        Public Property xLgr As String
        Public Property nro As String
        Public Property xCpl As String
        Public Property xBairro As String
        ''' <summary>
        ''' The municipality code is kept as a String, so leading zeros survive a write and read
        ''' round trip unchanged; nothing here checks that it matches xMun.
        ''' </summary>
        Public Property cMun As String
        Public Property xMun As String
        ''' <summary>
        ''' UF's default is member 0, AC. An address built without setting UF is therefore written
        ''' with AC, not left out.
        ''' </summary>
        Public Property UF As TUf
        ''' <summary>
        ''' CEP is text, not a number, so the value is written digit for digit, including any
        ''' leading zeros or separators the caller put in.
        ''' </summary>
        Public Property CEP As String
        Public Property fone As String
    End Class

    ''' <summary>
    ''' Recipient address, written under enderDest. It has the same properties in the same order as
    ''' TEnderEmi, so code can copy one into the other field by field.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TEndereco
        Public Property xLgr As String
        Public Property nro As String
        Public Property xCpl As String
        Public Property xBairro As String
        Public Property cMun As String
        Public Property xMun As String
        ''' <summary>
        ''' Same rule as the issuer's UF: unset, it reads AC (member 0) and is written as that.
        ''' </summary>
        Public Property UF As TUf
        Public Property CEP As String
        ''' <summary>
        ''' Like every String here, fone is omitted from the output when Nothing, and comes back as
        ''' Nothing when the element is absent on read.
        ''' </summary>
        Public Property fone As String
    End Class

    ''' <summary>
    ''' IPI group, whose content is one of two shapes. Item is typed Object, so the serializer picks
    ''' the element name from the runtime type. A TIpiIPITrib instance is written as IPITrib, and a
    ''' TIpiIPINT instance as IPINT. Any other type makes serialisation fail. On read, test Item
    ''' with TypeOf to tell the cases apart.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TIpi
        <XmlElement("IPINT", GetType(TIpiIPINT)), XmlElement("IPITrib", GetType(TIpiIPITrib))> Public Property Item As Object
    End Class

    ''' <summary>
    ''' Has no members, so it is written as an empty IPINT element. Its only job is to mark that
    ''' case inside TIpi.Item.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TIpiIPINT
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TIpiIPITrib
        ''' <summary>
        ''' The IPI amount as text. Decimal formatting is decided by whoever fills it, since no
        ''' conversion happens here.
        ''' </summary>
        Public Property vIPI As String
    End Class

    ''' <summary>
    ''' Outer wrapper for one note. All note data lives under infNFe.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFe
        ''' <summary>
        ''' If left Nothing, nothing of the note's content is written, only the wrapper element.
        ''' </summary>
        Public Property infNFe As TNFeInfNFe
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFe
        ''' <summary>
        ''' ide, emit, dest, det, transp and infAdic are written in the order the properties are
        ''' declared.
        ''' </summary>
        Public Property ide As TNFeInfNFeIde
        Public Property emit As TNFeInfNFeEmit
        Public Property dest As TNFeInfNFeDest
        ''' <summary>
        ''' The XmlElement attribute flattens the array. Each line item becomes its own det element
        ''' directly under infNFe, with no enclosing list element, and an array that is Nothing
        ''' writes no det at all.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("det")> Public Property det As TNFeInfNFeDet()
        Public Property transp As TNFeInfNFeTransp
        Public Property infAdic As TNFeInfNFeInfAdic
        ''' <summary>
        ''' Written as an attribute of the infNFe element, not as a child element.
        ''' </summary>
        <XmlAttribute()> Public Property versao As String
        ''' <summary>
        ''' Also an attribute, mapped to the XML ID data type. Its text comes entirely from the
        ''' caller.
        ''' </summary>
        <XmlAttribute(DataType:="ID")> Public Property Id As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDest
        ''' <summary>
        ''' All three choices are Strings, so the serializer cannot choose by type. It writes Item
        ''' under whichever name ItemElementName holds. Example: Item "123" with ItemElementName CPF
        ''' is written as &lt;CPF&gt;123&lt;/CPF&gt;. Reading sets both properties from the element
        ''' found.
        ''' </summary>
        <XmlElement("CNPJ", GetType(String)), XmlElement("CPF", GetType(String)), XmlElement("idEstrangeiro", GetType(String)), XmlChoiceIdentifier("ItemElementName")> Public Property Item As String
        ''' <summary>
        ''' XmlIgnore keeps this selector from appearing as an element of its own. Unset, it is CNPJ
        ''' (member 0 of ItemChoiceType3), so a CPF or foreign id must set it explicitly.
        ''' </summary>
        <XmlIgnore()> Public Property ItemElementName As ItemChoiceType3
        Public Property xNome As String
        ''' <summary>
        ''' The recipient's address. It is omitted when Nothing.
        ''' </summary>
        Public Property enderDest As TEndereco
        Public Property IE As String
        Public Property ISUF As String
        Public Property email As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDet
        Public Property prod As TNFeInfNFeDetProd
        Public Property imposto As TNFeInfNFeDetImposto
        ''' <summary>
        ''' When set, this is written as an empty impostoDevol element, because the class has no
        ''' members. When Nothing, it is left out.
        ''' </summary>
        Public Property impostoDevol As TNFeInfNFeDetImpostoDevol
        Public Property infAdProd As String
        ''' <summary>
        ''' Item number, as an attribute of det. It is a String, so numbering and its format are up
        ''' to the code that builds the items.
        ''' </summary>
        <XmlAttribute()> Public Property nItem As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImposto
        ''' <summary>
        ''' One flattened array mixes ICMS and IPI groups. Each entry is written as ICMS or IPI
        ''' according to its runtime type, in array order. On read, the entries come back in
        ''' document order, so find a group with TypeOf rather than by position.
        ''' </summary>
        <XmlElement("ICMS", GetType(TNFeInfNFeDetImpostoICMS)), XmlElement("IPI", GetType(TIpi))> Public Property Items As Object()
        Public Property PIS As TNFeInfNFeDetImpostoPIS
        Public Property COFINS As TNFeInfNFeDetImpostoCOFINS
        ''' <summary>
        ''' Interstate destination group. It is written only when assigned.
        ''' </summary>
        Public Property ICMSUFDest As TNFeInfNFeDetImpostoICMSUFDest
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoCOFINS
        ''' <summary>
        ''' Exactly one COFINS case. It is chosen by runtime type among the four classes below, each
        ''' with its own element name, so no choice identifier is needed.
        ''' </summary>
        <XmlElement("COFINSAliq", GetType(TNFeInfNFeDetImpostoCOFINSCOFINSAliq)), XmlElement("COFINSNT", GetType(TNFeInfNFeDetImpostoCOFINSCOFINSNT)), XmlElement("COFINSOutr", GetType(TNFeInfNFeDetImpostoCOFINSCOFINSOutr)), XmlElement("COFINSQtde", GetType(TNFeInfNFeDetImpostoCOFINSCOFINSQtde))> Public Property Item As Object
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoCOFINSCOFINSAliq
        ''' <summary>
        ''' This CST enum has no member with value 0. The property must be given Item01 or Item02
        ''' before writing, and the XmlEnum text ("01" or "02") is what appears in the XML.
        ''' </summary>
        Public Property CST As TNFeInfNFeDetImpostoCOFINSCOFINSAliqCST
        Public Property vBC As String
        Public Property pCOFINS As String
        Public Property vCOFINS As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoCOFINSCOFINSNT
        ''' <summary>
        ''' Holds only a CST. The non-taxed codes 04 to 09 all share this one class.
        ''' </summary>
        Public Property CST As TNFeInfNFeDetImpostoCOFINSCOFINSNTCST
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoCOFINSCOFINSOutr
        Public Property CST As TNFeInfNFeDetImpostoCOFINSCOFINSOutrCST
        ''' <summary>
        ''' Items and ItemsElementName go together index by index. Items(i) is written under the
        ''' name in ItemsElementName(i). Example: Items {"100.00","7.60"} with names {vBC, pCOFINS}
        ''' is written as &lt;vBC&gt;100.00&lt;/vBC&gt;&lt;pCOFINS&gt;7.60&lt;/pCOFINS&gt;. Reading
        ''' fills both arrays in the same step.
        ''' </summary>
        <XmlElement("pCOFINS", GetType(String)), XmlElement("qBCProd", GetType(String)), XmlElement("vAliqProd", GetType(String)), XmlElement("vBC", GetType(String)), XmlChoiceIdentifier("ItemsElementName")> Public Property Items As String()
        ''' <summary>
        ''' XmlIgnore wins over the XmlElement attribute here, so this array never appears in the
        ''' XML. It only names the entries of Items.
        ''' </summary>
        <XmlElement("ItemsElementName"), XmlIgnore()> Public Property ItemsElementName As ItemsChoiceType3()
        Public Property vCOFINS As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoCOFINSCOFINSQtde
        Public Property CST As TNFeInfNFeDetImpostoCOFINSCOFINSQtdeCST
        ''' <summary>
        ''' Quantity base and per-unit rate are text. Any multiplication giving vCOFINS is the
        ''' caller's work, since nothing here computes it.
        ''' </summary>
        Public Property qBCProd As String
        Public Property vAliqProd As String
        Public Property vCOFINS As String
    End Class

    ''' <summary>
    ''' Empty class. An assigned instance is written as an empty impostoDevol element, and any
    ''' content found on read is skipped.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoDevol
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMS
        ''' <summary>
        ''' Fifteen ICMS cases, each bound to its own class, so the runtime type of Item alone picks
        ''' the element name. For example, a TNFeInfNFeDetImpostoICMSICMS40 instance is written as
        ''' ICMS40. On read, the type of Item tells which case the note used.
        ''' </summary>
        <XmlElement("ICMS00", GetType(TNFeInfNFeDetImpostoICMSICMS00)), XmlElement("ICMS10", GetType(TNFeInfNFeDetImpostoICMSICMS10)), XmlElement("ICMS20", GetType(TNFeInfNFeDetImpostoICMSICMS20)), XmlElement("ICMS30", GetType(TNFeInfNFeDetImpostoICMSICMS30)), XmlElement("ICMS40", GetType(TNFeInfNFeDetImpostoICMSICMS40)), XmlElement("ICMS51", GetType(TNFeInfNFeDetImpostoICMSICMS51)), XmlElement("ICMS60", GetType(TNFeInfNFeDetImpostoICMSICMS60)), XmlElement("ICMS70", GetType(TNFeInfNFeDetImpostoICMSICMS70)), XmlElement("ICMS90", GetType(TNFeInfNFeDetImpostoICMSICMS90)), XmlElement("ICMSSN101", GetType(TNFeInfNFeDetImpostoICMSICMSSN101)), XmlElement("ICMSSN102", GetType(TNFeInfNFeDetImpostoICMSICMSSN102)), XmlElement("ICMSSN201", GetType(TNFeInfNFeDetImpostoICMSICMSSN201)), XmlElement("ICMSSN202", GetType(TNFeInfNFeDetImpostoICMSICMSSN202)), XmlElement("ICMSSN500", GetType(TNFeInfNFeDetImpostoICMSICMSSN500)), XmlElement("ICMSSN900", GetType(TNFeInfNFeDetImpostoICMSICMSSN900))> Public Property Item As Object
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMS00
        ''' <summary>
        ''' Origin defaults to Item0, which is written as "0". It is the one member that is valid
        ''' before anything is assigned.
        ''' </summary>
        Public Property orig As Torig
        ''' <summary>
        ''' Item00 has value 0, so a fresh instance already carries a valid CST, written as "00".
        ''' </summary>
        Public Property CST As TNFeInfNFeDetImpostoICMSICMS00CST
        Public Property modBC As TNFeInfNFeDetImpostoICMSICMS00modBC
        ''' <summary>
        ''' Base, rate and amount are independent strings. Nothing here checks that vICMS agrees
        ''' with vBC times pICMS.
        ''' </summary>
        Public Property vBC As String
        Public Property pICMS As String
        Public Property vICMS As String
        Public Property pFCP As String
        Public Property vFCP As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMS10
        Public Property orig As Torig
        ''' <summary>
        ''' Item10 has value 10, so the property's starting 0 names no member. The code building
        ''' this group assigns Item10 before writing.
        ''' </summary>
        Public Property CST As TNFeInfNFeDetImpostoICMSICMS10CST
        Public Property modBC As TNFeInfNFeDetImpostoICMSICMS10modBC
        Public Property vBC As String
        Public Property pICMS As String
        Public Property vICMS As String
        Public Property vBCFCP As String
        Public Property pFCP As String
        Public Property vFCP As String
        ''' <summary>
        ''' The ST base mode is a separate enum from modBC with seven members (0 to 6), so the two
        ''' mode fields cannot share values by assignment without a conversion.
        ''' </summary>
        Public Property modBCST As TNFeInfNFeDetImpostoICMSICMS10modBCST
        Public Property pMVAST As String
        Public Property pRedBCST As String
        Public Property vBCST As String
        Public Property pICMSST As String
        Public Property vICMSST As String
        ''' <summary>
        ''' The FCP-ST strings are left out when Nothing. A note without FCP needs no extra handling
        ''' for these three fields.
        ''' </summary>
        Public Property vBCFCPST As String
        Public Property pFCPST As String
        Public Property vFCPST As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMS20
        Public Property orig As Torig
        ''' <summary>
        ''' A single-member enum valued 20, so it too must be set before this group is written.
        ''' </summary>
        Public Property CST As TNFeInfNFeDetImpostoICMSICMS20CST
        Public Property modBC As TNFeInfNFeDetImpostoICMSICMS20modBC
        Public Property pRedBC As String
        Public Property pICMS As String
        Public Property pFCP As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMS30
        Public Property orig As Torig
        Public Property CST As TNFeInfNFeDetImpostoICMSICMS30CST
        ''' <summary>
        ''' The group carries only the ST side: no own-operation base mode or rate appears in this
        ''' class.
        ''' </summary>
        Public Property modBCST As TNFeInfNFeDetImpostoICMSICMS30modBCST
        Public Property pMVAST As String
        Public Property pRedBCST As String
        Public Property vBCST As String
        Public Property pICMSST As String
        Public Property vICMSST As String
        Public Property vBCFCPST As String
        Public Property pFCPST As String
        Public Property vFCPST As String
        ''' <summary>
        ''' The relief amount, as text. It is omitted when Nothing, like the other strings.
        ''' </summary>
        Public Property vICMSDeson As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMS40
        Public Property orig As Torig
        ''' <summary>
        ''' One class covers three codes: Item40, Item41 and Item50 all write the element ICMS40.
        ''' Only the CST value distinguishes them, so code reading it must switch on CST, not on the
        ''' type.
        ''' </summary>
        Public Property CST As TNFeInfNFeDetImpostoICMSICMS40CST
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMS51
        Public Property orig As Torig
        Public Property CST As TNFeInfNFeDetImpostoICMSICMS51CST
        Public Property modBC As TNFeInfNFeDetImpostoICMSICMS51modBC
        Public Property pRedBC As String
        Public Property pICMS As String
        Public Property pFCP As String
        ''' <summary>
        ''' The deferral percentage, kept as text with the other rate fields of this case.
        ''' </summary>
        Public Property pDif As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMS60
        Public Property orig As Torig
        ''' <summary>
        ''' Single member valued 60. It is written as "60" once assigned.
        ''' </summary>
        Public Property CST As TNFeInfNFeDetImpostoICMSICMS60CST
        Public Property pFCPSTRet As String
        ''' <summary>
        ''' The effective-rate fields are written only when filled in. Notes that don't use them
        ''' simply leave them as Nothing.
        ''' </summary>
        Public Property pRedBCEfet As String
        Public Property pICMSEfet As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMS70
        Public Property orig As Torig
        Public Property CST As TNFeInfNFeDetImpostoICMSICMS70CST
        Public Property modBC As TNFeInfNFeDetImpostoICMSICMS70modBC
        Public Property pRedBC As String
        Public Property pICMS As String
        Public Property pFCP As String
        ''' <summary>
        ''' The ST part follows the own-operation fields, in declaration order, within the same
        ''' group element.
        ''' </summary>
        Public Property modBCST As TNFeInfNFeDetImpostoICMSICMS70modBCST
        Public Property pMVAST As String
        Public Property pRedBCST As String
        Public Property vBCST As String
        Public Property pICMSST As String
        Public Property vICMSST As String
        Public Property pFCPST As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMS90
        Public Property orig As Torig
        ''' <summary>
        ''' A single-member enum valued 90. It is the open case, with both the own and the ST field
        ''' sets below.
        ''' </summary>
        Public Property CST As TNFeInfNFeDetImpostoICMSICMS90CST
        Public Property modBC As TNFeInfNFeDetImpostoICMSICMS90modBC
        Public Property vBC As String
        Public Property pRedBC As String
        Public Property pICMS As String
        Public Property vICMS As String
        Public Property vBCFCP As String
        Public Property pFCP As String
        Public Property vFCP As String
        Public Property modBCST As TNFeInfNFeDetImpostoICMSICMS90modBCST
        Public Property pMVAST As String
        Public Property pRedBCST As String
        Public Property vBCST As String
        Public Property pICMSST As String
        Public Property vICMSST As String
        Public Property vBCFCPST As String
        Public Property pFCPST As String
        Public Property vFCPST As String
        ''' <summary>
        ''' The relief amount, placed last, so it is written after all the ST and FCP-ST strings.
        ''' </summary>
        Public Property vICMSDeson As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMSSN101
        Public Property orig As Torig
        ''' <summary>
        ''' The CSOSN codes replace CST in the ICMSSN cases. Item101 (value 101) is the only member,
        ''' so it must be assigned.
        ''' </summary>
        Public Property CSOSN As TNFeInfNFeDetImpostoICMSICMSSN101CSOSN
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMSSN102
        Public Property orig As Torig
        ''' <summary>
        ''' Four codes, 102, 103, 300 and 400, share this class and all write the element ICMSSN102.
        ''' The CSOSN value tells them apart.
        ''' </summary>
        Public Property CSOSN As TNFeInfNFeDetImpostoICMSICMSSN102CSOSN
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMSSN201
        Public Property orig As Torig
        Public Property CSOSN As TNFeInfNFeDetImpostoICMSICMSSN201CSOSN
        ''' <summary>
        ''' The ST mode enum for this case has members 0 to 6. The default Item0 is written as "0"
        ''' if left alone.
        ''' </summary>
        Public Property modBCST As TNFeInfNFeDetImpostoICMSICMSSN201modBCST
        Public Property pMVAST As String
        Public Property pRedBCST As String
        Public Property vBCST As String
        Public Property pICMSST As String
        Public Property vICMSST As String
        Public Property pFCPST As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMSSN202
        Public Property orig As Torig
        ''' <summary>
        ''' Two codes, 202 and 203, share this class and the ICMSSN202 element.
        ''' </summary>
        Public Property CSOSN As TNFeInfNFeDetImpostoICMSICMSSN202CSOSN
        Public Property modBCST As TNFeInfNFeDetImpostoICMSICMSSN202modBCST
        Public Property pMVAST As String
        Public Property pRedBCST As String
        Public Property vBCST As String
        Public Property pICMSST As String
        Public Property vICMSST As String
        Public Property pFCPST As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMSSN500
        Public Property orig As Torig
        Public Property CSOSN As TNFeInfNFeDetImpostoICMSICMSSN500CSOSN
        ''' <summary>
        ''' All retained-ST and effective-value fields are optional strings. Only the ones assigned
        ''' reach the XML.
        ''' </summary>
        Public Property vBCSTRet As String
        Public Property pST As String
        Public Property vICMSSubstituto As String
        Public Property vICMSSTRet As String
        Public Property vBCFCPSTRet As String
        Public Property pFCPSTRet As String
        Public Property vFCPSTRet As String
        Public Property pRedBCEfet As String
        Public Property vBCEfet As String
        Public Property pICMSEfet As String
        Public Property vICMSEfet As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMSSN900
        Public Property orig As Torig
        Public Property CSOSN As TNFeInfNFeDetImpostoICMSICMSSN900CSOSN
        ''' <summary>
        ''' The own-operation base mode, from an enum of 0 to 3. Item0 is what an unassigned value
        ''' writes.
        ''' </summary>
        Public Property modBC As TNFeInfNFeDetImpostoICMSICMSSN900modBC
        Public Property vBC As String
        Public Property pRedBC As String
        Public Property pICMS As String
        Public Property vICMS As String
        Public Property modBCST As TNFeInfNFeDetImpostoICMSICMSSN900modBCST
        Public Property pMVAST As String
        Public Property pRedBCST As String
        Public Property vBCST As String
        Public Property pICMSST As String
        Public Property vICMSST As String
        Public Property vBCFCPST As String
        Public Property pFCPST As String
        Public Property vFCPST As String
        ''' <summary>
        ''' The credit rate and credit amount close the group. They are plain strings with no link
        ''' to the fields above enforced here.
        ''' </summary>
        Public Property pCredSN As String
        Public Property vCredICMSSN As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSUFDest
        ''' <summary>
        ''' Destination-state sharing values. Every field except pICMSInter is text and optional.
        ''' </summary>
        Public Property vBCUFDest As String
        Public Property pFCPUFDest As String
        Public Property pICMSUFDest As String
        ''' <summary>
        ''' This enum has no explicit values, so Item400 is 0 and is the default. An unassigned
        ''' pICMSInter is therefore written as "4.00", not omitted.
        ''' </summary>
        Public Property pICMSInter As TNFeInfNFeDetImpostoICMSUFDestPICMSInter
        Public Property pICMSInterPart As String
        Public Property vFCPUFDest As String
        Public Property vICMSUFDest As String
        Public Property vICMSUFRemet As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoPIS
        ''' <summary>
        ''' Exactly one PIS case, chosen by runtime type in the same way as COFINS.
        ''' </summary>
        <XmlElement("PISAliq", GetType(TNFeInfNFeDetImpostoPISPISAliq)), XmlElement("PISNT", GetType(TNFeInfNFeDetImpostoPISPISNT)), XmlElement("PISOutr", GetType(TNFeInfNFeDetImpostoPISPISOutr)), XmlElement("PISQtde", GetType(TNFeInfNFeDetImpostoPISPISQtde))> Public Property Item As Object
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoPISPISAliq
        ''' <summary>
        ''' The Aliq CST enum has no 0 member. Assign Item01 or Item02, which are written as "01"
        ''' and "02".
        ''' </summary>
        Public Property CST As TNFeInfNFeDetImpostoPISPISAliqCST
        Public Property vBC As String
        Public Property pPIS As String
        Public Property vPIS As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoPISPISNT
        Public Property CST As TNFeInfNFeDetImpostoPISPISNTCST
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoPISPISOutr
        Public Property CST As TNFeInfNFeDetImpostoPISPISOutrCST
        ''' <summary>
        ''' Same parallel-array rule as COFINSOutr: Items(i) is named by ItemsElementName(i), with
        ''' pPIS in place of pCOFINS.
        ''' </summary>
        <XmlElement("pPIS", GetType(String)), XmlElement("qBCProd", GetType(String)), XmlElement("vAliqProd", GetType(String)), XmlElement("vBC", GetType(String)), XmlChoiceIdentifier("ItemsElementName")> Public Property Items As String()
        ''' <summary>
        ''' Uses ItemsChoiceType1, whose member names match this group's element names exactly. That
        ''' exact match is what lets the serializer map each entry.
        ''' </summary>
        <XmlElement("ItemsElementName"), XmlIgnore()> Public Property ItemsElementName As ItemsChoiceType1()
        Public Property vPIS As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoPISPISQtde
        Public Property CST As TNFeInfNFeDetImpostoPISPISQtdeCST
        ''' <summary>
        ''' Quantity and per-unit value as text. vPIS is stored, not computed.
        ''' </summary>
        Public Property qBCProd As String
        Public Property vAliqProd As String
        Public Property vPIS As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetProd
        ''' <summary>
        ''' All product fields are text, so codes such as NCM and CFOP keep their exact digits and
        ''' any leading zeros.
        ''' </summary>
        Public Property cProd As String
        Public Property cEAN As String
        Public Property xProd As String
        Public Property NCM As String
        Public Property CEST As String
        Public Property cBenef As String
        Public Property CFOP As String
        Public Property uCom As String
        ''' <summary>
        ''' Quantity, unit value and total are separate strings. Nothing here checks that vProd
        ''' equals qCom times vUnCom.
        ''' </summary>
        Public Property qCom As String
        Public Property vUnCom As String
        Public Property vProd As String
        Public Property cEANTrib As String
        Public Property vDesc As String
        Public Property vOutro As String
        ''' <summary>
        ''' Flattened array: each batch becomes a rastro element directly under prod. Nothing writes
        ''' no batches.
        ''' </summary>
        <XmlElement("rastro")> Public Property rastro As TNFeInfNFeDetProdRastro()
        ''' <summary>
        ''' Each entry is written as a med element. Only TNFeInfNFeDetProdMed instances are accepted
        ''' in this array.
        ''' </summary>
        <XmlElement("med", GetType(TNFeInfNFeDetProdMed))> Public Property Items As Object()
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetProdMed
        Public Property cProdANVISA As String
        Public Property xMotivoIsencao As String
        ''' <summary>
        ''' The maximum consumer price is text, omitted when Nothing.
        ''' </summary>
        Public Property vPMC As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetProdRastro
        Public Property nLote As String
        Public Property qLote As String
        ''' <summary>
        ''' Manufacture and expiry dates are strings, so their format is whatever the caller
        ''' supplies.
        ''' </summary>
        Public Property dFab As String
        Public Property dVal As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeEmit
        ''' <summary>
        ''' CNPJ or CPF, both Strings, so ItemElementName picks the element name written for Item.
        ''' </summary>
        <XmlElement("CNPJ", GetType(String)), XmlElement("CPF", GetType(String)), XmlChoiceIdentifier("ItemElementName")> Public Property Item As String
        ''' <summary>
        ''' Unset, it is CNPJ (member 0 of ItemChoiceType2). An issuer identified by CPF must set it
        ''' explicitly.
        ''' </summary>
        <XmlIgnore()> Public Property ItemElementName As ItemChoiceType2
        Public Property xNome As String
        Public Property enderEmit As TEnderEmi
        Public Property IE As String
        ''' <summary>
        ''' Without this initializer the property would hold 0, which no TNFeInfNFeEmitCRT member
        ''' carries, and the serializer rejects an enum value with no matching member.
        ''' </summary>
        Public Property CRT As TNFeInfNFeEmitCRT = TNFeInfNFeEmitCRT.Item1
    End Class

    ' Its model and emission type, and the issuer's CRT, start at their first code, as the schema's own
    ' classes do: a note the screens build without them serialises.
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeIde
        Public Property cUF As String
        Public Property natOp As String
        ''' <summary>
        ''' Brackets are needed because Mod is a Visual Basic operator keyword. The XML element is
        ''' still named mod.
        ''' </summary>
        Public Property [mod] As TMod = TMod.Item55
        Public Property serie As String
        Public Property nNF As String
        Public Property dhEmi As String
        ''' <summary>
        ''' Item0 is the default and is written as "0".
        ''' </summary>
        Public Property tpNF As TNFeInfNFeIdeTpNF
        Public Property tpEmis As TNFeInfNFeIdeTpEmis = TNFeInfNFeIdeTpEmis.Item1
        ''' <summary>
        ''' TFinNFe starts at 1, so this property's starting 0 matches no member. Code building a
        ''' note sets it before writing.
        ''' </summary>
        Public Property finNFe As TFinNFe
        ''' <summary>
        ''' Flattened: each reference becomes its own NFref element under ide. Nothing writes none.
        ''' </summary>
        <XmlElement("NFref")> Public Property NFref As TNFeInfNFeIdeNFref()
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeIdeNFref
        ''' <summary>
        ''' refNFe and refCTe are both Strings, so ItemElementName decides which name is written.
        ''' refECF instead carries a TNFeInfNFeIdeNFrefRefECF object.
        ''' </summary>
        <XmlElement("refCTe", GetType(String)), XmlElement("refECF", GetType(TNFeInfNFeIdeNFrefRefECF)), XmlElement("refNFe", GetType(String)), XmlChoiceIdentifier("ItemElementName")> Public Property Item As Object
        ''' <summary>
        ''' Unset, it is refNFe (member 0), so a reference key string is written as refNFe unless
        ''' this is changed.
        ''' </summary>
        <XmlIgnore()> Public Property ItemElementName As ItemChoiceType1
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeIdeNFrefRefECF
        ''' <summary>
        ''' The enum has no explicit values, so Item2B is 0 and is what an unset mod writes ("2B").
        ''' </summary>
        Public Property [mod] As TNFeInfNFeIdeNFrefRefECFMod
        Public Property nECF As String
        Public Property nCOO As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeInfAdic
        Public Property infAdFisco As String
        ''' <summary>
        ''' Free text for the note's complementary information, written as given.
        ''' </summary>
        Public Property infCpl As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeTransp
        ''' <summary>
        ''' The default Item0 is a valid member and is written as "0".
        ''' </summary>
        Public Property modFrete As TNFeInfNFeTranspModFrete
    End Class

    ''' <summary>
    ''' Without XmlEnum attributes, each member's own name is its XML text. For example, SP is
    ''' written as "SP". Member 0, AC, is the default.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TUf
        AC
        AL
        AM
        AP
        BA
        CE
        DF
        ES
        GO
        MA
        MG
        MS
        MT
        PA
        PB
        PE
        PI
        PR
        RJ
        RN
        RO
        RR
        RS
        SC
        SE
        SP
        ''' <summary>
        ''' Brackets are needed because To is a Visual Basic keyword. The value is still written as
        ''' "TO".
        ''' </summary>
        [TO]
        EX
    End Enum

    ''' <summary>
    ''' Each member's integer equals its code, so CType(9, TNFeInfNFeIdeTpEmis) gives Item9. There
    ''' is no member for 8, so 8 converts but cannot be written.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeIdeTpEmis
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
        <XmlEnum("4")> Item4 = 4
        <XmlEnum("5")> Item5 = 5
        <XmlEnum("6")> Item6 = 6
        <XmlEnum("7")> Item7 = 7
        <XmlEnum("9")> Item9 = 9
    End Enum

    ''' <summary>
    ''' Four codes valued 1 to 4. The absence of a 0 member is why TNFeInfNFeEmit gives CRT an
    ''' initial value.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeEmitCRT
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
        <XmlEnum("4")> Item4 = 4
    End Enum

    ''' <summary>
    ''' Freight modes 0 to 4 and 9. The integer and the written text agree for every member.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeTranspModFrete
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
        <XmlEnum("4")> Item4 = 4
        <XmlEnum("9")> Item9 = 9
    End Enum

    ''' <summary>
    ''' Only two models, valued 55 and 65. Item55 is the value TNFeInfNFeIde starts with.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TMod
        <XmlEnum("55")> Item55 = 55
        <XmlEnum("65")> Item65 = 65
    End Enum

    ''' <summary>
    ''' Purpose codes 1 to 4. With no 0 member, the property must be assigned.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TFinNFe
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
        <XmlEnum("4")> Item4 = 4
    End Enum

    ''' <summary>
    ''' Origin codes 0 to 8. Item0 doubles as the default for every orig property.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum Torig
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
        <XmlEnum("4")> Item4 = 4
        <XmlEnum("5")> Item5 = 5
        <XmlEnum("6")> Item6 = 6
        <XmlEnum("7")> Item7 = 7
        <XmlEnum("8")> Item8 = 8
    End Enum

    ''' <summary>
    ''' Two members, 0 and 1, so the default Item0 is already writable.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeIdeTpNF
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
    End Enum

    ''' <summary>
    ''' Without explicit values these are numbered 0, 1, 2. The integers do not match the written
    ''' texts "2B", "2C" and "2D".
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeIdeNFrefRefECFMod
        <XmlEnum("2B")> Item2B
        <XmlEnum("2C")> Item2C
        <XmlEnum("2D")> Item2D
    End Enum

    ''' <summary>
    ''' The written text has a decimal point, which a member name cannot hold. XmlEnum supplies
    ''' "4.00", "7.00" and "12.00" for members valued 0, 1 and 2.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSUFDestPICMSInter
        <XmlEnum("4.00")> Item400
        <XmlEnum("7.00")> Item700
        <XmlEnum("12.00")> Item1200
    End Enum

    ''' <summary>
    ''' Selector for NFref.Item. Each member name has to match the XmlElement name it selects,
    ''' because the serializer pairs them by name.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum ItemChoiceType1
        refNFe
        refNF
        refNFP
        refCTe
        refECF
    End Enum

    ''' <summary>
    ''' Names for the entries of PISOutr.Items. An entry's position here has no bearing on the order
    ''' of the output, which follows the Items array.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum ItemsChoiceType1
        pPIS
        qBCProd
        vAliqProd
        vBC
    End Enum

    ''' <summary>
    ''' The COFINS counterpart of ItemsChoiceType1, differing only in pCOFINS.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum ItemsChoiceType3
        pCOFINS
        qBCProd
        vAliqProd
        vBC
    End Enum

    ''' <summary>
    ''' Selector for the recipient's identifier. CNPJ is 0 and therefore the default.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum ItemChoiceType3
        CNPJ
        CPF
        idEstrangeiro
    End Enum

    ''' <summary>
    ''' Selector for the issuer's identifier. There are two names, and CNPJ is the default.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum ItemChoiceType2
        CNPJ
        CPF
    End Enum

    ''' <summary>
    ''' The only member has value 0, which is why ICMS00 is valid without assignment. It is written
    ''' as "00", with the leading zero coming from XmlEnum.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMS00CST
        <XmlEnum("00")> Item00 = 0
    End Enum

    ''' <summary>
    ''' A single member valued 10. The same one-code pattern repeats for the 20, 30, 51, 60, 70 and
    ''' 90 groups below.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMS10CST
        <XmlEnum("10")> Item10 = 10
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMS20CST
        <XmlEnum("20")> Item20 = 20
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMS30CST
        <XmlEnum("30")> Item30 = 30
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMS40CST
        ''' <summary>
        ''' Three codes in one enum, matching the three cases ICMS40 covers.
        ''' </summary>
        <XmlEnum("40")> Item40 = 40
        <XmlEnum("41")> Item41 = 41
        <XmlEnum("50")> Item50 = 50
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMS51CST
        <XmlEnum("51")> Item51 = 51
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMS60CST
        <XmlEnum("60")> Item60 = 60
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMS70CST
        <XmlEnum("70")> Item70 = 70
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMS90CST
        <XmlEnum("90")> Item90 = 90
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMSSN101CSOSN
        ''' <summary>
        ''' The CSOSN enums carry three-digit codes. Here the integer and the written text coincide.
        ''' </summary>
        <XmlEnum("101")> Item101 = 101
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMSSN102CSOSN
        ''' <summary>
        ''' Four codes that share the ICMSSN102 element.
        ''' </summary>
        <XmlEnum("102")> Item102 = 102
        <XmlEnum("103")> Item103 = 103
        <XmlEnum("300")> Item300 = 300
        <XmlEnum("400")> Item400 = 400
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMSSN201CSOSN
        <XmlEnum("201")> Item201 = 201
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMSSN202CSOSN
        <XmlEnum("202")> Item202 = 202
        <XmlEnum("203")> Item203 = 203
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMSSN500CSOSN
        <XmlEnum("500")> Item500 = 500
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMSSN900CSOSN
        <XmlEnum("900")> Item900 = 900
    End Enum

    ''' <summary>
    ''' Base modes 0 to 3. The ModBC enums of the ICMS00, 10, 20, 51, 70, 90 and SN900 groups repeat
    ''' this same member list.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMS00ModBC
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMS10ModBC
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
    End Enum

    ''' <summary>
    ''' ST base modes 0 to 6. Each ST-bearing group has its own copy of this list, so values must be
    ''' converted between them by integer, not assigned directly.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMS10ModBCST
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
        <XmlEnum("4")> Item4 = 4
        <XmlEnum("5")> Item5 = 5
        <XmlEnum("6")> Item6 = 6
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMS20ModBC
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMS30ModBCST
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
        <XmlEnum("4")> Item4 = 4
        <XmlEnum("5")> Item5 = 5
        <XmlEnum("6")> Item6 = 6
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMS51ModBC
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMS70ModBC
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMS70ModBCST
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
        <XmlEnum("4")> Item4 = 4
        <XmlEnum("5")> Item5 = 5
        <XmlEnum("6")> Item6 = 6
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMS90ModBC
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMS90ModBCST
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
        <XmlEnum("4")> Item4 = 4
        <XmlEnum("5")> Item5 = 5
        <XmlEnum("6")> Item6 = 6
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMSSN201ModBCST
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
        <XmlEnum("4")> Item4 = 4
        <XmlEnum("5")> Item5 = 5
        <XmlEnum("6")> Item6 = 6
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMSSN202ModBCST
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
        <XmlEnum("4")> Item4 = 4
        <XmlEnum("5")> Item5 = 5
        <XmlEnum("6")> Item6 = 6
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMSSN900ModBC
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoICMSICMSSN900ModBCST
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
        <XmlEnum("4")> Item4 = 4
        <XmlEnum("5")> Item5 = 5
        <XmlEnum("6")> Item6 = 6
    End Enum

    ''' <summary>
    ''' Integer 1 is written as "01": the leading zero comes only from the XmlEnum text, so code
    ''' comparing against XML text must use the text form.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoPISPISAliqCST
        <XmlEnum("01")> Item01 = 1
        <XmlEnum("02")> Item02 = 2
    End Enum

    ''' <summary>
    ''' Codes 04 to 09 for the non-taxed PIS case. Their integers are 4 to 9.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoPISPISNTCST
        <XmlEnum("04")> Item04 = 4
        <XmlEnum("05")> Item05 = 5
        <XmlEnum("06")> Item06 = 6
        <XmlEnum("07")> Item07 = 7
        <XmlEnum("08")> Item08 = 8
        <XmlEnum("09")> Item09 = 9
    End Enum

    ''' <summary>
    ''' Codes 49 to 99 with gaps. Only the listed integers convert to writable members.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoPISPISOutrCST
        <XmlEnum("49")> Item49 = 49
        <XmlEnum("50")> Item50 = 50
        <XmlEnum("51")> Item51 = 51
        <XmlEnum("52")> Item52 = 52
        <XmlEnum("53")> Item53 = 53
        <XmlEnum("54")> Item54 = 54
        <XmlEnum("55")> Item55 = 55
        <XmlEnum("56")> Item56 = 56
        <XmlEnum("60")> Item60 = 60
        <XmlEnum("61")> Item61 = 61
        <XmlEnum("62")> Item62 = 62
        <XmlEnum("63")> Item63 = 63
        <XmlEnum("64")> Item64 = 64
        <XmlEnum("65")> Item65 = 65
        <XmlEnum("66")> Item66 = 66
        <XmlEnum("67")> Item67 = 67
        <XmlEnum("70")> Item70 = 70
        <XmlEnum("71")> Item71 = 71
        <XmlEnum("72")> Item72 = 72
        <XmlEnum("73")> Item73 = 73
        <XmlEnum("74")> Item74 = 74
        <XmlEnum("75")> Item75 = 75
        <XmlEnum("98")> Item98 = 98
        <XmlEnum("99")> Item99 = 99
    End Enum

    ''' <summary>
    ''' A single member valued 3, written as "03".
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoPISPISQtdeCST
        <XmlEnum("03")> Item03 = 3
    End Enum

    ''' <summary>
    ''' Mirrors the PIS Aliq CST: values 1 and 2, written as "01" and "02".
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoCOFINSCOFINSAliqCST
        <XmlEnum("01")> Item01 = 1
        <XmlEnum("02")> Item02 = 2
    End Enum

    ''' <summary>
    ''' The same six non-taxed codes as PIS, in a separate type for the COFINS group.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoCOFINSCOFINSNTCST
        <XmlEnum("04")> Item04 = 4
        <XmlEnum("05")> Item05 = 5
        <XmlEnum("06")> Item06 = 6
        <XmlEnum("07")> Item07 = 7
        <XmlEnum("08")> Item08 = 8
        <XmlEnum("09")> Item09 = 9
    End Enum

    ''' <summary>
    ''' The same code list as the PIS Outr CST. The types are distinct, so converting between them
    ''' needs a cast through Integer.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoCOFINSCOFINSOutrCST
        <XmlEnum("49")> Item49 = 49
        <XmlEnum("50")> Item50 = 50
        <XmlEnum("51")> Item51 = 51
        <XmlEnum("52")> Item52 = 52
        <XmlEnum("53")> Item53 = 53
        <XmlEnum("54")> Item54 = 54
        <XmlEnum("55")> Item55 = 55
        <XmlEnum("56")> Item56 = 56
        <XmlEnum("60")> Item60 = 60
        <XmlEnum("61")> Item61 = 61
        <XmlEnum("62")> Item62 = 62
        <XmlEnum("63")> Item63 = 63
        <XmlEnum("64")> Item64 = 64
        <XmlEnum("65")> Item65 = 65
        <XmlEnum("66")> Item66 = 66
        <XmlEnum("67")> Item67 = 67
        <XmlEnum("70")> Item70 = 70
        <XmlEnum("71")> Item71 = 71
        <XmlEnum("72")> Item72 = 72
        <XmlEnum("73")> Item73 = 73
        <XmlEnum("74")> Item74 = 74
        <XmlEnum("75")> Item75 = 75
        <XmlEnum("98")> Item98 = 98
        <XmlEnum("99")> Item99 = 99
    End Enum

    ''' <summary>
    ''' A single member valued 3, written as "03". It must be assigned before the COFINSQtde group
    ''' is written.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum TNFeInfNFeDetImpostoCOFINSCOFINSQtdeCST
        <XmlEnum("03")> Item03 = 3
    End Enum

End Namespace
