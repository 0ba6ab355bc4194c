' Stores three Decimal values, qBCprod, vAliqProd and vCIDE, which are serialized as unqualified
' child elements in that order.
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
    Public Class EnvioDetItemProdCombCIDE
        
        ''' <summary>
        ''' None of these Decimal members has a Specified flag, so XmlSerializer always writes all
        ''' three, and a value never set is emitted as 0 rather than left out. No relation between
        ''' the three values is computed or enforced here, so vCIDE is stored as assigned, not
        ''' derived from the other two.
        ''' </summary>
        Private qBCprodField As Decimal
        
        Private vAliqProdField As Decimal
        
        Private vCIDEField As Decimal
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property qBCprod() As Decimal
            Get
                Return Me.qBCprodField
            End Get
            Set
                Me.qBCprodField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property vAliqProd() As Decimal
            Get
                Return Me.vAliqProdField
            End Get
            Set
                Me.vAliqProdField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property vCIDE() As Decimal
            Get
                Return Me.vCIDEField
            End Get
            Set
                Me.vCIDEField = value
            End Set
        End Property
    End Class
End Namespace
