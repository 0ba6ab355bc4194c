' The Invoicy layout's types that the envelope classes beside this file name (xsd style), with the members the part uses.
Imports System.Xml.Serialization

Namespace Invoicy

    ''' <summary>
    ''' Serializable is not consulted by XmlSerializer; XmlType(AnonymousType:=True) gives the type
    ''' no schema name of its own, so its element name always comes from the property that holds it.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Class EnvioCobr
        Public Property fat As EnvioCobrFat
        ''' <summary>
        ''' XmlArray and XmlArrayItem write one &lt;dup&gt; wrapper with a &lt;dupItem&gt; child per
        ''' entry; a Nothing array writes no &lt;dup&gt; at all, while an empty array writes an
        ''' empty one.
        ''' </summary>
        <XmlArray("dup"), XmlArrayItem("dupItem")> Public Property dup As EnvioCobrDupDupItem()
    End Class

    ''' <summary>
    ''' Of the five Specified flags only pCOFINSSpecified starts True, so a new instance writes
    ''' CST_cofins and pCOFINS and leaves the base, quantity, unit rate and vCOFINS out until their
    ''' flags are set.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Class EnvioDetItemImpostoCOFINS
        ''' <summary>
        ''' CST_cofins has no Specified flag and its enum has no member for 0, so it must be
        ''' assigned before serializing; left at its default it names no member and XmlSerializer
        ''' throws.
        ''' </summary>
        Public Property CST_cofins As EnvioDetItemImpostoCOFINSCST_cofins
        Public Property vBC_cofins As Decimal
        <XmlIgnore()> Public Property vBC_cofinsSpecified As Boolean
        Public Property pCOFINS As Decimal
        <XmlIgnore()> Public Property pCOFINSSpecified As Boolean = True
        Public Property qBCProd_cofins As Decimal
        <XmlIgnore()> Public Property qBCProd_cofinsSpecified As Boolean
        Public Property vAliqProd_cofins As Decimal
        <XmlIgnore()> Public Property vAliqProd_cofinsSpecified As Boolean
        Public Property vCOFINS As Decimal
        <XmlIgnore()> Public Property vCOFINSSpecified As Boolean
    End Class

    ''' <summary>
    ''' No members: a non-Nothing instance serializes as an empty element, and its children are
    ''' skipped when reading.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Class EnvioDetItemImpostoCOFINSST
    End Class

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Class EnvioDetItemImpostoDevol
        ''' <summary>
        ''' Neither value has a flag: pDevol is always written, 0 when unset, while IPIDevol is left
        ''' out only while Nothing.
        ''' </summary>
        Public Property pDevol As Decimal
        Public Property IPIDevol As EnvioDetItemImpostoDevolIPIDevol
    End Class

    ' The flags of the values this part always filled start True, so its notes keep them; 058 sets each from its value.
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Class EnvioDetItemImpostoICMS
        ''' <summary>
        ''' orig is text, so Nothing omits the element and an empty string writes an empty element.
        ''' </summary>
        Public Property orig As String
        ''' <summary>
        ''' CST has no flag and is always written; an unset field holds 0, which the enum writes as
        ''' "00".
        ''' </summary>
        Public Property CST As EnvioDetItemImpostoICMSCST
        Public Property modBC As EnvioDetItemImpostoICMSModBC
        ''' <summary>
        ''' modBCSpecified starts False while modBCSTSpecified starts True, so a new instance omits
        ''' modBC but writes modBCST as "0" until that flag is cleared.
        ''' </summary>
        <XmlIgnore()> Public Property modBCSpecified As Boolean
        Public Property vBC As Decimal
        <XmlIgnore()> Public Property vBCSpecified As Boolean = True
        Public Property pRedBC As Decimal
        <XmlIgnore()> Public Property pRedBCSpecified As Boolean = True
        Public Property pICMS As Decimal
        <XmlIgnore()> Public Property pICMSSpecified As Boolean = True
        Public Property vICMS_icms As Decimal
        <XmlIgnore()> Public Property vICMS_icmsSpecified As Boolean = True
        Public Property pFCP As Decimal
        <XmlIgnore()> Public Property pFCPSpecified As Boolean = True
        Public Property vFCP As Decimal
        <XmlIgnore()> Public Property vFCPSpecified As Boolean = True
        Public Property modBCST As EnvioDetItemImpostoICMSModBCST
        <XmlIgnore()> Public Property modBCSTSpecified As Boolean = True
        Public Property pMVAST As Decimal
        <XmlIgnore()> Public Property pMVASTSpecified As Boolean = True
        Public Property pRedBCST As Decimal
        <XmlIgnore()> Public Property pRedBCSTSpecified As Boolean = True
        Public Property vBCST As Decimal
        <XmlIgnore()> Public Property vBCSTSpecified As Boolean = True
        Public Property pICMSST As Decimal
        <XmlIgnore()> Public Property pICMSSTSpecified As Boolean = True
        Public Property vICMSST_icms As Decimal
        <XmlIgnore()> Public Property vICMSST_icmsSpecified As Boolean = True
        Public Property vBCFCPST As Decimal
        <XmlIgnore()> Public Property vBCFCPSTSpecified As Boolean = True
        Public Property pFCPST As Decimal
        <XmlIgnore()> Public Property pFCPSTSpecified As Boolean = True
        Public Property vFCPST As Decimal
        <XmlIgnore()> Public Property vFCPSTSpecified As Boolean = True
        ''' <summary>
        ''' vBCSTRet has no flag and is written on every serialization, as 0 when nothing set it.
        ''' </summary>
        Public Property vBCSTRet As Decimal
        Public Property vICMSDeson As Decimal
        <XmlIgnore()> Public Property vICMSDesonSpecified As Boolean = True
        Public Property motDesICMS As EnvioDetItemImpostoICMSMotDesICMS
        ''' <summary>
        ''' motDesICMSSpecified starts False though vICMSDesonSpecified starts True, so a new
        ''' instance writes vICMSDeson as 0 with no reason beside it; its enum has no 0 member, so
        ''' setting the flag without a listed value makes the write throw.
        ''' </summary>
        <XmlIgnore()> Public Property motDesICMSSpecified As Boolean
        Public Property pCredSN As Decimal
        <XmlIgnore()> Public Property pCredSNSpecified As Boolean = True
        Public Property vCredICMSSN As Decimal
        <XmlIgnore()> Public Property vCredICMSSNSpecified As Boolean = True
        Public Property vBCFCP As Decimal
        ''' <summary>
        ''' From here to GerarICMSST every flag starts False, so these values appear only when the
        ''' caller sets both the value and its flag.
        ''' </summary>
        <XmlIgnore()> Public Property vBCFCPSpecified As Boolean
        Public Property vICMSOp As Decimal
        <XmlIgnore()> Public Property vICMSOpSpecified As Boolean
        Public Property pDif As Decimal
        <XmlIgnore()> Public Property pDifSpecified As Boolean
        Public Property vICMSDif As Decimal
        <XmlIgnore()> Public Property vICMSDifSpecified As Boolean
        Public Property pRedBCEfet As Decimal
        <XmlIgnore()> Public Property pRedBCEfetSpecified As Boolean
        Public Property vBCEfet As Decimal
        <XmlIgnore()> Public Property vBCEfetSpecified As Boolean
        Public Property pICMSEfet As Decimal
        <XmlIgnore()> Public Property pICMSEfetSpecified As Boolean
        Public Property vICMSEfet As Decimal
        <XmlIgnore()> Public Property vICMSEfetSpecified As Boolean
        Public Property vICMSSubstituto As Decimal
        <XmlIgnore()> Public Property vICMSSubstitutoSpecified As Boolean
        Public Property pST As Decimal
        <XmlIgnore()> Public Property pSTSpecified As Boolean
        Public Property vBCFCPSTRet As Decimal
        <XmlIgnore()> Public Property vBCFCPSTRetSpecified As Boolean
        Public Property pFCPSTRet As Decimal
        <XmlIgnore()> Public Property pFCPSTRetSpecified As Boolean
        Public Property vFCPSTRet As Decimal
        <XmlIgnore()> Public Property vFCPSTRetSpecified As Boolean
        Public Property pBCOp As Decimal
        <XmlIgnore()> Public Property pBCOpSpecified As Boolean
        ''' <summary>
        ''' The enum has one member, _0, written "0", which is also the unset value; setting
        ''' GerarICMSSTSpecified alone is enough to write "0".
        ''' </summary>
        Public Property GerarICMSST As EnvioDetItemImpostoICMSGerarICMSST
        <XmlIgnore()> Public Property GerarICMSSTSpecified As Boolean
    End Class

    ''' <summary>
    ''' The eight values up to vICMSUFRemet have no flags and are written every time, zeros
    ''' included; only vBCFCPUFDest waits on a flag that starts False.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Class EnvioDetItemImpostoICMSUFDest
        Public Property vBCUFDest As Decimal
        Public Property pFCPUFDest As Decimal
        Public Property pICMSUFDest As Decimal
        Public Property pICMSInter As Decimal
        Public Property pICMSInterPart As Decimal
        Public Property vFCPUFDest As Decimal
        Public Property vICMSUFDest As Decimal
        Public Property vICMSUFRemet As Decimal
        Public Property vBCFCPUFDest As Decimal
        <XmlIgnore()> Public Property vBCFCPUFDestSpecified As Boolean
    End Class

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Class EnvioDetItemImpostoII
    End Class

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Class EnvioDetItemImpostoIPI
        ''' <summary>
        ''' CSTIPI is left out while Nothing; inside it CST_IPI has no flag and is always written,
        ''' and its Item00 member makes an unset code serialize as "00".
        ''' </summary>
        Public Property CSTIPI As EnvioDetItemImpostoIPICSTIPI
    End Class

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Class EnvioDetItemImpostoISSQN
    End Class

    ''' <summary>
    ''' Laid out like the COFINS class with _pis names: only pPISSpecified starts True, and CST_pis,
    ''' whose enum has no 0 member, must be set before writing.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Class EnvioDetItemImpostoPIS
        Public Property CST_pis As EnvioDetItemImpostoPISCST_pis
        Public Property vBC_pis As Decimal
        <XmlIgnore()> Public Property vBC_pisSpecified As Boolean
        Public Property pPIS As Decimal
        <XmlIgnore()> Public Property pPISSpecified As Boolean = True
        Public Property qBCprod_pis As Decimal
        <XmlIgnore()> Public Property qBCprod_pisSpecified As Boolean
        Public Property vAliqProd_pis As Decimal
        <XmlIgnore()> Public Property vAliqProd_pisSpecified As Boolean
        Public Property vPIS As Decimal
        <XmlIgnore()> Public Property vPISSpecified As Boolean
    End Class

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Class EnvioDetItemImpostoPISST
    End Class

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Class EnvioDetItemProdArma
    End Class

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Class EnvioDetItemProdDetExportItem
    End Class

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Class EnvioDetItemProdMed
        ''' <summary>
        ''' The array is written as one &lt;med&gt; wrapper with a &lt;medItem&gt; per entry, so the
        ''' property name itself never appears as an element.
        ''' </summary>
        <XmlArray("med"), XmlArrayItem("medItem")> Public Property medItem As EnvioDetItemProdMedMedItem()
    End Class

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Class EnvioDetItemProdRastroRastroItem
        ''' <summary>
        ''' nLote and cAgreg are omitted while Nothing; qLote, dFab and dVal have no flags and are
        ''' written on every serialization.
        ''' </summary>
        Public Property nLote As String
        Public Property qLote As Decimal
        ''' <summary>
        ''' DataType "date" writes only the date part as yyyy-MM-dd and drops the time; an unset
        ''' Date writes 0001-01-01.
        ''' </summary>
        <XmlElement(DataType:="date")> Public Property dFab As Date
        <XmlElement(DataType:="date")> Public Property dVal As Date
        Public Property cAgreg As String
    End Class

    ''' <summary>
    ''' Every field is text, so the caller formats the times, offsets, coordinates and hash exactly
    ''' as the XML needs them; fields left Nothing are omitted.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Class EnvioEventoEventoEveInfEvedetComprovanteEntrega
        Public Property nProtCE As String
        Public Property tpAutor As String
        Public Property dhEntrega As String
        Public Property fusoEntrega As String
        Public Property nDoc As String
        Public Property xNome As String
        Public Property latitude As String
        Public Property longitude As String
        Public Property hashEntrega As String
        Public Property dhHashEntrega As String
        Public Property fusoHashEntrega As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Class EnvioInfAdic
        ''' <summary>
        ''' Both are text and appear only when not Nothing; an empty string still writes an empty
        ''' element.
        ''' </summary>
        Public Property infAdFisco As String
        Public Property infCpl As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Class EnvioInfIntermed
        Public Property CNPJ_int As String
        Public Property idCadIntTran As String
    End Class

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Class EnvioInfSuplem
    End Class

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Class EnvioParametros
    End Class

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Class EnvioTotal
        ''' <summary>
        ''' Only ICMStot is mapped, and it is omitted while Nothing.
        ''' </summary>
        Public Property ICMStot As EnvioTotalICMStot
    End Class

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Class EnvioTranspVolItemLacresItem
        Public Property nLacre As String
    End Class

    ''' <summary>
    ''' Each member's value equals its written text, so converting the integer 35 gives Item35,
    ''' written "35". No member has value 0, so an unassigned field cannot be written, and a number
    ''' missing from the list, such as 18, makes XmlSerializer throw.
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioIdeCUF
        <XmlEnum("11")> Item11 = 11
        <XmlEnum("12")> Item12 = 12
        <XmlEnum("13")> Item13 = 13
        <XmlEnum("14")> Item14 = 14
        <XmlEnum("15")> Item15 = 15
        <XmlEnum("16")> Item16 = 16
        <XmlEnum("17")> Item17 = 17
        <XmlEnum("21")> Item21 = 21
        <XmlEnum("22")> Item22 = 22
        <XmlEnum("23")> Item23 = 23
        <XmlEnum("24")> Item24 = 24
        <XmlEnum("25")> Item25 = 25
        <XmlEnum("26")> Item26 = 26
        <XmlEnum("27")> Item27 = 27
        <XmlEnum("28")> Item28 = 28
        <XmlEnum("29")> Item29 = 29
        <XmlEnum("31")> Item31 = 31
        <XmlEnum("32")> Item32 = 32
        <XmlEnum("33")> Item33 = 33
        <XmlEnum("35")> Item35 = 35
        <XmlEnum("41")> Item41 = 41
        <XmlEnum("42")> Item42 = 42
        <XmlEnum("43")> Item43 = 43
        <XmlEnum("50")> Item50 = 50
        <XmlEnum("51")> Item51 = 51
        <XmlEnum("52")> Item52 = 52
        <XmlEnum("53")> Item53 = 53
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioIdeMod
        ''' <summary>
        ''' Only two members and neither is 0, so a field of this type must be set before the note
        ''' is written.
        ''' </summary>
        <XmlEnum("55")> Item55 = 55
        <XmlEnum("65")> Item65 = 65
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioIdeTpNf
        ''' <summary>
        ''' Entrada and Saida are written "0" and "1"; an unset field is Entrada.
        ''' </summary>
        <XmlEnum("0")> Entrada = 0
        <XmlEnum("1")> Saida = 1
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioIdeIdDest
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioIdeIndFinal
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioIdeIndPres
        ''' <summary>
        ''' Values run 0 to 5 and then 9; 6, 7 or 8 has no member and cannot be written.
        ''' </summary>
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
        <XmlEnum("4")> Item4 = 4
        <XmlEnum("5")> Item5 = 5
        <XmlEnum("9")> Item9 = 9
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioIdeIndIntermed
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioIdeTpImp
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
        <XmlEnum("4")> Item4 = 4
        <XmlEnum("5")> Item5 = 5
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioIdeTpEmis
        ''' <summary>
        ''' Values 1 to 7 and 9 exist, 8 does not, and there is no 0 member for an unset field.
        ''' </summary>
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
        <XmlEnum("4")> Item4 = 4
        <XmlEnum("5")> Item5 = 5
        <XmlEnum("6")> Item6 = 6
        <XmlEnum("7")> Item7 = 7
        <XmlEnum("9")> Item9 = 9
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioIdeTpAmb
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioIdeFinNFe
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
        <XmlEnum("4")> Item4 = 4
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioEmitCRT
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
        <XmlEnum("4")> Item4 = 4
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioDestIndIEDest
        ''' <summary>
        ''' Only 1, 2 and 9 are members; no 0, and nothing from 3 to 8.
        ''' </summary>
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("9")> Item9 = 9
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioTranspModFrete
        ''' <summary>
        ''' Values 0 to 4 and 9; the default 0 is Item0, so an unset field writes "0".
        ''' </summary>
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
        <XmlEnum("4")> Item4 = 4
        <XmlEnum("9")> Item9 = 9
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioPagItemTPag
        ''' <summary>
        ''' XmlEnum supplies the leading zero: Item05 has value 5 but is written "05". Values 6 to
        ''' 9, 14, 21 to 89, 91 to 98 and 0 have no member.
        ''' </summary>
        <XmlEnum("01")> Item01 = 1
        <XmlEnum("02")> Item02 = 2
        <XmlEnum("03")> Item03 = 3
        <XmlEnum("04")> Item04 = 4
        <XmlEnum("05")> Item05 = 5
        <XmlEnum("10")> Item10 = 10
        <XmlEnum("11")> Item11 = 11
        <XmlEnum("12")> Item12 = 12
        <XmlEnum("13")> Item13 = 13
        <XmlEnum("15")> Item15 = 15
        <XmlEnum("16")> Item16 = 16
        <XmlEnum("17")> Item17 = 17
        <XmlEnum("18")> Item18 = 18
        <XmlEnum("19")> Item19 = 19
        <XmlEnum("20")> Item20 = 20
        <XmlEnum("90")> Item90 = 90
        <XmlEnum("99")> Item99 = 99
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioPagItemIndPag_pag
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioPagItemCardTBand
        ''' <summary>
        ''' Same padding as the payment type: value 9 is written "09", and 10 to 98 have no member.
        ''' </summary>
        <XmlEnum("01")> Item01 = 1
        <XmlEnum("02")> Item02 = 2
        <XmlEnum("03")> Item03 = 3
        <XmlEnum("04")> Item04 = 4
        <XmlEnum("05")> Item05 = 5
        <XmlEnum("06")> Item06 = 6
        <XmlEnum("07")> Item07 = 7
        <XmlEnum("08")> Item08 = 8
        <XmlEnum("09")> Item09 = 9
        <XmlEnum("99")> Item99 = 99
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioDetItemProdDProd
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioDetItemProdIndTot
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioDetItemProdIndEscala
        ''' <summary>
        ''' No XmlEnum here, so the member names are the text: S is value 0 and N value 1, and an
        ''' unset field writes "S".
        ''' </summary>
        S
        N
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioDetItemProdNTipoItem
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioTotalISSQNtotCRegTrib
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
        <XmlEnum("4")> Item4 = 4
        <XmlEnum("5")> Item5 = 5
        <XmlEnum("6")> Item6 = 6
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioIdeNFRefItemMod_refNFE
        ''' <summary>
        ''' Item01 and Item02 are written "01" and "02"; no member has value 0.
        ''' </summary>
        <XmlEnum("01")> Item01 = 1
        <XmlEnum("02")> Item02 = 2
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioIdeNFRefItemCUF_refNFE
        ''' <summary>
        ''' Same members and values as EnvioIdeCUF but a distinct type, so a value moves from one to
        ''' the other only by converting through its integer.
        ''' </summary>
        <XmlEnum("11")> Item11 = 11
        <XmlEnum("12")> Item12 = 12
        <XmlEnum("13")> Item13 = 13
        <XmlEnum("14")> Item14 = 14
        <XmlEnum("15")> Item15 = 15
        <XmlEnum("16")> Item16 = 16
        <XmlEnum("17")> Item17 = 17
        <XmlEnum("21")> Item21 = 21
        <XmlEnum("22")> Item22 = 22
        <XmlEnum("23")> Item23 = 23
        <XmlEnum("24")> Item24 = 24
        <XmlEnum("25")> Item25 = 25
        <XmlEnum("26")> Item26 = 26
        <XmlEnum("27")> Item27 = 27
        <XmlEnum("28")> Item28 = 28
        <XmlEnum("29")> Item29 = 29
        <XmlEnum("31")> Item31 = 31
        <XmlEnum("32")> Item32 = 32
        <XmlEnum("33")> Item33 = 33
        <XmlEnum("35")> Item35 = 35
        <XmlEnum("41")> Item41 = 41
        <XmlEnum("42")> Item42 = 42
        <XmlEnum("43")> Item43 = 43
        <XmlEnum("50")> Item50 = 50
        <XmlEnum("51")> Item51 = 51
        <XmlEnum("52")> Item52 = 52
        <XmlEnum("53")> Item53 = 53
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioIdeNFRefItemMod_refECF
        ''' <summary>
        ''' Members carry no explicit values, so Item2B, Item2C and Item2D are 0, 1 and 2 and an
        ''' unset field writes "2B"; the text comes only from XmlEnum.
        ''' </summary>
        <XmlEnum("2B")> Item2B
        <XmlEnum("2C")> Item2C
        <XmlEnum("2D")> Item2D
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioDetItemProdDetDIItemTpViaTransp
        ''' <summary>
        ''' Values 1 to 12 are written without padding, so value 1 is "1" and value 10 is "10".
        ''' </summary>
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
        <XmlEnum("4")> Item4 = 4
        <XmlEnum("5")> Item5 = 5
        <XmlEnum("6")> Item6 = 6
        <XmlEnum("7")> Item7 = 7
        <XmlEnum("8")> Item8 = 8
        <XmlEnum("9")> Item9 = 9
        <XmlEnum("10")> Item10 = 10
        <XmlEnum("11")> Item11 = 11
        <XmlEnum("12")> Item12 = 12
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioDetItemProdDetDIItemTpIntermedio
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioDetItemProdVeicProdTpOp
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioDetItemProdVeicProdCondVeic
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioDetItemProdVeicProdTpRest
        ''' <summary>
        ''' Values 0 to 4 and 9; the default 0 writes "0".
        ''' </summary>
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
        <XmlEnum("4")> Item4 = 4
        <XmlEnum("9")> Item9 = 9
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioDetItemProdVeicProdVIN
        ''' <summary>
        ''' Names are the text, as in IndEscala: R is value 0, so an unset field writes "R".
        ''' </summary>
        R
        N
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioDetItemProdArmaArmaItemTpArma
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum ItemChoiceType
        ''' <summary>
        ''' Each ItemChoiceType enum names alternative sibling elements; as the identifier of an
        ''' XmlChoiceIdentifier member, the member chosen sets the element name the shared value is
        ''' written under, e.g. CPF_emit puts it in &lt;CPF_emit&gt;.
        ''' </summary>
        CNPJ_emit
        CPF_emit
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum ItemChoiceType1
        CNPJ_dest
        CPF_dest
        ''' <summary>
        ''' Three alternatives here, with idEstrangeiro beside the two document kinds.
        ''' </summary>
        idEstrangeiro
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum ItemChoiceType2
        CNPJ_ret
        CPF_ret
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum ItemChoiceType3
        CNPJ_entr
        CPF_entr
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum ItemChoiceType4
        CNPJ_aut
        CPF_aut
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum ItemChoiceType5
        ''' <summary>
        ''' balsa and vagao are element names themselves; their values 0 and 1 matter only in code.
        ''' </summary>
        balsa
        vagao
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum ItemChoiceType6
        CNPJ_transp
        CPF_transp
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioEmitEnderEmitUF
        ''' <summary>
        ''' The 27 two-letter codes, written as their member names; AC has value 0, so an unset
        ''' field writes "AC" instead of failing.
        ''' </summary>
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
        ''' The brackets only escape the VB keyword To; the member's name, and so its written text,
        ''' is TO.
        ''' </summary>
        [TO]
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioRetiradaUF_ret
        ''' <summary>
        ''' Same 27 members in the same order as EnvioEmitEnderEmitUF, so the integer values line up
        ''' and converting through Integer maps one to the other.
        ''' </summary>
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
        [TO]
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioEntregaUF_entr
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
        [TO]
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioDetItemProdCombUFcons
        ''' <summary>
        ''' Again the same 27 members and values, so the conversion through Integer works with this
        ''' type too.
        ''' </summary>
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
        [TO]
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioDetItemProdDetDIItemUFDesemb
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
        [TO]
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioDetItemProdDetDIItemUFTerceiro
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
        [TO]
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioExportaUFEmbarq
        ''' <summary>
        ''' The last of the 27-member lists; it has no EX member.
        ''' </summary>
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
        [TO]
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioDestEnderDestUF_dest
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
        [TO]
        ''' <summary>
        ''' EX, value 27, exists only in this enum and the three after it; converting it into one of
        ''' the 27-member enums gives a value with no member, which cannot be written.
        ''' </summary>
        EX
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioTranspTransportaUF_transp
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
        [TO]
        EX
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioTranspVeicTranspUF_veictransp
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
        [TO]
        EX
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioTranspReboqueItemUF_rebtransp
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
        [TO]
        EX
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioTranspRetTranspCFOP_transp
        ''' <summary>
        ''' Each value equals its four-digit text; there are 23 members, none for 0, and a code
        ''' between them such as 5358 has no member.
        ''' </summary>
        <XmlEnum("5351")> Item5351 = 5351
        <XmlEnum("5352")> Item5352 = 5352
        <XmlEnum("5353")> Item5353 = 5353
        <XmlEnum("5354")> Item5354 = 5354
        <XmlEnum("5355")> Item5355 = 5355
        <XmlEnum("5356")> Item5356 = 5356
        <XmlEnum("5357")> Item5357 = 5357
        <XmlEnum("5359")> Item5359 = 5359
        <XmlEnum("5360")> Item5360 = 5360
        <XmlEnum("5931")> Item5931 = 5931
        <XmlEnum("5932")> Item5932 = 5932
        <XmlEnum("6351")> Item6351 = 6351
        <XmlEnum("6352")> Item6352 = 6352
        <XmlEnum("6353")> Item6353 = 6353
        <XmlEnum("6354")> Item6354 = 6354
        <XmlEnum("6355")> Item6355 = 6355
        <XmlEnum("6356")> Item6356 = 6356
        <XmlEnum("6357")> Item6357 = 6357
        <XmlEnum("6359")> Item6359 = 6359
        <XmlEnum("6360")> Item6360 = 6360
        <XmlEnum("6931")> Item6931 = 6931
        <XmlEnum("6932")> Item6932 = 6932
        <XmlEnum("7358")> Item7358 = 7358
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Class EnvioCobrDupDupItem
        ''' <summary>
        ''' nDup is omitted while Nothing; vDup has no flag and is always written.
        ''' </summary>
        Public Property nDup As String
        ''' <summary>
        ''' dVenc reaches the XML only when dVencSpecified is True, and then as a bare yyyy-MM-dd
        ''' date.
        ''' </summary>
        <XmlElement(DataType:="date")> Public Property dVenc As Date
        <XmlIgnore()> Public Property dVencSpecified As Boolean
        Public Property vDup As Decimal
    End Class

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Class EnvioDetItemImpostoIPICSTIPI
        ''' <summary>
        ''' Only CST_IPI lacks a flag; the five values after it all start False and are written only
        ''' once flagged.
        ''' </summary>
        Public Property CST_IPI As EnvioDetItemImpostoIPICSTIPICST_IPI
        Public Property vBC_IPI As Decimal
        <XmlIgnore()> Public Property vBC_IPISpecified As Boolean
        Public Property pIPI As Decimal
        <XmlIgnore()> Public Property pIPISpecified As Boolean
        Public Property qUnid_IPI As Decimal
        <XmlIgnore()> Public Property qUnid_IPISpecified As Boolean
        Public Property vUnid_IPI As Decimal
        <XmlIgnore()> Public Property vUnid_IPISpecified As Boolean
        Public Property vIPI As Decimal
        <XmlIgnore()> Public Property vIPISpecified As Boolean
    End Class

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Class EnvioDetItemImpostoDevolIPIDevol
        ''' <summary>
        ''' Always written, 0 when unset, whenever the IPIDevol element itself is present.
        ''' </summary>
        Public Property vIPIDevol As Decimal
    End Class

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioDetItemImpostoICMSCST
        ''' <summary>
        ''' Values equal the numbers in the text except Item00, which is 0 written as "00";
        ''' two-digit and three-digit codes share this enum, so 102 serializes as "102".
        ''' </summary>
        <XmlEnum("00")> Item00 = 0
        <XmlEnum("10")> Item10 = 10
        <XmlEnum("20")> Item20 = 20
        <XmlEnum("30")> Item30 = 30
        <XmlEnum("40")> Item40 = 40
        <XmlEnum("41")> Item41 = 41
        <XmlEnum("50")> Item50 = 50
        <XmlEnum("51")> Item51 = 51
        <XmlEnum("60")> Item60 = 60
        <XmlEnum("70")> Item70 = 70
        <XmlEnum("90")> Item90 = 90
        <XmlEnum("101")> Item101 = 101
        <XmlEnum("102")> Item102 = 102
        <XmlEnum("103")> Item103 = 103
        <XmlEnum("201")> Item201 = 201
        <XmlEnum("202")> Item202 = 202
        <XmlEnum("203")> Item203 = 203
        <XmlEnum("300")> Item300 = 300
        <XmlEnum("400")> Item400 = 400
        <XmlEnum("500")> Item500 = 500
        <XmlEnum("900")> Item900 = 900
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioDetItemImpostoICMSModBC
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
    End Enum

    ''' <summary>
    ''' The underscore only makes 0 a legal member name; the text written is "0".
    ''' </summary>
    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioDetItemImpostoICMSGerarICMSST
        <XmlEnum("0")> _0 = 0
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioDetItemImpostoICMSModBCST
        ''' <summary>
        ''' Values 0 to 6, with the default 0 written "0".
        ''' </summary>
        <XmlEnum("0")> Item0 = 0
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("2")> Item2 = 2
        <XmlEnum("3")> Item3 = 3
        <XmlEnum("4")> Item4 = 4
        <XmlEnum("5")> Item5 = 5
        <XmlEnum("6")> Item6 = 6
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioDetItemImpostoICMSMotDesICMS
        ''' <summary>
        ''' No member for 0, 2, 13 to 15 or 17 to 89, so motDesICMSSpecified should stay False until
        ''' a listed value is assigned.
        ''' </summary>
        <XmlEnum("1")> Item1 = 1
        <XmlEnum("3")> Item3 = 3
        <XmlEnum("4")> Item4 = 4
        <XmlEnum("5")> Item5 = 5
        <XmlEnum("6")> Item6 = 6
        <XmlEnum("7")> Item7 = 7
        <XmlEnum("8")> Item8 = 8
        <XmlEnum("9")> Item9 = 9
        <XmlEnum("10")> Item10 = 10
        <XmlEnum("11")> Item11 = 11
        <XmlEnum("12")> Item12 = 12
        <XmlEnum("16")> Item16 = 16
        <XmlEnum("90")> Item90 = 90
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioDetItemImpostoIPICSTIPICST_IPI
        ''' <summary>
        ''' Two-digit text from XmlEnum; Item00 is the unset value, and 6 to 48 and 56 to 98 have no
        ''' member.
        ''' </summary>
        <XmlEnum("00")> Item00 = 0
        <XmlEnum("01")> Item01 = 1
        <XmlEnum("02")> Item02 = 2
        <XmlEnum("03")> Item03 = 3
        <XmlEnum("04")> Item04 = 4
        <XmlEnum("05")> Item05 = 5
        <XmlEnum("49")> Item49 = 49
        <XmlEnum("50")> Item50 = 50
        <XmlEnum("51")> Item51 = 51
        <XmlEnum("52")> Item52 = 52
        <XmlEnum("53")> Item53 = 53
        <XmlEnum("54")> Item54 = 54
        <XmlEnum("55")> Item55 = 55
        <XmlEnum("99")> Item99 = 99
    End Enum

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioDetItemImpostoPISCST_pis
        ''' <summary>
        ''' Values 1 to 9, 49 to 56, 60 to 67, 70 to 75, 98 and 99, each written with two digits, so
        ''' 1 is "01"; 0 has no member.
        ''' </summary>
        <XmlEnum("01")> Item01 = 1
        <XmlEnum("02")> Item02 = 2
        <XmlEnum("03")> Item03 = 3
        <XmlEnum("04")> Item04 = 4
        <XmlEnum("05")> Item05 = 5
        <XmlEnum("06")> Item06 = 6
        <XmlEnum("07")> Item07 = 7
        <XmlEnum("08")> Item08 = 8
        <XmlEnum("09")> Item09 = 9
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

    <Serializable(), XmlType(AnonymousType:=True)>
    Public Enum EnvioDetItemImpostoCOFINSCST_cofins
        ''' <summary>
        ''' Same members and values as the PIS code enum but a separate type; converting through
        ''' Integer carries a code from one to the other.
        ''' </summary>
        <XmlEnum("01")> Item01 = 1
        <XmlEnum("02")> Item02 = 2
        <XmlEnum("03")> Item03 = 3
        <XmlEnum("04")> Item04 = 4
        <XmlEnum("05")> Item05 = 5
        <XmlEnum("06")> Item06 = 6
        <XmlEnum("07")> Item07 = 7
        <XmlEnum("08")> Item08 = 8
        <XmlEnum("09")> Item09 = 9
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
End Namespace

' The document's events and service note, which the answers may carry and nothing reads.
<Serializable(), XmlType(AnonymousType:=True)>
Public Class DocumentoEventosItem
End Class

''' <summary>
''' Declared outside Namespace Invoicy like DocumentoEventosItem, so both sit in the project's root
''' namespace, unlike every type above them.
''' </summary>
<Serializable(), XmlType(AnonymousType:=True)>
Public Class DocumentoNFSe
End Class
