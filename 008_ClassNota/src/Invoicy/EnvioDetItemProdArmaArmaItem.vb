' Carries four child values of one item element for XmlSerializer: a tpArma value of its own type
' and three text fields, nSerie_arma, nCano and descr, each written as an unqualified element in
' the order declared.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Xml.Serialization

Namespace Invoicy
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
    Public Class EnvioDetItemProdArmaArmaItem
        
        ''' <summary>
        ''' Stores the assigned tpArma value as given, with no validation or defaulting.
        ''' </summary>
        Private tpArmaField As EnvioDetItemProdArmaArmaItemTpArma
        
        ''' <summary>
        ''' The three String fields have no DataType hint, so XmlSerializer writes them as plain
        ''' text. A field left Nothing is omitted from the output rather than written as an empty
        ''' element.
        ''' </summary>
        Private nSerie_armaField As String
        
        Private nCanoField As String
        
        Private descrField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property tpArma() As EnvioDetItemProdArmaArmaItemTpArma
            Get
                Return Me.tpArmaField
            End Get
            Set
                Me.tpArmaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property nSerie_arma() As String
            Get
                Return Me.nSerie_armaField
            End Get
            Set
                Me.nSerie_armaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property nCano() As String
            Get
                Return Me.nCanoField
            End Get
            Set
                Me.nCanoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property descr() As String
            Get
                Return Me.descrField
            End Get
            Set
                Me.descrField = value
            End Set
        End Property
    End Class
End Namespace
