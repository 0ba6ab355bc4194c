' XmlSerializer target for a CANCELAR_PRODTRANS_RET document, holding only the STATUS and MSG
' texts as Strings. Absent elements stay Nothing.
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Xml
Imports System.Xml.Serialization


Public Class M_CANCELAR_PRODTRANS_RET

    <XmlRoot("CANCELAR_PRODTRANS_RET")> _
    Public Class clsCANCELAR_PRODTRANS_RET


        <XmlElement("STATUS")> _
        Public Property STATUS() As String

        <XmlElement("MSG")> _
        Public Property MSG() As String


    End Class
End Class
