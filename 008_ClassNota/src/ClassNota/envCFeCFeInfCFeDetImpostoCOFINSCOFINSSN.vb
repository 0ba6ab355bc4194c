' Holds just the CST code written when envCFeCFeInfCFeDetImpostoCOFINS.Item carries this type as
' COFINSSN; the serializer omits CST while it is Nothing.
Imports System.Xml.Serialization


Namespace ClassNota
    Public Class envCFeCFeInfCFeDetImpostoCOFINSCOFINSSN
        Inherits System.Object

        Private cSTField As String

        Public Sub New()
            MyBase.New
        End Sub


        Public Property CST() As String
            Get
                Return Me.cSTField
            End Get
            Set
                Me.cSTField = value
            End Set
        End Property
    End Class
End Namespace
