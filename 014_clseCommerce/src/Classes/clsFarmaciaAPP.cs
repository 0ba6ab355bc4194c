/*
 * Synchronizes a store with the FarmaciaAPP partner API: it uploads offer prices and stock, pulls
 * orders that are ready for handling into the local sales tables, and posts invoice and tracking
 * data back for finished sales. Executar is the entry point; it connects the databases, then runs
 * the upload steps (Subir_*) or the download step (Baixar_Vendas), depending on its flag and the
 * switches in oDadoseCommerce. Every remote call goes through Comunicar, which turns an
 * enumFarmaciaAPP_Funcoes value into an HTTP verb and path, renews the bearer token when it is
 * missing or expired, and returns status code and body. The BD_* methods build SQL text from
 * clsComandos templates and run it on the shared clsPublicas commands. A control file of
 * per-product hashes decides which offers changed since the last run. The stop flags
 * eCommerce.bTerminar and eCommerce.bSuspend are checked between items so that a run can end
 * early.
 */
using Auxiliares;
using clseCommerce.DTO;
using Conexao;
using System;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Net;
using System.Windows.Forms;
using static Auxiliares.Publicas;
using System.Net.Http;
using Almevik;
using System.Collections.Generic;
using System.Security.Cryptography;
using clseCommerce.Classes.XML;
using System.Text;
using clseCommerce.Classes.JSON;
using System.IO;
using System.Threading.Tasks;

namespace clseCommerce.Classes
{
    /// <summary>
    /// Keeps per-run state: the settings and token in oDadoseCommerce, the host object oeComm used
    /// for messages and the main window, and the last HTTP request. oeComm and oDadoseCommerce must
    /// be assigned before any method runs, because almost every path reads settings from
    /// oDadoseCommerce and reports errors through oeComm.
    /// </summary>
    class clsFarmaciaAPP
    {
        /// <summary>
        /// A new request object is created on every Comunicar call, so this field only holds the
        /// most recent one; ReiniciarWC clears it.
        /// </summary>
        private HttpWebRequest _apiFarmaciaAPP;

        /// <summary>
        /// Holds the text of the last error caught by Comunicar, IniciarWC or Executar, each
        /// prefixed with that method's name, so the caller can read it after a failure.
        /// </summary>
        public string _sMensagem = String.Empty;
        public Data _oData = new Data();

        /// <summary>
        /// Helper used for every JSON and XML conversion in this class, in both directions:
        /// responses into DTO classes, and request bodies and control files into text.
        /// </summary>
        private clsXMLJSonClass oJSONAux;

        /// <summary>
        /// Host object that receives every status and error message through onDisplayMessage; it
        /// also supplies the owner window (Tela) and the connection target (ConectarEm) used by
        /// FuncaoAdministrativa.
        /// </summary>
        public eCommerce oeComm;
        /// <summary>
        /// Active settings for this integration: URLs, credentials, token, feature switches and the
        /// default seller. Comunicar and Subir_DadosProdutos change the token and reset-date fields
        /// and write them back through DadosConfiguracao.
        /// </summary>
        public eCommerce.eCommerceAtivos oDadoseCommerce;

        /// <summary>
        /// Administrative actions offered by FuncaoAdministrativa; only the label-generation entry
        /// exists, and it opens the label form.
        /// </summary>
        public enum enumFarmaciaAPP_ADM
        {
            [Description("Correios - Etiqueta/Rastreio")]
            Correios = 0
        };

        /// <summary>
        /// Names each remote operation. Comunicar looks up the enumFarmaciaAPP_Metodos member with
        /// the same name, so a new operation needs a member with the same name in both enums;
        /// otherwise ToEnumFromString has nothing to match.
        /// </summary>
        public enum enumFarmaciaAPP_Funcoes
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
        /// Each Description holds "VERB path": Comunicar takes the text before the first space as
        /// the HTTP method and the text after it as the path, relative to oDadoseCommerce.URL.
        /// Placeholders in braces ({orderId}, {invoiceNumber}, {offset}, {rows}, {nomedaconta}) are
        /// filled in by Comunicar's switch; descriptions that end in "/" or "=" get the caller's
        /// text appended.
        /// </summary>
        public enum enumFarmaciaAPP_Metodos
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

            /// <summary>
            /// The path part is empty, so the token request goes to oDadoseCommerce.URLToken itself
            /// rather than to a path under it.
            /// </summary>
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
            /// The only absolute address in this enum: Comunicar's Preco case uses it as the whole
            /// base URL after filling {nomedaconta} with oDadoseCommerce.Usuario, instead of
            /// appending it to the configured URL.
            /// </summary>
            [Description("PUT https://api.FarmaciaAPP.com/{nomedaconta}/pricing/prices/")]
            Preco = 14,

            /// <summary>
            /// The caller passes "offset;rows" separated by a semicolon, for example "0;50", which
            /// Comunicar places into the two query placeholders.
            /// </summary>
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
            Transportadoras = 20
        }

        /// <summary>
        /// Target states for the status-change call. JSONPostPedidos sends the name with
        /// underscores turned into hyphens, so ready_for_handling becomes "ready-for-handling".
        /// </summary>
        public enum enumFarmaciaAPP_OrderChange
        {
            order_completed = 0,
            start_handling = 1,
            handling = 2,
            ready_for_handling = 3,
            cancel = 4
        }

        /// <summary>
        /// Order states as the API reports them once underscores become hyphens. Baixar_Vendas and
        /// JSONGetPedidos both compare against ready_for_handling written that way.
        /// </summary>
        public enum enumFarmaciaAPP_OrderStatus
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
        /// Only the JSON/XML helper is created here. oeComm and oDadoseCommerce stay null until the
        /// caller assigns them.
        /// </summary>
        public clsFarmaciaAPP()
        {
            oJSONAux = new clsXMLJSonClass();
        }

        #region BD

        /// <summary>
        /// Writes the new e-commerce status and the receipt for one local sale through the local
        /// command, with SQL parameters rather than text substitution. It returns false and shows
        /// the message when the write fails or throws. Subir_VendasStatus calls it with "Q" after
        /// the invoice post.
        /// </summary>
        private bool BD_AlteraStatuseCommerce(string sStatus, DataRow drVenda, string sRecibo)
        {
            bool bResult = false;
            try
            {
                string sSQL = "";

                sSQL += clsComandos.UpdateStatuseCommerce();

                // The control number prefers the document number ("K"). When the sale has only a
                // coupon counter or just its quote number, "K" yields null, and the "N" lookup
                // supplies that value instead.
                var key_invoicenumber = GetInvoiceNumberOrKey("K", drVenda);

                if (string.IsNullOrEmpty(key_invoicenumber))
                    key_invoicenumber = GetInvoiceNumberOrKey("N", drVenda);

                // The quote date comes from the row as a DateTime and is turned into date-time
                // text by DToST before it is bound, so the column must not be DBNull or the cast
                // throws and the method returns false.
                var dtaorcamento = eCommerce._oData.DToST((DateTime)drVenda["dta_orcamento"]);

                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.CommandText = sSQL;
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codloja", ProPublicas.sCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroorcamento", drVenda["nro_orcamento"].ToString());
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@dtaorcamento", dtaorcamento);                
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroecommerce", drVenda["nro_ecommerce"].ToString());
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codecommerce", oDadoseCommerce.Codigo);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@stsecommerce", sStatus);
                // An empty receipt is replaced by the literal text "ide_recibo_pedido" as the
                // parameter value. A 404 from the invoice post leads here with an empty receipt.
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@iderecibopedido", (sRecibo != string.Empty) ? sRecibo : "ide_recibo_pedido");
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nrocontrole", key_invoicenumber);
                bResult = clsPublicas._oAdoLocal.GenericExecSqlNonQuery(clsPublicas._oComandoLocal);
            }
            catch (Exception ex)
            {
                bResult = false;
                oeComm.onDisplayMessage("FarmaciaAPP\n(BD.BD_AlteraStatuseCommerce)\n" + ex.Message);
            }
            return bResult;
        }

        /// <summary>
        /// Marks a sale's tracking upload as done: it binds the status, store, quote, order number
        /// and the row's tracking number into the UpdateEtiquetaeCommerce template. That template
        /// also receives the status and receipt directly as arguments.
        /// </summary>
        private bool BD_AlteraStatusTrack(string sStatus, string sRecibo, DataRow drVenda)
        {
            bool bResult = false;
            try
            {
                string sSQL = "";
                // Unlike the other status update, status and receipt go into the template builder
                // itself, and the status is also bound again as @stsecommerce below.
                sSQL += clsComandos.UpdateEtiquetaeCommerce(sStatus, sRecibo);

                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.CommandText = sSQL;

                var dtaorcamento = eCommerce._oData.DToST((DateTime)drVenda["dta_orcamento"]);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codloja", ProPublicas.sCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroorcamento", drVenda["nro_orcamento"].ToString());
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@dtaorcamento", dtaorcamento);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroecommerce", drVenda["nro_ecommerce"].ToString());
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codecommerce", oDadoseCommerce.Codigo);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@stsecommerce", sStatus);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nrotrack", drVenda["nro_track"].ToString());

                bResult = clsPublicas._oAdoLocal.GenericExecSqlNonQuery(clsPublicas._oComandoLocal);
            }
            catch (Exception ex)
            {
                bResult = false;
                oeComm.onDisplayMessage("FarmaciaAPP\n(BD.BD_AlteraStatusTrack)\n" + ex.Message);
            }
            return bResult;
        }

        /// <summary>
        /// Creates the customer from an order in the cloud database, looks up its id by CPF/CNPJ,
        /// copies it to the local database when the two are separate, and fills oENT with the
        /// delivery address. It returns the customer id, or "ERRO" on any failure. oENT is filled
        /// before any database work, so it is set even when the result is "ERRO".
        /// </summary>
        private string BD_Cliente(Pedidos_Retorno02.Rootobject oPed, ref DTOEntrega oENT)
        {
            DTOCliente oCli;
            string result = "ERRO";
            string sSQL = "";
            string sSQLLocal = "";
            string sCelular = "";
            string sFone = "";
            string sDDD = "";
            // Tracks which insert is running when an SqlException arrives: "NUVEM" for the cloud
            // insert and lookup, "LOCAL" after that. The catch blocks use it to decide which
            // errors to ignore.
            string sOrigem = "NUVEM";
            sSQLLocal = "";
            string xid = "", xcodconsu = "";

            sSQL += clsComandos.InsertCliente();

            if (oPed.clientProfileData.phone != null)
            {
                // Strips brackets, dots, hyphens and spaces, then drops a "+55" prefix by cutting
                // the first three characters. Example: "+55 (11) 98765-4321" becomes
                // "5511987654321" after cleaning, then "11987654321" after the cut.
                sFone = oPed.clientProfileData.phone.Replace(")", "").Replace("(", "").Replace(".", "").Replace("-", "").Replace(" ", "").Trim();

                if (sFone.IndexOf("+55") > -1)
                    sFone = sFone.Substring(3);

                // A "+" still present after the country-code step marks another country's number;
                // it is kept as a landline of at most 15 characters, with no DDD or mobile number
                // split out.
                if (sFone.IndexOf("+") > -1)
                {
                    sFone = sFone.PadRight(20).Substring(0, 15).Trim();
                }
                else
                {
                    // Numbers of three characters or fewer stay in sFone as they are, and so do
                    // cleaned lengths 4 to 8, which match none of the branches below.
                    if (sFone.Length > 3)
                    {
                        if (sFone.Substring(0, 1) == "0")
                            sFone = sFone.Substring(1);

                        // Nine digits are taken as a mobile number without area code, for example
                        // "987654321". sFone is cleared so the number is stored only as the
                        // mobile.
                        if (sFone.Length == 9)
                        {
                            sCelular = sFone;
                            sFone = "";
                        }
                        else if (sFone.Length == 10)
                        {
                            // Ten digits are read as a two-digit area code plus an eight-digit
                            // landline: "1134567890" gives DDD "11" and phone "34567890".
                            sDDD = sFone.Substring(0, 2);
                            sFone = sFone.Substring(2);
                        }
                        else if (sFone.Length > 10)
                        {
                            // Longer numbers keep their last 11 digits and become the mobile
                            // number with the area code in front. For example "011987654321" loses
                            // its leading zero first, then stays "11987654321". The two-part
                            // concatenation rebuilds the same 11 characters, and sFone and sDDD
                            // are cleared.
                            sFone = RightStr(sFone, 11);
                            sCelular = sFone.Substring(0, 2).Trim() + sFone.Substring(2).Trim();
                            sFone = "";
                            sDDD = "";
                        }
                    }
                }
            }

            oCli = new DTOCliente();
            oCli.bairro = oPed.shippingData.address.neighborhood;
            oCli.cnpjcpf = oPed.clientProfileData.document;
            // Individuals carry their number in document; when that is empty, the corporate
            // document is used, so companies are matched by CNPJ in the lookup below.
            if(string.IsNullOrEmpty(oCli.cnpjcpf))
                oCli.cnpjcpf = (string)oPed.clientProfileData.corporateDocument;
            
            oCli.codloja = ProPublicas.sCodLoja;
            oCli.complemento = (oPed.shippingData.address.complement ?? "").ToString();
            oCli.municipio = oPed.shippingData.address.city;
            oCli.nomelogradouro = oPed.shippingData.address.street;
            oCli.nrocelular = sCelular;
            oCli.nrocep = oPed.shippingData.address.postalCode;
            oCli.nroddd = sDDD;
            oCli.nrofone = sFone;
            oCli.nroimovel = oPed.shippingData.address.number;
            // Null first or last names become empty, so an order with only a first name yields
            // "Name " trimmed only on each part, with a trailing space kept between them.
            oCli.razaosocial = (oPed.clientProfileData.firstName ?? "").ToString().Trim() + " " + (oPed.clientProfileData.lastName ?? "").ToString().Trim();
            oCli.uf = oPed.shippingData.address.state;

            // The delivery record repeats the customer address and phones. The receiver's name
            // goes into the reference text, prefixed with "Recebedor(a): " only when one was
            // given.
            oENT = new DTOEntrega();
            oENT.bairro = oPed.shippingData.address.neighborhood;
            oENT.codloja = oCli.codloja;
            oENT.complemento = (oPed.shippingData.address.complement ?? "").ToString();
            oENT.municipio = oPed.shippingData.address.city;
            oENT.nomelogradouro = oPed.shippingData.address.street;
            oENT.nrocelular = sCelular;
            oENT.nrocep = oCli.nrocep;
            oENT.nroddd = sDDD;
            oENT.nrofone = sFone;
            oENT.nroimovel = oCli.nroimovel;
            oENT.uf = oCli.uf;
            oENT.dscreferencia = oPed.shippingData.address.receiverName;
            if(!string.IsNullOrEmpty(oENT.dscreferencia))
                oENT.dscreferencia = "Recebedor(a): " + oENT.dscreferencia;

            // The customer values are substituted into the SQL text here, not bound as
            // SqlParameters, so the command's parameter list is cleared and left empty.
            DTOCliente.ParameterReplace(ref sSQL, oCli);

            clsPublicas._oComandoNuvem.Parameters.Clear();
            clsPublicas._oComandoNuvem.CommandText = sSQL;

            try
            {
                // When the cloud insert returns false, nothing inside this block runs and result
                // stays "ERRO". That also skips the local copy further down, because it requires a
                // result other than "ERRO".
                if (clsPublicas._oAdoNuvem.GenericExecSqlNonQuery(clsPublicas._oComandoNuvem))
                {
                    if (clsPublicas.PegaCodigoClienteConsumidorFromCNPJCPF(ref xid, ref xcodconsu, oCli.cnpjcpf))
                    {
                        // Success requires both the customer id and the consumer code. Either
                        // being empty throws, which lands in the generic catch, logs the CPF/CNPJ
                        // with what was found and returns "ERRO".
                        if (xid != string.Empty && xcodconsu != string.Empty)
                            result = xid;
                        else
                            throw new Exception("PegaCodigoClienteConsumidorFromCNPJCPF: \nsSQL: " + oCli.cnpjcpf + " \\ " + xid + "\ncod_consumidor: " + xcodconsu);
                    }
                    else
                        throw new Exception("PegaCodigoClienteConsumidorFromCNPJCPF: \nsSQL: " + oCli.cnpjcpf + " \\ " + xid + "\ncod_consumidor: " + xcodconsu);
                }
                // From here on, errors are blamed on the local database. This is set even when the
                // cloud insert returned false, so only the local-duplicate rule below depends on
                // it.
                sOrigem = "LOCAL";

                // The local copy uses the id and consumer code found in the cloud, so both
                // databases share the same customer key. It is skipped when both connections point
                // to the same database (_bMesmoBco). Its own return value is ignored.
                if (!clsPublicas._bMesmoBco && result != string.Empty && result != "ERRO")
                {
                    sSQLLocal = "";
                    sSQLLocal += clsComandos.InsertCliente(result, xcodconsu);

                    DTOCliente.ParameterReplace(ref sSQLLocal, oCli);
                    
                    clsPublicas._oComandoLocal.Parameters.Clear();
                    clsPublicas._oComandoLocal.CommandText = sSQLLocal;
                    clsPublicas._oAdoLocal.GenericExecSqlNonQuery(clsPublicas._oComandoLocal);
                }
            }
            catch (System.Data.SqlClient.SqlException ex1)
            {
                // SQL Server error 2627 is a duplicate key and 547 a constraint conflict. Both are
                // ignored only for the local copy, so an existing local customer keeps the cloud
                // id as the result. Any other case, including duplicates during the cloud step,
                // sets "ERRO", shows the message and appends both SQL texts to
                // ERRO_FarmaciaAPP.TXT in the working directory.
                if (ex1.Number != 2627 || sOrigem != "LOCAL")
                {
                    if (ex1.Number != 547 || sOrigem != "LOCAL")
                    {
                        result = "ERRO";
                        oeComm.onDisplayMessage("FarmaciaAPP\n(BD.BD_Cliente-" + sOrigem + ".CLIENTE)\n" + ex1.Message);
                        System.IO.File.AppendAllText("ERRO_FarmaciaAPP.TXT", DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + sOrigem + ": " + ex1.Message + "\nNUVEM: " + sSQL + "\nLOCAL: " + sSQLLocal);
                    }
                }
            }
            catch (Exception ex1)
            {
                result = "ERRO";
                oeComm.onDisplayMessage("FarmaciaAPP\n(BD.BD_Cliente-" + sOrigem + ".CLIENTE)\n" + ex1.Message);
                System.IO.File.AppendAllText("ERRO_FarmaciaAPP.TXT", DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + sOrigem + ": " + ex1.Message + "\nNUVEM: " + sSQL + "\nLOCAL: " + sSQLLocal);
            }
            return result;
        }

        /// <summary>
        /// Reads the local sales for this store and integration that have a tracking number and
        /// whose tracking status is not yet "E", going back 15 days from midnight. It returns the
        /// rows through drVendas, or false on a read failure or exception, in which case drVendas
        /// stays null.
        /// </summary>
        private bool BD_EtiquetasGeradas(ref DataRowCollection drVendas)
        {
            bool bResult = false;
            drVendas = null;
            try
            {
                var comandoSql = "";
                DataTable dtBanco;
                System.Exception exError;
                exError = default(System.Exception);

                clsPublicas._oComandoLocal.Parameters.Clear();

                comandoSql += clsComandos.SelectVendasCorreios("<> ''", "<> 'E'", "");

                // The cut-off is today minus 15 days at 00:00:00, so a run at any hour covers the
                // same calendar days.
                var sDataBase = Publicas.objDATA.DToS(System.DateTime.Now.AddDays(-15)) + " 00:00:00"; ;

                // Values are placed into the SQL text by the Parametro extension instead of bound
                // parameters; the parameter list was cleared above so that no bound values from an
                // earlier command remain.
                comandoSql = comandoSql.Parametro("codloja", Almevik.ProPublicas.sCodLoja);
                comandoSql = comandoSql.Parametro("dtaorcamento", sDataBase);
                comandoSql = comandoSql.Parametro("codecommerce", this.oDadoseCommerce.Codigo);

                clsPublicas._oComandoLocal.CommandText = comandoSql;
                dtBanco = new DataTable();
                if (clsPublicas._oAdoLocal.GenericReadSql(ref dtBanco, clsPublicas._oComandoLocal, "TB_VENDAS_ECOMMERCE_ETIQUETAS_GERADAS", ref exError))
                {
                    if (dtBanco != null && dtBanco.Rows.Count > -1)
                    {
                        drVendas = dtBanco.Rows;
                        bResult = true;
                    }
                }
            }
            catch (Exception ex)
            {
                bResult = false;
                oeComm.onDisplayMessage("FarmaciaAPP\n(BD.BD_EtiquetasGeradas)\n" + ex.Message);
            }
            return bResult;
        }

        /// <summary>
        /// Writes one order into the local tables as a single SQL batch: a new sale number, one
        /// e-commerce item row and one quote item row per order item, the quote header, the
        /// e-commerce sale header and the delivery record. It returns the result of that single
        /// execution, or false when the stop flags interrupt the item loop or any step throws.
        /// </summary>
        private bool BD_Venda(Pedidos_Retorno02.Rootobject oPed, string sCodCliente, DTOEntrega oENT)
        {
            int iConta;
            bool functionReturnValue;
            Pedidos_Retorno02.Logisticsinfo oLogisticsInfo = default;
            Pedidos_Retorno02.PriceTags oPriceTags = default;

            functionReturnValue = false;

            try
            {
                string sSQL = "";
                string sSQLProd = "";
                string sDtEmissao, sIdeTransportadora, sDscTransportadora, sDscProduto;
                decimal dVlrDesc1, dVlrDesc2, dPrcBonificado;
                dVlrDesc1 = 0;
                decimal dVlrDesc3;
                dVlrDesc2 = 0;
                dVlrDesc3 = 0;
                decimal dPerDesc3;
                dPerDesc3 = 0;
                decimal dVlrPeso;
                decimal dVlrLiquido;
                dVlrPeso = 0;
                decimal dVlrFrete;
                dVlrLiquido = 0;
                dVlrFrete = 0;
                decimal dTotItem;
                decimal dTotDesconto;
                dTotItem = 0;
                dTotDesconto = 0;
                sSQLProd = "";

                // The order creation time becomes the quote date; it is substituted last, together
                // with the store and integration codes.
                sDtEmissao = _oData.DToST(oPed.creationDate.DateTime);
                // GerarNroVenda opens the batch, so every later template in the same text can rely
                // on the sale number it produces.
                sSQL += clsComandos.GerarNroVenda();

                iConta = 1;
                // iConta is 1-based: it numbers the fiscal sequence (ideseqfis) and the item id
                // suffix. The logistics entry is matched with iConta - 1 because the API's
                // itemIndex starts at 0.
                foreach (var oItem in oPed.items)
                {
                    if (eCommerce.bTerminar || eCommerce.bSuspend)
                        break;

                    oeComm.onDisplayMessage("Produto: " + (oItem.ean ?? oItem.refId), false);

                    sSQL += clsComandos.InserteCommerceVendaItens();
                    sSQLProd += clsComandos.InsertOrcamentoItens();

                    // The first logistics entry whose itemIndex equals this item's zero-based
                    // position supplies freight and courier; with no shipping data the item gets
                    // no freight and empty courier fields.
                    if (oPed.shippingData != null && oPed.shippingData.logisticsInfo != null && oPed.shippingData.logisticsInfo.Count() > 0)
                        oLogisticsInfo = oPed.shippingData.logisticsInfo.FirstOrDefault(oInfo => oInfo.itemIndex == iConta - 1);
                    else
                        oLogisticsInfo = null;

                    if (oItem.priceTags != null && oItem.priceTags.Count() > 0)
                        oPriceTags = oItem.priceTags.FirstOrDefault();
                    else
                        oPriceTags = null;

                    sIdeTransportadora = "";
                    sDscTransportadora = "";
                    // Every price field from the API is in cents, so each one is divided by 100
                    // before use.
                    dPrcBonificado = (decimal)oItem.sellingPrice / 100;
                    // A zero selling price together with a price tag is treated as a gift item. It
                    // is stored at 0.01 with a 100% third discount holding the rest. Example:
                    // listPrice 1200, price 1000, sellingPrice 0, quantity 2 gives dVlrDesc3 = 10
                    // - 0 + (12 - 10) = 12, then (12 × 2 - 0.01) / 2 = 11.995 per unit, so the
                    // line still totals 0.01.
                    if (oPriceTags != null && dPrcBonificado == 0)
                    {
                        //VENCEDORA
                        dVlrDesc2 = 0;
                        dVlrDesc3 = (decimal)oItem.price / 100 - (decimal)oItem.sellingPrice / 100 + ((decimal)oItem.listPrice / 100 - (decimal)oItem.price / 100);
                        dVlrDesc3 = ((dVlrDesc3 * (decimal)oItem.quantity) - (decimal)0.01) / (decimal)oItem.quantity;
                        dPrcBonificado = (decimal)0.01f;

                        dPerDesc3 = 100;
                        dVlrFrete = 0;
                        dVlrLiquido += (decimal)oItem.price / 100;
                        dTotItem += ProPublicas.Arredondar("V", (decimal)oItem.sellingPrice / 100, (decimal)oItem.quantity);
                        dTotDesconto += dVlrDesc2;
                    }
                    else
                    {
                        // Normal items split the gap between list and selling price into two
                        // discounts. Example: listPrice 1200, price 1000, sellingPrice 900 gives
                        // dVlrDesc2 = 10 - 9 = 1 (price to selling) and dVlrDesc3 = 12 - 10 = 2
                        // (list to price). dPerDesc3 comes from 2 / 12 × 100 ≈ 16.67 before
                        // Arredondar is applied.
                        dVlrDesc2 = (decimal)oItem.price / 100 - (decimal)oItem.sellingPrice / 100;
                        dVlrDesc3 = (decimal)oItem.listPrice / 100 - (decimal)oItem.price / 100;

                        dPrcBonificado = ProPublicas.Arredondar("V", dPrcBonificado, (decimal)oItem.quantity);
                        dPerDesc3 = ProPublicas.Arredondar("V", (decimal)1, dVlrDesc3 / ((decimal)oItem.listPrice / 100) * 100);
                        dVlrFrete = 0;
                        dVlrLiquido += (decimal)oItem.price / 100;
                        dTotItem += ProPublicas.Arredondar("V", (decimal)oItem.sellingPrice / 100, (decimal)oItem.quantity);
                        dTotDesconto += dVlrDesc2;
                    }

                    // The name is padded to 255 so Substring(0, 50) never fails on short names. It
                    // is then cut to 50 characters, trimmed and upper-cased, and apostrophes are
                    // removed before accents are stripped.
                    sDscProduto = oItem.name.PadRight(255).Substring(0, 50).Trim().ToUpper();
                    sDscProduto = Publicas.objAUX.TiraAcento(sDscProduto.Replace("'", ""));

                    // Each item's placeholders are filled right after its template is appended.
                    // Filling them later would make every item template in the batch share one set
                    // of values. The header placeholders with the same names (vlrvenda, vlrfrete,
                    // vlrtaxa) are only appended after the loop, so they are not affected here.
                    sSQL = MyExtensions.Parametro(sSQL, "codproduto", oItem.ean ?? oItem.refId);
                    // The item id gets the position appended, such as "id_1", "id_2", so two lines
                    // with the same product in one order still get distinct keys.
                    sSQL = MyExtensions.Parametro(sSQL, "ideproduto", oItem.id + '_' + iConta);
                    sSQL = MyExtensions.Parametro(sSQL, "qtdproduto", oItem.quantity);
                    sSQL = MyExtensions.Parametro(sSQL, "vlritem", ProPublicas.Arredondar("V", (decimal)oItem.listPrice / 100, (decimal)oItem.quantity));
                    sSQL = MyExtensions.Parametro(sSQL, "vlrdesc2", ProPublicas.Arredondar("V", dVlrDesc2, (decimal)oItem.quantity));
                    sSQL = MyExtensions.Parametro(sSQL, "vlrdesc3", ProPublicas.Arredondar("V", dVlrDesc3, (decimal)oItem.quantity));
                    sSQL = MyExtensions.Parametro(sSQL, "vlrvenda", ProPublicas.Arredondar("V", (decimal)oItem.sellingPrice / 100, (decimal)oItem.quantity));

                    if (oItem.additionalInfo != null && oItem.additionalInfo.dimension != null)
                        dVlrPeso = (decimal)oItem.additionalInfo.dimension.weight;

                    // Freight is per item, taken from its logistics entry; without one, the value
                    // set to 0 in the price branch above is used.
                    if (oLogisticsInfo != null) //FRETE DO ITEM
                        dVlrFrete = (decimal)oLogisticsInfo.sellingPrice / 100;
                    sSQL = MyExtensions.Parametro(sSQL, "vlrfrete", dVlrFrete);
                    sSQL = MyExtensions.Parametro(sSQL, "vlrtaxa", 0);
                    sSQL = MyExtensions.Parametro(sSQL, "qtdpeso", dVlrPeso);

                    // Only the first delivery id is used for the courier; null id or name becomes
                    // empty text so the placeholders are always filled.
                    if (oLogisticsInfo != null && oLogisticsInfo.deliveryIds != null && oLogisticsInfo.deliveryIds.Count() > 0)
                    {
                        sIdeTransportadora = oLogisticsInfo.deliveryIds[0].courierId;
                        sDscTransportadora = oLogisticsInfo.deliveryIds[0].courierName;
                        sIdeTransportadora = sIdeTransportadora ?? "";
                        sDscTransportadora = sDscTransportadora ?? "";
                    }
                    sSQL = MyExtensions.Parametro(sSQL, "dsctransportadora", sDscTransportadora);
                    sSQL = MyExtensions.Parametro(sSQL, "idetransportadora", sIdeTransportadora);

                    sSQL = MyExtensions.Parametro(sSQL, "nrotrack", "");
                    sSQL = MyExtensions.Parametro(sSQL, "ststrack", "");
                    sSQL = MyExtensions.Parametro(sSQL, "iderecibotracking", "");

                    // Quote item rows are collected in a separate string and added after the quote
                    // header, so the header rows come before the item rows in the final batch.
                    sSQLProd = MyExtensions.Parametro(sSQLProd, "codproduto", oItem.ean ?? oItem.refId);
                    sSQLProd = MyExtensions.Parametro(sSQLProd, "ideseqfis", iConta.ToString());
                    sSQLProd = MyExtensions.Parametro(sSQLProd, "dscproduto", sDscProduto);
                    sSQLProd = MyExtensions.Parametro(sSQLProd, "perdesc1", 0);
                    // The second discount percentage is measured against the price, not the list
                    // price. Example: 1 / 10 × 100 = 10% in the normal-item example above. A zero
                    // price would throw on the division and make the method return false.
                    sSQLProd = MyExtensions.Parametro(sSQLProd, "perdesc2", ProPublicas.Arredondar("V", (decimal)1, dVlrDesc2 / ((decimal)oItem.price / 100) * 100));
                    sSQLProd = MyExtensions.Parametro(sSQLProd, "perdesc3", ProPublicas.Arredondar("V", (decimal)1, dPerDesc3));
                    sSQLProd = MyExtensions.Parametro(sSQLProd, "vlrdesc1", dVlrDesc1);
                    sSQLProd = MyExtensions.Parametro(sSQLProd, "vlrdesc2", dVlrDesc2);
                    sSQLProd = MyExtensions.Parametro(sSQLProd, "vlrdesc3", dVlrDesc3);
                    sSQLProd = MyExtensions.Parametro(sSQLProd, "vlritem", (decimal)oItem.listPrice / 100);
                    sSQLProd = MyExtensions.Parametro(sSQLProd, "vlrliquido", dPrcBonificado);
                    sSQLProd = MyExtensions.Parametro(sSQLProd, "qtdatendido", 0);
                    sSQLProd = MyExtensions.Parametro(sSQLProd, "qtdpedido", oItem.quantity);
                    iConta += 1;
                }

                // A stop request during the item loop abandons the whole order before anything is
                // executed, so no partial order is written.
                if (eCommerce.bTerminar || eCommerce.bSuspend)
                {
                    return functionReturnValue;
                }
                // The final order is: sale number, item rows, quote header, e-commerce sale
                // header, quote items, delivery record. The header placeholders are filled only
                // after this join.
                sSQL = sSQL + clsComandos.InsertOrcamento() + clsComandos.InserteCommerceVenda() + sSQLProd;

                sSQL = MyExtensions.Parametro(sSQL, "codcliente", sCodCliente);
                sSQL = MyExtensions.Parametro(sSQL, "nroecommerce", oPed.orderId);
                sSQL = MyExtensions.Parametro(sSQL, "stsecommerce", "D");
                // The down-load date is given as the server expression GETDATE(), with the extra
                // true argument that the other values do not use.
                sSQL = MyExtensions.Parametro(sSQL, "dtadown", "GETDATE()", true);

                sSQL = MyExtensions.Parametro(sSQL, "vlrvenda", (decimal)oPed.value / 100);
                sSQL = MyExtensions.Parametro(sSQL, "vlrtaxa", 0);

                sSQL = MyExtensions.Parametro(sSQL, "idepedidoremessa", "");
                sSQL = MyExtensions.Parametro(sSQL, "idepedido", oPed.sequence);
                sSQL = MyExtensions.Parametro(sSQL, "nrocontrole", "");

                sSQL = MyExtensions.Parametro(sSQL, "codatendente", this.oDadoseCommerce.VendedorPadrao);

                // Only the "Items", "Discounts" and "Shipping" totals are mapped. Discounts are
                // stored as the absolute value, so a total of -500 becomes 5.00. A total missing
                // from the order leaves its placeholder unfilled.
                foreach (var oTotal in oPed.totals)
                {
                    switch (oTotal.id)
                    {
                        case "Items":
                            {
                                sSQL = MyExtensions.Parametro(sSQL, "vlritens", (decimal)oTotal.value / 100);
                                break;
                            }

                        case "Discounts":
                            {
                                sSQL = MyExtensions.Parametro(sSQL, "vlrdescontos", (decimal)Math.Abs(oTotal.value) / 100);
                                break;
                            }

                        case "Shipping":
                            {
                                sSQL = MyExtensions.Parametro(sSQL, "vlrfrete", (decimal)oTotal.value / 100);
                                break;
                            }
                    }
                }

                sSQL = MyExtensions.Parametro(sSQL, "vlrorcamento", dTotItem);
                // The overall discount percentage is the sum of price-to-selling discounts over
                // the sum of unit prices, so 1 over 10 gives 10%. A zero sum of prices would throw
                // and return false.
                sSQL = MyExtensions.Parametro(sSQL, "perdesconto", ProPublicas.Arredondar("V", (decimal)1, dTotDesconto / dVlrLiquido * 100));

                // The delivery template comes last and is filled from the DTOEntrega built in
                // BD_Cliente.
                sSQL += clsComandos.InsertEntregas();
                DTOEntrega.ParameterReplace(ref sSQL, oENT);

                // Store, quote date and integration code are replaced last across the whole batch,
                // so every template appended so far, including the item rows, receives them.
                sSQL = MyExtensions.Parametro(sSQL, "codloja", ProPublicas.sCodLoja);
                sSQL = MyExtensions.Parametro(sSQL, "dtaorcamento", sDtEmissao);
                sSQL = MyExtensions.Parametro(sSQL, "codecommerce", this.oDadoseCommerce.Codigo);

                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.CommandText = sSQL;

                // The whole batch runs as one command, so the result reflects that single call.
                functionReturnValue = clsPublicas._oAdoLocal.GenericExecSqlNonQuery(clsPublicas._oComandoLocal);
            }
            catch (Exception ex)
            {
                functionReturnValue = false;
                oeComm.onDisplayMessage("FarmaciaAPP\n(BD.BD_Venda)\n" + ex.Message);
            }
            return functionReturnValue;
        }

        /// <summary>
        /// Loads the sales for this store and integration that the SelectVendasQuitadas query
        /// returns. It uses bound parameters and hands the rows back through drVendas. drVendas
        /// stays null on failure.
        /// </summary>
        private bool BD_VendasQuitadas(ref DataRowCollection drVendas)
        {
            bool bResult = false;
            drVendas = null;
            try
            {
                string comandoSql = "";
                DataTable dtBanco;
                System.Exception exError;
                exError = default(System.Exception);

                comandoSql += clsComandos.SelectVendasQuitadas();

                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.CommandText = comandoSql;

                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codloja", Almevik.ProPublicas.sCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codecommerce", this.oDadoseCommerce.Codigo);

                dtBanco = new DataTable();
                if (clsPublicas._oAdoLocal.GenericReadSql(ref dtBanco, clsPublicas._oComandoLocal, "TB_VENDAS_ECOMMERCE", ref exError))
                {
                    if (dtBanco != null && dtBanco.Rows.Count > -1)
                    {
                        drVendas = dtBanco.Rows;
                        bResult = true;
                    }
                }
            }
            catch (Exception ex)
            {
                bResult = false;
                oeComm.onDisplayMessage("FarmaciaAPP\n(BD.BD_VendasQuitadas)\n" + ex.Message);
            }
            return bResult;
        }

        #endregion BD

        #region Comunicacao

        /// <summary>
        /// Sends one API request and returns the HTTP status code, status text and body. When a
        /// token is needed and missing or expired, it first calls itself with GetToken and saves
        /// the new token. sDadosEnvio carries tab-separated fields (or "offset;rows" for Produto)
        /// that the switch splits into URL parts and body. HTTP errors with a response come back as
        /// their status code; other failures either set a code (999998) or throw.
        /// </summary>
        public JSON.RetornoHTTP.Rootobject Comunicar( enumFarmaciaAPP_Funcoes enumFuncao, string sDadosEnvio)
        {
            JSON.RetornoHTTP.Rootobject result;
            System.IO.StreamReader oStreamReader = null;
            string sURL, sURLComp;
            byte[] requestBytes;
            string sMethod = "";

            // RetornoCodigo starts at -1, so a caller that inspects a result from a path that
            // never reached the server does not mistake it for success.
            result = new JSON.RetornoHTTP.Rootobject();
            result.RetornoCodigo = -1;
            result.RetornoMensagem = "Iniciando Comunicacao com Servidor";
            result.APIRestResult = "";
            try
            {
                // Forces TLS 1.2 and turns off the 100-continue handshake for every request from
                // this process, since ServicePointManager settings are global.
                ServicePointManager.Expect100Continue = false;
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                // Every call except the token request needs a valid bearer token. A token is valid
                // only when the token, its expiry text and its type are all present and the expiry
                // lies in the future.
                if (enumFuncao != enumFarmaciaAPP_Funcoes.GetToken)
                {
                    sURL = oDadoseCommerce.URL;

                    if (!string.IsNullOrEmpty(oDadoseCommerce.Token) && !string.IsNullOrEmpty(oDadoseCommerce.TokenValidade) && !string.IsNullOrEmpty(oDadoseCommerce.TokenType))
                    {
                        DateTime oTokenValidade = Publicas.objDATA.SToDT(oDadoseCommerce.TokenValidade);
                        // A positive difference means the expiry time has passed, so the token is
                        // discarded and renewed below.
                        if ((DateTime.Now - oTokenValidade).TotalHours > 0)
                            oDadoseCommerce.Token = "";
                    }
                    else
                        oDadoseCommerce.Token = "";

                    if (string.IsNullOrEmpty(oDadoseCommerce.Token))
                    {
                        var oToken = new JSON.FAPP_Token_Retorno();

                        // The token request is a form body of grant_type, scope, client_id and
                        // client_secret, each URL-escaped. The grant type is kept in the
                        // LojaNumeroCRF setting. This recursive call takes the GetToken branch, so
                        // it does not loop.
                        result = Comunicar(enumFarmaciaAPP_Funcoes.GetToken, "grant_type=" + Uri.EscapeDataString(oDadoseCommerce.LojaNumeroCRF ?? "") + "&scope=" + Uri.EscapeDataString(oDadoseCommerce.Scope ?? "") + "&client_id=" + Uri.EscapeDataString(oDadoseCommerce.ClientId ?? "") + "&client_secret=" + Uri.EscapeDataString(oDadoseCommerce.Chave ?? ""));
                        if (result != null)
                        {
                            if (!string.IsNullOrEmpty(result.APIRestResult))
                            {
                                oToken = this.oJSONAux.GerarJSonToClass<JSON.FAPP_Token_Retorno>(result.APIRestResult);

                                if (oToken != null && !string.IsNullOrEmpty(oToken.access_token))
                                {
                                    oDadoseCommerce.Token = oToken.access_token;
                                    oDadoseCommerce.TokenType = oToken.token_type;
                                    // The expiry is stored 90 seconds early: a token valid for
                                    // 3600 seconds is treated as expired after 3510, so no request
                                    // is sent with a token that runs out during the call.
                                    oDadoseCommerce.TokenValidade = Publicas.objDATA.DToST(DateTime.Now.AddSeconds(oToken.expires_in - 90));

                                    // The new token, type and expiry are written to the cloud
                                    // settings ("W"), so later runs reuse the token until it
                                    // expires.
                                    clsFarmaciaAPP.DadosConfiguracao(oeComm.Tela, oDadoseCommerce, Auxiliar.TipoConexao.Nuvem, "W");
                                }
                            }
                        }

                        if (string.IsNullOrEmpty(oDadoseCommerce.Token))
                            throw new Exception("Erro ao Buscar o TOKEN");
                    }
                }
                else
                    sURL = oDadoseCommerce.URLToken;

                // The function name is mapped to the member of enumFarmaciaAPP_Metodos with the
                // same name. For example PedidosStatus yields "GET" and
                // "oms/pvt/orders?f_status=".
                sURLComp = clsEnum.ToDescriptionFromEnum(clsEnum.ToEnumFromString<enumFarmaciaAPP_Metodos>(enumFuncao.ToString()));
                sMethod = Publicas.objSTR.RetString(sURLComp, " ", 1).Trim();
                sURLComp = Publicas.objSTR.RetString(sURLComp, " ", 2).Trim();

                // Each case splits sDadosEnvio into URL parts and the request body. After the
                // switch, a non-empty sDadosEnvio is sent as the body.
                switch (enumFuncao)
                {
                    // Input "EAN\tjson": the EAN ends the path (offer/ean/7890000000000) and the
                    // JSON becomes the body.
                    case clsFarmaciaAPP.enumFarmaciaAPP_Funcoes.CatalogoAtualizar:
                        {
                            string sCodigo = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                            sURLComp += sCodigo;
                            sDadosEnvio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                            break;
                        }

                    // Only the order id is used, in place of {orderId}; the body is cleared, so
                    // the request carries no content.
                    case clsFarmaciaAPP.enumFarmaciaAPP_Funcoes.PedidosAlterarStatus:
                        {
                            string sCodigo = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                            sURLComp = sURLComp.Replace("{orderId}", sCodigo);

                            sDadosEnvio = "";
                            break;
                        }

                    case clsFarmaciaAPP.enumFarmaciaAPP_Funcoes.PedidosInvoice:
                        {
                            string sCodigo = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                            sURLComp = sURLComp.Replace("{orderId}", sCodigo);

                            sDadosEnvio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                            break;
                        }

                    // The second field is appended after the filled path.
                    // JSONPostPedidosProntoParaManuseio sends it empty, giving
                    // "oms/pvt/orders/123/start-handling".
                    case clsFarmaciaAPP.enumFarmaciaAPP_Funcoes.PedidosProntoParaManuseio:
                        {
                            string sCodigo = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                            sURLComp = sURLComp.Replace("{orderId}", sCodigo) + Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                            sDadosEnvio = "";
                            break;
                        }

                    // Input "order\tinvoice\tjson" fills both placeholders and keeps the JSON as
                    // the body. Example: "123\t456\t{...}" gives "oms/pvt/orders/123/invoice/456".
                    case clsFarmaciaAPP.enumFarmaciaAPP_Funcoes.PedidosTracking:
                        {
                            string sCodigo = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                            sURLComp = sURLComp.Replace("{orderId}", sCodigo);

                            sCodigo = Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                            sURLComp = sURLComp.Replace("{invoiceNumber}", sCodigo);

                            sDadosEnvio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 3).Trim();
                            break;
                        }

                    // "0;50" becomes "offers?offset=0&rows=50". The body is cleared because this
                    // is a GET.
                    case clsFarmaciaAPP.enumFarmaciaAPP_Funcoes.Produto:
                        {
                            string sCodigo = Publicas.objSTR.RetString(sDadosEnvio, ";", 1).Trim();
                            sURLComp = sURLComp.Replace("{offset}", sCodigo);

                            sCodigo = Publicas.objSTR.RetString(sDadosEnvio, ";", 2).Trim();
                            sURLComp = sURLComp.Replace("{rows}", sCodigo);

                            sDadosEnvio = "";
                            break;
                        }

                    // The absolute address becomes the base URL with the account name filled in
                    // and the path cleared, so the combined URI below is the base address alone.
                    case clsFarmaciaAPP.enumFarmaciaAPP_Funcoes.Preco:
                        {
                            string sCodigo = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                            sURLComp += sCodigo;
                            sURL = sURLComp.Replace("{nomedaconta}", oDadoseCommerce.Usuario);
                            sURLComp = "";
                            sDadosEnvio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                            break;
                        }

                    // These send sDadosEnvio unchanged as the body, with the path exactly as
                    // described in the enum.
                    case enumFarmaciaAPP_Funcoes.CatalogoAtualizarLote:
                    case enumFarmaciaAPP_Funcoes.CatalogoReset:
                    case enumFarmaciaAPP_Funcoes.GetToken:
                        break;

                    // All other functions append the input to the path and send no body. For
                    // example PedidosStatus with "ready-for-handling" gives
                    // "oms/pvt/orders?f_status=ready-for-handling", and PedidosId with "123" gives
                    // "oms/pvt/orders/123".
                    default:
                        {
                            sURLComp += sDadosEnvio;
                            sDadosEnvio = "";
                            break;
                        }

                }

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t>> " + new Uri(new Uri(sURL), sURLComp));

                // Uri resolution keeps the base path only up to its last "/", so the configured
                // URL must end with "/" or its last segment is replaced by the relative path. The
                // request times out after 40 seconds.
                _apiFarmaciaAPP = (HttpWebRequest)WebRequest.Create(new Uri(new Uri(sURL), sURLComp));
                _apiFarmaciaAPP.Timeout = 40000;
                _apiFarmaciaAPP.CookieContainer = new CookieContainer();
                _apiFarmaciaAPP.Method = sMethod;

                _apiFarmaciaAPP.Accept = "application/json";
                // API calls send JSON with the bearer token ("TokenType Token"); the token call
                // instead posts URL-encoded form data and carries no authorization header.
                if (enumFuncao != enumFarmaciaAPP_Funcoes.GetToken)
                {
                    var content = new StringContent("{}", Encoding.UTF8, "application/json");
                    _apiFarmaciaAPP.ContentType = "application/json; charset=utf-8";

                    _apiFarmaciaAPP.Accept = "application/json";
                    _apiFarmaciaAPP.Headers.Add("cache-control", "no-cache");
                    _apiFarmaciaAPP.Headers.Add("Authorization", oDadoseCommerce.TokenType + " " + oDadoseCommerce.Token);
                }
                else
                {
                    _apiFarmaciaAPP.ContentType = "application/x-www-form-urlencoded";
                }

                // Content-Length is set from the UTF-8 byte count, not the string length, so
                // accented text is not cut short. The token request body is logged as "****" to
                // keep the secret out of the log.
                if (!string.IsNullOrEmpty(sDadosEnvio))
                {
                    eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t>> " + (enumFuncao != enumFarmaciaAPP_Funcoes.GetToken ? sDadosEnvio : "****"));

                    requestBytes = System.Text.Encoding.UTF8.GetBytes(sDadosEnvio);
                    _apiFarmaciaAPP.ContentLength = requestBytes.Length;

                    using (var stream = _apiFarmaciaAPP.GetRequestStream())
                    {
                        stream.Write(requestBytes, 0, requestBytes.Length);
                    }
                }

                // The response is read entirely as UTF-8. Non-success HTTP statuses do not reach
                // this point: HttpWebRequest raises them as WebException.
                using (var resp = (HttpWebResponse)_apiFarmaciaAPP.GetResponse())
                {
                    oStreamReader = new System.IO.StreamReader(resp.GetResponseStream(), System.Text.Encoding.UTF8);

                    result.RetornoCodigo = Convert.ToInt32(resp.StatusCode);
                    result.RetornoMensagem = resp.StatusDescription;
                    result.APIRestResult = oStreamReader.ReadToEnd();
                }

                // An empty body or the literal text "null" is normalised to empty text, which is
                // what every caller tests for.
                result.APIRestResult = (result.APIRestResult != null && result.APIRestResult != string.Empty && result.APIRestResult != "null") ? result.APIRestResult : "";
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t<< " + (enumFuncao != enumFarmaciaAPP_Funcoes.GetToken ? result.APIRestResult : "****"));
            }
            catch (WebException wex)
            {
                // For HTTP errors the status code and body come from the error response; that body
                // is passed through UnicodeToString. Callers such as JSONGetProdutoByRefId rely on
                // this to inspect 404 bodies. The exception is not rethrown here.
                oStreamReader = null;
                HttpWebResponse oWebResponse = null;

                oWebResponse = (HttpWebResponse)wex.Response;
                if (oWebResponse != null)
                {
                    result.RetornoCodigo = Convert.ToInt32(oWebResponse.StatusCode);
                    result.RetornoMensagem = oWebResponse.StatusDescription;
                    oStreamReader = new System.IO.StreamReader(oWebResponse.GetResponseStream(), System.Text.Encoding.UTF8);
                }

                if (oStreamReader != null)
                {
                    result.APIRestResult = oStreamReader.ReadToEnd();
                    result.APIRestResult = eCommerce.UnicodeToString(result.APIRestResult);
                }
                else
                {
                    // With no response at all (timeout, DNS or connection failure) the result gets
                    // code 999998 and the exception text as both message and body.
                    result.RetornoCodigo = 999998;
                    result.RetornoMensagem = wex.Message;
                    result.APIRestResult = wex.Message;
                }
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tFarmaciaAPP (Comunicar-Web-Ex): << " + result.APIRestResult);
            }
            catch (Exception ex)
            {
                // Any other exception sets code 999999 and the message, but is then rethrown, so
                // callers receive an exception instead of the result object.
                result.RetornoCodigo = 999999;
                result.RetornoMensagem = ex.Message;
                _sMensagem = "Comunicar: " + '\n' + result.RetornoMensagem;
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsFarmaciaAPP.Comunicar");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("FarmaciaAPP (Comunicar-Ex): " + '\n' + result.RetornoMensagem);
                throw new Exception("RA-Comunicar - \n" + ex.Message);
            }
            finally
            {
                // The reader is closed on every path, including the WebException path where it
                // wraps the error response stream.
                if (oStreamReader != null)
                    oStreamReader.Close();
            }

            return result;
        }

        #endregion Comunicacao

        #region "FuncoesWC"

        /// <summary>
        /// Returns true; the request itself is built per call in Comunicar, so nothing is prepared
        /// here.
        /// </summary>
        public bool IniciarWC(IWin32Window wTela, Auxiliar.TipoConexao tpConexao = Auxiliar.TipoConexao.Nuvem)
        {
            bool result = false;

            try
            {
                result = true;
            }
            catch (Exception ex)
            {
                ReiniciarWC();
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsFarmaciaAPP.IniciarWC");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                _sMensagem = "IniciarWC: " + '\n' + ex.Message;
                oeComm.onDisplayMessage("FarmaciaAPP" + '\n' + ex.Message);
                throw new Exception("WC-IniciarWC - \n" + ex.Message);
            }
            return result;
        }

        /// <summary>
        /// Drops the reference to the last request; Executar calls this in its finally block after
        /// every run.
        /// </summary>
        public void ReiniciarWC()
        {
            _apiFarmaciaAPP = null;
        }

        /// <summary>
        /// Accepts a server certificate only when the TLS policy check reported no errors. Its
        /// signature matches the RemoteCertificateValidationCallback delegate.
        /// </summary>
        public bool ValidateServerCertificate(
              object sender,
              System.Security.Cryptography.X509Certificates.X509Certificate certificate,
              System.Security.Cryptography.X509Certificates.X509Chain chain,
              System.Net.Security.SslPolicyErrors sslPolicyErrors)
        {
            return sslPolicyErrors == System.Net.Security.SslPolicyErrors.None;
        }

        #endregion "FuncoesWC"

        #region "FuncoesPrincipal"

        /// <summary>
        /// After a failed or interrupted batch upload, sets every sent product's entry in the
        /// control list to "E". PutXMLPromoProdutos removes entries with that status, so those
        /// products have no saved hash next run and are sent again. It returns true or rethrows.
        /// </summary>
        private bool AlterarMD5TXT(ref eCommerce.TXT_PromoProdutos oTXT, List<JSON.FAPP_Produto_Envio> oProdutos)
        {
            bool result = true;

            try
            {
                int iPos = -1;
                if (oTXT != null)
                {
                    foreach (JSON.FAPP_Produto_Envio oProd in oProdutos)
                    {
                        // Products are matched by EAN; those without an entry in the control list
                        // are skipped.
                        iPos = oTXT.oProdutos.FindIndex(oItem => oItem.EAN == oProd.ean);
                        if (iPos > -1)
                        {
                            oTXT.oProdutos[iPos].Status = "E";
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                result = false;
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tFarmaciaAPP (AlterarMD5TXT)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("FarmaciaAPP\n(AlterarMD5TXT)\n" + ex.Message);
                throw new Exception("FarmaciaAPP\n(AlterarMD5TXT)\n" + ex.Message);
            }
            return result;
        }

        /// <summary>
        /// Removes the external stock report EST_EXTERNO.XML under estoque\site in the working
        /// directory, creating the folder when it does not exist.
        /// </summary>
        private void ApagarXMLProdutosEstoque()
        {
            string sCaminhoXMLEstoque = "";

            sCaminhoXMLEstoque = System.IO.Path.Combine(Environment.CurrentDirectory, "estoque\\site");
            if (!System.IO.Directory.Exists(sCaminhoXMLEstoque))
            {
                System.IO.Directory.CreateDirectory(sCaminhoXMLEstoque);
            }

            sCaminhoXMLEstoque = System.IO.Path.Combine(sCaminhoXMLEstoque, "EST_EXTERNO.XML");
            if (System.IO.File.Exists(sCaminhoXMLEstoque))
            {
                System.IO.File.Delete(sCaminhoXMLEstoque);
            }
        }

        /// <summary>
        /// Downloads orders: lists those in ready-for-handling, fetches each one's details, creates
        /// the customer and writes the sale locally, then notifies the API with start-handling. An
        /// order whose customer or sale write fails gets no notification.
        /// </summary>
        private void Baixar_Vendas()
        {
            try
            {
                // Without a default seller configured the sale header would have no attendant, so
                // the whole download is skipped with a message.
                if (oDadoseCommerce.VendedorPadrao == string.Empty)
                {
                    oeComm.onDisplayMessage("FarmaciaAPP\n(Baixar_Vendas)\nVendedor Padrao nao Cadastrado");
                    return;
                }

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tFarmaciaAPP (Baixar_Vendas): Buscando Pedidos");

                oeComm.onDisplayMessage("FarmaciaAPP\nBuscando Pedidos...", false);

                var oPeds = JSONGetPedidos();

                if (oPeds != null)
                {
                    Pedidos_Retorno02.Rootobject oPedInfo;
                    DTOEntrega oENT;
                    string sCodCliente;

                    foreach (var oPed in oPeds.list)
                    {
                        if (eCommerce.bTerminar || eCommerce.bSuspend)
                            break;

                        oeComm.onDisplayMessage("Pedido " + oPed.orderId, false);

                        oPedInfo = null;
                        // Details are fetched only for orders whose listed status matches
                        // "ready-for-handling"; other orders are passed over even though the list
                        // was already filtered by that status.
                        if (oPed.status == enumFarmaciaAPP_OrderStatus.ready_for_handling.ToString().Replace("_", "-"))
                            oPedInfo = JSONGetPedidoId(oPed.orderId);

                        if (eCommerce.bTerminar || eCommerce.bSuspend)
                            break;

                        if (oPedInfo != null && oPedInfo.items != null && oPedInfo.items.Count() > 0)
                        {
                            oENT = new DTOEntrega();
                            sCodCliente = "";
                            // "ERRO" is the failure marker of BD_Cliente; any other text is the
                            // customer id used as codcliente in the sale.
                            sCodCliente = BD_Cliente(oPedInfo, ref oENT);

                            if (sCodCliente != "ERRO")
                            {
                                // start-handling is sent only after the local write succeeded, so
                                // an order that failed locally is not acknowledged.
                                if (BD_Venda(oPedInfo, sCodCliente, oENT))
                                    JSONPostPedidosProntoParaManuseio(oPedInfo.orderId);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tFarmaciaAPP (Baixar_Vendas)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);

                oeComm.onDisplayMessage("FarmaciaAPP\n(Baixar_Vendas)\n" + ex.Message);
                throw new Exception("FarmaciaAPP\n(Baixar_Vendas)\n" + ex.Message);
            }
        }

        /// <summary>
        /// Turns text into a comma-separated keyword list. Letters, digits, spaces, brackets,
        /// commas and "%" are kept; ".", "\", "/", "&amp;", "@" and "-" become spaces; other
        /// characters are dropped. Commas are then removed and only words of three or more
        /// characters are kept. Example: "Dipirona 500mg/10 comp." gives "Dipirona,500mg,comp",
        /// because "10" is too short.
        /// </summary>
        public string GerKeyWord(string sLink)
        {
            System.Text.StringBuilder sbResult = new System.Text.StringBuilder();
            string[] sArray;
            string Resultado;
            string xParte;
            sLink = sLink.Trim();

            foreach (char ch in sLink)
            {
                // char.IsLetterOrDigit also admits accented and other non-ASCII letters, so this
                // test keeps more than the ASCII ranges listed before it.
                if (ch >= '0' && ch <= '9' || ch >= 'A' && ch <= 'Z' || ch >= 'a' && ch <= 'z' || char.IsLetterOrDigit(ch) || new char[] { '(', ')', ' ', ',', '%' }.Contains(ch))
                {
                    sbResult.Append(ch);
                }
                else if (new char[] { '.', '\\', '/', '&', '@', '-' }.Contains(ch))
                {
                    sbResult.Append(' ');
                }
            }

            // If filtering removed every character, the original trimmed text is used instead, so
            // the result is not empty just because the text was all punctuation.
            if (sbResult.ToString() != string.Empty)
                Resultado = sbResult.ToString();
            else
                Resultado = sLink;

            // Commas are removed before splitting, so "(10,5%)" becomes "(105%)" and is kept as
            // one word.
            Resultado = Resultado.Replace(",", "");

            sArray = Resultado.Split(' ');
            Resultado = "";

            // Words shorter than three characters are skipped; an empty input gives an empty
            // result.
            for (int iConta = 0; iConta <= sArray.Count() - 1; iConta++)
            {
                xParte = sArray[iConta].Trim();
                if (xParte != string.Empty && xParte.Length >= 3)
                {
                    Resultado += (Resultado != string.Empty ? "," : "") + xParte;
                }
            }

            return Resultado.Trim();
        }

        /// <summary>
        /// Builds a hyphenated link id. The text goes through SemAcento, then ASCII letters,
        /// digits, spaces and hyphens are kept, listed punctuation becomes spaces, and anything
        /// else is dropped. Existing hyphens are doubled before spaces become hyphens, so "Soro
        /// 0,9% 500ml" gives "Soro-0-9--500ml" and "Kit-A B" gives "Kit--A-B".
        /// </summary>
        public string GerLinkId(string sLink)
        {
            System.Text.StringBuilder sbResult = new System.Text.StringBuilder();
            string Resultado;
            sLink = Auxiliares.Publicas.objSTR.SemAcento(sLink).Trim();

            foreach (char ch in sLink)
            {
                if (ch >= '0' && ch <= '9' || ch >= 'A' && ch <= 'Z' || ch >= 'a' && ch <= 'z' || ch == ' ' || ch == '-')
                {
                    sbResult.Append(ch);
                }
                else if (new char[] { '%', ',', '.', '\\', '/', '&', '@', '(', ')', '+' }.Contains(ch))
                {
                    sbResult.Append(' ');
                }
            }

            if (sbResult.ToString() != string.Empty)
                Resultado = sbResult.ToString();
            else
                Resultado = sLink;

            // The order matters: replacing spaces first would let the hyphen-doubling step also
            // double the new separators.
            Resultado = Resultado.Replace("-", "--").Replace(" ", "-");
            return Resultado.Trim();
        }

        /// <summary>
        /// Returns the invoice identifier of a local sale, picking the first source present:
        /// electronic key, then access key, then coupon counter (coo), then the quote number. "N"
        /// returns the key itself (or coo or quote number); "K" returns the paired number (nro_nota
        /// or nro_controle) and null for the last two sources. So callers try "K" first and fall
        /// back to "N", which always yields a value from one of the four sources.
        /// </summary>
        private string GetInvoiceNumberOrKey(string sFuncao, DataRow oVenda)
        {
            string sResult = null;
            if (oVenda["key_eletronica"] != System.DBNull.Value && oVenda["key_eletronica"].ToString().Trim() != string.Empty)
            {
                if (sFuncao == "N")
                    sResult = oVenda["key_eletronica"].ToString().Trim(); //key eletronica
                else
                    sResult = oVenda["nro_nota"].ToString().Trim(); //nro nota
            }
            else if (oVenda["key_acesso"] != System.DBNull.Value && oVenda["key_acesso"].ToString() != string.Empty)
            {
                if (sFuncao == "N")
                    sResult = oVenda["key_acesso"].ToString().Trim(); //key acesso
                else
                    sResult = oVenda["nro_controle"].ToString().Trim(); //nro controle
            }
            else if (oVenda["coo"] != System.DBNull.Value && oVenda["coo"].ToString() != string.Empty)
            {
                if (sFuncao == "N")
                    sResult = oVenda["coo"].ToString().Trim(); //coo
            }
            else    
            {
                if (sFuncao == "N")
                    sResult = oVenda["nro_orcamento"].ToString().Trim(); //nro orcamento
            }

            return sResult;

        }

        /// <summary>
        /// Loads the control list of per-product hashes from TXT\FarmaciaAPP_PromoProdutos.txt
        /// under the working directory, creating the folder if needed. Every loaded entry is set to
        /// "E"; VerificarMD5WithTXT changes the status of products still present, and
        /// PutXMLPromoProdutos later drops the ones still marked "E". It returns whether a list was
        /// loaded and rethrows any exception.
        /// </summary>
        private bool GetXMLControleProdutos(ref eCommerce.TXT_PromoProdutos oTXTPromoProdutos)
        {
            bool result;
            string sCaminhoXML = "";
            result = false;
            try
            {
                sCaminhoXML = System.IO.Path.Combine(Environment.CurrentDirectory, "TXT");
                if (!System.IO.Directory.Exists(sCaminhoXML))
                {
                    System.IO.Directory.CreateDirectory(sCaminhoXML);
                }

                // The file name comes from the integration's enum name, so the FarmaciaAPP control
                // file is kept apart from the other integrations' files in the same folder.
                sCaminhoXML = System.IO.Path.Combine(sCaminhoXML, ((Publicas.enumeCommerce)(int)Publicas.enumeCommerce.FarmaciaAPP).ToString() + "_PromoProdutos.txt");
                if (System.IO.File.Exists(sCaminhoXML))
                {
                    string sTXT = System.IO.File.ReadAllText(sCaminhoXML);
                    oTXTPromoProdutos = this.oJSONAux.GerarXMLToClass01<eCommerce.TXT_PromoProdutos>(sTXT);

                    if (oTXTPromoProdutos != null)
                    {
                        // Marking everything "E" on load means any product missing from this run's
                        // query will be removed from the control list when it is saved.
                        oTXTPromoProdutos.oProdutos.ForEach(oItem =>
                        {
                            if (oItem.Status != "E")
                                oItem.Status = "E";
                        });
                    }
                    else
                    {
                        // A file that cannot be read into the class is deleted, so every product
                        // is treated as new and sent again on this run.
                        System.IO.File.Delete(sCaminhoXML);
                    }

                    result = oTXTPromoProdutos != null;
                }
            }

            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tFarmaciaAPP (GetXMLControleProdutos)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("FarmaciaAPP\n(GetXMLControleProdutos)\n" + ex.Message);
                throw new Exception("FarmaciaAPP\n(GetXMLControleProdutos)\n" + ex.Message);
            }
            return result;
        }

        /// <summary>
        /// Reads stock from the report EST_EXTERNO.XML. It walks the text cells whose style
        /// contains "campotabela-" in groups of three: the first cell of a group only creates a new
        /// entry, the second gives the EAN and the third the quantity. It returns true when at
        /// least one report page was processed and a list exists. Conversion errors are logged and
        /// rethrown.
        /// </summary>
        private bool GetXMLProdutosEstoque(ref List<eCommerce.TXT_ProdutosEstoque> oTXTProdutosEstoque)
        {
            XML.clsA7EstoqueExport.jasperPrint oJasper = null;
            bool bResult;
            var sCaminhoXML = "";
            int iPos = -1;

            bResult = false;
            try
            {
                sCaminhoXML = System.IO.Path.Combine(Environment.CurrentDirectory, "estoque\\site");
                if (!System.IO.Directory.Exists(sCaminhoXML))
                {
                    System.IO.Directory.CreateDirectory(sCaminhoXML);
                }

                sCaminhoXML = System.IO.Path.Combine(sCaminhoXML, "EST_EXTERNO.XML");
                if (System.IO.File.Exists(sCaminhoXML))
                {
                    string sTXT = System.IO.File.ReadAllText(sCaminhoXML);
                    oJasper = this.oJSONAux.GerarXMLToClass01<XML.clsA7EstoqueExport.jasperPrint>(sTXT);
                }

                if (oJasper != null && oJasper.page != null && oJasper.page.Count() > 0)
                {
                    foreach (var oPage in oJasper.page)
                    {
                        foreach (var oItem in oPage.Items)
                        {
                            // iPos is a small state machine: -1 means "start a new entry",
                            // 99999999 means "next cell is the EAN", and a real index means "next
                            // cell is the quantity for that entry". Example: cells "A", "7891",
                            // "5" yield one entry with EAN "7891" and quantity 5, and the state
                            // returns to -1.
                            if (oItem is XML.clsA7EstoqueExport.jasperPrintPageText && (oItem as XML.clsA7EstoqueExport.jasperPrintPageText).reportElement.style.ToLower().IndexOf("campotabela-") > -1)
                            {
                                if (iPos > -1)
                                {
                                    if (iPos == 99999999)
                                    {
                                        iPos = oTXTProdutosEstoque.Count() - 1;
                                        oTXTProdutosEstoque[iPos].EAN = (oItem as XML.clsA7EstoqueExport.jasperPrintPageText).textContent.Value;
                                    }
                                    else
                                    {
                                        oTXTProdutosEstoque[iPos].Quantidade = System.Convert.ToDecimal((oItem as XML.clsA7EstoqueExport.jasperPrintPageText).textContent.Value);
                                        iPos = -1;
                                    }
                                }
                                else
                                {
                                    if (oTXTProdutosEstoque == null)
                                        oTXTProdutosEstoque = new List<eCommerce.TXT_ProdutosEstoque>();
                                    oTXTProdutosEstoque.Add(new eCommerce.TXT_ProdutosEstoque());
                                    iPos = 99999999;
                                }
                            }
                        }
                    }

                    bResult = oTXTProdutosEstoque != null && oTXTProdutosEstoque.Count > -1;
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tFarmaciaAPP (GetXMLProdutosEstoque)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("FarmaciaAPP\n(GetXMLProdutosEstoque)\n" + ex.Message);
                throw new Exception("FarmaciaAPP\n(GetXMLProdutosEstoque)\n" + ex.Message);
            }
            return bResult;
        }

        /// <summary>
        /// Reads overriding stock from estoque\EAN_ESTOQUE.TXT, one "EAN;quantity" per line, such
        /// as "7890000000000;12". Empty lines are skipped, and a quantity that decimal.Parse
        /// rejects under the current culture throws, which is logged and rethrown. It returns true
        /// when the file had lines and the list exists; without the file, the list stays as passed
        /// in.
        /// </summary>
        private bool GetTXTProdutosEstoque(ref List<eCommerce.TXT_ProdutosEstoque> oTXTProdutosEstoque)
        {
            bool result = false;
            try
            {
                string[] lsProd;
                string sTXT = "";
                lsProd = null;

                sTXT = System.IO.Path.Combine(Environment.CurrentDirectory, "estoque\\site");
                if (!System.IO.Directory.Exists(sTXT))
                {
                    System.IO.Directory.CreateDirectory(sTXT);
                }

                sTXT = System.IO.Path.Combine(sTXT, "EAN_ESTOQUE.TXT");
                if (System.IO.File.Exists(sTXT))
                {
                    lsProd = System.IO.File.ReadAllLines(sTXT);
                }

                if (lsProd != null && lsProd.Count() > 0)
                {
                    foreach (var prod in lsProd)
                    {
                        if (prod != string.Empty)
                        {
                            if (oTXTProdutosEstoque == null)
                                oTXTProdutosEstoque = new List<eCommerce.TXT_ProdutosEstoque>();

                            // The list is created only when the first non-empty line is found, so
                            // oTXTProdutosEstoque stays null for a file of blank lines.
                            oTXTProdutosEstoque.Add(new eCommerce.TXT_ProdutosEstoque(Publicas.objSTR.RetString(prod, ";", 1).Trim(), decimal.Parse(Publicas.objSTR.RetString(prod, ";", 2).Trim())));
                        }
                    }

                    result = oTXTProdutosEstoque != null && oTXTProdutosEstoque.Count > -1;
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tFarmaciaAPP (GetTXTProdutosEstoque)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("FarmaciaAPP\n(GetTXTProdutosEstoque)\n" + ex.Message);
                throw new Exception("FarmaciaAPP\n(GetTXTProdutosEstoque)\n" + ex.Message);
            }
            return result;
        }

        /// <summary>
        /// Saves the control list after removing the "E" entries. It writes only when something
        /// remains; when nothing remains, the existing file is left as it is. It returns true only
        /// after a successful write and rethrows any exception.
        /// </summary>
        private bool PutXMLPromoProdutos(eCommerce.TXT_PromoProdutos oTXTPromoProdutos)
        {
            bool result;
            string sCaminhoXML = "";
            result = false;
            try
            {
                sCaminhoXML = System.IO.Path.Combine(Environment.CurrentDirectory, "TXT");
                if (!System.IO.Directory.Exists(sCaminhoXML))
                {
                    System.IO.Directory.CreateDirectory(sCaminhoXML);
                }

                sCaminhoXML = System.IO.Path.Combine(sCaminhoXML, ((Publicas.enumeCommerce)(int)Publicas.enumeCommerce.FarmaciaAPP).ToString() + "_PromoProdutos.txt");

                if (oTXTPromoProdutos != null)
                {
                    // Removing the "E" entries drops products no longer in the query and products
                    // whose upload failed, so the next run sends both again if present.
                    oTXTPromoProdutos.oProdutos.RemoveAll(oItem => oItem.Status == "E");
                }

                if (oTXTPromoProdutos != null && oTXTPromoProdutos.oProdutos != null && oTXTPromoProdutos.oProdutos.Count > 0)
                {
                    string sXML;
                    sXML = this.oJSONAux.GerarClassToXML<eCommerce.TXT_PromoProdutos>(oTXTPromoProdutos);

                    if (sXML != string.Empty)
                    {
                        System.IO.File.WriteAllText(sCaminhoXML, sXML);
                        result = true;
                    }
                }

            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tFarmaciaAPP (PutXMLPromoProdutos)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("FarmaciaAPP\n(PutXMLPromoProdutos)\n" + ex.Message);
                throw new Exception("FarmaciaAPP\n(PutXMLPromoProdutos)\n" + ex.Message);
            }
            return result;
        }

        /// <summary>
        /// Returns the last iLen characters, or the whole string when it is not longer than iLen;
        /// "011987654321" with 11 gives "11987654321".
        /// </summary>
        private string RightStr(string sStr, int iLen)
        {
            string result = sStr;
            if (sStr.Length > iLen)
                result = sStr.Substring(sStr.Length - iLen);

            return result;
        }

        /// <summary>
        /// Uploads changed offers in batches. It loads the control list and the stock override
        /// file, reads the store's products, resets the remote catalog when the last reset is a
        /// week old, and sends products whose hash changed in batches of up to 1000. Finally it
        /// saves the control list. A failed or interrupted batch marks its products so they are
        /// resent next time.
        /// </summary>
        private void Subir_DadosProdutos()
        {
            DataTable dtProdutos = null;
            List<JSON.FAPP_Produto_Envio> lProdutos;
            JSON.FAPP_Produto_Envio oProd;
            eCommerce.TXT_PromoProdutos oTXTPromoProdutos = null;
            List<eCommerce.TXT_ProdutosEstoque> oTXTEst = null;
            StringBuilder sbProds;
            System.Exception exError = null;

            try
            {
                lProdutos = null;
                oProd = null;
                sbProds = null;

                clsPublicas._oComandoLocal.CommandText = ClassComando.SelectProdutosPromocao();
                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@CODLOJA", ProPublicas.sCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@DTFATAT", Publicas.drEmpresa["DTA_FATURAMENTO"]);

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tProdutos_x_Promocao");
                eCommerce._sbLog.AppendLine(" \t\t\tLOJA    : " + ProPublicas.sCodLoja);
                eCommerce._sbLog.AppendLine(" \t\t\tDT_FATAT: " + Publicas.drEmpresa["DTA_FATURAMENTO"].ToString());

                oeComm.onDisplayMessage("FarmaciaAPP-Verificando Produtos para Envio (Controle)", false);

                // Both helpers must run before the loop: the control list decides what changed and
                // the override file supplies stock, which VerificarMD5WithTXT writes into each row
                // before the hash is taken.
                GetXMLControleProdutos(ref oTXTPromoProdutos);
                GetTXTProdutosEstoque(ref oTXTEst);

                oeComm.onDisplayMessage("FarmaciaAPP-Verificando Tabela eCommerce de Produtos", false);

                if (clsPublicas._oAdoLocal.GenericReadSql(ref dtProdutos, clsPublicas._oComandoLocal, "TB_PROMOCAO", ref exError))
                {
                    // Nothing is sent unless stock or price upload is enabled, even when Executar
                    // called this because Cadastrar was on.
                    if (oDadoseCommerce.Estoque || oDadoseCommerce.Preco)
                    {
                        DateTime today = DateTime.Now;
                        // With no saved reset date, LastDay is ten days back, so the first run
                        // always resets. After that, resets happen once seven whole days have
                        // passed since the saved date.
                        DateTime LastDay = string.IsNullOrEmpty(oDadoseCommerce.DataResetCatalog) ? DateTime.Now.AddDays(-10) : Publicas.objDATA.SToD(oDadoseCommerce.DataResetCatalog);

                        if ((today - LastDay).Days >= 7)
                        {
                            this.Comunicar(enumFarmaciaAPP_Funcoes.CatalogoReset, "");

                            // The control list is dropped after a reset, so VerificarMD5WithTXT
                            // creates a new one and every product counts as changed and is sent
                            // again. The reset date is saved to the cloud settings immediately.
                            oTXTPromoProdutos = null;
                            oDadoseCommerce.DataResetCatalog = Publicas.objDATA.DToS(today);
                            clsFarmaciaAPP.DadosConfiguracao(this.oeComm.Tela, oDadoseCommerce, Auxiliar.TipoConexao.Nuvem, "W");
                        }

                        bool bFlg = false;
                        for (int iConta = 0; iConta <= dtProdutos.Rows.Count - 1; iConta++)
                        {
                            // On a stop request the pending batch is not sent; its products are
                            // marked "E" so they are dropped from the control list and sent on a
                            // later run.
                            if (eCommerce.bTerminar || eCommerce.bSuspend)
                            {
                                if (lProdutos != null)
                                    AlterarMD5TXT(ref oTXTPromoProdutos, lProdutos);
                                sbProds = null;
                                lProdutos = null;
                                break;
                            }

                            // The progress text shows "T" when a stock override file was loaded
                            // and "K" otherwise, followed by position and product name.
                            oeComm.onDisplayMessage("FarmaciaAPP-Produto-" + (oTXTEst != null && oTXTEst.Count > 0 ? "T" : "K") + ": " + (iConta + 1).ToString() + " / " + dtProdutos.Rows.Count.ToString() + "\n" + dtProdutos.Rows[iConta]["DSC_PRODUTO"], false);
                            
                            // A false result means the product is new or changed. Its stock may
                            // already have been replaced by the override value at this point.
                            if (!VerificarMD5WithTXT(ref oTXTPromoProdutos, oTXTEst, dtProdutos.Rows[iConta]))
                            {
                                bFlg = true;

                                {
                                    // Stock is cut to an integer by the cast: 3.7 becomes 3, and
                                    // negative stock is sent as 0 below.
                                    var iQtde = (int)(decimal)dtProdutos.Rows[iConta]["QTA_ESTOQUE"];
                                    var dVlrVenda = (decimal)dtProdutos.Rows[iConta]["VALOR_VENDA"];
                                    var dVlrPromoc = (decimal)dtProdutos.Rows[iConta]["VALOR_PROMOCAO"];

                                    dVlrVenda = Publicas.objAUX.Trunca(dVlrVenda, 2);
                                    dVlrPromoc = Publicas.objAUX.Trunca(dVlrPromoc, 2);

                                    if (lProdutos == null) lProdutos = new List<JSON.FAPP_Produto_Envio>();

                                    if (sbProds == null) sbProds = new StringBuilder();
                                    oProd = new JSON.FAPP_Produto_Envio() { ean = dtProdutos.Rows[iConta]["COD_PRODUTO"].ToString(), sku = dtProdutos.Rows[iConta]["COD_PRODUTO"].ToString() };
                                    oProd.available = (iQtde > 0) ? iQtde : 0;
                                    // A promotion is used only when it is positive and differs
                                    // from the sale price. Example: sale 12.50, promotion 9.90
                                    // sends price 9.90 with price_original 12.50; promotion 0
                                    // sends price 12.50 and no original price.
                                    oProd.price = (float)((float)((dVlrVenda != dVlrPromoc && dVlrPromoc > 0) ? dVlrPromoc : dVlrVenda));
                                    oProd.price_original = (dVlrVenda != dVlrPromoc && dVlrPromoc > 0) ? (float?)dVlrVenda : (float?)null;
                                    lProdutos.Add(oProd);

                                    if (sbProds.ToString() != string.Empty)
                                        sbProds.Append(", ");

                                    sbProds.Append(this.oJSONAux.GerarClassToJSON(oProd, true));
                                }

                                // A batch is flushed at 1000 products or on the last row. If the
                                // last row was unchanged, the pending batch is left for the check
                                // after the loop.
                                if (iConta == dtProdutos.Rows.Count - 1 || lProdutos.Count >= 1000)
                                {
                                    // On failure the batch's products are marked "E" so they are
                                    // removed from the control list and retried on the next run.
                                    if (!this.JSONPutProdutoLote(sbProds.ToString()))
                                        AlterarMD5TXT(ref oTXTPromoProdutos, lProdutos);

                                    lProdutos = null;
                                    sbProds = null;
                                }
                            }
                        }

                        // Sends whatever is still pending when the last rows were unchanged or the
                        // loop ended early; after a stop request the lists were already cleared,
                        // so this does nothing then.
                        if (lProdutos != null && lProdutos.Count > 0)
                        {
                            if (!this.JSONPutProdutoLote(sbProds.ToString()))
                                AlterarMD5TXT(ref oTXTPromoProdutos, lProdutos);

                            lProdutos = null;
                            sbProds = null;
                        }

                        // The control list is saved only when at least one product changed;
                        // otherwise the file from the previous run stays as it is.
                        if (bFlg)
                        {
                            oeComm.onDisplayMessage("FarmaciaAPP-Salvando Produtos Enviados", false);

                            this.PutXMLPromoProdutos(oTXTPromoProdutos);
                        }
                    }
                }
                else
                {
                    oeComm.onDisplayMessage("FarmaciaAPP: Produtos_x_Promocao: Nao Localizados");
                    eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tProdutos_x_Promocao: Nao Localizados");
                }

            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tFarmaciaAPP (Subir_DadosProdutos)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("FarmaciaAPP\n(Subir_DadosProdutos)\n" + ex.Message);
                throw new Exception("FarmaciaAPP\n(Subir_DadosProdutos)\n" + ex.Message);
            }
        }

        /// <summary>
        /// For each sale with a new tracking number, posts the tracking data to the API and, on
        /// success, marks the sale's tracking status "E" with the returned receipt. The loop stops
        /// on the stop flags; exceptions are logged and rethrown.
        /// </summary>
        private void Subir_Etiquetas()
        {
            DataRowCollection drVendas = null;

            try
            {
                if (BD_EtiquetasGeradas(ref drVendas))
                {
                    string sRecibo;

                    foreach (DataRow oVenda in drVendas)
                    {
                        if (eCommerce.bTerminar || eCommerce.bSuspend)
                            break;

                        oeComm.onDisplayMessage("FarmaciaAPP\nPedido/Rastreio: " + oVenda["ide_pedido"].ToString() + " / " + oVenda["nro_track"].ToString(), false);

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
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tFarmaciaAPP (Subir_VendasStatus)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("FarmaciaAPP\n(Subir_Etiquetas)\n" + ex.Message);
                throw new Exception("FarmaciaAPP\n(Subir_Etiquetas)\n" + ex.Message);
            }
        }

        /// <summary>
        /// For each sale returned by BD_VendasQuitadas, posts the invoice and marks the sale "Q"
        /// with the receipt. A 404 from the invoice post also returns an object, so such sales are
        /// marked "Q" as well, with an empty receipt.
        /// </summary>
        private void Subir_VendasStatus()
        {
            DataRowCollection drVendas = null;

            try
            {
                if (BD_VendasQuitadas(ref drVendas))
                {
                    string sRecibo;

                    foreach (DataRow oVenda in drVendas)
                    {
                        if (eCommerce.bTerminar || eCommerce.bSuspend)
                            break;

                        oeComm.onDisplayMessage("FarmaciaAPP\nAtualizando Pedidos Fechado: " + oVenda["ide_pedido"].ToString(), false);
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
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tFarmaciaAPP (Subir_VendasStatus)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("FarmaciaAPP\n(Subir_VendasStatus)\n" + ex.Message);
                throw new Exception("FarmaciaAPP\n(Subir_VendasStatus)\n" + ex.Message);
            }
        }

        /// <summary>
        /// Decides whether a product must be sent: it returns true when the product's current hash
        /// equals the stored one, false when it is new or changed. It also records the new hash,
        /// marks the entry "A" (seen) or adds it as "I" (new), and creates the control list when
        /// none exists. Stock from the override file replaces the row's stock first, so the hash
        /// and the later upload use the same quantity.
        /// </summary>
        private bool VerificarMD5WithTXT(ref eCommerce.TXT_PromoProdutos oTXT, List<eCommerce.TXT_ProdutosEstoque> oTXTEst, DataRow odrProdutos)
        {
            string sCodProduto;

            bool result = false;

            try
            {
                string sMD5;
                int iPos = -1;
                int iPosEst = -1;
                var dQtde = (decimal)odrProdutos["QTA_ESTOQUE"];

                sCodProduto = odrProdutos["COD_PRODUTO"].ToString();
                sCodProduto = sCodProduto ?? "";
                sCodProduto = sCodProduto.Trim();
                /***************************************************/
                if (!sCodProduto.All(char.IsDigit))
                {
                    // Codes with any non-digit character are reported as unchanged, so they are
                    // never uploaded and never enter the control list.
                    result = true;
                    return result;
                }
                /***************************************************/

                if (oTXTEst != null)
                    iPosEst = oTXTEst.FindIndex(oItem => oItem.EAN == sCodProduto);

                // The override quantity is written back into the DataRow, and Subir_DadosProdutos
                // reads QTA_ESTOQUE from that row afterwards, so the overridden stock is what gets
                // sent.
                if (iPosEst > -1)
                {
                    dQtde = oTXTEst[iPosEst].Quantidade;
                    odrProdutos["QTA_ESTOQUE"] = dQtde;
                }

                // The hash covers code, stock with three decimals, sale price and promotion price,
                // so a change in any of them marks the product as changed.
                sMD5 = clsPublicas.CreateMD5(odrProdutos["COD_PRODUTO"].ToString() + Publicas.objAUX.FormatDec(dQtde.ToString(), 3) + odrProdutos["VALOR_VENDA"].ToString() + odrProdutos["VALOR_PROMOCAO"].ToString());

                if (oTXT != null)
                {
                    iPos = oTXT.oProdutos.FindIndex(oItem => oItem.EAN == odrProdutos["COD_PRODUTO"].ToString());
                    if (iPos > -1)
                    {
                        // The stored hash is replaced even when it differs, so if the upload later
                        // fails, AlterarMD5TXT must mark the entry "E" or the change would count
                        // as sent.
                        result = (sMD5 == oTXT.oProdutos[iPos].MD5);
                        oTXT.oProdutos[iPos].Status = "A";
                        oTXT.oProdutos[iPos].MD5 = sMD5;
                    }
                }
                else
                {
                    // With no control list, a new empty one is made and returned through the ref
                    // parameter; iPos stays -1, so the product is added as new below.
                    oTXT = new eCommerce.TXT_PromoProdutos();
                    oTXT.oProdutos = new List<eCommerce.TXT_PromoProdutos.DadosProdutosMD5>();
                }

                // Only products not already in the list are added, with status "I".
                if (iPos < 0)
                {
                    oTXT.oProdutos.Add(new eCommerce.TXT_PromoProdutos.DadosProdutosMD5(odrProdutos["COD_PRODUTO"].ToString(), sMD5, "I"));
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tFarmaciaAPP (VerificarMD5WithTXT)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("FarmaciaAPP\n(VerificarMD5WithTXT)\n" + ex.Message);
                throw new Exception("FarmaciaAPP\n(VerificarMD5WithTXT)\n" + ex.Message);
            }
            return result;
        }

        /// <summary>
        /// Tries to read an error body in two shapes: first as FAPP_Erro_Ex with an errors list,
        /// then, if that yields nothing, as Error_Msg_Retorno. Parse exceptions are logged and
        /// shown but not rethrown. A null result or empty body returns at once.
        /// </summary>
        private void VerificarRetornoAPI(JSON.RetornoHTTP.Rootobject oRet)
        {
            if (oRet == null)
                return;

            try
            {
                if (oRet.APIRestResult != string.Empty)
                {
                    object oErro = null;

                    oErro = this.oJSONAux.GerarJSonToClass<JSON.FAPP_Erro_Ex>(oRet.APIRestResult);
                    if (oErro == null || (oErro as JSON.FAPP_Erro_Ex).errors == null || (oErro as JSON.FAPP_Erro_Ex).errors.Count() <= 0)
                        oErro = this.oJSONAux.GerarJSonToClass<JSON.Error_Msg_Retorno.Rootobject>(oRet.APIRestResult);
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("FarmaciaAPP\n(VerificarRetornoAPI)\n" + ex.Message);
            }
        }

        #endregion "FuncoesPrincipal"

        #region API FarmaciaAPP
        /// <summary>
        /// Checks whether an offer exists for an EAN. It returns 1 when the response carries an
        /// offer with a SKU, -1 for a 404 whose first error code is 1, -500015 for another 404
        /// error code, -500005 when Comunicar returned nothing, and -500010 for any other outcome.
        /// Exceptions are rethrown.
        /// </summary>
        public int JSONGetProdutoByRefId(string sRefId)
        {
            JSON.FAPP_Produto_Retorno oRetorno;
            JSON.FAPP_Erro_Ex oErro;
            JSON.RetornoHTTP.Rootobject oRet;
            int iResult = -500010;

            try
            {
                oRet = new JSON.RetornoHTTP.Rootobject();
                oRetorno = new JSON.FAPP_Produto_Retorno();
                oErro = new JSON.FAPP_Erro_Ex();
                bool llError = false;

                oRet = Comunicar(enumFarmaciaAPP_Funcoes.ProdutoRefId, sRefId);
                if (oRet != null)
                {
                    if (oRet.RetornoCodigo == 200)
                    {
                        if (oRet.APIRestResult == string.Empty)
                            llError = true;
                        else
                        {
                            oRetorno = this.oJSONAux.GerarJSonToClass<JSON.FAPP_Produto_Retorno>(oRet.APIRestResult);
                            if (oRetorno != null && oRetorno.offer != null && !string.IsNullOrEmpty(oRetorno.offer.sku))
                                iResult = 1;
                            else
                                llError = true;
                        }
                    }
                    else if (oRet.RetornoCodigo == 404)
                    {
                        oErro = this.oJSONAux.GerarJSonToClass<JSON.FAPP_Erro_Ex>(oRet.APIRestResult);
                        if (oErro != null && oErro.errors != null && oErro.errors.Count() > 0)
                        {
                            // Only the first error in the list is checked; code 1 is reported as
                            // -1 and any other code as -500015.
                            iResult = (oErro.errors[0].code == 1) ? -1 : -500015;
                        }
                        else
                            llError = true;
                    }
                    else
                    {
                        llError = true;
                    }

                    if (llError)
                        this.VerificarRetornoAPI(oRet);
                }
                else
                {
                    iResult = -500005;
                }
            }
            catch (Exception ex)
            {
                iResult = -999999;

                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("FarmaciaAPP\n(JSONGetProdutoByRefId)\n" + ex.Message);
                throw new Exception("FarmaciaAPP\n(JSONGetProdutoByRefId)\n" + ex.Message);
            }
            return iResult;
        }

        /// <summary>
        /// Fetches the carriers (shipping policies). It returns the parsed object, or an empty
        /// object when the call did not succeed; it returns null only when the response could not
        /// be parsed or Comunicar returned nothing. Exceptions are rethrown.
        /// </summary>
        public JSON.Transportadora_Retorno.Rootobject JSONGetTransportadoras()
        {
            JSON.Transportadora_Retorno.Rootobject oRetorno = null;

            try
            {
                oRetorno = new JSON.Transportadora_Retorno.Rootobject();

                JSON.RetornoHTTP.Rootobject oRet;
                oRet = new JSON.RetornoHTTP.Rootobject();
                bool llError = false;

                oRet = Comunicar(enumFarmaciaAPP_Funcoes.Transportadoras, "");
                if (oRet != null)
                {
                    if (oRet.RetornoCodigo == 200)
                    {
                        if (oRet.APIRestResult == string.Empty)
                            llError = true;
                        else
                        {
                            oRetorno = this.oJSONAux.GerarJSonToClass<JSON.Transportadora_Retorno.Rootobject>(oRet.APIRestResult);
                            if (oRetorno == null)
                                llError = true;
                        }
                    }
                    else
                        llError = true;

                    if (llError)
                        this.VerificarRetornoAPI(oRet);
                }
                else
                {
                    oRetorno = null;
                }
            }
            catch (Exception ex)
            {
                oRetorno = null;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("FarmaciaAPP\n(JSONGetTransportadoras)\n" + ex.Message);
                throw new Exception("FarmaciaAPP\n(JSONGetTransportadoras)\n" + ex.Message);
            }
            return oRetorno;
        }

        /// <summary>
        /// Changes an order's state. Comunicar puts only the order id into the URL and sends no
        /// body, so the state text after the tab does not reach the request. It succeeds only on
        /// status 200 with the body "true", case-insensitive.
        /// </summary>
        private bool JSONPostPedidos(string sOrderId, enumFarmaciaAPP_OrderChange enumStatus)
        {
            JSON.RetornoHTTP.Rootobject oRet;
            bool lError;
            bool bResult = false;

            try
            {
                oRet = new JSON.RetornoHTTP.Rootobject();
                lError = false;

                oRet = Comunicar(enumFarmaciaAPP_Funcoes.PedidosAlterarStatus, sOrderId.ToString() + "\t" + enumStatus.ToString().Replace("_", "-"));
                if (oRet != null)
                {
                    if (oRet.RetornoCodigo == 200)
                    {
                        // Any 200 body other than "true", such as "false" or a JSON object, counts
                        // as failure and is passed to VerificarRetornoAPI.
                        if (oRet.APIRestResult.ToLower() == "true")
                            bResult = true;
                        else
                            lError = true;
                    }
                    else
                    {
                        lError = true;
                    }

                    if (lError)
                        VerificarRetornoAPI(oRet);
                }
            }
            catch (Exception ex)
            {
                bResult = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("FarmaciaAPP\n(JSONPostPedidos)\n" + ex.Message);
                throw new Exception("FarmaciaAPP\n(JSONPostPedidos)\n" + ex.Message);
            }
            return bResult;
        }

        /// <summary>
        /// Posts the invoice of a finished sale and returns the parsed reply, taking its receipt
        /// through sRecibo. It returns null on parse or other failures, except for a 404, which
        /// returns a new object with only the order id so the caller treats the sale as done. JSON
        /// build failure is shown as a message; exceptions are rethrown.
        /// </summary>
        private Pedidos_Invoice_Retorno.Rootobject JSONPostPedidosInvoice(DataRow oVenda, ref string sRecibo)
        {
            Pedidos_Invoice_envio.Rootobject oPedido;
            JSON.RetornoHTTP.Rootobject oRet;
            Pedidos_Invoice_Retorno.Rootobject oRetorno = null;
            sRecibo = "";
            try
            {
                oPedido = new Pedidos_Invoice_envio.Rootobject();
                oRet = new JSON.RetornoHTTP.Rootobject();
                bool lError = false;

                // Same number-then-key fallback as the database update, so the API and the local
                // record receive the same invoice identifier.
                oPedido.invoiceNumber = GetInvoiceNumberOrKey("K", oVenda);
                if (string.IsNullOrEmpty(oPedido.invoiceNumber))
                    oPedido.invoiceNumber = GetInvoiceNumberOrKey("N", oVenda);
                // The value is sent in cents: 123.45 becomes 12345. Convert.ToInt32 rounds a
                // half-cent to the nearest even number.
                oPedido.invoiceValue = Convert.ToInt32((decimal)oVenda["vlr_venda"] * 100);
                // The issue time is the current UTC time in sortable format (yyyy-MM-ddTHH:mm:ss)
                // with no offset.
                oPedido.issuanceDate = System.DateTime.UtcNow.ToString("s");
                
                string sDados = this.oJSONAux.GerarClassToJSON<Pedidos_Invoice_envio.Rootobject>(oPedido);

                if (!string.IsNullOrEmpty(sDados))
                {
                    oRet = Comunicar(enumFarmaciaAPP_Funcoes.PedidosInvoice, oVenda["nro_ecommerce"].ToString() + "\t" + sDados);
                    if (oRet != null)
                    {
                        if (oRet.RetornoCodigo == 200)
                        {
                            if (oRet.APIRestResult != string.Empty)
                            {
                                oRetorno = this.oJSONAux.GerarJSonToClass<Pedidos_Invoice_Retorno.Rootobject>(oRet.APIRestResult);
                                if (oRetorno != null)
                                    sRecibo = oRetorno.receipt;

                                lError = (oRetorno == null);
                            }
                            else
                            {
                                lError = true;
                            }
                        }
                        else
                        {
                            // A 404 is still logged as an error, but the returned object is not
                            // null, so Subir_VendasStatus marks the sale "Q" without a receipt.
                            if (oRet.RetornoCodigo == 404)
                            {
                                oRetorno = new Pedidos_Invoice_Retorno.Rootobject();
                                oRetorno.orderId = oVenda["nro_ecommerce"].ToString();
                            }
                            lError = true;
                        }

                        if (lError)
                            VerificarRetornoAPI(oRet);
                    }
                }
                else
                {
                    oeComm.onDisplayMessage("FarmaciaAPP\n(JSONPostPedidosInvoice)\nER-GerarJSON (Pedido-ID: " + oVenda["nro_ecommerce"].ToString() + ")");
                }
            }
            catch (Exception ex)
            {
                oRetorno = null;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("FarmaciaAPP\n(JSONPostPedidosInvoice)\n" + ex.Message);
                throw new Exception("FarmaciaAPP\n(JSONPostPedidosInvoice)\n" + ex.Message);
            }
            return oRetorno;
        }

        /// <summary>
        /// Tells the API that an order is being handled; the URL is built from the order id, and
        /// success requires status 200 with body "true".
        /// </summary>
        private bool JSONPostPedidosProntoParaManuseio(string sOrderId)
        {
            JSON.RetornoHTTP.Rootobject oRet;
            bool lError;
            bool bResult = false;

            try
            {
                oRet = new JSON.RetornoHTTP.Rootobject();
                lError = false;

                // The trailing tab leaves the second field empty, so nothing is appended after the
                // start-handling path.
                oRet = Comunicar(enumFarmaciaAPP_Funcoes.PedidosProntoParaManuseio, sOrderId.ToString() + "\t");
                if (oRet != null)
                {
                    if (oRet.RetornoCodigo == 200)
                    {
                        if (oRet.APIRestResult.ToLower() == "true")
                            bResult = true;
                        else
                            lError = true;
                    }
                    else
                    {
                        lError = true;
                    }

                    if (lError)
                        VerificarRetornoAPI(oRet);
                }
            }
            catch (Exception ex)
            {
                bResult = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("FarmaciaAPP\n(JSONPostPedidosProntoParaManuseio)\n" + ex.Message);
                throw new Exception("FarmaciaAPP\n(JSONPostPedidosProntoParaManuseio)\n" + ex.Message);
            }
            return bResult;
        }

        /// <summary>
        /// Posts a sale's tracking number and tracking address against its order and invoice,
        /// returns true when the reply parses, and hands back the receipt. JSON build failure is
        /// shown as a message; exceptions are rethrown.
        /// </summary>
        private bool JSONPostPedidosTracking(DataRow drVenda, ref string sRecibo)
        {
            JSON.Pedidos_Tracking_Envio.Rootobject oPedido;
            JSON.Pedidos_Invoice_Retorno.Rootobject oRetorno = null;
            JSON.RetornoHTTP.Rootobject oRet;
            bool lError;
            bool bResult = false;
            try
            {
                oPedido = new JSON.Pedidos_Tracking_Envio.Rootobject();
                oRet = new JSON.RetornoHTTP.Rootobject();
                lError = false;

                // "K" gives the document number when one exists; otherwise "N" gives the key,
                // coupon counter or quote number, which fills {invoiceNumber} in the path.
                var sKeyInvoiceNumber = GetInvoiceNumberOrKey("K", drVenda);
                if(string.IsNullOrEmpty(sKeyInvoiceNumber))
                    sKeyInvoiceNumber = GetInvoiceNumberOrKey("N", drVenda);
                var sOrderId = drVenda["nro_ecommerce"].ToString();
                oPedido.trackingNumber = drVenda["nro_track"].ToString();
                // The tracking address is a fixed address with the tracking number appended as its
                // id parameter.
                oPedido.trackingUrl = "https://www.linkcorreios.com.br/?id=" + oPedido.trackingNumber;

                string sDados = this.oJSONAux.GerarClassToJSON<JSON.Pedidos_Tracking_Envio.Rootobject>(oPedido);
                if (!string.IsNullOrEmpty(sDados))
                {
                    // Three tab-separated fields: order id, invoice identifier and JSON body,
                    // matching Comunicar's PedidosTracking case.
                    oRet = Comunicar(enumFarmaciaAPP_Funcoes.PedidosTracking, sOrderId.ToString() + "\t" + sKeyInvoiceNumber.ToString() + "\t" + sDados);
                    if (oRet != null)
                    {
                        if (oRet.RetornoCodigo == 200)
                        {
                            if (oRet.APIRestResult != string.Empty)
                            {
                                oRetorno = this.oJSONAux.GerarJSonToClass<JSON.Pedidos_Invoice_Retorno.Rootobject>(oRet.APIRestResult);
                                if (oRetorno != null)
                                {
                                    sRecibo = oRetorno.receipt;
                                    bResult = true;
                                }

                                lError = (oRetorno == null);
                            }
                            else
                                lError = true;
                        }
                        else
                            lError = true;

                        if (lError)
                            VerificarRetornoAPI(oRet);
                    }
                }
                else
                {
                    oeComm.onDisplayMessage("FarmaciaAPP\n(JSONPostPedidos)\nER-GerarJSON (Pedido-ID: " + sOrderId + ")");
                }
            }
            catch (Exception ex)
            {
                bResult = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("FarmaciaAPP\n(JSONPostPedidosTracking)\n" + ex.Message);
                throw new Exception("FarmaciaAPP\n(JSONPostPedidosTracking)\n" + ex.Message);
            }
            return bResult;
        }

        /// <summary>
        /// Sends one product's offer by EAN, with the same price rules as the batch upload:
        /// promotion price plus original price when the promotion is positive and differs,
        /// otherwise the sale price; negative stock is sent as 0. It succeeds on status 200 with
        /// any non-empty body.
        /// </summary>
        private bool JSONPutProdutoByEAN(DataRow drProd)
        {
            JSON.FAPP_Produto_Envio oProd;
            JSON.RetornoHTTP.Rootobject oRet;
            bool lError;
            bool bResult = false;

            try
            {
                oProd = new JSON.FAPP_Produto_Envio();
                oRet = new JSON.RetornoHTTP.Rootobject();
                lError = false;

                var iQtde = (int)(decimal)drProd["QTA_ESTOQUE"];
                var dVlrVenda = (decimal)drProd["VALOR_VENDA"];
                var dVlrPromoc = (decimal)drProd["VALOR_PROMOCAO"];

                dVlrVenda = Publicas.objAUX.Trunca(dVlrVenda, 2);
                dVlrPromoc = Publicas.objAUX.Trunca(dVlrPromoc, 2);

                oProd.sku = drProd["COD_PRODUTO"].ToString();
                if (dVlrVenda != dVlrPromoc && dVlrPromoc > 0)
                {
                    oProd.price = (float)dVlrPromoc;
                    oProd.price_original = (float)dVlrVenda;
                }
                else
                {
                    oProd.price = (float)dVlrVenda;
                }

                if (iQtde > 0)
                    oProd.available = iQtde;
                else
                    oProd.available = 0;

                string sDados = this.oJSONAux.GerarClassToJSON<JSON.FAPP_Produto_Envio>(oProd, true);
                if (!string.IsNullOrEmpty(sDados))
                {
                    oRet = Comunicar(enumFarmaciaAPP_Funcoes.CatalogoAtualizar, drProd["COD_PRODUTO"].ToString() + "\t" + sDados);
                    if (oRet != null)
                    {
                        if (oRet.RetornoCodigo == 200)
                        {
                            if (!string.IsNullOrEmpty(oRet.APIRestResult))
                                bResult = true;
                            else
                                lError = true;
                        }
                        else
                            lError = true;

                        if (lError)
                            VerificarRetornoAPI(oRet);
                    }
                }
                else
                {
                    oeComm.onDisplayMessage("FarmaciaAPP\n(JSONPutProdutoByEAN)\nER-GerarJSON (Prod: " + drProd["COD_PRODUTO"] + ")");
                }
            }
            catch (Exception ex)
            {
                bResult = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("FarmaciaAPP\n(JSONPutProdutoByEAN)\n" + ex.Message);
                throw new Exception("FarmaciaAPP\n(JSONPutProdutoByEAN)\n" + ex.Message);
            }
            return bResult;
        }

        /// <summary>
        /// Sends a prepared list of offer objects, which the caller has joined with ", ", wrapped
        /// in "[" and "]". Success is status 200 with a non-empty body; empty input only shows a
        /// message and returns false.
        /// </summary>
        private bool JSONPutProdutoLote(string sJSON)
        {
            JSON.RetornoHTTP.Rootobject oRet;
            bool lError;
            bool bResult = false;

            try
            {
                oRet = new JSON.RetornoHTTP.Rootobject();
                System.Text.StringBuilder sbDados = new System.Text.StringBuilder();
                lError = false;

                if (!string.IsNullOrEmpty(sJSON))
                {
                    // Subir_DadosProdutos passes objects without brackets, so the array brackets
                    // are added here.
                    oRet = Comunicar(enumFarmaciaAPP_Funcoes.CatalogoAtualizarLote, '[' + sJSON + ']');
                    if (oRet != null)
                    {
                        if (oRet.RetornoCodigo == 200)
                        {
                            if (!string.IsNullOrEmpty(oRet.APIRestResult))
                                bResult = true;
                            else
                                lError = true;
                        }
                        else
                            lError = true;

                        if (lError)
                            VerificarRetornoAPI(oRet);
                    }
                }
                else
                {
                    oeComm.onDisplayMessage("FarmaciaAPP\n(JSONPutProdutoLote)");
                }
            }
            catch (Exception ex)
            {
                bResult = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("FarmaciaAPP\n(JSONPutProdutoLote)\n" + ex.Message);
                throw new Exception("FarmaciaAPP\n(JSONPutProdutoLote)\n" + ex.Message);
            }
            return bResult;
        }

        /// <summary>
        /// Fetches one order's details. The raw JSON is appended to a daily file in the working
        /// directory before parsing, and the parsed order is returned, or null on any failure. When
        /// the Debug switch in online.ini is "S", local files can replace the response.
        /// </summary>
        private JSON.Pedidos_Retorno02.Rootobject JSONGetPedidoId(string orderId)
        {
            JSON.RetornoHTTP.Rootobject oRet;
            JSON.Pedidos_Retorno02.Rootobject oRetorno = null;

            try
            {
                oRet = new JSON.RetornoHTTP.Rootobject();
                bool lError = false;

                oRet = Comunicar(enumFarmaciaAPP_Funcoes.PedidosId, orderId);
                if (oRet != null)
                {
                    string sDeb = "N";
                    // Reads the Debug key from online.ini in the working directory; with "S" and a
                    // FarmaciaAPP_getpedidoid.txt file present, that file's content is used as a
                    // 200 response.
                    Publicas.objINI.VarInis("Debug", "OBDALIN eCommerce FarmaciaAPP", ref sDeb, System.IO.Path.Combine(System.Environment.CurrentDirectory, "online.ini"), "R");
                    if (sDeb == "S" && System.IO.File.Exists("FarmaciaAPP_getpedidoid.txt"))
                    {
                        oRet.RetornoCodigo = 200;
                        oRet.APIRestResult = System.IO.File.ReadAllText("FarmaciaAPP_getpedidoid.txt");
                    }

                    if (oRet.RetornoCodigo == 200)
                    {
                        if (oRet.APIRestResult != string.Empty)
                        {
                            // Every successful response is kept in FarmaciaAPP_PEDIDOID_ plus the
                            // date text; a file with the same name is appended to, separated by
                            // blank lines.
                            System.IO.File.AppendAllText("FarmaciaAPP_PEDIDOID_" + Publicas.objDATA.DToS(DateTime.Now) + ".TXT", oRet.APIRestResult + "\n\n");

                            oRetorno = this.oJSONAux.GerarJSonToClass<Pedidos_Retorno02.Rootobject>(oRet.APIRestResult);

                            lError = (oRetorno == null);

                            // In debug replay, the order date is moved to today with its time of
                            // day kept, "4" is put before the sequence and "4-" before the order
                            // id, so the replayed order gets ids different from the ones in the
                            // file.
                            if (!lError && sDeb == "S" && System.IO.File.Exists("FarmaciaAPP_getpedidos.txt"))
                            {
                                string sDataTime = _oData.DToST(oRetorno.creationDate.DateTime);
                                sDataTime = _oData.DToS(DateTime.Now) + " " + Publicas.objSTR.RetString(sDataTime, " ", 2);

                                oRetorno.creationDate = (DateTimeOffset)Publicas.objDATA.SToDT(sDataTime);
                                oRetorno.sequence = '4' + oRetorno.sequence;
                                oRetorno.orderId = "4-" + oRetorno.orderId;
                            }

                        }
                        else
                            lError = true;
                    }
                    else
                        lError = true;

                    if (lError)
                        VerificarRetornoAPI(oRet);
                }
            }
            catch (Exception ex)
            {
                oRetorno = null;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("FarmaciaAPP\n(JSONGetPedidoId)\n" + ex.Message);
                throw new Exception("FarmaciaAPP\n(JSONGetPedidoId)\n" + ex.Message);
            }
            return oRetorno;
        }

        /// <summary>
        /// Lists orders in ready-for-handling state, saves the raw JSON to a daily file and returns
        /// the parsed list or null. With Debug "S" in online.ini and FarmaciaAPP_getpedidos.txt
        /// present, that file replaces the response.
        /// </summary>
        private JSON.Pedidos_Retorno.Rootobject JSONGetPedidos()
        {
            JSON.RetornoHTTP.Rootobject oRet;
            JSON.Pedidos_Retorno.Rootobject oRetorno = null;

            try
            {
                oRet = new JSON.RetornoHTTP.Rootobject();
                bool lError = false;

                oRet = Comunicar(enumFarmaciaAPP_Funcoes.PedidosStatus, enumFarmaciaAPP_OrderStatus.ready_for_handling.ToString().Replace("_", "-"));
                if (oRet != null)
                {
                    var sDeb = "N";
                    Publicas.objINI.VarInis("Debug", "OBDALIN eCommerce FarmaciaAPP", ref sDeb, System.IO.Path.Combine(System.Environment.CurrentDirectory, "online.ini"), "R");
                    if (sDeb == "S" && System.IO.File.Exists("FarmaciaAPP_getpedidos.txt"))
                    {
                        oRet.RetornoCodigo = 200;
                        oRet.APIRestResult = System.IO.File.ReadAllText("FarmaciaAPP_getpedidos.txt");
                    }

                    if (oRet.RetornoCodigo == 200)
                    {
                        if (oRet.APIRestResult != string.Empty)
                        {
                            System.IO.File.AppendAllText("FarmaciaAPP_PEDIDOS_" + Publicas.objDATA.DToS(DateTime.Now) + ".TXT", oRet.APIRestResult + "\n\n");
                            oRetorno = this.oJSONAux.GerarJSonToClass<JSON.Pedidos_Retorno.Rootobject>(oRet.APIRestResult);

                            if (oRetorno == null)
                                lError = true;
                        }
                        else
                            lError = true;
                    }
                    else
                        lError = true;

                    if (lError)
                        VerificarRetornoAPI(oRet);
                }
            }
            catch (Exception ex)
            {
                oRetorno = null;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("FarmaciaAPP\n(JSONGetPedidos)\n" + ex.Message);
                throw new Exception("FarmaciaAPP\n(JSONGetPedidos)\n" + ex.Message);
            }
            return oRetorno;
        }

        #endregion API FarmaciaAPP

        /// <summary>
        /// Reads or writes every FarmaciaAPP setting through ProPublicas.Configuracao, as chosen by
        /// sGravarLer: "W" writes, as after a token refresh or catalog reset. Flags are stored as
        /// "S"/"N" text and turned back into booleans. Afterwards the settings are logged, with the
        /// client secret masked and the token omitted. Errors are logged and rethrown.
        /// </summary>
        public static void DadosConfiguracao(IWin32Window wTela, eCommerce.eCommerceAtivos oAtivos, Auxiliar.TipoConexao tpConexao, string sGravarLer)
        {
            try
            {
                var sCommerce = Enum.GetName(typeof(Publicas.enumeCommerce), (Publicas.enumeCommerce.FarmaciaAPP));
                var sCommerceName = Publicas.EnumDescription(Publicas.enumeCommerce.FarmaciaAPP);
                var sTemp = "";

                ProPublicas.Configuracao(wTela, sCommerce, "URL", ref oAtivos.URL, ProPublicas.ConfiguracaoEnum.IP, "", ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sCommerce, "URL Token", ref oAtivos.URLToken, ProPublicas.ConfiguracaoEnum.IP, "", ProPublicas.sCodLoja, tpConexao, sGravarLer);
                // The grant type is stored under "Grant Type" but kept in the LojaNumeroCRF field,
                // which Comunicar sends as grant_type.
                ProPublicas.Configuracao(wTela, sCommerce, "Grant Type", ref oAtivos.LojaNumeroCRF, ProPublicas.ConfiguracaoEnum.IP, "", ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sCommerce, "Scope", ref oAtivos.Scope, ProPublicas.ConfiguracaoEnum.IP, "", ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sCommerce, "Client id", ref oAtivos.ClientId, ProPublicas.ConfiguracaoEnum.IP, "", ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sCommerce, "Client Secret", ref oAtivos.Chave, ProPublicas.ConfiguracaoEnum.IP, "", ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sCommerce, "TOKEN", ref oAtivos.Token, ProPublicas.ConfiguracaoEnum.IP, "", ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sCommerce, "TOKEN VALIDADE", ref oAtivos.TokenValidade, ProPublicas.ConfiguracaoEnum.IP, "", ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sCommerce, "TOKEN TYPR", ref oAtivos.TokenType, ProPublicas.ConfiguracaoEnum.IP, "", ProPublicas.sCodLoja, tpConexao, sGravarLer);

                ProPublicas.Configuracao(wTela, sCommerce, "Data Reset Catalog", ref oAtivos.DataResetCatalog, ProPublicas.ConfiguracaoEnum.IP, "", ProPublicas.sCodLoja, tpConexao, sGravarLer);

                ProPublicas.Configuracao(wTela, sCommerce, "Vendedor Padrao", ref oAtivos.VendedorPadrao, ProPublicas.ConfiguracaoEnum.IP, "", ProPublicas.sCodLoja, tpConexao, sGravarLer);

                // Each flag is turned into "S"/"N" before the call and read back after it, so one
                // piece of code serves both reading and writing.
                sTemp = oAtivos.Preco ? "S" : "N";
                ProPublicas.Configuracao(wTela, sCommerce, "Preco", ref sTemp, ProPublicas.ConfiguracaoEnum.IP, "", ProPublicas.sCodLoja, tpConexao, sGravarLer);
                oAtivos.Preco = sTemp == "S";

                sTemp = oAtivos.Estoque ? "S" : "N";
                ProPublicas.Configuracao(wTela, sCommerce, "Estoque", ref sTemp, ProPublicas.ConfiguracaoEnum.IP, "", ProPublicas.sCodLoja, tpConexao, sGravarLer);
                oAtivos.Estoque = sTemp == "S";

                sTemp = oAtivos.Venda ? "S" : "N";
                ProPublicas.Configuracao(wTela, sCommerce, "Venda", ref sTemp, ProPublicas.ConfiguracaoEnum.IP, "", ProPublicas.sCodLoja, tpConexao, sGravarLer);
                oAtivos.Venda = sTemp == "S";

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss"));
                eCommerce._sbLog.AppendLine(" \t\t\tURL           : " + oAtivos.URL);
                eCommerce._sbLog.AppendLine(" \t\t\tURL TOKEN     : " + oAtivos.URLToken);
                eCommerce._sbLog.AppendLine(" \t\t\tGRANT TYPE    : " + oAtivos.LojaNumeroCRF);
                eCommerce._sbLog.AppendLine(" \t\t\tSCOPE         : " + oAtivos.Scope);
                eCommerce._sbLog.AppendLine(" \t\t\tCLIENT ID     : " + oAtivos.ClientId);
                // Only whether a secret is set is logged, as "****" or empty.
                eCommerce._sbLog.AppendLine(" \t\t\tCLIENT SECRET : " + (string.IsNullOrEmpty(oAtivos.Chave) ? "" : "****"));
                eCommerce._sbLog.AppendLine(" \t\t\tVEN PADRAO    : " + oAtivos.VendedorPadrao);
                eCommerce._sbLog.AppendLine(" \t\t\tPRECO         : " + oAtivos.Preco.ToString());
                eCommerce._sbLog.AppendLine(" \t\t\tESTOQUE       : " + oAtivos.Estoque.ToString());
                eCommerce._sbLog.AppendLine(" \t\t\tVENDA         : " + oAtivos.Venda.ToString());
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsFarmaciaAPP.DadosConfiguracao");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                throw new Exception("clsFarmaciaAPP.DadosConfiguracao: " + ex.Message);
            }
        }

        /// <summary>
        /// Sets the defaults: production endpoints, client-credentials grant, partner scope, price
        /// and stock upload on, sales and label features off, and empty credentials and token. When
        /// either of two source files exists two folders above the working directory, development
        /// endpoints, credentials and a default seller replace them.
        /// </summary>
        public static void DefaultDadosConfiguracao(eCommerce.eCommerceAtivos oAtivos)
        {
            oAtivos.URL = "https://api.farmaciasapp.com.br/partner/v1/";
            oAtivos.URLToken = "https://api.farmaciasapp.com.br/oauth2/token";
            oAtivos.LojaNumeroCRF = "client_credentials";
            oAtivos.Scope = "partner_all";
            oAtivos.ClientId = "";
            oAtivos.Chave = "";
            oAtivos.Token = "";
            oAtivos.TokenValidade = "";
            oAtivos.TokenType = "";
            oAtivos.DataResetCatalog = "";
            oAtivos.VendedorPadrao = "";
            oAtivos.Preco = true;
            oAtivos.Estoque = true;
            oAtivos.Venda = false;
            oAtivos.Correio = false;
            oAtivos.oDadosCorreio = null;

            // The check uses paths relative to the working directory, so it depends on where the
            // program is started from.
            if (System.IO.File.Exists("..\\..\\FormEvteVik.vb") || System.IO.File.Exists("..\\..\\Form1.cs"))
            {
                oAtivos.URL = "https://api.fappdev.com/partner/v1/";
                oAtivos.URLToken = "https://api.fappdev.com/oauth2/token";
                oAtivos.VendedorPadrao = "22";
                oAtivos.ClientId = "YOUR_CLIENT_ID";
                oAtivos.Chave = "YOUR_CLIENT_SECRET";
            }
        }

        /// <summary>
        /// Runs one integration pass. "U" uploads products, then sale invoices, then tracking; "D"
        /// downloads orders, which also needs the local connection. Each step is gated by its
        /// setting and by the stop flags. Without a store code nothing runs. Errors are stored in
        /// _sMensagem and shown, not rethrown. Both connections are closed and the request
        /// reference cleared on every exit.
        /// </summary>
        public void Executar(string psIntegracao)
        {
            try
            {
                if (clsPublicas.ConectarBancoDados(this.oeComm))
                {
                    if (ProPublicas.sCodLoja == string.Empty)
                    {
                        this.oeComm.onDisplayMessage("FarmaciaAPP\n(Executar)\nContrato não Informado !");
                        return;
                    }

                    // The order is fixed: products first, then invoices, then tracking, each run
                    // only if the stop flags are still clear.
                    if (psIntegracao == "U")
                    {
                        if ((oDadoseCommerce.Cadastrar || oDadoseCommerce.Preco || oDadoseCommerce.Estoque))
                        {
                            if (eCommerce.bTerminar || eCommerce.bSuspend)
                                ;
                            else
                                Subir_DadosProdutos();
                        }

                        if (oDadoseCommerce.Venda)
                        {
                            if (eCommerce.bTerminar || eCommerce.bSuspend)
                                ;
                            else
                                Subir_VendasStatus();
                        }

                        if (oDadoseCommerce.Correio)
                        {
                            if (eCommerce.bTerminar || eCommerce.bSuspend)
                                ;
                            else
                                Subir_Etiquetas();
                        }
                    }
                    else if (psIntegracao == "D")
                    {
                        // Orders are written to the local tables, so the download needs the local
                        // connection as well as the one opened above.
                        if (clsPublicas.ConectarBancoDados(this.oeComm, Auxiliar.TipoConexao.Local))
                        {
                            if (oDadoseCommerce.Venda)
                            {
                                if (eCommerce.bTerminar || eCommerce.bSuspend)
                                    ;
                                else
                                    Baixar_Vendas();
                            }
                        }
                    }
                }                
                return;
            }
            catch (Exception ex)
            {
                _sMensagem = "Executar: " + '\n' + ex.Message;
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsFarmaciaAPP.Executar");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("FarmaciaAPP" + '\n' + ex.Message);
                return;
            }
            finally
            {
                // Both connections are closed even when only one was opened or the store code was
                // missing.
                clsPublicas.DesconectarBancoDados(Auxiliar.TipoConexao.Nuvem);
                clsPublicas.DesconectarBancoDados(Auxiliar.TipoConexao.Local);
                ReiniciarWC();
            }
        }

        /// <summary>
        /// Runs an administrative action. For the label entry it loads the carrier settings and
        /// opens the label form as a modal dialog, or shows a notice when none are configured.
        /// Errors are shown in a message box, and the connection is closed in the finally block
        /// once the awaited work has finished.
        /// </summary>
        public async void FuncaoAdministrativa(enumFarmaciaAPP_ADM enumFuncao, eCommerce.eCommerceAtivos oAtivo)
        {
            List<eCommerce.DadosTransportador> lsCorreiosCfg;

            try
            {
                if (clsPublicas.ConectarBancoDados(this.oeComm, oeComm.ConectarEm))
                {
                    if (ProPublicas.sCodLoja == string.Empty)
                    {
                        this.oeComm.onDisplayMessage("FarmaciaAPP\n(Executar)\nContrato não Informado !");
                        return;
                    }

                    switch (enumFuncao)
                    {
                        case enumFarmaciaAPP_ADM.Correios:
                            {
                                // The awaited settings load shows its own waiting window; the form
                                // opens only after it closes.
                                lsCorreiosCfg = await this.PreencheClassConfiguracaoTransportadoras();

                                if (lsCorreiosCfg != null && lsCorreiosCfg.Count > 0)
                                {
                                    var oFrmGerarEtiquetas = new clseCommerce.Forms.FormGerarEtiquetas();

                                    oFrmGerarEtiquetas._oAtivo = oAtivo;
                                    oFrmGerarEtiquetas._oEcommerce = this.oeComm;
                                    oFrmGerarEtiquetas._lsCorreiosCfg = lsCorreiosCfg;
                                    oFrmGerarEtiquetas.ShowDialog(oeComm.Tela);
                                }
                                else
                                    MessageBox.Show(oeComm.Tela, "Dados do Correio não Configurados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information);
                                break;
                            }
                    }
                }
                else
                {
                    MessageBox.Show(oeComm.Tela, "FuncaoAdministrativa: \nNão foi Possível Conectar a Base de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                return;
            }
            catch (Exception ex)
            {
                MessageBox.Show(oeComm.Tela, "FuncaoAdministrativa: \n" + ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Stop);
                return;
            }
            finally
            {
                // Uses oeComm.ConectarEm, the same target as the connection opened above.
                clsPublicas.DesconectarBancoDados(oeComm.ConectarEm);
            }
        }

        /// <summary>
        /// Builds carrier settings from configuration rows. The third "_" field of dsc_chave groups
        /// rows into one carrier, and CODSERV or IMGSIMBOLO keys fill its fields. Example: key
        /// "A_B_S1_CODSERV" with value "123 - Name - 45" gives carrier "S1" with code "123", name
        /// "Name" and service id 45. It returns null when there are no rows and rethrows errors.
        /// </summary>
        public async Task<List<eCommerce.DadosTransportador>> PreencheClassConfiguracaoTransportadoras()
        {
            DataTable dtDados = new DataTable();
            List<eCommerce.DadosTransportador> lsResult = null;
            clsMensagem oMSG = null;
            var sSecao = Enum.GetName(typeof(Publicas.enumeCommerce), Publicas.enumeCommerce.FarmaciaAPP);

            try
            {
                oMSG = new clsMensagem();
                oMSG.Mensagem("Verificando Configuração !");

                // The database read runs on a worker thread so the waiting window stays
                // responsive; it assigns dtDados from that thread before the await completes.
                await Task.Run(() => dtDados = clsPublicas.DadosConfiguracaoTransportadoras(sSecao, null, "R", oeComm));

                if (dtDados != null && dtDados.Rows.Count > 0)
                {
                    string sChave, sConteudo;
                    long lidService = 0;
                    int iIdxCfgCorreios = -1;

                    lsResult = new List<eCommerce.DadosTransportador>();

                    foreach (DataRow dr in dtDados.Rows)
                    {
                        sChave = dr["dsc_chave"].ToString();
                        sConteudo = dr["dsc_valor"].ToString();

                        // Rows whose key has the same third field update one carrier entry; a new
                        // third field adds a new entry.
                        sChave = Publicas.objSTR.RetString(sChave, "_", 3).Trim();

                        iIdxCfgCorreios = lsResult.FindIndex(oItem => oItem.CodigoeCommerce == sChave);
                        if (iIdxCfgCorreios < 0)
                        {
                            lsResult.Add(new eCommerce.DadosTransportador());
                            iIdxCfgCorreios = lsResult.Count() - 1;
                        }

                        if (iIdxCfgCorreios > -1)
                        {
                            lsResult[iIdxCfgCorreios].CodigoeCommerce = sChave;

                            // The service id is read with TryParse, so a non-numeric third part
                            // leaves the value from the previous successful parse or 0, because
                            // lidService is shared across rows.
                            if (dr["dsc_chave"].ToString().IndexOf("CODSERV") > -1)
                            {
                                long.TryParse(Publicas.objSTR.RetString(sConteudo, "-", 3).Trim(), out lidService);

                                lsResult[iIdxCfgCorreios].CodigoCorreios = Publicas.objSTR.RetString(sConteudo, "-", 1).Trim();
                                lsResult[iIdxCfgCorreios].NomeCorreios = Publicas.objSTR.RetString(sConteudo, "-", 2).Trim();
                                lsResult[iIdxCfgCorreios].idServicoCorreios = lidService;
                            }
                            else if (dr["dsc_chave"].ToString().IndexOf("IMGSIMBOLO") > -1)
                            {
                                lsResult[iIdxCfgCorreios].ImagemCorreios = sConteudo;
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
                // The waiting window is released and its task awaited on every exit, including
                // after an exception.
                if (oMSG != null)
                {
                    oMSG.ReleaseWindow();
                    await oMSG.oMensagemTask;
                }
            }

            return lsResult;
        }

        /// <summary>
        /// Turns the API's carrier list into DadosTransportador entries carrying the trimmed
        /// carrier id and name, with the other fields empty or zero. It returns null when the list
        /// is missing or empty, and rethrows errors with this method's name.
        /// </summary>
        public List<eCommerce.DadosTransportador> GetTransportador()
        {
            List<eCommerce.DadosTransportador> lsDadosTransp = null;
            JSON.Transportadora_Retorno.Rootobject oTransportadoras = null;
            try
            {
                oTransportadoras = this.JSONGetTransportadoras();
                if (oTransportadoras != null && oTransportadoras.items != null && oTransportadoras.items.Count() > 0)
                {
                    lsDadosTransp = new List<eCommerce.DadosTransportador>();
                    foreach (var oItem in oTransportadoras.items)
                    {
                        lsDadosTransp.Add(new eCommerce.DadosTransportador("", oItem.id.Trim(), 0, "", "", oItem.name.Trim()));
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception("clsFarmaciaAPP.GetTransportador\n" + ex.Message);
            }
            return lsDadosTransp;
        }
    }
}
