' XML request for the CONSULTAR_CARTOES operation: a CONSULTAR_CARTOES_PARAM root with a
' CREDENCIADO child plus NOME_CARTAO and EMPRES_ID text elements.
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Xml
Imports System.Xml.Serialization


Public Class M_CONSULTAR_CARTOES


    Public Class CREDENCIADO

        <XmlElement("CODACESSO")> _
        Public Property CodigoAcesso() As String

        <XmlElement("SENHA")> _
        Public Property SenhaAcesso() As String

    End Class

    <XmlRoot("CONSULTAR_CARTOES_PARAM")> _
    Public Class CONSULTAR_CARTOES

        <XmlElement("CREDENCIADO")> _
        Public Credenciado As M_CONSULTAR_CARTOES.CREDENCIADO

        ''' <summary>
        ''' Written as NOME_CARTAO, not under the member name.
        ''' </summary>
        <XmlElement("NOME_CARTAO")> _
        Public NomeCartaoCPF As String

        ''' <summary>
        ''' Same element name as EMPRES_ID in ABRIR_TRANSACAO_RET.
        ''' </summary>
        <XmlElement("EMPRES_ID")> _
        Public EMPRES_ID As String

    End Class

End Class
