/*
 * Defines getStatusCartaoPostagem, a nested type for XmlSerializer that holds an unsigned card
 * number and two strings. Because the type is anonymous and the root namespace is empty, it is
 * written as an unqualified root element named after the class, with one child element per
 * property.
 */
using System;
using System.Xml.Serialization;

namespace clsCorreios.Classes.XML
{
    class clsCartaoAdm_Envio
    {
        [System.SerializableAttribute()]
        [System.ComponentModel.DesignerCategoryAttribute("code")]
        [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
        [System.Xml.Serialization.XmlRootAttribute(Namespace = "", IsNullable = false)]
        public class getStatusCartaoPostagem
        {
            /// <summary>
            /// Stored as uint, so it cannot hold a negative value and is serialized as plain
            /// digits.
            /// </summary>
            private uint numeroCartaoPostagemField;
            private string usuarioField;
            private string senhaField;

            /// <remarks/>
            public uint numeroCartaoPostagem
            {
                get { return this.numeroCartaoPostagemField; }
                set { this.numeroCartaoPostagemField = value; }
            }
            /// <remarks/>
            public string usuario
            {
                get { return this.usuarioField; }
                set { this.usuarioField = value; }
            }
            /// <remarks/>
            public string senha
            {
                get { return this.senhaField; }
                set { this.senhaField = value; }
            }
        }
    }
}
