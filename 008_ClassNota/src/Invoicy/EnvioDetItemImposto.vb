' Models one element's content for XmlSerializer: a vTotTrib value carried as text plus nine
' optional child objects (ICMS, IPI, II, ISSQN, PIS, PISST, COFINS, COFINSST, ICMSUFDest), each
' written as its own unqualified child element, meaning without a namespace. The class only stores
' what callers assign. Nothing here computes, checks or links the values, so any rule that ties
' the children together has to be kept by the code that fills the object before serialization or
' reads it after deserialization.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Xml.Serialization

Namespace Invoicy
    
    ''' <summary>
    ''' The anonymous-type flag maps this class to a schema type that has no name of its own and is
    ''' nested in the element that contains it. Serializable allows runtime serialization,
    ''' DesignerCategory keeps the IDE from opening the class in a designer, and DebuggerStepThrough
    ''' makes the debugger skip these accessors.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
    Public Class EnvioDetItemImposto
        
        ''' <summary>
        ''' Kept as a String even though the element is typed as an integer, so digits pass through
        ''' unchanged and no numeric parsing or range check happens in this class.
        ''' </summary>
        Private vTotTribField As String
        
        Private iCMSField As EnvioDetItemImpostoICMS
        
        Private iPIField As EnvioDetItemImpostoIPI
        
        Private iiField As EnvioDetItemImpostoII
        
        Private iSSQNField As EnvioDetItemImpostoISSQN
        
        Private pISField As EnvioDetItemImpostoPIS
        
        Private pISSTField As EnvioDetItemImpostoPISST
        
        Private cOFINSField As EnvioDetItemImpostoCOFINS
        
        Private cOFINSSTField As EnvioDetItemImpostoCOFINSST
        
        Private iCMSUFDestField As EnvioDetItemImpostoICMSUFDest
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer")>  _
        Public Property vTotTrib() As String
            Get
                Return Me.vTotTribField
            End Get
            Set
                Me.vTotTribField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Each reference-typed child below stays Nothing until it is assigned, and XmlSerializer
        ''' leaves out an element whose property is Nothing, so an unset child simply does not
        ''' appear. Properties are emitted in the order they are declared here.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property ICMS() As EnvioDetItemImpostoICMS
            Get
                Return Me.iCMSField
            End Get
            Set
                Me.iCMSField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property IPI() As EnvioDetItemImpostoIPI
            Get
                Return Me.iPIField
            End Get
            Set
                Me.iPIField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property II() As EnvioDetItemImpostoII
            Get
                Return Me.iiField
            End Get
            Set
                Me.iiField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property ISSQN() As EnvioDetItemImpostoISSQN
            Get
                Return Me.iSSQNField
            End Get
            Set
                Me.iSSQNField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property PIS() As EnvioDetItemImpostoPIS
            Get
                Return Me.pISField
            End Get
            Set
                Me.pISField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property PISST() As EnvioDetItemImpostoPISST
            Get
                Return Me.pISSTField
            End Get
            Set
                Me.pISSTField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property COFINS() As EnvioDetItemImpostoCOFINS
            Get
                Return Me.cOFINSField
            End Get
            Set
                Me.cOFINSField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property COFINSST() As EnvioDetItemImpostoCOFINSST
            Get
                Return Me.cOFINSSTField
            End Get
            Set
                Me.cOFINSSTField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property ICMSUFDest() As EnvioDetItemImpostoICMSUFDest
            Get
                Return Me.iCMSUFDestField
            End Get
            Set
                Me.iCMSUFDestField = value
            End Set
        End Property
    End Class
End Namespace
