' Represents five child values of one element for XmlSerializer: three identifiers, nBico, nBomba
' and nTanque, carried as text, and two Decimal readings, vEncerranteIni and vEncerranteFim.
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
    Public Class EnvioDetItemProdCombEncerrante
        
        ''' <summary>
        ''' These three are Strings marked nonNegativeInteger, so the text is passed through as
        ''' assigned and no numeric parsing happens in this class. A Nothing value omits the
        ''' element.
        ''' </summary>
        Private nBicoField As String
        
        Private nBombaField As String
        
        Private nTanqueField As String
        
        ''' <summary>
        ''' The two Decimals have no Specified flag and are therefore always written, as 0 when
        ''' unset. The class does not compare them, so nothing here ensures vEncerranteFim is at
        ''' least vEncerranteIni; for example, Ini 1500.25 and Fim 1498 would serialize unchanged.
        ''' </summary>
        Private vEncerranteIniField As Decimal
        
        Private vEncerranteFimField As Decimal
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>  _
        Public Property nBico() As String
            Get
                Return Me.nBicoField
            End Get
            Set
                Me.nBicoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>  _
        Public Property nBomba() As String
            Get
                Return Me.nBombaField
            End Get
            Set
                Me.nBombaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>  _
        Public Property nTanque() As String
            Get
                Return Me.nTanqueField
            End Get
            Set
                Me.nTanqueField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property vEncerranteIni() As Decimal
            Get
                Return Me.vEncerranteIniField
            End Get
            Set
                Me.vEncerranteIniField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property vEncerranteFim() As Decimal
            Get
                Return Me.vEncerranteFimField
            End Get
            Set
                Me.vEncerranteFimField = value
            End Set
        End Property
    End Class
End Namespace
