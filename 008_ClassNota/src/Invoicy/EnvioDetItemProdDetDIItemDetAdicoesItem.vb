' Describes one item element for XmlSerializer: two numbering fields, nAdicao and nSeqAdic,
' carried as text, cFabricante and nDrawAdicoes also as text, and one optional Decimal, vDescDI,
' guarded by a Specified flag.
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
    Public Class EnvioDetItemProdDetDIItemDetAdicoesItem
        
        ''' <summary>
        ''' nAdicao and nSeqAdic are Strings with a nonNegativeInteger schema type, so values stay
        ''' as the caller's text and are not converted to numbers here.
        ''' </summary>
        Private nAdicaoField As String
        
        Private nSeqAdicField As String
        
        Private cFabricanteField As String
        
        ''' <summary>
        ''' vDescDI reaches the XML only when vDescDISpecified is True. After deserialization the
        ''' flag is True only if the element was present, so a 0 with the flag False means the
        ''' element was absent, not a zero amount.
        ''' </summary>
        Private vDescDIField As Decimal
        
        Private vDescDIFieldSpecified As Boolean
        
        Private nDrawAdicoesField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>  _
        Public Property nAdicao() As String
            Get
                Return Me.nAdicaoField
            End Get
            Set
                Me.nAdicaoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>  _
        Public Property nSeqAdic() As String
            Get
                Return Me.nSeqAdicField
            End Get
            Set
                Me.nSeqAdicField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property cFabricante() As String
            Get
                Return Me.cFabricanteField
            End Get
            Set
                Me.cFabricanteField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property vDescDI() As Decimal
            Get
                Return Me.vDescDIField
            End Get
            Set
                Me.vDescDIField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the flag out of the XML; XmlSerializer pairs it with vDescDI through the
        ''' Specified name suffix, so renaming either one breaks the link.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property vDescDISpecified() As Boolean
            Get
                Return Me.vDescDIFieldSpecified
            End Get
            Set
                Me.vDescDIFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property nDrawAdicoes() As String
            Get
                Return Me.nDrawAdicoesField
            End Get
            Set
                Me.nDrawAdicoesField = value
            End Set
        End Property
    End Class
End Namespace
