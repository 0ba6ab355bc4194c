using System;
using System.Xml.Serialization;

namespace ShopSAT.Classes
{
    // Types that esatCancelamento.cs names but does not hold. Nothing reads their content, so the
    // element classes carry no field; ItemChoiceType lists the two choices that dest declares.

    [Serializable]
    [XmlType(AnonymousType = true)]
    public class cancCFeCFeCancInfCFeEmit
    {
    }

    [Serializable]
    [XmlType(AnonymousType = true)]
    public class cancCFeCFeCancInfCFeTotal
    {
    }

    [Serializable]
    [XmlType(AnonymousType = true)]
    public class cancCFeCFeCancInfCFeObsFisco
    {
    }

    [Serializable]
    [XmlType(IncludeInSchema = false)]
    public enum ItemChoiceType
    {
        CNPJ,
        CPF
    }
}
