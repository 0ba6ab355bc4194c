' Defines the XML request message for closing a transaction, shaped for XmlSerializer with the
' root element FECHAR_TRANSACAO_PARAM. The root carries the credential block, card, CPF,
' transaction ID, a wrapped product list, payment form, authorized value and card password. Each
' product nests its own prescriber block. Every value, amounts and dates included, is a string, so
' the caller formats them before serializing.
Imports System.Xml.Serialization

Public Class M_FECHAR_TRANSACAO


    ''' <summary>
    ''' This class is distinct from the CREDENCIADO nested in M_VALIDAR_PRODUTOS, even though both
    ''' serialize as CODACESSO and SENHA.
    ''' </summary>
    Public Class CREDENCIADO
        <XmlElement("CODACESSO")>
        Public Property CodigoAcesso As String
        <XmlElement("SENHA")>
        Public Property SenhaAcesso As String
    End Class

    Public Class PRESCRITOR
        ''' <summary>
        ''' These members have no attributes, so XmlSerializer writes each one as an element with
        ''' the same name as the property.
        ''' </summary>
        Public Property TIPOPRESCRITOR As String
        Public Property UFPRESCRITOR As String
        Public Property NUMPRESCRITOR As String
        Public Property NUMRECEITA As String
        Public Property DATARECEITA As String
    End Class

    Public Class PRODUTO
        Public Property CODBARRAS As String
        <XmlElement("PRESCRITOR")>
        Public Property PRESCRITOR As PRESCRITOR
    End Class

    <XmlRoot("FECHAR_TRANSACAO_PARAM")>
    Public Class FECHAR_TRANSACAO

        ''' <summary>
        ''' This is a public field rather than a property, and XmlSerializer serializes public
        ''' fields the same way.
        ''' </summary>
        <XmlElement("CREDENCIADO")>
        Public Credenciado As CREDENCIADO
        <XmlElement("CARTAO")>
        Public Property Cartao As String
        <XmlElement("CPF")>
        Public Property CPF As String
        <XmlElement("TRANSID")>
        Public Property TRANSID As String
        ''' <summary>
        ''' Produces a PRODUTOS wrapper element with one PRODUTO child per array entry. When the
        ''' array is Nothing, the wrapper is left out.
        ''' </summary>
        <XmlArray("PRODUTOS"), XmlArrayItem("PRODUTO")>
        Public Property PRODUTOS() As PRODUTO()
        <XmlElement("FORMAPAGTO")>
        Public Property FORMAPAGTO As String
        <XmlElement("VALORAUT")>
        Public Property VALORAUT As String
        <XmlElement("SENHA_CARTAO")>
        Public Property SENHA_CARTAO As String
    End Class

End Class
