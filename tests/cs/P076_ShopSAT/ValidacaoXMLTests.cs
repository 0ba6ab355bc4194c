/*
 * Checks ValidarXml against a one-element schema written to a temporary file for each test
 * instance. A conforming document leaves both message lists null, and a value of the wrong type
 * gives one error. Malformed XML gives one critical error, and a document outside the schema's
 * namespace gives warnings only.
 */
using System;
using System.IO;
using Validando_XML;
using Xunit;

namespace Tests.P076
{
    /// <summary>
    /// ValidacaoXML.ValidarXml checks an XML text against a schema file in the "CFe" namespace.
    /// </summary>
    public class ValidacaoXMLTests : IDisposable
    {
        /// <summary>
        /// elementFormDefault="qualified" puts vCFe in the CFe namespace too, and its decimal type
        /// is what "dez" fails.
        /// </summary>
        private const string Esquema =
            "<xs:schema xmlns:xs=\"http://www.w3.org/2001/XMLSchema\" targetNamespace=\"CFe\" xmlns=\"CFe\" elementFormDefault=\"qualified\">" +
            "<xs:element name=\"CFe\"><xs:complexType><xs:sequence><xs:element name=\"vCFe\" type=\"xs:decimal\"/></xs:sequence></xs:complexType></xs:element>" +
            "</xs:schema>";

        /// <summary>
        /// A fresh name for each instance keeps tests that run side by side from sharing or
        /// deleting each other's schema.
        /// </summary>
        private readonly string _xsd = Path.Combine(Path.GetTempPath(), "p076_" + Guid.NewGuid().ToString("N") + ".xsd");

        public ValidacaoXMLTests()
        {
            File.WriteAllText(_xsd, Esquema);
        }

        public void Dispose()
        {
            File.Delete(_xsd);
        }

        [Fact]
        public void AceitaDocumentoValidoEApontaOInvalido()
        {
            ValidacaoXML oValido = new ValidacaoXML();
            oValido.ValidarXml("<CFe xmlns=\"CFe\"><vCFe>10.00</vCFe></CFe>", _xsd);
            ValidacaoXML oInvalido = new ValidacaoXML();
            oInvalido.ValidarXml("<CFe xmlns=\"CFe\"><vCFe>dez</vCFe></CFe>", _xsd);

            Assert.Null(oValido.Mensagem);
            Assert.Null(oValido.MensagemWarning);
            Assert.Single(oInvalido.Mensagem);
        }

        [Fact]
        public void XmlMalFormadoEhErroCritico()
        {
            ValidacaoXML oValida = new ValidacaoXML();
            oValida.ValidarXml("<CFe xmlns=\"CFe\"><vCFe>10.00</CFe>", _xsd);

            Assert.Single(oValida.Mensagem);
            Assert.StartsWith("Ocorreu um erro critico durante a validacao XML.\n", oValida.Mensagem[0]);
        }

        [Fact]
        public void DocumentoForaDoNamespaceSoGeraAviso()
        {
            ValidacaoXML oValida = new ValidacaoXML();
            // With no namespace, the schema declares no matching element, so the test expects
            // warnings and no errors.
            oValida.ValidarXml("<CFe><vCFe>dez</vCFe></CFe>", _xsd);

            Assert.Null(oValida.Mensagem);
            Assert.NotEmpty(oValida.MensagemWarning);
        }
    }
}
