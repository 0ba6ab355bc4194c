using System;
using System.Xml.Serialization;

namespace clsCorreios.Classes.XML
{
    /// <summary>
    /// Root of the pre-posting list (PLP) XML sent when a list is closed: the file header, the
    /// list, the sender and one objeto_postal per parcel, in that order.
    /// </summary>
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace = "", IsNullable = false)]
    public class correioslog
    {
        public tipo_arquivo tipo_arquivo { get; set; }

        public decimal versao_arquivo { get; set; }

        public plp plp { get; set; }

        public remetente remetente { get; set; }

        public string forma_pagamento { get; set; }

        [System.Xml.Serialization.XmlElementAttribute("objeto_postal")]
        public objeto_postal[] objeto_postal { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public enum tipo_arquivo { Postagem }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public enum uf_remetente { AC, AL, AM, AP, BA, CE, DF, ES, GO, MA, MG, MS, MT, PA, PB, PE, PI, PR, RJ, RN, RO, RR, RS, SC, SE, SP, TO }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public enum uf_destinatario { AC, AL, AM, AP, BA, CE, DF, ES, GO, MA, MG, MS, MT, PA, PB, PE, PI, PR, RJ, RN, RO, RR, RS, SC, SE, SP, TO }
}
