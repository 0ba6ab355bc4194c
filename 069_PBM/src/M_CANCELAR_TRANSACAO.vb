' XML request for the CANCELAR_TRANSACAO operation: a CANCELAR_TRANSACAO_PARAM root with a
' CREDENCIADO child, TRANSID and OPERADOR, and no product list.
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Xml
Imports System.Xml.Serialization


Public Class M_CANCELAR_TRANSACAO

    Public Class CREDENCIADO

        <XmlElement("CODACESSO")> _
        Public Property CodigoAcesso() As String

        <XmlElement("SENHA")> _
        Public Property SenhaAcesso() As String

    End Class

    <XmlRoot("CANCELAR_TRANSACAO_PARAM")> _
    Public Class CANCELAR_TRANSACAO

        <XmlElement("CREDENCIADO")> _
        Public Credenciado As M_CANCELAR_TRANSACAO.CREDENCIADO

        ''' <summary>
        ''' Text element with the same name as the TRANSID returned in ABRIR_TRANSACAO_RET.
        ''' </summary>
        <XmlElement("TRANSID")> _
        Public TRANSID As String

        <XmlElement("OPERADOR")> _
        Public OPERADOR As String

    End Class


End Class
