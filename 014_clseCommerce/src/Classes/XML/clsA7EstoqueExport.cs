/*
 * Gives XmlSerializer the shape it needs to read that stock report. The root jasperPrint holds
 * repeated page elements, each page's text children become jasperPrintPageText objects, and each
 * text exposes its style attribute and its inner text. Every type uses the report's print
 * namespace, so elements in any other namespace are not bound.
 */
using System.Xml.Serialization;

namespace clseCommerce.Classes.XML
{
    /// <summary>
    /// The outside stock file estoque\site\EST_EXTERNO.XML, a report printed to XML (jasperPrint): each
    /// page's text fields whose style names "CampoTabela-" hold a product's EAN, then its quantity.
    /// </summary>
    public class clsA7EstoqueExport
    {
        [XmlRoot(Namespace = "http://jasperreports.sourceforge.net/jasperreports/print", IsNullable = false)]
        [XmlType(AnonymousType = true, Namespace = "http://jasperreports.sourceforge.net/jasperreports/print")]
        public class jasperPrint
        {
            [XmlElement("page")]
            public jasperPrintPage[] page { get; set; }
        }

        [XmlType(AnonymousType = true, Namespace = "http://jasperreports.sourceforge.net/jasperreports/print")]
        public class jasperPrintPage
        {
            /// <summary>
            /// Only text children are bound. The array is typed object[], so readers cast each item
            /// to jasperPrintPageText, and other page children are left out.
            /// </summary>
            [XmlElement("text", typeof(jasperPrintPageText))]
            public object[] Items { get; set; }
        }

        [XmlType(AnonymousType = true, Namespace = "http://jasperreports.sourceforge.net/jasperreports/print")]
        public class jasperPrintPageText
        {
            public jasperPrintPageTextReportElement reportElement { get; set; }
            public jasperPrintPageTextTextContent textContent { get; set; }
        }

        [XmlType(AnonymousType = true, Namespace = "http://jasperreports.sourceforge.net/jasperreports/print")]
        public class jasperPrintPageTextReportElement
        {
            [XmlAttribute]
            public string style { get; set; }
        }

        [XmlType(AnonymousType = true, Namespace = "http://jasperreports.sourceforge.net/jasperreports/print")]
        public class jasperPrintPageTextTextContent
        {
            /// <summary>
            /// The element's inner text: the EAN or the quantity, depending on where the field
            /// stands.
            /// </summary>
            [XmlText]
            public string Value { get; set; }
        }
    }
}
