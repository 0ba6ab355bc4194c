' XML request for the CANCELAR_PRODTRANS operation. CANCELAR_PRODTRANS serializes to a
' CANCELAR_PRODTRANS_PARAM root carrying a CREDENCIADO child, TRANSID, OPERADOR, a PRODUTOS list
' and VALORTOTALCANC.
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Xml
Imports System.Xml.Serialization


Public Class M_CANCELAR_PRODTRANS

    Public Class CREDENCIADO

        <XmlElement("CODACESSO")> _
        Public Property CodigoAcesso() As String

        <XmlElement("SENHA")> _
        Public Property SenhaAcesso() As String

    End Class


    ''' <summary>
    ''' Has no XML attributes, so each property is written under its own name. All values are
    ''' strings, so the caller chooses their number format.
    ''' </summary>
    Public Class PRODUTO

        Public Property CODBARRAS() As String
        Public Property QTDECANC() As String
        Public Property VLRUNIT() As String

    End Class

    <XmlRoot("CANCELAR_PRODTRANS_PARAM")> _
    Public Class CANCELAR_PRODTRANS

        <XmlElement("CREDENCIADO")> _
        Public Credenciado As M_CANCELAR_PRODTRANS.CREDENCIADO

        <XmlElement("TRANSID")> _
        Public TRANSID As String

        <XmlElement("OPERADOR")> _
        Public OPERADOR As String

        ''' <summary>
        ''' Produces a PRODUTOS wrapper with one PRODUTO child per array entry. A Nothing array
        ''' writes no PRODUTOS element.
        ''' </summary>
        <XmlArray("PRODUTOS"), XmlArrayItem("PRODUTO")> _
        Public Property PRODUTOS() As PRODUTO()

        <XmlElement("VALORTOTALCANC")> _
        Public VALORTOTALCANC As String

    End Class

End Class
