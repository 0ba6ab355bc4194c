' Defines the XML request for validating products, with the root element VALIDAR_PRODUTOS_PARAM.
' It reuses the header layout of the closing request: credential, card, CPF, transaction ID and a
' wrapped PRODUTOS list. Here, though, each product carries description, quantity and price fields
' instead of a prescriber, and all of them are strings.
Imports System.Xml.Serialization

Public Class M_VALIDAR_PRODUTOS

    <XmlRoot("VALIDAR_PRODUTOS_PARAM")>
    Public Class VALIDAR_PRODUTOS
        <XmlElement("CREDENCIADO")>
        Public Credenciado As CREDENCIADO
        <XmlElement("CARTAO")>
        Public Property Cartao As String
        <XmlElement("CPF")>
        Public Property CPF As String
        <XmlElement("TRANSID")>
        Public Property TRANSID As String
        <XmlArray("PRODUTOS"), XmlArrayItem("PRODUTO")>
        Public Property PRODUTOS() As PRODUTO()
    End Class

    ''' <summary>
    ''' Serializes to the same element names as the credential in M_FECHAR_TRANSACAO, but it is a
    ''' separate type, so instances cannot be passed between the two requests.
    ''' </summary>
    Public Class CREDENCIADO
        <XmlElement("CODACESSO")>
        Public Property CodigoAcesso As String
        <XmlElement("SENHA")>
        Public Property SenhaAcesso As String
    End Class

    ''' <summary>
    ''' Every property has no attribute, so each element name matches its property name.
    ''' </summary>
    Public Class PRODUTO
        Public Property CODBARRAS As String
        Public Property DESCRICAO As String
        Public Property QTDE As String
        Public Property PRCUNITBRU As String
        Public Property PRCUNITLIQ As String
        Public Property PRCFABRICA As String
        Public Property GRUPO As String
        Public Property BLOQ_DESC As String
        Public Property ORIGEM_DESCONTO As String

    End Class
End Class
