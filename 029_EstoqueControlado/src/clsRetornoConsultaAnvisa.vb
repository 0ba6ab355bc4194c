''' <summary>
''' Groups the types that XmlSerializer maps onto a transmissaoSNGPC XML document, one returned by
''' an ANVISA query. The root type holds a single cabecalho child. The header type exposes six
''' string properties, one per child element, matched by exact, case-sensitive element name. Every
''' value, dates included, stays as raw text, so parsing and format checks are left to the caller.
''' Elements missing from the XML leave the matching property Nothing.
''' </summary>
Public Class clsRetornoConsultaAnvisa


    ''' <summary>
    ''' AnonymousType keeps this type out of any schema as a named type. XmlRoot with an empty
    ''' namespace and IsNullable False binds the root element transmissaoSNGPC with no namespace.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True),
    System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=False)>
    Public Class transmissaoSNGPC

        Private cabecalhoField As transmissaoSNGPCCabecalho

        ''' <summary>
        ''' Filled from the cabecalho element; it stays Nothing if that element is absent.
        ''' </summary>
        Public Property cabecalho() As transmissaoSNGPCCabecalho
            Get
                Return Me.cabecalhoField
            End Get
            Set(ByVal value As transmissaoSNGPCCabecalho)
                Me.cabecalhoField = value
            End Set
        End Property
    End Class

    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
    Public Class transmissaoSNGPCCabecalho

        Private cODIGOHASHField As String

        Private dATATRANSMISSAOField As String

        Private dATAVALIDACAOField As String

        Private iNICIOREFERENCIAField As String

        Private fIMREFERENCIAField As String

        Private mENSAGEMVALIDACAOField As String

        Public Property CODIGOHASH() As String
            Get
                Return Me.cODIGOHASHField
            End Get
            Set(ByVal value As String)
                Me.cODIGOHASHField = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as the text sent in the XML; no date parsing happens here.
        ''' </summary>
        Public Property DATATRANSMISSAO() As String
            Get
                Return Me.dATATRANSMISSAOField
            End Get
            Set(ByVal value As String)
                Me.dATATRANSMISSAOField = value
            End Set
        End Property

        Public Property DATAVALIDACAO() As String
            Get
                Return Me.dATAVALIDACAOField
            End Get
            Set(ByVal value As String)
                Me.dATAVALIDACAOField = value
            End Set
        End Property

        Public Property INICIOREFERENCIA() As String
            Get
                Return Me.iNICIOREFERENCIAField
            End Get
            Set(ByVal value As String)
                Me.iNICIOREFERENCIAField = value
            End Set
        End Property

        Public Property FIMREFERENCIA() As String
            Get
                Return Me.fIMREFERENCIAField
            End Get
            Set(ByVal value As String)
                Me.fIMREFERENCIAField = value
            End Set
        End Property

        Public Property MENSAGEMVALIDACAO() As String
            Get
                Return Me.mENSAGEMVALIDACAOField
            End Get
            Set(ByVal value As String)
                Me.mENSAGEMVALIDACAOField = value
            End Set
        End Property
    End Class
End Class
