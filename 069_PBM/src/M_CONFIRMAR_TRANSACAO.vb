' XML request for the CONFIRMAR_TRANSACAO operation: a CONFIRMAR_TRANSACAO_PARAM root with a
' CREDENCIADO child and CARTAO, CPF, TRANSID and DOCFISCAL text elements.
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Xml
Imports System.Xml.Serialization


Public Class M_CONFIRMAR_TRANSACAO

    Public Class CREDENCIADO

        <XmlElement("CODACESSO")> _
        Public Property CodigoAcesso() As String

        <XmlElement("SENHA")> _
        Public Property SenhaAcesso() As String

    End Class

    <XmlRoot("CONFIRMAR_TRANSACAO_PARAM")> _
    Public Class CONFIRMAR_TRANSACAO

        ''' <summary>
        ''' Its own CREDENCIADO type, with the same shape as in the other messages but not
        ''' interchangeable with them.
        ''' </summary>
        <XmlElement("CREDENCIADO")> _
        Public Credenciado As M_CONFIRMAR_TRANSACAO.CREDENCIADO

        <XmlElement("CARTAO")> _
        Public CARTAO As String

        <XmlElement("CPF")> _
        Public CPF As String

        <XmlElement("TRANSID")> _
        Public TRANSID As String

        <XmlElement("DOCFISCAL")> _
        Public DOCFISCAL As String

    End Class


End Class
