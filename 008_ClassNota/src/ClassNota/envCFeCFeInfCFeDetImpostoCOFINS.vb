' Wraps one XML child that can take any of five element forms; XmlSerializer picks the element
' name from the runtime type stored in Item and, when reading, builds the type that matches the
' name it finds.
Imports System.Xml.Serialization


Namespace ClassNota
    Public Class envCFeCFeInfCFeDetImpostoCOFINS
        Inherits System.Object

        Private itemField As Object

        Public Sub New()
            MyBase.New
        End Sub


        ''' <summary>
        ''' Item should be Nothing, which leaves the child out, or an instance of one of the five
        ''' mapped types; any other type makes serialization fail.
        ''' </summary>
        <XmlElement("COFINSAliq", GetType(envCFeCFeInfCFeDetImpostoCOFINSCOFINSAliq)), XmlElement("COFINSNT", GetType(envCFeCFeInfCFeDetImpostoCOFINSCOFINSNT)), XmlElement("COFINSOutr", GetType(envCFeCFeInfCFeDetImpostoCOFINSCOFINSOutr)), XmlElement("COFINSQtde", GetType(envCFeCFeInfCFeDetImpostoCOFINSCOFINSQtde)), XmlElement("COFINSSN", GetType(envCFeCFeInfCFeDetImpostoCOFINSCOFINSSN))>
        Public Property Item() As Object
            Get
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
    End Class
End Namespace
