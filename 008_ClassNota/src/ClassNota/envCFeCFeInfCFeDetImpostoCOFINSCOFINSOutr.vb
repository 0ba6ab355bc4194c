' Models the COFINSOutr form of envCFeCFeInfCFeDetImpostoCOFINS.Item: a CST string, a vCOFINS
' string and a list of strings that are each written under one of four element names. Items and
' ItemsElementName act as parallel arrays, and XmlSerializer reads them together.
Imports System.Xml.Serialization


Namespace ClassNota
    Public Class envCFeCFeInfCFeDetImpostoCOFINSCOFINSOutr
        Inherits System.Object

        Private cSTField As String

        Private itemsField As String()

        Private itemsElementNameField As ItemsChoiceType2()

        Private vCOFINSField As String

        Public Sub New()
            MyBase.New
            ' Both start empty, so callers need not check for null.
            Me.itemsElementNameField = New ItemsChoiceType2() {}
            Me.itemsField = New String() {}
        End Sub


        Public Property CST() As String
            Get
                Return Me.cSTField
            End Get
            Set
                Me.cSTField = value
            End Set
        End Property

        ''' <summary>
        ''' The element name for Items(i) comes from ItemsElementName(i). For example, to write vBC
        ''' and then pCOFINS, put both strings here and the two matching enum values in the same
        ''' positions; arrays of unequal length make serialization fail.
        ''' </summary>
        <XmlElement("pCOFINS", GetType(String)), XmlElement("qBCProd", GetType(String)), XmlElement("vAliqProd", GetType(String)), XmlElement("vBC", GetType(String)), System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")>
        Public Property Items() As String()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property


        ''' <summary>
        ''' XmlIgnore keeps this array out of the XML; it only tells the serializer how to name each
        ''' entry of Items.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property ItemsElementName() As ItemsChoiceType2()
            Get
                Return Me.itemsElementNameField
            End Get
            Set
                Me.itemsElementNameField = value
            End Set
        End Property


        Public Property vCOFINS() As String
            Get
                Return Me.vCOFINSField
            End Get
            Set
                Me.vCOFINSField = value
            End Set
        End Property
    End Class
End Namespace
