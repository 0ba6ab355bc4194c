' Defines, for XmlSerializer, the XML layout of a sales upload: a root element registros holding
' one cabecalho element and any number of registro elements, one per installment.
' ClassConciliadora fills these objects and serializes them through
' Integracoes.ClassPublicas.Gerar before the upload. Elements take their property names, and the
' nested types are anonymous, so no type names appear in the XML. XMLEnvioVenda itself has no
' members and only groups the three classes under one name.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace XMLConciliadora
Public Class XMLEnvioVenda

    ''' <summary>
    ''' The root element is named after the class, registros, with no namespace.
    ''' </summary>
    <System.ComponentModel.DesignerCategoryAttribute("code"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=False)>
    Public Class registros

        ''' <summary>
        ''' The header element; ExecutarUP creates it once and rewrites its dates and lot for each
        ''' sale day.
        ''' </summary>
        Private cabecalhoField As XMLEnvioVenda.registrosCabecalho

        ''' <summary>
        ''' The XmlElement attribute on registro makes each array item a sibling registro element
        ''' directly under the root, with no wrapping list element. A Nothing array writes no
        ''' registro elements, a case EnviarVendas never serializes.
        ''' </summary>
        Private registroField() As XMLEnvioVenda.registrosRegistro

        Public Property cabecalho() As XMLEnvioVenda.registrosCabecalho
            Get
                Return Me.cabecalhoField
            End Get
            Set(ByVal value As XMLEnvioVenda.registrosCabecalho)
                Me.cabecalhoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("registro")>
        Public Property registro() As XMLEnvioVenda.registrosRegistro()
            Get
                Return Me.registroField
            End Get
            Set(ByVal value As XMLEnvioVenda.registrosRegistro())
                Me.registroField = value
            End Set
        End Property

    End Class

    <System.ComponentModel.DesignerCategoryAttribute("code"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
    Public Class registrosCabecalho

        ''' <summary>
        ''' Unsigned 16-bit, from 0 to 65535; ClassConciliadora fills it from ClientId with CUShort.
        ''' </summary>
        Private empresaField As UInt16

        ''' <summary>
        ''' Dates are plain strings written exactly as given; ClassConciliadora sets both to the
        ''' same day, in the form returned by objDATA.SToC.
        ''' </summary>
        Private dataInicialField As String

        Private dataFinalField As String

        Private versaoField As String

        ''' <summary>
        ''' Lot number for the day; ExecutarUP reads it from the integration INI or derives it from
        ''' the day key, and GravarVendasEnviadas stores it back.
        ''' </summary>
        Private loteField As Integer

        Private nomeSistemaField As String

        Public Property Empresa() As UInt16
            Get
                Return Me.empresaField
            End Get
            Set(ByVal value As UInt16)
                Me.empresaField = value
            End Set
        End Property

        Public Property DataInicial() As String
            Get
                Return Me.dataInicialField
            End Get
            Set(ByVal value As String)
                Me.dataInicialField = value
            End Set
        End Property

        Public Property DataFinal() As String
            Get
                Return Me.dataFinalField
            End Get
            Set(ByVal value As String)
                Me.dataFinalField = value
            End Set
        End Property

        Public Property Versao() As String
            Get
                Return Me.versaoField
            End Get
            Set(ByVal value As String)
                Me.versaoField = value
            End Set
        End Property

        Public Property Lote() As Integer
            Get
                Return Me.loteField
            End Get
            Set(ByVal value As Integer)
                Me.loteField = value
            End Set
        End Property

        Public Property NomeSistema() As String
            Get
                Return Me.nomeSistemaField
            End Get
            Set(ByVal value As String)
                Me.nomeSistemaField = value
            End Set
        End Property

    End Class

    <System.ComponentModel.DesignerCategoryAttribute("code"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
    Public Class registrosRegistro

        ''' <summary>
        ''' Product code; ClassConciliadora uses 99 when no mapping is found.
        ''' </summary>
        Private produtoField As Integer

        ''' <summary>
        ''' Six characters as filled by ClassConciliadora, left-padded with zeros.
        ''' </summary>
        Private codigoAutorizacaoField As String

        ''' <summary>
        ''' The same for every installment of a sale; it is also the INI key used to skip sales
        ''' already sent.
        ''' </summary>
        Private identificadorPagamentoField As String

        Private dataVendaField As String

        ''' <summary>
        ''' DataVencimento, Terminal, Operadora and Modalidade are never set by ClassConciliadora;
        ''' XmlSerializer leaves out the elements of strings that are Nothing.
        ''' </summary>
        Private dataVencimentoField As String

        ''' <summary>
        ''' Amounts are already rounded to two places by ClassConciliadora. Value-type fields, these
        ''' Decimals and the Integers, are always written, even when zero.
        ''' </summary>
        Private valorVendaParcelaField As Decimal

        Private totalVendaField As Decimal

        ''' <summary>
        ''' Installment number and installment count; a single payment is sent as 0 and 0.
        ''' </summary>
        Private parcelaField As Integer

        Private totalDeParcelasField As Integer

        ''' <summary>
        ''' Typed Object with IsNullable True, so a Nothing value is still written as an element
        ''' marked xsi:nil="true"; ClassConciliadora never sets these three.
        ''' </summary>
        Private valorBrutoMoedaField As Object

        Private valorLiquidoMoedaField As Object

        Private cotacaoMoedaField As Object

        Private nSUField As String

        Private terminalField As String

        ''' <summary>
        ''' Holds "1" or "2", depending on whether the sale row has a value in tef_cod_tef.
        ''' </summary>
        Private meioCapturaField As String

        Private operadoraField As String

        Private modalidadeField As String

        Public Property Produto() As Integer
            Get
                Return Me.produtoField
            End Get
            Set(ByVal value As Integer)
                Me.produtoField = value
            End Set
        End Property

        Public Property CodigoAutorizacao() As String
            Get
                Return Me.codigoAutorizacaoField
            End Get
            Set(ByVal value As String)
                Me.codigoAutorizacaoField = value
            End Set
        End Property

        Public Property IdentificadorPagamento() As String
            Get
                Return Me.identificadorPagamentoField
            End Get
            Set(ByVal value As String)
                Me.identificadorPagamentoField = value
            End Set
        End Property

        Public Property DataVenda() As String
            Get
                Return Me.dataVendaField
            End Get
            Set(ByVal value As String)
                Me.dataVendaField = value
            End Set
        End Property

        Public Property DataVencimento() As String
            Get
                Return Me.dataVencimentoField
            End Get
            Set(ByVal value As String)
                Me.dataVencimentoField = value
            End Set
        End Property

        Public Property ValorVendaParcela() As Decimal
            Get
                Return Me.valorVendaParcelaField
            End Get
            Set(ByVal value As Decimal)
                Me.valorVendaParcelaField = value
            End Set
        End Property

        Public Property TotalVenda() As Decimal
            Get
                Return Me.totalVendaField
            End Get
            Set(ByVal value As Decimal)
                Me.totalVendaField = value
            End Set
        End Property

        Public Property Parcela() As Integer
            Get
                Return Me.parcelaField
            End Get
            Set(ByVal value As Integer)
                Me.parcelaField = value
            End Set
        End Property

        Public Property TotalDeParcelas() As Integer
            Get
                Return Me.totalDeParcelasField
            End Get
            Set(ByVal value As Integer)
                Me.totalDeParcelasField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
        Public Property ValorBrutoMoeda() As Object
            Get
                Return Me.valorBrutoMoedaField
            End Get
            Set(ByVal value As Object)
                Me.valorBrutoMoedaField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
        Public Property ValorLiquidoMoeda() As Object
            Get
                Return Me.valorLiquidoMoedaField
            End Get
            Set(ByVal value As Object)
                Me.valorLiquidoMoedaField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
        Public Property CotacaoMoeda() As Object
            Get
                Return Me.cotacaoMoedaField
            End Get
            Set(ByVal value As Object)
                Me.cotacaoMoedaField = value
            End Set
        End Property

        Public Property NSU() As String
            Get
                Return Me.nSUField
            End Get
            Set(ByVal value As String)
                Me.nSUField = value
            End Set
        End Property

        Public Property Terminal() As String
            Get
                Return Me.terminalField
            End Get
            Set(ByVal value As String)
                Me.terminalField = value
            End Set
        End Property

        Public Property MeioCaptura() As String
            Get
                Return Me.meioCapturaField
            End Get
            Set(ByVal value As String)
                Me.meioCapturaField = value
            End Set
        End Property

        Public Property Operadora() As String
            Get
                Return Me.operadoraField
            End Get
            Set(ByVal value As String)
                Me.operadoraField = value
            End Set
        End Property

        Public Property Modalidade() As String
            Get
                Return Me.modalidadeField
            End Get
            Set(ByVal value As String)
                Me.modalidadeField = value
            End Set
        End Property

    End Class

End Class
End Namespace
