' Wraps three child values for XmlSerializer: nRE and chNFe as text and qExport as a Decimal,
' written as unqualified elements in that order.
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
    Public Class EnvioDetItemProdDetExportItemExportInd
        
        ''' <summary>
        ''' nRE is a String marked nonNegativeInteger, so its digits are kept as given, and Nothing
        ''' omits the element.
        ''' </summary>
        Private nREField As String
        
        Private chNFeField As String
        
        ''' <summary>
        ''' qExport has no Specified flag, so it is always written, and an unset quantity appears as
        ''' 0.
        ''' </summary>
        Private qExportField As Decimal
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>  _
        Public Property nRE() As String
            Get
                Return Me.nREField
            End Get
            Set
                Me.nREField = value
            End Set
        End Property
        
        ''' <summary>
        ''' chNFe gets no format check here; whatever text is assigned is serialized.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property chNFe() As String
            Get
                Return Me.chNFeField
            End Get
            Set
                Me.chNFeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property qExport() As Decimal
            Get
                Return Me.qExportField
            End Get
            Set
                Me.qExportField = value
            End Set
        End Property
    End Class
End Namespace
