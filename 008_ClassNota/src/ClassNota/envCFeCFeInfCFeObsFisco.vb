' Pairs an xCampo string with an xTexto string as plain child elements, with no checks on either
' value. xTexto is declared first, so its element comes before xCampo when serialized.
Imports System.Xml.Serialization


Namespace ClassNota
    Public Class envCFeCFeInfCFeObsFisco
        Inherits System.Object

        Private xTextoField As String

        Private xCampoField As String

        Public Sub New()
            MyBase.New
        End Sub

        Public Property xTexto() As String
            Get
                Return Me.xTextoField
            End Get
            Set
                Me.xTextoField = value
            End Set
        End Property

        Public Property xCampo() As String
            Get
                Return Me.xCampoField
            End Get
            Set
                Me.xCampoField = value
            End Set
        End Property


    End Class
End Namespace
