' Maps a set of XML elements onto plain classes that XmlSerializer reads and writes. Each class
' stands for one nested element, and each property for one child element named exactly like the
' property. No member does anything beyond storing a value in its backing field. A class-typed
' property such as EnvioPagItem.card nests another element, and EnvioTranspVolItem.lacres nests a
' wrapped list. Optional non-string values come with a Boolean partner ending in Specified, which
' the serializer reads, so callers must set that flag together with the value.
Namespace Invoicy
''' <summary>
''' The element has four children, written in property order. placa and RNTC are left out when
''' Nothing, and UF_veictransp is written only while UF_veictranspSpecified is True. AnonymousType
''' gives the class no XML type name of its own, so its element name comes from whichever member of
''' another class refers to it. DebuggerStepThrough makes the debugger step over these accessors,
''' and Serializable lets runtime formatters copy the private fields.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
System.SerializableAttribute(),
System.Diagnostics.DebuggerStepThroughAttribute(),
System.ComponentModel.DesignerCategoryAttribute("code"),
System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
Public Class EnvioTranspVeicTransp


    ''' <summary>
    ''' Backing store for placa. Nothing leaves the element out, while an empty string still writes
    ''' an empty placa element.
    ''' </summary>
    Private placaField As String

    Private uF_veictranspField As EnvioTranspVeicTranspUF_veictransp

    ''' <summary>
    ''' Starts False, so a freshly built instance omits UF_veictransp even after that property has
    ''' been assigned.
    ''' </summary>
    Private uF_veictranspFieldSpecified As Boolean

    Private rNTCField As String

    ''' <summary>
    ''' No ElementName is given, so the element is named exactly placa, and renaming the property
    ''' renames the XML element. Unqualified form writes it without a namespace prefix.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property placa() As String
        Get
            ' The accessors only pass values through, with no trimming, length check or
            ' formatting, so any checking has to happen before assignment.
            Return Me.placaField
        End Get
        Set(value As String)
            Me.placaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property UF_veictransp() As EnvioTranspVeicTranspUF_veictransp
        Get
            Return Me.uF_veictranspField
        End Get
        Set(value As EnvioTranspVeicTranspUF_veictransp)
            Me.uF_veictranspField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlIgnore keeps this flag out of the XML. The serializer instead pairs it with UF_veictransp
    ''' by the Specified suffix: it writes that element only when the flag is True, and sets the
    ''' flag True when the element is read.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property UF_veictranspSpecified() As Boolean
        Get
            Return Me.uF_veictranspFieldSpecified
        End Get
        Set(value As Boolean)
            Me.uF_veictranspFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property RNTC() As String
        Get
            Return Me.rNTCField
        End Get
        Set(value As String)
            Me.rNTCField = value
        End Set
    End Property
End Class

''' <summary>
''' Same shape as EnvioTranspVeicTransp, but every element name carries a _rebtransp suffix. Because
''' the names differ, XML written from one of the two classes does not fill the other.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
System.SerializableAttribute(),
System.Diagnostics.DebuggerStepThroughAttribute(),
System.ComponentModel.DesignerCategoryAttribute("code"),
System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
Public Class EnvioTranspReboqueItem


    Private placa_rebtranspField As String

    Private uF_rebtranspField As EnvioTranspReboqueItemUF_rebtransp

    ''' <summary>
    ''' Same convention as UF_veictranspSpecified. Set it True together with UF_rebtransp, or
    ''' UF_rebtransp is dropped on output.
    ''' </summary>
    Private uF_rebtranspFieldSpecified As Boolean

    Private rNTC_rebtranspField As String

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property placa_rebtransp() As String
        Get
            Return Me.placa_rebtranspField
        End Get
        Set(value As String)
            Me.placa_rebtranspField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property UF_rebtransp() As EnvioTranspReboqueItemUF_rebtransp
        Get
            Return Me.uF_rebtranspField
        End Get
        Set(value As EnvioTranspReboqueItemUF_rebtransp)
            Me.uF_rebtranspField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property UF_rebtranspSpecified() As Boolean
        Get
            Return Me.uF_rebtranspFieldSpecified
        End Get
        Set(value As Boolean)
            Me.uF_rebtranspFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' The element name is RNTC_rebtransp, spelled as the property and not as the lower-case field.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property RNTC_rebtransp() As String
        Get
            Return Me.rNTC_rebtranspField
        End Get
        Set(value As String)
            Me.rNTC_rebtranspField = value
        End Set
    End Property
End Class

''' <summary>
''' Seven children: four text values, two optional Decimals gated by their Specified flags, and a
''' wrapped list of EnvioTranspVolItemLacresItem entries.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
System.SerializableAttribute(),
System.Diagnostics.DebuggerStepThroughAttribute(),
System.ComponentModel.DesignerCategoryAttribute("code"),
System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
Public Class EnvioTranspVolItem


    ''' <summary>
    ''' Held as a String although tagged nonNegativeInteger, so nothing in this class rejects
    ''' non-numeric text or a minus sign.
    ''' </summary>
    Private qVolField As String

    Private espField As String

    Private marcaField As String

    Private nVolField As String

    ''' <summary>
    ''' Starts at 0, and since 0 is also a possible value, only pesoL_transpSpecified separates a
    ''' real zero from an absent one. Example: pesoL_transp = 12.500D with the flag True writes
    ''' 12.500, because Decimal keeps its scale; with the flag False nothing is written.
    ''' </summary>
    Private pesoL_transpField As Decimal

    Private pesoL_transpFieldSpecified As Boolean

    ''' <summary>
    ''' Works the same way as pesoL_transp. Each Decimal has its own flag, so either one can be sent
    ''' without the other.
    ''' </summary>
    Private pesoB_transpField As Decimal

    Private pesoB_transpFieldSpecified As Boolean

    ''' <summary>
    ''' lacres hands out and stores this same array reference. A caller that edits the returned
    ''' array therefore changes this object's contents.
    ''' </summary>
    Private lacresField() As EnvioTranspVolItemLacresItem

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
    Public Property qVol() As String
        Get
            Return Me.qVolField
        End Get
        Set(value As String)
            Me.qVolField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property esp() As String
        Get
            Return Me.espField
        End Get
        Set(value As String)
            Me.espField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property marca() As String
        Get
            Return Me.marcaField
        End Get
        Set(value As String)
            Me.marcaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property nVol() As String
        Get
            Return Me.nVolField
        End Get
        Set(value As String)
            Me.nVolField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property pesoL_transp() As Decimal
        Get
            Return Me.pesoL_transpField
        End Get
        Set(value As Decimal)
            Me.pesoL_transpField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property pesoL_transpSpecified() As Boolean
        Get
            Return Me.pesoL_transpFieldSpecified
        End Get
        Set(value As Boolean)
            Me.pesoL_transpFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property pesoB_transp() As Decimal
        Get
            Return Me.pesoB_transpField
        End Get
        Set(value As Decimal)
            Me.pesoB_transpField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property pesoB_transpSpecified() As Boolean
        Get
            Return Me.pesoB_transpFieldSpecified
        End Get
        Set(value As Boolean)
            Me.pesoB_transpFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' Writes a lacres wrapper holding one lacresItem element per array entry, and IsNullable False
    ''' keeps Nothing entries from being written as nil. A Nothing array leaves the wrapper out,
    ''' while a zero-length array still writes an empty lacres element.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
    System.Xml.Serialization.XmlArrayItemAttribute("lacresItem", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)>
    Public Property lacres() As EnvioTranspVolItemLacresItem()
        Get
            Return Me.lacresField
        End Get
        Set(value As EnvioTranspVolItemLacresItem())
            Me.lacresField = value
        End Set
    End Property
End Class

''' <summary>
''' Holds nFat plus three optional Decimals, each gated by its own flag, so any subset can be sent.
''' Example: vOrig = 100, vDesc_cob = 10 and vLiq = 90, with only vOrigSpecified and vLiqSpecified
''' True, writes vOrig and vLiq and drops vDesc_cob. Nothing here works out vLiq from the other two,
''' so consistency is left to the caller.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
System.SerializableAttribute(),
System.Diagnostics.DebuggerStepThroughAttribute(),
System.ComponentModel.DesignerCategoryAttribute("code"),
System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
Public Class EnvioCobrFat


    Private nFatField As String

    Private vOrigField As Decimal

    ''' <summary>
    ''' Assigning vOrig does not touch this flag, so both assignments are needed.
    ''' </summary>
    Private vOrigFieldSpecified As Boolean

    Private vDesc_cobField As Decimal

    Private vDesc_cobFieldSpecified As Boolean

    Private vLiqField As Decimal

    ''' <summary>
    ''' When a document without vLiq is read, vLiq stays 0 and this flag stays False, which is how
    ''' readers tell an absent value from zero.
    ''' </summary>
    Private vLiqFieldSpecified As Boolean

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property nFat() As String
        Get
            Return Me.nFatField
        End Get
        Set(value As String)
            Me.nFatField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property vOrig() As Decimal
        Get
            Return Me.vOrigField
        End Get
        Set(value As Decimal)
            Me.vOrigField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property vOrigSpecified() As Boolean
        Get
            Return Me.vOrigFieldSpecified
        End Get
        Set(value As Boolean)
            Me.vOrigFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property vDesc_cob() As Decimal
        Get
            Return Me.vDesc_cobField
        End Get
        Set(value As Decimal)
            Me.vDesc_cobField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property vDesc_cobSpecified() As Boolean
        Get
            Return Me.vDesc_cobFieldSpecified
        End Get
        Set(value As Boolean)
            Me.vDesc_cobFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property vLiq() As Decimal
        Get
            Return Me.vLiqField
        End Get
        Set(value As Decimal)
            Me.vLiqField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property vLiqSpecified() As Boolean
        Get
            Return Me.vLiqFieldSpecified
        End Get
        Set(value As Boolean)
            Me.vLiqFieldSpecified = value
        End Set
    End Property
End Class

''' <summary>
''' Only indPag_pag is gated by a flag. vPag has none, so it is written on every serialization. card
''' becomes a nested element when set and is skipped when Nothing.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
System.SerializableAttribute(),
System.Diagnostics.DebuggerStepThroughAttribute(),
System.ComponentModel.DesignerCategoryAttribute("code"),
System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
Public Class EnvioPagItem


    Private indPag_pagField As EnvioPagItemIndPag_pag

    ''' <summary>
    ''' Must be set True along with indPag_pag, or the indicator is dropped.
    ''' </summary>
    Private indPag_pagFieldSpecified As Boolean

    Private tPagField As EnvioPagItemTPag

    Private xPagField As String

    ''' <summary>
    ''' Has no partner flag, so this Decimal is emitted even at its default. An item with no amount
    ''' assigned still carries vPag 0.
    ''' </summary>
    Private vPagField As Decimal

    Private cardField As EnvioPagItemCard

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property indPag_pag() As EnvioPagItemIndPag_pag
        Get
            Return Me.indPag_pagField
        End Get
        Set(value As EnvioPagItemIndPag_pag)
            Me.indPag_pagField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property indPag_pagSpecified() As Boolean
        Get
            Return Me.indPag_pagFieldSpecified
        End Get
        Set(value As Boolean)
            Me.indPag_pagFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property tPag() As EnvioPagItemTPag
        Get
            Return Me.tPagField
        End Get
        Set(value As EnvioPagItemTPag)
            Me.tPagField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property xPag() As String
        Get
            Return Me.xPagField
        End Get
        Set(value As String)
            Me.xPagField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property vPag() As Decimal
        Get
            Return Me.vPagField
        End Get
        Set(value As Decimal)
            Me.vPagField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property card() As EnvioPagItemCard
        Get
            Return Me.cardField
        End Get
        Set(value As EnvioPagItemCard)
            Me.cardField = value
        End Set
    End Property
End Class

''' <summary>
''' Nested under EnvioPagItem.card. Only tBand is gated by a flag, and the text values are left out
''' when Nothing.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
System.SerializableAttribute(),
System.Diagnostics.DebuggerStepThroughAttribute(),
System.ComponentModel.DesignerCategoryAttribute("code"),
System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
Public Class EnvioPagItemCard


    ''' <summary>
    ''' A String despite the nonNegativeInteger tag, so keeping it numeric is up to the caller.
    ''' </summary>
    Private tipoIntegracaoField As String

    Private cNPJ_cardField As String

    Private tBandField As EnvioPagItemCardTBand

    Private tBandFieldSpecified As Boolean

    Private cAutField As String

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
    Public Property tipoIntegracao() As String
        Get
            Return Me.tipoIntegracaoField
        End Get
        Set(value As String)
            Me.tipoIntegracaoField = value
        End Set
    End Property

    ''' <summary>
    ''' The element is named CNPJ_card, exactly as the property.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property CNPJ_card() As String
        Get
            Return Me.cNPJ_cardField
        End Get
        Set(value As String)
            Me.cNPJ_cardField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property tBand() As EnvioPagItemCardTBand
        Get
            Return Me.tBandField
        End Get
        Set(value As EnvioPagItemCardTBand)
            Me.tBandField = value
        End Set
    End Property

    ''' <summary>
    ''' Keeps tBand out of the output unless it is set True.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property tBandSpecified() As Boolean
        Get
            Return Me.tBandFieldSpecified
        End Get
        Set(value As Boolean)
            Me.tBandFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property cAut() As String
        Get
            Return Me.cAutField
        End Get
        Set(value As String)
            Me.cAutField = value
        End Set
    End Property
End Class

''' <summary>
''' Three children, none with a Specified flag. The two text values are left out when Nothing.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
System.SerializableAttribute(),
System.Diagnostics.DebuggerStepThroughAttribute(),
System.ComponentModel.DesignerCategoryAttribute("code"),
System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
Public Class EnvioExporta


    Private uFEmbarqField As EnvioExportaUFEmbarq

    Private xLocEmbarqField As String

    Private xLocDespachoField As String

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property UFEmbarq() As EnvioExportaUFEmbarq
        Get
            Return Me.uFEmbarqField
        End Get
        Set(value As EnvioExportaUFEmbarq)
            Me.uFEmbarqField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property xLocEmbarq() As String
        Get
            Return Me.xLocEmbarqField
        End Get
        Set(value As String)
            Me.xLocEmbarqField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property xLocDespacho() As String
        Get
            Return Me.xLocDespachoField
        End Get
        Set(value As String)
            Me.xLocDespachoField = value
        End Set
    End Property
End Class

''' <summary>
''' Three optional text children, each left out when Nothing. An instance with nothing assigned
''' serializes to an element with no children.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
System.SerializableAttribute(),
System.Diagnostics.DebuggerStepThroughAttribute(),
System.ComponentModel.DesignerCategoryAttribute("code"),
System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
Public Class EnvioCompra


    Private xNEmpField As String

    Private xPedField As String

    Private xContField As String

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property xNEmp() As String
        Get
            Return Me.xNEmpField
        End Get
        Set(value As String)
            Me.xNEmpField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property xPed() As String
        Get
            Return Me.xPedField
        End Get
        Set(value As String)
            Me.xPedField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property xCont() As String
        Get
            Return Me.xContField
        End Get
        Set(value As String)
            Me.xContField = value
        End Set
    End Property
End Class

''' <summary>
''' Two text children and six Decimals with no Specified flags, so every Decimal is written on each
''' serialization and unassigned ones appear as 0. Example: setting only vFor = 500 writes qTotMes,
''' qTotAnt, qTotGer, vTotDed and vLiqFor as 0 next to vFor 500. The class neither totals nor
''' subtracts, so qTotGer and vLiqFor hold whatever the caller stores.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
System.SerializableAttribute(),
System.Diagnostics.DebuggerStepThroughAttribute(),
System.ComponentModel.DesignerCategoryAttribute("code"),
System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
Public Class EnvioCana


    Private safraField As String

    Private refField As String

    ''' <summary>
    ''' Decimals keep their scale when written, so 1.50D appears as 1.50 rather than 1.5.
    ''' </summary>
    Private qTotMesField As Decimal

    Private qTotAntField As Decimal

    Private qTotGerField As Decimal

    Private vForField As Decimal

    ''' <summary>
    ''' Not derived from vFor or any other member; it carries whatever value the caller stores.
    ''' </summary>
    Private vTotDedField As Decimal

    Private vLiqForField As Decimal

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property safra() As String
        Get
            Return Me.safraField
        End Get
        Set(value As String)
            Me.safraField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property ref() As String
        Get
            Return Me.refField
        End Get
        Set(value As String)
            Me.refField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property qTotMes() As Decimal
        Get
            Return Me.qTotMesField
        End Get
        Set(value As Decimal)
            Me.qTotMesField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property qTotAnt() As Decimal
        Get
            Return Me.qTotAntField
        End Get
        Set(value As Decimal)
            Me.qTotAntField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property qTotGer() As Decimal
        Get
            Return Me.qTotGerField
        End Get
        Set(value As Decimal)
            Me.qTotGerField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property vFor() As Decimal
        Get
            Return Me.vForField
        End Get
        Set(value As Decimal)
            Me.vForField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property vTotDed() As Decimal
        Get
            Return Me.vTotDedField
        End Get
        Set(value As Decimal)
            Me.vTotDedField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property vLiqFor() As Decimal
        Get
            Return Me.vLiqForField
        End Get
        Set(value As Decimal)
            Me.vLiqForField = value
        End Set
    End Property
End Class

''' <summary>
''' Six text children, each left out when Nothing. fone is tagged nonNegativeInteger but held as a
''' String.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
System.SerializableAttribute(),
System.Diagnostics.DebuggerStepThroughAttribute(),
System.ComponentModel.DesignerCategoryAttribute("code"),
System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
Public Class EnvioRespTecnico


    Private cNPJField As String

    Private xContatoField As String

    Private emailField As String

    Private foneField As String

    ''' <summary>
    ''' idCSRT and hashCSRT are plain strings. Nothing in this class works out or checks hashCSRT,
    ''' so the caller supplies its final text.
    ''' </summary>
    Private idCSRTField As String

    Private hashCSRTField As String

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property CNPJ() As String
        Get
            Return Me.cNPJField
        End Get
        Set(value As String)
            Me.cNPJField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property xContato() As String
        Get
            Return Me.xContatoField
        End Get
        Set(value As String)
            Me.xContatoField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property email() As String
        Get
            Return Me.emailField
        End Get
        Set(value As String)
            Me.emailField = value
        End Set
    End Property

    ''' <summary>
    ''' The text is stored unchanged, so any separators the caller includes stay in the value.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
    Public Property fone() As String
        Get
            Return Me.foneField
        End Get
        Set(value As String)
            Me.foneField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property idCSRT() As String
        Get
            Return Me.idCSRTField
        End Get
        Set(value As String)
            Me.idCSRTField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property hashCSRT() As String
        Get
            Return Me.hashCSRTField
        End Get
        Set(value As String)
            Me.hashCSRTField = value
        End Set
    End Property
End Class
End Namespace
