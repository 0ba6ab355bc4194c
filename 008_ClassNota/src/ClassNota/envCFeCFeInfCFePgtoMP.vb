' Describes one entry of envCFeCFeInfCFePgto.MP using cMP and vMP strings and a cAdmC string. No
' property is checked, and any property left Nothing is omitted when serialized.
Imports System.Xml.Serialization


Namespace ClassNota
    Public Class envCFeCFeInfCFePgtoMP
        Inherits System.Object

        Private cMPField As String

        Private vMPField As String

        Private cAdmCField As String

        Public Sub New()
            MyBase.New
        End Sub


        Public Property cMP() As String
            Get
                Return Me.cMPField
            End Get
            Set
                Me.cMPField = value
            End Set
        End Property


        ''' <summary>
        ''' vMP is a string, so the text is written exactly as assigned; any number formatting has
        ''' to be applied before setting it.
        ''' </summary>
        Public Property vMP() As String
            Get
                Return Me.vMPField
            End Get
            Set
                Me.vMPField = value
            End Set
        End Property


        Public Property cAdmC() As String
            Get
                Return Me.cAdmCField
            End Get
            Set
                Me.cAdmCField = value
            End Set
        End Property
    End Class
End Namespace
