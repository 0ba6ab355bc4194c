' Gathers the child values of one element for XmlSerializer: text codes, several Decimal
' quantities, a UFcons value and two nested objects, CIDE and Encerrante. Every Decimal here
' (qTemp, pGLP, pGNn, pGNi, vPart) is optional and pairs with an XmlIgnore'd Specified flag. The
' serializer checks that flag before writing the element and sets it when it reads one. Callers
' must therefore set both the value and its flag to emit it, while the nested objects are emitted
' only when they are not Nothing.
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
    Public Class EnvioDetItemProdComb
        
        ''' <summary>
        ''' cProdANP is a String despite its nonNegativeInteger schema type, so the digits travel as
        ''' text with no numeric conversion in this class.
        ''' </summary>
        Private cProdANPField As String
        
        Private cODIFField As String
        
        ''' <summary>
        ''' A Decimal cannot be Nothing, so an unset qTemp would look the same as 0 without its
        ''' companion flag; the flag records presence instead.
        ''' </summary>
        Private qTempField As Decimal
        
        ''' <summary>
        ''' Defaults to False, which keeps qTemp out of the XML even after qTemp is assigned. For
        ''' example, setting qTemp to 25.5 alone produces no qTemp element until qTempSpecified is
        ''' also True.
        ''' </summary>
        Private qTempFieldSpecified As Boolean
        
        Private uFconsField As EnvioDetItemProdCombUFcons
        
        Private descANPField As String
        
        Private pGLPField As Decimal
        
        Private pGLPFieldSpecified As Boolean
        
        Private pGNnField As Decimal
        
        Private pGNnFieldSpecified As Boolean
        
        Private pGNiField As Decimal
        
        Private pGNiFieldSpecified As Boolean
        
        Private vPartField As Decimal
        
        Private vPartFieldSpecified As Boolean
        
        Private cIDEField As EnvioDetItemProdCombCIDE
        
        Private encerranteField As EnvioDetItemProdCombEncerrante
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>  _
        Public Property cProdANP() As String
            Get
                Return Me.cProdANPField
            End Get
            Set
                Me.cProdANPField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property CODIF() As String
            Get
                Return Me.cODIFField
            End Get
            Set
                Me.cODIFField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property qTemp() As Decimal
            Get
                Return Me.qTempField
            End Get
            Set
                Me.qTempField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML; XmlSerializer pairs it with qTemp
        ''' through the Specified suffix on the member name, so renaming either one breaks the link.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property qTempSpecified() As Boolean
            Get
                Return Me.qTempFieldSpecified
            End Get
            Set
                Me.qTempFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property UFcons() As EnvioDetItemProdCombUFcons
            Get
                Return Me.uFconsField
            End Get
            Set
                Me.uFconsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' descANP is plain text with no DataType hint, and a Nothing value omits the element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property descANP() As String
            Get
                Return Me.descANPField
            End Get
            Set
                Me.descANPField = value
            End Set
        End Property
        
        ''' <summary>
        ''' pGLP, pGNn, pGNi and vPart follow the same value-plus-flag pattern as qTemp. Reading XML
        ''' that contains pGLP sets pGLPSpecified to True, while a missing element leaves the value
        ''' at 0 and the flag False.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property pGLP() As Decimal
            Get
                Return Me.pGLPField
            End Get
            Set
                Me.pGLPField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property pGLPSpecified() As Boolean
            Get
                Return Me.pGLPFieldSpecified
            End Get
            Set
                Me.pGLPFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property pGNn() As Decimal
            Get
                Return Me.pGNnField
            End Get
            Set
                Me.pGNnField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property pGNnSpecified() As Boolean
            Get
                Return Me.pGNnFieldSpecified
            End Get
            Set
                Me.pGNnFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property pGNi() As Decimal
            Get
                Return Me.pGNiField
            End Get
            Set
                Me.pGNiField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property pGNiSpecified() As Boolean
            Get
                Return Me.pGNiFieldSpecified
            End Get
            Set
                Me.pGNiFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' vPart is the last optional Decimal; after deserialization, check vPartSpecified before
        ''' treating a 0 here as a real value.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property vPart() As Decimal
            Get
                Return Me.vPartField
            End Get
            Set
                Me.vPartField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property vPartSpecified() As Boolean
            Get
                Return Me.vPartFieldSpecified
            End Get
            Set
                Me.vPartFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' CIDE and Encerrante stay Nothing until assigned, and once set they are written as child
        ''' elements after vPart, following declaration order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property CIDE() As EnvioDetItemProdCombCIDE
            Get
                Return Me.cIDEField
            End Get
            Set
                Me.cIDEField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Encerrante() As EnvioDetItemProdCombEncerrante
            Get
                Return Me.encerranteField
            End Get
            Set
                Me.encerranteField = value
            End Set
        End Property
    End Class
End Namespace
