/*
 * Signs XML with XML-DSig using the RSA private key of an X.509 certificate. AssinarElementos
 * walks each parent element, signs the last matching child by its id attribute and appends a
 * Signature under that parent, changing the passed document in place. AssinarDocumento parses a
 * string and signs either the whole document or one id, putting the Signature beside the first
 * element of a given name. Both apply an enveloped-signature transform, then inclusive C14N
 * without comments.
 */
using System;
using System.Xml;
using System.Web;
using System.Net.Security;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography.Xml;
using System.Security.Authentication;

namespace AssinaturaXML
{
    public class Assinatura
    {
        public static XmlDocument AssinarElementos(XmlDocument Document, X509Certificate2 certificado, String ParentElementName, String ElementName, String AttributeName)
        {
            String IdSigned;
            SignedXml SignedXml;
            KeyInfo KeyInfo = new KeyInfo();
            RSACryptoServiceProvider key;

            // The cast throws InvalidCastException if the certificate key is not an
            // RSACryptoServiceProvider; this one key and KeyInfo are shared by every signature
            // made in the loop.
            key = (RSACryptoServiceProvider)certificado.PrivateKey;
            KeyInfo.AddClause(new KeyInfoX509Data(certificado));

            foreach (XmlElement ParentElement in Document.GetElementsByTagName(ParentElementName))
            {
                //Esse bandolim eh para assinar apenas o elemento infCanc ou o elemento correto.
                XmlNode Assinatura = ParentElement.GetElementsByTagName(ElementName)[ParentElement.GetElementsByTagName(ElementName).Count - 1];
                // Only the last match is signed: with two such elements Count is 2 and index 1 is
                // read; with none, index -1 gives null and this line throws, as it also does when
                // the attribute is absent.
                IdSigned = Assinatura.Attributes.GetNamedItem(AttributeName).Value;

                SignedXml = new SignedXml((XmlElement)Assinatura);
                SignedXml.SigningKey = key;
                SignedXml.KeyInfo = KeyInfo;

                Reference Reference = new Reference();
                Reference.Uri = "#" + IdSigned;

                Reference.AddTransform(new XmlDsigEnvelopedSignatureTransform());
                Reference.AddTransform(new XmlDsigC14NTransform(false));

                SignedXml.AddReference(Reference);

                SignedXml.ComputeSignature();

                // The Signature goes under the parent, after the signed element, not inside it.
                ParentElement.AppendChild(Document.ImportNode(SignedXml.GetXml(), true));
            }

            return Document;
        }

        public static XmlDocument AssinarDocumento(String mensagemXML, String _uri, String _Node, X509Certificate2 certificado)
        {
            XmlDocument XmlDoc = new XmlDocument();
            RSACryptoServiceProvider key = new RSACryptoServiceProvider();
            KeyInfo KeyInfo = new KeyInfo();

            // A null resolver keeps LoadXml from fetching external DTDs or entities.
            XmlDoc.XmlResolver = null;
            XmlDoc.LoadXml(mensagemXML);

            key = (RSACryptoServiceProvider)certificado.PrivateKey;

            KeyInfo.AddClause(new KeyInfoX509Data(certificado));

            //Atribuo a chave privada ao SignedXml
            SignedXml SignedXml = new SignedXml(XmlDoc) { SigningKey = key, KeyInfo = KeyInfo };

            Reference Reference = new Reference();

            // An empty id leaves Uri empty, which references the whole document instead of one
            // element.
            if (_uri.Equals(""))
            {
                Reference.Uri = String.Empty;
            }
            else
            {
                Reference.Uri = "#" + _uri;
            }

            Reference.AddTransform(new XmlDsigEnvelopedSignatureTransform());
            Reference.AddTransform(new XmlDsigC14NTransform(false));

            SignedXml.AddReference(Reference);

            //Processa a assinatura deste SignedXml.
            SignedXml.ComputeSignature();

            //Assina o XML
            XmlElement XmlDigitalSignature = SignedXml.GetXml();

            ((XmlElement)XmlDoc.GetElementsByTagName(_Node)[0]).ParentNode.AppendChild(XmlDoc.ImportNode(XmlDigitalSignature, true));

            return XmlDoc;
        }
    }
}
