/*
 * Synchronizes a store's local sales database with the store's REST API in both directions.
 * Executar is the entry point: upload mode ("U") sends changed product price and stock, then
 * invoice data for closed sales, then tracking numbers, and download mode ("D") imports completed
 * orders as local sales and clients. Requests go out along two paths: Comunicar builds each
 * HttpWebRequest itself and manages the cached token, while the oAPIMagento helper that IniciarAPI
 * creates serves order listing, order detail and product updates. Every step reads the shared
 * settings in oDadoseCommerce, reports through oeComm, reuses the static clsPublicas command
 * objects after clearing their parameters, and stops its loop when eCommerce.bTerminar or
 * eCommerce.bSuspend is set.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Net.Http;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using System.Windows.Forms;
using Auxiliares;
using static clseCommerce.Classes.JSON.RetornoHTTP;
using static clseCommerce.Classes.JSON.Transportadora_Retorno;
using static clseCommerce.Classes.JSON.Pedidos_Retorno02;
using static clseCommerce.Classes.JSON.Pedidos_Invoice_envio;
using static clseCommerce.Classes.JSON.Pedidos_Invoice_Retorno;
using static clseCommerce.Classes.JSON.Pedidos_Tracking_Envio;
using clseCommerce.Classes.JSON;
using clseCommerce.Classes.JSON.Magento;
using clseCommerce.Classes.XML;
using clseCommerce.DTO;
using clseCommerce.Forms;
using Almevik;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.Net.Security;
using System.Security.Cryptography;
using System.Xml.Serialization;

namespace clseCommerce.Classes
{
    /// <summary>
    /// Callers must assign oeComm and oDadoseCommerce before calling Executar, FuncaoAdministrativa
    /// or the public JSON methods, because the constructor leaves both null and nearly every method
    /// reads them.
    /// </summary>
    class clsMagentoAPI
    {
        #region Variaveis
        /// <summary>
        /// Null until IniciarAPI runs at the start of Executar. Only the private upload and
        /// download steps reached from Executar use it, so those steps cannot run before it exists.
        /// </summary>
        private APIMagento oAPIMagento;
        /// <summary>
        /// Holds whichever request Comunicar built last. A token refresh makes a nested Comunicar
        /// call, which replaces this value before the outer request is created.
        /// </summary>
        private HttpWebRequest apiMagento;
        /// <summary>
        /// Shared converter for every JSON and XML read and write in the class: API bodies, the
        /// product control file and the stock report export.
        /// </summary>
        private clsXMLJSonClass oJSONAux;

        /// <summary>
        /// Owner object that supplies message display (onDisplayMessage), the parent window (Tela)
        /// and the connection target (ConectarEm) used by FuncaoAdministrativa.
        /// </summary>
        public eCommerce oeComm;
        /// <summary>
        /// Settings for the active store integration. Comunicar and the download and upload steps
        /// write new token values into it, so it also acts as the token cache between calls.
        /// </summary>
        public eCommerce.eCommerceAtivos oDadoseCommerce;
        /// <summary>
        /// Keeps the text of the last exception caught in Comunicar or Executar, so a caller can
        /// read it after Executar returns without throwing.
        /// </summary>
        public string _sMensagem = "";
        #endregion

        public enum enumMagentoAPI_OrderStatus
        {
            waiting_for_sellers_confirmation = 0,
            payment_pending = 1,
            payment_approved = 2,
            ready_for_handling = 3,
            handling = 4,
            invoiced = 5,
            canceled = 6
        }

        /// <summary>
        /// JSONPostPedidos sends a member name with underscores turned into hyphens, so
        /// start_handling travels as "start-handling".
        /// </summary>
        public enum enumMagentoAPI_OrderChange
        {
            order_completed = 0,
            start_handling = 1,
            handling = 2,
            ready_for_handling = 3,
            cancel = 4
        }

        /// <summary>
        /// FuncaoAdministrativa switches on this value, and Correios is its only handled case.
        /// </summary>
        public enum enumMagentoAPI_ADM
        {
            [Description("Correios - Etiqueta/Rastreio")]
            Correios = 0
        }

        /// <summary>
        /// Comunicar turns a member name into the enumMagentoAPI_Metodos member with the same name,
        /// so adding a function needs a member of identical spelling there. The Description text
        /// here is display text only.
        /// </summary>
        public enum enumMagentoAPI_Funcoes
        {
            [Description("Dados das Categorias")]
            CategoryTree = 0,
            [Description("Dados das Marcas")]
            BrandList = 1,
            [Description("Catalog - Atualizar Pelo EAN")]
            CatalogoAtualizar = 2,
            [Description("Catalog - Atualizar em Lote")]
            CatalogoAtualizarLote = 3,
            [Description("Catalog - Eliminar Catalogo")]
            CatalogoReset = 4,
            [Description("Estoque Pelo Id do Produto")]
            EstoqueListByProductId = 5,
            [Description("Busca o Token para as Transações")]
            GetToken = 6,
            [Description("Pedidos Alterar Status")]
            PedidosAlterarStatus = 7,
            [Description("Pedidos Por Descrição")]
            PedidosDescricao = 8,
            [Description("Pedido (Detalhe)")]
            PedidosId = 9,
            [Description("Pedido (Finalizado)")]
            PedidosInvoice = 10,
            [Description("Pedido (Pronto para Manuseio)")]
            PedidosProntoParaManuseio = 11,
            [Description("Pedidos Por Status")]
            PedidosStatus = 12,
            [Description("Pedidos Atualizar Número do Correio")]
            PedidosTracking = 13,
            [Description("Preços")]
            Preco = 14,
            [Description("Produtos Listagem")]
            Produto = 15,
            [Description("ProdutosId")]
            ProdutoId = 16,
            [Description("Produtos EAN - Dados")]
            ProdutoRefId = 17,
            [Description("Produtos Dados Variados")]
            ProdutoVariations = 18,
            [Description("Especificação Por Atributo")]
            Specifications = 19,
            [Description("Retorna Transportadoras")]
            Transportadoras = 20
        }

        /// <summary>
        /// Each Description is "VERB path". Comunicar splits it at the space, and the path is
        /// relative to the configured URL except for Preco, which carries an absolute address.
        /// Placeholders in braces are filled from the caller's data. GetToken's text "POST " leaves
        /// an empty path, so the token request goes to URLToken itself.
        /// </summary>
        public enum enumMagentoAPI_Metodos
        {
            [Description("GET catalog_system/pub/category/tree/")]
            CategoryTree = 0,
            [Description("GET catalog_system/pvt/brand/list")]
            BrandList = 1,
            [Description("PUT offer/ean/")]
            CatalogoAtualizar = 2,
            [Description("PUT offer/ean")]
            CatalogoAtualizarLote = 3,
            [Description("GET settings/reset-offers")]
            CatalogoReset = 4,
            [Description("GET catalog_system/pvt/sku/stockkeepingunitByProductId/")]
            EstoqueListByProductId = 5,
            [Description("POST ")]
            GetToken = 6,
            [Description("POST oms/pvt/orders/{orderId}/changestate/")]
            PedidosAlterarStatus = 7,
            [Description("GET oms/pvt/orders?f_statusDescription=")]
            PedidosDescricao = 8,
            [Description("GET oms/pvt/orders/")]
            PedidosId = 9,
            [Description("POST oms/pvt/orders/{orderId}/invoice")]
            PedidosInvoice = 10,
            [Description("POST oms/pvt/orders/{orderId}/start-handling")]
            PedidosProntoParaManuseio = 11,
            [Description("GET oms/pvt/orders?f_status=")]
            PedidosStatus = 12,
            [Description("PATCH oms/pvt/orders/{orderId}/invoice/{invoiceNumber}")]
            PedidosTracking = 13,
            /// <summary>
            /// Comunicar fills {nomedaconta} from oDadoseCommerce.Usuario and uses the whole text
            /// as the base URL with an empty relative path, instead of combining it with
            /// oDadoseCommerce.URL.
            /// </summary>
            [Description("PUT https://api.MagentoAPI.com/{nomedaconta}/pricing/prices/")]
            Preco = 14,
            [Description("GET offers?offset={offset}&rows={rows}")]
            Produto = 15,
            [Description("GET catalog_system/pvt/products/ProductGet/")]
            ProdutoId = 16,
            [Description("GET offer/ean/")]
            ProdutoRefId = 17,
            [Description("GET offer/ean/{productId}")]
            ProdutoVariations = 18,
            [Description("GET catalog_system/pub/specification/field/listByCategoryId/categoryId")]
            Specifications = 19,
            [Description("GET logistics/pvt/shipping-policies")]
            Transportadoras = 20,
        }

        /// <summary>
        /// Only the converter is created here. The API helper comes later from IniciarAPI, once
        /// oDadoseCommerce is known.
        /// </summary>
        public clsMagentoAPI()
        {
            apiMagento = null;
            oJSONAux = new clsXMLJSonClass();
        }

        /// <summary>
        /// Writes the e-commerce status and the receipt of one local sale, keyed by store, budget
        /// number, budget date, e-commerce order number and integration code. Returns the result of
        /// the non-query, or false after showing the exception message. Subir_VendasStatus calls it
        /// with "Q" after the invoice post.
        /// </summary>
        private bool BD_AlteraStatuseCommerce(string sStatus, DataRow drVenda, string sRecibo)
        {
            bool bRetorno = false;

            try
            {
                string _sComando = "";

                _sComando += clsComandos.UpdateStatuseCommerce();

                // "K" yields the invoice number (nro_nota or nro_controle) only when an electronic
                // key exists. Without one, the "N" call falls back to the key itself, the coo
                // value or the budget number.
                string sNroDocumento = GetInvoiceNumberOrKey("K", drVenda);

                if (string.IsNullOrEmpty(sNroDocumento))
                {
                    sNroDocumento = GetInvoiceNumberOrKey("N", drVenda);
                }

                // The date goes through the same DToST formatting that BD_Venda used when it
                // inserted the row, so the key matches the stored value.
                string sData = eCommerce._oData.DToST(Convert.ToDateTime(drVenda["dta_orcamento"]), false);

                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.CommandText = _sComando;
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codloja", ProPublicas.sCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroorcamento", drVenda["nro_orcamento"].ToString());
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@dtaorcamento", sData);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroecommerce", drVenda["nro_ecommerce"].ToString());
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codecommerce", oDadoseCommerce.Codigo);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@stsecommerce", sStatus);
                // An empty receipt sends the literal text ide_recibo_pedido as the parameter value
                // instead of an empty string. A null sRecibo differs from string.Empty and would
                // be passed as null.
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@iderecibopedido", (sRecibo != string.Empty ? sRecibo : "ide_recibo_pedido"));
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nrocontrole", sNroDocumento);

                bRetorno = clsPublicas._oAdoLocal.GenericExecSqlNonQuery(clsPublicas._oComandoLocal, false, false, true, true);
            }
            catch (Exception ex)
            {
                bRetorno = false;
                oeComm.onDisplayMessage("MagentoAPI\n(BD.BD_AlteraStatuseCommerce)\n" + ex.Message, true);
            }

            return bRetorno;
        }

        /// <summary>
        /// Same key as BD_AlteraStatuseCommerce, but the statement text comes from
        /// UpdateEtiquetaeCommerce, which receives the status and receipt directly, and the
        /// tracking number is read from the row's nro_track column.
        /// </summary>
        private bool BD_AlteraStatusTrack(string sStatus, string sRecibo, DataRow drVenda)
        {
            bool bRetorno = false;

            try
            {
                string _sComando = "";

                _sComando += clsComandos.UpdateEtiquetaeCommerce(sStatus, sRecibo);

                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.CommandText = _sComando;
                string sData = eCommerce._oData.DToST(Convert.ToDateTime(drVenda["dta_orcamento"]), false);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codloja", ProPublicas.sCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroorcamento", drVenda["nro_orcamento"].ToString());
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@dtaorcamento", sData);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroecommerce", drVenda["nro_ecommerce"].ToString());
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codecommerce", oDadoseCommerce.Codigo);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@stsecommerce", sStatus);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nrotrack", drVenda["nro_track"].ToString());

                bRetorno = clsPublicas._oAdoLocal.GenericExecSqlNonQuery(clsPublicas._oComandoLocal, false, false, true, true);
            }
            catch (Exception ex)
            {
                bRetorno = false;
                oeComm.onDisplayMessage("MagentoAPI\n(BD.BD_AlteraStatusTrack)\n" + ex.Message, true);
            }

            return bRetorno;
        }

        /// <summary>
        /// Maps an order's billing address to a client and its first shipping assignment to a
        /// delivery record, returned through oENT. It then runs the client insert-or-lookup on the
        /// cloud database and mirrors it locally when the databases differ. Returns the cod_cliente
        /// text, or "ERRO". Missing billing data, fewer than four street lines or no buyer identity
        /// throw before the try block, so the exception reaches Baixar_Vendas and ends the whole
        /// download run.
        /// </summary>
        private string BD_Cliente(MagentoPedido oPed, ref DTOEntrega oENT)
        {
            DTOCliente oDTO = new DTOCliente();
            DataTable dtDados = new DataTable();
            Exception oErro = null;
            oENT = new DTOEntrega();
            string _bRetorno = "ERRO";
            string _sCliLocal = "";
            string _sComando = "";
            string scod = "";
            string sFone = "";
            string sfone2 = "";
            // Marks which database the running statement targets. The SQL error filter below uses
            // it to tolerate some errors only during the local mirror step.
            string sOnde = "NUVEM";

            _sCliLocal = "";

            if (oPed.billing_address != null)
            {
                if (!string.IsNullOrWhiteSpace(oPed.billing_address.telephone))
                {
                    // Removes brackets, dots, hyphens and spaces, so "(11) 98765-4321" becomes
                    // "11987654321".
                    sFone = oPed.billing_address.telephone.Replace(")", "").Replace("(", "").Replace(".", "").Replace("-", "").Replace(" ", "").Trim();

                    // Cuts the first three characters whenever "+55" appears anywhere in the
                    // number: "+5511987654321" becomes "11987654321".
                    if (sFone.IndexOf("+55") > -1)
                    {
                        sFone = sFone.Substring(3);
                    }

                    // Any other number with a "+" is kept whole up to 15 characters and gets no
                    // area-code split.
                    if (sFone.IndexOf("+") > -1)// se pega o numero inter, deixa passar mais ou menos no caso de TNT
                    {
                        sFone = sFone.PadRight(20).Substring(0, 15).Trim();
                    }
                    else if (sFone.Length > 3)
                    {
                        // One leading zero is dropped, so "01133334444" (11 digits) becomes
                        // "1133334444" (10 digits) before the length rules below.
                        if (sFone.Substring(0, 1) == "0")
                        {
                            sFone = sFone.Substring(1);
                        }

                        // Lembrando que o campo telefone do billing_address tem que vir com valor pois esse número deve estar presente em algum campo no pedido, 
                        // caso o cliente tenha deixado em branco ou cadastrado no campo de celular passar o número de celular.

                        // Formato novo XXXXXXXXX - 9 posições - retirar DDD e pode ser celular ou telefone
                        // Formato antigo XXXXXXXX - 8 posições - retirar DDD e será celular ou telefone
                        // Pode vir com código do país, caso seja eliminar essa parte e tirar o DDD
                        if (sFone.Length == 9)
                        {
                            sfone2 = sFone;
                            sFone = "";
                        }
                        else if (sFone.Length == 10)
                        {
                            scod = sFone.Substring(0, 2);
                            sFone = sFone.Substring(2);
                        }
                        else if (sFone.Length > 10)
                        {
                            // Keeps the last 11 digits, so "5511987654321" becomes "11987654321",
                            // which then goes unchanged into the mobile field.
                            sFone = RightStr(sFone, 11);
                            sfone2 = sFone.Substring(0, 2).Trim() + sFone.Substring(2).Trim();
                            sFone = "";
                            scod = "";
                        }
                    }
                }

                // The street array is read by position: street name, house number, complement,
                // neighbourhood. Fewer than four entries rejects the order.
                if (oPed.billing_address.street != null && oPed.billing_address.street.Count() >= 4)
                {
                    oDTO.nomelogradouro = oPed.billing_address.street[0];
                    oDTO.nroimovel = oPed.billing_address.street[1];
                    oDTO.complemento = oPed.billing_address.street[2];
                    oDTO.bairro = oPed.billing_address.street[3];
                }
                else
                {
                    throw new Exception("Dados Endereço (Fatura), não Informados !");
                }

                oDTO.email = oPed.customer_email;
                // First and last name are joined with one space and trimmed, so a missing part
                // leaves no stray space.
                oDTO.razaosocial = ((oPed.customer_firstname ?? "").ToString().Trim() + " " + (oPed.customer_lastname ?? "").ToString().Trim()).Trim();
                oDTO.cnpjcpf = oPed.customer_taxvat;
                oDTO.codloja = ProPublicas.sCodLoja;
                // For billing, municipio takes the address's region value. The delivery record
                // below takes city instead.
                oDTO.municipio = oPed.billing_address.region;
                oDTO.nrocelular = sfone2;
                oDTO.nrocep = oPed.billing_address.postcode;
                oDTO.nroddd = scod;
                oDTO.nrofone = sFone;
                oDTO.uf = oPed.billing_address.region_code;
            }
            else
            {
                throw new Exception("Dados da Fatura não Informados !");
            }

            // Delivery data comes only from the first shipping assignment. Without a shipping
            // address, oENT stays an empty DTOEntrega and BD_Venda still inserts it.
            if (oPed.extension_attributes != null && oPed.extension_attributes.shipping_assignments != null && oPed.extension_attributes.shipping_assignments.Count() > 0 &&
                oPed.extension_attributes.shipping_assignments[0].shipping != null && oPed.extension_attributes.shipping_assignments[0].shipping.address != null)
            {
                oENT.codloja = oDTO.codloja;
                if (oPed.extension_attributes.shipping_assignments[0].shipping.address.street != null && oPed.extension_attributes.shipping_assignments[0].shipping.address.street.Count() >= 4)
                {
                    oENT.nomelogradouro = oPed.extension_attributes.shipping_assignments[0].shipping.address.street[0];
                    oENT.nroimovel = oPed.extension_attributes.shipping_assignments[0].shipping.address.street[1];
                    oENT.complemento = oPed.extension_attributes.shipping_assignments[0].shipping.address.street[2];
                    oENT.bairro = oPed.extension_attributes.shipping_assignments[0].shipping.address.street[3];
                }

                oENT.municipio = oPed.extension_attributes.shipping_assignments[0].shipping.address.city;
                // The shipping phone is stored as received, without the cleanup applied to the
                // billing phone.
                oENT.nrocelular = oPed.extension_attributes.shipping_assignments[0].shipping.address.telephone;
                oENT.nrocep = oPed.extension_attributes.shipping_assignments[0].shipping.address.postcode;
                oENT.nroddd = "";
                oENT.nrofone = "";
                oENT.uf = oPed.extension_attributes.shipping_assignments[0].shipping.address.region_code;
                // The recipient's name is stored as a reference text with the "Recebedor(a): "
                // prefix, and only when at least one name part exists.
                oENT.dscreferencia = ((oPed.extension_attributes.shipping_assignments[0].shipping.address.firstname ?? "").ToString().Trim() + " " + (oPed.extension_attributes.shipping_assignments[0].shipping.address.lastname ?? "").ToString().Trim()).Trim();
                if (!string.IsNullOrEmpty(oENT.dscreferencia))
                {
                    oENT.dscreferencia = "Recebedor(a): " + oENT.dscreferencia;
                }
            }

            // The template's placeholders are filled by text substitution through Parametro and
            // DTOCliente.ParameterReplace, not by command parameters. This is why the cloud
            // command's parameter list is cleared and left empty.
            _sComando += clsComandos.InsertClienteCPF_Email();

            // A buyer needs a CPF/CNPJ or an email. When both are empty strings, the exception
            // names the order's increment_id.
            if (oDTO.cnpjcpf == "" && oDTO.email == "")
            {
                throw new Exception("Sem Dados do Comprador ! Pedido (" + oPed.increment_id + ")");
            }

            _sComando = _sComando.Parametro("sys_nome_contato", oDTO.email, false);
            _sComando = _sComando.Parametro("sys_cnpj_cpf", oDTO.cnpjcpf, false);
            _sComando = _sComando.Parametro("sys_cod_tipo_contato", oDadoseCommerce.ContatoPadrao, true);
            _sComando = _sComando.Parametro("dsccontato", "ECOMMERCE", false);

            DTOCliente.ParameterReplace(ref _sComando, oDTO);

            // NUVEM
            clsPublicas._oComandoNuvem.Parameters.Clear();
            clsPublicas._oComandoNuvem.CommandText = _sComando;
            try
            {
                // The statement returns the client code as its first result row. A failed read or
                // an empty result leaves the return value as "ERRO".
                if (clsPublicas._oAdoNuvem.GenericReadSql(ref dtDados, clsPublicas._oComandoNuvem, "tb_cod_cliente", ref oErro, true) && dtDados != null && dtDados.Rows.Count > 0)
                {
                    _bRetorno = dtDados.Rows[0]["cod_cliente"].ToString();

                    sOnde = "LOCAL";

                    // When cloud and local are separate databases (_bMesmoBco false), the same
                    // insert is rebuilt and run locally so the client exists on both sides. Its
                    // result is not checked here, and SQL errors it raises go to the catch below
                    // with sOnde set to LOCAL.
                    if (!clsPublicas._bMesmoBco && _bRetorno != string.Empty && _bRetorno != "ERRO")
                    {
                        _sCliLocal = "";
                        _sCliLocal += clsComandos.InsertClienteCPF_Email();

                        _sCliLocal = _sCliLocal.Parametro("sys_nome_contato", oDTO.email, false);
                        _sCliLocal = _sCliLocal.Parametro("sys_cnpj_cpf", oDTO.cnpjcpf, false);
                        _sCliLocal = _sCliLocal.Parametro("sys_cod_tipo_contato", oDadoseCommerce.ContatoPadrao, true);
                        _sCliLocal = _sCliLocal.Parametro("dsccontato", "ECOMMERCE", false);

                        DTOCliente.ParameterReplace(ref _sCliLocal, oDTO);

                        // LOCAL
                        clsPublicas._oComandoLocal.Parameters.Clear();
                        clsPublicas._oComandoLocal.CommandText = _sCliLocal;
                        clsPublicas._oAdoLocal.GenericExecSqlNonQuery(clsPublicas._oComandoLocal, false, false, true, true);
                    }
                }
            }
            catch (System.Data.SqlClient.SqlException sqlErro)
            {
                // SQL Server error 2627 is a unique-key violation and 547 a constraint conflict.
                // Both are ignored only when raised by the local mirror, and then the cloud client
                // code is returned. Every other SQL error sets "ERRO", shows the message and
                // appends both command texts to ERRO_MagentoAPI.TXT in the working directory.
                if (sqlErro.Number != 2627 || sOnde != "LOCAL") // chave duplicada - mesmo banco caso tenha na nuvem retorna o valor. Caso localmente retornar o erro de ERRO
                {
                    if (sqlErro.Number != 547 || sOnde != "LOCAL")
                    {
                        _bRetorno = "ERRO";
                        oeComm.onDisplayMessage("MagentoAPI\n(BD.BD_Cliente-" + sOnde + ".CLIENTE)\n" + sqlErro.Message, true);
                        File.AppendAllText("ERRO_MagentoAPI.TXT", DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + sOnde + ": " + sqlErro.Message + "\nNUVEM: " + _sComando + "\nLOCAL: " + _sCliLocal);
                    }
                }
            }
            catch (Exception ex)
            {
                _bRetorno = "ERRO";
                oeComm.onDisplayMessage("MagentoAPI\n(BD.BD_Cliente-" + sOnde + ".CLIENTE)\n" + ex.Message, true);
                File.AppendAllText("ERRO_MagentoAPI.TXT", DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + sOnde + ": " + ex.Message + "\nNUVEM: " + _sComando + "\nLOCAL: " + _sCliLocal);
            }
            return _bRetorno;
        }

        /// <summary>
        /// Reads the local sales whose tracking labels are still to be sent, limited to budget
        /// dates from 15 days before now at 00:00:00. A run on day D reads orders from D−15 onward.
        /// drVendas is null on failure, and a successful read returns true even with zero rows.
        /// </summary>
        private bool BD_EtiquetasGeradas(ref DataRowCollection drVendas)
        {
            bool bRetorno = false;
            drVendas = null;

            try
            {
                DataTable dtVendas;
                Exception oErro = null;
                string _sComando = "";
                oErro = null;
                clsPublicas._oComandoLocal.Parameters.Clear();

                // The filter fragments are inserted by SelectVendasCorreios. 'E' is the status
                // Subir_Etiquetas writes through BD_AlteraStatusTrack once a tracking number is
                // accepted.
                _sComando += clsComandos.SelectVendasCorreios("<> ''", "<> 'E'", "");

                string sData = eCommerce._oData.DToS(DateTime.Now.AddDays(-15)) + " 00:00:00";

                _sComando = _sComando.Parametro("codloja", ProPublicas.sCodLoja, false);
                _sComando = _sComando.Parametro("dtaorcamento", sData, false);
                _sComando = _sComando.Parametro("codecommerce", oDadoseCommerce.Codigo, false);

                clsPublicas._oComandoLocal.CommandText = _sComando;
                dtVendas = new DataTable();

                if (clsPublicas._oAdoLocal.GenericReadSql(ref dtVendas, clsPublicas._oComandoLocal, "TB_VENDAS_ECOMMERCE_ETIQUETAS_GERADAS", ref oErro, true) && dtVendas != null && dtVendas.Rows.Count > -1)
                {
                    drVendas = dtVendas.Rows;
                    bRetorno = true;
                }
            }
            catch (Exception ex)
            {
                bRetorno = false;
                oeComm.onDisplayMessage("MagentoAPI\n(BD.BD_EtiquetasGeradas)\n" + ex.Message, true);
            }

            return bRetorno;
        }

        /// <summary>
        /// Builds one SQL batch for a downloaded order and runs it once on the local database. The
        /// batch holds sale-number generation, one e-commerce item insert per item, the budget
        /// header, the e-commerce header, the budget items and the delivery record. Money fields of
        /// oPed are integer cents, divided by 100 here. Returns false on a stop flag or on any
        /// exception, so nothing is written unless the whole batch runs.
        /// </summary>
        private bool BD_Venda(JSON.Pedidos_Retorno02.Rootobject oPed, string sCodCliente, DTOEntrega oENT)
        {
            bool bRetorno = false;

            try
            {
                JSON.Pedidos_Retorno02.Logisticsinfo oInfo;
                JSON.Pedidos_Retorno02.PriceTags oPriceTag;
                string _sComando = "";
                string sOrcamentoIT = "";
                string sDoc;
                string sEnt;
                decimal dBruto = 0;
                decimal dBruto1 = 0;
                decimal dLiquido = 0;
                decimal dFrete = 0;
                decimal dOrcamento = 0;
                decimal dPerDesconto = 0;
                decimal dVlrDesconto = 0;
                decimal dTotalDesconto = 0;
                decimal dPeso = 0;
                decimal dLiquidoSemDes = 0;

                oInfo = null;
                oPriceTag = null;
                bRetorno = false;

                // The order's creation date becomes the budget date used in every statement's key.
                string dtaorcamento = Publicas.objDATA.DToST(oPed.creationDate.DateTime, false);

                _sComando += clsComandos.GerarNroVenda();

                // 1-based item counter. It sets ideseqfis, suffixes ideproduto (item id "55" at
                // position 2 gives "55_2") and finds logistics data by itemIndex, which is
                // 0-based, through iConta − 1.
                int iConta = 1;

                foreach (JSON.Pedidos_Retorno02.Item1 oItem in oPed.items)
                {
                    if (eCommerce.bTerminar || eCommerce.bSuspend)
                    {
                        break;
                    }

                    // Orders built by Baixar_Vendas fill refId (the SKU) but not ean, so the SKU
                    // becomes the local product code. The same ean-or-refId choice is repeated for
                    // codproduto below.
                    oeComm.onDisplayMessage("Produto: " + (oItem.ean ?? oItem.refId).ToString(), false);

                    // Comando Venda Ecom
                    _sComando += clsComandos.InserteCommerceVendaItens();

                    // Comando Venda Casher
                    sOrcamentoIT += clsComandos.InsertOrcamentoItens();

                    // Orders from Baixar_Vendas carry no shippingData, priceTags or
                    // additionalInfo, so for them oInfo and oPriceTag stay null, freight stays 0
                    // and the carrier fields stay empty.
                    if (oPed.shippingData != null && oPed.shippingData.logisticsInfo != null && oPed.shippingData.logisticsInfo.Count() > 0)
                    {
                        oInfo = oPed.shippingData.logisticsInfo.FirstOrDefault(oLogistica => oLogistica.itemIndex == (iConta - 1));
                    }
                    else
                    {
                        oInfo = null;
                    }

                    if (oItem.priceTags != null && oItem.priceTags.Count() > 0)
                    {
                        oPriceTag = oItem.priceTags.FirstOrDefault();
                    }
                    else
                    {
                        oPriceTag = null;
                    }

                    sDoc = "";
                    sEnt = "";
                    dLiquido = ((decimal)oItem.sellingPrice / 100);

                    // A free item that has a price tag is stored as sold for 0.01 with a 100%
                    // discount, and the rest of its value moves into dBruto1. For example, with
                    // list 12.00, price 10.00, selling 0 and quantity 2: dBruto1 = (10 − 0 + 2) =
                    // 12, then (12×2 − 0.01)/2 = 11.995 per unit.
                    if (oPriceTag != null && dLiquido == 0)
                    {
                        dBruto = 0;
                        dBruto1 = (((decimal)oItem.price / 100) - ((decimal)oItem.sellingPrice / 100) + ((decimal)oItem.listPrice / 100 - (decimal)oItem.price / 100));
                        dBruto1 = (dBruto1 * oItem.quantity - (decimal).01) / oItem.quantity;
                        dLiquido = (decimal).01;
                        dPerDesconto = 100M;
                        dFrete = 0;
                        dLiquidoSemDes += ((decimal)oItem.price / 100);
                        dOrcamento += ProPublicas.Arredondar("V", ((decimal)oItem.sellingPrice / 100), oItem.quantity);
                        dTotalDesconto += dBruto;
                    }
                    else
                    {
                        // dBruto is the per-unit discount from price to selling price, and dBruto1
                        // the per-unit markdown from list to price. With list 120.00, price 100.00
                        // and selling 90.00, dBruto = 10 and dBruto1 = 20, and the discount
                        // percentage starts from 20/120×100 ≈ 16.67 before Arredondar.
                        dBruto = (((decimal)oItem.price / 100) - ((decimal)oItem.sellingPrice / 100));
                        dBruto1 = (((decimal)oItem.listPrice / 100) - ((decimal)oItem.price / 100));
                        dLiquido = ProPublicas.Arredondar("V", dLiquido, oItem.quantity);
                        dPerDesconto = ProPublicas.Arredondar("V", 1, ((dBruto1 / ((decimal)oItem.listPrice / 100) * 100)));
                        dFrete = 0;
                        dLiquidoSemDes += ((decimal)oItem.price / 100);
                        dOrcamento += ProPublicas.Arredondar("V", ((decimal)oItem.sellingPrice / 100), (decimal)oItem.quantity);
                        dTotalDesconto += dBruto;
                    }

                    // Padding to 255 lets Substring(0, 50) work on short names. The result is at
                    // most 50 characters, upper case, with apostrophes removed before substitution
                    // into SQL text and accents removed. A null name throws and fails the whole
                    // order.
                    string sDsc = oItem.name.PadRight(255).Substring(0, 50).Trim().ToUpper();
                    sDsc = Publicas.objAUX.TiraAcento(sDsc.Replace("'", ""));

                    _sComando = _sComando.Parametro("codproduto", (oItem.ean ?? oItem.refId).ToString(), false);
                    _sComando = _sComando.Parametro("ideproduto", (oItem.id + "_" + iConta.ToString()), false);
                    _sComando = _sComando.Parametro("qtdproduto", oItem.quantity, false);
                    _sComando = _sComando.Parametro("vlritem", ProPublicas.Arredondar("V", (decimal)oItem.listPrice / 100, (decimal)oItem.quantity), false);
                    _sComando = _sComando.Parametro("vlrdesc2", ProPublicas.Arredondar("V", dBruto, (decimal)oItem.quantity), false);
                    _sComando = _sComando.Parametro("vlrdesc3", ProPublicas.Arredondar("V", dBruto1, (decimal)oItem.quantity), false);
                    _sComando = _sComando.Parametro("vlrvenda", ProPublicas.Arredondar("V", (decimal)oItem.sellingPrice / 100, (decimal)oItem.quantity), false);
                    if (oItem.additionalInfo != null && oItem.additionalInfo.dimension != null)
                    {
                        dPeso = (decimal)oItem.additionalInfo.dimension.weight;
                    }
                    if (oInfo != null)
                    {
                        dFrete = (decimal)oInfo.sellingPrice / 100;
                    }
                    _sComando = _sComando.Parametro("vlrfrete", dFrete, false);
                    _sComando = _sComando.Parametro("vlrtaxa", 0, false);
                    _sComando = _sComando.Parametro("qtdpeso", dPeso, false);
                    // The carrier id and name come from the first delivery entry of the matching
                    // logistics record. Null values become empty strings.
                    if (oInfo != null && oInfo.deliveryIds != null && oInfo.deliveryIds.Count() > 0)
                    {
                        sDoc = oInfo.deliveryIds[0].courierId;
                        sEnt = oInfo.deliveryIds[0].courierName;
                        sDoc = sDoc ?? "";
                        sEnt = sEnt ?? "";
                    }
                    _sComando = _sComando.Parametro("dsctransportadora", sEnt, false);
                    _sComando = _sComando.Parametro("idetransportadora", sDoc, false);
                    _sComando = _sComando.Parametro("nrotrack", "", false);
                    _sComando = _sComando.Parametro("ststrack", "", false);
                    _sComando = _sComando.Parametro("iderecibotracking", "", false);

                    sOrcamentoIT = sOrcamentoIT.Parametro("codproduto", (oItem.ean ?? oItem.refId).ToString(), false);
                    sOrcamentoIT = sOrcamentoIT.Parametro("ideseqfis", iConta.ToString(), false);
                    sOrcamentoIT = sOrcamentoIT.Parametro("dscproduto", sDsc, false);
                    sOrcamentoIT = sOrcamentoIT.Parametro("perdesc1", 0, false);
                    // The second discount percentage is dBruto relative to the unit price. A price
                    // of 0 divides by zero, throws and makes BD_Venda return false.
                    sOrcamentoIT = sOrcamentoIT.Parametro("perdesc2", ProPublicas.Arredondar("V", 1, dBruto / (decimal)((decimal)oItem.price / 100) * 100), false);
                    sOrcamentoIT = sOrcamentoIT.Parametro("perdesc3", ProPublicas.Arredondar("V", 1, dPerDesconto), false);
                    sOrcamentoIT = sOrcamentoIT.Parametro("vlrdesc1", dVlrDesconto, false);
                    sOrcamentoIT = sOrcamentoIT.Parametro("vlrdesc2", dBruto, false);
                    sOrcamentoIT = sOrcamentoIT.Parametro("vlrdesc3", dBruto1, false);
                    sOrcamentoIT = sOrcamentoIT.Parametro("vlritem", (decimal)oItem.listPrice / 100, false);
                    sOrcamentoIT = sOrcamentoIT.Parametro("vlrliquido", dLiquido, false);
                    sOrcamentoIT = sOrcamentoIT.Parametro("qtdatendido", 0, false);
                    sOrcamentoIT = sOrcamentoIT.Parametro("qtdpedido", oItem.quantity, false);

                    iConta++;
                }

                // A stop request during the item loop leaves before anything runs, so a partly
                // built order is never written.
                if (eCommerce.bTerminar || eCommerce.bSuspend)
                {
                    return bRetorno;
                }

                // The e-commerce item inserts were appended before these headers, while the budget
                // item inserts collected in sOrcamentoIT come after both headers in the batch.
                _sComando += clsComandos.InsertOrcamento();
                _sComando += clsComandos.InserteCommerceVenda();
                _sComando += sOrcamentoIT;

                _sComando = _sComando.Parametro("codcliente", sCodCliente, false);
                _sComando = _sComando.Parametro("nroecommerce", oPed.orderId, false);
                // "D" is the status of a sale downloaded from the store. Later steps move it to
                // "Q" after the invoice post.
                _sComando = _sComando.Parametro("stsecommerce", "D", false);
                _sComando = _sComando.Parametro("dtadown", "GETDATE()", true);
                _sComando = _sComando.Parametro("vlrvenda", (decimal)oPed.value / 100, false);
                _sComando = _sComando.Parametro("vlrtaxa", 0, false);
                _sComando = _sComando.Parametro("idepedidoremessa", "", false);
                _sComando = _sComando.Parametro("idepedido", oPed.sequence, false);
                _sComando = _sComando.Parametro("nrocontrole", "", false);
                _sComando = _sComando.Parametro("codatendente", oDadoseCommerce.VendedorPadrao, false);

                // Totals are matched by id. "Discounts" goes through Math.Abs, so a discount of
                // −500 cents is stored as 5.00 either way. An id missing from totals leaves its
                // placeholder unfilled.
                foreach (JSON.Pedidos_Retorno02.Total oTotal in oPed.totals)
                {
                    switch (oTotal.id)
                    {
                        case "Items":
                            _sComando = _sComando.Parametro("vlritens", (decimal)oTotal.value / 100, false);
                            break;
                        case "Discounts":
                            _sComando = _sComando.Parametro("vlrdescontos", (decimal)Math.Abs(oTotal.value) / 100, false);
                            break;
                        case "Shipping":
                            _sComando = _sComando.Parametro("vlrfrete", (decimal)oTotal.value / 100, false);
                            break;
                        default:
                            break;
                    }
                }

                _sComando = _sComando.Parametro("vlrorcamento", dOrcamento, false);
                // The overall discount percentage is the summed per-unit dBruto over the summed
                // unit prices, not weighted by quantity. Items priced 100 and 50 with dBruto 10
                // and 0 give 10/150×100 ≈ 6.67. All prices at zero divide by zero and return
                // false.
                _sComando = _sComando.Parametro("perdesconto", ProPublicas.Arredondar("V", 1, dTotalDesconto / dLiquidoSemDes * 100), false);
                _sComando += clsComandos.InsertEntregas();
                DTOEntrega.ParameterReplace(ref _sComando, oENT);

                // The store, date and integration code are substituted last because every
                // statement in the batch, the item copies included, still holds these
                // placeholders.
                _sComando = _sComando.Parametro("codloja", ProPublicas.sCodLoja, false);
                _sComando = _sComando.Parametro("dtaorcamento", dtaorcamento, false);
                _sComando = _sComando.Parametro("codecommerce", oDadoseCommerce.Codigo, false);

                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.CommandText = _sComando;

                bRetorno = clsPublicas._oAdoLocal.GenericExecSqlNonQuery(clsPublicas._oComandoLocal, false, false, true, true);

            }
            catch (Exception ex)
            {
                bRetorno = false;
                oeComm.onDisplayMessage("MagentoAPI\n(BD.BD_Venda)\n" + ex.Message, true);
            }

            return bRetorno;
        }

        /// <summary>
        /// Loads the local sales that the SelectVendasQuitadas query returns for this store and
        /// integration, using real command parameters instead of text substitution. drVendas is
        /// null on failure, and true may come with zero rows.
        /// </summary>
        private bool BD_VendasQuitadas(ref DataRowCollection drVendas)
        {
            bool bRetorno = false;
            drVendas = null;

            try
            {
                DataTable dtVendas;
                Exception oErro = null;
                string _sComando = "";
                oErro = null;

                _sComando += clsComandos.SelectVendasQuitadas();

                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.CommandText = _sComando;
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codloja", ProPublicas.sCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codecommerce", oDadoseCommerce.Codigo);
                dtVendas = new DataTable();

                if (clsPublicas._oAdoLocal.GenericReadSql(ref dtVendas, clsPublicas._oComandoLocal, "TB_VENDAS_ECOMMERCE", ref oErro, true) && dtVendas != null && dtVendas.Rows.Count > -1)
                {
                    drVendas = dtVendas.Rows;
                    bRetorno = true;
                }
            }
            catch (Exception ex)
            {
                bRetorno = false;
                oeComm.onDisplayMessage("MagentoAPI\n(BD.BD_VendasQuitadas)\n" + ex.Message, true);
            }

            return bRetorno;
        }
        
        #region Comunicar com a API de Integração
        /// <summary>
        /// Sends one API request and returns its status code, status text and body. Before any call
        /// except GetToken, it reuses or refreshes the cached token and fails when none can be had.
        /// The verb and path come from enumMagentoAPI_Metodos, and sDadosEnvio is split per
        /// function into path parts and body. A non-2xx reply comes back as data, 999998 means no
        /// response, and any other exception is shown, logged and rethrown.
        /// </summary>
        public JSON.RetornoHTTP.Rootobject Comunicar(enumMagentoAPI_Funcoes enumFuncao, string sDadosEnvio)
        {
            JSON.RetornoHTTP.Rootobject oRetorno;
            StreamReader srReader = null;
            string sUrl = "";
            string method = "";
            string sVerbo = "";

            #region inicializar variaveis

            oRetorno = new JSON.RetornoHTTP.Rootobject();
            // −1 with this message means no reply has been recorded yet. Success and error paths
            // both overwrite it.
            oRetorno.RetornoCodigo = -1;
            oRetorno.RetornoMensagem = "Iniciando Comunicacao com Servidor";
            oRetorno.APIRestResult = "";
            #endregion

            try
            {
                // These are process-wide ServicePointManager settings, so every later request in
                // the process also uses TLS 1.2 without the Expect: 100-continue handshake.
                ServicePointManager.Expect100Continue = false;
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                if (enumFuncao != enumMagentoAPI_Funcoes.GetToken)
                {
                    sUrl = oDadoseCommerce.URL;

                    if (!string.IsNullOrEmpty(oDadoseCommerce.Token) && !string.IsNullOrEmpty(oDadoseCommerce.TokenValidade) && !string.IsNullOrEmpty(oDadoseCommerce.TokenType))
                    {
                        // The token is dropped once now is past TokenValidade. Validity is stored
                        // 90 seconds before the real expiry: expires_in 3600 received at 10:00:00
                        // stores 10:58:30.
                        DateTime dTokenValidade = Publicas.objDATA.SToDT(oDadoseCommerce.TokenValidade);
                        if ((DateTime.Now - dTokenValidade).TotalHours > 0)
                        {
                            oDadoseCommerce.Token = "";
                        }
                    }
                    else
                    {
                        oDadoseCommerce.Token = "";
                    }

                    if (string.IsNullOrEmpty(oDadoseCommerce.Token))
                    {
                        clseCommerce.Classes.JSON.FAPP_Token_Retorno oToken = new clseCommerce.Classes.JSON.FAPP_Token_Retorno();
                        // The recursive GetToken call skips this block, so it cannot loop. Its
                        // form-encoded body carries grant type, scope, client id and secret.
                        // oRetorno is replaced by the token reply, and the main request later
                        // overwrites its fields.
                        oRetorno = Comunicar(enumMagentoAPI_Funcoes.GetToken, "grant_type=" + oDadoseCommerce.LojaNumeroCRF + "&scope=" + oDadoseCommerce.Scope + "&client_id=" + oDadoseCommerce.ClientId + "&client_secret=" + oDadoseCommerce.Chave ?? "");
                        if (oRetorno != null && !string.IsNullOrEmpty(oRetorno.APIRestResult))
                        {
                            // Verificar se Retorno é de Token
                            oToken = oJSONAux.GerarJSonToClass<clseCommerce.Classes.JSON.FAPP_Token_Retorno>(oRetorno.APIRestResult);
                            if (oToken != null && !string.IsNullOrEmpty(oToken.access_token))
                            {
                                oDadoseCommerce.Token = oToken.access_token;
                                oDadoseCommerce.TokenType = oToken.token_type;
                                // expires_in is taken as seconds from the moment the reply is
                                // parsed, less the 90-second margin described above.
                                oDadoseCommerce.TokenValidade = Publicas.objDATA.DToST(DateTime.Now.AddSeconds(oToken.expires_in - 90), false);
                                // DadosConfiguracao is called in write mode ("W") against the
                                // local connection with the settings object that now holds the new
                                // token.
                                clseCommerce.Classes.clsMagentoAPI.DadosConfiguracao(oeComm.Tela, oDadoseCommerce, Auxiliar.TipoConexao.Local, "W");
                            }
                        }
                    }

                    if (string.IsNullOrEmpty(oDadoseCommerce.Token))
                    {
                        // Reaches the generic catch, which shows the text, logs it and rethrows it
                        // as "RA-Comunicar".
                        throw new Exception("Erro ao Buscar o TOKEN");
                    }
                }
                else
                {
                    sUrl = oDadoseCommerce.URLToken;
                }

                // For example, PedidosTracking maps to "PATCH
                // oms/pvt/orders/{orderId}/invoice/{invoiceNumber}": the first space-separated
                // field is the verb and the second the relative path.
                method = clsEnum.ToDescriptionFromEnum(clsEnum.ToEnumFromString<enumMagentoAPI_Metodos>(enumFuncao.ToString()));
                sVerbo = Publicas.objSTR.RetString(method, " ", 1).Trim();
                method = Publicas.objSTR.RetString(method, " ", 2).Trim();

                // Input formats per function: CatalogoAtualizar "id<TAB>body" appends the id to
                // the path. PedidosAlterarStatus uses only the order id and sends no body.
                // PedidosInvoice "order<TAB>json". PedidosProntoParaManuseio "order<TAB>suffix"
                // with no body. PedidosTracking "order<TAB>invoice<TAB>json". Produto
                // "offset;rows". By default the whole input is appended to the path and no body is
                // sent.
                switch (enumFuncao)
                {
                    case enumMagentoAPI_Funcoes.CatalogoAtualizar:
                        string sprodutoId = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        method += sprodutoId;
                        sDadosEnvio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                        break;

                    case enumMagentoAPI_Funcoes.PedidosAlterarStatus:
                        string orderId = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        method = method.Replace("{orderId}", orderId);

                        //mudança de status
                        //order_completed -> Conclui o pedido
                        //start_handling -> Inicia o empacotamento do pedido
                        //handling -> Pedido em empacotamento
                        //ready_for_handling -> Pedido pronto para empacotamento
                        //cancel -> cancela o pedido

                        sDadosEnvio = "";
                        break;

                    case enumMagentoAPI_Funcoes.PedidosInvoice:
                        orderId = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        method = method.Replace("{orderId}", orderId);
                        sDadosEnvio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                        break;

                    case enumMagentoAPI_Funcoes.PedidosProntoParaManuseio:
                        orderId = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        method = method.Replace("{orderId}", orderId) + Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                        sDadosEnvio = "";
                        break;

                    case enumMagentoAPI_Funcoes.PedidosTracking:
                        orderId = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        method = method.Replace("{orderId}", orderId);
                        string invoiceNumber = Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                        method = method.Replace("{invoiceNumber}", invoiceNumber);
                        sDadosEnvio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 3).Trim();
                        break;


                    case enumMagentoAPI_Funcoes.Produto:
                        string offset = Publicas.objSTR.RetString(sDadosEnvio, ";", 1).Trim();
                        // "0;50" turns "offers?offset={offset}&rows={rows}" into
                        // "offers?offset=0&rows=50".
                        method = method.Replace("{offset}", offset);
                        string rows = Publicas.objSTR.RetString(sDadosEnvio, ";", 2).Trim();
                        method = method.Replace("{rows}", rows);
                        sDadosEnvio = "";
                        break;

                    case enumMagentoAPI_Funcoes.Preco:
                        string sprodutoprecoId = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        method += sprodutoprecoId;
                        // For Preco the text after the tab is the body, and the absolute price
                        // address with the account name filled in becomes the base URL. Clearing
                        // method makes the Uri combination below return that address unchanged.
                        sUrl = method.Replace("{nomedaconta}", oDadoseCommerce.Usuario);
                        method = "";
                        sDadosEnvio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                        break;
                    case enumMagentoAPI_Funcoes.CatalogoAtualizarLote:
                        break;
                    case enumMagentoAPI_Funcoes.CatalogoReset:
                        break;
                    // Lote, reset and token calls send sDadosEnvio unchanged as the body. For
                    // GetToken it is the form-encoded credential string built above.
                    case enumMagentoAPI_Funcoes.GetToken:
                        break;
                    default:
                        // For PedidosId the input "123" gives path "oms/pvt/orders/123". The body
                        // is cleared because these are GET calls.
                        method += sDadosEnvio;
                        sDadosEnvio = "";
                        break;
                }

                // Relative paths resolve by the Uri rules: a base ending in "/api/" keeps that
                // segment, while one ending in "/api" loses it. The configured URL therefore needs
                // its trailing slash.
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t>> " + (new Uri(new Uri(sUrl), method)));
                apiMagento = (HttpWebRequest)WebRequest.Create(new Uri(new Uri(sUrl), method));
                // Each call waits up to 40 seconds and gets a fresh cookie container, so no
                // cookies carry over between requests.
                apiMagento.Timeout = 40000;
                apiMagento.CookieContainer = new CookieContainer();
                apiMagento.Method = sVerbo;
                apiMagento.Accept = "application/json";

                // API calls send JSON with "TokenType Token" as the Authorization header. The
                // token request sends form-encoded data with no Authorization header.
                if (enumFuncao != enumMagentoAPI_Funcoes.GetToken)
                {
                    apiMagento.ContentType = "application/json; charset=utf-8";
                    apiMagento.Accept = "application/json";
                    apiMagento.Headers.Add("cache-control", "no-cache");
                    apiMagento.Headers.Add("Authorization", oDadoseCommerce.TokenType + " " + oDadoseCommerce.Token);
                }
                else
                {
                    apiMagento.ContentType = "application/x-www-form-urlencoded";
                }

                // ContentLength counts UTF-8 bytes, so accented characters count as more than one
                // byte. With an empty body no request stream is opened.
                if (!string.IsNullOrEmpty(sDadosEnvio))
                {
                    eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t>> " + sDadosEnvio);
                    var data = Encoding.UTF8.GetBytes(sDadosEnvio);
                    apiMagento.ContentLength = data.Length;

                    using (var stream = apiMagento.GetRequestStream())
                    {
                        stream.Write(data, 0, data.Length);
                    }
                }

                // GetResponse throws WebException for non-2xx statuses. Those replies are read in
                // the WebException branch below, so callers see them as RetornoCodigo values such
                // as 404.
                using (HttpWebResponse webResponse = (HttpWebResponse)apiMagento.GetResponse())
                {
                    srReader = new StreamReader(webResponse.GetResponseStream(), Encoding.UTF8);
                    oRetorno.RetornoCodigo = (int)webResponse.StatusCode;
                    oRetorno.RetornoMensagem = webResponse.StatusDescription;
                    oRetorno.APIRestResult = srReader.ReadToEnd();
                }


                // A null, empty or literal "null" body is normalised to "", so callers that
                // compare against string.Empty treat all three as no content.
                oRetorno.APIRestResult = oRetorno.APIRestResult != null && oRetorno.APIRestResult != string.Empty && oRetorno.APIRestResult != "null" ? oRetorno.APIRestResult : "";
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t<< " + oRetorno.APIRestResult);

            }
            catch (WebException we)
            {
                // When the server answered, its status and body are returned, with UnicodeToString
                // applied to the body only on this path. With no response at all (timeout, name
                // resolution, refused connection), the code is 999998 and the exception message
                // stands in as the body. This branch does not rethrow.
                srReader = null;
                HttpWebResponse wRes = null;
                wRes = (HttpWebResponse)we.Response;
                if (wRes != null)
                {
                    oRetorno.RetornoCodigo = (int)wRes.StatusCode;
                    oRetorno.RetornoMensagem = wRes.StatusDescription;
                    srReader = new StreamReader(wRes.GetResponseStream(), Encoding.UTF8);
                }

                if (srReader != null)
                {
                    oRetorno.APIRestResult = srReader.ReadToEnd();
                    oRetorno.APIRestResult = eCommerce.UnicodeToString(oRetorno.APIRestResult);
                }
                else
                {
                    oRetorno.RetornoCodigo = 999998;
                    oRetorno.RetornoMensagem = we.Message;
                    oRetorno.APIRestResult = we.Message;
                }

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tMagentoAPI (Comunicar-Web-Ex): << " + oRetorno.APIRestResult);                
            }
            catch (Exception ex)
            {
                // Every other failure, the missing token included, is returned as 999999 in
                // _sMensagem, then shown and rethrown. Callers never receive this object, and
                // their own catch blocks wrap the message again.
                oRetorno.RetornoCodigo = 999999;
                oRetorno.RetornoMensagem = ex.Message;
                _sMensagem = "Comunicar: \n" + oRetorno.RetornoMensagem;
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsMagentoAPI.Comunicar");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("MagentoAPI (Comunicar-Ex): \n" + oRetorno.RetornoMensagem, true);
                throw new Exception("RA-Comunicar - \n" + ex.Message);
            }
            finally
            {
                // On the success path the reader was created inside the using block, so the
                // response is disposed before this Close runs.
                if (srReader != null)
                {
                    srReader.Close();
                }
            }

            return oRetorno;
        }

        /// <summary>
        /// Has the RemoteCertificateValidationCallback signature and accepts a server certificate
        /// only when the SSL policy check reports no errors.
        /// </summary>
        public bool ValidateServerCertificate(object sender, X509Certificate certificate, X509Chain chain, SslPolicyErrors sslPolicyErrors)
        {
            return sslPolicyErrors == SslPolicyErrors.None;
        }
        #endregion

        #region Funcoes

        /// <summary>
        /// Marks a product's control entry "E" so PutXMLPromoProdutos removes it before saving. The
        /// next run then finds no stored hash for the product and sends it again.
        /// Subir_DadosProdutos calls this after a failed product update. An unknown code or a null
        /// control object changes nothing and still returns true.
        /// </summary>
        private bool AlterarMD5TXT(ref eCommerce.TXT_PromoProdutos oTXT, string codproduto)
        {
            bool _bRetorno = true;

            try
            {
                int iConta = -1;

                if (oTXT != null)
                {
                    iConta = oTXT.oProdutos.FindIndex(oItem => oItem.EAN == codproduto);

                    if (iConta > -1)
                    {
                        oTXT.oProdutos[iConta].Status = "E";
                    }
                }
            }
            catch (Exception ex)
            {
                _bRetorno = false;
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tMagentoAPI (AlterarMD5TXT)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("MagentoAPI\n(AlterarMD5TXT)\n" + ex.Message, true);
                throw new Exception("MagentoAPI\n(AlterarMD5TXT)\n" + ex.Message);
            }

            return _bRetorno;
        }


        /// <summary>
        /// Deletes estoque\site\EST_EXTERNO.XML under the working directory, first creating the
        /// folder when it is missing. An absent file is not an error.
        /// </summary>
        private void ApagarXMLProdutosEstoque()
        {
            string sNomeArq = "";
            sNomeArq = Path.Combine(Environment.CurrentDirectory, "estoque\\site");

            if (!Directory.Exists(sNomeArq))
            {
                Directory.CreateDirectory(sNomeArq);
            }

            sNomeArq = Path.Combine(sNomeArq, "EST_EXTERNO.XML");

            if (File.Exists(sNomeArq))
            {
                File.Delete(sNomeArq);
            }
        }

        /// <summary>
        /// Downloads completed orders. For each one it fetches the full order, registers the
        /// client, converts the order to the shape BD_Venda reads, writes it locally, and then
        /// marks it ready for handling on the store through Comunicar. It returns early when the
        /// default seller or contact is not configured. Any exception, including those from
        /// BD_Cliente, is logged, shown and rethrown, which ends the whole download run.
        /// </summary>
        private void Baixar_Vendas()
        {
            try
            {
                if (string.IsNullOrWhiteSpace(oDadoseCommerce.VendedorPadrao))
                {
                    oeComm.onDisplayMessage("MagentoAPI\n(Baixar_Vendas)\nVendedor Padrao nao Cadastrado", true);
                    return;
                }
                if (string.IsNullOrWhiteSpace(oDadoseCommerce.ContatoPadrao))
                {
                    oeComm.onDisplayMessage("MagentoAPI\n(Baixar_Vendas)\nContato Padrao nao Cadastrado", true);
                    return;
                }

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tMagentoAPI (Baixar_Vendas): Buscando Pedidos");
                oeComm.onDisplayMessage("MagentoAPI\nBuscando Pedidos...", false);

                // Only an empty token triggers a fetch here, through the helper's own GetToken,
                // which is separate from Comunicar's refresh. The fetched token is written into
                // the shared settings object that Comunicar also reads.
                if ((oDadoseCommerce.Token ?? "") == "")
                {
                    oAPIMagento.GetToken();

                    if ((oAPIMagento.token ?? "") != "")
                    {
                        oDadoseCommerce.Token = oAPIMagento.token;
                    }
                }

                MagentoPedidos oJSON = JSONGetPedidos();

                if (oJSON != null)
                {
                    foreach (JSON.Magento.Item itemListaPedido in oJSON.items)
                    {
                        if (eCommerce.bTerminar || eCommerce.bSuspend)
                        {
                            break;
                        }

                        oeComm.onDisplayMessage("Pedido " + itemListaPedido.increment_id, false);

                        MagentoPedido oJSON2 = null;
                        // The list query asks only for increment_id and items[order_id], so the
                        // full order is fetched by the first line's order_id. A listed order with
                        // no item lines throws here and stops the run.
                        oJSON2 = JSONGetPedidoId(itemListaPedido.items[0].order_id);

                        JSON.Pedidos_Retorno02.Rootobject oPedidos = null;

                        if (eCommerce.bTerminar || eCommerce.bSuspend)
                        {
                            break;
                        }

                        if (oJSON2 != null && oJSON2.items != null && oJSON2.items.Count() > 0)
                        {
                            DTOEntrega oENT = new DTOEntrega();
                            string sCodCliente = "";
                            // Returns "ERRO" on database failures, and BD_Venda is then skipped.
                            // Missing billing or buyer data throws instead of returning.
                            sCodCliente = BD_Cliente(oJSON2, ref oENT);

                            // The order as BD_Venda reads it, values in cents.
                            oPedidos = new JSON.Pedidos_Retorno02.Rootobject
                            {
                                orderId = oJSON2.increment_id,
                                sequence = itemListaPedido.items[0].order_id.ToString(),
                                creationDate = DateTimeOffset.Parse(oJSON2.created_at),
                                value = (int)Math.Round(oJSON2.grand_total * 100),
                                totals = new[]
                                {
                                    new JSON.Pedidos_Retorno02.Total { id = "Items", value = (int)Math.Round(oJSON2.subtotal * 100) },
                                    new JSON.Pedidos_Retorno02.Total { id = "Discounts", value = (int)Math.Round(oJSON2.discount_amount * 100) },
                                    new JSON.Pedidos_Retorno02.Total { id = "Shipping", value = (int)Math.Round(oJSON2.shipping_amount * 100) }
                                },
                                items = oJSON2.items.Select(oItem => new JSON.Pedidos_Retorno02.Item1
                                {
                                    id = oItem.item_id.ToString(),
                                    refId = oItem.sku,
                                    name = oItem.name,
                                    quantity = (int)oItem.qty_ordered,
                                    listPrice = (int)Math.Round(oItem.original_price * 100),
                                    price = (int)Math.Round(oItem.price * 100),
                                    sellingPrice = (int)Math.Round((oItem.price - oItem.discount_amount / oItem.qty_ordered) * 100)
                                }).ToArray()
                            };

                            // The conversion above turns decimals into cents: grand_total 123.45
                            // becomes 12345. A line with price 100.00, discount_amount 20.00 and
                            // qty_ordered 2 gets sellingPrice (100 − 10)×100 = 9000. The quantity
                            // is truncated to an int.
                            if (sCodCliente != "ERRO" && BD_Venda(oPedidos, sCodCliente, oENT))
                            {
                                // The increment id is the order id in the start-handling path. The
                                // result is not checked, so a failed call leaves the sale written
                                // locally with no retry from this code.
                                JSONPostPedidosProntoParaManuseio(oPedidos.orderId);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tMagentoAPI (Baixar_Vendas)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("MagentoAPI\n(Baixar_Vendas)\n" + ex.Message, true);
                throw new Exception("MagentoAPI\n(Baixar_Vendas)\n" + ex.Message);
            }
        }

        /// <summary>
        /// Turns free text into a comma-separated keyword list. Letters, digits and "( ) , % space"
        /// are kept, ". \ / &amp; @ -" become spaces, and other characters are dropped. Commas are
        /// removed, and only words of at least three characters remain. "Caneta Azul 0.7mm - Kit/3"
        /// gives "Caneta,Azul,7mm,Kit". When filtering leaves nothing, the trimmed input is used
        /// instead.
        /// </summary>
        public string GerKeyWord(string sLink)
        {
            StringBuilder sb = new StringBuilder();
            string[] sPalavras;
            string _sKeyWord;
            string _sRetString;
            sLink = sLink.Trim();

            string sVarLink = sLink;
            char[] chars = sVarLink.ToCharArray();
            for (int contaVar = 0; contaVar < sVarLink.Length; contaVar++)
            {
                char c = chars[contaVar];
                // char.IsLetterOrDigit also lets accented and other non-ASCII letters and digits
                // through, so the explicit ASCII ranges add nothing beyond it.
                if ((c >= '0' && c <= '9') ||
                    (c >= 'A' && c <= 'Z') ||
                    (c >= 'a' && c <= 'z') ||
                     char.IsLetterOrDigit(c) ||
                     new char[] { '(', ')', ' ', ',', '%' }.Contains(c))
                    sb.Append(c);
                else if (new char[] { '.', '\\', '/', '&', '@', '-' }.Contains(c))
                    sb.Append(' ');
            }

            if (sb.ToString() != string.Empty)
            {
                _sRetString = sb.ToString();
            }
            else
            {
                _sRetString = sLink;
            }

            _sRetString = _sRetString.Replace(",", "");

            sPalavras = _sRetString.Split(' ');
            _sRetString = "";

            for (int conta = 0; conta <= sPalavras.Count() - 1; conta++)
            {
                _sKeyWord = sPalavras[conta].Trim();

                if (_sKeyWord != string.Empty && _sKeyWord.Length >= 3)
                {
                    _sRetString += (_sRetString != string.Empty ? "," : "") + _sKeyWord;
                }

            }

            return _sRetString.Trim();
        }

        /// <summary>
        /// Builds a URL slug. Accents are removed, ASCII letters, digits, spaces and hyphens are
        /// kept, the listed punctuation becomes spaces and everything else is dropped. Hyphens are
        /// doubled before spaces turn into hyphens, so "Kit (2)" gives "Kit--2-" and
        /// "Leite-Integral" gives "Leite--Integral". Trim removes only whitespace, so hyphens made
        /// at the ends stay.
        /// </summary>
        public string GerLinkId(string sLink)
        {
            StringBuilder sb = new StringBuilder();
            sLink = Auxiliares.Publicas.objSTR.SemAcento(sLink).Trim();

            char[] chars = sLink.ToCharArray();
            for (int contaVar = 0; contaVar < sLink.Length; contaVar++)
            {
                char c = chars[contaVar];
                if ((c >= '0' && c <= '9') ||
                    (c >= 'A' && c <= 'Z') ||
                    (c >= 'a' && c <= 'z')
                    || c == ' ' || c == '-')
                {
                    sb.Append(c);
                }
                else if (new char[] { '%', ',', '.', '\\', '/', '&', '@', '(', ')', '+'}.Contains(c))
                {
                    sb.Append(' ');
                }
            }


            string _sRetString;

            if (sb.ToString() != string.Empty)
            {
                _sRetString = sb.ToString();
            }
            else
            {
                _sRetString = sLink;
            }

            _sRetString = _sRetString.Replace("-", "--").Replace(" ", "-");

            return _sRetString.Trim();
        }

        /// <summary>
        /// Picks a document identifier from the first filled source in priority order: electronic
        /// key, access key, coo, then budget number. "N" returns that key or number itself. "K"
        /// returns the paired invoice number (nro_nota or nro_controle) only for the first two
        /// sources and null otherwise, so callers try "K" and fall back to "N". Only the electronic
        /// key check trims, so an access key of spaces still counts as filled.
        /// </summary>
        private string GetInvoiceNumberOrKey(string sFuncao, DataRow oVenda)
        {
            string _sRetorno = null;

            if (oVenda["key_eletronica"] != DBNull.Value && oVenda["key_eletronica"].ToString().Trim() != string.Empty)
            {
                if (sFuncao == "N")
                {
                    _sRetorno = oVenda["key_eletronica"].ToString().Trim();
                }
                else
                {
                    _sRetorno = oVenda["nro_nota"].ToString().Trim();
                }
            }
            else if (oVenda["key_acesso"] != DBNull.Value && oVenda["key_acesso"].ToString() != string.Empty)
            {
                if (sFuncao == "N")
                {
                    _sRetorno = oVenda["key_acesso"].ToString().Trim();
                }
                else
                {
                    _sRetorno = oVenda["nro_controle"].ToString().Trim();
                }

            }
            else if (oVenda["coo"] != DBNull.Value && oVenda["coo"].ToString() != string.Empty)
            {
                if (sFuncao == "N")
                {
                    _sRetorno = oVenda["coo"].ToString().Trim();
                }
            }
            else
            {
                if (sFuncao == "N")
                {
                    _sRetorno = oVenda["nro_orcamento"].ToString().Trim();
                }
            }

            return _sRetorno;
        }

        /// <summary>
        /// Loads the product hash control file TXT\&lt;integration&gt;_PromoProdutos.txt as XML and
        /// marks every entry "E". VerificarMD5WithTXT switches entries for products still returned
        /// by the query to "A", and PutXMLPromoProdutos then drops whatever is still "E", so
        /// products that left the query leave the file. A file that cannot be parsed is deleted.
        /// Returns true only when an object was loaded.
        /// </summary>
        private bool GetXMLControleProdutos(ref eCommerce.TXT_PromoProdutos oTXTPromoProdutos)
        {
            bool _bRetorno;
            string sNomeArq = "";
            _bRetorno = false;

            try
            {
                sNomeArq = Path.Combine(Environment.CurrentDirectory, "TXT");
                if (!Directory.Exists(sNomeArq))
                {
                    Directory.CreateDirectory(sNomeArq);
                }

                sNomeArq = Path.Combine(sNomeArq, (Publicas.enumeCommerce.MagentoAPI).ToString() + "_PromoProdutos.txt");

                if (File.Exists(sNomeArq))
                {
                    string conteudoPrjt = File.ReadAllText(sNomeArq);
                    oTXTPromoProdutos = oJSONAux.GerarXMLToClass01<eCommerce.TXT_PromoProdutos>(conteudoPrjt);

                    if (oTXTPromoProdutos != null)
                    {
                        oTXTPromoProdutos.oProdutos.ForEach(delegate (eCommerce.TXT_PromoProdutos.DadosProdutosMD5 oItem)
                        {
                            if (oItem.Status != "E")
                            {
                                oItem.Status = "E";
                            }
                        });
                    }
                    else
                    {
                        File.Delete(sNomeArq);
                    }
                    _bRetorno = oTXTPromoProdutos != null;
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tMagentoAPI (GetXMLControleProdutos)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("MagentoAPI\n(GetXMLControleProdutos)\n" + ex.Message, true);
                throw new Exception("MagentoAPI\n(GetXMLControleProdutos)\n" + ex.Message);
            }

            return _bRetorno;

        }

        /// <summary>
        /// Reads stock from estoque\site\EST_EXTERNO.XML, a report export parsed through
        /// clsA7EstoqueExport. Text cells whose style contains "campotabela-" are taken in groups
        /// of three: the first opens a new entry, the second is the EAN and the third the quantity.
        /// iOndeValor is −1 when a group starts, 99999999 when the EAN is next, and the entry's
        /// index when the quantity is next.
        /// </summary>
        private bool GetXMLProdutosEstoque(ref List<eCommerce.TXT_ProdutosEstoque> oTXTProdutosEstoque)
        {
            clsA7EstoqueExport.jasperPrint oListaPedido = null;
            bool _bRetorno;
            string sNomeArq = "";
            int iOndeValor = -1;
            _bRetorno = false;

            try
            {
                sNomeArq = Path.Combine(Environment.CurrentDirectory, "estoque\\site");

                if (!Directory.Exists(sNomeArq))
                {
                    Directory.CreateDirectory(sNomeArq);
                }

                sNomeArq = Path.Combine(sNomeArq, "EST_EXTERNO.XML");

                if (File.Exists(sNomeArq))
                {
                    string conteudoPrjt = File.ReadAllText(sNomeArq);
                    oListaPedido = oJSONAux.GerarXMLToClass01<clsA7EstoqueExport.jasperPrint>(conteudoPrjt);
                }

                if (oListaPedido != null && oListaPedido.page != null && oListaPedido.page.Count() > 0)
                {
                    foreach (clsA7EstoqueExport.jasperPrintPage oPage in oListaPedido.page)
                    {
                        foreach (object oPageItem in oPage.Items)
                        {
                            if (oPageItem is clsA7EstoqueExport.jasperPrintPageText && (oPageItem as clsA7EstoqueExport.jasperPrintPageText).reportElement.style.ToLower().IndexOf("campotabela-") > -1)
                            {
                                if (iOndeValor > -1)
                                {
                                    if (iOndeValor == 99999999)
                                    {
                                        iOndeValor = oTXTProdutosEstoque.Count() - 1;
                                        oTXTProdutosEstoque[iOndeValor].EAN = (oPageItem as clsA7EstoqueExport.jasperPrintPageText).textContent.Value;
                                    }
                                    else
                                    {
                                        // Convert.ToDecimal follows the current culture, so the
                                        // decimal separator in the export must match it. A bad
                                        // value throws and aborts the caller.
                                        oTXTProdutosEstoque[iOndeValor].Quantidade = Convert.ToDecimal((oPageItem as clsA7EstoqueExport.jasperPrintPageText).textContent.Value);
                                        iOndeValor = -1;
                                    }
                                }
                                else
                                {
                                    if (oTXTProdutosEstoque == null)
                                    {
                                        oTXTProdutosEstoque = new List<eCommerce.TXT_ProdutosEstoque>();
                                    }
                                    oTXTProdutosEstoque.Add(new eCommerce.TXT_ProdutosEstoque());
                                    iOndeValor = 99999999;
                                }
                            }
                        }
                    }

                    _bRetorno = oTXTProdutosEstoque != null && oTXTProdutosEstoque.Count > -1;
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tMagentoAPI (GetXMLProdutosEstoque)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("MagentoAPI\n(GetXMLProdutosEstoque)\n" + ex.Message, true);
                throw new Exception("MagentoAPI\n(GetXMLProdutosEstoque)\n" + ex.Message);
            }

            return _bRetorno;
        }

        /// <summary>
        /// Reads estoque\site\EAN_ESTOQUE.TXT, one "EAN;quantity" pair per line, so "0001;12" gives
        /// EAN "0001" and quantity 12. Empty lines are skipped. decimal.Parse uses the current
        /// culture, and a malformed line throws, which aborts Subir_DadosProdutos. Returns true
        /// when at least one line was read into a list.
        /// </summary>
        private bool GetTXTProdutosEstoque(ref List<eCommerce.TXT_ProdutosEstoque> oTXTProdutosEstoque)
        {
            bool _bRetorno = false;

            try
            {
                string[] sLinhas;
                string sNomeArq = "";
                sLinhas = null;
                sNomeArq = Path.Combine(Environment.CurrentDirectory, "estoque\\site");

                if (!Directory.Exists(sNomeArq))
                {
                    Directory.CreateDirectory(sNomeArq);
                }

                sNomeArq = Path.Combine(sNomeArq, "EAN_ESTOQUE.TXT");

                if (File.Exists(sNomeArq))
                {
                    sLinhas = File.ReadAllLines(sNomeArq);
                }

                if (sLinhas != null && sLinhas.Count() > 0)
                {
                    foreach (string sLinha in sLinhas)
                    {
                        if (sLinha != string.Empty)
                        {
                            if (oTXTProdutosEstoque == null)
                            {
                                oTXTProdutosEstoque = new List<eCommerce.TXT_ProdutosEstoque>();
                            }
                            oTXTProdutosEstoque.Add(new eCommerce.TXT_ProdutosEstoque((Publicas.objSTR.RetString(sLinha, ";", 1)).Trim(), decimal.Parse(Publicas.objSTR.RetString(sLinha, ";", 2).Trim())));
                        }
                    }

                    _bRetorno = oTXTProdutosEstoque != null && oTXTProdutosEstoque.Count > -1;
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tMagentoAPI (GetTXTProdutosEstoque)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("MagentoAPI\n(GetTXTProdutosEstoque)\n" + ex.Message, true);
                throw new Exception("MagentoAPI\n(GetTXTProdutosEstoque)\n" + ex.Message);
            }

            return _bRetorno;

        }

        /// <summary>
        /// Must run before any helper-based call. Executar calls it first, so the helper sees the
        /// settings as loaded at that moment.
        /// </summary>
        private void IniciarAPI()
        {
            oAPIMagento = new APIMagento(oDadoseCommerce);
        }

        /// <summary>
        /// Removes entries still marked "E" and writes the rest back to the control file as XML.
        /// When no entry remains, the file is not rewritten and keeps its previous contents.
        /// Returns true only when a file was written.
        /// </summary>
        private bool PutXMLPromoProdutos(eCommerce.TXT_PromoProdutos oTXTPromoProdutos)
        {
            bool _bRetorno;
            string sNomeArq = "";
            _bRetorno = false;

            try
            {
                sNomeArq = Path.Combine(Environment.CurrentDirectory, "TXT");

                if (!Directory.Exists(sNomeArq))
                {
                    Directory.CreateDirectory(sNomeArq);
                }

                sNomeArq = Path.Combine(sNomeArq, (Publicas.enumeCommerce.MagentoAPI).ToString() + "_PromoProdutos.txt");

                if (oTXTPromoProdutos != null)
                {
                    oTXTPromoProdutos.oProdutos.RemoveAll(oItem => oItem.Status == "E");
                }

                if (oTXTPromoProdutos != null && oTXTPromoProdutos.oProdutos != null && oTXTPromoProdutos.oProdutos.Count > 0)
                {

                    string sConteudo = oJSONAux.GerarClassToXML<eCommerce.TXT_PromoProdutos>(oTXTPromoProdutos);

                    if (sConteudo != string.Empty)
                    {
                        File.WriteAllText(sNomeArq, sConteudo);
                        _bRetorno = true;
                    }
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tMagentoAPI (PutXMLPromoProdutos)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("MagentoAPI\n(PutXMLPromoProdutos)\n" + ex.Message, true);
                throw new Exception("MagentoAPI\n(PutXMLPromoProdutos)\n" + ex.Message);
            }

            return _bRetorno;

        }

        /// <summary>
        /// Returns the last iLen characters, or the whole string when it is shorter:
        /// ("5511987654321", 11) gives "11987654321".
        /// </summary>
        private string RightStr(string sStr, int iLen)
        {
            string _sRetorno = sStr;

            if (sStr.Length > iLen)
            {
                _sRetorno = sStr.Substring(sStr.Length - iLen);
            }
            return _sRetorno;
        }

        /// <summary>
        /// Sends price and stock for changed products. The query returns the store's products for
        /// its billing date and integration code. A saved hash per product decides whether each one
        /// changed, and external stock files may override the quantity. Changed products are sent
        /// one by one, and the control file is saved afterwards when anything was sent. Nothing is
        /// sent unless Estoque or Preco is on.
        /// </summary>
        private void Subir_DadosProdutos()
        {
            DataTable dtProdutosPromocao = null;
            eCommerce.TXT_PromoProdutos oTXTPromoProdutos = null;
            List<eCommerce.TXT_ProdutosEstoque> oTXTProdutosEstoque = null;
            Exception oErro = null;

            try
            {
                bool bProtocolo = false;
                clsPublicas._oComandoLocal.CommandText = ClassComando.SelectProdutosPromocaoPorCodigoECommerce();
                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@CODLOJA", ProPublicas.sCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@DTFATAT", Publicas.drEmpresa["DTA_FATURAMENTO"]);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@CODECOMMERCE", oDadoseCommerce.Codigo);

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tProdutos_x_Promocao");
                eCommerce._sbLog.AppendLine(" \t\t\tLOJA    : " + ProPublicas.sCodLoja);
                eCommerce._sbLog.AppendLine(" \t\t\tDT_FATAT: " + Publicas.drEmpresa["DTA_FATURAMENTO"].ToString());

                oeComm.onDisplayMessage("MagentoAPI-Verificando Produtos para Envio (Controle)", false);
                // Return values are ignored. When no control file exists, oTXTPromoProdutos stays
                // null and VerificarMD5WithTXT creates it on the first product, which makes every
                // product count as new.
                GetXMLControleProdutos(ref oTXTPromoProdutos);

                // The external text file fills the stock override list. GetXMLProdutosEstoque, the
                // report-based source, is not called here.
                GetTXTProdutosEstoque(ref oTXTProdutosEstoque);

                oeComm.onDisplayMessage("MagentoAPI-Verificando Tabela eCommerce de Produtos", false);
                if (clsPublicas._oAdoLocal.GenericReadSql(ref dtProdutosPromocao, clsPublicas._oComandoLocal, "TB_PROMOCAO", ref oErro, true))
                {
                    if (oDadoseCommerce.Estoque || oDadoseCommerce.Preco)
                    {
                        if ((oDadoseCommerce.Token ?? "") == "")
                        {
                            oAPIMagento.GetToken();

                            if ((oAPIMagento.token ?? "") != "")
                            {
                                oDadoseCommerce.Token = oAPIMagento.token;
                            }
                        }

                        // The token fetch and this loop run only when price or stock sync is on,
                        // so with Cadastrar alone the query runs and no product is sent.
                        for (int iConta = 0; iConta <= dtProdutosPromocao.Rows.Count - 1; iConta++)
                        {
                            if (eCommerce.bTerminar || eCommerce.bSuspend)
                            {
                                break;
                            }

                            // "T" in the progress text means an external stock list is loaded and
                            // "K" that none is. The letter affects only the display.
                            oeComm.onDisplayMessage("MagentoAPI-Produto-" + (oTXTProdutosEstoque != null && oTXTProdutosEstoque.Count > 0 ? "T" : "K") + ": " + (iConta + 1).ToString() + " / " + dtProdutosPromocao.Rows.Count.ToString() + "\n" + dtProdutosPromocao.Rows[iConta]["DSC_PRODUTO"], false);

                            // false means the product is new or its hash changed. Its new hash is
                            // already stored as "A" at this point, so a failed send must revert it
                            // through AlterarMD5TXT, or the next run would consider the product
                            // current.
                            if (!VerificarMD5WithTXT(ref oTXTPromoProdutos, oTXTProdutosEstoque, dtProdutosPromocao.Rows[iConta]))
                            {
                                bProtocolo = true;

                                if (!JSONPutProdutoByEAN(dtProdutosPromocao.Rows[iConta]))
                                {
                                    AlterarMD5TXT(ref oTXTPromoProdutos, dtProdutosPromocao.Rows[iConta]["cod_produto"].ToString());
                                }
                            }
                        }

                        // The file is written only when at least one product was attempted.
                        // Without attempts, the "E" marks set while loading exist only in memory
                        // and the file stays as it was.
                        if (bProtocolo)
                        {
                            oeComm.onDisplayMessage("MagentoAPI-Salvando Produtos Enviados", false);
                            PutXMLPromoProdutos(oTXTPromoProdutos);
                        }
                    }
                }
                else
                {
                    oeComm.onDisplayMessage("MagentoAPI: Produtos_x_Promocao: Nao Localizados", true);
                    eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tProdutos_x_Promocao: Nao Localizados");
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tMagentoAPI (Subir_DadosProdutos)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("MagentoAPI\n(Subir_DadosProdutos)\n" + ex.Message, true);
                throw new Exception("MagentoAPI\n(Subir_DadosProdutos)\n" + ex.Message);
            }

        }

        /// <summary>
        /// Sends tracking numbers for labelled sales from the last 15 days and, for each one the
        /// API accepts, stores status "E" with the returned receipt. A failed post leaves the sale
        /// for the next run. Exceptions are logged, shown and rethrown. The log line carries the
        /// name Subir_VendasStatus.
        /// </summary>
        private void Subir_Etiquetas()
        {
            DataRowCollection dtEtiquetasGerada = null;

            try
            {
                if (BD_EtiquetasGeradas(ref dtEtiquetasGerada))
                {
                    string sRecibo;

                    foreach (DataRow oVenda in dtEtiquetasGerada)
                    {
                        if (eCommerce.bTerminar || eCommerce.bSuspend)
                        {
                            break;
                        }
                        oeComm.onDisplayMessage("MagentoAPI\nPedido/Rastreio: " + (oVenda["ide_pedido"].ToString() + " / " + oVenda["nro_track"].ToString()), false);

                        sRecibo = "";

                        if (JSONPostPedidosTracking(oVenda, ref sRecibo))
                        {
                            BD_AlteraStatusTrack("E", sRecibo, oVenda);
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tMagentoAPI (Subir_VendasStatus)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("MagentoAPI\n(Subir_Etiquetas)\n" + ex.Message, true);
                throw new Exception("MagentoAPI\n(Subir_Etiquetas)\n" + ex.Message);
            }
        }

        /// <summary>
        /// Posts invoice data for each sale from BD_VendasQuitadas and stores status "Q" with the
        /// receipt whenever JSONPostPedidosInvoice returns an object. A 404 reply also returns an
        /// object with an empty receipt, so such sales are marked "Q" too. A null result leaves the
        /// sale for a later run.
        /// </summary>
        private void Subir_VendasStatus()
        {
            DataRowCollection dtVendasQuitadas = null;

            try
            {
                if (BD_VendasQuitadas(ref dtVendasQuitadas))
                {
                    string sRecibo;

                    foreach (DataRow oVenda in dtVendasQuitadas)
                    {
                        if (eCommerce.bTerminar || eCommerce.bSuspend)
                        {
                            break;
                        }
                        oeComm.onDisplayMessage("MagentoAPI\nAtualizando Pedidos Fechado: " + oVenda["ide_pedido"].ToString(), false);

                        sRecibo = "";

                        if (JSONPostPedidosInvoice(oVenda, ref sRecibo) != null)
                        {
                            BD_AlteraStatuseCommerce("Q", oVenda, sRecibo);
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tMagentoAPI (Subir_VendasStatus)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("MagentoAPI\n(Subir_VendasStatus)\n" + ex.Message, true);
                throw new Exception("MagentoAPI\n(Subir_VendasStatus)\n" + ex.Message);
            }
        }

        /// <summary>
        /// Returns true when the product must not be sent: its code is not all digits, or its hash
        /// matches the stored one. Otherwise the stored entry is updated to "A" with the new hash,
        /// or a new "I" entry is added, and false is returned. The stock from the external list,
        /// when present, replaces QTA_ESTOQUE in the row itself, so JSONPutProdutoByEAN sends that
        /// quantity. The hash covers code, stock formatted with three decimals, sale price and
        /// promotion price.
        /// </summary>
        private bool VerificarMD5WithTXT(ref eCommerce.TXT_PromoProdutos oTXT, List<eCommerce.TXT_ProdutosEstoque> oTXTEst, DataRow odrProdutos)
        {
            string sCodProduto;
            bool _bRetorno = false;

            try
            {
                string _sValMD5;
                int iConta = -1;
                int iConta2 = -1;
                // The direct cast requires QTA_ESTOQUE to be a decimal column. Any other type
                // throws InvalidCastException, which is rethrown.
                decimal dEstProduto = (decimal)odrProdutos["QTA_ESTOQUE"];

                sCodProduto = odrProdutos["COD_PRODUTO"].ToString();
                sCodProduto = (sCodProduto ?? "").Trim();

                // Verificar se todos os digitos são numeros - EAN é obrigatorio
                if (!sCodProduto.All(char.IsDigit))
                {
                    _bRetorno = true;
                    return _bRetorno;
                }

                if (oTXTEst != null)
                {
                    iConta2 = oTXTEst.FindIndex(oItem => oItem.EAN == sCodProduto);
                }
                if (iConta2 > -1)
                {
                    dEstProduto = oTXTEst[iConta2].Quantidade;
                    odrProdutos["QTA_ESTOQUE"] = dEstProduto;
                }

                _sValMD5 = clsPublicas.CreateMD5(odrProdutos["COD_PRODUTO"].ToString() + Publicas.objAUX.FormatDec(dEstProduto.ToString(), 3, true) + odrProdutos["VALOR_VENDA"].ToString() + odrProdutos["VALOR_PROMOCAO"].ToString());

                if (oTXT != null)
                {
                    // Matching is by exact text of COD_PRODUTO, untrimmed, while the stock lookup
                    // above uses the trimmed code.
                    iConta = oTXT.oProdutos.FindIndex(oItem => oItem.EAN == odrProdutos["COD_PRODUTO"].ToString());
                    if (iConta > -1)
                    {
                        _bRetorno = _sValMD5 == oTXT.oProdutos[iConta].MD5;
                        oTXT.oProdutos[iConta].Status = "A";
                        oTXT.oProdutos[iConta].MD5 = _sValMD5;
                    }
                }
                else
                {
                    oTXT = new eCommerce.TXT_PromoProdutos();
                    oTXT.oProdutos = new List<eCommerce.TXT_PromoProdutos.DadosProdutosMD5>();
                }

                // Covers both a new control object and a product with no entry yet. The "I" entry
                // makes the product count as changed now and current on the next run.
                if (iConta < 0)
                {
                    oTXT.oProdutos.Add(new eCommerce.TXT_PromoProdutos.DadosProdutosMD5(odrProdutos["COD_PRODUTO"].ToString(), _sValMD5, "I"));
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tMagentoAPI (VerificarMD5WithTXT)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("MagentoAPI\n(VerificarMD5WithTXT)\n" + ex.Message, true);
                throw new Exception("MagentoAPI\n(VerificarMD5WithTXT)\n" + ex.Message);
            }

            return _bRetorno;
        }

        /// <summary>
        /// Tries to read an error reply as FAPP_Erro_Ex and, when that yields no errors, as
        /// Error_Msg_Retorno. It never throws: parse failures are logged and shown. Null or empty
        /// bodies are skipped.
        /// </summary>
        private void VerificarRetornoAPI(JSON.RetornoHTTP.Rootobject oRet)
        {
            if (oRet == null)
            {
                return;
            }
            try
            {
                if (oRet.APIRestResult != string.Empty)
                {
                    object oErro = oJSONAux.GerarJSonToClass<clseCommerce.Classes.JSON.FAPP_Erro_Ex>(oRet.APIRestResult);
                    if (oErro == null || (oErro as clseCommerce.Classes.JSON.FAPP_Erro_Ex).errors == null || (oErro as clseCommerce.Classes.JSON.FAPP_Erro_Ex).errors.Count() <= 0)
                    {
                        oErro = oJSONAux.GerarJSonToClass<clseCommerce.Classes.JSON.Error_Msg_Retorno.Rootobject>(oRet.APIRestResult);
                    }
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("MagentoAPI\n(VerificarRetornoAPI)\n" + ex.Message, true);
            }
        }
        #endregion

        #region JSON
        /// <summary>
        /// Looks up a product by reference id through Comunicar. Results: 1 means found with a SKU.
        /// −1 means a 404 whose first error code is 1, and −500015 a 404 with another code. −500010
        /// covers a reply that could not be read, −500005 a null reply from Comunicar. −999999 is
        /// assigned only just before the exception is rethrown.
        /// </summary>
        public int JSONGetProdutoByRefId(string sRefId)
        {
            clseCommerce.Classes.JSON.FAPP_Produto_Retorno oProd = null;
            clseCommerce.Classes.JSON.FAPP_Erro_Ex oErro = null;
            clseCommerce.Classes.JSON.RetornoHTTP.Rootobject oTXT = null;
            int iRetorno = -500010;
            try
            {
                oProd = new clseCommerce.Classes.JSON.FAPP_Produto_Retorno();
                oErro = new clseCommerce.Classes.JSON.FAPP_Erro_Ex();
                bool sVerificarErro = false;

                oTXT = Comunicar(enumMagentoAPI_Funcoes.ProdutoRefId, sRefId);

                if (oTXT != null)
                {
                    if (oTXT.RetornoCodigo == 200)
                    {
                        if (oTXT.APIRestResult == string.Empty)
                        {
                            sVerificarErro = true;
                        }
                        else
                        {
                            oProd = oJSONAux.GerarJSonToClass<FAPP_Produto_Retorno>(oTXT.APIRestResult);

                            if (oProd != null && oProd.offer != null && !string.IsNullOrEmpty(oProd.offer.sku))
                            {
                                iRetorno = 1;
                            }
                            else
                            {
                                sVerificarErro = true;
                            }
                        }
                    }
                    else if (oTXT.RetornoCodigo == 404)
                    {
                        oErro = oJSONAux.GerarJSonToClass<FAPP_Erro_Ex>(oTXT.APIRestResult);

                        if (oErro != null && oErro.errors != null && oErro.errors.Count() > 0)
                        {
                            iRetorno = (oErro.errors[0].code == 1 ? -1 : -500015);
                        }
                        else
                        {
                            sVerificarErro = true;
                        }
                    }
                    else
                    {
                        sVerificarErro = true;
                    }

                    if (sVerificarErro) // Verificar se o retorno no é de Erro
                    {
                        VerificarRetornoAPI(oTXT);
                    }
                }
                else
                {
                    iRetorno = -500005;
                }
            }
            catch (Exception ex)
            {
                iRetorno = -999999;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("MagentoAPI\n(JSONGetProdutoByRefId)\n" + ex.Message, true);
                throw new Exception("MagentoAPI\n(JSONGetProdutoByRefId)\n" + ex.Message);
            }

            return iRetorno;
        }

        /// <summary>
        /// Fetches one full order through the helper, or replays MagentoAPI_getpedidoid.txt when
        /// online.ini sets Debug=S and the file exists. Each raw reply is appended to a per-day
        /// MagentoAPI_PEDIDOID_&lt;date&gt;.TXT. Returns null for a non-OK status or an empty body.
        /// Exceptions are rethrown.
        /// </summary>
        private MagentoPedido JSONGetPedidoId(int orderId)
        {
            MagentoPedido oPedidos = null;

            try
            {
                APIMagento.HttpWebResposta oTXT = new APIMagento.HttpWebResposta();

                string sDebug = "N";
                Publicas.objINI.VarInis("Debug", "OBDALIN eCommerce MagentoAPI", ref sDebug, Path.Combine(Environment.CurrentDirectory, "online.ini"), "R");

                if (sDebug == "S" && File.Exists("MagentoAPI_getpedidoid.txt"))
                {
                    oTXT.StatusCode = System.Net.HttpStatusCode.OK;
                    oTXT.Content = File.ReadAllText("MagentoAPI_getpedidoid.txt");
                }
                else
                {
                    oTXT = oAPIMagento.ExecutarMetodo(APIMagento.enumAPIMagento_Metodos.GetPedidos, orderId.ToString(), "");
                }

                if (oTXT != null && oTXT.StatusCode == System.Net.HttpStatusCode.OK && !string.IsNullOrEmpty(oTXT.Content))
                {
                    File.AppendAllText("MagentoAPI_PEDIDOID_" + Publicas.objDATA.DToS(DateTime.Now) + ".TXT", oTXT.Content + "\n\n");
                    oPedidos = oJSONAux.GerarJSonToClass<MagentoPedido>(oTXT.Content);

                    // A replayed order is changed so repeated test runs look like new orders.
                    // created_at keeps its time but takes today's date. increment_id gets a "4"
                    // prefix, so "1000001" becomes "41000001", and each order_id gets "44", so 12
                    // becomes 4412.
                    if (oPedidos != null && sDebug == "S" && File.Exists("MagentoAPI_getpedidoid.txt"))
                    {
                        string data = oPedidos.created_at.Replace("-", "");
                        data = Publicas.objDATA.DToS(DateTime.Now) + " " + Publicas.objSTR.RetString(data, " ", 2);

                        oPedidos.created_at = data;
                        oPedidos.increment_id = "4" + oPedidos.increment_id;
                        foreach (ItemsPedidos oItem in oPedidos.items)
                        {
                            oItem.order_id = Convert.ToInt32("44" + oItem.order_id.ToString());
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                oPedidos = null;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("MagentoAPI\n(JSONGetPedidoId)\n" + ex.Message, true);
                throw new Exception("MagentoAPI\n(JSONGetPedidoId)\n" + ex.Message);
            }

            return oPedidos;
        }

        /// <summary>
        /// Lists orders whose status equals "complete", limited to increment_id and the line order
        /// ids. With debug set, the list is read from MagentoAPI_getpedidos.txt instead. Raw
        /// replies are appended to a per-day log file. Returns null for a non-OK status or an empty
        /// body and rethrows exceptions.
        /// </summary>
        private MagentoPedidos JSONGetPedidos()
        {
            MagentoPedidos oPedidos = null;

            try
            {
                APIMagento.HttpWebResposta oTXT = new APIMagento.HttpWebResposta();
                bool sVerificarErro = false;

                string sDebug = "N";
                Publicas.objINI.VarInis("Debug", "OBDALIN eCommerce MagentoAPI", ref sDebug, Path.Combine(Environment.CurrentDirectory, "online.ini"), "R");

                if (sDebug == "S" && File.Exists("MagentoAPI_getpedidos.txt"))
                {
                    oTXT.StatusCode = System.Net.HttpStatusCode.OK;
                    oTXT.Content = File.ReadAllText("MagentoAPI_getpedidos.txt");
                }
                else
                {
                    oTXT = oAPIMagento.ExecutarMetodo(APIMagento.enumAPIMagento_Metodos.GetPedidos, "?" +
                            "searchCriteria[filterGroups][0][filters][0][field]=status" +
                            "&searchCriteria[filterGroups][0][filters][0][value]=complete" +
                            "&searchCriteria[filterGroups][0][filters][0][conditionType]=eq" +
                            "&fields=items[increment_id,items[order_id]]",
                            "");
                }

                if (oTXT != null && oTXT.StatusCode == System.Net.HttpStatusCode.OK && !string.IsNullOrEmpty(oTXT.Content))
                {
                    File.AppendAllText("MagentoAPI_PEDIDOS_" + Publicas.objDATA.DToS(DateTime.Now) + ".TXT", oTXT.Content + "\n\n");
                    oPedidos = oJSONAux.GerarJSonToClass<MagentoPedidos>(oTXT.Content);
                }
                else
                {
                    sVerificarErro = true;
                }
            }
            catch (Exception ex)
            {
                oPedidos = null;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("MagentoAPI\n(JSONGetPedidos)\n" + ex.Message, true);
                throw new Exception("MagentoAPI\n(JSONGetPedidos)\n" + ex.Message);
            }

            return oPedidos;
        }

        /// <summary>
        /// Reads the shipping policies through Comunicar. A non-200 status or an empty body returns
        /// the empty object created at the start, not null. Null comes back only when Comunicar
        /// returns null or the body does not parse.
        /// </summary>
        public JSON.Transportadora_Retorno.Rootobject JSONGetTransportadoras()
        {
            JSON.Transportadora_Retorno.Rootobject oCompleto = null;
            try
            {
                oCompleto = new JSON.Transportadora_Retorno.Rootobject();
                JSON.RetornoHTTP.Rootobject oTXT = new JSON.RetornoHTTP.Rootobject();
                bool sVerificarErro = false;

                oTXT = Comunicar(enumMagentoAPI_Funcoes.Transportadoras, "");
                if (oTXT != null)
                {
                    if (oTXT.RetornoCodigo == 200)
                    {
                        if (oTXT.APIRestResult == string.Empty)
                        {
                            sVerificarErro = true;
                        }
                        else
                        {
                            oCompleto = oJSONAux.GerarJSonToClass<JSON.Transportadora_Retorno.Rootobject>(oTXT.APIRestResult);

                            if (oCompleto == null)
                            {
                                sVerificarErro = true;
                            }
                        }
                    }
                    else
                    {
                        sVerificarErro = true;
                    }

                    if (sVerificarErro) // Verificar se o retorno no é de Erro
                    {
                        VerificarRetornoAPI(oTXT);
                    }
                }
                else
                {
                    oCompleto = null;
                }

            }
            catch (Exception ex)
            {
                oCompleto = null;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("MagentoAPI\n(JSONGetTransportadoras)\n" + ex.Message, true);
                throw new Exception("MagentoAPI\n(JSONGetTransportadoras)\n" + ex.Message);
            }

            return oCompleto;
        }

        /// <summary>
        /// Requests an order state change and returns true only for a 200 reply whose body is
        /// "true" in any letter case. Comunicar keeps only the order id from the tab-separated text
        /// for PedidosAlterarStatus and sends no body.
        /// </summary>
        private bool JSONPostPedidos(string sOrderId, enumMagentoAPI_OrderChange enumStatus)
        {
            JSON.RetornoHTTP.Rootobject oTXT;
            bool sVerificarErro;
            bool _bRetorno = false;

            try
            {
                oTXT = new JSON.RetornoHTTP.Rootobject();
                sVerificarErro = false;

                oTXT = Comunicar(enumMagentoAPI_Funcoes.PedidosAlterarStatus, sOrderId.ToString() + "\t" + enumStatus.ToString().Replace("_", "-"));

                if (oTXT != null)
                {
                    if (oTXT.RetornoCodigo == 200)
                    {
                        if (oTXT.APIRestResult.ToLower() == "true")
                        {
                            _bRetorno = true;
                        }
                        else
                        {
                            sVerificarErro = true;
                        }
                    }
                    else
                    {
                        sVerificarErro = true;
                    }

                    if (sVerificarErro) // Verificar se o retorno no é de Erro
                    {
                        VerificarRetornoAPI(oTXT);
                    }
                }

            }
            catch (Exception ex)
            {
                _bRetorno = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("MagentoAPI\n(JSONPostPedidos)\n" + ex.Message, true);
                throw new Exception("MagentoAPI\n(JSONPostPedidos)\n" + ex.Message);
            }

            return _bRetorno;
        }

        /// <summary>
        /// Posts invoice data for one sale: the document number, "K" first and then "N" from
        /// GetInvoiceNumberOrKey, the value in cents and the current UTC time. On 200 it returns
        /// the parsed reply and sets sRecibo to its receipt. On 404 it returns a new object
        /// carrying only the order id. In every other case it returns null.
        /// </summary>
        private JSON.Pedidos_Invoice_Retorno.Rootobject JSONPostPedidosInvoice(DataRow oVenda, ref string sRecibo)
        {
            JSON.Pedidos_Invoice_envio.Rootobject oEnvio;
            JSON.RetornoHTTP.Rootobject oTXT;
            JSON.Pedidos_Invoice_Retorno.Rootobject oCompleto = null;
            sRecibo = "";

            try
            {
                oEnvio = new JSON.Pedidos_Invoice_envio.Rootobject();
                oTXT = new JSON.RetornoHTTP.Rootobject();
                bool sVerificarErro = false;

                oEnvio.invoiceNumber = GetInvoiceNumberOrKey("K", oVenda);
                if (string.IsNullOrEmpty(oEnvio.invoiceNumber))
                    oEnvio.invoiceNumber = GetInvoiceNumberOrKey("N", oVenda);
                // Convert.ToInt32 on a decimal rounds to the nearest even integer at exact halves,
                // so 150.75 gives 15075 and 10.005 gives 1000.
                oEnvio.invoiceValue = Convert.ToInt32((decimal)oVenda["vlr_venda"] * 100);
                // The "s" format is sortable ISO 8601 without a zone designator, although the
                // value is UTC.
                oEnvio.issuanceDate = DateTime.UtcNow.ToString("s");

                string sEnvio = oJSONAux.GerarClassToJSON<JSON.Pedidos_Invoice_envio.Rootobject>(oEnvio);

                if (!string.IsNullOrEmpty(sEnvio))
                {
                    oTXT = Comunicar(enumMagentoAPI_Funcoes.PedidosInvoice, oVenda["nro_ecommerce"].ToString() + "\t" + sEnvio);

                    if (oTXT != null)
                    {
                        if (oTXT.RetornoCodigo == 200)
                        {
                            if (oTXT.APIRestResult != string.Empty)
                            {
                                oCompleto = oJSONAux.GerarJSonToClass<JSON.Pedidos_Invoice_Retorno.Rootobject>(oTXT.APIRestResult);

                                if (oCompleto != null)
                                {
                                    sRecibo = oCompleto.receipt;
                                }

                                sVerificarErro = oCompleto == null;
                            }
                            else
                            {
                                sVerificarErro = true;
                            }
                        }
                        else
                        {
                            if (oTXT.RetornoCodigo == 404)
                            {
                                oCompleto = new JSON.Pedidos_Invoice_Retorno.Rootobject();
                                oCompleto.orderId = oVenda["nro_ecommerce"].ToString();
                            }
                            sVerificarErro = true;
                        }

                        if (sVerificarErro) // Verificar se o retorno no é de Erro
                        {
                            VerificarRetornoAPI(oTXT);
                        }
                    }
                }
                else
                {
                    oeComm.onDisplayMessage("MagentoAPI\n(JSONPostPedidosInvoice)\nER-GerarJSON (Pedido-ID: " + oVenda["nro_ecommerce"].ToString() + ")", true);
                }

            }
            catch (Exception ex)
            {
                oCompleto = null;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("MagentoAPI\n(JSONPostPedidosInvoice)\n" + ex.Message, true);
                throw new Exception("MagentoAPI\n(JSONPostPedidosInvoice)\n" + ex.Message);
            }

            return oCompleto;
        }

        /// <summary>
        /// Marks an order ready for handling on the store. The trailing tab leaves the second field
        /// empty, so Comunicar appends nothing to the start-handling path. Returns true only for a
        /// 200 reply whose body is "true".
        /// </summary>
        private bool JSONPostPedidosProntoParaManuseio(string sOrderId)
        {
            JSON.RetornoHTTP.Rootobject oTXT;
            bool sVerificarErro;
            bool _bRetorno = false;

            try
            {
                oTXT = new JSON.RetornoHTTP.Rootobject();
                sVerificarErro = false;

                oTXT = Comunicar(enumMagentoAPI_Funcoes.PedidosProntoParaManuseio, sOrderId.ToString() + "\t");

                if (oTXT != null)
                {
                    if (oTXT.RetornoCodigo == 200)
                    {
                        if (oTXT.APIRestResult.ToLower() == "true")
                        {
                            _bRetorno = true;
                        }
                        else
                        {
                            sVerificarErro = true;
                        }
                    }
                    else
                    {
                        sVerificarErro = true;
                    }

                    if (sVerificarErro) // Verificar se o retorno no é de Erro
                    {
                        VerificarRetornoAPI(oTXT);
                    }
                }

            }
            catch (Exception ex)
            {
                _bRetorno = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("MagentoAPI\n(JSONPostPedidosProntoParaManuseio)\n" + ex.Message, true);
                throw new Exception("MagentoAPI\n(JSONPostPedidosProntoParaManuseio)\n" + ex.Message);
            }

            return _bRetorno;
        }

        /// <summary>
        /// Sends a sale's tracking number to the invoice path of its order. The invoice segment
        /// uses the same "K" then "N" number as the invoice post, and the tracking URL is a fixed
        /// lookup address with the number appended. Returns true, with sRecibo set from the reply,
        /// only for a 200 reply whose body parses. Other replies only go through
        /// VerificarRetornoAPI.
        /// </summary>
        private bool JSONPostPedidosTracking(DataRow drVenda, ref string sRecibo)
        {
            JSON.Pedidos_Tracking_Envio.Rootobject oEnvio;
            JSON.Pedidos_Invoice_Retorno.Rootobject oCompleto = null;
            JSON.RetornoHTTP.Rootobject oTXT;
            bool sVerificarErro;
            bool _bRetorno = false;

            try
            {
                oEnvio = new JSON.Pedidos_Tracking_Envio.Rootobject();
                oTXT = new JSON.RetornoHTTP.Rootobject();
                sVerificarErro = false;

                string sEnvio, sOrderId;
                string sCode = GetInvoiceNumberOrKey("K", drVenda);
                if (string.IsNullOrEmpty(sCode))
                {
                    sCode = GetInvoiceNumberOrKey("N", drVenda);
                }

                sOrderId = drVenda["nro_ecommerce"].ToString();
                oEnvio.trackingNumber = drVenda["nro_track"].ToString();
                oEnvio.trackingUrl = "https://www.linkcorreios.com.br/?id=" + oEnvio.trackingNumber;

                sEnvio = oJSONAux.GerarClassToJSON<JSON.Pedidos_Tracking_Envio.Rootobject>(oEnvio);

                if (!string.IsNullOrEmpty(sEnvio))
                {
                    oTXT = Comunicar(enumMagentoAPI_Funcoes.PedidosTracking, sOrderId.ToString() + "\t" + sCode.ToString() + "\t" + sEnvio);

                    if (oTXT != null)
                    {
                        if (oTXT.RetornoCodigo == 200)
                        {
                            if (oTXT.APIRestResult != string.Empty)
                            {
                                oCompleto = oJSONAux.GerarJSonToClass<JSON.Pedidos_Invoice_Retorno.Rootobject>(oTXT.APIRestResult);
                                if (oCompleto != null)
                                {
                                    sRecibo = oCompleto.receipt;
                                    _bRetorno = true;
                                }

                                sVerificarErro = oCompleto == null;
                            }
                            else
                            {
                                sVerificarErro = true;
                            }
                        }
                        else
                        {
                            sVerificarErro = true;
                        }

                        if (sVerificarErro) // Verificar se o retorno no é de Erro
                        {
                            VerificarRetornoAPI(oTXT);
                        }
                    }
                }
                else
                {
                    oeComm.onDisplayMessage("MagentoAPI\n(JSONPostPedidos)\nER-GerarJSON (Pedido-ID: " + sOrderId + ")", true);
                }

            }
            catch (Exception ex)
            {
                _bRetorno = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("MagentoAPI\n(JSONPostPedidosTracking)\n" + ex.Message, true);
                throw new Exception("MagentoAPI\n(JSONPostPedidosTracking)\n" + ex.Message);
            }

            return _bRetorno;
        }

        /// <summary>
        /// Updates one product's price and stock through the helper, keyed by the trimmed
        /// cod_produto. Prices are truncated to two decimals, and the promotion price wins when
        /// above zero: sale 19.999 with promotion 0 sends 19.99. Stock is cut to an int, with
        /// negatives sent as 0: 3.7 sends 3 and −2 sends 0. Each field is included only when its
        /// setting is on. Success needs a 200 reply with a non-empty body.
        /// </summary>
        private bool JSONPutProdutoByEAN(DataRow drProd)
        {
            MagentoProdutosUpdate oProd;
            APIMagento.HttpWebResposta oTXT;
            bool sVerificarErro;
            bool _bRetorno = false;

            try
            {
                oProd = new MagentoProdutosUpdate();
                oTXT = new APIMagento.HttpWebResposta();
                sVerificarErro = false;

                decimal dDtaVenda = 0;
                decimal dDtaVendaPromocao = 0;
                string sEnvio;
                int sEstoque = (int)(decimal)drProd["QTA_ESTOQUE"];

                dDtaVenda = (decimal)drProd["VALOR_VENDA"];
                dDtaVenda = Publicas.objAUX.Trunca(dDtaVenda, 2);

                dDtaVendaPromocao = (decimal)drProd["VALOR_PROMOCAO"];
                dDtaVendaPromocao = Publicas.objAUX.Trunca(dDtaVendaPromocao, 2);

                oProd.product = new MagentoProduct();

                if (oDadoseCommerce.Preco)
                {
                    oProd.product.price = (float)(dDtaVendaPromocao > 0 ? dDtaVendaPromocao : dDtaVenda);
                }

                if (oDadoseCommerce.Estoque)
                {
                    oProd.product.extension_attributes = new Extension_AttributesUpdate() { stock_item = new Stock_ItemUpdate() { qty = (sEstoque < 0 ? 0 : sEstoque) } };
                }

                sEnvio = oJSONAux.GerarClassToJSON<MagentoProdutosUpdate>(oProd, true);

                if (!string.IsNullOrWhiteSpace(sEnvio))
                {
                    oTXT = oAPIMagento.ExecutarMetodo(APIMagento.enumAPIMagento_Metodos.UpdateProduto, drProd["cod_produto"].ToString().Trim(), sEnvio);

                    if (oTXT != null)
                    {
                        if (oTXT.StatusCode == System.Net.HttpStatusCode.OK)
                        {
                            if (!string.IsNullOrEmpty(oTXT.Content))
                            {
                                _bRetorno = true;
                            }
                            else
                            {
                                sVerificarErro = true;
                            }
                        }
                        else
                        {
                            sVerificarErro = true;
                        }
                    }
                }
                else
                {
                    oeComm.onDisplayMessage("MagentoAPI\n(JSONPutProdutoByEAN)\nER-GerarJSON (Prod: " + drProd["COD_PRODUTO"] + ")", true);
                }
            }
            catch (Exception ex)
            {
                _bRetorno = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("MagentoAPI\n(JSONPutProdutoByEAN)\n" + ex.Message, true);
                throw new Exception("MagentoAPI\n(JSONPutProdutoByEAN)\n" + ex.Message);
            }

            return _bRetorno;
        }

        #endregion

        #region Executar

        /// <summary>
        /// Reads or writes (sGravarLer) this integration's settings for the current store through
        /// ProPublicas.Configuracao, one key per field. The three flags are stored as "S"/"N" and
        /// turned back into booleans afterwards. Only the keys listed here pass through it. The log
        /// shows the password as asterisks when it is set.
        /// </summary>
        public static void DadosConfiguracao(IWin32Window wTela, eCommerce.eCommerceAtivos oAtivos, Auxiliar.TipoConexao tpConexao, string sGravarLer)
        {
            try
            {
                string sEº = Publicas.enumeCommerce.MagentoAPI.ToString();
                string dDesc = Publicas.enumeCommerce.MagentoAPI.EnumDescription();
                string tVariavel = "";

                ProPublicas.Configuracao(wTela, sEº, "URL", ref oAtivos.URL, ProPublicas.ConfiguracaoEnum.String, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sEº, "Usuario", ref oAtivos.Usuario, ProPublicas.ConfiguracaoEnum.String, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sEº, "Senha", ref oAtivos.Senha, ProPublicas.ConfiguracaoEnum.String, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sEº, "Vendedor Padrao", ref oAtivos.VendedorPadrao, ProPublicas.ConfiguracaoEnum.String, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sEº, "Contato Padrao", ref oAtivos.ContatoPadrao, ProPublicas.ConfiguracaoEnum.String, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                tVariavel = (oAtivos.Preco ? "S" : "N");
                ProPublicas.Configuracao(wTela, sEº, "Preco", ref tVariavel, ProPublicas.ConfiguracaoEnum.String, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                oAtivos.Preco = (tVariavel == "S");
                tVariavel = (oAtivos.Estoque ? "S" : "N");
                ProPublicas.Configuracao(wTela, sEº, "Estoque", ref tVariavel, ProPublicas.ConfiguracaoEnum.String, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                oAtivos.Estoque = (tVariavel == "S");
                tVariavel = (oAtivos.Venda ? "S" : "N");
                ProPublicas.Configuracao(wTela, sEº, "Venda", ref tVariavel, ProPublicas.ConfiguracaoEnum.String, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                oAtivos.Venda = (tVariavel == "S");

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss"));
                eCommerce._sbLog.AppendLine(" \t\t\tURL           : " + oAtivos.URL);
                eCommerce._sbLog.AppendLine(" \t\t\tUSUARIO       : " + oAtivos.Usuario);
                eCommerce._sbLog.AppendLine(" \t\t\tSENHA         : " + (string.IsNullOrEmpty(oAtivos.Senha) ? "" : "********"));
                eCommerce._sbLog.AppendLine(" \t\t\tVEN PADRAO    : " + oAtivos.VendedorPadrao);
                eCommerce._sbLog.AppendLine(" \t\t\tCTO PADRAO    : " + oAtivos.ContatoPadrao);
                eCommerce._sbLog.AppendLine(" \t\t\tPRECO         : " + oAtivos.Preco.ToString());
                eCommerce._sbLog.AppendLine(" \t\t\tESTOQUE       : " + oAtivos.Estoque.ToString());
                eCommerce._sbLog.AppendLine(" \t\t\tVENDA         : " + oAtivos.Venda.ToString());
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsMagentoAPI.DadosConfiguracao");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                throw new Exception("clsMagentoAPI.DadosConfiguracao: " + ex.Message);
            }
        }

        /// <summary>
        /// Resets every setting to empty or off, except Preco and Estoque, which default to on.
        /// When either of two source files exists two directories above the working directory, URL,
        /// user and password get placeholder values instead.
        /// </summary>
        public static void DefaultDadosConfiguracao(eCommerce.eCommerceAtivos oAtivos)
        {
            oAtivos.URL = "";
            oAtivos.Usuario = "";
            oAtivos.Senha = "";
            oAtivos.URLToken = "";
            oAtivos.LojaNumeroCRF = "";
            oAtivos.Scope = "";
            oAtivos.ClientId = "";
            oAtivos.Chave = "";
            oAtivos.Token = "";
            oAtivos.TokenValidade = "";
            oAtivos.TokenType = "";
            oAtivos.DataResetCatalog = "";
            oAtivos.VendedorPadrao = "";
            oAtivos.ContatoPadrao = "";
            oAtivos.Cadastrar = false;
            oAtivos.Preco = true;
            oAtivos.Estoque = true;
            oAtivos.Venda = false;
            oAtivos.Correio = false;
            oAtivos.oDadosCorreio = null;

            if (File.Exists("..\\..\\FormEvteVik.vb") || File.Exists("..\\..\\Form1.cs"))
            {
                oAtivos.URL = "https://loja.example";
                oAtivos.Usuario = "usuario.teste";
                oAtivos.Senha = "SENHA_AQUI";
            }
        }

        /// <summary>
        /// Runs one sync pass: "U" uploads products, invoice states and tracking numbers, each only
        /// when its flag is on, and "D" downloads orders. The local connection is required for
        /// both, and downloads also need the cloud connection, which BD_Cliente uses. Exceptions
        /// are shown and kept in _sMensagem, not rethrown, and both connections are closed on every
        /// exit.
        /// </summary>
        public void Executar(string psIntegracao)
        {
            try
            {
                IniciarAPI();
                if (clsPublicas.ConectarBancoDados(oeComm, Auxiliar.TipoConexao.Local))
                {
                    if (ProPublicas.sCodLoja == string.Empty)
                    {
                        oeComm.onDisplayMessage("MagentoAPI\n(Executar)\nContrato não Informado !", true);
                    }
                    else if (psIntegracao == "U")
                    {
                        #region UPLOAD DE DADOS
                        // Cadastrar alone also enters Subir_DadosProdutos, which sends nothing
                        // unless Preco or Estoque is on.
                        if (oDadoseCommerce.Cadastrar || oDadoseCommerce.Preco || oDadoseCommerce.Estoque)
                        {
                            if (!eCommerce.bTerminar && !eCommerce.bSuspend)
                            {
                                Subir_DadosProdutos();
                            }
                        }
                        if (oDadoseCommerce.Venda)
                        {
                            if (!eCommerce.bTerminar && !eCommerce.bSuspend)
                            {
                                Subir_VendasStatus();
                            }
                        }
                        if (oDadoseCommerce.Correio)
                        {
                            if (!eCommerce.bTerminar && !eCommerce.bSuspend)
                            {
                                Subir_Etiquetas();
                            }
                        }
                        #endregion
                    }
                    else if (psIntegracao == "D")
                    {
                        #region DOWNLOAD DE DADOS
                        if (clsPublicas.ConectarBancoDados(oeComm, Auxiliar.TipoConexao.Nuvem))
                        {
                            if (oDadoseCommerce.Venda)
                            {
                                if (!eCommerce.bTerminar && !eCommerce.bSuspend)
                                {
                                    Baixar_Vendas();
                                }
                            }
                        }
                        #endregion
                    }
                }
            }
            catch (Exception ex)
            {
                _sMensagem = "Executar: \n" + ex.Message;
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsMagentoAPI.Executar");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("MagentoAPI\n" + ex.Message, true);
            }
            finally
            {
                clsPublicas.DesconectarBancoDados(Auxiliar.TipoConexao.Local);
                clsPublicas.DesconectarBancoDados(Auxiliar.TipoConexao.Nuvem);
            }
        }

        /// <summary>
        /// Opens the carrier label screen after loading the carrier configuration. Being async
        /// void, it returns to the caller at the first await. Its exceptions are handled by its own
        /// catch as message boxes, and the finally that disconnects runs only after the awaited
        /// work ends.
        /// </summary>
        public async void FuncaoAdministrativa(enumMagentoAPI_ADM enumFuncao, eCommerce.eCommerceAtivos oAtivo)
        {
            try
            {
                if (clsPublicas.ConectarBancoDados(oeComm, oeComm.ConectarEm))
                {
                    if (ProPublicas.sCodLoja == string.Empty)
                    {
                        oeComm.onDisplayMessage("MagentoAPI\n(Executar)\nContrato não Informado !", true);
                        return;
                    }

                    switch (enumFuncao)
                    {
                        case enumMagentoAPI_ADM.Correios:
                            #region Dados Auxiliares
                            // Loads the carrier configuration in the background while the
                            // connection opened above stays open.
                            List<eCommerce.DadosTransportador> olsCorreiosCfg = await PreencheClassConfiguracaoTransportadoras();

                            if (olsCorreiosCfg != null && olsCorreiosCfg.Count > 0)
                            {
                                FormGerarEtiquetas formVouCorreios = new FormGerarEtiquetas();

                                formVouCorreios._oAtivo = oAtivo;
                                formVouCorreios._oEcommerce = oeComm;
                                formVouCorreios._lsCorreiosCfg = olsCorreiosCfg;

                                formVouCorreios.ShowDialog(oeComm.Tela);
                            }
                            else
                            {
                                MessageBox.Show(oeComm.Tela, "Dados do Correio não Configurados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                            }
                            #endregion
                            break;
                        default:
                            break;
                    }
                }
                else
                {
                    MessageBox.Show(oeComm.Tela, "FuncaoAdministrativa: \nNão foi Possível Conectar a Base de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }

            }
            catch (Exception ex)
            {
                MessageBox.Show(oeComm.Tela, "FuncaoAdministrativa: \n" + ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                clsPublicas.DesconectarBancoDados(oeComm.ConectarEm);
            }
        }

        /// <summary>
        /// Loads the carrier settings rows for this integration on a worker thread while a progress
        /// message is shown. Rows are grouped into one DadosTransportador per third "_"-separated
        /// field of dsc_chave, so keys "A_B_K1_CODSERV" and "A_B_K1_IMGSIMBOLO" both fill entry
        /// "K1". Returns null when no rows exist and rethrows failures. The message window is
        /// released, and its task awaited, on every exit.
        /// </summary>
        public async Task<List<eCommerce.DadosTransportador>> PreencheClassConfiguracaoTransportadoras()
        {
            DataTable dtDados = new DataTable();
            string sSecao = Publicas.enumeCommerce.MagentoAPI.ToString();
            List<eCommerce.DadosTransportador> lsResult = null;
            Auxiliares.clsMensagem oMSG = null;

            try
            {
                oMSG = new Auxiliares.clsMensagem();
                oMSG.Mensagem("Verificando Configuração !", 0, null);

                await Task.Run(() => dtDados = clsPublicas.DadosConfiguracaoTransportadoras(sSecao, null, "R", oeComm));

                if (dtDados != null && dtDados.Rows.Count > 0)
                {
                    string sChave;
                    long iNumero = 0;
                    int iConta = -1;
                    lsResult = new List<eCommerce.DadosTransportador>();

                    foreach (DataRow dr in dtDados.Rows)
                    {
                        sChave = dr["dsc_chave"].ToString();
                        string sValor = dr["dsc_valor"].ToString();

                        sChave = (Publicas.objSTR.RetString(sChave, "_", 3).Trim());

                        iConta = lsResult.FindIndex(oItem => oItem.CodigoeCommerce == sChave);

                        if (iConta < 0)
                        {
                            lsResult.Add(new eCommerce.DadosTransportador());
                            iConta = lsResult.Count() - 1;
                        }
                        if (iConta > -1)
                        {
                            lsResult[iConta].CodigoeCommerce = sChave;
                            if (dr["dsc_chave"].ToString().IndexOf("CODSERV") > -1)
                            {
                                // CODSERV values are "code - name - number" split at hyphens, so
                                // "A1 - Servico - 77" gives code "A1", name "Servico" and service
                                // id 77. TryParse sets iNumero to 0 when the third part is not a
                                // number.
                                Int64.TryParse(Publicas.objSTR.RetString(sValor, "-", 3).Trim(), out iNumero);

                                lsResult[iConta].CodigoCorreios = (Publicas.objSTR.RetString(sValor, "-", 1)).Trim();
                                lsResult[iConta].NomeCorreios = (Publicas.objSTR.RetString(sValor, "-", 2)).Trim();
                                lsResult[iConta].idServicoCorreios = iNumero;
                            }
                            else if (dr["dsc_chave"].ToString().IndexOf("IMGSIMBOLO") > -1)
                            {
                                lsResult[iConta].ImagemCorreios = sValor;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                lsResult = null;
                throw new Exception("PreencheClassConfiguracaoTransportadoras: \n" + ex.Message);
            }
            finally
            {
                if (oMSG != null)
                {
                    oMSG.ReleaseWindow();
                    await oMSG.oMensagemTask;
                }
            }

            return lsResult;
        }

        /// <summary>
        /// Turns the shipping policies into DadosTransportador entries built from each policy's
        /// trimmed id and name. Returns null when there are none. A policy without an id or a name
        /// throws, and the exception is rethrown.
        /// </summary>
        public List<eCommerce.DadosTransportador> GetTransportador()
        {
            List<eCommerce.DadosTransportador> _oRetorno = null;

            JSON.Transportadora_Retorno.Rootobject oDados = null;

            try
            {
                oDados = JSONGetTransportadoras();
                if (oDados != null && oDados.items != null && oDados.items.Count() > 0)
                {
                    _oRetorno = new List<eCommerce.DadosTransportador>();
                    foreach (JSON.Transportadora_Retorno.Item oTransportadora in oDados.items)
                    {
                        _oRetorno.Add(new eCommerce.DadosTransportador("", oTransportadora.id.Trim(), 0, "", "", oTransportadora.name.Trim()));
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception("clsMagentoAPI.GetTransportador\n" + ex.Message);
            }

            return _oRetorno;
        }

        #endregion
    }
}
