' Collects the many child values of one element for XmlSerializer, written as unqualified elements
' in declaration order. Most values are Strings, including five schema integers (anoMod, anoFab,
' espVeic, cMod, lota), so this class does no parsing, padding or range checking. Four members use
' their own types: tpOp, VIN, condVeic and tpRest. Callers fill the properties before
' serialization and read them after deserialization, and no member depends on or updates another.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Xml.Serialization

Namespace Invoicy
    
    ''' <summary>
    ''' None of the members has a Specified companion. String members left Nothing are omitted, so a
    ''' partly filled object yields a partial element rather than a set of empty tags.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
    Public Class EnvioDetItemProdVeicProd
        
        ''' <summary>
        ''' tpOp stores whatever value of its type is assigned, with no validation here.
        ''' </summary>
        Private tpOpField As EnvioDetItemProdVeicProdTpOp
        
        ''' <summary>
        ''' chassi is plain text with no length or character check in this class. The VIN member
        ''' further down holds a separate value, and neither is derived from the other.
        ''' </summary>
        Private chassiField As String
        
        Private cCorField As String
        
        Private xCorField As String
        
        ''' <summary>
        ''' pot, cilin, pesoL, pesoB and dist are Strings without a DataType hint, so
        ''' numeric-looking values are written exactly as their text; for example, 1.600 stays 1.600
        ''' rather than being normalized to 1.6.
        ''' </summary>
        Private potField As String
        
        Private cilinField As String
        
        Private pesoLField As String
        
        Private pesoBField As String
        
        ''' <summary>
        ''' nSerie and nMotor are free text here; the XML writer escapes characters such as &amp;
        ''' but does not otherwise change them.
        ''' </summary>
        Private nSerieField As String
        
        Private tpCombField As String
        
        Private nMotorField As String
        
        Private cMTField As String
        
        Private distField As String
        
        ''' <summary>
        ''' anoMod and anoFab carry a nonNegativeInteger schema type but are Strings, so a
        ''' four-digit value is kept as text, and the class does not check how anoFab relates to
        ''' anoMod.
        ''' </summary>
        Private anoModField As String
        
        Private anoFabField As String
        
        Private tpPintField As String
        
        Private tpVeicField As String
        
        ''' <summary>
        ''' espVeic is likewise a nonNegativeInteger kept as text.
        ''' </summary>
        Private espVeicField As String
        
        ''' <summary>
        ''' VIN and condVeic use their own types; this class stores the assigned values and hands
        ''' them to the serializer unchanged.
        ''' </summary>
        Private vINField As EnvioDetItemProdVeicProdVIN
        
        Private condVeicField As EnvioDetItemProdVeicProdCondVeic
        
        ''' <summary>
        ''' cMod, like lota further down, is a String typed nonNegativeInteger, so leading zeros
        ''' survive; for example, 0123 is written as 0123 instead of 123.
        ''' </summary>
        Private cModField As String
        
        ''' <summary>
        ''' cCorDENATRAN is free text, independent of cCor and xCor, and nothing here keeps these
        ''' three fields consistent.
        ''' </summary>
        Private cCorDENATRANField As String
        
        Private lotaField As String
        
        ''' <summary>
        ''' tpRest is the last member, so its element comes after lota in the output; reordering the
        ''' properties would change the element order the serializer writes.
        ''' </summary>
        Private tpRestField As EnvioDetItemProdVeicProdTpRest
        
        ''' <summary>
        ''' This accessor and those below only get and set their backing field, so assigning a
        ''' property has no side effect on any other member.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property tpOp() As EnvioDetItemProdVeicProdTpOp
            Get
                Return Me.tpOpField
            End Get
            Set
                Me.tpOpField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property chassi() As String
            Get
                Return Me.chassiField
            End Get
            Set
                Me.chassiField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property cCor() As String
            Get
                Return Me.cCorField
            End Get
            Set
                Me.cCorField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property xCor() As String
            Get
                Return Me.xCorField
            End Get
            Set
                Me.xCorField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property pot() As String
            Get
                Return Me.potField
            End Get
            Set
                Me.potField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property cilin() As String
            Get
                Return Me.cilinField
            End Get
            Set
                Me.cilinField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property PesoL() As String
            Get
                Return Me.pesoLField
            End Get
            Set
                Me.pesoLField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property PesoB() As String
            Get
                Return Me.pesoBField
            End Get
            Set
                Me.pesoBField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property nSerie() As String
            Get
                Return Me.nSerieField
            End Get
            Set
                Me.nSerieField = value
            End Set
        End Property
        
        ''' <summary>
        ''' tpComb is a String rather than a dedicated type, so any text is accepted here; limiting
        ''' its values is left to whoever fills the object.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property tpComb() As String
            Get
                Return Me.tpCombField
            End Get
            Set
                Me.tpCombField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property nMotor() As String
            Get
                Return Me.nMotorField
            End Get
            Set
                Me.nMotorField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property CMT() As String
            Get
                Return Me.cMTField
            End Get
            Set
                Me.cMTField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property dist() As String
            Get
                Return Me.distField
            End Get
            Set
                Me.distField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>  _
        Public Property anoMod() As String
            Get
                Return Me.anoModField
            End Get
            Set
                Me.anoModField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>  _
        Public Property anoFab() As String
            Get
                Return Me.anoFabField
            End Get
            Set
                Me.anoFabField = value
            End Set
        End Property
        
        ''' <summary>
        ''' tpPint and tpVeic are also plain Strings; unlike tpOp and tpRest, they have no type of
        ''' their own to limit their values.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property tpPint() As String
            Get
                Return Me.tpPintField
            End Get
            Set
                Me.tpPintField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property tpVeic() As String
            Get
                Return Me.tpVeicField
            End Get
            Set
                Me.tpVeicField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>  _
        Public Property espVeic() As String
            Get
                Return Me.espVeicField
            End Get
            Set
                Me.espVeicField = value
            End Set
        End Property
        
        ''' <summary>
        ''' VIN's element name comes from the property name, since no ElementName is given, so
        ''' renaming the property changes the XML it produces.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property VIN() As EnvioDetItemProdVeicProdVIN
            Get
                Return Me.vINField
            End Get
            Set
                Me.vINField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property condVeic() As EnvioDetItemProdVeicProdCondVeic
            Get
                Return Me.condVeicField
            End Get
            Set
                Me.condVeicField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>  _
        Public Property cMod() As String
            Get
                Return Me.cModField
            End Get
            Set
                Me.cModField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property cCorDENATRAN() As String
            Get
                Return Me.cCorDENATRANField
            End Get
            Set
                Me.cCorDENATRANField = value
            End Set
        End Property
        
        ''' <summary>
        ''' lota is another nonNegativeInteger kept as a String, and its element is omitted when the
        ''' value is Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>  _
        Public Property lota() As String
            Get
                Return Me.lotaField
            End Get
            Set
                Me.lotaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property tpRest() As EnvioDetItemProdVeicProdTpRest
            Get
                Return Me.tpRestField
            End Get
            Set
                Me.tpRestField = value
            End Set
        End Property
    End Class
End Namespace
