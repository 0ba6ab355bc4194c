' Holds tax totals and transport details as plain data objects for the .NET XmlSerializer, which
' turns them into XML elements and reads them back. The classes are the goods-tax totals, the
' service-tax totals, the withheld-tax totals, the transport block, its carrier block and its
' transport withholding block. EnvioTransp reaches the carrier and withholding blocks through its
' transporta and retTransp properties. Each class only stores values in private backing fields, so
' all behaviour comes from the attributes, chiefly the ...Specified flags that decide whether
' optional numbers are written and the choice enums that pick element names at run time.
Imports System.Xml.Serialization

Namespace Invoicy

    ''' <summary>
    ''' AnonymousType:=True gives the class no named type of its own in the schema, so it only
    ''' describes the content of the element that holds it. Serializable lets field-based formatters
    ''' copy the private fields, Specified flags included, without going through the properties.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
    SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
    Public Class EnvioTotalICMStot

        ''' <summary>
        ''' None of the fields from here through vNFField has a Specified partner, so all fifteen
        ''' are always written, and one never assigned goes out as 0.
        ''' </summary>
        Private vBC_ttlnfeField As Decimal

        ''' <summary>
        ''' Like every Decimal field in this class, it starts at 0 on a new instance; zero and "not
        ''' provided" cannot be told apart for these required totals.
        ''' </summary>
        Private vICMS_ttlnfeField As Decimal

        Private vICMSDeson_ttlnfeField As Decimal

        Private vBCST_ttlnfeField As Decimal

        Private vST_ttlnfeField As Decimal

        Private vProd_ttlnfeField As Decimal

        Private vFrete_ttlnfeField As Decimal

        Private vSeg_ttlnfeField As Decimal

        Private vDesc_ttlnfeField As Decimal

        Private vII_ttlnfeField As Decimal

        Private vIPI_ttlnfeField As Decimal

        Private vPIS_ttlnfeField As Decimal

        Private vCOFINS_ttlnfeField As Decimal

        ''' <summary>
        ''' vOutroField and vNFField lack the _ttlnfe suffix the others carry, and element names
        ''' follow the property names, so these are written as vOutro and vNF.
        ''' </summary>
        Private vOutroField As Decimal

        Private vNFField As Decimal

        ''' <summary>
        ''' From here to the end of the class every value field is paired with a Boolean flag, eight
        ''' pairs in all, and the serializer uses the flag to decide whether the element appears.
        ''' </summary>
        Private vTotTrib_ttlnfeField As Decimal

        ''' <summary>
        ''' Defaults to False, so assigning only the decimal is not enough to get the element
        ''' written; deserializing sets it True when the element was present in the input.
        ''' </summary>
        Private vTotTrib_ttlnfeFieldSpecified As Boolean

        ''' <summary>
        ''' The optional pairs are independent: setting one flag has no effect on the others, so
        ''' each must be set on its own.
        ''' </summary>
        Private vFCPUFDest_ttlnfeField As Decimal

        Private vFCPUFDest_ttlnfeFieldSpecified As Boolean

        Private vICMSUFDest_ttlnfeField As Decimal

        Private vICMSUFDest_ttlnfeFieldSpecified As Boolean

        Private vICMSUFRemet_ttlnfeField As Decimal

        Private vICMSUFRemet_ttlnfeFieldSpecified As Boolean

        Private vFCP_ttlnfeField As Decimal

        Private vFCP_ttlnfeFieldSpecified As Boolean

        Private vFCPST_ttlnfeField As Decimal

        Private vFCPST_ttlnfeFieldSpecified As Boolean

        Private vFCPSTRet_ttlnfeField As Decimal

        Private vFCPSTRet_ttlnfeFieldSpecified As Boolean

        Private vIPIDevol_ttlnfeField As Decimal

        Private vIPIDevol_ttlnfeFieldSpecified As Boolean

        ''' <summary>
        ''' Form Unqualified puts the element in no namespace, so it is written without a prefix
        ''' even when the enclosing document declares a default namespace.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vBC_ttlnfe() As Decimal
            Get
                Return Me.vBC_ttlnfeField
            End Get
            Set(ByVal value As Decimal)
                ' No range or scale check happens here, and a decimal keeps its scale when
                ' written: 12.50D goes out as 12.50 and 12.5D as 12.5, always with a period as
                ' separator whatever the machine culture.
                Me.vBC_ttlnfeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vICMS_ttlnfe() As Decimal
            Get
                Return Me.vICMS_ttlnfeField
            End Get
            Set(ByVal value As Decimal)
                Me.vICMS_ttlnfeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vICMSDeson_ttlnfe() As Decimal
            Get
                Return Me.vICMSDeson_ttlnfeField
            End Get
            Set(ByVal value As Decimal)
                ' Stored as given; nothing in this class relates this amount to vICMS_ttlnfe or
                ' any other total.
                Me.vICMSDeson_ttlnfeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vBCST_ttlnfe() As Decimal
            Get
                Return Me.vBCST_ttlnfeField
            End Get
            Set(ByVal value As Decimal)
                Me.vBCST_ttlnfeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vST_ttlnfe() As Decimal
            Get
                Return Me.vST_ttlnfeField
            End Get
            Set(ByVal value As Decimal)
                Me.vST_ttlnfeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vProd_ttlnfe() As Decimal
            Get
                Return Me.vProd_ttlnfeField
            End Get
            Set(ByVal value As Decimal)
                ' The setter takes negative amounts as readily as positive ones, and the
                ' serializer writes the minus sign unchanged.
                Me.vProd_ttlnfeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vFrete_ttlnfe() As Decimal
            Get
                Return Me.vFrete_ttlnfeField
            End Get
            Set(ByVal value As Decimal)
                Me.vFrete_ttlnfeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vSeg_ttlnfe() As Decimal
            Get
                Return Me.vSeg_ttlnfeField
            End Get
            Set(ByVal value As Decimal)
                Me.vSeg_ttlnfeField = value
            End Set
        End Property

        ''' <summary>
        ''' Whether this amount is subtracted anywhere is not decided here; the class keeps it as an
        ''' independent number.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vDesc_ttlnfe() As Decimal
            Get
                Return Me.vDesc_ttlnfeField
            End Get
            Set(ByVal value As Decimal)
                Me.vDesc_ttlnfeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vII_ttlnfe() As Decimal
            Get
                Return Me.vII_ttlnfeField
            End Get
            Set(ByVal value As Decimal)
                Me.vII_ttlnfeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vIPI_ttlnfe() As Decimal
            Get
                Return Me.vIPI_ttlnfeField
            End Get
            Set(ByVal value As Decimal)
                Me.vIPI_ttlnfeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vPIS_ttlnfe() As Decimal
            Get
                Return Me.vPIS_ttlnfeField
            End Get
            Set(ByVal value As Decimal)
                Me.vPIS_ttlnfeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vCOFINS_ttlnfe() As Decimal
            Get
                Return Me.vCOFINS_ttlnfeField
            End Get
            Set(ByVal value As Decimal)
                Me.vCOFINS_ttlnfeField = value
            End Set
        End Property

        ''' <summary>
        ''' The property name, not the backing field, sets the element name, so renaming this
        ''' property changes the XML the serializer produces and expects.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vOutro() As Decimal
            Get
                Return Me.vOutroField
            End Get
            Set(ByVal value As Decimal)
                Me.vOutroField = value
            End Set
        End Property

        ''' <summary>
        ''' Written as given, like every total here; no code in this class sums the other properties
        ''' into it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vNF() As Decimal
            Get
                Return Me.vNFField
            End Get
            Set(ByVal value As Decimal)
                Me.vNFField = value
            End Set
        End Property

        ''' <summary>
        ''' Written only while vTotTrib_ttlnfeSpecified is True: setting this to 3.4 and leaving the
        ''' flag False writes nothing, while setting the flag too writes 3.4.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vTotTrib_ttlnfe() As Decimal
            Get
                Return Me.vTotTrib_ttlnfeField
            End Get
            Set(ByVal value As Decimal)
                Me.vTotTrib_ttlnfeField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML. The serializer links it to
        ''' vTotTrib_ttlnfe by the name pattern, so renaming either one breaks the link.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property vTotTrib_ttlnfeSpecified() As Boolean
            Get
                Return Me.vTotTrib_ttlnfeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.vTotTrib_ttlnfeFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Same pattern as the pair above; reading an input without this element leaves the value 0
        ''' and the flag False.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vFCPUFDest_ttlnfe() As Decimal
            Get
                Return Me.vFCPUFDest_ttlnfeField
            End Get
            Set(ByVal value As Decimal)
                Me.vFCPUFDest_ttlnfeField = value
            End Set
        End Property

        ''' <summary>
        ''' A caller who copies values from another instance must copy this flag too, or the element
        ''' silently disappears from the output.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property vFCPUFDest_ttlnfeSpecified() As Boolean
            Get
                Return Me.vFCPUFDest_ttlnfeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.vFCPUFDest_ttlnfeFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Setting the value to 0 with the flag True still writes an element holding 0, unlike
        ''' leaving the flag False.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vICMSUFDest_ttlnfe() As Decimal
            Get
                Return Me.vICMSUFDest_ttlnfeField
            End Get
            Set(ByVal value As Decimal)
                Me.vICMSUFDest_ttlnfeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property vICMSUFDest_ttlnfeSpecified() As Boolean
            Get
                Return Me.vICMSUFDest_ttlnfeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.vICMSUFDest_ttlnfeFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Read together with vICMSUFRemet_ttlnfeSpecified; nothing forces the two to agree, so a
        ''' value set while the flag stays False is kept in memory but never serialized.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vICMSUFRemet_ttlnfe() As Decimal
            Get
                Return Me.vICMSUFRemet_ttlnfeField
            End Get
            Set(ByVal value As Decimal)
                Me.vICMSUFRemet_ttlnfeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property vICMSUFRemet_ttlnfeSpecified() As Boolean
            Get
                Return Me.vICMSUFRemet_ttlnfeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.vICMSUFRemet_ttlnfeFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' The serializer writes the optional elements in the order these properties are declared,
        ''' so reordering them changes the order in the output.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vFCP_ttlnfe() As Decimal
            Get
                Return Me.vFCP_ttlnfeField
            End Get
            Set(ByVal value As Decimal)
                Me.vFCP_ttlnfeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property vFCP_ttlnfeSpecified() As Boolean
            Get
                Return Me.vFCP_ttlnfeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.vFCP_ttlnfeFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Behaves like the other optional decimals: written only when vFCPST_ttlnfeSpecified is
        ''' True.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vFCPST_ttlnfe() As Decimal
            Get
                Return Me.vFCPST_ttlnfeField
            End Get
            Set(ByVal value As Decimal)
                Me.vFCPST_ttlnfeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property vFCPST_ttlnfeSpecified() As Boolean
            Get
                Return Me.vFCPST_ttlnfeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.vFCPST_ttlnfeFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Kept in memory whatever vFCPSTRet_ttlnfeSpecified says; the flag only controls
        ''' serialization.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vFCPSTRet_ttlnfe() As Decimal
            Get
                Return Me.vFCPSTRet_ttlnfeField
            End Get
            Set(ByVal value As Decimal)
                Me.vFCPSTRet_ttlnfeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property vFCPSTRet_ttlnfeSpecified() As Boolean
            Get
                Return Me.vFCPSTRet_ttlnfeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.vFCPSTRet_ttlnfeFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Last member of the class, so when its flag is set it is the last element written inside
        ''' the totals element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vIPIDevol_ttlnfe() As Decimal
            Get
                Return Me.vIPIDevol_ttlnfeField
            End Get
            Set(ByVal value As Decimal)
                Me.vIPIDevol_ttlnfeField = value
            End Set
        End Property

        ''' <summary>
        ''' True after deserializing only if the element appeared in the input, which lets a caller
        ''' tell a missing element from one holding 0.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property vIPIDevol_ttlnfeSpecified() As Boolean
            Get
                Return Me.vIPIDevol_ttlnfeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.vIPIDevol_ttlnfeFieldSpecified = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Carries the same serialization attributes as the other classes: an anonymous type with
    ''' unqualified child elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
    SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
    Public Class EnvioTotalISSQNtot

        ''' <summary>
        ''' Every member of this class except dCompet has a Specified partner, so most of this block
        ''' can be left out of the XML entirely.
        ''' </summary>
        Private vServField As Decimal

        Private vServFieldSpecified As Boolean

        ''' <summary>
        ''' The _ttlnfe_iss suffix is part of the property name and so part of the element name; the
        ''' serializer matches names exactly.
        ''' </summary>
        Private vBC_ttlnfe_issField As Decimal

        Private vBC_ttlnfe_issFieldSpecified As Boolean

        Private vISSField As Decimal

        Private vISSFieldSpecified As Boolean

        Private vPIS_servttlnfeField As Decimal

        Private vPIS_servttlnfeFieldSpecified As Boolean

        Private vCOFINS_servttlnfeField As Decimal

        Private vCOFINS_servttlnfeFieldSpecified As Boolean

        ''' <summary>
        ''' dCompet has no Specified flag, so it is always written; one never assigned keeps
        ''' DateTime's default, Date.MinValue, and goes out as 0001-01-01.
        ''' </summary>
        Private dCompetField As DateTime

        Private vDeducao_servttlnfeField As Decimal

        Private vDeducao_servttlnfeFieldSpecified As Boolean

        Private vOutro_servttlnfeField As Decimal

        Private vOutro_servttlnfeFieldSpecified As Boolean

        Private vDescIncond_servttlnfeField As Decimal

        Private vDescIncond_servttlnfeFieldSpecified As Boolean

        Private vDescCond_servttlnfeField As Decimal

        Private vDescCond_servttlnfeFieldSpecified As Boolean

        Private vISSRet_servttlnfeField As Decimal

        Private vISSRet_servttlnfeFieldSpecified As Boolean

        ''' <summary>
        ''' Enum-typed element; the text written is the name the enum defines for the stored value,
        ''' and reading text that matches no enum name makes deserialization fail.
        ''' </summary>
        Private cRegTribField As EnvioTotalISSQNtotCRegTrib

        ''' <summary>
        ''' False by default, so cRegTrib is left out of the XML until a caller sets this flag,
        ''' whatever enum value is stored.
        ''' </summary>
        Private cRegTribFieldSpecified As Boolean

        ''' <summary>
        ''' Optional like the rest of this class; with vServSpecified False the value is kept in
        ''' memory but not written.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vServ() As Decimal
            Get
                Return Me.vServField
            End Get
            Set(ByVal value As Decimal)
                Me.vServField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property vServSpecified() As Boolean
            Get
                Return Me.vServFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.vServFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vBC_ttlnfe_iss() As Decimal
            Get
                Return Me.vBC_ttlnfe_issField
            End Get
            Set(ByVal value As Decimal)
                Me.vBC_ttlnfe_issField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property vBC_ttlnfe_issSpecified() As Boolean
            Get
                Return Me.vBC_ttlnfe_issFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.vBC_ttlnfe_issFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Written only while vISSSpecified is True; a deserialized instance carries the flag as
        ''' found in the input.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vISS() As Decimal
            Get
                Return Me.vISSField
            End Get
            Set(ByVal value As Decimal)
                Me.vISSField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property vISSSpecified() As Boolean
            Get
                Return Me.vISSFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.vISSFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vPIS_servttlnfe() As Decimal
            Get
                Return Me.vPIS_servttlnfeField
            End Get
            Set(ByVal value As Decimal)
                Me.vPIS_servttlnfeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property vPIS_servttlnfeSpecified() As Boolean
            Get
                Return Me.vPIS_servttlnfeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.vPIS_servttlnfeFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vCOFINS_servttlnfe() As Decimal
            Get
                Return Me.vCOFINS_servttlnfeField
            End Get
            Set(ByVal value As Decimal)
                Me.vCOFINS_servttlnfeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property vCOFINS_servttlnfeSpecified() As Boolean
            Get
                Return Me.vCOFINS_servttlnfeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.vCOFINS_servttlnfeFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' DataType "date" writes only the calendar date in yyyy-MM-dd form and drops the time of
        ''' day: a value of 15:30 on a given day is written as just that day, and reading it back
        ''' gives midnight.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>
        Public Property dCompet() As Date
            Get
                Return Me.dCompetField
            End Get
            Set(ByVal value As Date)
                Me.dCompetField = value
            End Set
        End Property

        ''' <summary>
        ''' The service-side deduction and discount amounts below follow the same value-plus-flag
        ''' pattern, each flag set on its own.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vDeducao_servttlnfe() As Decimal
            Get
                Return Me.vDeducao_servttlnfeField
            End Get
            Set(ByVal value As Decimal)
                Me.vDeducao_servttlnfeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property vDeducao_servttlnfeSpecified() As Boolean
            Get
                Return Me.vDeducao_servttlnfeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.vDeducao_servttlnfeFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vOutro_servttlnfe() As Decimal
            Get
                Return Me.vOutro_servttlnfeField
            End Get
            Set(ByVal value As Decimal)
                Me.vOutro_servttlnfeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property vOutro_servttlnfeSpecified() As Boolean
            Get
                Return Me.vOutro_servttlnfeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.vOutro_servttlnfeFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' The stored amount is not checked against vDescCond_servttlnfe or any other member.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vDescIncond_servttlnfe() As Decimal
            Get
                Return Me.vDescIncond_servttlnfeField
            End Get
            Set(ByVal value As Decimal)
                Me.vDescIncond_servttlnfeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property vDescIncond_servttlnfeSpecified() As Boolean
            Get
                Return Me.vDescIncond_servttlnfeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.vDescIncond_servttlnfeFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vDescCond_servttlnfe() As Decimal
            Get
                Return Me.vDescCond_servttlnfeField
            End Get
            Set(ByVal value As Decimal)
                Me.vDescCond_servttlnfeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property vDescCond_servttlnfeSpecified() As Boolean
            Get
                Return Me.vDescCond_servttlnfeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.vDescCond_servttlnfeFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' When its flag is set, this is the last decimal written before cRegTrib.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vISSRet_servttlnfe() As Decimal
            Get
                Return Me.vISSRet_servttlnfeField
            End Get
            Set(ByVal value As Decimal)
                Me.vISSRet_servttlnfeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property vISSRet_servttlnfeSpecified() As Boolean
            Get
                Return Me.vISSRet_servttlnfeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.vISSRet_servttlnfeFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' The enum's zero-valued member is the default, which is what would be written if only
        ''' cRegTribSpecified were set True.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property cRegTrib() As EnvioTotalISSQNtotCRegTrib
            Get
                Return Me.cRegTribField
            End Get
            Set(ByVal value As EnvioTotalISSQNtotCRegTrib)
                Me.cRegTribField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property cRegTribSpecified() As Boolean
            Get
                Return Me.cRegTribFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.cRegTribFieldSpecified = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Same serialization attributes as the other classes here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
    SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
    Public Class EnvioTotalRetTrib

        ''' <summary>
        ''' All seven values in this class are optional pairs, so an instance with no flags set
        ''' produces an element with no children.
        ''' </summary>
        Private vRetPISField As Decimal

        Private vRetPISFieldSpecified As Boolean

        Private vRetCOFINS_servttlnfeField As Decimal

        Private vRetCOFINS_servttlnfeFieldSpecified As Boolean

        Private vRetCSLLField As Decimal

        Private vRetCSLLFieldSpecified As Boolean

        ''' <summary>
        ''' The base and the amount are separate pairs; nothing in this class derives vIRRF from
        ''' vBCIRRF, and each needs its own flag set.
        ''' </summary>
        Private vBCIRRFField As Decimal

        Private vBCIRRFFieldSpecified As Boolean

        Private vIRRFField As Decimal

        Private vIRRFFieldSpecified As Boolean

        ''' <summary>
        ''' Same pairing as vBCIRRF and vIRRF: base and amount are stored and flagged independently.
        ''' </summary>
        Private vBCRetPrevField As Decimal

        Private vBCRetPrevFieldSpecified As Boolean

        Private vRetPrevField As Decimal

        Private vRetPrevFieldSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vRetPIS() As Decimal
            Get
                Return Me.vRetPISField
            End Get
            Set(ByVal value As Decimal)
                Me.vRetPISField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property vRetPISSpecified() As Boolean
            Get
                Return Me.vRetPISFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.vRetPISFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' The property name mixes the vRet prefix with the _servttlnfe suffix; because the element
        ''' name comes from it, it must be kept exactly as written.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vRetCOFINS_servttlnfe() As Decimal
            Get
                Return Me.vRetCOFINS_servttlnfeField
            End Get
            Set(ByVal value As Decimal)
                Me.vRetCOFINS_servttlnfeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property vRetCOFINS_servttlnfeSpecified() As Boolean
            Get
                Return Me.vRetCOFINS_servttlnfeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.vRetCOFINS_servttlnfeFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vRetCSLL() As Decimal
            Get
                Return Me.vRetCSLLField
            End Get
            Set(ByVal value As Decimal)
                Me.vRetCSLLField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property vRetCSLLSpecified() As Boolean
            Get
                Return Me.vRetCSLLFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.vRetCSLLFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vBCIRRF() As Decimal
            Get
                Return Me.vBCIRRFField
            End Get
            Set(ByVal value As Decimal)
                Me.vBCIRRFField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property vBCIRRFSpecified() As Boolean
            Get
                Return Me.vBCIRRFFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.vBCIRRFFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vIRRF() As Decimal
            Get
                Return Me.vIRRFField
            End Get
            Set(ByVal value As Decimal)
                Me.vIRRFField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property vIRRFSpecified() As Boolean
            Get
                Return Me.vIRRFFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.vIRRFFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vBCRetPrev() As Decimal
            Get
                Return Me.vBCRetPrevField
            End Get
            Set(ByVal value As Decimal)
                Me.vBCRetPrevField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property vBCRetPrevSpecified() As Boolean
            Get
                Return Me.vBCRetPrevFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.vBCRetPrevFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vRetPrev() As Decimal
            Get
                Return Me.vRetPrevField
            End Get
            Set(ByVal value As Decimal)
                Me.vRetPrevField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps this flag out of the XML; it only gates vRetPrev.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property vRetPrevSpecified() As Boolean
            Get
                Return Me.vRetPrevFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.vRetPrevFieldSpecified = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Root of the transport data: it holds an enum, a one-of-two text element, three child blocks
    ''' and two repeated lists.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
    SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
    Public Class EnvioTransp

        ''' <summary>
        ''' Enum with no Specified flag, so it is always written, as the enum's zero-valued member
        ''' if never assigned.
        ''' </summary>
        Private modFreteField As EnvioTranspModFrete

        ''' <summary>
        ''' One text value that can go out under either of two element names; itemElementNameField
        ''' records which one.
        ''' </summary>
        Private itemField As String

        Private itemElementNameField As ItemChoiceType5

        Private transportaField As EnvioTranspTransporta

        Private retTranspField As EnvioTranspRetTransp

        Private veicTranspField As EnvioTranspVeicTransp

        ''' <summary>
        ''' The two arrays start as Nothing, which makes the serializer leave out their wrapper
        ''' elements entirely.
        ''' </summary>
        Private reboqueField() As EnvioTranspReboqueItem

        Private volField() As EnvioTranspVolItem

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property modFrete() As EnvioTranspModFrete
            Get
                Return Me.modFreteField
            End Get
            Set(ByVal value As EnvioTranspModFrete)
                Me.modFreteField = value
            End Set
        End Property

        ''' <summary>
        ''' Item's text is written under the element that ItemElementName names, matched by the
        ''' names of ItemChoiceType5's members against balsa and vagao. For example, "X" with the
        ''' balsa member selected writes &lt;balsa&gt;X&lt;/balsa&gt;. When Item is Nothing neither
        ''' element is written.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("balsa", GetType(String), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
        System.Xml.Serialization.XmlElementAttribute("vagao", GetType(String), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
        System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")>
        Public Property Item() As String
            Get
                Return Me.itemField
            End Get
            Set(ByVal value As String)
                Me.itemField = value
            End Set
        End Property

        ''' <summary>
        ''' Not serialized itself; it must be set before writing, since its default, the enum's
        ''' zero-valued member, otherwise picks the element name. The serializer fills it on read
        ''' from whichever element it found.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property ItemElementName() As ItemChoiceType5
            Get
                Return Me.itemElementNameField
            End Get
            Set(ByVal value As ItemChoiceType5)
                Me.itemElementNameField = value
            End Set
        End Property

        ''' <summary>
        ''' Reference-typed child: when Nothing the whole transporta element is left out, and
        ''' otherwise its members are written inside it according to their own attributes.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property transporta() As EnvioTranspTransporta
            Get
                Return Me.transportaField
            End Get
            Set(ByVal value As EnvioTranspTransporta)
                Me.transportaField = value
            End Set
        End Property

        ''' <summary>
        ''' Left out when Nothing. When present, all of its four decimals and its enum are written,
        ''' since none of them has a Specified flag.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property retTransp() As EnvioTranspRetTransp
            Get
                Return Me.retTranspField
            End Get
            Set(ByVal value As EnvioTranspRetTransp)
                Me.retTranspField = value
            End Set
        End Property

        ''' <summary>
        ''' Also omitted when Nothing; its content comes from EnvioTranspVeicTransp's own
        ''' attributes.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property veicTransp() As EnvioTranspVeicTransp
            Get
                Return Me.veicTranspField
            End Get
            Set(ByVal value As EnvioTranspVeicTransp)
                Me.veicTranspField = value
            End Set
        End Property

        ''' <summary>
        ''' Written as a reboque wrapper holding one reboqueItem element per entry. Nothing omits
        ''' the wrapper, an empty array writes an empty wrapper, and IsNullable False makes Nothing
        ''' entries be skipped instead of written as nil.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
        System.Xml.Serialization.XmlArrayItemAttribute("reboqueItem", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)>
        Public Property reboque() As EnvioTranspReboqueItem()
            Get
                Return Me.reboqueField
            End Get
            Set(ByVal value As EnvioTranspReboqueItem())
                ' Stores the caller's array reference, so later changes the caller makes to that
                ' array show up in what is serialized.
                Me.reboqueField = value
            End Set
        End Property

        ''' <summary>
        ''' Same wrapper pattern as reboque: two entries produce &lt;vol&gt; with two
        ''' &lt;volItem&gt; children, in array order.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
        System.Xml.Serialization.XmlArrayItemAttribute("volItem", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)>
        Public Property vol() As EnvioTranspVolItem()
            Get
                Return Me.volField
            End Get
            Set(ByVal value As EnvioTranspVolItem())
                Me.volField = value
            End Set
        End Property
    End Class


    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
    SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
    Public Class EnvioTranspTransporta

        ''' <summary>
        ''' Text for one of two alternative identifier elements, with the element chosen by
        ''' itemElementNameField in the same way as in EnvioTransp.
        ''' </summary>
        Private itemField As String

        Private itemElementNameField As ItemChoiceType6

        ''' <summary>
        ''' Plain strings with no flag: Nothing omits the element, while an empty string writes an
        ''' empty element, so "" and Nothing give different XML.
        ''' </summary>
        Private xNome_transpField As String

        Private iE_transpField As String

        Private xEnderField As String

        Private xMun_transpField As String

        ''' <summary>
        ''' Enum held with a Specified partner, so unlike the string fields beside it this one can
        ''' be left out even while it holds a value.
        ''' </summary>
        Private uF_transpField As EnvioTranspTransportaUF_transp

        Private uF_transpFieldSpecified As Boolean

        ''' <summary>
        ''' CNPJ_transp and CPF_transp are alternatives: only one can appear. ItemChoiceType6's
        ''' member names must match them so the serializer can map the selected member to an element
        ''' name.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("CNPJ_transp", GetType(String), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
        System.Xml.Serialization.XmlElementAttribute("CPF_transp", GetType(String), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
        System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")>
        Public Property Item() As String
            Get
                Return Me.itemField
            End Get
            Set(ByVal value As String)
                Me.itemField = value
            End Set
        End Property

        ''' <summary>
        ''' If this is left at its default while Item holds text, the text is written under
        ''' whichever name the enum's zero-valued member stands for.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property ItemElementName() As ItemChoiceType6
            Get
                Return Me.itemElementNameField
            End Get
            Set(ByVal value As ItemChoiceType6)
                Me.itemElementNameField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property xNome_transp() As String
            Get
                Return Me.xNome_transpField
            End Get
            Set(ByVal value As String)
                Me.xNome_transpField = value
            End Set
        End Property

        ''' <summary>
        ''' The property IE_transp and its field iE_transpField differ in letter case; the element
        ''' is named after the property, as IE_transp.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property IE_transp() As String
            Get
                Return Me.iE_transpField
            End Get
            Set(ByVal value As String)
                Me.iE_transpField = value
            End Set
        End Property

        ''' <summary>
        ''' No length or format check on any of these strings; they are written exactly as stored.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property xEnder() As String
            Get
                Return Me.xEnderField
            End Get
            Set(ByVal value As String)
                Me.xEnderField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property xMun_transp() As String
            Get
                Return Me.xMun_transpField
            End Get
            Set(ByVal value As String)
                Me.xMun_transpField = value
            End Set
        End Property

        ''' <summary>
        ''' Written only while UF_transpSpecified is True; otherwise the enum value stays in memory
        ''' only.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property UF_transp() As EnvioTranspTransportaUF_transp
            Get
                Return Me.uF_transpField
            End Get
            Set(ByVal value As EnvioTranspTransportaUF_transp)
                Me.uF_transpField = value
            End Set
        End Property

        ''' <summary>
        ''' Deserializing sets this True only when a UF_transp element was read.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property UF_transpSpecified() As Boolean
            Get
                Return Me.uF_transpFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.uF_transpFieldSpecified = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Every member of this class is always written once the instance itself is present, because
    ''' none has a Specified partner.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
    SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
    Public Class EnvioTranspRetTransp

        ''' <summary>
        ''' Four decimals with no flags, so any left unassigned still go out as 0 when this block is
        ''' written.
        ''' </summary>
        Private vServ_transpField As Decimal

        Private vBCRetField As Decimal

        ''' <summary>
        ''' Stored as given; nothing here works out vICMSRet from vBCRet and this value.
        ''' </summary>
        Private pICMSRetField As Decimal

        Private vICMSRetField As Decimal

        ''' <summary>
        ''' Enum with no Specified flag; if never assigned, the text of its zero-valued member is
        ''' written.
        ''' </summary>
        Private cFOP_transpField As EnvioTranspRetTranspCFOP_transp

        Private cMunFG_transpField As String

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vServ_transp() As Decimal
            Get
                Return Me.vServ_transpField
            End Get
            Set(ByVal value As Decimal)
                Me.vServ_transpField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vBCRet() As Decimal
            Get
                Return Me.vBCRetField
            End Get
            Set(ByVal value As Decimal)
                Me.vBCRetField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property pICMSRet() As Decimal
            Get
                Return Me.pICMSRetField
            End Get
            Set(ByVal value As Decimal)
                Me.pICMSRetField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vICMSRet() As Decimal
            Get
                Return Me.vICMSRetField
            End Get
            Set(ByVal value As Decimal)
                Me.vICMSRetField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property CFOP_transp() As EnvioTranspRetTranspCFOP_transp
            Get
                Return Me.cFOP_transpField
            End Get
            Set(ByVal value As EnvioTranspRetTranspCFOP_transp)
                Me.cFOP_transpField = value
            End Set
        End Property

        ''' <summary>
        ''' The value stays a String, so nothing in this class parses or range-checks it; DataType
        ''' only declares the element's schema type, and Nothing leaves the element out.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="nonNegativeInteger")>
        Public Property cMunFG_transp() As String
            Get
                Return Me.cMunFG_transpField
            End Get
            Set(ByVal value As String)
                Me.cMunFG_transpField = value
            End Set
        End Property
    End Class

End Namespace
