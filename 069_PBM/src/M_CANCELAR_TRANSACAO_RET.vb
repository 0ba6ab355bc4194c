' XmlSerializer target for a CANCELAR_TRANSACAO_RET document. STATUS and MSG are kept as raw text
' and stay Nothing when their elements are absent.
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Xml
Imports System.Xml.Serialization


Public Class M_CANCELAR_TRANSACAO_RET

    <XmlRoot("CANCELAR_TRANSACAO_RET")> _
    Public Class clsCANCELAR_TRANSACAO_RET


        <XmlElement("STATUS")> _
        Public Property STATUS() As String

        <XmlElement("MSG")> _
        Public Property MSG() As String


    End Class
End Class
