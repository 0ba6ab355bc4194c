' XML request for the ABRIR_TRANSACAO operation, built for XmlSerializer. The outer class only
' groups the nested types. An ABRIR_TRANSACAO instance becomes an ABRIR_TRANSACAO_PARAM document
' with a CREDENCIADO child and plain text elements.
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Xml
Imports System.Xml.Serialization


Public Class M_ABRIR_TRANSACAO

    Public Class CREDENCIADO

        <XmlElement("CODACESSO")> _
        Public Property CodigoAcesso() As String

        <XmlElement("SENHA")> _
        Public Property SenhaAcesso() As String

    End Class

    <XmlRoot("ABRIR_TRANSACAO_PARAM")> _
    Public Class ABRIR_TRANSACAO

        ''' <summary>
        ''' If this is Nothing, the CREDENCIADO element is left out entirely.
        ''' </summary>
        <XmlElement("CREDENCIADO")> _
        Public Credenciado As M_ABRIR_TRANSACAO.CREDENCIADO

        <XmlElement("CARTAO")> _
        Public Cartao As String

        <XmlElement("CPF")> _
        Public CPF As String

        <XmlElement("OPERADOR")> _
        Public Operador As String

        ''' <summary>
        ''' Written as NUM_BALCONISTA; the member name does not appear in the XML.
        ''' </summary>
        <XmlElement("NUM_BALCONISTA")> _
        Public Vendedor As String

        <XmlElement("CNPJ")> _
        Public CNPJ As String


    End Class


End Class
