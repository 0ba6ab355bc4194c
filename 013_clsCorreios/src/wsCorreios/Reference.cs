/*
 * A SOAP client for the SIGEP AtendeCliente service, together with the types its replies map to.
 * Each public method sends one wrapped document/literal call through
 * SoapHttpClientProtocol.Invoke, with the arguments in declared order, and casts the reply parts
 * back. A flag named xSpecified is not itself sent; it decides whether the value x before it goes
 * into the request at all. The data classes mirror the reply shapes: for buscaCliente, that is
 * client, contracts, posting cards, services. Every type and call shares the namespace in Ns.
 */
namespace clsCorreios.wsCorreios {
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Web.Services.Description;
    using System.Xml.Schema;
    using System.Xml.Serialization;

    /// <summary>
    /// Client of the post office's SIGEP AtendeCliente SOAP service, with the operations that
    /// clsSIGEP calls. The address comes from the settings; callers that hold their own address
    /// set Url.
    /// </summary>
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name = "AtendeClienteServiceSoapBinding", Namespace = AtendeClienteService.Ns)]
    public partial class AtendeClienteService : System.Web.Services.Protocols.SoapHttpClientProtocol {

        /// <summary>
        /// This is the namespace of every request, reply and data type here; the elements inside
        /// them stay unqualified, as their Form attributes set.
        /// </summary>
        internal const string Ns = "http://cliente.bean.master.sigep.bsb.correios.com.br/";

        public AtendeClienteService() {
            // Read from the settings on each construction, so a caller that sets Url afterwards
            // changes it for that instance only.
            this.Url = global::clsCorreios.Properties.Settings.Default.clsCorreios_wsCorreios_AtendeClienteService;
        }

        /// <summary>
        /// The SOAPAction is empty; the service tells operations apart by the wrapper element,
        /// named after the method in Ns.
        /// </summary>
        [SoapDocumentMethod("", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        [return: XmlElement("return", Form = XmlSchemaForm.Unqualified)]
        public string bloquearObjeto([XmlElement(Form = XmlSchemaForm.Unqualified)] string numeroEtiqueta, [XmlElement(Form = XmlSchemaForm.Unqualified)] long idPlp, [XmlIgnore] bool idPlpSpecified, [XmlElement(Form = XmlSchemaForm.Unqualified)] tipoBloqueio tipoBloqueio, [XmlIgnore] bool tipoBloqueioSpecified, [XmlElement(Form = XmlSchemaForm.Unqualified)] acao acao, [XmlIgnore] bool acaoSpecified, [XmlElement(Form = XmlSchemaForm.Unqualified)] string usuario, [XmlElement(Form = XmlSchemaForm.Unqualified)] string senha) {
            // Invoke takes the values in the signature's order; with idPlpSpecified false, for
            // example, idPlp is left out of the request.
            object[] results = this.Invoke("bloquearObjeto", new object[] { numeroEtiqueta, idPlp, idPlpSpecified, tipoBloqueio, tipoBloqueioSpecified, acao, acaoSpecified, usuario, senha });
            return ((string)(results[0]));
        }

        [SoapDocumentMethod("", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        [return: XmlElement("return", Form = XmlSchemaForm.Unqualified)]
        public enderecoERP consultaCEP([XmlElement(Form = XmlSchemaForm.Unqualified)] string cep) {
            // The reply's return element is read into enderecoERP.
            object[] results = this.Invoke("consultaCEP", new object[] { cep });
            return ((enderecoERP)(results[0]));
        }

        [SoapDocumentMethod("", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public void fechaPlpVariosServicos([XmlElement(Form = XmlSchemaForm.Unqualified)] string xml, [XmlElement(Form = XmlSchemaForm.Unqualified)] long idPlpCliente, [XmlIgnore] bool idPlpClienteSpecified, [XmlElement(Form = XmlSchemaForm.Unqualified)] string cartaoPostagem, [XmlElement("listaEtiquetas", Form = XmlSchemaForm.Unqualified)] string[] listaEtiquetas, [XmlElement(Form = XmlSchemaForm.Unqualified)] string usuario, [XmlElement(Form = XmlSchemaForm.Unqualified)] string senha, [XmlElement("return", Form = XmlSchemaForm.Unqualified)] out long @return, [XmlIgnore] out bool returnSpecified) {
            // The out values come back in results in declaration order: the list id first, then
            // whether the reply contained it, so check returnSpecified before using @return.
            object[] results = this.Invoke("fechaPlpVariosServicos", new object[] { xml, idPlpCliente, idPlpClienteSpecified, cartaoPostagem, listaEtiquetas, usuario, senha });
            @return = ((long)(results[0]));
            returnSpecified = ((bool)(results[1]));
        }

        [SoapDocumentMethod("", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        [return: XmlElement("return", Form = XmlSchemaForm.Unqualified)]
        public string solicitaEtiquetas([XmlElement(Form = XmlSchemaForm.Unqualified)] string tipoDestinatario, [XmlElement(Form = XmlSchemaForm.Unqualified)] string identificador, [XmlElement(Form = XmlSchemaForm.Unqualified)] long idServico, [XmlIgnore] bool idServicoSpecified, [XmlElement(Form = XmlSchemaForm.Unqualified)] int qtdEtiquetas, [XmlIgnore] bool qtdEtiquetasSpecified, [XmlElement(Form = XmlSchemaForm.Unqualified)] string usuario, [XmlElement(Form = XmlSchemaForm.Unqualified)] string senha) {
            object[] results = this.Invoke("solicitaEtiquetas", new object[] { tipoDestinatario, identificador, idServico, idServicoSpecified, qtdEtiquetas, qtdEtiquetasSpecified, usuario, senha });
            return ((string)(results[0]));
        }

        [SoapDocumentMethod("", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        [return: XmlElement("return", Form = XmlSchemaForm.Unqualified)]
        public string solicitaXmlPlp([XmlElement(Form = XmlSchemaForm.Unqualified)] long idPlpMaster, [XmlIgnore] bool idPlpMasterSpecified, [XmlElement(Form = XmlSchemaForm.Unqualified)] string usuario, [XmlElement(Form = XmlSchemaForm.Unqualified)] string senha) {
            // idPlpMasterSpecified must be true, or the list number is not sent at all.
            object[] results = this.Invoke("solicitaXmlPlp", new object[] { idPlpMaster, idPlpMasterSpecified, usuario, senha });
            return ((string)(results[0]));
        }

        [SoapDocumentMethod("", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        [return: XmlElement("return", Form = XmlSchemaForm.Unqualified)]
        public int[] geraDigitoVerificadorEtiquetas([XmlElement("etiquetas", Form = XmlSchemaForm.Unqualified)] string[] etiquetas, [XmlElement(Form = XmlSchemaForm.Unqualified)] string usuario, [XmlElement(Form = XmlSchemaForm.Unqualified)] string senha) {
            // The reply's repeated return elements make up the int array.
            object[] results = this.Invoke("geraDigitoVerificadorEtiquetas", new object[] { etiquetas, usuario, senha });
            return ((int[])(results[0]));
        }

        [SoapDocumentMethod("", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        [return: XmlElement("return", Form = XmlSchemaForm.Unqualified)]
        public clienteERP buscaCliente([XmlElement(Form = XmlSchemaForm.Unqualified)] string idContrato, [XmlElement(Form = XmlSchemaForm.Unqualified)] string idCartaoPostagem, [XmlElement(Form = XmlSchemaForm.Unqualified)] string usuario, [XmlElement(Form = XmlSchemaForm.Unqualified)] string senha) {
            // The reply nests contracts, posting cards and services, and any of those arrays is
            // null when the reply has no such elements.
            object[] results = this.Invoke("buscaCliente", new object[] { idContrato, idCartaoPostagem, usuario, senha });
            return ((clienteERP)(results[0]));
        }

        [SoapDocumentMethod("", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public void getStatusCartaoPostagem([XmlElement(Form = XmlSchemaForm.Unqualified)] string numeroCartaoPostagem, [XmlElement(Form = XmlSchemaForm.Unqualified)] string usuario, [XmlElement(Form = XmlSchemaForm.Unqualified)] string senha, [XmlElement("return", Form = XmlSchemaForm.Unqualified)] out statusCartao @return, [XmlIgnore] out bool returnSpecified) {
            // Because statusCartao is an enum, a reply value other than Desconhecido or Ativo
            // fails deserialization.
            object[] results = this.Invoke("getStatusCartaoPostagem", new object[] { numeroCartaoPostagem, usuario, senha });
            @return = ((statusCartao)(results[0]));
            returnSpecified = ((bool)(results[1]));
        }
    }

    /// <summary>
    /// Each enum member's name is the exact text sent on the wire, so renaming a member changes the
    /// request.
    /// </summary>
    [XmlType(Namespace = AtendeClienteService.Ns)]
    public enum tipoBloqueio { FRAUDE_BLOQUEIO }

    [XmlType(Namespace = AtendeClienteService.Ns)]
    public enum acao { DEVOLVIDO_AO_REMETENTE }

    [XmlType(Namespace = AtendeClienteService.Ns)]
    public enum statusCartao { Desconhecido, Ativo }

    [XmlType(Namespace = AtendeClienteService.Ns)]
    public partial class enderecoERP {
        /// <summary>
        /// Field names are the element names of the reply, so renaming a field leaves it unfilled.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)] public string bairro;
        [XmlElement(Form = XmlSchemaForm.Unqualified)] public string cep;
        [XmlElement(Form = XmlSchemaForm.Unqualified)] public string cidade;
        [XmlElement(Form = XmlSchemaForm.Unqualified)] public string complemento2;
        [XmlElement(Form = XmlSchemaForm.Unqualified)] public string end;
        [XmlElement(Form = XmlSchemaForm.Unqualified)] public string uf;
        /// <summary>
        /// Typed as object, so the unit elements are not mapped to any class here.
        /// </summary>
        [XmlElement("unidadesPostagem", Form = XmlSchemaForm.Unqualified)] public object[] unidadesPostagem;
    }

    [XmlType(Namespace = AtendeClienteService.Ns)]
    public partial class clienteERP {
        /// <summary>
        /// Repeated contratos elements directly under the client form this array; no wrapper
        /// element surrounds them.
        /// </summary>
        [XmlElement("contratos", Form = XmlSchemaForm.Unqualified)] public contratoERP[] contratos;
    }

    [XmlType(Namespace = AtendeClienteService.Ns)]
    public partial class contratoERP {
        [XmlElement("cartoesPostagem", Form = XmlSchemaForm.Unqualified)] public cartaoPostagemERP[] cartoesPostagem;
        [XmlElement(Form = XmlSchemaForm.Unqualified)] public string codigoDiretoria;
    }

    [XmlType(Namespace = AtendeClienteService.Ns)]
    public partial class cartaoPostagemERP {
        [XmlElement("servicos", Form = XmlSchemaForm.Unqualified)] public servicoERP[] servicos;
    }

    [XmlType(Namespace = AtendeClienteService.Ns)]
    public partial class servicoERP {
        [XmlElement(Form = XmlSchemaForm.Unqualified)] public string codigo;
        [XmlElement(Form = XmlSchemaForm.Unqualified)] public string descricao;
        /// <summary>
        /// id is read as a long, the type solicitaEtiquetas takes for idServico, while codigo stays
        /// text.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)] public long id;
    }
}
