' Holds the reply to closing a transaction, which XmlSerializer reads from the
' FECHAR_TRANSACAO_RET root. Besides STATUS, MSG and TRANSID, the reply carries two receipt
' blocks, CUPOMAUT and CUPOMPD. Each block collects its repeated LINHA elements into a list of
' strings, in document order.
Imports System.Xml.Serialization

Public Class M_FECHAR_TRANSACAO_RET

    Public Class CUPOMAUT
        Public Property _LINHA As New List(Of String)

        ''' <summary>
        ''' Starting with an empty list means code can loop over the receipt lines without a null
        ''' check, even when a block has no LINHA elements.
        ''' </summary>
        Public Sub New()
            Me._LINHA = New List(Of String)
        End Sub

        ''' <summary>
        ''' Because there is no wrapper element, each LINHA sits directly under CUPOMAUT, and every
        ''' occurrence is appended to the list in order.
        ''' </summary>
        <XmlElement("LINHA", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property LINHA As List(Of String)
            Get
                Return _LINHA
            End Get
            Set(value As List(Of String))
                _LINHA = value
            End Set
        End Property
    End Class

    Public Class CUPOMPD
        Public Property _LINHA As New List(Of String)

        Public Sub New()
            Me._LINHA = New List(Of String)
        End Sub

        ''' <summary>
        ''' The same mapping as CUPOMAUT, with LINHA children read directly under CUPOMPD.
        ''' </summary>
        <XmlElement("LINHA", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property LINHA As List(Of String)
            Get
                Return _LINHA
            End Get
            Set(value As List(Of String))
                _LINHA = value
            End Set
        End Property
    End Class

    <XmlRoot("FECHAR_TRANSACAO_RET")>
    Public Class clsFECHAR_TRANSACAO_RET
        <XmlElement("STATUS")>
        Public Property STATUS As String
        <XmlElement("MSG")>
        Public Property MSG As String
        <XmlElement("TRANSID")>
        Public Property TRANSID As String
        ''' <summary>
        ''' This stays Nothing if the reply has no CUPOMAUT element, so check it before reading
        ''' LINHA.
        ''' </summary>
        <XmlElement("CUPOMAUT")>
        Public Property CUPOMAUT As CUPOMAUT
        <XmlElement("CUPOMPD")>
        Public Property CUPOMPD As CUPOMPD
    End Class
End Class
