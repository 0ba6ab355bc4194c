' Defines the XML shapes that XmlSerializer reads and writes for two root elements: Envio, a
' document with scalar settings and nested blocks, and EnvioEvento, an event request nested as
' EnvioEvento, then Evento, then EveInf, then Evedet. Each class is a plain property bag over
' private fields with no logic, so the attributes decide the XML: element names come from the
' property names, and elements are written in the order the properties are declared. Absent
' reference members are left out. Value-type members are always written unless a matching
' Specified flag says otherwise. The event chain down to Evedet is created by field initializers,
' so a new EnvioEvento can be filled in through nested properties without building the parts
' first.
Imports System.Xml.Serialization

Namespace Invoicy
#Region "Envio"
    ''' <summary>
    ''' Root element named Envio with no namespace. Its type is anonymous, so no named schema type
    ''' is produced for it. None of its fields has an initializer, so every nested block and array
    ''' starts as Nothing and appears in the XML only after the caller assigns it. Renaming or
    ''' reordering the properties below changes the element names or their order in the output.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True), _
    System.Xml.Serialization.XmlRootAttribute(Namespace:="", IsNullable:=False)> _
    Public Class Envio

        ''' <summary>
        ''' Backing fields hold exactly what the properties set; no defaults, trimming or checks are
        ''' applied anywhere in the class.
        ''' </summary>
        Private modeloDocumentoField As String

        ''' <summary>
        ''' Decimal is a value type with no Specified companion, so Versao is always written, as 0
        ''' if the caller never sets it.
        ''' </summary>
        Private versaoField As Decimal

        Private chaveParceiroField As String

        Private chaveAcessoField As String

        Private imprimirField As String

        Private apelidoImpressoraField As String

        Private imprimirDuasViasField As String

        Private parametrosField As EnvioParametros

        Private ideField As EnvioIde

        Private emitField As EnvioEmit

        Private destField As EnvioDest

        Private retiradaField As EnvioRetirada

        Private entregaField As EnvioEntrega

        ''' <summary>
        ''' The three array fields serialize as a wrapper element holding one child per entry. A
        ''' Nothing array leaves the wrapper out, while an empty array writes an empty wrapper.
        ''' </summary>
        Private autXMLField() As EnvioAutXMLItem

        Private detField() As EnvioDetItem

        Private totalField As EnvioTotal

        Private transpField As EnvioTransp

        Private cobrField As EnvioCobr

        Private pagField() As EnvioPagItem

        ''' <summary>
        ''' vTroco is the only optional value-type member of Envio, and it works together with the
        ''' flag below.
        ''' </summary>
        Private vTrocoField As Decimal

        ''' <summary>
        ''' XmlSerializer pairs this flag with vTroco by the name vTrocoSpecified: on writing it
        ''' controls whether vTroco is emitted, and on reading it becomes True when the element is
        ''' present.
        ''' </summary>
        Private vTrocoFieldSpecified As Boolean

        Private infIntermedField As EnvioInfIntermed

        Private infAdicField As EnvioInfAdic

        Private infSuplemField As EnvioInfSuplem

        Private exportaField As EnvioExporta

        Private compraField As EnvioCompra

        Private canaField As EnvioCana

        Private respTecnicoField As EnvioRespTecnico

        ''' <summary>
        ''' Unqualified form writes the element without a namespace prefix, matching the empty
        ''' namespace declared on the root.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property ModeloDocumento() As String
            Get
                Return Me.modeloDocumentoField
            End Get
            Set(value As String)
                Me.modeloDocumentoField = value
            End Set
        End Property

        ''' <summary>
        ''' Written through the invariant culture, so the decimal separator is always a dot. For
        ''' example, a Versao of 2.5D becomes &lt;Versao&gt;2.5&lt;/Versao&gt; on any machine, and
        ''' 2.50D keeps its scale as 2.50.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property Versao() As Decimal
            Get
                Return Me.versaoField
            End Get
            Set(value As Decimal)
                Me.versaoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property ChaveParceiro() As String
            Get
                Return Me.chaveParceiroField
            End Get
            Set(value As String)
                Me.chaveParceiroField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property ChaveAcesso() As String
            Get
                Return Me.chaveAcessoField
            End Get
            Set(value As String)
                Me.chaveAcessoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property Imprimir() As String
            Get
                Return Me.imprimirField
            End Get
            Set(value As String)
                Me.imprimirField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property ApelidoImpressora() As String
            Get
                Return Me.apelidoImpressoraField
            End Get
            Set(value As String)
                Me.apelidoImpressoraField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property ImprimirDuasVias() As String
            Get
                Return Me.imprimirDuasViasField
            End Get
            Set(value As String)
                Me.imprimirDuasViasField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property Parametros() As EnvioParametros
            Get
                Return Me.parametrosField
            End Get
            Set(value As EnvioParametros)
                Me.parametrosField = value
            End Set
        End Property

        ''' <summary>
        ''' Element names copy the property names letter for letter, so ide, emit and dest are
        ''' written in lower case while ModeloDocumento and Parametros start with a capital.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property ide() As EnvioIde
            Get
                Return Me.ideField
            End Get
            Set(value As EnvioIde)
                Me.ideField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property emit() As EnvioEmit
            Get
                Return Me.emitField
            End Get
            Set(value As EnvioEmit)
                Me.emitField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property dest() As EnvioDest
            Get
                Return Me.destField
            End Get
            Set(value As EnvioDest)
                Me.destField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property retirada() As EnvioRetirada
            Get
                Return Me.retiradaField
            End Get
            Set(value As EnvioRetirada)
                Me.retiradaField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property entrega() As EnvioEntrega
            Get
                Return Me.entregaField
            End Get
            Set(value As EnvioEntrega)
                Me.entregaField = value
            End Set
        End Property

        ''' <summary>
        ''' With XmlArray and XmlArrayItem together, two entries serialize as
        ''' &lt;autXML&gt;&lt;autXMLItem/&gt;&lt;autXMLItem/&gt;&lt;/autXML&gt;. Because the item
        ''' IsNullable is False, Nothing entries are skipped rather than written as nil elements.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     System.Xml.Serialization.XmlArrayItemAttribute("autXMLItem", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
        Public Property autXML() As EnvioAutXMLItem()
            Get
                Return Me.autXMLField
            End Get
            Set(value As EnvioAutXMLItem())
                Me.autXMLField = value
            End Set
        End Property

        ''' <summary>
        ''' Same wrapping as autXML: each EnvioDetItem becomes a detItem child inside a det element,
        ''' in array order, so the array index decides document order.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     System.Xml.Serialization.XmlArrayItemAttribute("detItem", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
        Public Property det() As EnvioDetItem()
            Get
                Return Me.detField
            End Get
            Set(value As EnvioDetItem())
                Me.detField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property total() As EnvioTotal
            Get
                Return Me.totalField
            End Get
            Set(value As EnvioTotal)
                Me.totalField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property transp() As EnvioTransp
            Get
                Return Me.transpField
            End Get
            Set(value As EnvioTransp)
                Me.transpField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property cobr() As EnvioCobr
            Get
                Return Me.cobrField
            End Get
            Set(value As EnvioCobr)
                Me.cobrField = value
            End Set
        End Property

        ''' <summary>
        ''' Each EnvioPagItem becomes a pagItem inside a pag wrapper. A Nothing array omits pag
        ''' entirely.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     System.Xml.Serialization.XmlArrayItemAttribute("pagItem", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
        Public Property pag() As EnvioPagItem()
            Get
                Return Me.pagField
            End Get
            Set(value As EnvioPagItem())
                Me.pagField = value
            End Set
        End Property

        ''' <summary>
        ''' Setting a value here is not enough to emit it. For example, vTroco = 5.5D with
        ''' vTrocoSpecified left False writes nothing, and setting vTrocoSpecified to True then
        ''' writes &lt;vTroco&gt;5.5&lt;/vTroco&gt;.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property vTroco() As Decimal
            Get
                Return Me.vTrocoField
            End Get
            Set(value As Decimal)
                Me.vTrocoField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML; it is read only through the Specified
        ''' naming rule described on vTrocoFieldSpecified.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property vTrocoSpecified() As Boolean
            Get
                Return Me.vTrocoFieldSpecified
            End Get
            Set(value As Boolean)
                Me.vTrocoFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property infIntermed() As EnvioInfIntermed
            Get
                Return Me.infIntermedField
            End Get
            Set(value As EnvioInfIntermed)
                Me.infIntermedField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property infAdic() As EnvioInfAdic
            Get
                Return Me.infAdicField
            End Get
            Set(value As EnvioInfAdic)
                Me.infAdicField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property infSuplem() As EnvioInfSuplem
            Get
                Return Me.infSuplemField
            End Get
            Set(value As EnvioInfSuplem)
                Me.infSuplemField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property exporta() As EnvioExporta
            Get
                Return Me.exportaField
            End Get
            Set(value As EnvioExporta)
                Me.exportaField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property compra() As EnvioCompra
            Get
                Return Me.compraField
            End Get
            Set(value As EnvioCompra)
                Me.compraField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property cana() As EnvioCana
            Get
                Return Me.canaField
            End Get
            Set(value As EnvioCana)
                Me.canaField = value
            End Set
        End Property

        ''' <summary>
        ''' Serialized as an element named RespTecnico with a capital R, unlike the lower-case names
        ''' of the surrounding blocks.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property RespTecnico() As EnvioRespTecnico
            Get
                Return Me.respTecnicoField
            End Get
            Set(value As EnvioRespTecnico)
                Me.respTecnicoField = value
            End Set
        End Property
    End Class

#End Region

    ''' <summary>
    ''' Second root element, named EnvioEvento, also with no namespace and an anonymous type. Unlike
    ''' Envio, it creates its Evento child in a field initializer, so the event subtree exists as
    ''' soon as the object is constructed.
    ''' </summary>
    <SerializableAttribute(),
   System.Diagnostics.DebuggerStepThroughAttribute(),
   System.ComponentModel.DesignerCategoryAttribute("code"),
   System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True),
   System.Xml.Serialization.XmlRootAttribute(Namespace:="", IsNullable:=False),
   System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0")>
    Public Class EnvioEvento

        Private _modeloDocumento As String

        ''' <summary>
        ''' Versao is a String here, unlike the Decimal in Envio, so the text is written exactly as
        ''' assigned with no numeric formatting and no check.
        ''' </summary>
        Private _versao As String

        Private _chaveAcesso As String

        Private _chaveParceiro As String

        Private _imprimir As String

        Private _apelidoImpressora As String

        ''' <summary>
        ''' Created up front so callers can write EnvioEvento.Evento.EveInf.Evedet values directly.
        ''' On deserialization the constructor runs first, so a document with no Evento element
        ''' still yields a non-Nothing, empty Evento.
        ''' </summary>
        Private _evento As New EnvioEventoEvento

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property ModeloDocumento() As String
            Get
                Return Me._modeloDocumento
            End Get
            Set(value As String)
                Me._modeloDocumento = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property Versao() As String
            Get
                Return Me._versao
            End Get
            Set(value As String)
                Me._versao = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property ChaveAcesso() As String
            Get
                Return Me._chaveAcesso
            End Get
            Set(value As String)
                Me._chaveAcesso = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property ChaveParceiro() As String
            Get
                Return Me._chaveParceiro
            End Get
            Set(value As String)
                Me._chaveParceiro = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property Imprimir() As String
            Get
                Return Me._imprimir
            End Get
            Set(value As String)
                Me._imprimir = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property ApelidoImpressora() As String
            Get
                Return Me._apelidoImpressora
            End Get
            Set(value As String)
                Me._apelidoImpressora = value
            End Set
        End Property

        ''' <summary>
        ''' Assigning Nothing drops the Evento element from the output; otherwise the instance
        ''' created by the field initializer is used.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property Evento() As EnvioEventoEvento
            Get
                Return Me._evento
            End Get
            Set(value As EnvioEventoEvento)
                Me._evento = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Has no XmlRoot, so it appears only as the Evento element of EnvioEvento, with the element
    ''' name taken from that property.
    ''' </summary>
    <SerializableAttribute(),
   System.Diagnostics.DebuggerStepThroughAttribute(),
   System.ComponentModel.DesignerCategoryAttribute("code"),
   System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True),
   System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0")>
    Public Class EnvioEventoEvento

        Private _ntfCnpjEmissor As String

        Private _ntfNumero As String

        Private _ntfSerie As String

        Private _tpAmb As String

        Private _chaAcesso As String

        ''' <summary>
        ''' Pre-created like _evento, so Evento.EveInf is never Nothing unless a caller sets it so.
        ''' </summary>
        Private _eveInf As New EnvioEventoEventoEveInf

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property NtfCnpjEmissor() As String
            Get
                Return Me._ntfCnpjEmissor
            End Get
            Set(value As String)
                Me._ntfCnpjEmissor = value
            End Set
        End Property

        ''' <summary>
        ''' Typed in the XML as nonNegativeInteger while held as a String in code, so any number
        ''' formatting is up to the caller.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
        Public Property NtfNumero() As String
            Get
                Return Me._ntfNumero
            End Get
            Set(value As String)
                Me._ntfNumero = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property NtfSerie() As String
            Get
                Return Me._ntfSerie
            End Get
            Set(value As String)
                Me._ntfSerie = value
            End Set
        End Property

        ''' <summary>
        ''' Uses the same schema typing as NtfNumero: a nonNegativeInteger element backed by a
        ''' String.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
        Public Property tpAmb() As String
            Get
                Return Me._tpAmb
            End Get
            Set(value As String)
                Me._tpAmb = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property ChaAcesso() As String
            Get
                Return Me._chaAcesso
            End Get
            Set(value As String)
                Me._chaAcesso = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property EveInf() As EnvioEventoEventoEveInf
            Get
                Return Me._eveInf
            End Get
            Set(value As EnvioEventoEventoEveInf)
                Me._eveInf = value
            End Set
        End Property
    End Class


    <SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True),
    System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0")>
    Public Class EnvioEventoEventoEveInf

        ''' <summary>
        ''' Date is a value type with no Specified flag, so EveDh is always emitted. If never set,
        ''' it is written as the default Date value, 0001-01-01T00:00:00.
        ''' </summary>
        Private _eveDh As Date

        Private _eveFusoHorario As String

        Private _eveTp As String

        Private _evenSeq As String

        ''' <summary>
        ''' Pre-created, completing the chain EnvioEvento, then Evento, then EveInf, then Evedet,
        ''' that exists without explicit construction.
        ''' </summary>
        Private _evedet As New EnvioEventoEventoEveInfEvedet

        ''' <summary>
        ''' Serialized as xs:dateTime, and the offset follows the value's Kind. A Utc value gets a
        ''' trailing Z, a Local value gets the machine's offset, and an Unspecified value gets no
        ''' offset.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property EveDh() As Date
            Get
                Return Me._eveDh
            End Get
            Set(value As Date)
                Me._eveDh = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property EveFusoHorario() As String
            Get
                Return Me._eveFusoHorario
            End Get
            Set(value As String)
                Me._eveFusoHorario = value
            End Set
        End Property

        ''' <summary>
        ''' Another nonNegativeInteger element stored as a String, like NtfNumero and tpAmb.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
        Public Property EveTp() As String
            Get
                Return Me._eveTp
            End Get
            Set(value As String)
                Me._eveTp = value
            End Set
        End Property

        ''' <summary>
        ''' Plain String element with no schema data type, so the text is written as assigned.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property EvenSeq() As String
            Get
                Return Me._evenSeq
            End Get
            Set(value As String)
                Me._evenSeq = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property Evedet() As EnvioEventoEventoEveInfEvedet
            Get
                Return Me._evedet
            End Get
            Set(value As EnvioEventoEventoEveInfEvedet)
                Me._evedet = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Last pre-created level of the event chain. Each String member is emitted only when not
    ''' Nothing, so callers fill just the members their event needs and the rest stay out of the
    ''' XML.
    ''' </summary>
    <SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True),
    System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0")>
    Public Class EnvioEventoEventoEveInfEvedet

        Private _eveDesc As String

        Private _eveCorrecao As String

        Private _eveCondUso As String

        Private _evexJust As String

        Private _evenProt As String

        ''' <summary>
        ''' Unlike the levels above it, this field has no initializer, so it stays Nothing and is
        ''' omitted until a caller assigns an instance.
        ''' </summary>
        Private _comprovanteEntrega As EnvioEventoEventoEveInfEvedetComprovanteEntrega

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property EveDesc() As String
            Get
                Return Me._eveDesc
            End Get
            Set(value As String)
                Me._eveDesc = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property EveCorrecao() As String
            Get
                Return Me._eveCorrecao
            End Get
            Set(value As String)
                Me._eveCorrecao = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property EveCondUso() As String
            Get
                Return Me._eveCondUso
            End Get
            Set(value As String)
                Me._eveCondUso = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property EvexJust() As String
            Get
                Return Me._evexJust
            End Get
            Set(value As String)
                Me._evexJust = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property EvenProt() As String
            Get
                Return Me._evenProt
            End Get
            Set(value As String)
                Me._evenProt = value
            End Set
        End Property

        ''' <summary>
        ''' On reading, this stays Nothing when the source XML has no ComprovanteEntrega element, so
        ''' callers must check it before reaching into it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property ComprovanteEntrega() As EnvioEventoEventoEveInfEvedetComprovanteEntrega
            Get
                Return Me._comprovanteEntrega
            End Get
            Set(value As EnvioEventoEventoEveInfEvedetComprovanteEntrega)
                Me._comprovanteEntrega = value
            End Set
        End Property
    End Class

End Namespace
