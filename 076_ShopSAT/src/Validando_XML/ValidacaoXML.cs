/*
 * Validates an XML string against one schema file by reading it to the end through a
 * schema-validating reader. Errors from validation and exceptions from malformed XML both land in
 * Mensagem, and warnings land in MensagemWarning. Both lists stay null until their first message
 * arrives. Nothing clears them, so repeated calls on one instance add to the same lists.
 */
using System.Collections.Generic;
using System.IO;
using System.Xml;
using System.Xml.Schema;

namespace Validando_XML
{
    public class ValidacaoXML
    {
        /// <summary>
        /// A null list means no error was recorded, so callers must check for null rather than for
        /// an empty list.
        /// </summary>
        private List<string> mensagem;
        public List<string> Mensagem
        {
            get { return mensagem; }
        }

        private List<string> mensagemWarning;
        public List<string> MensagemWarning
        {
            get { return mensagemWarning; }
        }

        public ValidacaoXML()
        {
            this.mensagem = null;
            this.mensagemWarning = null;
        }

        public void ValidarXml(string sXML, string schemaFilename, string sNamespace = "CFe")
        {
            XmlReaderSettings settings = new XmlReaderSettings();
            settings.ValidationType = ValidationType.Schema;
            settings.ValidationFlags |= XmlSchemaValidationFlags.ProcessInlineSchema;
            settings.ValidationFlags |= XmlSchemaValidationFlags.ProcessSchemaLocation;
            settings.ValidationFlags |= XmlSchemaValidationFlags.ReportValidationWarnings;

            var schemaSet = new XmlSchemaSet();
            settings.Schemas = schemaSet;

            // The schema is registered under the "CFe" target namespace unless another is given
            // (null takes the schema's own); a document in another namespace is not checked against it.
            schemaSet.Add(sNamespace, schemaFilename);

            // With a handler attached, schema errors are reported here instead of being thrown, so
            // reading continues past each one.
            settings.ValidationEventHandler += this.ValidationEventHandler;

            XmlReader oReader = XmlReader.Create(new StringReader(sXML), settings);

            try
            {
                // The empty loop only drives the reader to the end, because validation runs as a
                // side effect of each Read.
                while (oReader.Read())
                { }
            }
            catch (XmlException e)
            {
                // Malformed XML ends reading at the first fault, so any content after it goes
                // unvalidated.
                if (this.mensagem == null)
                {
                    this.mensagem = new List<string>();
                }

                this.mensagem.Add("Ocorreu um erro critico durante a validacao XML.\n" + e.Message);
            }
            finally
            {
                oReader.Close();
            }
        }

        private void ValidationEventHandler(object sender, ValidationEventArgs args)
        {
            // Warnings arrive only because of the ReportValidationWarnings flag; every other
            // severity is treated as an error.
            if (args.Severity == XmlSeverityType.Warning)
            { 
                if (this.mensagemWarning == null)
                {
                    this.mensagemWarning = new List<string>();
                }

                this.mensagemWarning.Add(args.Message);
            }
            else 
            {
                if (this.mensagem == null)
                {
                    this.mensagem = new List<string>();
                }

                this.mensagem.Add(args.Message);
            }
        }
    }
}
