' Holds one free-text infCpl string, written as a child element only when it is not Nothing;
' nothing here checks its length or content.
Imports System.Xml.Serialization


Namespace ClassNota
    Public Class envCFeCFeInfCFeInfAdic
        Inherits System.Object

        Private infCplField As String

        Public Sub New()
            MyBase.New
        End Sub


        Public Property infCpl() As String
            Get
                Return Me.infCplField
            End Get
            Set
                Me.infCplField = value
            End Set
        End Property
    End Class
End Namespace
