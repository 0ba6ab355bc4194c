' Holds the object model that XmlSerializer reads and writes for part of an envelope. EnvioIde is
' the identification block and carries a list of EnvioIdeNFRefItem references. EnvioEmit is the
' issuer and holds an EnvioEmitEnderEmit address, and EnvioDest is the recipient and holds an
' EnvioDestEnderDest address. Every class stores values in private fields behind pass-through
' properties, with no logic; the XML attributes on the properties decide element names, namespace
' form, optionality and which alternative element is written. A caller builds the tree top down,
' setting each optional value together with its Specified flag and each choice value together with
' its element-name enum, and hands the containing object to the serializer.
Imports System.Xml.Serialization

Namespace Invoicy
'''<remarks/>
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class EnvioIde

    ''' <summary>
    ''' Each private field backs exactly one property. XmlSerializer works only through the public
    ''' properties, while the Serializable attribute makes formatter-based serialization copy these
    ''' fields directly, so renaming a field changes that form but not the XML.
    ''' </summary>
    Private cNFField As String

    ''' <summary>
    ''' No Specified companion exists for this enum, so a cUF element is always written; if it is
    ''' never assigned it carries the enum type's default value.
    ''' </summary>
    Private cUFField As EnvioIdeCUF

    Private natOpField As String

    ''' <summary>
    ''' Pairs with modFieldSpecified below: the "mod" element appears in output only while that flag
    ''' is True.
    ''' </summary>
    Private modField As EnvioIdeMod

    Private modFieldSpecified As Boolean

    Private serieField As String

    Private nNFField As String

    ''' <summary>
    ''' Date fields without a Specified flag, such as this one, are always serialized, so an
    ''' unassigned dhEmi is written as Date's default value rather than left out.
    ''' </summary>
    Private dhEmiField As Date

    Private fusoHorarioField As String

    ''' <summary>
    ''' Optional, unlike dhEmi: it is written only when dhSaiEntFieldSpecified is True.
    ''' </summary>
    Private dhSaiEntField As Date

    Private dhSaiEntFieldSpecified As Boolean

    ''' <summary>
    ''' tpNf, idDest, indFinal and indPres all lack Specified flags, so each is always emitted;
    ''' indIntermed further down is the only enum in this block that can be left out.
    ''' </summary>
    Private tpNfField As EnvioIdeTpNf

    Private idDestField As EnvioIdeIdDest

    Private indFinalField As EnvioIdeIndFinal

    Private indPresField As EnvioIdeIndPres

    Private indIntermedField As EnvioIdeIndIntermed

    Private indIntermedFieldSpecified As Boolean

    Private cMunFgField As String

    Private tpImpField As EnvioIdeTpImp

    Private tpEmisField As EnvioIdeTpEmis

    Private tpAmbField As EnvioIdeTpAmb

    Private xJustField As String

    ''' <summary>
    ''' Optional in the same way as dhSaiEnt; paired with dhContFieldSpecified.
    ''' </summary>
    Private dhContField As Date

    Private dhContFieldSpecified As Boolean

    Private finNFeField As EnvioIdeFinNFe

    ''' <summary>
    ''' Backs EmailArquivos and NumeroPedido, whose element names come from the capitalized property
    ''' names, not from these field names.
    ''' </summary>
    Private emailArquivosField As String

    Private numeroPedidoField As String

    ''' <summary>
    ''' Nothing means no NFRef wrapper is written at all; see the NFRef property for the wrapper and
    ''' item layout.
    ''' </summary>
    Private nFRefField() As EnvioIdeNFRefItem

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
    Public Property cNF() As String
        Get
            ' Typed String although the schema type is nonNegativeInteger, so the text passes
            ' through unchanged; a value such as "00012345" keeps its leading zeros, which an
            ' Integer property would drop to 12345.
            Return Me.cNFField
        End Get
        Set(value As String)
            Me.cNFField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property cUF() As EnvioIdeCUF
        Get
            ' Element name is taken from the property name because the attribute gives none, so
            ' renaming this property renames the XML element.
            Return Me.cUFField
        End Get
        Set(value As EnvioIdeCUF)
            Me.cUFField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property natOp() As String
        Get
            ' A Nothing string is omitted from the output, while an empty string produces an empty
            ' natOp element.
            Return Me.natOpField
        End Get
        Set(value As String)
            Me.natOpField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property [mod]() As EnvioIdeMod
        Get
            ' Brackets are needed because Mod is a Visual Basic operator keyword; the XML element
            ' name is still "mod".
            Return Me.modField
        End Get
        Set(value As EnvioIdeMod)
            Me.modField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property modSpecified() As Boolean
        Get
            ' XmlIgnore keeps this flag from becoming an element. On writing, "mod" is emitted
            ' only when it is True; on reading, the serializer sets it True when "mod" is present.
            ' Setting mod while leaving this False silently drops the value.
            Return Me.modFieldSpecified
        End Get
        Set(value As Boolean)
            Me.modFieldSpecified = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
    Public Property serie() As String
        Get
            ' Same text-preserving nonNegativeInteger handling as cNF: the string is carried as
            ' given.
            Return Me.serieField
        End Get
        Set(value As String)
            Me.serieField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
    Public Property nNF() As String
        Get
            ' Kept as text for the same reason as cNF and serie, so zero-padded numbers round-trip
            ' exactly.
            Return Me.nNFField
        End Get
        Set(value As String)
            Me.nNFField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property dhEmi() As Date
        Get
            ' Written as an xs:dateTime; the Date's Kind decides the suffix, with Utc producing a
            ' Z, Local an offset, and Unspecified neither.
            Return Me.dhEmiField
        End Get
        Set(value As Date)
            Me.dhEmiField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property fusoHorario() As String
        Get
            ' Stored as free text; nothing in this class combines it with dhEmi, dhSaiEnt or
            ' dhCont.
            Return Me.fusoHorarioField
        End Get
        Set(value As String)
            Me.fusoHorarioField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property dhSaiEnt() As Date
        Get
            ' Serialized like dhEmi, but only when dhSaiEntSpecified is True.
            Return Me.dhSaiEntField
        End Get
        Set(value As Date)
            Me.dhSaiEntField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property dhSaiEntSpecified() As Boolean
        Get
            ' Must be set True alongside dhSaiEnt for the element to be written; after reading it
            ' shows whether the element was present.
            Return Me.dhSaiEntFieldSpecified
        End Get
        Set(value As Boolean)
            Me.dhSaiEntFieldSpecified = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property tpNf() As EnvioIdeTpNf
        Get
            ' Always written, since no Specified flag exists; the enum member's XML name becomes
            ' the element text.
            Return Me.tpNfField
        End Get
        Set(value As EnvioIdeTpNf)
            Me.tpNfField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property idDest() As EnvioIdeIdDest
        Get
            ' Always written; an unassigned value serializes as the enum's default member.
            Return Me.idDestField
        End Get
        Set(value As EnvioIdeIdDest)
            Me.idDestField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property indFinal() As EnvioIdeIndFinal
        Get
            ' Always written, like the other enums in this block that lack a flag.
            Return Me.indFinalField
        End Get
        Set(value As EnvioIdeIndFinal)
            Me.indFinalField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property indPres() As EnvioIdeIndPres
        Get
            ' Always written; there is no way to omit this element short of changing the class.
            Return Me.indPresField
        End Get
        Set(value As EnvioIdeIndPres)
            Me.indPresField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property indIntermed() As EnvioIdeIndIntermed
        Get
            ' Written only when indIntermedSpecified is True; the sole optional enum in this
            ' class.
            Return Me.indIntermedField
        End Get
        Set(value As EnvioIdeIndIntermed)
            Me.indIntermedField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property indIntermedSpecified() As Boolean
        Get
            ' Reading sets this True when indIntermed is present, so callers can tell a missing
            ' element from one carrying the default value.
            Return Me.indIntermedFieldSpecified
        End Get
        Set(value As Boolean)
            Me.indIntermedFieldSpecified = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
    Public Property cMunFg() As String
        Get
            ' Kept as text under the nonNegativeInteger type, so a zero-padded value round-trips
            ' unchanged.
            Return Me.cMunFgField
        End Get
        Set(value As String)
            Me.cMunFgField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property tpImp() As EnvioIdeTpImp
        Get
            ' No Specified flag, so this element is always emitted.
            Return Me.tpImpField
        End Get
        Set(value As EnvioIdeTpImp)
            Me.tpImpField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property tpEmis() As EnvioIdeTpEmis
        Get
            ' Always emitted; see tpAmb for the same rule.
            Return Me.tpEmisField
        End Get
        Set(value As EnvioIdeTpEmis)
            Me.tpEmisField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property tpAmb() As EnvioIdeTpAmb
        Get
            ' Always emitted with the enum member's XML name as text.
            Return Me.tpAmbField
        End Get
        Set(value As EnvioIdeTpAmb)
            Me.tpAmbField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property xJust() As String
        Get
            ' A Nothing value leaves the element out; there is no separate flag because reference
            ' types are simply omitted when Nothing.
            Return Me.xJustField
        End Get
        Set(value As String)
            Me.xJustField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property dhCont() As Date
        Get
            ' Serialized as xs:dateTime, but only while dhContSpecified is True.
            Return Me.dhContField
        End Get
        Set(value As Date)
            Me.dhContField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property dhContSpecified() As Boolean
        Get
            ' Needs to be True together with a dhCont value, otherwise the date is dropped from
            ' the output.
            Return Me.dhContFieldSpecified
        End Get
        Set(value As Boolean)
            Me.dhContFieldSpecified = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property finNFe() As EnvioIdeFinNFe
        Get
            ' Always written; no Specified flag exists for this enum.
            Return Me.finNFeField
        End Get
        Set(value As EnvioIdeFinNFe)
            Me.finNFeField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property EmailArquivos() As String
        Get
            ' The element is named "EmailArquivos", exactly as the property is cased, because the
            ' attribute gives no name.
            Return Me.emailArquivosField
        End Get
        Set(value As String)
            Me.emailArquivosField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property NumeroPedido() As String
        Get
            ' Element name "NumeroPedido" follows the property's casing; Nothing omits it.
            Return Me.numeroPedidoField
        End Get
        Set(value As String)
            Me.numeroPedidoField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
     System.Xml.Serialization.XmlArrayItemAttribute("NFRefItem", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)>
    Public Property NFRef() As EnvioIdeNFRefItem()
        Get
            ' Serializes as an NFRef wrapper holding one NFRefItem element per entry. Nothing
            ' omits the wrapper, while an empty array writes an empty NFRef element. With
            ' IsNullable False, no entry is ever written as xsi:nil. The getter hands out the
            ' stored array itself, so changes a caller makes to its entries are seen by this
            ' object.
            Return Me.nFRefField
        End Get
        Set(value As EnvioIdeNFRefItem())
            Me.nFRefField = value
        End Set
    End Property
End Class

'''<remarks/>
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class EnvioIdeNFRefItem

    ''' <summary>
    ''' One item can hold several kinds of reference: refNFe, the _refNFE group with AAMM, CNPJ and
    ''' CPF, IE_refNFP, RefCte and the _refECF group. Nothing here limits an item to one kind; every
    ''' non-Nothing string and every enum whose flag is True is written.
    ''' </summary>
    Private refNFeField As String

    ''' <summary>
    ''' Written only when cUF_refNFEFieldSpecified is True.
    ''' </summary>
    Private cUF_refNFEField As EnvioIdeNFRefItemCUF_refNFE

    Private cUF_refNFEFieldSpecified As Boolean

    ''' <summary>
    ''' Kept as text under the nonNegativeInteger type, so leading zeros survive.
    ''' </summary>
    Private aAMMField As String

    Private cNPJField As String

    Private cPFField As String

    ''' <summary>
    ''' Optional through mod_refNFEFieldSpecified, like mod in EnvioIde.
    ''' </summary>
    Private mod_refNFEField As EnvioIdeNFRefItemMod_refNFE

    Private mod_refNFEFieldSpecified As Boolean

    Private serie_refNFEField As String

    Private nNF_refNFEField As String

    Private iE_refNFPField As String

    Private refCteField As String

    ''' <summary>
    ''' Optional through mod_refECFFieldSpecified.
    ''' </summary>
    Private mod_refECFField As EnvioIdeNFRefItemMod_refECF

    Private mod_refECFFieldSpecified As Boolean

    Private nECF_refECFField As String

    Private nCOO_refECFField As String

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property refNFe() As String
        Get
            ' A plain string element; Nothing omits it.
            Return Me.refNFeField
        End Get
        Set(value As String)
            Me.refNFeField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property cUF_refNFE() As EnvioIdeNFRefItemCUF_refNFE
        Get
            ' Written only while cUF_refNFESpecified is True, so assigning this alone has no
            ' effect on the XML.
            Return Me.cUF_refNFEField
        End Get
        Set(value As EnvioIdeNFRefItemCUF_refNFE)
            Me.cUF_refNFEField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property cUF_refNFESpecified() As Boolean
        Get
            ' Set by the serializer on reading when cUF_refNFE was present; must be set by hand
            ' before writing.
            Return Me.cUF_refNFEFieldSpecified
        End Get
        Set(value As Boolean)
            Me.cUF_refNFEFieldSpecified = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
    Public Property AAMM() As String
        Get
            ' Carried as text, for example "0012" stays "0012" rather than becoming 12.
            Return Me.aAMMField
        End Get
        Set(value As String)
            Me.aAMMField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property CNPJ() As String
        Get
            ' Unlike EnvioEmit and EnvioDest, CNPJ and CPF here are two independent elements
            ' rather than one choice slot, so both are written if both are set.
            Return Me.cNPJField
        End Get
        Set(value As String)
            Me.cNPJField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property CPF() As String
        Get
            ' Independent of CNPJ; leaving this Nothing is what keeps the element out of the
            ' output.
            Return Me.cPFField
        End Get
        Set(value As String)
            Me.cPFField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property mod_refNFE() As EnvioIdeNFRefItemMod_refNFE
        Get
            ' Emitted only when mod_refNFESpecified is True.
            Return Me.mod_refNFEField
        End Get
        Set(value As EnvioIdeNFRefItemMod_refNFE)
            Me.mod_refNFEField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property mod_refNFESpecified() As Boolean
        Get
            ' Both on reading and writing, this flag mirrors whether the mod_refNFE element
            ' exists.
            Return Me.mod_refNFEFieldSpecified
        End Get
        Set(value As Boolean)
            Me.mod_refNFEFieldSpecified = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
    Public Property serie_refNFE() As String
        Get
            ' Text under a nonNegativeInteger schema type, preserving any zero padding.
            Return Me.serie_refNFEField
        End Get
        Set(value As String)
            Me.serie_refNFEField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
    Public Property nNF_refNFE() As String
        Get
            ' Same text handling as serie_refNFE.
            Return Me.nNF_refNFEField
        End Get
        Set(value As String)
            Me.nNF_refNFEField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property IE_refNFP() As String
        Get
            ' Plain string; Nothing omits it.
            Return Me.iE_refNFPField
        End Get
        Set(value As String)
            Me.iE_refNFPField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property RefCte() As String
        Get
            ' The element name is "RefCte", with this casing, because it comes from the property
            ' name.
            Return Me.refCteField
        End Get
        Set(value As String)
            Me.refCteField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property mod_refECF() As EnvioIdeNFRefItemMod_refECF
        Get
            ' Emitted only when mod_refECFSpecified is True.
            Return Me.mod_refECFField
        End Get
        Set(value As EnvioIdeNFRefItemMod_refECF)
            Me.mod_refECFField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property mod_refECFSpecified() As Boolean
        Get
            ' Must be set True together with mod_refECF for the value to reach the XML.
            Return Me.mod_refECFFieldSpecified
        End Get
        Set(value As Boolean)
            Me.mod_refECFFieldSpecified = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
    Public Property nECF_refECF() As String
        Get
            ' Text under the nonNegativeInteger schema type, kept exactly as given.
            Return Me.nECF_refECFField
        End Get
        Set(value As String)
            Me.nECF_refECFField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
    Public Property nCOO_refECF() As String
        Get
            ' Same text handling as nECF_refECF.
            Return Me.nCOO_refECFField
        End Get
        Set(value As String)
            Me.nCOO_refECFField = value
        End Set
    End Property
End Class

'''<remarks/>
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class EnvioEmit

    ''' <summary>
    ''' Holds the single value written under either CNPJ_emit or CPF_emit; itemElementNameField
    ''' decides which of the two names is used.
    ''' </summary>
    Private itemField As String

    ''' <summary>
    ''' Choice discriminator for itemField; it is never serialized itself.
    ''' </summary>
    Private itemElementNameField As ItemChoiceType

    Private xNomeField As String

    Private xFantField As String

    Private imField As String

    Private cNAEField As String

    Private ieField As String

    Private iESTField As String

    Private cRTField As EnvioEmitCRT

    Private enderEmitField As EnvioEmitEnderEmit

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("CNPJ_emit", GetType(String), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     System.Xml.Serialization.XmlElementAttribute("CPF_emit", GetType(String), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")> _
    Public Property Item() As String
        Get
            ' Both alternatives are String, so the type cannot choose the element;
            ' XmlChoiceIdentifier makes the serializer read ItemElementName to pick the name on
            ' writing and store the matched name there on reading. For example, Item "123" with
            ' the CPF_emit member selected is written as a CPF_emit element containing 123.
            Return Me.itemField
        End Get
        Set(value As String)
            Me.itemField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property ItemElementName() As ItemChoiceType
        Get
            ' If never assigned it holds the enum's default value, which then selects the element
            ' name, so set it every time Item is set.
            Return Me.itemElementNameField
        End Get
        Set(value As ItemChoiceType)
            Me.itemElementNameField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property xNome() As String
        Get
            ' A plain string element; Nothing omits it.
            Return Me.xNomeField
        End Get
        Set(value As String)
            Me.xNomeField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property xFant() As String
        Get
            Return Me.xFantField
        End Get
        Set(value As String)
            Me.xFantField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property IM() As String
        Get
            ' Written as "IM" after the property name; Nothing omits it.
            Return Me.imField
        End Get
        Set(value As String)
            Me.imField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property CNAE() As String
        Get
            Return Me.cNAEField
        End Get
        Set(value As String)
            Me.cNAEField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property IE() As String
        Get
            ' The element name "IE" comes from the property; the field is cased differently.
            Return Me.ieField
        End Get
        Set(value As String)
            Me.ieField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property IEST() As String
        Get
            Return Me.iESTField
        End Get
        Set(value As String)
            Me.iESTField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property CRT() As EnvioEmitCRT
        Get
            ' Always written, since no Specified flag exists for this enum.
            Return Me.cRTField
        End Get
        Set(value As EnvioEmitCRT)
            Me.cRTField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property enderEmit() As EnvioEmitEnderEmit
        Get
            ' Nothing omits the whole address; otherwise it nests as an enderEmit element with the
            ' EnvioEmitEnderEmit children inside.
            Return Me.enderEmitField
        End Get
        Set(value As EnvioEmitEnderEmit)
            Me.enderEmitField = value
        End Set
    End Property
End Class

'''<remarks/>
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class EnvioEmitEnderEmit

    ''' <summary>
    ''' All members are strings except UF; each string element is omitted when Nothing and written
    ''' empty when set to an empty string.
    ''' </summary>
    Private xLgrField As String

    Private nroField As String

    Private xCplField As String

    Private xBairroField As String

    Private cMunField As String

    Private xMunField As String

    ''' <summary>
    ''' The only enum in the address; having no Specified flag, it is always written.
    ''' </summary>
    Private ufField As EnvioEmitEnderEmitUF

    Private cEPField As String

    Private cPaisField As String

    Private xPaisField As String

    Private foneField As String

    Private faxField As String

    Private emailField As String

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property xLgr() As String
        Get
            ' Plain text element; Nothing omits it.
            Return Me.xLgrField
        End Get
        Set(value As String)
            Me.xLgrField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property nro() As String
        Get
            Return Me.nroField
        End Get
        Set(value As String)
            Me.nroField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property xCpl() As String
        Get
            Return Me.xCplField
        End Get
        Set(value As String)
            Me.xCplField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property xBairro() As String
        Get
            Return Me.xBairroField
        End Get
        Set(value As String)
            Me.xBairroField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
    Public Property cMun() As String
        Get
            ' Kept as text under the nonNegativeInteger schema type, so zero padding is preserved.
            Return Me.cMunField
        End Get
        Set(value As String)
            Me.cMunField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property xMun() As String
        Get
            Return Me.xMunField
        End Get
        Set(value As String)
            Me.xMunField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property UF() As EnvioEmitEnderEmitUF
        Get
            ' Always emitted, carrying the enum member's XML name.
            Return Me.ufField
        End Get
        Set(value As EnvioEmitEnderEmitUF)
            Me.ufField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
    Public Property CEP() As String
        Get
            ' Kept as text so a value with a leading zero round-trips exactly.
            Return Me.cEPField
        End Get
        Set(value As String)
            Me.cEPField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
    Public Property cPais() As String
        Get
            ' Text under the nonNegativeInteger schema type, like cMun and CEP.
            Return Me.cPaisField
        End Get
        Set(value As String)
            Me.cPaisField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property xPais() As String
        Get
            Return Me.xPaisField
        End Get
        Set(value As String)
            Me.xPaisField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
    Public Property fone() As String
        Get
            ' Declared nonNegativeInteger, a type that admits digits only, so a phone string with
            ' spaces, dashes or parentheses yields a document that fails schema validation; fax
            ' below is plain text and has no such limit.
            Return Me.foneField
        End Get
        Set(value As String)
            Me.foneField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property fax() As String
        Get
            ' Plain string with no numeric schema type, unlike fone.
            Return Me.faxField
        End Get
        Set(value As String)
            Me.faxField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Email() As String
        Get
            ' The element name is "Email", cased as the property, not as the field.
            Return Me.emailField
        End Get
        Set(value As String)
            Me.emailField = value
        End Set
    End Property
End Class

'''<remarks/>
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class EnvioDest

    ''' <summary>
    ''' Holds the single value for the three-way choice among CNPJ_dest, CPF_dest and idEstrangeiro,
    ''' picked by itemElementNameField.
    ''' </summary>
    Private itemField As String

    ''' <summary>
    ''' Uses ItemChoiceType1, a separate enum from the issuer's ItemChoiceType, because this choice
    ''' has three element names.
    ''' </summary>
    Private itemElementNameField As ItemChoiceType1

    Private xNome_destField As String

    Private iE_destField As String

    Private iSUFField As String

    Private indIEDestField As EnvioDestIndIEDest

    Private iM_destField As String

    Private enderDestField As EnvioDestEnderDest

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("CNPJ_dest", GetType(String), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     System.Xml.Serialization.XmlElementAttribute("CPF_dest", GetType(String), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     System.Xml.Serialization.XmlElementAttribute("idEstrangeiro", GetType(String), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")> _
    Public Property Item() As String
        Get
            ' As with EnvioEmit.Item, the element name is taken from ItemElementName on writing
            ' and recorded there on reading, since all three alternatives share the String type.
            Return Me.itemField
        End Get
        Set(value As String)
            Me.itemField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property ItemElementName() As ItemChoiceType1
        Get
            ' Must be set with Item; if left unassigned, its default value decides which of the
            ' three elements is written.
            Return Me.itemElementNameField
        End Get
        Set(value As ItemChoiceType1)
            Me.itemElementNameField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property xNome_dest() As String
        Get
            Return Me.xNome_destField
        End Get
        Set(value As String)
            ' Plain string element; Nothing omits it.
            Me.xNome_destField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property IE_dest() As String
        Get
            Return Me.iE_destField
        End Get
        Set(value As String)
            Me.iE_destField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property ISUF() As String
        Get
            Return Me.iSUFField
        End Get
        Set(value As String)
            Me.iSUFField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property indIEDest() As EnvioDestIndIEDest
        Get
            ' Always written, since no Specified flag exists for this enum.
            Return Me.indIEDestField
        End Get
        Set(value As EnvioDestIndIEDest)
            Me.indIEDestField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property IM_dest() As String
        Get
            Return Me.iM_destField
        End Get
        Set(value As String)
            Me.iM_destField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property enderDest() As EnvioDestEnderDest
        Get
            ' Nothing omits the recipient address; otherwise it nests as an enderDest element.
            Return Me.enderDestField
        End Get
        Set(value As EnvioDestEnderDest)
            Me.enderDestField = value
        End Set
    End Property
End Class

'''<remarks/>
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class EnvioDestEnderDest

    ''' <summary>
    ''' Declared in a different order from EnvioEmitEnderEmit, starting with nro_dest and placing
    ''' xLgr_dest fifth. The serializer writes properties in declaration order, so reordering them
    ''' here changes the element order in the XML.
    ''' </summary>
    Private nro_destField As String

    Private xCpl_destField As String

    Private xBairro_destField As String

    Private xEmail_destField As String

    Private xLgr_destField As String

    Private xPais_destField As String

    Private cMun_destField As String

    Private xMun_destField As String

    ''' <summary>
    ''' The only enum in this address; always written.
    ''' </summary>
    Private uF_destField As EnvioDestEnderDestUF_dest

    Private cEP_destField As String

    Private cPais_destField As String

    Private fone_destField As String

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property nro_dest() As String
        Get
            Return Me.nro_destField
        End Get
        Set(value As String)
            Me.nro_destField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property xCpl_dest() As String
        Get
            Return Me.xCpl_destField
        End Get
        Set(value As String)
            Me.xCpl_destField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property xBairro_dest() As String
        Get
            Return Me.xBairro_destField
        End Get
        Set(value As String)
            Me.xBairro_destField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property xEmail_dest() As String
        Get
            Return Me.xEmail_destField
        End Get
        Set(value As String)
            Me.xEmail_destField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property xLgr_dest() As String
        Get
            Return Me.xLgr_destField
        End Get
        Set(value As String)
            Me.xLgr_destField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property xPais_dest() As String
        Get
            Return Me.xPais_destField
        End Get
        Set(value As String)
            Me.xPais_destField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
    Public Property cMun_dest() As String
        Get
            ' Text under the nonNegativeInteger schema type, so zero padding survives.
            Return Me.cMun_destField
        End Get
        Set(value As String)
            Me.cMun_destField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property xMun_dest() As String
        Get
            Return Me.xMun_destField
        End Get
        Set(value As String)
            Me.xMun_destField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property UF_dest() As EnvioDestEnderDestUF_dest
        Get
            ' Always emitted, since no Specified flag exists.
            Return Me.uF_destField
        End Get
        Set(value As EnvioDestEnderDestUF_dest)
            Me.uF_destField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
    Public Property CEP_dest() As String
        Get
            ' Kept as text so a leading zero is not lost.
            Return Me.cEP_destField
        End Get
        Set(value As String)
            Me.cEP_destField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
    Public Property cPais_dest() As String
        Get
            ' Same text handling as cMun_dest and CEP_dest.
            Return Me.cPais_destField
        End Get
        Set(value As String)
            Me.cPais_destField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
    Public Property fone_dest() As String
        Get
            ' Declared nonNegativeInteger like the issuer's fone, so it should hold digits only to
            ' pass schema validation.
            Return Me.fone_destField
        End Get
        Set(value As String)
            Me.fone_destField = value
        End Set
    End Property
End Class
End Namespace
