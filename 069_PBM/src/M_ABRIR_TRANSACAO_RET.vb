' Reply to the ABRIR_TRANSACAO request. XmlSerializer reads an ABRIR_TRANSACAO_RET document into
' clsABRIR_TRANSACAO, one String property per child element. Any element missing from the XML
' leaves its property Nothing.
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Xml
Imports System.Xml.Serialization


Public Class M_ABRIR_TRANSACAO_RET

    <XmlRoot("ABRIR_TRANSACAO_RET")> _
    Public Class clsABRIR_TRANSACAO


        ''' <summary>
        ''' Every value arrives as unparsed text, so the caller decides any numeric or yes/no
        ''' reading.
        ''' </summary>
        <XmlElement("STATUS")> _
        Public Property STATUS() As String

        <XmlElement("MSG")> _
        Public Property MSG() As String

        ''' <summary>
        ''' Same element name as the TRANSID sent in the cancel and confirm requests.
        ''' </summary>
        <XmlElement("TRANSID")> _
        Public Property TRANSID() As String

        <XmlElement("NOMECREDENCIADO")> _
        Public Property NOMECREDENCIADO() As String

        <XmlElement("NOMECONVENIADO")> _
        Public Property NOMECONVENIADO() As String

        <XmlElement("PROG_DESC")> _
        Public Property PROG_DESC() As String

        <XmlElement("FIDELIDADE")> _
        Public Property FIDELIDADE() As String

        <XmlElement("SALDO_PONTOS")> _
        Public Property SALDO_PONTOS() As String

        <XmlElement("EMPRES_ID")> _
        Public Property EMPRES_ID() As String

        <XmlElement("PEDE_SENHA")> _
        Public Property PEDE_SENHA() As String

        <XmlElement("RET_LISTA_DESC_POR_QTD")> _
        Public Property RET_LISTA_DESC_POR_QTD() As String
    End Class
End Class
