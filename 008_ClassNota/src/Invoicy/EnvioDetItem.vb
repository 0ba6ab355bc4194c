' Defines classes that XmlSerializer maps to and from XML: the EnvioRetirada and EnvioEntrega
' address blocks, EnvioAutXMLItem, and EnvioDetItem with its prod, imposto and impostoDevol
' children. EnvioDetItemProd in turn carries detDI entries (each with detAdicoes), detExport,
' NVEs, Rastro and a mixed Items list. Every class is a set of get/set properties over private
' fields, with no validation or computation. The serializer walks from EnvioDetItem down through
' the nested objects and arrays, writing one unqualified child element per property. Choice
' identifiers pick between CNPJ and CPF element names, Specified flags decide whether optional
' value-type elements appear, and references and arrays left as Nothing are omitted.
Imports System.Xml.Serialization

Namespace Invoicy

  ''' <summary>
  ''' XmlType with AnonymousType marks the class as an inline schema type with no type name of its
  ''' own, so it is only reached as the content of an element declared by a containing class.
  ''' DebuggerStepThrough makes the debugger step over its accessors, and Serializable lets runtime
  ''' serialization copy its private fields.
  ''' </summary>
  <Serializable()>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
  Public Class EnvioRetirada

    ''' <summary>
    ''' Holds the text of whichever identifier element was read or is to be written. The text alone
    ''' does not say whether it is the CNPJ_ret or the CPF_ret value; only itemElementNameField
    ''' records that.
    ''' </summary>
    Private itemField As String

    ''' <summary>
    ''' Must be kept in step with itemField, because it is what tells the serializer which of the
    ''' two element names the text belongs to.
    ''' </summary>
    Private itemElementNameField As ItemChoiceType2

    Private xNome_retField As String

    Private xLgr_retField As String

    Private nro_retField As String

    Private xCpl_retField As String

    Private xBairro_retField As String

    Private xMun_retField As String

    Private cMun_retField As String

    ''' <summary>
    ''' An enum value type with no Specified companion, so UF_ret is always written; an instance
    ''' whose UF_ret was never set writes the enum's default member.
    ''' </summary>
    Private uF_retField As EnvioRetiradaUF_ret

    Private cEP_retField As String

    Private cPais_retField As String

    Private xPais_retField As String

    Private fone_retField As String

    Private email_retField As String

    Private iE_retField As String

    ''' <summary>
    ''' XmlChoiceIdentifier ties this one String to two possible elements. On writing, the
    ''' serializer reads ItemElementName and emits the text under the element whose name matches
    ''' that enum member: ItemElementName at the CPF_ret member with Item "111" produces a CPF_ret
    ''' element containing 111. On reading, whichever of CNPJ_ret or CPF_ret is found fills Item and
    ''' sets ItemElementName to the matching member. Setting Item without setting ItemElementName
    ''' leaves the enum at its default, which then picks the element name.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("CNPJ_ret", GetType(String), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     System.Xml.Serialization.XmlElementAttribute("CPF_ret", GetType(String), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")> _
    Public Property Item() As String
      Get
        Return Me.itemField
      End Get
      Set(value As String)
        Me.itemField = value
      End Set
    End Property

    ''' <summary>
    ''' XmlIgnore keeps the selector itself out of the XML. It exists only to drive the choice on
    ''' Item, and the serializer fills it when reading.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property ItemElementName() As ItemChoiceType2
      Get
        Return Me.itemElementNameField
      End Get
      Set(value As ItemChoiceType2)
        Me.itemElementNameField = value
      End Set
    End Property

    ''' <summary>
    ''' Form Unqualified, used on every element in these classes, writes the child element in no
    ''' namespace rather than the schema's target namespace, so the names appear bare under the
    ''' parent.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property xNome_ret() As String
      Get
        Return Me.xNome_retField
      End Get
      Set(value As String)
        Me.xNome_retField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property xLgr_ret() As String
      Get
        Return Me.xLgr_retField
      End Get
      Set(value As String)
        Me.xLgr_retField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property nro_ret() As String
      Get
        Return Me.nro_retField
      End Get
      Set(value As String)
        Me.nro_retField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property xCpl_ret() As String
      Get
        Return Me.xCpl_retField
      End Get
      Set(value As String)
        Me.xCpl_retField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property xBairro_ret() As String
      Get
        Return Me.xBairro_retField
      End Get
      Set(value As String)
        Me.xBairro_retField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property xMun_ret() As String
      Get
        Return Me.xMun_retField
      End Get
      Set(value As String)
        Me.xMun_retField = value
      End Set
    End Property

    ''' <summary>
    ''' DataType nonNegativeInteger on a String keeps the value as text: no numeric parsing happens
    ''' in this class, so a code such as "0012" does not lose its leading zeros here.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")> _
    Public Property cMun_ret() As String
      Get
        Return Me.cMun_retField
      End Get
      Set(value As String)
        Me.cMun_retField = value
      End Set
    End Property

    ''' <summary>
    ''' If the element text read from XML matches no enum member, deserialization fails instead of
    ''' leaving the property unset.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property UF_ret() As EnvioRetiradaUF_ret
      Get
        Return Me.uF_retField
      End Get
      Set(value As EnvioRetiradaUF_ret)
        Me.uF_retField = value
      End Set
    End Property

    ''' <summary>
    ''' Being a String, an unset CEP_ret is Nothing and is simply left out of the output, unlike the
    ''' enum and Decimal value types.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")> _
    Public Property CEP_ret() As String
      Get
        Return Me.cEP_retField
      End Get
      Set(value As String)
        Me.cEP_retField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")> _
    Public Property cPais_ret() As String
      Get
        Return Me.cPais_retField
      End Get
      Set(value As String)
        Me.cPais_retField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property xPais_ret() As String
      Get
        Return Me.xPais_retField
      End Get
      Set(value As String)
        Me.xPais_retField = value
      End Set
    End Property

    ''' <summary>
    ''' The schema type nonNegativeInteger admits only a number, but the String accepts any text,
    ''' and no check happens in this class.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")> _
    Public Property fone_ret() As String
      Get
        Return Me.fone_retField
      End Get
      Set(value As String)
        Me.fone_retField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property email_ret() As String
      Get
        Return Me.email_retField
      End Get
      Set(value As String)
        Me.email_retField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property IE_ret() As String
      Get
        Return Me.iE_retField
      End Get
      Set(value As String)
        Me.iE_retField = value
      End Set
    End Property
  End Class

  ''' <summary>
  ''' Same shape as EnvioRetirada, with _entr names, its own choice enum ItemChoiceType3 and its own
  ''' UF enum. The two classes share no code, so a change to one address block has to be repeated by
  ''' hand in the other.
  ''' </summary>
  <Serializable()>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
  Public Class EnvioEntrega

    ''' <summary>
    ''' As in EnvioRetirada, the identifier text and the element-name selector below form one pair
    ''' and must be set together.
    ''' </summary>
    Private itemField As String

    Private itemElementNameField As ItemChoiceType3

    Private xNome_entrField As String

    Private xLgr_entrField As String

    Private nro_entrField As String

    Private xCpl_entrField As String

    Private xBairro_entrField As String

    Private cMun_entrField As String

    Private xMun_entrField As String

    Private uF_entrField As EnvioEntregaUF_entr

    Private cEP_entrField As String

    Private cPais_entrField As String

    Private xPais_entrField As String

    Private fone_entrField As String

    Private email_entrField As String

    Private iE_entrField As String

    ''' <summary>
    ''' Writes CNPJ_entr or CPF_entr according to ItemElementName, using the same choice mechanism
    ''' as EnvioRetirada.Item but with ItemChoiceType3.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("CNPJ_entr", GetType(String), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     System.Xml.Serialization.XmlElementAttribute("CPF_entr", GetType(String), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")> _
    Public Property Item() As String
      Get
        Return Me.itemField
      End Get
      Set(value As String)
        Me.itemField = value
      End Set
    End Property

    ''' <summary>
    ''' Excluded from the XML; the serializer reads it only to name the Item element and sets it
    ''' when reading.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property ItemElementName() As ItemChoiceType3
      Get
        Return Me.itemElementNameField
      End Get
      Set(value As ItemChoiceType3)
        Me.itemElementNameField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property xNome_entr() As String
      Get
        Return Me.xNome_entrField
      End Get
      Set(value As String)
        Me.xNome_entrField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property xLgr_entr() As String
      Get
        Return Me.xLgr_entrField
      End Get
      Set(value As String)
        Me.xLgr_entrField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property nro_entr() As String
      Get
        Return Me.nro_entrField
      End Get
      Set(value As String)
        Me.nro_entrField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property xCpl_entr() As String
      Get
        Return Me.xCpl_entrField
      End Get
      Set(value As String)
        Me.xCpl_entrField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property xBairro_entr() As String
      Get
        Return Me.xBairro_entrField
      End Get
      Set(value As String)
        Me.xBairro_entrField = value
      End Set
    End Property

    ''' <summary>
    ''' Here cMun_entr is declared before xMun_entr, the reverse of EnvioRetirada, where xMun_ret
    ''' precedes cMun_ret.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")> _
    Public Property cMun_entr() As String
      Get
        Return Me.cMun_entrField
      End Get
      Set(value As String)
        Me.cMun_entrField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property xMun_entr() As String
      Get
        Return Me.xMun_entrField
      End Get
      Set(value As String)
        Me.xMun_entrField = value
      End Set
    End Property

    ''' <summary>
    ''' Always serialized, like UF_ret, since there is no UF_entrSpecified to suppress it.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property UF_entr() As EnvioEntregaUF_entr
      Get
        Return Me.uF_entrField
      End Get
      Set(value As EnvioEntregaUF_entr)
        Me.uF_entrField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")> _
    Public Property CEP_entr() As String
      Get
        Return Me.cEP_entrField
      End Get
      Set(value As String)
        Me.cEP_entrField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")> _
    Public Property cPais_entr() As String
      Get
        Return Me.cPais_entrField
      End Get
      Set(value As String)
        Me.cPais_entrField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property xPais_entr() As String
      Get
        Return Me.xPais_entrField
      End Get
      Set(value As String)
        Me.xPais_entrField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")> _
    Public Property fone_entr() As String
      Get
        Return Me.fone_entrField
      End Get
      Set(value As String)
        Me.fone_entrField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property email_entr() As String
      Get
        Return Me.email_entrField
      End Get
      Set(value As String)
        Me.email_entrField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property IE_entr() As String
      Get
        Return Me.iE_entrField
      End Get
      Set(value As String)
        Me.iE_entrField = value
      End Set
    End Property
  End Class

  ''' <summary>
  ''' Reduced to the identifier choice alone, so one instance produces exactly one CNPJ_aut or
  ''' CPF_aut element.
  ''' </summary>
  <Serializable()>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
  Public Class EnvioAutXMLItem

    Private itemField As String

    Private itemElementNameField As ItemChoiceType4

    ''' <summary>
    ''' ItemChoiceType4 decides the element name: ItemElementName at the CNPJ_aut member with Item
    ''' "55" writes a CNPJ_aut element containing 55.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("CNPJ_aut", GetType(String), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     System.Xml.Serialization.XmlElementAttribute("CPF_aut", GetType(String), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")> _
    Public Property Item() As String
      Get
        Return Me.itemField
      End Get
      Set(value As String)
        Me.itemField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property ItemElementName() As ItemChoiceType4
      Get
        Return Me.itemElementNameField
      End Get
      Set(value As ItemChoiceType4)
        Me.itemElementNameField = value
      End Set
    End Property
  End Class

  ''' <summary>
  ''' One item entry, written as the child elements infADProd, prod, imposto and impostoDevol; any
  ''' that is Nothing is skipped.
  ''' </summary>
  <Serializable()>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   XmlType(AnonymousType:=True)>
  Public Class EnvioDetItem

    Private infADProdField As String

    Private prodField As EnvioDetItemProd

    Private impostoField As EnvioDetItemImposto

    Private impostoDevolField As EnvioDetItemImpostoDevol
    ''' <summary>
    ''' XmlSerializer needs a public parameterless constructor to create the object when reading.
    ''' This one allocates no children, so prod, imposto and impostoDevol stay Nothing until
    ''' assigned.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Free text that is written only when it is not Nothing.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property infADProd() As String
      Get
        Return Me.infADProdField
      End Get
      Set(value As String)
        Me.infADProdField = value
      End Set
    End Property

    ''' <summary>
    ''' Reference to the product block; if left Nothing, no prod element is written at all.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property prod() As EnvioDetItemProd
      Get
        Return Me.prodField
      End Get
      Set(value As EnvioDetItemProd)
        Me.prodField = value
      End Set
    End Property

    ''' <summary>
    ''' If left Nothing, the imposto element is omitted.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property imposto() As EnvioDetItemImposto
      Get
        Return Me.impostoField
      End Get
      Set(value As EnvioDetItemImposto)
        Me.impostoField = value
      End Set
    End Property

    ''' <summary>
    ''' Omitted when Nothing, which is its state right after construction.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property impostoDevol() As EnvioDetItemImpostoDevol
      Get
        Return Me.impostoDevolField
      End Get
      Set(value As EnvioDetItemImpostoDevol)
        Me.impostoDevolField = value
      End Set
    End Property
  End Class


  ''' <summary>
  ''' Product data for one item: text codes, Decimal quantities and amounts, enums and five
  ''' collections. The class only stores values, so totals and cross-field consistency are up to the
  ''' caller.
  ''' </summary>
  <Serializable()>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   XmlType(AnonymousType:=True)>
  Public Class EnvioDetItemProd

    Private cProdField As String

    Private cEANField As String

    Private cBarraField As String

    Private xProdField As String

    Private nCMField As String

    Private eXTIPIField As String

    Private cFOPField As String

    Private uCOMField As String

    ''' <summary>
    ''' Decimal rather than Double, so quantities and prices keep exact base-10 values; for example,
    ''' 0.1 plus 0.2 is exactly 0.3.
    ''' </summary>
    Private qCOMField As Decimal

    Private vUnComField As Decimal

    Private vProdField As Decimal

    Private cEANTribField As String

    Private cBarraTribField As String

    Private uTribField As String

    Private qTribField As Decimal

    Private vUnTribField As Decimal

    ''' <summary>
    ''' Backing flag for vUnTribSpecified. It is False by default, so a new instance omits vUnTrib
    ''' from the XML even if vUnTribField holds a value.
    ''' </summary>
    Private vUnTribFieldSpecified As Boolean

    Private vFreteField As Decimal

    Private vFreteFieldSpecified As Boolean

    Private vSegField As Decimal

    Private vSegFieldSpecified As Boolean

    Private vDescField As Decimal

    Private vDescFieldSpecified As Boolean

    Private vOutro_itemField As Decimal

    Private vOutro_itemFieldSpecified As Boolean

    ''' <summary>
    ''' Enum fields without a Specified flag, so indTot and nTipoItem are always written.
    ''' </summary>
    Private indTotField As EnvioDetItemProdIndTot

    Private nTipoItemField As EnvioDetItemProdNTipoItem

    Private dProdField As EnvioDetItemProdDProd

    Private dProdFieldSpecified As Boolean

    Private xPed_itemField As String

    Private nItemPedField As String

    Private nFCIField As String

    Private nRECOPIField As String

    Private cESTField As String

    Private indEscalaField As EnvioDetItemProdIndEscala

    Private indEscalaFieldSpecified As Boolean

    Private cNPJFabField As String

    Private cBenefField As String

    ''' <summary>
    ''' Array fields start as Nothing, and the serializer omits the matching wrapper element until
    ''' an array is assigned.
    ''' </summary>
    Private nVEsField() As EnvioDetItemProdNVEsItem

    Private detDIField() As EnvioDetItemProdDetDIItem

    Private detExportField() As EnvioDetItemProdDetExportItem

    ''' <summary>
    ''' Holds a mix of EnvioDetItemProdArma, EnvioDetItemProdComb, EnvioDetItemProdMed and
    ''' EnvioDetItemProdVeicProd objects; the runtime type of each entry decides its element name.
    ''' </summary>
    Private itemsField() As Object

    Private rastroField() As EnvioDetItemProdRastroRastroItem
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property cProd() As String
      Get
        Return Me.cProdField
      End Get
      Set(value As String)
        Me.cProdField = value
      End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property cEAN() As String
      Get
        Return Me.cEANField
      End Get
      Set(value As String)
        Me.cEANField = value
      End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property cBarra() As String
      Get
        Return Me.cBarraField
      End Get
      Set(value As String)
        Me.cBarraField = value
      End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property xProd() As String
      Get
        Return Me.xProdField
      End Get
      Set(value As String)
        Me.xProdField = value
      End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property NCM() As String
      Get
        Return Me.nCMField
      End Get
      Set(value As String)
        Me.nCMField = value
      End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property EXTIPI() As String
      Get
        Return Me.eXTIPIField
      End Get
      Set(value As String)
        Me.eXTIPIField = value
      End Set
    End Property

    ''' <summary>
    ''' CFOP is held as text under the nonNegativeInteger schema type, so no numeric conversion
    ''' occurs here.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
    Public Property CFOP() As String
      Get
        Return Me.cFOPField
      End Get
      Set(value As String)
        Me.cFOPField = value
      End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property uCOM() As String
      Get
        Return Me.uCOMField
      End Get
      Set(value As String)
        Me.uCOMField = value
      End Set
    End Property

    ''' <summary>
    ''' qCOM, vUnCom, vProd and qTrib have no Specified flag, so they are always written, as 0 when
    ''' never set. The serializer formats them with the invariant culture, so the decimal separator
    ''' is a period whatever the machine's culture.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property qCOM() As Decimal
      Get
        Return Me.qCOMField
      End Get
      Set(value As Decimal)
        Me.qCOMField = value
      End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property vUnCom() As Decimal
      Get
        Return Me.vUnComField
      End Get
      Set(value As Decimal)
        Me.vUnComField = value
      End Set
    End Property

    ''' <summary>
    ''' vProd is stored as given, not derived: with qCOM 2 and vUnCom 5.50, the caller must set
    ''' vProd to 11.00 itself, because nothing here multiplies them.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property vProd() As Decimal
      Get
        Return Me.vProdField
      End Get
      Set(value As Decimal)
        Me.vProdField = value
      End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property cEANTrib() As String
      Get
        Return Me.cEANTribField
      End Get
      Set(value As String)
        Me.cEANTribField = value
      End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property cBarraTrib() As String
      Get
        Return Me.cBarraTribField
      End Get
      Set(value As String)
        Me.cBarraTribField = value
      End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property uTrib() As String
      Get
        Return Me.uTribField
      End Get
      Set(value As String)
        Me.uTribField = value
      End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property qTrib() As Decimal
      Get
        Return Me.qTribField
      End Get
      Set(value As Decimal)
        Me.qTribField = value
      End Set
    End Property

    ''' <summary>
    ''' Optional; written only when vUnTribSpecified is True.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property vUnTrib() As Decimal
      Get
        Return Me.vUnTribField
      End Get
      Set(value As Decimal)
        Me.vUnTribField = value
      End Set
    End Property

    ''' <summary>
    ''' XmlSerializer pairs vUnTrib with this Boolean by name. It writes vUnTrib only when the flag
    ''' is True, and sets the flag True when a vUnTrib element is read; XmlIgnore keeps the flag
    ''' itself out of the XML.
    ''' </summary>
    <XmlIgnore()>
    Public Property vUnTribSpecified() As Boolean
      Get
        Return Me.vUnTribFieldSpecified
      End Get
      Set(value As Boolean)
        Me.vUnTribFieldSpecified = value
      End Set
    End Property

    ''' <summary>
    ''' Assigning vFrete alone does not emit it: setting vFrete to 12.30 while vFreteSpecified stays
    ''' False writes no vFrete element, so both must be set.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property vFrete() As Decimal
      Get
        Return Me.vFreteField
      End Get
      Set(value As Decimal)
        Me.vFreteField = value
      End Set
    End Property

    <XmlIgnore()>
    Public Property vFreteSpecified() As Boolean
      Get
        Return Me.vFreteFieldSpecified
      End Get
      Set(value As Boolean)
        Me.vFreteFieldSpecified = value
      End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property vSeg() As Decimal
      Get
        Return Me.vSegField
      End Get
      Set(value As Decimal)
        Me.vSegField = value
      End Set
    End Property

    <XmlIgnore()>
    Public Property vSegSpecified() As Boolean
      Get
        Return Me.vSegFieldSpecified
      End Get
      Set(value As Boolean)
        Me.vSegFieldSpecified = value
      End Set
    End Property

    ''' <summary>
    ''' Follows the same Specified rule as vFrete. A discount of 0 is written as 0 when
    ''' vDescSpecified is True and omitted when it is False, so the flag, not the value, decides
    ''' whether the element appears.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property vDesc() As Decimal
      Get
        Return Me.vDescField
      End Get
      Set(value As Decimal)
        Me.vDescField = value
      End Set
    End Property

    <XmlIgnore()>
    Public Property vDescSpecified() As Boolean
      Get
        Return Me.vDescFieldSpecified
      End Get
      Set(value As Boolean)
        Me.vDescFieldSpecified = value
      End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property vOutro_item() As Decimal
      Get
        Return Me.vOutro_itemField
      End Get
      Set(value As Decimal)
        Me.vOutro_itemField = value
      End Set
    End Property

    <XmlIgnore()>
    Public Property vOutro_itemSpecified() As Boolean
      Get
        Return Me.vOutro_itemFieldSpecified
      End Get
      Set(value As Boolean)
        Me.vOutro_itemFieldSpecified = value
      End Set
    End Property

    ''' <summary>
    ''' Enum element without a Specified flag, so it is always written, with the enum's default
    ''' member if never set.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property indTot() As EnvioDetItemProdIndTot
      Get
        Return Me.indTotField
      End Get
      Set(value As EnvioDetItemProdIndTot)
        Me.indTotField = value
      End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property nTipoItem() As EnvioDetItemProdNTipoItem
      Get
        Return Me.nTipoItemField
      End Get
      Set(value As EnvioDetItemProdNTipoItem)
        Me.nTipoItemField = value
      End Set
    End Property

    ''' <summary>
    ''' Unlike indTot, this enum has dProdSpecified, so it can be left out of the XML.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property dProd() As EnvioDetItemProdDProd
      Get
        Return Me.dProdField
      End Get
      Set(value As EnvioDetItemProdDProd)
        Me.dProdField = value
      End Set
    End Property

    ''' <summary>
    ''' Must be set True for dProd to appear; the serializer also sets it True when reading a dProd
    ''' element.
    ''' </summary>
    <XmlIgnore()>
    Public Property dProdSpecified() As Boolean
      Get
        Return Me.dProdFieldSpecified
      End Get
      Set(value As Boolean)
        Me.dProdFieldSpecified = value
      End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property xPed_item() As String
      Get
        Return Me.xPed_itemField
      End Get
      Set(value As String)
        Me.xPed_itemField = value
      End Set
    End Property

    ''' <summary>
    ''' A number kept as text under the nonNegativeInteger schema type.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
    Public Property nItemPed() As String
      Get
        Return Me.nItemPedField
      End Get
      Set(value As String)
        Me.nItemPedField = value
      End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property nFCI() As String
      Get
        Return Me.nFCIField
      End Get
      Set(value As String)
        Me.nFCIField = value
      End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property nRECOPI() As String
      Get
        Return Me.nRECOPIField
      End Get
      Set(value As String)
        Me.nRECOPIField = value
      End Set
    End Property

    ''' <summary>
    ''' Kept as a String, so a value assigned with leading zeros is stored with them.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
    Public Property CEST() As String
      Get
        Return Me.cESTField
      End Get
      Set(value As String)
        Me.cESTField = value
      End Set
    End Property

    ''' <summary>
    ''' Optional enum, emitted only when indEscalaSpecified is True.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property indEscala() As EnvioDetItemProdIndEscala
      Get
        Return Me.indEscalaField
      End Get
      Set(value As EnvioDetItemProdIndEscala)
        Me.indEscalaField = value
      End Set
    End Property

    <XmlIgnore()>
    Public Property indEscalaSpecified() As Boolean
      Get
        Return Me.indEscalaFieldSpecified
      End Get
      Set(value As Boolean)
        Me.indEscalaFieldSpecified = value
      End Set
    End Property

    ''' <summary>
    ''' Stored as text typed nonNegativeInteger; whatever characters are assigned are kept
    ''' unchanged.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
    Public Property CNPJFab() As String
      Get
        Return Me.cNPJFabField
      End Get
      Set(value As String)
        Me.cNPJFabField = value
      End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property cBenef() As String
      Get
        Return Me.cBenefField
      End Get
      Set(value As String)
        Me.cBenefField = value
      End Set
    End Property

    ''' <summary>
    ''' XmlArray with XmlArrayItem writes a wrapper NVEs element holding one NVEsItem child per
    ''' entry. Nothing omits the wrapper, an empty array writes an empty NVEs element, and
    ''' IsNullable False means a Nothing entry produces no child.
    ''' </summary>
    <XmlArray(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), XmlArrayItem("NVEsItem", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)>
    Public Property NVEs() As EnvioDetItemProdNVEsItem()
      Get
        Return Me.nVEsField
      End Get
      Set(value As EnvioDetItemProdNVEsItem())
        Me.nVEsField = value
      End Set
    End Property

    ''' <summary>
    ''' Same wrapper pattern: a detDI element with detDIItem children, each an
    ''' EnvioDetItemProdDetDIItem.
    ''' </summary>
    <XmlArray(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), XmlArrayItem("detDIItem", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)>
    Public Property detDI() As EnvioDetItemProdDetDIItem()
      Get
        Return Me.detDIField
      End Get
      Set(value As EnvioDetItemProdDetDIItem())
        Me.detDIField = value
      End Set
    End Property

    ''' <summary>
    ''' Writes a detExport wrapper with detExportItem children; Nothing leaves the wrapper out.
    ''' </summary>
    <XmlArray(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), XmlArrayItem("detExportItem", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)>
    Public Property detExport() As EnvioDetItemProdDetExportItem()
      Get
        Return Me.detExportField
      End Get
      Set(value As EnvioDetItemProdDetExportItem())
        Me.detExportField = value
      End Set
    End Property

    ''' <summary>
    ''' Plain XmlElement attributes on an array write the entries directly under prod with no
    ''' wrapper, naming each by its runtime type: an EnvioDetItemProdMed entry becomes med, and an
    ''' EnvioDetItemProdComb entry becomes comb. An entry of any other type makes serialization fail
    ''' with InvalidOperationException. On reading, each arma, comb, med or veicProd element becomes
    ''' an object of the mapped type, in element order.
    ''' </summary>
    <XmlElement("arma", GetType(EnvioDetItemProdArma), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), XmlElement("comb", GetType(EnvioDetItemProdComb), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), XmlElement("med", GetType(EnvioDetItemProdMed), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), XmlElement("veicProd", GetType(EnvioDetItemProdVeicProd), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items() As Object()
      Get
        Return Me.itemsField
      End Get
      Set(value As Object())
        Me.itemsField = value
      End Set
    End Property

    ''' <summary>
    ''' Writes a Rastro wrapper with RastroItem children, with the item type named explicitly in
    ''' XmlArrayItem; Nothing omits the wrapper.
    ''' </summary>
    <XmlArray(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), XmlArrayItem("RastroItem", GetType(EnvioDetItemProdRastroRastroItem), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)>
    Public Property Rastro() As EnvioDetItemProdRastroRastroItem()
      Get
        Return Me.rastroField
      End Get
      Set(value As EnvioDetItemProdRastroRastroItem())
        Me.rastroField = value
      End Set
    End Property
  End Class

  ''' <summary>
  ''' One entry of the NVEs list, holding a single cNVE text element inside each NVEsItem.
  ''' </summary>
  <Serializable()>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
  Public Class EnvioDetItemProdNVEsItem

    Private cNVEField As String

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property cNVE() As String
      Get
        Return Me.cNVEField
      End Get
      Set(value As String)
        Me.cNVEField = value
      End Set
    End Property
  End Class

  ''' <summary>
  ''' One detDIItem entry, with text, Date and enum values, an optional vAFRMM and UFTerceiro, and
  ''' its own detAdicoes list.
  ''' </summary>
  <Serializable()>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
  Public Class EnvioDetItemProdDetDIItem

    Private nDIField As String

    ''' <summary>
    ''' Date fields are value types with no Specified flag, so dDi and dDesemb are always written;
    ''' if never set, they go out as 0001-01-01.
    ''' </summary>
    Private dDiField As Date

    Private xLocDesembField As String

    Private uFDesembField As EnvioDetItemProdDetDIItemUFDesemb

    Private cExportadorField As String

    Private dDesembField As Date

    Private tpViaTranspField As EnvioDetItemProdDetDIItemTpViaTransp

    Private vAFRMMField As Decimal

    Private vAFRMMFieldSpecified As Boolean

    Private tpIntermedioField As EnvioDetItemProdDetDIItemTpIntermedio

    Private cNPJ_adqField As String

    Private uFTerceiroField As EnvioDetItemProdDetDIItemUFTerceiro

    Private uFTerceiroFieldSpecified As Boolean

    Private detAdicoesField() As EnvioDetItemProdDetDIItemDetAdicoesItem

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property nDI() As String
      Get
        Return Me.nDIField
      End Get
      Set(value As String)
        Me.nDIField = value
      End Set
    End Property

    ''' <summary>
    ''' DataType date makes the serializer write only the calendar part, so a value with a time of
    ''' 14:30 is written as the date alone and the time is lost. On reading, the time is midnight.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> _
    Public Property dDi() As Date
      Get
        Return Me.dDiField
      End Get
      Set(value As Date)
        Me.dDiField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property xLocDesemb() As String
      Get
        Return Me.xLocDesembField
      End Get
      Set(value As String)
        Me.xLocDesembField = value
      End Set
    End Property

    ''' <summary>
    ''' Enum without a Specified flag, so it is always written; an unrecognised element value makes
    ''' deserialization fail.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property UFDesemb() As EnvioDetItemProdDetDIItemUFDesemb
      Get
        Return Me.uFDesembField
      End Get
      Set(value As EnvioDetItemProdDetDIItemUFDesemb)
        Me.uFDesembField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property cExportador() As String
      Get
        Return Me.cExportadorField
      End Get
      Set(value As String)
        Me.cExportadorField = value
      End Set
    End Property

    ''' <summary>
    ''' Written date-only, like dDi, so any time of day set here is dropped from the XML.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> _
    Public Property dDesemb() As Date
      Get
        Return Me.dDesembField
      End Get
      Set(value As Date)
        Me.dDesembField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property tpViaTransp() As EnvioDetItemProdDetDIItemTpViaTransp
      Get
        Return Me.tpViaTranspField
      End Get
      Set(value As EnvioDetItemProdDetDIItemTpViaTransp)
        Me.tpViaTranspField = value
      End Set
    End Property

    ''' <summary>
    ''' Optional Decimal, written only when vAFRMMSpecified is True.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property vAFRMM() As Decimal
      Get
        Return Me.vAFRMMField
      End Get
      Set(value As Decimal)
        Me.vAFRMMField = value
      End Set
    End Property

    ''' <summary>
    ''' Set this True along with the amount; otherwise the amount is dropped from the XML.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property vAFRMMSpecified() As Boolean
      Get
        Return Me.vAFRMMFieldSpecified
      End Get
      Set(value As Boolean)
        Me.vAFRMMFieldSpecified = value
      End Set
    End Property

    ''' <summary>
    ''' Always written, since it has no Specified flag.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property tpIntermedio() As EnvioDetItemProdDetDIItemTpIntermedio
      Get
        Return Me.tpIntermedioField
      End Get
      Set(value As EnvioDetItemProdDetDIItemTpIntermedio)
        Me.tpIntermedioField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property CNPJ_adq() As String
      Get
        Return Me.cNPJ_adqField
      End Get
      Set(value As String)
        Me.cNPJ_adqField = value
      End Set
    End Property

    ''' <summary>
    ''' Optional enum whose presence is controlled by UFTerceiroSpecified.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property UFTerceiro() As EnvioDetItemProdDetDIItemUFTerceiro
      Get
        Return Me.uFTerceiroField
      End Get
      Set(value As EnvioDetItemProdDetDIItemUFTerceiro)
        Me.uFTerceiroField = value
      End Set
    End Property

    ''' <summary>
    ''' False by default, so UFTerceiro is omitted unless this is set; reading a UFTerceiro element
    ''' sets it True.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property UFTerceiroSpecified() As Boolean
      Get
        Return Me.uFTerceiroFieldSpecified
      End Get
      Set(value As Boolean)
        Me.uFTerceiroFieldSpecified = value
      End Set
    End Property

    ''' <summary>
    ''' Writes a detAdicoes wrapper with detAdicoesItem children. Nothing omits the wrapper, and
    ''' Nothing entries are skipped.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     System.Xml.Serialization.XmlArrayItemAttribute("detAdicoesItem", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
    Public Property detAdicoes() As EnvioDetItemProdDetDIItemDetAdicoesItem()
      Get
        Return Me.detAdicoesField
      End Get
      Set(value As EnvioDetItemProdDetDIItemDetAdicoesItem())
        Me.detAdicoesField = value
      End Set
    End Property
  End Class


End Namespace
