' Keeps three child values for XmlSerializer: the Decimal vPMC and the text fields cProdANVISA and
' xMotivoIsencao, written in that order as unqualified elements.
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
    Public Class EnvioDetItemProdMedMedItem
        
        ''' <summary>
        ''' vPMC has no Specified flag, so it is always written and shows as 0 when the caller never
        ''' sets it.
        ''' </summary>
        Private vPMCField As Decimal
        
        ''' <summary>
        ''' Both String members are omitted from the XML when Nothing and written as given
        ''' otherwise; this class does not require either one to be filled.
        ''' </summary>
        Private cProdANVISAField As String
        
        Private xMotivoIsencaoField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property vPMC() As Decimal
            Get
                Return Me.vPMCField
            End Get
            Set
                Me.vPMCField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property cProdANVISA() As String
            Get
                Return Me.cProdANVISAField
            End Get
            Set
                Me.cProdANVISAField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property xMotivoIsencao() As String
            Get
                Return Me.xMotivoIsencaoField
            End Get
            Set
                Me.xMotivoIsencaoField = value
            End Set
        End Property
    End Class
End Namespace
