/*
 * SOAP 1.2 client of the distribution service whose one synchronous method sends a request element
 * and returns the reply root; Program sets Url and the certificate before calling it.
 */
namespace DistNFe.wsNFeDistDFeInteresse {
    using System.Web.Services;
    using System.Web.Services.Protocols;

    /// <summary>Client of the SEFAZ NF-e distribution service (NFeDistribuicaoDFe), SOAP 1.2.</summary>
    [WebServiceBinding(Name = "NFeDistribuicaoDFeSoap12", Namespace = "http://www.portalfiscal.inf.br/nfe/wsdl/NFeDistribuicaoDFe")]
    public partial class NFeDistribuicaoDFe : SoapHttpClientProtocol {
        public NFeDistribuicaoDFe() {
            this.SoapVersion = SoapProtocolVersion.Soap12;
            // This is the default national address; Program.Servidor may swap its scheme and host.
            this.Url = "https://www1.nfe.fazenda.gov.br/NFeDistribuicaoDFe/NFeDistribuicaoDFe.asmx";
        }

        [SoapDocumentMethod("http://www.portalfiscal.inf.br/nfe/wsdl/NFeDistribuicaoDFe/nfeDistDFeInteresse", RequestNamespace = "http://www.portalfiscal.inf.br/nfe/wsdl/NFeDistribuicaoDFe", ResponseNamespace = "http://www.portalfiscal.inf.br/nfe/wsdl/NFeDistribuicaoDFe", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public System.Xml.XmlNode nfeDistDFeInteresse(System.Xml.XmlNode nfeDadosMsg) {
            // Invoke wraps the node in the service namespace as nfeDadosMsg and returns the reply
            // content as the single result.
            object[] results = this.Invoke("nfeDistDFeInteresse", new object[] { nfeDadosMsg });
            return ((System.Xml.XmlNode)(results[0]));
        }
    }
}
