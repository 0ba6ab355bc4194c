' Collects the totals: ICMSTot, ISSQNtot and DescAcrEntr child objects, plus vCFe and vCFeLei12741
' strings. The constructor creates all three children, so callers can set nested members such as
' ICMSTot directly without creating the parent object first.
Imports System.Xml.Serialization


Namespace ClassNota
    Public Class envCFeCFeInfCFeTotal
        Inherits System.Object

        ''' <summary>
        ''' Element order follows declaration order: ICMSTot, vCFe, ISSQNtot, DescAcrEntr, then
        ''' vCFeLei12741. Reordering these properties changes the XML.
        ''' </summary>
        Private iCMSTotField As envCFeCFeInfCFeTotalICMSTot

        Private vCFeField As String

        Private iSSQNtotField As envCFeCFeInfCFeTotalISSQNtot

        Private descAcrEntrField As envCFeCFeInfCFeTotalDescAcrEntr

        Private vCFeLei12741Field As String

        Public Sub New()
            MyBase.New
            ' Because these children are not Nothing by default, XmlSerializer writes an element
            ' for each of them even when none of its members is set; assign Nothing to a child to
            ' leave it out of the output.
            Me.descAcrEntrField = New envCFeCFeInfCFeTotalDescAcrEntr()
            Me.iSSQNtotField = New envCFeCFeInfCFeTotalISSQNtot()
            Me.iCMSTotField = New envCFeCFeInfCFeTotalICMSTot()
        End Sub


        Public Property ICMSTot() As envCFeCFeInfCFeTotalICMSTot
            Get
                Return Me.iCMSTotField
            End Get
            Set
                Me.iCMSTotField = value
            End Set
        End Property


        Public Property vCFe() As String
            Get
                Return Me.vCFeField
            End Get
            Set
                Me.vCFeField = value
            End Set
        End Property


        Public Property ISSQNtot() As envCFeCFeInfCFeTotalISSQNtot
            Get
                Return Me.iSSQNtotField
            End Get
            Set
                Me.iSSQNtotField = value
            End Set
        End Property


        Public Property DescAcrEntr() As envCFeCFeInfCFeTotalDescAcrEntr
            Get
                Return Me.descAcrEntrField
            End Get
            Set
                Me.descAcrEntrField = value
            End Set
        End Property


        Public Property vCFeLei12741() As String
            Get
                Return Me.vCFeLei12741Field
            End Get
            Set
                Me.vCFeLei12741Field = value
            End Set
        End Property
    End Class
End Namespace
