' XmlSerializer target for a CONFIRMAR_TRANSACAO_RET document, reading STATUS, MSG and TRANSID as
' raw text. Elements missing from the XML leave their properties Nothing.
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Xml
Imports System.Xml.Serialization


Public Class M_CONFIRMAR_TRANSACAO_RET

    <XmlRoot("CONFIRMAR_TRANSACAO_RET")> _
    Public Class clsCONFIRMAR_TRANSACAO


        <XmlElement("STATUS")> _
        Public Property STATUS() As String

        <XmlElement("MSG")> _
        Public Property MSG() As String

        <XmlElement("TRANSID")> _
        Public Property TRANSID() As String

    End Class
End Class
