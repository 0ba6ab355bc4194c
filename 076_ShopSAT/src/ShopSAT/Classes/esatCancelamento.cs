using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Xml.Serialization;

namespace ShopSAT.Classes
{
    [Serializable]
    [GeneratedCode("xsd", "2.0.50727.3038")]
    [DebuggerStepThrough]
    [DesignerCategory("code")]
    [XmlType(AnonymousType = true)]
    public class cancCFeCFeCancInfCFe
    {
        public string dEmi;

        public string hEmi;

        public cancCFeCFeCancInfCFeIde ide;

        public cancCFeCFeCancInfCFeEmit emit;

        public cancCFeCFeCancInfCFeDest dest;

        public cancCFeCFeCancInfCFeTotal total;

        [XmlArrayItem("obsFisco", IsNullable = false)]
        public cancCFeCFeCancInfCFeObsFisco[] infAdic;

        [XmlAttribute]
        public string versao;

        [XmlAttribute]
        public string Id;

        [XmlAttribute]
        public string chCanc;
    }

    [Serializable]
    [GeneratedCode("xsd", "2.0.50727.3038")]
    [DebuggerStepThrough]
    [DesignerCategory("code")]
    [XmlType(AnonymousType = true)]
    public class cancCFeCFeCancInfCFeIde
    {
        public string cUF;

        public string cNF;

        public string mod;

        public string nserieSAT;

        public string nCFe;

        public string dEmi;

        public string hEmi;

        public string cDV;

        public string CNPJ;

        public string signAC;

        public string assinaturaQRCODE;

        public string numeroCaixa;
    }

    [Serializable]
    [GeneratedCode("xsd", "2.0.50727.3038")]
    [DebuggerStepThrough]
    [DesignerCategory("code")]
    [XmlType(AnonymousType = true)]
    public class cancCFeCFeCancInfCFeDest
    {
        [XmlElement("CNPJ", typeof(string))]
        [XmlElement("CPF", typeof(string))]
        [XmlChoiceIdentifier("ItemElementName")]
        public string Item;

        [XmlIgnore]
        public ItemChoiceType ItemElementName;
    }
}
