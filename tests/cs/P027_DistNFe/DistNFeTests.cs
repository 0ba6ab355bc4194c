/*
 * Signs an XML event batch with AssinaturaXML using a certificate loaded from the embedded PKCS#12
 * text, then checks each produced Signature with SignedXml.CheckSignature against that same
 * certificate. Evento holds two evento elements with different Id values, so one text serves both
 * the single-element signing test and the repeated-element one. A last test points DistNFe's
 * connection setting at a closed local port and checks that Dados reports failure as a plain
 * Exception with a message.
 */
using System;
using System.Net;
using System.Net.Sockets;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography.Xml;
using System.Xml;
using AssinaturaXML;
using DistNFe;
using Xunit;

namespace Tests.P027
{
    public class DistNFeTests
    {
        /// <summary>
        /// The two Ids differ only in their last digit; the AssinarElementos test builds the
        /// expected URIs from that digit.
        /// </summary>
        const string Evento =
            "<envEvento xmlns=\"http://www.portalfiscal.inf.br/nfe\" versao=\"1.00\"><idLote>1</idLote>"
            + "<evento versao=\"1.00\"><infEvento Id=\"ID2102103524\"><cOrgao>91</cOrgao><tpEvento>210210</tpEvento></infEvento></evento>"
            + "<evento versao=\"1.00\"><infEvento Id=\"ID2102103525\"><cOrgao>91</cOrgao><tpEvento>210210</tpEvento></infEvento></evento>"
            + "</envEvento>";

        // A certificate file as the program receives it: PKCS#12 in Base64 (a self-signed test
        // key made for these tests), with its password.
        internal const string Pfx =
            "MIIGKQIBAzCCBe8GCSqGSIb3DQEHAaCCBeAEggXcMIIF2DCCAtcGCSqGSIb3DQEHBqCCAsgwggLEAgEAMIICvQYJKoZIhvcN"
            + "AQcBMBwGCiqGSIb3DQEMAQMwDgQIMvNmxO52yVICAggAgIICkE7KoHM+p/a7TcA96F5Xrd4/j49YLY5TK0pgnnuKlidUyH70"
            + "ib+jPZwfBqZGh9rixaVmNQpkcEisZUKOTAU5TQ4jex/uJRX0pgbCB3nkVCyKOosnRqVYnc+Y1IwJ+2xpWbUW9YcUtY4KWr0U"
            + "Wr4Wez+26iAVu8v087U7GU9k8ZtCq3GdFpgZIp3Jwl1PcPtl3yjoToLXtabLng6wKkSGG/cErY6rVizBJxvwLR5wd/RdNf1u"
            + "VuSzZQjvCjbKZfb05Pnui6BCEofq/ZbshCnNfgQ8yS5BfWu9YP3uwi8ZLYmyPSZ6T70mbp6TDpszu6Q4Ar5Do6XNWV9whz8S"
            + "JVObn/EvuSIc4w3lz+JJLFQOEDSsYqXDj7XJSQvOyAKgOf2+yp/jE5RKgxwwjdfSMJrgRvxy560Yhtj8tLfwaOxuR5p3mwE2"
            + "vWf1tLvburnWAh/XH78lJV1cOind8dJQzPNRQIWMu5BUpZULpeDa5nOIsrTRuwCw1sUHo4O6t2i4m8vHggCnex6O0NrUDRPN"
            + "IZEqseEI6GWCewQ7ea0pplhBpqzPWmfmJag+9pK/BLoB8/iolC/aQKz4UK5bj8O9pm3XDDFLeDJbKzvxQz1OQ+BFXVNJT7AV"
            + "IxJLGRszDYkVjD38EoPPQt0VDPhAqDS9UYyfL/Xsw6ikhugJs/VdFuvgXOb/e71jo0IuC4BCNPGamB8vbIF7kT0tdcjbhf0l"
            + "NCQcBbsQYn9+vt6gkxe7QpduNQ8qXivbSnTc+0Vve2ck0i8m2A5R/pztMfo4QGWWsH6G8HaAYhRdYzt89admisyK8/I2IlTy"
            + "2hI6HzZVB0RjUsiH7PuHMVvQtoCjSnAHEsmq8Zao8UqwY0OMlt7vjSwZpCROMIIC+QYJKoZIhvcNAQcBoIIC6gSCAuYwggLi"
            + "MIIC3gYLKoZIhvcNAQwKAQKgggKmMIICojAcBgoqhkiG9w0BDAEDMA4ECHRcymVbuVLSAgIIAASCAoDg2y2WYUodOwijObQ4"
            + "N88sA8JVzm4lckfXkOvZrG8DWwLVup7ynxAe/yiPRyKq5ADx8VkOC3HiICh7sMoSiBY+wm4fcF8p3oSbNu7X/ckEWPVY3YRG"
            + "DdYE92sMDKkv/TFzP7Xdrb9Dh4HWpHjzCAo0WaJ6AifLdH05D02whpi6u5oSCdOF+LDt/o3WOaQpMzpof5TL94f3iskqLWdr"
            + "n5JSqp23rVuB+usYs0peDIs4a6NsKEYEZApdF4zUJj0qXHb+N0eDXH7mNNYZD2SqG3z9o5mS4GbmbVSjWrDgcFhmYc1mqbfE"
            + "/iq+ABLCaywgoutV6TZRx3XTR1CJcDOztl6wftenujryTsEb4KrXeuT87wuF+RB8Ug6TPmOcY9Pi8Pz41ZT3eNDD6yTUNMzX"
            + "4rm3fAnsvZAEnQCTm7SmWMqcs6XJ1gwrZgm/m0GmQj/rh/w15tG+6rUVCd8Xa52hxr31SXteLPaoeer0xaPEPjWUiEpsFoFU"
            + "ajKa9INUyIJe7epaKw4lT0ivGYPbikch3YMRtrAlS2NTpd0TzAisCOIwWg24CLT7ggTQOFDNSm1DlePa4bUurhElWoxrNg/m"
            + "BBbaD5hge2z0R58+Y++Af/izc9qnUGxJT3BClGjbhA6VDvRonmpXgV83TzQXT3FR/puoGpPfBVBgySWlbMsVLLJPKB0jbhKG"
            + "pI9CABfwq1oKWHoLaUyHm067CdOXRVzori6RjJ+RgsuFUj1W+4sMVSSOyTDeSGit2I9vLeRoThmb9c3LfJSOXiyJ5mt/sPSZ"
            + "inO1XGJ5/NOUO+2an6oJ5xQDeX+VYbA7oWs2p6SBb4mTPxtZQhwGfks35fkbaQkncNG/MSUwIwYJKoZIhvcNAQkVMRYEFL82"
            + "jPObko++9/LDI1hdECMmGdqQMDEwITAJBgUrDgMCGgUABBSkatR2urlOXF1sbYp8YrHVXE/k9QQI3e/8C+RhXbMCAggA";

        /// <summary>
        /// Each test loads its own certificate from the Base64 text; the signing tests need it to
        /// carry its private key, which the first test asserts.
        /// </summary>
        static X509Certificate2 Certificate() => Certificado.SelecionarCertificadoArquivo(Pfx, "1234");

        static bool Verifies(XmlDocument doc, XmlElement signature, X509Certificate2 cert)
        {
            // Built on the signed document so the Reference URI resolves to the element inside
            // that same document.
            var signed = new SignedXml(doc);
            signed.LoadXml(signature);
            // Passing true checks only the signature value and digests with the certificate's key
            // and skips chain validation, which a self-signed certificate would not pass.
            return signed.CheckSignature(cert, true);
        }

        // Job: sign a document at the element named by its Id; the signature lands beside it.
        [Fact]
        public void AssinarDocumento_SignsTheReferencedElement()
        {
            var cert = Certificate();
            Assert.True(cert.HasPrivateKey);
            // The arguments are the Id to reference and the name of the element that carries it.
            var doc = Assinatura.AssinarDocumento(Evento, "ID2102103524", "infEvento", cert);

            var signature = (XmlElement)doc.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0];
            // The Signature goes inside evento, next to the infEvento it signs, and not at the
            // document root.
            Assert.Equal("evento", signature.ParentNode.LocalName);
            // The reference points at the element by Id, written as "#" followed by the Id.
            Assert.Equal("#ID2102103524", signature.GetElementsByTagName("Reference", SignedXml.XmlDsigNamespaceUrl)[0].Attributes["URI"].Value);
            Assert.True(Verifies(doc, signature, cert));

            // A changed value no longer matches the signature.
            doc.GetElementsByTagName("tpEvento")[0].InnerText = "110111";
            // Changing tpEvento inside the referenced element changes its digest, so the unchanged
            // Signature fails to verify.
            Assert.False(Verifies(doc, signature, cert));
        }

        // Job: sign every repeated element, each under its own parent.
        [Fact]
        public void AssinarElementos_SignsEachParentsElement()
        {
            var cert = Certificate();
            var doc = new XmlDocument();
            doc.LoadXml(Evento);
            // The arguments are the parent to sign under, the element to sign and the name of its
            // Id attribute.
            doc = Assinatura.AssinarElementos(doc, cert, "evento", "infEvento", "Id");

            var signatures = doc.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl);
            // One signature for each evento parent.
            Assert.Equal(2, signatures.Count);
            for (int i = 0; i < 2; i++)
            {
                var sig = (XmlElement)signatures[i];
                // For i = 0 the expected URI is "#ID2102103524" and for i = 1 it is
                // "#ID2102103525", so the signatures must appear in document order.
                Assert.Equal("#ID210210352" + (4 + i), sig.GetElementsByTagName("Reference", SignedXml.XmlDsigNamespaceUrl)[0].Attributes["URI"].Value);
                Assert.True(Verifies(doc, sig, cert));
            }
        }

        // Without a reachable database both commands fail with the provider's message only.
        [Fact]
        public void Dados_UnreachableServer_FailsWithPlainException()
        {
            // The helper from the P021Banco tests supplies a socket; its port is used below as a
            // database address where the test expects the connection to fail.
            var probe = Tests.P021Banco.StandIn.PortaFechada();
            int port = ((IPEndPoint)probe.LocalEndPoint).Port;
            // Timeout=3 bounds the wait for the failed connection, so the test doesn't hang.
            ConexaoDB.conexao = "Host=127.0.0.1;Port=" + port + ";Username=u;Password=p;Database=d;Timeout=3";

            var dados = new Dados();
            // Assert.Throws matches the exact type, so the select has to fail with Exception
            // itself and not a derived type.
            var ex = Assert.Throws<Exception>(() => dados.ExecutaSelect("select 1"));
            Assert.False(string.IsNullOrEmpty(ex.Message));
            Assert.Throws<Exception>(() => dados.ExecutaComando("delete from nfe"));
            // Closed only after both attempts, so the port stays held while the commands run.
            probe.Close();
        }
    }
}
