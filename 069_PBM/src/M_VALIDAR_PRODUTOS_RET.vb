' Holds the reply to product validation, which XmlSerializer reads from the VALIDAR_PRODUTOS_RET
' root. The reply gives STATUS, MSG, TRANSID, points and a loyalty message, plus a PRODUTOS list.
' Each product reports its status, quantity, prices, discount, program name and prescription flag.
' A product may also hold a LISTA_DESC_QTD list of quantity-based discount tiers, each giving a
' quantity, a discount and a returned unit price.
Imports System.Xml.Serialization
Public Class M_VALIDAR_PRODUTOS_RET

    <XmlRoot("VALIDAR_PRODUTOS_RET")>
    Public Class clsVALIDAR_PRODUTOS
        <XmlElement("STATUS")>
        Public Property STATUS As String
        <XmlElement("MSG")>
        Public Property MSG As String
        <XmlElement("TRANSID")>
        Public Property TRANSID As String
        ''' <summary>
        ''' The root-level PONTOSTRANS and the per-product PONTOSPROD are separate fields, and
        ''' nothing here derives one from the other.
        ''' </summary>
        <XmlArray("PRODUTOS"), XmlArrayItem("PRODUTO")>
        Public Property PRODUTOS() As PRODUTO()
        <XmlElement("PONTOSTRANS")>
        Public Property PONTOSTRANS As String
        <XmlElement("MSGFID")>
        Public Property MSGFID As String
    End Class

    Public Class PRODUTO
        Public Property CODBARRAS As String
        Public Property STATUSPROD As String
        Public Property QTDE As String
        Public Property PRCUNIT As String
        Public Property VLRBRU As String
        Public Property PERCDESC As String
        Public Property VLRDESC As String
        Public Property VLRLIQ As String
        Public Property NOMEPROGRAMA As String
        Public Property OBRIGRECEITA As String
        Public Property PONTOSPROD As String
        Public Property MENSAGEM As String
        ''' <summary>
        ''' Read from a LISTA_DESC_QTD wrapper with DESC_POR_QTD children. This stays Nothing when
        ''' the wrapper is absent.
        ''' </summary>
        <XmlArray("LISTA_DESC_QTD"), XmlArrayItem("DESC_POR_QTD")>
        Public Property LISTA_DESC_QTD() As DESC_POR_QTD()
    End Class

    Public Class DESC_POR_QTD
        Public Property QTDE As String
        Public Property DESC As String
        Public Property PRCUNIT_RET As String
    End Class


End Class
