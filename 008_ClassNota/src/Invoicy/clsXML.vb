' Holds plain data classes that XmlSerializer turns into XML and reads back from it: Consulta and
' ParametrosConsulta are two separate root elements, Documento is a larger root that nests
' DocumentoResumo, an Eventos list and an NFSe element, and clsResposta groups a lighter
' Documento-rooted shape with two helper classes. Each attributed property only reads and writes
' its private backing field, so the XML shape comes entirely from the attributes and from the
' order in which properties are declared. Optional Date and Decimal members come paired with an
' XmlIgnore Boolean ending in Specified, which the serializer checks before writing the value and
' sets to True when it reads one. String and object members are left out whenever they are
' Nothing. No state is shared between classes, and the only ordering rule is to set an optional
' value type and its flag before serializing.
Imports System.Xml.Serialization

Namespace Invoicy
#Region "Consulta"
    ''' <summary>
    ''' Maps to a root element named Consulta, taken from the class name, in no namespace.
    ''' IsNullable False means a Nothing root is never written as an xsi:nil element. Serializable
    ''' also allows runtime serialization. DebuggerStepThrough makes the debugger step over these
    ''' trivial accessors. DesignerCategory("code") keeps the class out of the visual designer.
    ''' Child elements are written in declaration order, from ModeloDocumento through
    ''' StatusDocumento.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     XmlType(AnonymousType:=True), _
     XmlRoot([Namespace]:="", IsNullable:=False)> _
    Public Class Consulta
        ''' <summary>
        ''' Unqualified form writes the child element with no prefix, and because the root namespace
        ''' is empty the name is bare: a value "X" gives
        ''' &lt;ModeloDocumento&gt;X&lt;/ModeloDocumento&gt;. When the value is Nothing, the element
        ''' is omitted.
        ''' </summary>
        <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property ModeloDocumento() As String
            Get
                Return Me.modeloDocumentoField
            End Get
            Set(value As String)
                Me.modeloDocumentoField = Value
            End Set
        End Property

        ''' <summary>
        ''' Decimal has no Specified companion here, so the element is always written: a fresh
        ''' instance emits &lt;Versao&gt;0&lt;/Versao&gt;. The serializer formats it with invariant
        ''' culture, so 1.5 is written as 1.5 in every locale.
        ''' </summary>
        <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property Versao() As Decimal
            Get
                Return Me.versaoField
            End Get
            Set(value As Decimal)
                Me.versaoField = Value
            End Set
        End Property

        ''' <summary>
        ''' The schema type is nonNegativeInteger, but the value is held as String. The serializer
        ''' therefore does not convert it to a .NET number, and there is no Integer or Long range
        ''' limit on the digits. The same pattern is used by NumeroInicial, NumeroFinal, dhUF and
        ''' StatusDocumento.
        ''' </summary>
        <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")> _
        Public Property tpAmb() As String
            Get
                Return Me.tpAmbField
            End Get
            Set(value As String)
                Me.tpAmbField = Value
            End Set
        End Property

        ''' <summary>
        ''' CnpjEmpresa and CnpjEmissor are independent strings. Either one is dropped from the
        ''' output when it is Nothing, so a query can carry one, both or neither.
        ''' </summary>
        <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property CnpjEmpresa() As String
            Get
                Return Me.cnpjEmpresaField
            End Get
            Set(value As String)
                Me.cnpjEmpresaField = Value
            End Set
        End Property

        <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property CnpjEmissor() As String
            Get
                Return Me.cnpjEmissorField
            End Get
            Set(value As String)
                Me.cnpjEmissorField = Value
            End Set
        End Property

        ''' <summary>
        ''' NumeroInicial and NumeroFinal are separate nonNegativeInteger strings. Nothing here
        ''' checks that one is smaller than the other, or that both are present.
        ''' </summary>
        <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")> _
        Public Property NumeroInicial() As String
            Get
                Return Me.numeroInicialField
            End Get
            Set(value As String)
                Me.numeroInicialField = Value
            End Set
        End Property

        <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")> _
        Public Property NumeroFinal() As String
            Get
                Return Me.numeroFinalField
            End Get
            Set(value As String)
                Me.numeroFinalField = Value
            End Set
        End Property

        <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property Serie() As String
            Get
                Return Me.serieField
            End Get
            Set(value As String)
                Me.serieField = Value
            End Set
        End Property

        ''' <summary>
        ''' Plain string element, written only when non-Nothing, with no length or format enforced
        ''' by this class.
        ''' </summary>
        <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property ChaveAcesso() As String
            Get
                Return Me.chaveAcessoField
            End Get
            Set(value As String)
                Me.chaveAcessoField = Value
            End Set
        End Property

        ''' <summary>
        ''' Written as xs:dateTime, and only when DataEmissaoInicialSpecified is True. Assigning a
        ''' date without setting the flag produces no element, because the flag defaults to False.
        ''' The Date's Kind controls the text: a Local value gets its UTC offset appended, a Utc
        ''' value gets Z, and an Unspecified value gets neither.
        ''' </summary>
        <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property DataEmissaoInicial() As Date
            Get
                Return Me.dataEmissaoInicialField
            End Get
            Set(value As Date)
                Me.dataEmissaoInicialField = Value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML. The serializer links it to
        ''' DataEmissaoInicial through the name suffix. After deserialization, False means the
        ''' element was absent, so a Date of #1/1/0001# with the flag False should be read as not
        ''' sent.
        ''' </summary>
        <XmlIgnoreAttribute()> _
        Public Property DataEmissaoInicialSpecified() As Boolean
            Get
                Return Me.dataEmissaoInicialFieldSpecified
            End Get
            Set(value As Boolean)
                Me.dataEmissaoInicialFieldSpecified = Value
            End Set
        End Property

        ''' <summary>
        ''' This date has its own flag, separate from DataEmissaoInicial, so either date can be sent
        ''' without the other.
        ''' </summary>
        <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property DataEmissaoFinal() As Date
            Get
                Return Me.dataEmissaoFinalField
            End Get
            Set(value As Date)
                Me.dataEmissaoFinalField = Value
            End Set
        End Property

        ''' <summary>
        ''' Must be set to True alongside DataEmissaoFinal, or the date is silently left out of the
        ''' output.
        ''' </summary>
        <XmlIgnoreAttribute()> _
        Public Property DataEmissaoFinalSpecified() As Boolean
            Get
                Return Me.dataEmissaoFinalFieldSpecified
            End Get
            Set(value As Boolean)
                Me.dataEmissaoFinalFieldSpecified = Value
            End Set
        End Property

        ''' <summary>
        ''' A nonNegativeInteger string like tpAmb, omitted when Nothing.
        ''' </summary>
        <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")> _
        Public Property dhUF() As String
            Get
                Return Me.dhUFField
            End Get
            Set(value As String)
                Me.dhUFField = Value
            End Set
        End Property

        ''' <summary>
        ''' A free-form string, passed through without any check on allowed values.
        ''' </summary>
        <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property EmitidoRecebido() As String
            Get
                Return Me.emitidoRecebidoField
            End Get
            Set(value As String)
                Me.emitidoRecebidoField = Value
            End Set
        End Property

        ''' <summary>
        ''' Follows the same Date and Specified pattern as the DataEmissao pair. Its flag is
        ''' independent, so the DataEmissao and DataInclusao dates can be combined in any subset.
        ''' </summary>
        <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property DataInclusaoInicial() As Date
            Get
                Return Me.dataInclusaoInicialField
            End Get
            Set(value As Date)
                Me.dataInclusaoInicialField = Value
            End Set
        End Property

        ''' <summary>
        ''' Only meaningful together with DataInclusaoInicial, and it defaults to False, so the date
        ''' is omitted unless this is set.
        ''' </summary>
        <XmlIgnoreAttribute()> _
        Public Property DataInclusaoInicialSpecified() As Boolean
            Get
                Return Me.dataInclusaoInicialFieldSpecified
            End Get
            Set(value As Boolean)
                Me.dataInclusaoInicialFieldSpecified = Value
            End Set
        End Property

        ''' <summary>
        ''' The last optional Date in Consulta. It is written only when DataInclusaoFinalSpecified
        ''' is True.
        ''' </summary>
        <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property DataInclusaoFinal() As Date
            Get
                Return Me.dataInclusaoFinalField
            End Get
            Set(value As Date)
                Me.dataInclusaoFinalField = Value
            End Set
        End Property

        ''' <summary>
        ''' Set to True by the serializer when a DataInclusaoFinal element is read, and left False
        ''' otherwise.
        ''' </summary>
        <XmlIgnoreAttribute()> _
        Public Property DataInclusaoFinalSpecified() As Boolean
            Get
                Return Me.dataInclusaoFinalFieldSpecified
            End Get
            Set(value As Boolean)
                Me.dataInclusaoFinalFieldSpecified = Value
            End Set
        End Property

        ''' <summary>
        ''' The last element written for Consulta, because properties are emitted in declaration
        ''' order.
        ''' </summary>
        <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")> _
        Public Property StatusDocumento() As String
            Get
                Return Me.statusDocumentoField
            End Get
            Set(value As String)
                Me.statusDocumentoField = Value
            End Set
        End Property

        ''' <summary>
        ''' Backing fields hold the state. XmlSerializer ignores private fields and works only
        ''' through the public properties above.
        ''' </summary>
        Private modeloDocumentoField As String

        Private versaoField As Decimal

        Private tpAmbField As String

        Private cnpjEmpresaField As String

        Private cnpjEmissorField As String

        Private numeroInicialField As String

        Private numeroFinalField As String

        Private serieField As String

        Private chaveAcessoField As String

        ''' <summary>
        ''' Until assigned, this stays at #1/1/0001#, and with its flag False it is not written at
        ''' all.
        ''' </summary>
        Private dataEmissaoInicialField As Date

        Private dataEmissaoInicialFieldSpecified As Boolean

        Private dataEmissaoFinalField As Date

        Private dataEmissaoFinalFieldSpecified As Boolean

        Private dhUFField As String

        Private emitidoRecebidoField As String

        Private dataInclusaoInicialField As Date

        Private dataInclusaoInicialFieldSpecified As Boolean

        Private dataInclusaoFinalField As Date

        Private dataInclusaoFinalFieldSpecified As Boolean

        Private statusDocumentoField As String
    End Class

    ''' <summary>
    ''' A separate root element named ParametrosConsulta in no namespace. Nothing in the shown code
    ''' nests it inside Consulta. All nine members are strings, so each element appears only when
    ''' its value is non-Nothing, in declaration order from Situacao to DocumentosResumo.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     XmlType(AnonymousType:=True), _
     XmlRoot([Namespace]:="", IsNullable:=False)> _
    Public Class ParametrosConsulta
        ''' <summary>
        ''' A plain string whose text is passed through without conversion, so the caller decides
        ''' which literal values to send.
        ''' </summary>
        <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property Situacao() As String
            Get
                Return Me.situacaoField
            End Get
            Set(value As String)
                Me.situacaoField = Value
            End Set
        End Property

        ''' <summary>
        ''' XMLCompleto, XMLLink, PDFLink, Eventos and the remaining members share one pattern:
        ''' optional text elements with no type conversion.
        ''' </summary>
        <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property XMLCompleto() As String
            Get
                Return Me.xMLCompletoField
            End Get
            Set(value As String)
                Me.xMLCompletoField = Value
            End Set
        End Property

        <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property XMLLink() As String
            Get
                Return Me.xMLLinkField
            End Get
            Set(value As String)
                Me.xMLLinkField = Value
            End Set
        End Property

        ''' <summary>
        ''' The value is a String with no base64Binary DataType. The serializer writes whatever text
        ''' it holds and does no encoding or decoding of its own.
        ''' </summary>
        <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property PDFBase64() As String
            Get
                Return Me.pDFBase64Field
            End Get
            Set(value As String)
                Me.pDFBase64Field = Value
            End Set
        End Property

        <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property PDFLink() As String
            Get
                Return Me.pDFLinkField
            End Get
            Set(value As String)
                Me.pDFLinkField = Value
            End Set
        End Property

        <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property Eventos() As String
            Get
                Return Me.eventosField
            End Get
            Set(value As String)
                Me.eventosField = Value
            End Set
        End Property

        ''' <summary>
        ''' Like the other members, it is written after the ones declared above it, which fixes its
        ''' position among the child elements.
        ''' </summary>
        <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property TipoImpressao() As String
            Get
                Return Me.tipoImpressaoField
            End Get
            Set(value As String)
                Me.tipoImpressaoField = Value
            End Set
        End Property

        <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property DocumentosDigitacao() As String
            Get
                Return Me.documentosDigitacaoField
            End Get
            Set(value As String)
                Me.documentosDigitacaoField = Value
            End Set
        End Property

        <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property DocumentosResumo() As String
            Get
                Return Me.documentosResumoField
            End Get
            Set(value As String)
                Me.documentosResumoField = Value
            End Set
        End Property

        ''' <summary>
        ''' Private storage only. XmlSerializer reaches these values only through the matching
        ''' public properties.
        ''' </summary>
        Private situacaoField As String

        Private xMLCompletoField As String

        Private xMLLinkField As String

        Private pDFBase64Field As String

        Private pDFLinkField As String

        Private eventosField As String

        Private tipoImpressaoField As String

        Private documentosDigitacaoField As String

        Private documentosResumoField As String
    End Class
#End Region
End Namespace

''' <summary>
''' Only a container for three public nested classes, referenced as clsResposta.clsXML and so on. It
''' has no members of its own, so it is never a meaningful serialization target by itself.
''' </summary>
Public Class clsResposta
    ''' <summary>
    ''' Two auto-properties with no XML attributes. When serialized as part of clsXML, the element
    ''' names are exactly CaminhoPDF and CaminhoXML, and each is omitted when Nothing.
    ''' </summary>
    Public Class CaminhoArquivo
        Public Property CaminhoPDF As String
        Public Property CaminhoXML As String
    End Class

    ''' <summary>
    ''' Holds a code and a description as strings. It appears as a &lt;Situacao&gt; element with
    ''' &lt;SitCodigo&gt; and &lt;SitDescricao&gt; children when clsXML is serialized.
    ''' </summary>
    Public Class SITUACAO
        Public Property SitCodigo As String
        Public Property SitDescricao As String
    End Class

    ''' <summary>
    ''' XmlRootAttribute renames the root to &lt;Documento&gt; instead of &lt;clsXML&gt;, which is
    ''' the same root name used by the top-level Documento class. The Type passed to the
    ''' XmlSerializer alone decides which shape a &lt;Documento&gt; text becomes. Properties with no
    ''' access modifier are Public in a VB class, so every one of them is serialized, with element
    ''' names equal to the property names.
    ''' </summary>
    <System.Xml.Serialization.XmlRootAttribute("Documento")>
    Public Class clsXML
        ''' <summary>
        ''' These document identification strings are written first, in declaration order. Each is
        ''' omitted when Nothing.
        ''' </summary>
        Property DocModelo As String
        Property DocNumero As String
        Property DocSerie As String
        Property DocChaAcesso As String

        ''' <summary>
        ''' Event-related strings. There is no array here, unlike Documento.Eventos, so only one set
        ''' of event values fits in this shape.
        ''' </summary>
        Property DocProtocolo As String
        Property DocEvenSeq As String
        Property DocEveTp As String
        Property DocEveId As String

        ''' <summary>
        ''' Two separate strings. No encoding or decoding of the PDF content happens in this class.
        ''' </summary>
        Property DocPDFBase64 As String
        Property DocPDFDownload As String

        ''' <summary>
        ''' DocDhAut is a String here but a Date with a Specified flag in DocumentoResumo, so the
        ''' same name carries text without parsing in this shape.
        ''' </summary>
        Property DocDhAut As String
        Property DocDigestValue As String

        ''' <summary>
        ''' Flat copies of a code and description, stored separately from the Situacao object below.
        ''' Setting one does not update the other.
        ''' </summary>
        Property DocSitDescricao As String
        Property DocSitCodigo As String

        ''' <summary>
        ''' Three independent strings for the document XML. Any text placed in DocXML is escaped as
        ''' element content when serialized, not embedded as raw markup.
        ''' </summary>
        Property DocXML As String
        Property DocXMLBase64 As String
        Property DocXMLDownload As String
        Property DocImpressora As String

        ''' <summary>
        ''' Nested objects become child elements holding their own properties. When either is
        ''' Nothing, its whole element is omitted.
        ''' </summary>
        Property Situacao As SITUACAO
        Property CaminhoArquivos As CaminhoArquivo
    End Class
End Class

''' <summary>
''' Top-level class outside the Invoicy namespace. It maps to a root &lt;Documento&gt; in no
''' namespace and is richer than clsResposta.clsXML. Child elements are written in declaration order
''' from DocModelo to NFSe, and only the value-typed CertDtaVencimento needs a Specified flag to be
''' left out.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 XmlType(AnonymousType:=True), _
 XmlRoot([Namespace]:="", IsNullable:=False)> _
Public Class Documento
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property DocModelo() As String
        Get
            Return Me.docModeloField
        End Get
        Set(value As String)
            Me.docModeloField = Value
        End Set
    End Property

    ''' <summary>
    ''' The number is held as a nonNegativeInteger string, so its digits pass through unchanged.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")> _
    Public Property DocNumero() As String
        Get
            Return Me.docNumeroField
        End Get
        Set(value As String)
            Me.docNumeroField = Value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property DocSerie() As String
        Get
            Return Me.docSerieField
        End Get
        Set(value As String)
            Me.docSerieField = Value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property DocChaAcesso() As String
        Get
            Return Me.docChaAcessoField
        End Get
        Set(value As String)
            Me.docChaAcessoField = Value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property DocProtocolo() As String
        Get
            Return Me.docProtocoloField
        End Get
        Set(value As String)
            Me.docProtocoloField = Value
        End Set
    End Property

    ''' <summary>
    ''' The code is a nonNegativeInteger string, while DocSitDescricao next to it is free text.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")> _
    Public Property DocSitCodigo() As String
        Get
            Return Me.docSitCodigoField
        End Get
        Set(value As String)
            Me.docSitCodigoField = Value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property DocSitDescricao() As String
        Get
            Return Me.docSitDescricaoField
        End Get
        Set(value As String)
            Me.docSitDescricaoField = Value
        End Set
    End Property

    ''' <summary>
    ''' Text placed here is XML-escaped on output, so markup inside it round-trips as text rather
    ''' than as nested elements.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property DocXML() As String
        Get
            Return Me.docXMLField
        End Get
        Set(value As String)
            Me.docXMLField = Value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property DocXMLLink() As String
        Get
            Return Me.docXMLLinkField
        End Get
        Set(value As String)
            Me.docXMLLinkField = Value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property DocPDF() As String
        Get
            Return Me.docPDFField
        End Get
        Set(value As String)
            Me.docPDFField = Value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property DocPDFLink() As String
        Get
            Return Me.docPDFLinkField
        End Get
        Set(value As String)
            Me.docPDFLinkField = Value
        End Set
    End Property

    ''' <summary>
    ''' Declared as String, unlike the Date-typed members, so the text read from XML is kept exactly
    ''' as received without dateTime parsing.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property dhRecbto() As String
        Get
            Return Me.dhRecbtoField
        End Get
        Set(value As String)
            Me.dhRecbtoField = Value
        End Set
    End Property

    ''' <summary>
    ''' Written only when CertDtaVencimentoSpecified is True. A fresh instance therefore omits it
    ''' instead of writing #1/1/0001#.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property CertDtaVencimento() As Date
        Get
            Return Me.certDtaVencimentoField
        End Get
        Set(value As Date)
            Me.certDtaVencimentoField = Value
        End Set
    End Property

    ''' <summary>
    ''' Set by the serializer to True when the element is present on read. Set it yourself before
    ''' writing.
    ''' </summary>
    <XmlIgnoreAttribute()> _
    Public Property CertDtaVencimentoSpecified() As Boolean
        Get
            Return Me.certDtaVencimentoFieldSpecified
        End Get
        Set(value As Boolean)
            Me.certDtaVencimentoFieldSpecified = Value
        End Set
    End Property

    ''' <summary>
    ''' A nonNegativeInteger string that is independent of CertDtaVencimento. Nothing in this class
    ''' computes it from that date.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")> _
    Public Property CertDiasValido() As String
        Get
            Return Me.certDiasValidoField
        End Get
        Set(value As String)
            Me.certDiasValidoField = Value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property NTEmVigor() As String
        Get
            Return Me.nTEmVigorField
        End Get
        Set(value As String)
            Me.nTEmVigorField = Value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property VersaoQRCode() As String
        Get
            Return Me.versaoQRCodeField
        End Get
        Set(value As String)
            Me.versaoQRCodeField = Value
        End Set
    End Property

    ''' <summary>
    ''' A string rather than a Boolean, so any text, not only true or false, is accepted and written
    ''' back.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property ImprimirUmaViaContingencia() As String
        Get
            Return Me.imprimirUmaViaContingenciaField
        End Get
        Set(value As String)
            Me.imprimirUmaViaContingenciaField = Value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property DocImpPrefeitura() As String
        Get
            Return Me.docImpPrefeituraField
        End Get
        Set(value As String)
            Me.docImpPrefeituraField = Value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")> _
    Public Property DocStatus() As String
        Get
            Return Me.docStatusField
        End Get
        Set(value As String)
            Me.docStatusField = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept as a separate string from CertDtaVencimento. Any time part held in that Date is
    ''' serialized independently of this value.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property CertHoraVencimento() As String
        Get
            Return Me.certHoraVencimentoField
        End Get
        Set(value As String)
            Me.certHoraVencimentoField = Value
        End Set
    End Property

    ''' <summary>
    ''' Serialized as a &lt;Resumo&gt; element containing DocumentoResumo's own children. It is
    ''' omitted entirely when Nothing.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Resumo() As DocumentoResumo
        Get
            Return Me.resumoField
        End Get
        Set(value As DocumentoResumo)
            Me.resumoField = Value
        End Set
    End Property

    ''' <summary>
    ''' Written as &lt;Eventos&gt; wrapping one &lt;EventosItem&gt; element per array entry. A
    ''' Nothing array omits the wrapper, and a zero-length array writes an empty &lt;Eventos /&gt;.
    ''' On read, the serializer builds a new array sized to the items found.
    ''' </summary>
    <XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     XmlArrayItemAttribute("EventosItem", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
    Public Property Eventos() As DocumentoEventosItem()
        Get
            Return Me.eventosField
        End Get
        Set(value As DocumentoEventosItem())
            Me.eventosField = Value
        End Set
    End Property

    ''' <summary>
    ''' A nested element whose content comes from DocumentoNFSe's own serialization attributes. It
    ''' is omitted when Nothing.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property NFSe() As DocumentoNFSe
        Get
            Return Me.nFSeField
        End Get
        Set(value As DocumentoNFSe)
            Me.nFSeField = Value
        End Set
    End Property

    Private docModeloField As String

    Private docNumeroField As String

    Private docSerieField As String

    Private docChaAcessoField As String

    Private docProtocoloField As String

    Private docSitCodigoField As String

    Private docSitDescricaoField As String

    Private docXMLField As String

    Private docXMLLinkField As String

    Private docPDFField As String

    Private docPDFLinkField As String

    Private dhRecbtoField As String

    ''' <summary>
    ''' Keeps its default date until assigned. Whether it is written depends only on
    ''' certDtaVencimentoFieldSpecified.
    ''' </summary>
    Private certDtaVencimentoField As Date

    Private certDtaVencimentoFieldSpecified As Boolean

    Private certDiasValidoField As String

    Private nTEmVigorField As String

    Private versaoQRCodeField As String

    Private imprimirUmaViaContingenciaField As String

    Private docImpPrefeituraField As String

    Private docStatusField As String

    Private certHoraVencimentoField As String

    ''' <summary>
    ''' Object-typed fields default to Nothing, so a freshly created Documento writes no Resumo,
    ''' Eventos or NFSe element.
    ''' </summary>
    Private resumoField As DocumentoResumo

    Private eventosField As DocumentoEventosItem()

    Private nFSeField As DocumentoNFSe
End Class

''' <summary>
''' Has no XmlRoot, so it is reached only as the Resumo property of Documento, which gives its
''' element name. It has three optional value-typed members, DocDataEmissao, DocDhAut and
''' DocVlrTotal, and each has its own Specified flag.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class DocumentoResumo
    ''' <summary>
    ''' Written as xs:dateTime only when DocDataEmissaoSpecified is True, with Local, Utc or
    ''' Unspecified Kind deciding whether an offset, a Z or nothing follows the time.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property DocDataEmissao() As Date
        Get
            Return Me.docDataEmissaoField
        End Get
        Set(value As Date)
            Me.docDataEmissaoField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property DocDataEmissaoSpecified() As Boolean
        Get
            Return Me.docDataEmissaoFieldSpecified
        End Get
        Set(value As Boolean)
            Me.docDataEmissaoFieldSpecified = Value
        End Set
    End Property

    ''' <summary>
    ''' A plain string. The serializer does not use it when formatting DocDataEmissao or DocDhAut,
    ''' whose offsets come from their own Kind.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property DocFusoHorario() As String
        Get
            Return Me.docFusoHorarioField
        End Get
        Set(value As String)
            Me.docFusoHorarioField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property DocDigestValue() As String
        Get
            Return Me.docDigestValueField
        End Get
        Set(value As String)
            Me.docDigestValueField = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the string DocDhAut in clsResposta.clsXML, this one is parsed as xs:dateTime on read.
    ''' Malformed text makes deserialization fail.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property DocDhAut() As Date
        Get
            Return Me.docDhAutField
        End Get
        Set(value As Date)
            Me.docDhAutField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property DocDhAutSpecified() As Boolean
        Get
            Return Me.docDhAutFieldSpecified
        End Get
        Set(value As Boolean)
            Me.docDhAutFieldSpecified = Value
        End Set
    End Property

    ''' <summary>
    ''' The destination CNPJ string and the two name strings are plain text. Each is omitted when
    ''' Nothing, and none depends on another.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property DocNomeEmitente() As String
        Get
            Return Me.docNomeEmitenteField
        End Get
        Set(value As String)
            Me.docNomeEmitenteField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property DocCNPJDestinatario() As String
        Get
            Return Me.docCNPJDestinatarioField
        End Get
        Set(value As String)
            Me.docCNPJDestinatarioField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property DocNomeDestinatario() As String
        Get
            Return Me.docNomeDestinatarioField
        End Get
        Set(value As String)
            Me.docNomeDestinatarioField = Value
        End Set
    End Property

    ''' <summary>
    ''' The Specified flag lets a zero total be told apart from an absent one. With a value of 0 and
    ''' the flag True, the output is &lt;DocVlrTotal&gt;0&lt;/DocVlrTotal&gt;, while with the flag
    ''' False nothing is written. This differs from Consulta.Versao, which is always written.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property DocVlrTotal() As Decimal
        Get
            Return Me.docVlrTotalField
        End Get
        Set(value As Decimal)
            Me.docVlrTotalField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property DocVlrTotalSpecified() As Boolean
        Get
            Return Me.docVlrTotalFieldSpecified
        End Get
        Set(value As Boolean)
            Me.docVlrTotalFieldSpecified = Value
        End Set
    End Property

    ''' <summary>
    ''' Backing storage for the properties above. The three Specified fields all start False, so a
    ''' new DocumentoResumo writes only its non-Nothing strings.
    ''' </summary>
    Private docDataEmissaoField As Date

    Private docDataEmissaoFieldSpecified As Boolean

    Private docFusoHorarioField As String

    Private docDigestValueField As String

    Private docDhAutField As Date

    Private docDhAutFieldSpecified As Boolean

    Private docNomeEmitenteField As String

    Private docCNPJDestinatarioField As String

    Private docNomeDestinatarioField As String

    Private docVlrTotalField As Decimal

    Private docVlrTotalFieldSpecified As Boolean
End Class
