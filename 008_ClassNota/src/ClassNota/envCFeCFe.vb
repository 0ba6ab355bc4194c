' The CF-e (SAT receipt) layout's classes that the files beside this one name and that the complementary
' receipt's screen (010 FormCFeComplementar) reads a receipt's XML into, with the members it reads.
Imports System.Xml.Serialization

Namespace ClassNota

    ''' <summary>
    ''' With no XmlRoot attribute, XmlSerializer expects the root element to be named after this
    ''' class; below it only infCFe is read, and any other child is skipped.
    ''' </summary>
    Public Class envCFeCFe
        Public Property infCFe As envCFeCFeInfCFe
    End Class

    Public Class envCFeCFeInfCFe
        Public Property ide As envCFeCFeInfCFeIde
        ''' <summary>
        ''' XmlElement on a list reads each &lt;det&gt; found directly under infCFe into one entry,
        ''' in document order, with no wrapper element around them.
        ''' </summary>
        <XmlElement("det")> Public Property det As System.Collections.Generic.List(Of envCFeCFeInfCFeDet)
        Public Property total As envCFeCFeInfCFeTotal
        Public Property pgto As envCFeCFeInfCFePgto
        Public Property infAdic As envCFeCFeInfCFeInfAdic
        ''' <summary>
        ''' Id comes from an attribute of infCFe, not from a child element.
        ''' </summary>
        <XmlAttribute()> Public Property Id As String
    End Class

    Public Class envCFeCFeInfCFeIde
        ''' <summary>
        ''' Only the receipt number is mapped from ide; its other children are skipped while
        ''' reading.
        ''' </summary>
        Public Property nCFe As String
    End Class

    Public Class envCFeCFeInfCFeDet
        Public Property prod As envCFeCFeInfCFeDetProd
        Public Property imposto As envCFeCFeInfCFeDetImposto
        ''' <summary>
        ''' nItem is read from the det attribute and stays text, so sorting by it as a string puts
        ''' "10" before "2".
        ''' </summary>
        <XmlAttribute()> Public Property nItem As String
    End Class

    Public Class envCFeCFeInfCFeDetProd
        Public Property cProd As String
        Public Property cEAN As String
        Public Property xProd As String
        Public Property NCM As String
        Public Property CFOP As String
        Public Property uCom As String
        ''' <summary>
        ''' Quantities and amounts keep the XML text with a dot as decimal separator; parsing "1.50"
        ''' with pt-BR rules reads the dot as a group separator and gives 150, so these need an
        ''' invariant culture.
        ''' </summary>
        Public Property qCom As String
        Public Property vUnCom As String
        Public Property vProd As String
        Public Property indRegra As String
        Public Property vDesc As String
        Public Property vItem As String
        Public Property vRatDesc As String
        Public Property vRatAcr As String
    End Class

    Public Class envCFeCFeInfCFeDetImposto
        Public Property vItem12741 As String
        ''' <summary>
        ''' Only an &lt;ICMS&gt; child fills Item, always as an envCFeCFeInfCFeDetImpostoICMS, which
        ''' a reader casts before reaching the inner tax group.
        ''' </summary>
        <XmlElement("ICMS", GetType(envCFeCFeInfCFeDetImpostoICMS))> Public Property Item As Object
        Public Property PIS As envCFeCFeInfCFeDetImpostoPIS
        Public Property PISST As envCFeCFeInfCFeDetImpostoPISST
        Public Property COFINS As envCFeCFeInfCFeDetImpostoCOFINS
        Public Property COFINSST As envCFeCFeInfCFeDetImpostoCOFINSST
    End Class

    Public Class envCFeCFeInfCFeDetImpostoICMS
        ''' <summary>
        ''' The element name that appears decides the runtime type put in Item; &lt;ICMSSN102&gt;
        ''' gives envCFeCFeInfCFeDetImpostoICMSICMSSN102. Any other group name is skipped and Item
        ''' stays Nothing, so readers test with TypeOf before casting.
        ''' </summary>
        <XmlElement("ICMS00", GetType(envCFeCFeInfCFeDetImpostoICMSICMS00)), XmlElement("ICMS40", GetType(envCFeCFeInfCFeDetImpostoICMSICMS40)), XmlElement("ICMSSN102", GetType(envCFeCFeInfCFeDetImpostoICMSICMSSN102)), XmlElement("ICMSSN900", GetType(envCFeCFeInfCFeDetImpostoICMSICMSSN900))> Public Property Item As Object
    End Class

    Public Class envCFeCFeInfCFeDetImpostoICMSICMS00
        Public Property Orig As String
        Public Property CST As String
        Public Property pICMS As String
        Public Property vICMS As String
    End Class

    Public Class envCFeCFeInfCFeDetImpostoICMSICMS40
        Public Property Orig As String
        Public Property CST As String
    End Class

    Public Class envCFeCFeInfCFeDetImpostoICMSICMSSN102
        Public Property Orig As String
        Public Property CSOSN As String
    End Class

    Public Class envCFeCFeInfCFeDetImpostoICMSICMSSN900
        Public Property Orig As String
        Public Property CSOSN As String
        Public Property pICMS As String
        Public Property vICMS As String
    End Class

    Public Class envCFeCFeInfCFeDetImpostoPIS
        ''' <summary>
        ''' The same dispatch as ICMS, over five element names; PISST and COFINSST are separate
        ''' properties on the parent, not choices here.
        ''' </summary>
        <XmlElement("PISAliq", GetType(envCFeCFeInfCFeDetImpostoPISPISAliq)), XmlElement("PISNT", GetType(envCFeCFeInfCFeDetImpostoPISPISNT)), XmlElement("PISOutr", GetType(envCFeCFeInfCFeDetImpostoPISPISOutr)), XmlElement("PISQtde", GetType(envCFeCFeInfCFeDetImpostoPISPISQtde)), XmlElement("PISSN", GetType(envCFeCFeInfCFeDetImpostoPISPISSN))> Public Property Item As Object
    End Class

    Public Class envCFeCFeInfCFeDetImpostoPISPISAliq
        Public Property CST As String
        Public Property vBC As String
        Public Property pPIS As String
        Public Property vPIS As String
    End Class

    Public Class envCFeCFeInfCFeDetImpostoPISPISNT
        Public Property CST As String
    End Class

    Public Class envCFeCFeInfCFeDetImpostoPISPISSN
        Public Property CST As String
    End Class

    Public Class envCFeCFeInfCFeDetImpostoPISPISQtde
        Public Property CST As String
        Public Property qBCProd As String
        Public Property vAliqProd As String
        Public Property vPIS As String
    End Class

    Public Class envCFeCFeInfCFeDetImpostoPISPISOutr
        Public Property CST As String
        ''' <summary>
        ''' XmlChoiceIdentifier pairs the two arrays index by index: reading
        ''' &lt;vBC&gt;10.00&lt;/vBC&gt;&lt;pPIS&gt;0.65&lt;/pPIS&gt; gives Items {"10.00","0.65"}
        ''' and ItemsElementName {vBC, pPIS}, so a value is found by scanning the names.
        ''' </summary>
        <XmlElement("pPIS", GetType(String)), XmlElement("qBCProd", GetType(String)), XmlElement("vAliqProd", GetType(String)), XmlElement("vBC", GetType(String)), XmlChoiceIdentifier("ItemsElementName")> Public Property Items As String()
        ''' <summary>
        ''' XmlIgnore keeps this array out of the XML; it exists only to label each entry of Items.
        ''' </summary>
        <XmlIgnore()> Public Property ItemsElementName As ItemsChoiceType()
        Public Property vPIS As String
    End Class

    Public Class envCFeCFeInfCFeDetImpostoCOFINSCOFINSAliq
        Public Property CST As String
        Public Property vBC As String
        Public Property pCOFINS As String
        Public Property vCOFINS As String
    End Class

    Public Class envCFeCFeInfCFeDetImpostoCOFINSCOFINSQtde
        Public Property CST As String
        Public Property qBCProd As String
        Public Property vAliqProd As String
        Public Property vCOFINS As String
    End Class

    ''' <summary>
    ''' Every total is kept as text; an element missing from the receipt leaves its property
    ''' Nothing.
    ''' </summary>
    Public Class envCFeCFeInfCFeTotalICMSTot
        Public Property vICMS As String
        Public Property vProd As String
        Public Property vDesc As String
        Public Property vPIS As String
        Public Property vCOFINS As String
        Public Property vPISST As String
        Public Property vCOFINSST As String
        Public Property vOutro As String
    End Class

    Public Class envCFeCFeInfCFeTotalISSQNtot
        Public Property vBC As String
        Public Property vISS As String
    End Class

    ''' <summary>
    ''' No members, so every child of this element is skipped while reading.
    ''' </summary>
    Public Class envCFeCFeInfCFeTotalDescAcrEntr
    End Class

    ''' <summary>
    ''' IncludeInSchema False keeps the enum out of generated schemas; member names are matched by
    ''' name against the element names listed on Items, so they must spell those names exactly.
    ''' </summary>
    <XmlType(IncludeInSchema:=False)>
    Public Enum ItemsChoiceType
        pPIS
        qBCProd
        vAliqProd
        vBC
    End Enum

    <XmlType(IncludeInSchema:=False)>
    Public Enum ItemsChoiceType1
        pPIS
        qBCProd
        vAliqProd
        vBC
    End Enum

    ''' <summary>
    ''' This enum and ItemsChoiceType3 list pCOFINS where the two PIS enums list pPIS; the other
    ''' three names are shared.
    ''' </summary>
    <XmlType(IncludeInSchema:=False)>
    Public Enum ItemsChoiceType2
        pCOFINS
        qBCProd
        vAliqProd
        vBC
    End Enum

    <XmlType(IncludeInSchema:=False)>
    Public Enum ItemsChoiceType3
        pCOFINS
        qBCProd
        vAliqProd
        vBC
    End Enum

End Namespace
