/*
 * SOAP 1.2 client of the event service; Program sends the signed envEvento root through it and
 * reads cStat values from the node it returns.
 */
namespace DistNFe.wsNFeRecepcaoEvento {
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;

    /// <summary>Client of the SEFAZ NF-e event service (NFeRecepcaoEvento4), SOAP 1.2.</summary>
    [WebServiceBinding(Name = "NFeRecepcaoEvento4Soap12", Namespace = "http://www.portalfiscal.inf.br/nfe/wsdl/NFeRecepcaoEvento4")]
    public partial class NFeRecepcaoEvento4 : SoapHttpClientProtocol {
        public NFeRecepcaoEvento4() {
            this.SoapVersion = SoapProtocolVersion.Soap12;
            // This is the national event address, matching the cOrgao 91 that Program puts in the
            // event; Program.Servidor may swap its scheme and host.
            this.Url = "https://www.nfe.fazenda.gov.br/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx";
        }

        /// <summary>
        /// In bare style the body carries nfeDadosMsg directly in the event namespace, and the
        /// reply is taken from its nfeResultMsg element.
        /// </summary>
        [SoapDocumentMethod("http://www.portalfiscal.inf.br/nfe/wsdl/NFeRecepcaoEvento4/nfeRecepcaoEvento", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement("nfeResultMsg", Namespace = "http://www.portalfiscal.inf.br/nfe/wsdl/NFeRecepcaoEvento4")]
        public System.Xml.XmlNode nfeRecepcaoEvento([XmlElement(Namespace = "http://www.portalfiscal.inf.br/nfe/wsdl/NFeRecepcaoEvento4")] System.Xml.XmlNode nfeDadosMsg) {
            object[] results = this.Invoke("nfeRecepcaoEvento", new object[] { nfeDadosMsg });
            return ((System.Xml.XmlNode)(results[0]));
        }
    }
}
