' Stores a vPIS string and a list of strings, each written as vBC, pPIS, qBCProd or vAliqProd.
' ItemsChoiceType1 entries choose which name each string takes, so both arrays must grow together.
Imports System.Xml.Serialization


Namespace ClassNota
    Public Class envCFeCFeInfCFeDetImpostoPISST
        Inherits System.Object

        Private itemsField As String()

        Private itemsElementNameField As ItemsChoiceType1()

        Private vPISField As String

        Public Sub New()
            MyBase.New
            ' Both start empty, so callers need not check for null.
            Me.itemsElementNameField = New ItemsChoiceType1() {}
            Me.itemsField = New String() {}
        End Sub


        ''' <summary>
        ''' XmlSerializer pairs Items(i) with ItemsElementName(i) to choose the element name. For
        ''' example, two strings need two enum entries in the same order; a length mismatch makes
        ''' writing fail.
        ''' </summary>
        <XmlElement("pPIS", GetType(String)), XmlElement("qBCProd", GetType(String)), XmlElement("vAliqProd", GetType(String)), XmlElement("vBC", GetType(String)), System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")>
        Public Property Items() As String()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property


        ''' <summary>
        ''' This array never appears in the XML and serves only as the name selector for Items.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property ItemsElementName() As ItemsChoiceType1()
            Get
                Return Me.itemsElementNameField
            End Get
            Set
                Me.itemsElementNameField = value
            End Set
        End Property


        Public Property vPIS() As String
            Get
                Return Me.vPISField
            End Get
            Set
                Me.vPISField = value
            End Set
        End Property
    End Class
End Namespace
