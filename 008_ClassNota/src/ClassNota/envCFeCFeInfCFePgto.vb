' Groups a list of envCFeCFeInfCFePgtoMP entries with a vTroco string; the list holds each entry
' and vTroco is written as given.
Imports System.Xml.Serialization


Namespace ClassNota
    Public Class envCFeCFeInfCFePgto
        Inherits System.Object

        Private mpField As System.Collections.Generic.List(Of envCFeCFeInfCFePgtoMP)

        Private vTrocoField As String

        Public Sub New()
            MyBase.New
            ' The list starts empty so callers can Add entries right away; if MP is later set to
            ' Nothing, any following Add call throws until a new list is assigned.
            Me.mpField = New System.Collections.Generic.List(Of envCFeCFeInfCFePgtoMP)
        End Sub


        Public Property MP() As System.Collections.Generic.List(Of envCFeCFeInfCFePgtoMP)
            Get
                Return Me.mpField
            End Get
            Set
                Me.mpField = value
            End Set
        End Property


        Public Property vTroco() As String
            Get
                Return Me.vTrocoField
            End Get
            Set
                Me.vTrocoField = value
            End Set
        End Property
    End Class
End Namespace
