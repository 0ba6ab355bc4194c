/*
 * Synchronises a store's local sales database with a marketplace REST API: it uploads product
 * price and stock batches, marks paid orders as ready for handling, posts tracking numbers, and
 * downloads new orders as customer, budget and e-commerce sale rows. Executar is the entry point.
 * With "U" it runs the product, order-status and label uploads in that order; with "D" it also
 * opens the cloud database and downloads orders. Every remote call goes through Comunicar, which
 * maps an operation to a verb and path and refreshes the bearer token and store id held in the
 * shared oDadoseCommerce settings. Product uploads skip unchanged rows by comparing an MD5 of
 * code, stock and prices against a control file kept between runs. Database work reuses the shared
 * command and connection objects in clsPublicas, and the loops stop early when eCommerce.bTerminar
 * or eCommerce.bSuspend is set.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Runtime.CompilerServices;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Threading.Tasks;
using System.Windows.Forms;
using System.Net.Security;

using System.Web.Script.Serialization;

using Auxiliares;
using Conexao;
using Almevik;
using clseCommerce;
using clseCommerce.Classes;
using clseCommerce.DTO;
using clseCommerce.Forms;
using clseCommerce.Classes.JSON;
using clseCommerce.Classes.XML;

namespace clseCommerce.Classes
{
    /// <summary>
    /// Holds per-run state: the current HTTP request, the JSON/XML helper, the host object and the
    /// active settings. Nearly every method dereferences oeComm and oDadoseCommerce, so callers
    /// must assign both before calling anything beyond the constructor.
    /// </summary>
    class clsiFoodMercado
    {
        #region Enums

        /// <summary>
        /// Administrative actions dispatched by FuncaoAdministrativa; the single member opens the
        /// label-generation form when carrier settings exist.
        /// </summary>
        public enum enumiFoodMercado_ADM {
            [Description("Correios - Etiqueta/Rastreio")]
            Correios = 0
        }

        /// <summary>
        /// Logical operations passed to Comunicar. Comunicar converts a member to
        /// enumiFoodMercado_Metodos by its name, so every member here needs a same-named member
        /// there, or the lookup of the verb and path fails.
        /// </summary>
        public enum enumiFoodMercado_Funcoes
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
            [Description("Busca as Lojas Cadastradas")]
            GetLojas = 6,
            [Description("Busca o Token para as Transações")]
            GetToken = 7,
            [Description("Pedidos Alterar Status")]
            PedidosAlterarStatus = 8,
            [Description("Pedidos Por Descrição")]
            PedidosDescricao = 9,
            [Description("Pedidos Eventos")]
            PedidosEventos = 10,
            [Description("Pedido (Detalhe)")]
            PedidosId = 11,
            [Description("Pedido (Finalizado)")]
            PedidosInvoice = 12,
            [Description("Pedido (Pronto para Manuseio)")]
            PedidosProntoParaManuseio = 13,
            [Description("Pedidos Por Status")]
            PedidosStatus = 14,
            [Description("Pedidos Atualizar Número do Correio")]
            PedidosTracking = 15,
            [Description("Preços")]
            Preco = 16,
            [Description("Produtos Listagem")]
            Produto = 17,
            [Description("ProdutosId")]
            ProdutoId = 18,
            [Description("Produtos EAN - Dados")]
            ProdutoRefId = 19,
            [Description("Produtos Dados Variados")]
            ProdutoVariations = 20,
            [Description("Especificação Por Atributo")]
            Specifications = 21,
            [Description("Retorna Transportadoras")]
            Transportadoras = 22
        }

        /// <summary>
        /// Each Description holds "VERB path". Comunicar splits it at the space, sends the verb as
        /// the HTTP method, resolves the path against the configured URL, and fills the brace
        /// placeholders in its switch. Preco's path is an absolute URL, so Comunicar uses it as the
        /// base URL with an empty relative path.
        /// </summary>
        public enum enumiFoodMercado_Metodos
        {
            [Description("GET catalog_system/pub/category/tree/")]
            CategoryTree = 0,
            [Description("GET catalog_system/pvt/brand/list")]
            BrandList = 1,
            [Description("PUT offer/ean/")]
            CatalogoAtualizar = 2,
            [Description("POST api/v1/produtointegracao?reset={reset}")]
            CatalogoAtualizarLote = 3,
            [Description("GET settings/reset-offers")]
            CatalogoReset = 4,
            [Description("GET catalog_system/pvt/sku/stockkeepingunitByProductId/")]
            EstoqueListByProductId = 5,
            [Description("GET api/v1/loja/")]
            GetLojas = 6,
            [Description("POST api/v1/oauth/token")]
            GetToken = 7,
            [Description("POST oms/pvt/orders/{orderId}/changestate/")]
            PedidosAlterarStatus = 8,
            [Description("GET oms/pvt/orders?f_statusDescription=")]
            PedidosDescricao = 9,
            [Description("GET api/v1/pedido/eventos/{idLoja}")]
            PedidosEventos = 10,
            [Description("GET api/v1/pedido/")]
            PedidosId = 11,
            [Description("POST oms/pvt/orders/{orderId}/invoice")]
            PedidosInvoice = 12,
            [Description("POST api/v1/pedido/eventos/verificado")]
            PedidosProntoParaManuseio = 13,
            [Description("GET oms/pvt/orders?f_status=")]
            PedidosStatus = 14,
            [Description("PATCH oms/pvt/orders/{orderId}/invoice/{invoiceNumber}")]
            PedidosTracking = 15,
            [Description("PUT https://api.iFoodMercado.com/{nomedaconta}/pricing/prices/")]
            Preco = 16,
            [Description("GET offers?offset={offset}&rows={rows}")]
            Produto = 17,
            [Description("GET catalog_system/pvt/products/ProductGet/")]
            ProdutoId = 18,
            [Description("GET offer/ean/")]
            ProdutoRefId = 19,
            [Description("GET offer/ean/{productId}")]
            ProdutoVariations = 20,
            [Description("GET catalog_system/pub/specification/field/listByCategoryId/categoryId")]
            Specifications = 21,
            [Description("GET logistics/pvt/shipping-policies")]
            Transportadoras = 22
        }

        /// <summary>
        /// State names sent to the order state-change call; JSONPostPedidos turns underscores into
        /// hyphens first, so start_handling goes out as start-handling.
        /// </summary>
        public enum enumiFoodMercado_OrderChange
        { order_completed, start_handling, handling, ready_for_handling, cancel }

        /// <summary>
        /// Order statuses compared against the status text of polled events after underscores
        /// become hyphens; Baixar_Vendas fetches details only for PE0.
        /// </summary>
        public enum enumiFoodMercado_OrderStatus
        { waiting_for_sellers_confirmation, payment_pending, payment_approved, PE0, EMI, handling, invoiced, canceled }
        #endregion

        #region Atributos
        /// <summary>
        /// Rebuilt by Comunicar on every call and cleared by ReiniciarWC; it holds no state that
        /// carries over between requests.
        /// </summary>
        HttpWebRequest _apiiFoodMercado;
        /// <summary>
        /// Serializer for every JSON and XML conversion in this class: request bodies, API
        /// responses and the product control file.
        /// </summary>
        clsXMLJSonClass oJSONAux;

        /// <summary>
        /// Host object used for on-screen messages, the owner window (Tela) and the connection
        /// target (ConectarEm).
        /// </summary>
        public eCommerce oeComm;
        /// <summary>
        /// Active settings for this marketplace. Comunicar writes the token, its expiry and the
        /// store id (kept in Usuario) back into it and persists them through DadosConfiguracao.
        /// </summary>
        public eCommerce.eCommerceAtivos oDadoseCommerce;

        /// <summary>
        /// Text of the last error caught by Comunicar, IniciarWC or Executar; it is overwritten,
        /// never accumulated.
        /// </summary>
        public string _sMensagem = "";
        /// <summary>
        /// Date converter BD_Venda uses to turn the order timestamp into the text stored as
        /// dta_orcamento.
        /// </summary>
        public Data _oData = new Data();
        #endregion

        #region Construtor/Destrutor
        /// <summary>
        /// Creates only the JSON/XML helper; oeComm and oDadoseCommerce remain unset until the
        /// caller assigns them.
        /// </summary>
        public clsiFoodMercado() {
            oJSONAux = new clsXMLJSonClass();
        }
        #endregion

        #region BD

        /// <summary>
        /// Updates the local e-commerce sale row identified by store, budget number and date,
        /// e-commerce number and e-commerce code, setting its status, receipt and control number.
        /// Subir_VendasStatus calls it with status "Q" after the remote handoff succeeds. Returns
        /// false and shows the message on any exception.
        /// </summary>
        private bool BD_AlteraStatuseCommerce(string sStatus, DataRow drVenda, string sRecibo) {
            bool bResult = false;
            try {
                string sSQL = "";

                sSQL += clsComandos.UpdateStatuseCommerce();
                // Prefers the invoice/control number ("K"). When that is null or empty it falls
                // back to the key or code ("N"), which always yields at least the budget number
                // when no fiscal fields are filled.
                String sNrocontrole = GetInvoiceNumberOrKey("K", drVenda);
                if (String.IsNullOrEmpty(sNrocontrole)) {
                    sNrocontrole = GetInvoiceNumberOrKey("N", drVenda);
                }
                // The cast requires dta_orcamento to hold a DateTime; a DBNull throws
                // InvalidCastException, which the catch turns into a false result.
                String sDtaOrcamento = eCommerce._oData.DToST((DateTime)drVenda["dta_orcamento"]);

                // The shared local command object is reused across methods, so its parameters are
                // cleared before new ones are added; otherwise duplicate names from an earlier
                // call would remain.
                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.CommandText = sSQL;
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codloja", ProPublicas.sCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroorcamento", drVenda["nro_orcamento"].ToString());
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@dtaorcamento", sDtaOrcamento);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroecommerce", drVenda["nro_ecommerce"].ToString());
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codecommerce", oDadoseCommerce.Codigo);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@stsecommerce", sStatus);
                // An empty receipt is replaced by the literal text ide_recibo_pedido before being
                // bound.
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@iderecibopedido", sRecibo != String.Empty ? sRecibo : "ide_recibo_pedido");
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nrocontrole", sNrocontrole);
                bResult = clsPublicas._oAdoLocal.GenericExecSqlNonQuery(clsPublicas._oComandoLocal, false, false, true, true);
            } catch(Exception ex) {
                bResult = false;
                oeComm.onDisplayMessage("iFoodMercado\n(BD.BD_AlteraStatuseCommerce)\n" + ex.Message, true);
            }

            return bResult;
        }
        /// <summary>
        /// Writes the tracking status and receipt for one sale after JSONPostPedidosTracking
        /// succeeds. The status and receipt go both into the SQL text built by
        /// UpdateEtiquetaeCommerce and into the bound parameters, and nro_track is read from the
        /// same row.
        /// </summary>
        private bool BD_AlteraStatusTrack(string sStatus, string sRecibo, DataRow drVenda) {
            bool bResult = false;
            try {
                string sSQL = "";

                sSQL += clsComandos.UpdateEtiquetaeCommerce(sStatus, sRecibo);
                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.CommandText = sSQL;
                String sDtaOrcamento = eCommerce._oData.DToST((DateTime)drVenda["dta_orcamento"]);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codloja", ProPublicas.sCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroorcamento", drVenda["nro_orcamento"].ToString());
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@dtaorcamento", sDtaOrcamento);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroecommerce", drVenda["nro_ecommerce"].ToString());
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codecommerce", oDadoseCommerce.Codigo);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@stsecommerce", sStatus);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nrotrack", drVenda["nro_track"].ToString());
                bResult = clsPublicas._oAdoLocal.GenericExecSqlNonQuery(clsPublicas._oComandoLocal, false, false, true, true);
            } catch(Exception ex) {
                bResult = false;
                oeComm.onDisplayMessage("iFoodMercado\n(BD.BD_AlteraStatusTrack)\n" + ex.Message, true);
            }

            return bResult;
        }

        /// <summary>
        /// Inserts the order's customer into the cloud database, reads back the customer and
        /// consumer codes by CPF/CNPJ and, when local and cloud are separate databases, copies the
        /// customer locally under those codes. Returns the customer code, or "ERRO" on failure.
        /// Sets oENT to a delivery DTO only when the order has a delivery address; otherwise it
        /// stays null and BD_Venda writes no delivery row.
        /// </summary>
        private string BD_Cliente(IM_Pedido_Retorno oPed, ref DTOEntrega oENT) {
            DTOCliente oCLIENTE = new DTOCliente();
            oENT = null;
            string sIDCLIENTE = "ERRO", sSQL = "", sSQLLOCAL = "",
                sddd_celular = "", sddd_fixo = "", snro_fixo = "", sTipoBanco = "NUVEM",
                sCLICOD = "", sCONCOD = "";

            //Montando INSERT
            sSQL += clsComandos.InsertCliente();

            // Missing phone numbers become empty strings, so the cleaning helpers below receive
            // non-null input.
            sddd_celular = (oPed.cliente.telefoneCelular??"").ToString().Trim();
            snro_fixo = (oPed.cliente.telefoneFixo??"").ToString().Trim();

            VerificarCelular(ref sddd_celular);
            // sddd_fixo starts empty and is filled only from the fixed number: a cleaned number of
            // 10 or more digits gives its first two digits as the area code.
            VerificarFoneFixo(ref sddd_fixo, ref snro_fixo);

            oCLIENTE.codloja = ProPublicas.sCodLoja;
            // CPF is preferred; CNPJ is used only when CPF is null or empty. The chosen value is
            // also the key for the lookup after the insert.
            oCLIENTE.cnpjcpf = oPed.cliente.cpf;
            if(String.IsNullOrEmpty(oCLIENTE.cnpjcpf)) {
                oCLIENTE.cnpjcpf = oPed.cliente.cnpj;
            }
            oCLIENTE.nrocelular = sddd_celular;
            oCLIENTE.nroddd = sddd_fixo;
            oCLIENTE.nrofone = snro_fixo;
            oCLIENTE.razaosocial = oPed.cliente.nome;
            if(oPed.enderecoEntrega != null) {
                oCLIENTE.bairro = oPed.enderecoEntrega.bairro;
                oCLIENTE.complemento = oPed.enderecoEntrega.complemento;
                oCLIENTE.municipio = oPed.enderecoEntrega.cidade;
                oCLIENTE.nomelogradouro = oPed.enderecoEntrega.logradouro;
                oCLIENTE.nrocep = oPed.enderecoEntrega.cep;
                oCLIENTE.nroimovel = oPed.enderecoEntrega.numero;
                oCLIENTE.uf = oPed.enderecoEntrega.uf;

                oENT = new DTOEntrega();
                oENT.codloja = oCLIENTE.codloja;
                oENT.bairro = oPed.enderecoEntrega.bairro;
                oENT.complemento = oPed.enderecoEntrega.complemento;
                oENT.municipio = oPed.enderecoEntrega.cidade;
                oENT.nomelogradouro = oPed.enderecoEntrega.logradouro;
                oENT.nrocelular = sddd_celular;
                oENT.nrocep = oCLIENTE.nrocep;
                oENT.nroddd = sddd_fixo;
                oENT.nrofone = snro_fixo;
                oENT.nroimovel = oCLIENTE.nroimovel;
                oENT.uf = oCLIENTE.uf;
            }
            DTOCliente.ParameterReplace(ref sSQL, oCLIENTE);

            ////'INFORMANDO O COMANDO A SER EXECUTADO----
            clsPublicas._oComandoNuvem.Parameters.Clear();
            clsPublicas._oComandoNuvem.CommandText = sSQL;


            ////'EXECUTANDO A PESQUISA----
            try {
                // The lookup runs only when the cloud insert reports success. If the insert
                // returns false without throwing, the result stays "ERRO" and the local copy is
                // skipped.
                if(clsPublicas._oAdoNuvem.GenericExecSqlNonQuery(clsPublicas._oComandoNuvem, false, false, true, true)) {
                    if(clsPublicas.PegaCodigoClienteConsumidorFromCNPJCPF(ref sCLICOD, ref sCONCOD, oCLIENTE.cnpjcpf) && sCLICOD != String.Empty && sCONCOD != String.Empty) {
                        sIDCLIENTE = sCLICOD;
                    } else {
                        // Raised when the codes come back empty; the general catch then logs it
                        // and returns "ERRO".
                        throw new Exception("PegaCodigoClienteConsumidorFromCNPJCPF: \nsSQL: " + oCLIENTE.cnpjcpf + " \\ " + sCLICOD + "\ncod_consumidor: " + sCONCOD);
                    }
                }
                // Marks that the cloud stage is done, so an SQL error from here on is attributed
                // to the local database in messages and in the special cases below.
                sTipoBanco = "LOCAL";
                // With _bMesmoBco false the local database is separate, so the customer row must
                // be inserted there as well, using the codes from the cloud.
                if(!clsPublicas._bMesmoBco && sIDCLIENTE != String.Empty && sIDCLIENTE != "ERRO") {
                    sSQLLOCAL = "";

                    //Montando INSERT
                    sSQLLOCAL += clsComandos.InsertCliente(sIDCLIENTE, sCONCOD);
                    DTOCliente.ParameterReplace(ref sSQLLOCAL, oCLIENTE);

                    ////'INFORMANDO O COMANDO A SER EXECUTADO----
                    clsPublicas._oComandoLocal.Parameters.Clear();
                    clsPublicas._oComandoLocal.CommandText = sSQLLOCAL;
                    clsPublicas._oAdoLocal.GenericExecSqlNonQuery(clsPublicas._oComandoLocal, false, false, true, true);

                }
            } catch(SqlException ex) {
                // On the local stage, SQL Server error 2627 (unique or primary key violation) and
                // 547 (constraint conflict) are ignored, so a customer already present locally
                // keeps the returned code and the order can still be written.
                if(ex.Number == 2627 && sTipoBanco == "LOCAL") {
                } else if(ex.Number == 547 && sTipoBanco == "LOCAL") {
                } else {
                    sIDCLIENTE = "ERRO";
                    oeComm.onDisplayMessage("iFoodMercado\n(BD.BD_Cliente-" + sTipoBanco + ".CLIENTE)\n" + ex.Message, true);
                    // Appends a timestamped line with both SQL texts to ERRO_iFoodMercado.TXT in
                    // the working directory.
                    File.AppendAllText("ERRO_iFoodMercado.TXT", DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + sTipoBanco + ": " + ex.Message + "\nNUVEM: " + sSQL + "\nLOCAL: " + sSQLLOCAL);
                }
            } catch(Exception ex) {
                sIDCLIENTE = "ERRO";
                oeComm.onDisplayMessage("iFoodMercado\n(BD.BD_Cliente-" + sTipoBanco + ".CLIENTE)\n" + ex.Message, true);
                File.AppendAllText("ERRO_iFoodMercado.TXT", DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + sTipoBanco + ": " + ex.Message + "\nNUVEM: " + sSQL + "\nLOCAL: " + sSQLLOCAL);
            }
            return sIDCLIENTE;
        }
        /// <summary>
        /// Loads sales from the last 15 days that have a tracking number and a status other than
        /// 'E', for Subir_Etiquetas to send. Returns true with the rows, possibly none, when the
        /// read succeeds.
        /// </summary>
        private bool BD_EtiquetasGeradas(out DataRowCollection drVendas) {
            bool bResult = false;
            drVendas = null;
            try {
                DataTable dtVendas;
                Exception erro;
                string sSQL = "";
                erro = null;

                clsPublicas._oComandoLocal.Parameters.Clear();
                sSQL += clsComandos.SelectVendasCorreios("<> ''", "<> 'E'", "");
                // Cutoff is midnight of the day 15 days before now, formatted by DToS with "
                // 00:00:00" appended.
                String dtaOrcamento = eCommerce._oData.DToS(DateTime.Now.AddDays(-15)) + " 00:00:00";
                sSQL = sSQL.Parametro("codloja", ProPublicas.sCodLoja, false);
                sSQL = sSQL.Parametro("dtaorcamento", dtaOrcamento, false);
                sSQL = sSQL.Parametro("codecommerce", oDadoseCommerce.Codigo, false);
                
                clsPublicas._oComandoLocal.CommandText = sSQL;
                dtVendas = new DataTable();
                if(clsPublicas._oAdoLocal.GenericReadSql(ref dtVendas, clsPublicas._oComandoLocal, "TB_VENDAS_ECOMMERCE_ETIQUETAS_GERADAS", ref erro, true)) {
                    if(dtVendas != null && dtVendas.Rows.Count > -1) {
                        drVendas = dtVendas.Rows;
                        bResult = true;
                    }
                }
            } catch(Exception ex) {
                bResult = false;
                oeComm.onDisplayMessage("iFoodMercado\n(BD.BD_EtiquetasGeradas)\n" + ex.Message, true);
            }

            return bResult;
        }

        /// <summary>
        /// Reports whether an order from the events list is already in the local e-commerce table;
        /// Baixar_Vendas skips the order when this returns true.
        /// </summary>
        private bool BD_PedidoBaixado(IM_Pedidos_Retorno oPedido) {
            bool bResult = true;
            try {
                DataTable dtVendas;
                Exception erro;
                string sSQL = "";
                erro = null;

                sSQL += clsComandos.SelectPedidosBaixados();

                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.CommandText = sSQL;
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codloja", ProPublicas.sCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroecommerce", oPedido.codigoPedido);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codecommerce", oDadoseCommerce.Codigo);                
                dtVendas = new DataTable();
                if(clsPublicas._oAdoLocal.GenericReadSql(ref dtVendas, clsPublicas._oComandoLocal, "TB_VENDAS_ECOMMERCE", ref erro, true) && dtVendas != null && dtVendas.Rows.Count > -1) {
                    bResult = true;
                } else {
                    bResult = false;
                }
            } catch(Exception ex) {
                // A failed lookup returns true, so the order is treated as already downloaded and
                // skipped for this run instead of being inserted.
                bResult = true;
                oeComm.onDisplayMessage("iFoodMercado\n(BD.BD_PedidoBaixado)\n" + ex.Message, true);
            }

            return bResult;
        }

        /// <summary>
        /// Builds one SQL batch for a downloaded order: a new budget number, e-commerce item and
        /// budget item inserts for each available item, the budget and e-commerce sale headers, and
        /// an optional delivery row. It then runs the batch in one call on the local database.
        /// Returns false if the run is interrupted or anything throws.
        /// </summary>
        private bool BD_Venda(string sIdPedido, IM_Pedido_Retorno oPed, string sCodCliente, DTOEntrega oENT) {
            Pedidos_Retorno02.Logisticsinfo oLogistica = null;
            List<eCommerce.DadosProdutos> oDadosProdutos;
            bool bResult = false;
            try {                
                oDadosProdutos = null;
                String sSQL = "", sITENS = "", dsctransportadora, idetransportadora;
                String dtaorcamento = "";
                Decimal vlrdesc1, valor_desconto_rateado, vlrdescontoitem, vlrprodutos, perdesconto, vlrfrete, qtdpeso,
                    perdescontorateado, valor_desconto_rateado_percentual, vlrvenda;

                vlrdesc1 = 0; valor_desconto_rateado = 0; vlrdescontoitem = 0; vlrprodutos = 0; perdesconto = 0; vlrfrete = 0; qtdpeso = 0;
                perdescontorateado = 0; valor_desconto_rateado_percentual = 0; vlrvenda = 0;

                //Convertendo a data para envio
                dtaorcamento = _oData.DToST(oPed.dataHora);

                //gerando número de orçamento
                sSQL += clsComandos.GerarNroVenda();

                // When total minus discount differs from the corrected value, the values of
                // unavailable or zero-quantity items are taken off the total. Example: total 100,
                // discount 0, corrected 90, one unavailable item of 10 gives a total of 90.
                if((decimal)(oPed.valorTotal - oPed.valorDesconto) != (decimal)oPed.valorCorrigido) {
                    foreach(IM_Pedido_Retorno.Item item in oPed.items) {
                        if(item.indisponivel || item.quantidade3 < 1) {
                            oPed.valorTotal -= item.valor;
                        }
                    }
                }
                //verificar se tem desconto no pedido
                if((decimal)oPed.valorDesconto > 0) {
                    // Order-level discount percentage against the adjusted total, e.g. 5 / 90 ×
                    // 100 ≈ 5.56. The discount is then split across items by RatearDesconto, which
                    // fills oDadosProdutos; with no discount the list stays null.
                    perdesconto = ((Decimal)oPed.valorDesconto / (Decimal)oPed.valorTotal) * 100;
                    //aplicar rateio do desconto nos produtos
                    RatearDesconto(oPed, ref oDadosProdutos);
                }

                //criar o insert do item
                int iSeqFis = 1;
                // Each available item appends its two templates and fills their placeholders right
                // away, before the next item appends templates with the same names. iSeqFis
                // numbers only the items written, so it can differ from the item's position in the
                // order.
                foreach(var oItem in oPed.items) {
                    // A stop request ends item processing; the check after the loop then returns
                    // without running the partial batch.
                    if(eCommerce.bTerminar || eCommerce.bSuspend) {
                        break;
                    }
                    oeComm.onDisplayMessage("Produto: " + (oItem.codigoBarra ?? ""), false);
                    // Unavailable items and items with a delivered quantity below 1 produce no
                    // rows.
                    if(!oItem.indisponivel && oItem.quantidade3 > 0) {
                        sSQL += clsComandos.InserteCommerceVendaItens();
                        sITENS += clsComandos.InsertOrcamentoItens();

                        dsctransportadora = ""; idetransportadora = "";

                        //descontos do item
                        vlrvenda = (decimal)oItem.valor;
                        if(oDadosProdutos != null) {
                            // Matches on both the barcode and the item index, because the same
                            // barcode can appear on several lines of one order.
                            var index = oDadosProdutos.FindIndex(oProd => oProd.sku == oItem.codigoBarra &&
                                                              oProd.index == oItem.index);
                            if(index > -1) {
                                //percentual de rateio por produto
                                perdescontorateado = oDadosProdutos[index].dPerDescontoRateado;
                                valor_desconto_rateado = oDadosProdutos[index].dValorDescontoRateado; //valor por item
                                valor_desconto_rateado = Math.Round(valor_desconto_rateado, 4);
                            }
                        } else {
                            perdescontorateado = 0; valor_desconto_rateado = 0;
                        }

                        // Per-unit discount the marketplace already applied: original price minus
                        // charged price, e.g. 10.00 − 8.50 = 1.50.
                        vlrdescontoitem = (decimal)oItem.valorOriginal - (decimal)oItem.valor;
                        vlrvenda = ProPublicas.Arredondar("V", vlrvenda, (decimal)oItem.quantidade3, "", 'S');
                        //desconta no valor de venda os valores rateados do pedido
                        vlrvenda = vlrvenda - valor_desconto_rateado;
                        // The item-level discount as a percentage of the original price, e.g. 1.50
                        // / 10.00 × 100 = 15.
                        valor_desconto_rateado_percentual = ProPublicas.Arredondar("V", 1, (vlrdescontoitem / (decimal)oItem.valorOriginal) * 100, "", 'S');
                        vlrfrete = 0;
                        // Running net total of items after the shared discount, stored later as
                        // the budget value vlrorcamento.
                        vlrprodutos = vlrprodutos + ProPublicas.Arredondar("V", vlrvenda, 1, "", 'S');
                        //monta nome do produto
                        string nom_produto;
                        nom_produto = oItem.produto;
                        // Padding to 255 characters guarantees that Substring(0, 50) cannot throw
                        // on short names. The name is then cut to 50 characters, trimmed,
                        // upper-cased, stripped of quotes and passed through TiraAcento.
                        nom_produto = nom_produto.PadRight(255);
                        nom_produto = nom_produto.Substring(0, 50).Trim().ToUpper();
                        nom_produto = Publicas.objAUX.TiraAcento(nom_produto.Replace("'", ""));

                        //PREENCHE CAMPOS DO INSERT (ITENS)
                        sSQL = sSQL.Parametro("codproduto", oItem.codigoBarra ?? "");
                        // Combines the item id and its line index with an underscore, e.g. id 812
                        // at index 2 gives "812_2", so repeated products stay distinct.
                        sSQL = sSQL.Parametro("ideproduto", oItem.id + "_" + oItem.index.ToString());
                        sSQL = sSQL.Parametro("qtdproduto", (decimal)oItem.quantidade3);
                        sSQL = sSQL.Parametro("vlritem", ProPublicas.Arredondar("V", (decimal)oItem.valorOriginal, (decimal)oItem.quantidade3, "", 'S'));
                        sSQL = sSQL.Parametro("vlrdesc2", ProPublicas.Arredondar("V", 1, valor_desconto_rateado, "", 'S'));
                        sSQL = sSQL.Parametro("vlrdesc3", ProPublicas.Arredondar("V", vlrdescontoitem, (decimal)oItem.quantidade3, "", 'S'));
                        sSQL = sSQL.Parametro("vlrvenda", ProPublicas.Arredondar("V", (decimal)oItem.valorTotal - valor_desconto_rateado, 1, "", 'S'));
                        sSQL = sSQL.Parametro("vlrfrete", vlrfrete);
                        sSQL = sSQL.Parametro("vlrtaxa", 0);
                        sSQL = sSQL.Parametro("qtdpeso", qtdpeso);
                        // When delivery ids are present the first one's courier id and name are
                        // used; otherwise the carrier text is ENTREGA or RETIRADA, chosen by the
                        // order's entrega flag.
                        if(oLogistica != null && oLogistica.deliveryIds != null && oLogistica.deliveryIds.Count() > 0) {
                            idetransportadora = oLogistica.deliveryIds[0].courierId;
                            dsctransportadora = oLogistica.deliveryIds[0].courierName;
                            idetransportadora = idetransportadora ?? "";
                            dsctransportadora = dsctransportadora ?? "";
                        } else {
                            dsctransportadora = oPed.entrega ? "ENTREGA" : "RETIRADA";
                        }
                        sSQL = sSQL.Parametro("dsctransportadora", dsctransportadora);
                        sSQL = sSQL.Parametro("idetransportadora", idetransportadora);
                        sSQL = sSQL.Parametro("nrotrack", "");
                        sSQL = sSQL.Parametro("ststrack", "");
                        sSQL = sSQL.Parametro("iderecibotracking", "");

                        //montando os campos de itens do orcamento
                        sITENS = sITENS.Parametro("codproduto", oItem.codigoBarra ?? "");
                        sITENS = sITENS.Parametro("ideseqfis", iSeqFis.ToString());
                        sITENS = sITENS.Parametro("dscproduto", nom_produto);
                        sITENS = sITENS.Parametro("perdesc1", 0);
                        sITENS = sITENS.Parametro("perdesc2", ProPublicas.Arredondar("V", 1, perdescontorateado, "", 'S'));
                        sITENS = sITENS.Parametro("perdesc3", ProPublicas.Arredondar("V", 1, valor_desconto_rateado_percentual, "", 'S'));
                        sITENS = sITENS.Parametro("vlrdesc1", vlrdesc1);                        
                        // The item's share of the order discount is stored per unit, e.g. 3.00
                        // over quantity 2 gives 1.5000.
                        sITENS = sITENS.Parametro("vlrdesc2", Math.Round(valor_desconto_rateado / (decimal)oItem.quantidade3,4));
                        sITENS = sITENS.Parametro("vlrdesc3", vlrdescontoitem);
                        sITENS = sITENS.Parametro("vlritem", (decimal)oItem.valorOriginal);                        
                        sITENS = sITENS.Parametro("vlrliquido", Math.Round(vlrvenda, 2));
                        sITENS = sITENS.Parametro("qtdatendido", 0);
                        sITENS = sITENS.Parametro("qtdpedido", (Decimal)oItem.quantidade3);
                        iSeqFis += 1;
                    }
                }
                // Returns false without executing anything. The order is therefore not recorded
                // locally, so it is not skipped as already downloaded on a later run.
                if(eCommerce.bTerminar || eCommerce.bSuspend) {
                    return bResult;
                }

                //'INSERIR ORCAMENTO
                sSQL += clsComandos.InsertOrcamento() + clsComandos.InserteCommerceVenda() + sITENS;

                //PREENCHE CAMPOS DO INSERT (CABEÇALHO)
                sSQL = sSQL.Parametro("codcliente", sCodCliente);
                // Header placeholders are filled once, after InsertOrcamento and
                // InserteCommerceVenda have been appended; the stored status "D" is the state the
                // later upload steps start from.
                sSQL = sSQL.Parametro("nroecommerce", oPed.codigo);
                sSQL = sSQL.Parametro("stsecommerce", "D");
                sSQL = sSQL.Parametro("dtadown", "GETDATE()", true);
                sSQL = sSQL.Parametro("vlrvenda", (decimal)oPed.valorTotal);
                sSQL = sSQL.Parametro("vlrtaxa", 0);
                // The event id passed in from Baixar_Vendas is kept as ide_pedido_remessa;
                // Subir_VendasStatus later sends this id when marking the order ready for
                // handling.
                sSQL = sSQL.Parametro("idepedidoremessa", sIdPedido);
                sSQL = sSQL.Parametro("idepedido", oPed.codigoLoja);
                sSQL = sSQL.Parametro("nrocontrole", "");
                sSQL = sSQL.Parametro("codatendente", oDadoseCommerce.VendedorPadrao);
                sSQL = sSQL.Parametro("vlritens", (decimal)oPed.valorTotal);
                // Math.Abs stores the discount as a positive amount whatever sign the API used.
                sSQL = sSQL.Parametro("vlrdescontos", (decimal)Math.Abs(oPed.valorDesconto));
                // Freight is the sum of the convenience fee and the delivery fee, e.g. 2.00 + 8.90
                // = 10.90.
                sSQL = sSQL.Parametro("vlrfrete", (decimal)oPed.valorConveniencia + (decimal)oPed.valorEntrega);
                sSQL = sSQL.Parametro("vlrorcamento", vlrprodutos);
                sSQL = sSQL.Parametro("perdesconto", ProPublicas.Arredondar("V", 1, perdesconto, "", 'S'));

                //Montando INSERT de entrega
                if(oENT != null) {
                    // The delivery insert is added only when BD_Cliente produced an address, and
                    // it is filled from the delivery DTO.
                    sSQL += clsComandos.InsertEntregas();
                    DTOEntrega.ParameterReplace(ref sSQL, oENT);
                }
                // Store, order date and e-commerce code are filled last, so every template in the
                // batch receives them, including the number-generation and delivery parts.
                sSQL = sSQL.Parametro("codloja", ProPublicas.sCodLoja);
                sSQL = sSQL.Parametro("dtaorcamento", dtaorcamento);
                sSQL = sSQL.Parametro("codecommerce", oDadoseCommerce.Codigo);

                ////'INFORMANDO O COMANDO A SER EXECUTADO----
                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.CommandText = sSQL;
                // The whole order is sent as one command text, so all its inserts run in a single
                // call.
                bResult = clsPublicas._oAdoLocal.GenericExecSqlNonQuery(clsPublicas._oComandoLocal, false, false, true, true);
            }
            catch(Exception ex) {
                bResult = false;
                oeComm.onDisplayMessage("iFoodMercado\n(BD.BD_Venda)\n" + ex.Message, true);
            }

            return bResult;
        }

        /// <summary>
        /// Loads the local sales that SelectVendasQuitadas returns for this store and marketplace;
        /// Subir_VendasStatus walks them to notify the API.
        /// </summary>
        private bool BD_VendasQuitadas(out DataRowCollection drVendas) {
            bool bResult = false;
            drVendas = null;
            try {
                DataTable dtVendas;
                Exception erro;
                string sSQL = "";
                erro = null;

                clsPublicas._oComandoLocal.Parameters.Clear();
                sSQL = ""; sSQL += clsComandos.SelectVendasQuitadas();
                clsPublicas._oComandoLocal.CommandText = sSQL;
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codloja", ProPublicas.sCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codecommerce", oDadoseCommerce.Codigo);
                dtVendas = new DataTable();
                if(clsPublicas._oAdoLocal.GenericReadSql(ref dtVendas, clsPublicas._oComandoLocal, "TB_VENDAS_ECOMMERCE", ref erro, true)) {
                    if(dtVendas != null && dtVendas.Rows.Count > -1) {
                        drVendas = dtVendas.Rows;
                        bResult = true;
                    }
                }
            } catch(Exception ex) {
                bResult = false;
                oeComm.onDisplayMessage("iFoodMercado\n(BD.BD_VendasQuitadas)\n" + ex.Message, true);
            }

            return bResult;
        }

        #endregion
        #region Comunicação Controle
        /// <summary>
        /// Performs one API call and returns status code, status text and body. Before any call
        /// other than GetToken it makes sure a valid token exists, and before any call other than
        /// GetToken or GetLojas it makes sure a store id exists. It fetches either one by calling
        /// itself recursively. HTTP errors are returned as codes rather than thrown, while other
        /// failures are shown and rethrown.
        /// </summary>
        public RetornoHTTP.Rootobject Comunicar(enumiFoodMercado_Funcoes enumFuncao, String sDadosEnvio) {
            RetornoHTTP.Rootobject oRetorno;
            StreamReader reader = null;
            string sPath, sUrl, sJSON_Envio;            
            byte[] buffer;
            string sVerbo = "";

            oRetorno = new RetornoHTTP.Rootobject();
            oRetorno.RetornoCodigo = -1;
            oRetorno.RetornoMensagem = "Iniciando Comunicacao com Servidor";
            oRetorno.APIRestResult = "";

            try {
                //PARA CONECTAR COM O SERVIÇO, O SERVIÇO TEM QUE SER EXPLICITO EM DEFINIR O PROTOCOLO DE CONEXÃO. O DEFAULT DO PROGRAMA É !SSL3
                ServicePointManager.Expect100Continue = false;
                // ServicePointManager settings are static for the whole process, so forcing TLS
                // 1.2 here also affects any other HTTP client running in the same application.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                sUrl = oDadoseCommerce.URL;

                // Token upkeep is skipped for the token request itself, which prevents infinite
                // recursion.
                if(enumFuncao != enumiFoodMercado_Funcoes.GetToken) {
                    //Ajuste de Token                
                    if(!String.IsNullOrEmpty(oDadoseCommerce.Token) && !String.IsNullOrEmpty(oDadoseCommerce.TokenValidade)) {
                        var dtValidadeToken = Publicas.objDATA.SToDT(oDadoseCommerce.TokenValidade);
                        // A stored expiry in the past gives a positive difference and clears the
                        // token, which forces a new request below.
                        if((DateTime.Now - dtValidadeToken).TotalHours > 0) {
                            oDadoseCommerce.Token = "";
                        }
                    } else {
                        // A missing token or a missing expiry is treated as expired.
                        oDadoseCommerce.Token = "";
                    }

                    if(String.IsNullOrEmpty(oDadoseCommerce.Token)) {
                        IM_Token_Envio oTokenEnvio = new IM_Token_Envio();
                        IM_Token_Retorno oTokenRetorno = new IM_Token_Retorno();

                        oTokenEnvio.client_id = oDadoseCommerce.ClientId;
                        oTokenEnvio.client_secret = oDadoseCommerce.Chave;                        

                        sJSON_Envio = "";
                        sJSON_Envio = oJSONAux.GerarClassToJSON(oTokenEnvio, true);
                        if(String.IsNullOrEmpty(sJSON_Envio)) {
                            throw new Exception("Erro ao Gerar JSON-TOKEN");
                        } else {
                            // The nested call with GetToken skips all of this setup and sends only
                            // the credential JSON.
                            oRetorno = Comunicar(enumiFoodMercado_Funcoes.GetToken, sJSON_Envio);
                            if(oRetorno != null && !String.IsNullOrEmpty(oRetorno.APIRestResult)) {
                                oTokenRetorno = oJSONAux.GerarJSonToClass<IM_Token_Retorno>(oRetorno.APIRestResult);

                                if(oTokenRetorno != null && !String.IsNullOrEmpty(oTokenRetorno.access_token)) {
                                    oDadoseCommerce.Token = oTokenRetorno.access_token;
                                    // The expiry is saved 3 seconds before the server's limit:
                                    // expires_in 3600 makes the token valid until 3597 seconds
                                    // from now. DadosConfiguracao with "W" then persists both
                                    // values.
                                    oDadoseCommerce.TokenValidade = Publicas.objDATA.DToST(DateTime.Now.AddSeconds(oTokenRetorno.expires_in - 3));
                                    DadosConfiguracao(oeComm.Tela, oDadoseCommerce, Auxiliar.TipoConexao.Local, "W");
                                }                                
                            }
                        }
                    }
                    if(String.IsNullOrEmpty(oDadoseCommerce.Token)) {
                        throw new Exception("Erro ao Buscar o TOKEN");
                    }

                    // The store id is needed in paths such as the events endpoint. The GetLojas
                    // call itself is excluded to avoid recursion; it still goes through the token
                    // check above.
                    if(enumFuncao != enumiFoodMercado_Funcoes.GetLojas) {
                        if(String.IsNullOrEmpty(oDadoseCommerce.Usuario)) {
                            List<IM_Lojas> lsLojas = new List<IM_Lojas>();
                            oRetorno = Comunicar(enumiFoodMercado_Funcoes.GetLojas, "");
                            if(oRetorno != null && !String.IsNullOrEmpty(oRetorno.APIRestResult)) {
                                lsLojas = oJSONAux.GerarJSonToClass<List<IM_Lojas>>(oRetorno.APIRestResult);

                                if(lsLojas != null && lsLojas.Count() > 0) {
                                    IM_Lojas oLoja = null;
                                    // When any of these relative files exists, the store is picked
                                    // by a fixed CNPJ literal; otherwise by the company's
                                    // nro_cnpj. If no store matches, Usuario stays empty and the
                                    // call fails with "Erro ao Buscar Dados da Loja".
                                    if(File.Exists(@"..\..\FormEvteVik.vb") || File.Exists(@"..\..\FormVALNEVIK.vb") || File.Exists(@"..\..\Form1.cs")) {
                                        oLoja = lsLojas.FirstOrDefault(oItem => oItem.cnpj == "00000000000000");
                                    } else {
                                        oLoja = (from oItem in lsLojas
                                                 where oItem.cnpj == Publicas.drEmpresa["nro_cnpj"].ToString()
                                                 select oItem).FirstOrDefault();
                                    }
                                    if(oLoja != null) {
                                        oDadoseCommerce.Usuario = oLoja.id.ToString();
                                        DadosConfiguracao(oeComm.Tela, oDadoseCommerce, Auxiliar.TipoConexao.Local, "W");
                                    }
                                }
                            }
                        }
                        if(String.IsNullOrEmpty(oDadoseCommerce.Usuario)) {
                            throw new Exception("Erro ao Buscar Dados da Loja");
                        }
                    }
                }

                //PEGANDO O CAMINHO A DEACORDO COM O EMUM
                sPath = clsEnum.ToDescriptionFromEnum(clsEnum.ToEnumFromString<enumiFoodMercado_Metodos>(enumFuncao.ToString()));
                // The description of the same-named method member gives the verb as the first
                // space-separated part and the path as the second, e.g. "GET api/v1/pedido/" gives
                // GET and api/v1/pedido/.
                sVerbo = Publicas.objSTR.RetString(sPath, " ", 1).Trim();
                sPath = Publicas.objSTR.RetString(sPath, " ", 2).Trim();

                #region Tratamento de caminho
                switch(enumFuncao) {
                    case enumiFoodMercado_Funcoes.CatalogoAtualizarLote:
                        // The mere presence of iFoodMercado.reset in the working directory sends
                        // reset=true; JSONPutProdutoLote deletes the file after a successful
                        // batch, so only batches up to and including the first success carry the
                        // reset.
                        sPath = sPath.Replace("{reset}", File.Exists("iFoodMercado.reset") ? "true" : "false");
                        break;
                    case enumiFoodMercado_Funcoes.PedidosAlterarStatus:
                        // Callers pass "orderId<TAB>..."; only the first field is used, to fill
                        // {orderId}, and the request is then sent with no body.
                        sJSON_Envio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        sPath = sPath.Replace("{orderId}", sJSON_Envio);
                        sDadosEnvio = "";
                        break;
                    case enumiFoodMercado_Funcoes.PedidosEventos:
                        // The store id fills the path and the caller's text becomes the query
                        // string, e.g. ".../eventos/<store id>?eventCategory=Export".
                        sPath = sPath.Replace("{idLoja}", oDadoseCommerce.Usuario);
                        sPath = sPath + "?" + sDadosEnvio;
                        sDadosEnvio = "";
                        break;
                    case enumiFoodMercado_Funcoes.PedidosInvoice:
                        // The first tab field is the order id for the path; the second becomes the
                        // JSON body.
                        sJSON_Envio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        sPath = sPath.Replace("{orderId}", sJSON_Envio);
                        sDadosEnvio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                        break;
                    case enumiFoodMercado_Funcoes.PedidosProntoParaManuseio:
                        // Keeps the text up to the first tab; the caller sends no tab, so the
                        // whole JSON array is the body.
                        sDadosEnvio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        break;
                    case enumiFoodMercado_Funcoes.PedidosTracking:
                        // Input is "orderId<TAB>invoiceNumber<TAB>json": the first two fields fill
                        // the path and the third is the body.
                        sJSON_Envio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        sPath = sPath.Replace("{orderId}", sJSON_Envio);
                        sJSON_Envio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                        sPath = sPath.Replace("{invoiceNumber}", sJSON_Envio);
                        sDadosEnvio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 3).Trim();
                        break;
                    case enumiFoodMercado_Funcoes.Produto:
                        // Input is "offset;rows", e.g. "0;50" gives offset=0&rows=50, and no body
                        // is sent.
                        sJSON_Envio = Publicas.objSTR.RetString(sDadosEnvio, ";", 1).Trim();
                        sPath = sPath.Replace("{offset}", sJSON_Envio);
                        sJSON_Envio = Publicas.objSTR.RetString(sDadosEnvio, ";", 2).Trim();
                        sPath = sPath.Replace("{rows}", sJSON_Envio);
                        sDadosEnvio = "";
                        break;
                    case enumiFoodMercado_Funcoes.Preco:
                        // The first tab field is appended to the absolute price URL, which then
                        // replaces the base URL after the account placeholder is filled. The
                        // relative path becomes empty and the second field is the body.
                        sJSON_Envio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        sPath = sPath + sJSON_Envio;
                        sUrl = sPath.Replace("{nomedaconta}", oDadoseCommerce.Usuario);
                        sPath = "";
                        sDadosEnvio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                        break;
                    case enumiFoodMercado_Funcoes.CatalogoAtualizar:
                        break;
                    case enumiFoodMercado_Funcoes.CatalogoReset:
                    case enumiFoodMercado_Funcoes.GetToken:
                        break;
                    default:
                        // For every other operation the caller's text is a path suffix, e.g.
                        // PedidosId appends the order id to api/v1/pedido/, and no body is sent.
                        sPath = sPath + sDadosEnvio;
                        sDadosEnvio = "";
                        break;
                }
                #endregion

                // The final address is the path resolved against the base URL, so whether the base
                // ends in "/" changes how a relative path is joined.
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t>> " + new Uri(new Uri(sUrl), sPath));
                _apiiFoodMercado = (HttpWebRequest)WebRequest.Create(new Uri(new Uri(sUrl), sPath));
                // A 40 000 ms (40 s) timeout; when it expires the WebException has no response and
                // the call returns code 999998.
                _apiiFoodMercado.Timeout = 40000;
                _apiiFoodMercado.CookieContainer = new CookieContainer();
                _apiiFoodMercado.Method = sVerbo;

                // API calls carry the token both as a Bearer Authorization header and in an
                // access_token header.
                if(enumFuncao != enumiFoodMercado_Funcoes.GetToken) {
                    _apiiFoodMercado.Accept = "application/json";
                    StringContent content = new StringContent("{}", Encoding.UTF8, "application/json");
                    _apiiFoodMercado.ContentType = "application/json; charset=utf-8";
                    _apiiFoodMercado.Accept = "application/json";
                    _apiiFoodMercado.Headers.Add("cache-control", "no-cache");
                    _apiiFoodMercado.Headers.Add("Authorization", "Bearer " + oDadoseCommerce.Token);
                    _apiiFoodMercado.Headers.Add("access_token", oDadoseCommerce.Token);
                } else {
                    // The token request sends no authorization and uses its own Accept and
                    // Content-Type values.
                    _apiiFoodMercado.Accept = "text/plain";
                    _apiiFoodMercado.ContentType = "application/*+json";
                }

                ////'Valida se o envio de dados está vazio ou nao. Quando for GET o envio é vazio----
                if(!String.IsNullOrEmpty(sDadosEnvio)) {
                    // A body is written only when one is left after the switch; token bodies are
                    // logged as *** to keep credentials out of the log.
                    eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t>> " + (enumFuncao == enumiFoodMercado_Funcoes.GetToken ? "***" : sDadosEnvio));
                    buffer = Encoding.UTF8.GetBytes(sDadosEnvio);
                    _apiiFoodMercado.ContentLength = buffer.Length;

                    using(Stream postData = _apiiFoodMercado.GetRequestStream()) {
                        postData.Write(buffer, 0, buffer.Length);
                    }
                }

                // A successful response yields its numeric status, its description and the full
                // UTF-8 body.
                using(HttpWebResponse oResposta = (HttpWebResponse)_apiiFoodMercado.GetResponse()) {
                    reader = new StreamReader(oResposta.GetResponseStream(), Encoding.UTF8);
                    oRetorno.RetornoCodigo = (int)oResposta.StatusCode;
                    oRetorno.RetornoMensagem = oResposta.StatusDescription;
                    oRetorno.APIRestResult = reader.ReadToEnd();
                }

                //Tratamento do Retorno
                oRetorno.APIRestResult = (oRetorno.APIRestResult  != null && oRetorno.APIRestResult != string.Empty && oRetorno.APIRestResult != "null") ? oRetorno.APIRestResult : "";
                // A null, empty or literal "null" body is normalised to an empty string, so
                // callers can test only against string.Empty. The logged body is masked for token
                // calls.
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t<< " + (enumFuncao == enumiFoodMercado_Funcoes.GetToken ? "***" : oRetorno.APIRestResult));
                return oRetorno;
            }
            catch(WebException wex) {
                // WebException covers non-success HTTP statuses and network failures. When the
                // server answered, its status and body are returned instead of thrown, so callers
                // can test for codes such as 404.
                reader = null;
                HttpWebResponse RespostaAPIRestError = null;
                RespostaAPIRestError = (HttpWebResponse)wex.Response;

                if(RespostaAPIRestError != null) {
                    oRetorno.RetornoCodigo = (int)RespostaAPIRestError.StatusCode;
                    oRetorno.RetornoMensagem = RespostaAPIRestError.StatusDescription;
                    reader = new StreamReader(RespostaAPIRestError.GetResponseStream(), Encoding.UTF8);
                }

                if(reader != null) {
                    oRetorno.APIRestResult = reader.ReadToEnd();
                    oRetorno.APIRestResult = eCommerce.UnicodeToString(oRetorno.APIRestResult);
                } else {
                    // With no server response, as with a timeout or a name-resolution failure,
                    // code 999998 and the exception text are returned in place of an HTTP status.
                    oRetorno.RetornoCodigo = 999998;
                    oRetorno.RetornoMensagem = wex.Message;
                    oRetorno.APIRestResult = wex.Message;
                }

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tiFoodMercado (Comunicar-Web-Ex): << " + oRetorno.APIRestResult);
                return oRetorno;
            } catch(Exception ex) {
                // Any other failure returns nothing: it is logged, shown, saved in _sMensagem and
                // rethrown wrapped, so callers' catch blocks receive it.
                oRetorno.RetornoCodigo = 999999;
                oRetorno.RetornoMensagem = ex.Message;
                _sMensagem = "Comunicar: \n" + oRetorno.RetornoMensagem;
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsiFoodMercado.Comunicar");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("iFoodMercado (Comunicar-Ex): \n" + oRetorno.RetornoMensagem, true);
                throw new Exception("RA-Comunicar - \n" + ex.Message);
            } finally {
                // Closes whichever reader was opened, on success or on an error response.
                if(reader != null) {
                    reader.Close();
                }
            }
        }
        #endregion
        #region Web Control
        /// <summary>
        /// Returns true; its catch would reset the request, log, show the message and rethrow.
        /// </summary>
        public bool IniciarWC(IWin32Window wTela, Auxiliar.TipoConexao tpConexao = Auxiliar.TipoConexao.Local) {
            bool bResult = false;

            try {
                bResult = true;
            } catch(Exception ex) {
                ReiniciarWC();
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsiFoodMercado.IniciarWC");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                _sMensagem = "IniciarWC: \n" + ex.Message;
                oeComm.onDisplayMessage("iFoodMercado\n" + ex.Message, true);
                throw new Exception("WC-IniciarWC - \n" + ex.Message);
            }
            return bResult;
        }

        /// <summary>
        /// Drops the request object; Executar calls this in its finally block.
        /// </summary>
        public void ReiniciarWC() {
            _apiiFoodMercado = null;
        }

        /// <summary>
        /// Accepts a server certificate only when the TLS check reported no policy errors at all.
        /// </summary>
        public bool ValidateServerCertificate(object sender, X509Certificate certificate, X509Chain chain, SslPolicyErrors sslPolicyErrors) {
            return sslPolicyErrors == SslPolicyErrors.None;
        }
        #endregion

        #region Controle do Texto
        /// <summary>
        /// Marks every control-file entry whose EAN matches a product in the given batch with
        /// status "E". PutXMLPromoProdutos removes "E" entries before saving, so those products get
        /// no stored hash and are sent again on the next run.
        /// </summary>
        private bool AlterarMD5TXT(ref eCommerce.TXT_PromoProdutos oTXT, List<IM_Produtos_Envio> oProdutos) {
            bool bResult = true;

            try {                
                int iIndex = -1;
                if(oTXT != null) {
                    foreach(var oProd in oProdutos) {
                        iIndex = oTXT.oProdutos.FindIndex(oItem => oItem.EAN == oProd.codigoBarra);
                        if(iIndex > -1) {
                            oTXT.oProdutos[iIndex].Status = "E";
                        }
                    }
                }
            } catch(Exception ex) {
                bResult = false;
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tiFoodMercado (AlterarMD5TXT)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("iFoodMercado\n(AlterarMD5TXT)\n" + ex.Message, true);
                throw new Exception("iFoodMercado\n(AlterarMD5TXT)\n" + ex.Message);
            }

            return bResult;
        }

        /// <summary>
        /// Ensures the estoque\site folder exists and deletes EST_EXTERNO.XML from it if present.
        /// </summary>
        private void ApagarXMLProdutosEstoque() {
            string sPath = "";

            sPath = Path.Combine(Environment.CurrentDirectory, @"estoque\site");
            if(!Directory.Exists(sPath)) {
                Directory.CreateDirectory(sPath);
            }
            sPath = Path.Combine(sPath, "EST_EXTERNO.XML");
            if(File.Exists(sPath)) {
                File.Delete(sPath);
            }
        }

        /// <summary>
        /// Downloads new orders. It fetches export events, skips those not in status PE0 or already
        /// stored locally, loads each remaining order's details, creates or reuses the customer,
        /// and writes the sale with BD_Venda. Nothing is fetched without a default seller, because
        /// every sale header needs it as attendant.
        /// </summary>
        private void Baixar_Vendas() {
            try {
                if(oDadoseCommerce.VendedorPadrao == String.Empty) {
                    oeComm.onDisplayMessage("iFoodMercado\n(Baixar_Vendas)\nVendedor Padrao nao Cadastrado", true);
                    return;
                }
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tiFoodMercado (Baixar_Vendas): Buscando Pedidos");
                oeComm.onDisplayMessage("iFoodMercado\nBuscando Pedidos...", false);

                List<IM_Pedidos_Retorno> oPedidos;
                IM_Pedido_Retorno oPedido;
                DTOEntrega oENT = null;

                oPedidos = JSONGetPedidos();
                if(oPedidos != null && oPedidos.Count() > 0) {
                    String sCodCliente;
                    foreach(var oItem in oPedidos) {
                        if (eCommerce.bTerminar || eCommerce.bSuspend) {
                            break;
                        }

                        oeComm.onDisplayMessage("Pedido " + oItem.codigoPedido, false);
                        // PE0 contains no underscore, so the Replace leaves "PE0" unchanged; only
                        // events in that status are checked against the local table.
                        if(oItem.status == enumiFoodMercado_OrderStatus.PE0.ToString().Replace("_","-")) {
                            if (BD_PedidoBaixado(oItem)) {
                                continue;
                            }                           
                        }

                        oPedido = null;
                        // The detail request is made only for PE0 events; for any other status
                        // oPedido stays null and the event is skipped below.
                        if(oItem.status == enumiFoodMercado_OrderStatus.PE0.ToString().Replace("_", "-")) {
                            oPedido = JSONGetPedidoId(oItem.codigoPedido);
                        }

                        if (eCommerce.bTerminar || eCommerce.bSuspend) {
                            break;
                        }

                        // Orders without items are ignored; BD_Cliente also resets oENT, so no
                        // delivery data carries over from the previous order.
                        if(oPedido != null && oPedido.items != null && oPedido.items.Count() > 0) {
                            sCodCliente = "";
                            sCodCliente = BD_Cliente(oPedido, ref oENT);
                            // "ERRO" from BD_Cliente skips the sale, so an order whose customer
                            // could not be saved is not written.
                            if(sCodCliente != "ERRO") {
                                BD_Venda(oItem.id.ToString(), oPedido, sCodCliente, oENT);
                            }
                        }
                    }
                } 
            } catch(Exception ex) {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tiFoodMercado (Baixar_Vendas)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("iFoodMercado\n(Baixar_Vendas)\n" + ex.Message, true);
                throw new Exception("iFoodMercado\n(Baixar_Vendas)\n" + ex.Message);
            }
        }

        /// <summary>
        /// Turns text into a comma-separated keyword list. Letters (accented ones included, through
        /// Char.IsLetterOrDigit), digits, spaces, parentheses, commas and % are kept; . \ / &amp; @
        /// - become spaces; anything else is dropped. Example: "Arroz Tipo-1 5kg" gives
        /// "Arroz,Tipo,5kg".
        /// </summary>
        public string GerKeyWord(string sLink) {
            string sResult;
            StringBuilder sbSemAcento = new StringBuilder();
            sLink = sLink.Trim();

            string[] sKeys;            
            foreach(char c in sLink) {
                if((c >= '0' && c <= '9') ||
                   (c >= 'A' && c <= 'Z') ||
                   (c >= 'a' && c <= 'z') ||
                   Char.IsLetterOrDigit(c) ||
                   (new[] { '(', ')', ' ', ',', '%' }).Contains(c)) {
                    sbSemAcento.Append(c);
                } else if((new[] { '.', '\\', '/', '&', '@', '-' }).Contains(c)) {
                    sbSemAcento.Append(' ');
                }
            }
            if(sbSemAcento.ToString() != string.Empty) {
                sResult = sbSemAcento.ToString();
            } else {
                sResult = sLink;
            }
            // Commas are removed before splitting so they cannot stick to words; only spaces
            // separate keywords.
            sResult = sResult.Replace(",", "");
            sKeys = sResult.Split(' ');
            sResult = "";
            for(int iEP = 0; iEP <= sKeys.Count() - 1; iEP++) {
                string sEPath = sKeys[iEP].Trim();
                // Words shorter than 3 characters, such as "1" in the example, are left out.
                if(!String.IsNullOrEmpty(sEPath) && sEPath.Length >= 3) {
                    sResult += (sResult != String.Empty ? "," : "") + sEPath;
                }
            }
            return sResult.Trim();
        }

        /// <summary>
        /// Builds a hyphenated identifier from text after SemAcento. ASCII letters, digits, spaces
        /// and hyphens are kept, the listed punctuation becomes spaces, and other characters are
        /// dropped. If nothing survives, the input is used as it is.
        /// </summary>
        public string GerLinkId(string sLink) {
            string sResult;
            StringBuilder sbSemAcento = new StringBuilder();
            sLink = Publicas.objSTR.SemAcento(sLink).Trim();

            foreach(char c in sLink) {
                if((c >= '0' && c <= '9') ||
                   (c >= 'A' && c <= 'Z') ||
                   (c >= 'a' && c <= 'z') ||
                   c == ' ' ||
                   c == '-') {
                    sbSemAcento.Append(c);
                } else if((new[] { '%', ',', '.', '\\', '/', '&', '@', '(', ')', '+' }).Contains(c)) {
                    sbSemAcento.Append(' ');
                }
            }
            if(sbSemAcento.ToString() != string.Empty) {
                sResult = sbSemAcento.ToString();
            } else {
                sResult = sLink;
            }

            // Existing hyphens are doubled before spaces become hyphens, so an original hyphen
            // stays distinguishable: "Suco-Uva 1L" gives "Suco--Uva-1L". Swapping the two Replace
            // calls would also double the hyphens that came from spaces.
            sResult = sResult.Replace("-", "--").Replace(" ", "-");
            return sResult.Trim();
        }

        /// <summary>
        /// "K" returns the document number and "N" returns the key or code, checked in the order
        /// electronic key, access key, coo, none. With key_eletronica: K gives nro_nota and N the
        /// key. With only key_acesso: K gives nro_controle and N the access key. With only coo: K
        /// gives null and N the coo. With none of them: K gives null and N gives nro_orcamento.
        /// </summary>
        private string GetInvoiceNumberOrKey(string sFuncao, DataRow oVenda) {
            string sNumero = null;


            if(oVenda["key_eletronica"] != DBNull.Value && oVenda["key_eletronica"].ToString().Trim() != String.Empty) {
                if(sFuncao == "N") {
                    sNumero = oVenda["key_eletronica"].ToString().Trim();
                } else {
                    sNumero = oVenda["nro_nota"].ToString().Trim();
                }
            } else if(oVenda["key_acesso"] != DBNull.Value && oVenda["key_acesso"].ToString() != String.Empty) {
                if(sFuncao == "N") {
                    sNumero = oVenda["key_acesso"].ToString().Trim();
                } else {
                    sNumero = oVenda["nro_controle"].ToString().Trim();
                }
            } else if(oVenda["coo"] != DBNull.Value && oVenda["coo"].ToString() != String.Empty) {
                if(sFuncao == "N") {
                    sNumero = oVenda["coo"].ToString().Trim();
                }
            } else {
                if(sFuncao == "N") {
                    sNumero = oVenda["nro_orcamento"].ToString().Trim();
                }
            }

            return sNumero;
        }

        /// <summary>
        /// Loads the product control file TXT\iFoodMercado_PromoProdutos.txt, which holds the EAN,
        /// MD5 and status of each product. Returns true only when the file exists and parses.
        /// </summary>
        private bool GetXMLControleProdutos(ref eCommerce.TXT_PromoProdutos oTXTPromoProdutos) {
            bool bResult;
            string sPath = "";

            bResult = false;
            try {
                sPath = Path.Combine(Environment.CurrentDirectory, @"TXT");
                if(!Directory.Exists(sPath)) {
                    Directory.CreateDirectory(sPath);
                }
                sPath = Path.Combine(sPath, Publicas.enumeCommerce.iFoodMercado.ToString() + "_PromoProdutos.txt");
                if(File.Exists(sPath)) {
                    String sXML = File.ReadAllText(sPath);
                    oTXTPromoProdutos = oJSONAux.GerarXMLToClass01<eCommerce.TXT_PromoProdutos>(sXML);
                    if(oTXTPromoProdutos != null) {
                        // Every entry starts as "E". VerificarMD5WithTXT changes entries still
                        // present in the query to "A", so whatever stays "E" is removed by
                        // PutXMLPromoProdutos when it saves.
                        oTXTPromoProdutos.oProdutos.ForEach(oItem => {
                            if(oItem.Status != "E") {
                                oItem.Status = "E";
                            }
                        });
                    } else {
                        // A file that cannot be parsed is deleted, so the next run starts without
                        // hashes and sends every product.
                        File.Delete(sPath);
                    }
                    bResult = (oTXTPromoProdutos != null);
                }
            } catch(Exception ex) {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tiFoodMercado (GetXMLControleProdutos)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("iFoodMercado\n(GetXMLControleProdutos)\n" + ex.Message, true);
                throw new Exception("iFoodMercado\n(GetXMLControleProdutos)\n" + ex.Message);
            }

            return bResult;
        }

        /// <summary>
        /// Reads stock quantities from the EST_EXTERNO.XML report export into oTXTProdutosEstoque,
        /// appending to a list that may already hold entries. Only text elements whose style
        /// contains "campotabela-" are used.
        /// </summary>
        private bool GetXMLProdutosEstoque(ref List<eCommerce.TXT_ProdutosEstoque> oTXTProdutosEstoque) {
            clsA7EstoqueExport.jasperPrint oJasperPrint = null;
            bool bResult;
            string sPath = "";
            int iIndex = -1;

            bResult = false;
            try {
                sPath = Path.Combine(Environment.CurrentDirectory, @"estoque\site");
                if(!Directory.Exists(sPath)) {
                    Directory.CreateDirectory(sPath);
                }
                sPath = Path.Combine(sPath, "EST_EXTERNO.XML");
                if(File.Exists(sPath)) {
                    String sXML = File.ReadAllText(sPath);                    
                    oJasperPrint = oJSONAux.GerarXMLToClass01<clsA7EstoqueExport.jasperPrint>(sXML);
                }
                
                if(oJasperPrint != null && oJasperPrint.page != null && oJasperPrint.page.Count() > 0) {
                    foreach(var oPage in oJasperPrint.page) {
                        foreach(var oPageText in oPage.Items) {
                            if(oPageText is clsA7EstoqueExport.jasperPrintPageText) {
                                // Matching cells are consumed in groups of three: the first adds
                                // an empty entry, the second sets its EAN and the third sets its
                                // quantity, parsed with Convert.ToDecimal. Other report cells do
                                // not disturb this sequence.
                                if((oPageText as clsA7EstoqueExport.jasperPrintPageText).reportElement.style.ToLower().IndexOf("campotabela-") > -1) {
                                    if(iIndex > -1) {
                                        if(iIndex == 99999999) {
                                            iIndex = oTXTProdutosEstoque.Count() - 1;
                                            oTXTProdutosEstoque[iIndex].EAN = (oPageText as clsA7EstoqueExport.jasperPrintPageText).textContent.Value;
                                        } else {
                                            oTXTProdutosEstoque[iIndex].Quantidade = Convert.ToDecimal((oPageText as clsA7EstoqueExport.jasperPrintPageText).textContent.Value);
                                            iIndex = -1;
                                        }
                                    } else {
                                        if(oTXTProdutosEstoque == null) { oTXTProdutosEstoque = new List<eCommerce.TXT_ProdutosEstoque>(); }
                                        oTXTProdutosEstoque.Add(new eCommerce.TXT_ProdutosEstoque());
                                        // 99999999 is a marker meaning "an entry was just added;
                                        // the next cell is its EAN". It is then replaced by the
                                        // real index so the following cell can set the quantity.
                                        iIndex = 99999999;
                                    }
                                }
                            }
                        }
                    }
                    bResult = (oTXTProdutosEstoque != null && oTXTProdutosEstoque.Count > -1);
                }
            } catch(Exception ex) {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tiFoodMercado (GetXMLProdutosEstoque)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("iFoodMercado\n(GetXMLProdutosEstoque)\n" + ex.Message, true);
                throw new Exception("iFoodMercado\n(GetXMLProdutosEstoque)\n" + ex.Message);
            }

            return bResult;
        }

        /// <summary>
        /// Reads estoque\site\EAN_ESTOQUE.TXT, one "EAN;quantity" per line, e.g. "789123;15" gives
        /// EAN 789123 with quantity 15. Empty lines are skipped. The list is created on first use,
        /// so it stays null when the file is missing or empty.
        /// </summary>
        private bool GetTXTProdutosEstoque(ref List<eCommerce.TXT_ProdutosEstoque> oTXTProdutosEstoque) {
            bool bResult = false;

            try {
                String[] sDadosArquivo = null;
                String sPath = "";

                sPath = Path.Combine(Environment.CurrentDirectory, @"estoque\site");
                if(!Directory.Exists(sPath)) {
                    Directory.CreateDirectory(sPath);
                }
                sPath = Path.Combine(sPath, "EAN_ESTOQUE.TXT");
                if(File.Exists(sPath)) {
                    sDadosArquivo = File.ReadAllLines(sPath);
                }

                if(sDadosArquivo != null && sDadosArquivo.Count() > 0) {
                    foreach(var sLinha in sDadosArquivo) {
                        if(sLinha != String.Empty) {
                            if(oTXTProdutosEstoque == null) { oTXTProdutosEstoque = new List<eCommerce.TXT_ProdutosEstoque>(); }
                            // Decimal.Parse uses the current culture and throws on a malformed
                            // quantity; the exception reaches the catch, which rethrows it
                            // wrapped.
                            oTXTProdutosEstoque.Add(new eCommerce.TXT_ProdutosEstoque(Publicas.objSTR.RetString(sLinha, ";", 1).Trim(), Decimal.Parse(Publicas.objSTR.RetString(sLinha, ";", 2).Trim())));
                        }
                    }
                    bResult = (oTXTProdutosEstoque != null && oTXTProdutosEstoque.Count > -1);
                }
            } catch(Exception ex) {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tiFoodMercado (GetTXTProdutosEstoque)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("iFoodMercado\n(GetTXTProdutosEstoque)\n" + ex.Message, true);
                throw new Exception("iFoodMercado\n(GetTXTProdutosEstoque)\n" + ex.Message);
            }


            return bResult;
        }

        /// <summary>
        /// Saves the control file after an upload run. Entries still marked "E" (no longer listed,
        /// or part of a failed batch) are removed first. Nothing is written when no entries remain,
        /// so the previous file stays on disk in that case.
        /// </summary>
        private bool PutXMLPromoProdutos(eCommerce.TXT_PromoProdutos oTXTPromoProdutos) {
            bool bResult;
            string sPath = "";

            bResult = false;
            try {
                sPath = Path.Combine(Environment.CurrentDirectory, @"TXT");
                if(!Directory.Exists(sPath)) {
                    Directory.CreateDirectory(sPath);
                }
                sPath = Path.Combine(sPath, Publicas.enumeCommerce.iFoodMercado.ToString() + "_PromoProdutos.txt");
                
                if(oTXTPromoProdutos != null) {
                    // Removing the "E" entries means those products have no stored hash next time,
                    // so VerificarMD5WithTXT treats them as changed and they are sent again.
                    oTXTPromoProdutos.oProdutos.RemoveAll(oItem => oItem.Status == "E");
                }
                if(oTXTPromoProdutos != null && oTXTPromoProdutos.oProdutos != null && oTXTPromoProdutos.oProdutos.Count > 0) {
                    string sXML = oJSONAux.GerarClassToXML(oTXTPromoProdutos);
                    if(sXML != string.Empty) {
                        File.WriteAllText(sPath, sXML);
                        bResult = true;
                    }
                }
            } catch(Exception ex) {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tiFoodMercado (PutXMLPromoProdutos)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("iFoodMercado\n(PutXMLPromoProdutos)\n" + ex.Message, true);
                throw new Exception("iFoodMercado\n(PutXMLPromoProdutos)\n" + ex.Message);
            }

            return bResult;
        }

        /// <summary>
        /// Splits the order discount across the available items in proportion to their totals,
        /// carrying the undistributed remainder forward so rounding errors do not build up. A final
        /// pass pushes any leftover cent difference onto the first item that can take it. Results
        /// go into oDadosProdutos, matched later by barcode and index.
        /// </summary>
        private void RatearDesconto(IM_Pedido_Retorno oPed, ref List<eCommerce.DadosProdutos> oDadosProdutos) {
            Decimal dvProd_ttlnfe, dvlrdesconto, vlrdesconto, d_valores_transportados;
            d_valores_transportados = 0;

            vlrdesconto = (decimal)oPed.valorDesconto;
            if(vlrdesconto > 0) {
                vlrdesconto = Math.Round(vlrdesconto, 2);
            }

            if(vlrdesconto > 0) {
                oDadosProdutos = new List<eCommerce.DadosProdutos>();
                dvProd_ttlnfe = 0;

                //totaliza valores
                foreach(var oItem in oPed.items) {
                    // The base is the sum of all item totals, unavailable or zero-quantity items
                    // included; those items are skipped in the split below.
                    dvProd_ttlnfe += (decimal)oItem.valorTotal;
                }

                //cria cópia para amarrar o rateio
                dvlrdesconto = vlrdesconto;
                //distribui desconto
                foreach(var oItem in oPed.items) {
                    // Stops once the discount or the remaining base is used up, so the division
                    // below never runs with a zero base.
                    if(dvlrdesconto <= 0 || dvProd_ttlnfe <= 0) {
                        break;
                    }
                    if(oItem.indisponivel || oItem.quantidade3 < 1) {
                        continue;
                    }

                    decimal dvAux = (decimal)oItem.valorTotal;
                    //realiza o rateio
                    decimal decvl_desccitem = (dvAux * dvlrdesconto) / dvProd_ttlnfe;
                    // Example: items of 60 and 40 with a discount of 10. The first gets 60 × 10 /
                    // 100 = 6.00, leaving 4 over a base of 40; the second gets 40 × 4 / 40 = 4.00,
                    // for 10.00 in total.
                    decvl_desccitem = Math.Round(decvl_desccitem, 2);
                    // A share equal to or above the item value is cut to one cent below it, so no
                    // item ends up with a zero or negative price.
                    if(decvl_desccitem >= dvAux) {
                        decvl_desccitem = dvAux - (decimal).01;
                        dvAux = decvl_desccitem;
                    }

                    // The remaining discount and the remaining base shrink after each item, so the
                    // last item absorbs what earlier rounding left. Example: three items of 10 and
                    // a discount of 1 get 0.33, 0.34 and 0.33.
                    dvlrdesconto -= decvl_desccitem;

                    dvProd_ttlnfe -= dvAux;
                    d_valores_transportados += decvl_desccitem;
                    oDadosProdutos.Add(new eCommerce.DadosProdutos {
                        sku = (oItem.codigoBarra ?? "").Trim(),
                        index = oItem.index,
                        vProdTotal = (decimal)oItem.valorTotal,
                        dPerDescontoRateado = ((decvl_desccitem / (decimal)oItem.valorTotal) * 100),
                        dValorDescontoRateado = decvl_desccitem
                    });
                }
            }

            //Arredonda 
            d_valores_transportados = Math.Round(d_valores_transportados, 2);
            // When the rounded sum still differs from the rounded discount, the difference is
            // added to the first item whose total stays above its increased discount, and its
            // percentage is recomputed.
            if(d_valores_transportados != vlrdesconto) {
                //pega a diferença
                decimal d_dif = vlrdesconto - d_valores_transportados;

                //joga no primeiro que encontrar                                              
                for(int x = 0; x <= oDadosProdutos.Count() - 1; x++) {
                    if((decimal)(oDadosProdutos[x].vProdTotal - ((oDadosProdutos[x].dValorDescontoRateado) + d_dif)) > 0) {
                        oDadosProdutos[x].dValorDescontoRateado = oDadosProdutos[x].dValorDescontoRateado + d_dif;
                        oDadosProdutos[x].dPerDescontoRateado = ((decimal)oDadosProdutos[x].dValorDescontoRateado / (decimal)oDadosProdutos[x].vProdTotal) * 100;
                        d_valores_transportados += d_dif;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Returns the last Maxlen characters, or the whole string when it is shorter: a
        /// 19-character string with Maxlen 15 loses its first 4 characters.
        /// </summary>
        private string RightStr(string str, int Maxlen) {
            int len;
            string retorno;

            retorno = str;

            len = (str).Length;
            if(len > Maxlen) {
                retorno = str.Substring((str).Length - Maxlen);
            }

            return retorno;
        }

        /// <summary>
        /// Uploads products whose code, stock or prices changed since the last run. It loads the
        /// promotion query, skips rows whose hash matches the control file, and sends the rest in
        /// JSON batches of at most 5000. It then saves the updated control file. Failed batches are
        /// marked so that they are sent again next time.
        /// </summary>
        private void Subir_DadosProdutos() {
            DataTable dtProdutos = null;
            List<IM_Produtos_Envio> olsProduto = null;
            IM_Produtos_Envio oProduto = null;            
            eCommerce.TXT_PromoProdutos oTXTPromoProdutos = null;
            List<eCommerce.TXT_ProdutosEstoque> oTXTProdutosEstoque = null;            
            StringBuilder sbJSON = null;
            Exception erro = null;
            try {
                decimal dPVenda, dPPromocao;
                int iQtdeProduto;

                clsPublicas._oComandoLocal.CommandText = ClassComando.SelectProdutosPromocaoPorCodigoECommerce();
                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@CODLOJA", ProPublicas.sCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@DTFATAT", Publicas.drEmpresa["DTA_FATURAMENTO"]);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@CODECOMMERCE", oDadoseCommerce.Codigo);
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tProdutos_x_Promocao");
                eCommerce._sbLog.AppendLine(" \t\t\tLOJA    : " + ProPublicas.sCodLoja);
                eCommerce._sbLog.AppendLine(" \t\t\tDT_FATAT: " + Publicas.drEmpresa["DTA_FATURAMENTO"].ToString());
                oeComm.onDisplayMessage("iFoodMercado-Verificando Produtos para Envio (Controle)", false);
                // Loads the previous hashes and resets every entry to "E"; entries seen in this
                // run are set back to "A" or added as "I".
                GetXMLControleProdutos(ref oTXTPromoProdutos);

                // The optional EAN_ESTOQUE.TXT quantities override QTA_ESTOQUE for the products
                // they list; the progress text shows "T" when the file was used and "K" when it
                // was not.
                GetTXTProdutosEstoque(ref oTXTProdutosEstoque);
                // The reset flag file discards the control data, so every product is treated as
                // new and sent.
                if(File.Exists("iFoodMercado.reset")) {
                    oTXTPromoProdutos = null;
                }

                // idLoja in each product is parsed from Usuario, so the store id must be known
                // before any row is processed.
                if(String.IsNullOrEmpty(oDadoseCommerce.Usuario)) {
                    oeComm.onDisplayMessage("iFoodMercado-Verificando Id da Loja", false);
                    JSONGetIdLoja();
                }

                oeComm.onDisplayMessage("iFoodMercado-Verificando Tabela eCommerce de Produtos", false);
                // Runs the query prepared above. Products are processed only when the price or
                // stock flag is on.
                if(clsPublicas._oAdoLocal.GenericReadSql(ref dtProdutos, clsPublicas._oComandoLocal, "TB_PROMOCAO", ref erro, true)) {
                    if((oDadoseCommerce.Estoque || oDadoseCommerce.Preco)) {
                        bool bAlterado = false;
                        for(int iProdutoAtual = 0; iProdutoAtual <= dtProdutos.Rows.Count - 1; iProdutoAtual++) {
                            // On a stop request the pending batch is marked "E" so it is sent
                            // again next run; the control file is still saved below if anything
                            // changed.
                            if (eCommerce.bTerminar || eCommerce.bSuspend) {
                                if(olsProduto != null) {
                                    AlterarMD5TXT(ref oTXTPromoProdutos, olsProduto);
                                }
                                sbJSON = null;
                                olsProduto = null;
                                break;
                            }

                            oeComm.onDisplayMessage("iFoodMercado-Produto-" + (oTXTProdutosEstoque != null && oTXTProdutosEstoque.Count > 0 ? "T" : "K") + ": " + (iProdutoAtual + 1).ToString() + " / " + dtProdutos.Rows.Count.ToString() + "\n" + dtProdutos.Rows[iProdutoAtual]["DSC_PRODUTO"], false);
                            // Also replaces QTA_ESTOQUE in the row with the file quantity, which
                            // is why stock is read from the row only after this call.
                            if(VerificarMD5WithTXT(ref oTXTPromoProdutos, oTXTProdutosEstoque, dtProdutos.Rows[iProdutoAtual])) {
                                continue;
                            }
                            
                            bAlterado = true;
                            // Stock goes through decimal before the int cast, so fractional stock
                            // is truncated toward zero, e.g. 3.9 becomes 3.
                            iQtdeProduto = (int)(decimal)dtProdutos.Rows[iProdutoAtual]["QTA_ESTOQUE"];
                            dPVenda = (decimal)dtProdutos.Rows[iProdutoAtual]["VALOR_VENDA"];
                            dPPromocao = (decimal)dtProdutos.Rows[iProdutoAtual]["VALOR_PROMOCAO"];
                            // Prices are truncated to two decimals. A promotion equal to the sale
                            // price becomes 0, and then null in the payload, so no promotion is
                            // sent.
                            dPVenda = Publicas.objAUX.Trunca(dPVenda, 2);
                            dPPromocao = Publicas.objAUX.Trunca(dPPromocao, 2);
                            if(dPVenda == dPPromocao) {
                                dPPromocao = 0;
                            }
                            if(olsProduto == null) {
                                olsProduto = new List<IM_Produtos_Envio>();
                            }
                            if(sbJSON == null) {
                                sbJSON = new StringBuilder();
                            }
                            // Int32.Parse throws when Usuario is not numeric; the exception
                            // reaches the method's catch, which rethrows it wrapped.
                            olsProduto.Add(oProduto = new IM_Produtos_Envio {
                                idLoja = Int32.Parse(this.oDadoseCommerce.Usuario),
                                codigoBarra = dtProdutos.Rows[iProdutoAtual]["COD_PRODUTO"].ToString(),
                                nome = dtProdutos.Rows[iProdutoAtual]["DSC_PRODUTO"].ToString(),
                                descricao = dtProdutos.Rows[iProdutoAtual]["DSC_TECNICO"].ToString(),
                                unidade = dtProdutos.Rows[iProdutoAtual]["cod_unidade"].ToString(),
                                departamento = dtProdutos.Rows[iProdutoAtual]["dsc_linha_produto"].ToString(),
                                categoria = dtProdutos.Rows[iProdutoAtual]["dsc_atributo_1"].ToString(),
                                subCategoria = dtProdutos.Rows[iProdutoAtual]["dsc_atributo_2"].ToString(),
                                quantidadeEstoqueAtual = iQtdeProduto,
                                ativo = dtProdutos.Rows[iProdutoAtual]["status_produto"].ToString() == "A",
                                valor = (Single)dPVenda,
                                valorPromocao = dPPromocao > 0 ? (Single?)dPPromocao : null
                            });

                            if(sbJSON.ToString() != string.Empty) {
                                sbJSON.Append(", ");
                            }
                            sbJSON.Append(oJSONAux.GerarClassToJSON<IM_Produtos_Envio>(oProduto, true));
                            // A batch is sent when it reaches 5000 products or when the current
                            // row is the last one.
                            if(iProdutoAtual == dtProdutos.Rows.Count - 1 || olsProduto.Count >= 5000) {
                                // When the API rejects the batch, its products are marked "E" so
                                // their hashes are dropped and they are retried on the next run.
                                if(!JSONPutProdutoLote(sbJSON)) {
                                    AlterarMD5TXT(ref oTXTPromoProdutos, olsProduto);
                                }
                                olsProduto = null;
                                sbJSON = null;
                                continue;
                            }
                        }

                        // Catches a batch left pending when the last rows were skipped as
                        // unchanged. Example: rows 1 and 2 are queued and row 3 is unchanged; the
                        // continue never reaches the last-row check, so they are sent here.
                        if(olsProduto != null && olsProduto.Count > 0) {
                            if(!JSONPutProdutoLote(sbJSON)) {
                                AlterarMD5TXT(ref oTXTPromoProdutos, olsProduto);
                            }
                            olsProduto = null;
                            sbJSON = null;
                        }

                        // The control file is rewritten only when at least one product was sent in
                        // this run.
                        if(bAlterado) {
                            oeComm.onDisplayMessage("iFoodMercado-Salvando Produtos Enviados", false);
                            PutXMLPromoProdutos(oTXTPromoProdutos);
                        }
                    }
                } else {
                    oeComm.onDisplayMessage("iFoodMercado: Produtos_x_Promocao: Nao Localizados", true);
                    eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tProdutos_x_Promocao: Nao Localizados");
                }
            }
            catch(Exception ex) {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tiFoodMercado (Subir_DadosProdutos)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("iFoodMercado\n(Subir_DadosProdutos)\n" + ex.Message, true);
                throw new Exception("iFoodMercado\n(Subir_DadosProdutos)\n" + ex.Message);
            }

        }

        /// <summary>
        /// Sends each pending tracking number from the last 15 days to the API and marks the sale
        /// "E" with the returned receipt. Failures leave the sale unmarked, so it is tried again on
        /// the next run.
        /// </summary>
        private void Subir_Etiquetas() {
            DataRowCollection drEtiquetas = null;

            try {
                if (BD_EtiquetasGeradas(out drEtiquetas)) {
                    string sRecibo;
                    foreach (DataRow drEtiqueta in drEtiquetas) {
                        if (eCommerce.bTerminar || eCommerce.bSuspend) {
                            break;
                        }
                        oeComm.onDisplayMessage("iFoodMercado\nPedido/Rastreio: " + drEtiqueta["ide_pedido"].ToString() + " / " + drEtiqueta["nro_track"].ToString(), false);
                        sRecibo = "";
                        if(JSONPostPedidosTracking(drEtiqueta, ref sRecibo)){                                                    
                            BD_AlteraStatusTrack("E", sRecibo, drEtiqueta);
                        }
                    }
                }
            } catch (Exception ex) {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tiFoodMercado (Subir_Etiquetas)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("iFoodMercado\n(Subir_Etiquetas)\n" + ex.Message, true);
                throw new Exception("iFoodMercado\n(Subir_Etiquetas)\n" + ex.Message);
            }
        }

        /// <summary>
        /// For each settled sale, tells the API the order is ready for handling and then stores
        /// status "Q" locally with a timestamp as receipt.
        /// </summary>
        private void Subir_VendasStatus() {
            DataRowCollection drVendas = null;

            try {                
                if (BD_VendasQuitadas(out drVendas)) {
                    string sRecibo;
                    foreach (DataRow drVenda in drVendas) {
                        if (eCommerce.bTerminar || eCommerce.bSuspend) {
                            break;
                        }
                        oeComm.onDisplayMessage("iFoodMercado\nAtualizando Pedidos Fechado: " + drVenda["ide_pedido"].ToString(), false);
                        sRecibo = "";
                        // The call uses ide_pedido_remessa, the event id BD_Venda stored, not the
                        // order code.
                        if (JSONPostPedidosProntoParaManuseio(drVenda["ide_pedido_remessa"].ToString())) {
                            // The API returns no receipt here (success is an empty 204), so a
                            // timestamp from TimeStamp(1) is recorded instead.
                            sRecibo = Publicas.objDATA.TimeStamp(1);
                            BD_AlteraStatuseCommerce("Q", drVenda, sRecibo);
                        }
                    }
                }
            } catch(Exception ex) {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tiFoodMercado (Subir_VendasStatus)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("iFoodMercado\n(Subir_VendasStatus)\n" + ex.Message, true);
                throw new Exception("iFoodMercado\n(Subir_VendasStatus)\n" + ex.Message);
            }
        }

        /// <summary>
        /// Normalises a mobile number: removes parentheses, dots, hyphens, spaces and "+55", then
        /// keeps at most 15 characters. Example: "+55 (11) 99999-8888" becomes "11999998888". Null
        /// or empty input is left unchanged.
        /// </summary>
        private void VerificarCelular(ref string sNroCelular) {
            if (!String.IsNullOrEmpty(sNroCelular)) {
                sNroCelular = sNroCelular.Replace(")", "").Replace("(", "").Replace(".", "").Replace("-", "").Replace(" ", "").Trim();
                if (sNroCelular.IndexOf("+55") > -1) {
                    sNroCelular = sNroCelular.Replace("+55", "").Trim();
                }
                // Padding to 20 before taking 15 characters keeps Substring from throwing on short
                // numbers.
                sNroCelular = sNroCelular.PadRight(20).Substring(0, 15).Trim();
            }
        }

        /// <summary>
        /// Cleans a fixed number the same way and, for long enough numbers, splits off a two-digit
        /// area code. Example: "(11) 3333-4444" gives DDD "11" and number "33334444"; "011
        /// 3333-4444" loses its leading 0 first and ends the same way.
        /// </summary>
        private void VerificarFoneFixo(ref string sNroDDD, ref string sNroFone) {
            if (!String.IsNullOrEmpty(sNroFone)) {
                sNroFone = sNroFone.Replace(")", "").Replace("(", "").Replace(".", "").Replace("-", "").Replace(" ", "").Trim();
                if (sNroFone.IndexOf("+55") > -1) {
                    sNroFone = sNroFone.Replace("+55", "").Trim();
                }
                // A number that still has a "+" after removing "+55" is treated as foreign and is
                // only cut to 15 characters, with no area code split.
                if (sNroFone.IndexOf("+") > -1) {
                    sNroFone = sNroFone.PadRight(20).Substring(0, 15).Trim();
                } else {
                    if (sNroFone.Length > 3) {
                        if (sNroFone.Substring(0, 1) == "0") {
                            sNroFone = sNroFone.Substring(1);
                        }
                        // Only numbers of 10 or more digits (area code plus 8 or 9 digits) are
                        // split; shorter ones keep an empty area code.
                        if (sNroFone.Length >= 10) {
                            sNroDDD = sNroFone.Substring(0, 2);
                            sNroFone = sNroFone.Substring(2);
                        } else {
                            sNroDDD = "";
                        }
                        sNroFone = RightStr(sNroFone, 15).Trim();
                    } else {
                        // Numbers of 3 digits or fewer are discarded together with the area code.
                        sNroFone = "";
                        sNroDDD = "";
                    }
                }
            }
        }

        /// <summary>
        /// Hash check without the stock file: the MD5 of code, stock and both prices as raw
        /// strings. Returns true only when the stored hash matches, meaning the product can be
        /// skipped. As a side effect it refreshes or adds the control entry.
        /// </summary>
        private bool VerificarMD5WithTXT(ref eCommerce.TXT_PromoProdutos oTXT, DataRow odrProdutos) {
            bool bResult = false;

            try {
                string sMD5_Atual;
                int iIndex = -1;

                sMD5_Atual = clsPublicas.CreateMD5(odrProdutos["COD_PRODUTO"].ToString() + odrProdutos["QTA_ESTOQUE"].ToString() +
                                                 odrProdutos["VALOR_VENDA"].ToString() + odrProdutos["VALOR_PROMOCAO"].ToString());
                if(oTXT != null) {
                    iIndex = oTXT.oProdutos.FindIndex(oItem => oItem.EAN == odrProdutos["COD_PRODUTO"].ToString());
                    if(iIndex > -1) {
                        bResult = (sMD5_Atual == oTXT.oProdutos[iIndex].MD5);
                        oTXT.oProdutos[iIndex].Status = "A"; //Atualizado
                        oTXT.oProdutos[iIndex].MD5 = sMD5_Atual;
                    }
                } else {
                    oTXT = new eCommerce.TXT_PromoProdutos();
                    oTXT.oProdutos = new List<eCommerce.TXT_PromoProdutos.DadosProdutosMD5>();
                }
                if(iIndex < 0) {
                    oTXT.oProdutos.Add(new eCommerce.TXT_PromoProdutos.DadosProdutosMD5(odrProdutos["COD_PRODUTO"].ToString(), sMD5_Atual, "I"));
                }

            } catch(Exception ex) {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tiFoodMercado (VerificarMD5WithTXT)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("iFoodMercado\n(VerificarMD5WithTXT)\n" + ex.Message, true);
                throw new Exception("iFoodMercado\n(VerificarMD5WithTXT)\n" + ex.Message);
            }
            return bResult;
        }

        /// <summary>
        /// The overload used by Subir_DadosProdutos. Quantities from the stock file take part in
        /// the hash and are written back into the row, so the upload that follows sends the same
        /// stock that was hashed.
        /// </summary>
        private bool VerificarMD5WithTXT(ref eCommerce.TXT_PromoProdutos oTXT, List<eCommerce.TXT_ProdutosEstoque> oTXTEst, DataRow odrProdutos) {
            bool bResult = false;

            try {
                string sMD5_Atual;
                int iIndex = -1, iIndexEst = -1;
                decimal dQuantidade = (decimal)odrProdutos["QTA_ESTOQUE"];

                //Busca o saldo do estoque da documentação do A7.
                if (oTXTEst!=null)
                {
                    iIndexEst = oTXTEst.FindIndex(oItem => oItem.EAN == odrProdutos["COD_PRODUTO"].ToString());
                }
                if (iIndexEst>-1)
                {
                    dQuantidade = oTXTEst[iIndexEst].Quantidade;
                    // Writing back into the DataRow changes the value Subir_DadosProdutos reads
                    // next for QTA_ESTOQUE.
                    odrProdutos["QTA_ESTOQUE"] = dQuantidade;
                }

                // The quantity is formatted with FormatDec to three places before hashing, so the
                // same stock gives the same hash whether it came from the database or the file.
                sMD5_Atual = clsPublicas.CreateMD5(odrProdutos["COD_PRODUTO"].ToString() + Publicas.objAUX.FormatDec(dQuantidade.ToString(), 3, true) +
                                                 odrProdutos["VALOR_VENDA"].ToString() + odrProdutos["VALOR_PROMOCAO"].ToString());
                if(oTXT != null) {
                    iIndex = oTXT.oProdutos.FindIndex(oItem => oItem.EAN == odrProdutos["COD_PRODUTO"].ToString());
                    if(iIndex > -1) {
                        // A matching hash means no change; in either case the entry becomes "A"
                        // with the current hash, so it survives the cleanup in
                        // PutXMLPromoProdutos.
                        bResult = (sMD5_Atual == oTXT.oProdutos[iIndex].MD5);
                        oTXT.oProdutos[iIndex].Status = "A"; //Atualizado
                        oTXT.oProdutos[iIndex].MD5 = sMD5_Atual;
                    }
                } else {
                    oTXT = new eCommerce.TXT_PromoProdutos();
                    oTXT.oProdutos = new List<eCommerce.TXT_PromoProdutos.DadosProdutosMD5>();
                }
                // A product not yet in the control data is added as "I" and reported as changed,
                // so it is sent.
                if(iIndex < 0) {
                    oTXT.oProdutos.Add(new eCommerce.TXT_PromoProdutos.DadosProdutosMD5(odrProdutos["COD_PRODUTO"].ToString(), sMD5_Atual, "I"));
                }
                
            } catch(Exception ex) {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tiFoodMercado (VerificarMD5WithTXT)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("iFoodMercado\n(VerificarMD5WithTXT)\n" + ex.Message, true);
                throw new Exception("iFoodMercado\n(VerificarMD5WithTXT)\n" + ex.Message);
            }
            return bResult;
        }

        /// <summary>
        /// Tries to read an error body, first as the errors-array shape and, if that has no errors,
        /// as the alternative message shape. A parse exception is logged and shown but not
        /// rethrown, so the caller continues.
        /// </summary>
        private void VerificarRetornoAPI(RetornoHTTP.Rootobject oRet) {
            if(oRet == null) {
                return;
            }
            try {
                if(oRet.APIRestResult != string.Empty) {
                    var erro0 = oJSONAux.GerarJSonToClass<FAPP_Erro_Ex>(oRet.APIRestResult);
                    if(erro0 == null || erro0.errors == null || erro0.errors.Count() <= 0) {
                        var erro1 = oJSONAux.GerarJSonToClass<Error_Msg_Retorno.Rootobject>(oRet.APIRestResult);
                    }
                }
            } catch(Exception ex) {
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("iFoodMercado\n(VerificarRetornoAPI)\n" + ex.Message, true);
            }
        }

        #endregion

        #region JSON
        /// <summary>
        /// Finds this store's id among the stores the API returns and persists it in Usuario. It
        /// uses the same selection rule as the lookup inside Comunicar.
        /// </summary>
        private void JSONGetIdLoja() {
            List<IM_Lojas> lsLojas = new List<IM_Lojas>();

            try {
                RetornoHTTP.Rootobject oJSON = Comunicar(enumiFoodMercado_Funcoes.GetLojas, "");
                if(oJSON != null && !String.IsNullOrEmpty(oJSON.APIRestResult)) {
                    lsLojas = oJSONAux.GerarJSonToClass<List<IM_Lojas>>(oJSON.APIRestResult);

                    if(lsLojas != null && lsLojas.Count() > 0) {
                        IM_Lojas oLoja = null;
                        if(File.Exists(@"..\..\FormEvteVik.vb") || File.Exists(@"..\..\FormVALNEVIK.vb") || File.Exists(@"..\..\Form1.cs")) {
                            oLoja = lsLojas.FirstOrDefault(oItem => oItem.cnpj == "00000000000000");
                        } else {
                            oLoja = (from oItem in lsLojas
                                     where oItem.cnpj == Publicas.drEmpresa["nro_cnpj"].ToString()
                                     select oItem).FirstOrDefault();
                        }
                        if(oLoja != null) {
                            oDadoseCommerce.Usuario = oLoja.id.ToString();
                            DadosConfiguracao(oeComm.Tela, oDadoseCommerce, Auxiliar.TipoConexao.Local, "W");
                        }
                    }
                }
            } catch(Exception ex) {
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("iFoodMercado\n(JSONGetIdLoja)\n" + ex.Message, true);
                throw new Exception("iFoodMercado\n(JSONGetIdLoja)\n" + ex.Message);
            }
        }

        /// <summary>
        /// Looks a product up by reference id. Returns 1 when an offer with a sku comes back.
        /// Returns -1 on a 404 whose first error code is 1, -500015 on a 404 with any other code,
        /// -500005 when no response object exists, and -500010 for every other failure.
        /// </summary>
        public int JSONGetProdutoByRefId(string sRefId) {
            FAPP_Produto_Retorno oProduto;
            FAPP_Erro_Ex oErro;
            RetornoHTTP.Rootobject oRet;
            int iRetorno = -500010;
            try {
                oRet = new RetornoHTTP.Rootobject();
                oProduto = new FAPP_Produto_Retorno();
                oErro = new FAPP_Erro_Ex();

                bool bError = false;
                oRet = Comunicar(enumiFoodMercado_Funcoes.ProdutoRefId, sRefId);
                if(oRet != null) {
                    if(oRet.RetornoCodigo == 200) {
                        if(oRet.APIRestResult == string.Empty) {
                            bError = true;
                        } else {
                            oProduto = oJSONAux.GerarJSonToClass<FAPP_Produto_Retorno>(oRet.APIRestResult);
                            if(oProduto != null && oProduto.offer != null && !String.IsNullOrEmpty(oProduto.offer.sku)) {
                                iRetorno = 1;
                            } else {
                                bError = true;
                            }
                        }
                    } else if(oRet.RetornoCodigo == 404) {
                        oErro = oJSONAux.GerarJSonToClass<FAPP_Erro_Ex>(oRet.APIRestResult);
                        if(oErro != null && oErro.errors != null && oErro.errors.Count() > 0) {
                            // Only the first error in the list decides the result.
                            iRetorno = (oErro.errors[0].code == 1) ? -1 : -500015;
                        } else {
                            bError = true;                            
                        }
                    } else {
                        bError = true;
                    }
                    if(bError) {
                        VerificarRetornoAPI(oRet);
                    }
                } else {
                    iRetorno = -500005;
                }
            } catch(Exception ex) {
                iRetorno = -999999;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("iFoodMercado\n(JSONGetProdutoByRefId)\n" + ex.Message, true);
                throw new Exception("iFoodMercado\n(JSONGetProdutoByRefId)\n" + ex.Message);
            }
            return iRetorno;
        }

        /// <summary>
        /// Fetches the carrier list. A non-200 status or an empty body returns the empty object
        /// created above rather than null; null is returned only when the body cannot be parsed.
        /// </summary>
        public clseCommerce.Classes.JSON.Transportadora_Retorno.Rootobject JSONGetTransportadoras() {
            clseCommerce.Classes.JSON.Transportadora_Retorno.Rootobject oCorreio = null;

            try {
                oCorreio = new clseCommerce.Classes.JSON.Transportadora_Retorno.Rootobject();
                RetornoHTTP.Rootobject oRet = new RetornoHTTP.Rootobject();
                bool bError = false;

                oRet = Comunicar(enumiFoodMercado_Funcoes.Transportadoras, "");
                if(oRet != null) {
                    if(oRet.RetornoCodigo == 200) {
                        if (oRet.APIRestResult == String.Empty) {
                            bError = true;
                        } else {
                            oCorreio = oJSONAux.GerarJSonToClass<clseCommerce.Classes.JSON.Transportadora_Retorno.Rootobject>(oRet.APIRestResult);
                            if (oCorreio == null) {
                                bError = true;
                            }
                        }
                    } else {
                        bError = true;
                    }
                    if(bError) {
                        VerificarRetornoAPI(oRet);
                    }
                } else {
                    oCorreio = null;
                }
            }
            catch(Exception ex) {
                oCorreio = null;                
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("iFoodMercado\n(JSONGetTransportadoras)\n" + ex.Message, true);
                throw new Exception("iFoodMercado\n(JSONGetTransportadoras)\n" + ex.Message);
            }

            return oCorreio;
        }

        /// <summary>
        /// Requests an order state change and counts it as done only when the API answers 200 with
        /// the body "true", compared case-insensitively.
        /// </summary>
        private bool JSONPostPedidos(string sOrderId, enumiFoodMercado_OrderChange enumStatus) {
            RetornoHTTP.Rootobject oRet;
            bool bError;
            bool bResult = false;

            try {
                oRet = new RetornoHTTP.Rootobject();
                bError = false;

                // The order id and state are tab-separated; Comunicar puts the first field into
                // the path.
                oRet = Comunicar(enumiFoodMercado_Funcoes.PedidosAlterarStatus, sOrderId.ToString() + "\t" + enumStatus.ToString().Replace("_", "-"));
                if(oRet != null) {
                    if(oRet.RetornoCodigo == 200) {
                        if(oRet.APIRestResult.ToLower() == "true") {
                            bResult = true;
                        } else {
                            bError = true;
                        }
                    } else {
                        bError = true;
                    }
                    if(bError) {
                        VerificarRetornoAPI(oRet);
                    }
                }
            } catch(Exception ex) {
                bResult = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("iFoodMercado\n(JSONPostPedidos)\n" + ex.Message, true);
                throw new Exception("iFoodMercado\n(JSONPostPedidos)\n" + ex.Message);
            }

            return bResult;
        }

        /// <summary>
        /// Posts an invoice for a sale and returns the parsed reply, setting sRecibo from its
        /// receipt. A 404 returns an object with only orderId filled; other failures return null.
        /// </summary>
        private Pedidos_Invoice_Retorno.Rootobject JSONPostPedidosInvoice(DataRow oVenda, ref string sRecibo) {
            Pedidos_Invoice_envio.Rootobject ordersInvoice;
            RetornoHTTP.Rootobject oRet;            
            Pedidos_Invoice_Retorno.Rootobject oRetorno = null;
            string sDADOS;
            sRecibo = "";
            try {
                ordersInvoice = new Pedidos_Invoice_envio.Rootobject();
                oRet = new RetornoHTTP.Rootobject();
                bool bError = false;

                ordersInvoice.invoiceNumber = this.GetInvoiceNumberOrKey("K", oVenda);
                if (String.IsNullOrEmpty(ordersInvoice.invoiceNumber)) {
                    ordersInvoice.invoiceNumber = this.GetInvoiceNumberOrKey("N", oVenda);
                }
                // The amount is sent in cents: 123.45 × 100 becomes 12345. Convert.ToInt32 rounds
                // any fraction beyond cents to the nearest even integer.
                ordersInvoice.invoiceValue = Convert.ToInt32((decimal)oVenda["vlr_venda"] * 100);
                // The issue time is current UTC in the sortable "s" format, with no offset
                // designator.
                ordersInvoice.issuanceDate = DateTime.UtcNow.ToString("s");

                sDADOS = oJSONAux.GerarClassToJSON(ordersInvoice);
                if(!String.IsNullOrEmpty(sDADOS)) {
                    oRet = Comunicar(enumiFoodMercado_Funcoes.PedidosInvoice, oVenda["nro_ecommerce"].ToString() + "\t" + sDADOS);
                    if(oRet != null) {
                        if(oRet.RetornoCodigo == 200) {
                            if(oRet.APIRestResult != string.Empty) {
                                oRetorno = oJSONAux.GerarJSonToClass<Pedidos_Invoice_Retorno.Rootobject>(oRet.APIRestResult);
                                if (oRetorno != null) {
                                    sRecibo = oRetorno.receipt;
                                }
                                bError = (oRetorno == null);
                            } else {
                                bError = true;
                            }
                        } else {
                            // A 404 still produces a result object holding the order id, so the
                            // caller can tell "order not found" apart from other failures, which
                            // return null.
                            if (oRet.RetornoCodigo == 404) {
                                oRetorno = new Pedidos_Invoice_Retorno.Rootobject();
                                oRetorno.orderId = oVenda["nro_ecommerce"].ToString();
                            }
                            bError = true;
                        }
                        if(bError) {
                            VerificarRetornoAPI(oRet);
                        }
                    }
                } else {
                    oeComm.onDisplayMessage("iFoodMercado\n(JSONPostPedidosInvoice)\nER-GerarJSON (Pedido-ID: " + oVenda["nro_ecommerce"].ToString() + ")", true);
                }
            } catch(Exception ex) {
                oRetorno = null;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("iFoodMercado\n(JSONPostPedidosInvoice)\n" + ex.Message, true);
                throw new Exception("iFoodMercado\n(JSONPostPedidosInvoice)\n" + ex.Message);
            }

            return oRetorno;
        }

        /// <summary>
        /// Marks one order as ready for handling; success requires HTTP 204 with an empty body.
        /// </summary>
        private bool JSONPostPedidosProntoParaManuseio(string sOrderId) {
            RetornoHTTP.Rootobject oRet;
            bool bError;
            bool bResult = false;

            try {
                oRet = new RetornoHTTP.Rootobject();
                bError = false;

                // The id is inserted unquoted into a one-element JSON array, so it must be numeric
                // text for the body to be valid JSON.
                oRet = Comunicar(enumiFoodMercado_Funcoes.PedidosProntoParaManuseio, "[{\"id\":" + sOrderId.ToString() + "}]");
                if(oRet != null) {
                    if(oRet.RetornoCodigo == 204) {
                        if(oRet.APIRestResult == string.Empty) {
                            bResult = true;
                        } else {
                            bError = true;
                        }
                    } else {
                        bError = true;
                    }
                    if(bError) {
                        VerificarRetornoAPI(oRet);
                    }
                }
            } catch(Exception ex) {
                bResult = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("iFoodMercado\n(JSONPostPedidosProntoParaManuseio)\n" + ex.Message, true);
                throw new Exception("iFoodMercado\n(JSONPostPedidosProntoParaManuseio)\n" + ex.Message);
            }

            return bResult;
        }

        /// <summary>
        /// Sends a sale's tracking number against its order and invoice number and returns the
        /// receipt through sRecibo. It returns true only on HTTP 200 with a body that parses.
        /// </summary>
        private bool JSONPostPedidosTracking(System.Data.DataRow drVenda, ref string sRecibo) {
            Pedidos_Tracking_Envio.Rootobject oS01;            
            Pedidos_Invoice_Retorno.Rootobject oRetorno = null;
            RetornoHTTP.Rootobject oRet;            
            bool bError;
            bool bResult = false;
            try {                
                oS01 = new Pedidos_Tracking_Envio.Rootobject();                                                
                oRet = new RetornoHTTP.Rootobject();
                bError = false;

                string sJSON, sInvoice, sOrderId;

                // Same document-number fallback as BD_AlteraStatuseCommerce, so the invoice number
                // in the path matches the control number stored locally.
                sInvoice = this.GetInvoiceNumberOrKey("K", drVenda);
                if (String.IsNullOrEmpty(sInvoice)) {
                    sInvoice = this.GetInvoiceNumberOrKey("N", drVenda);
                }
                sOrderId = drVenda["nro_ecommerce"].ToString();
                oS01.trackingNumber = drVenda["nro_track"].ToString();
                // The tracking URL is a fixed prefix followed by the tracking number.
                oS01.trackingUrl = "https://www.linkcorreios.com.br/?id=" + oS01.trackingNumber;
                sJSON = oJSONAux.GerarClassToJSON(oS01);
                if(!String.IsNullOrEmpty(sJSON)) {
                    oRet = Comunicar(enumiFoodMercado_Funcoes.PedidosTracking, sOrderId.ToString() + "\t" + sInvoice.ToString() + "\t" + sJSON);
                    if(oRet != null) {
                        if(oRet.RetornoCodigo == 200) {
                            if(oRet.APIRestResult != string.Empty) {
                                oRetorno = oJSONAux.GerarJSonToClass<Pedidos_Invoice_Retorno.Rootobject>(oRet.APIRestResult);
                                if(oRetorno != null) {
                                    sRecibo = oRetorno.receipt;
                                    bResult = true;
                                }
                                bError = (oRetorno == null);
                            } else {
                                bError = true;
                            }
                        } else {
                            bError = true;
                        }

                        if(bError) {
                            VerificarRetornoAPI(oRet);
                        }
                    }
                } else {
                    oeComm.onDisplayMessage("iFoodMercado\n(JSONPostPedidos)\nER-GerarJSON (Pedido-ID: " + sOrderId + ")", true);
                }
            } catch(Exception ex) {
                bResult = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("iFoodMercado\n(JSONPostPedidosTracking)\n" + ex.Message, true);
                throw new Exception("iFoodMercado\n(JSONPostPedidosTracking)\n" + ex.Message);
            }

            return bResult;
        }

        /// <summary>
        /// Updates one product's price and availability by EAN. Returns true on HTTP 200 with a
        /// non-empty body.
        /// </summary>
        private bool JSONPutProdutoByEAN(DataRow drProd) {
            FAPP_Produto_Envio oPromoProdEnvio;            
            RetornoHTTP.Rootobject oRet;            
            bool bError;
            bool sRetorno = false;
            try {                
                oPromoProdEnvio = new FAPP_Produto_Envio();                
                oRet = new RetornoHTTP.Rootobject();
                bError = false;
                decimal dValorVenda, dValorPromocao;
                string sJSON;
                int iAvailable = (int)(decimal)drProd["QTA_ESTOQUE"];
                dValorVenda = (decimal)drProd["VALOR_VENDA"];
                dValorPromocao = (decimal)drProd["VALOR_PROMOCAO"];
                dValorVenda = Publicas.objAUX.Trunca(dValorVenda, 2);
                dValorPromocao = Publicas.objAUX.Trunca(dValorPromocao, 2);
                oPromoProdEnvio.sku = drProd["COD_PRODUTO"].ToString();
                // A valid promotion (positive and different from the sale price) is sent as the
                // price, with the sale price as price_original. Example: sale 10.00, promotion
                // 8.50 gives price 8.50 and original 10.00; otherwise only the sale price goes.
                if (dValorVenda!=dValorPromocao && dValorPromocao>0)
                {
                    oPromoProdEnvio.price = (Single)dValorPromocao;
                    oPromoProdEnvio.price_original = (Single?)dValorVenda;
                }
                else
                {
                    oPromoProdEnvio.price = (Single)dValorVenda;
                }
                // Negative stock is sent as 0 available units.
                if(iAvailable > 0) {
                    oPromoProdEnvio.available = iAvailable;
                } else {
                    oPromoProdEnvio.available = 0;
                }


                sJSON = oJSONAux.GerarClassToJSON(oPromoProdEnvio,true);
                if(!String.IsNullOrEmpty(sJSON)) {
                    oRet = Comunicar(enumiFoodMercado_Funcoes.CatalogoAtualizar, drProd["COD_PRODUTO"].ToString() + "\t" + sJSON);
                    if(oRet != null) {
                        if(oRet.RetornoCodigo == 200) {
                            if(!String.IsNullOrEmpty(oRet.APIRestResult)) {
                                sRetorno = true;
                            } else {
                                bError = true;
                            }
                        } else {
                            bError = true;
                        }
                        if(bError) {
                            VerificarRetornoAPI(oRet);
                        }
                    }
                } else {
                    oeComm.onDisplayMessage("iFoodMercado\n(JSONPutProdutoByEAN)\nER-GerarJSON (Prod: " + drProd["COD_PRODUTO"] + ")", true);
                }
            } catch(Exception ex) {
                sRetorno = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("iFoodMercado\n(JSONPutProdutoByEAN)\n" + ex.Message, true);
                throw new Exception("iFoodMercado\n(JSONPutProdutoByEAN)\n" + ex.Message);
            }

            return sRetorno;
        }

        /// <summary>
        /// Sends a batch of product JSON objects as one array. The caller's builder holds
        /// comma-separated objects without brackets; this method adds them.
        /// </summary>
        private bool JSONPutProdutoLote(StringBuilder sbJSON) {
            RetornoHTTP.Rootobject oRet;            
            List<IM_Produtos_Retorno> oRetornos;
            bool bError;
            bool sRetorno = false;
            try {                                                
                oRet = new RetornoHTTP.Rootobject();                
                oRetornos = null;
                bError = false;
                if(!String.IsNullOrEmpty(sbJSON.ToString())) {
                    oRet = Comunicar(enumiFoodMercado_Funcoes.CatalogoAtualizarLote, "[" + sbJSON.ToString() + "]");
                    if (oRet!=null)
                    {
                        if (oRet.RetornoCodigo == 200) {
                            if (!String.IsNullOrEmpty(oRet.APIRestResult))
                            {
                                oRetornos = oJSONAux.GerarJSonToClass<List<IM_Produtos_Retorno>>(oRet.APIRestResult);
                            }
                            // Success depends only on the first element of the reply list; later
                            // elements are not checked.
                            if (oRetornos!=null && oRetornos.Count()>0 && oRetornos[0].success)
                            {
                                sRetorno = true;
                            } else {
                                bError = true;                            
                            }
                            // The reset flag file is removed after the first successful batch, so
                            // later batches in the same run are sent with reset=false.
                            if (sRetorno && File.Exists("iFoodMercado.reset")) {
                                File.Delete("iFoodMercado.reset");
                            }
                        }
                        else {
                            bError = true;
                        }
                        if (bError)
                        {
                            VerificarRetornoAPI(oRet);
                        }
                    }                    
                } else {
                    oeComm.onDisplayMessage("iFoodMercado\n(JSONPutProdutoLote)", true);
                }
            } catch(Exception ex) {
                sRetorno = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("iFoodMercado\n(JSONPutProdutoLote)\n" + ex.Message, true);
                throw new Exception("iFoodMercado\n(JSONPutProdutoLote)\n" + ex.Message);
            }

            return sRetorno;
        }

        /// <summary>
        /// Fetches one order's details. Every 200 body is appended to a daily
        /// iFoodMercado_PEDIDOID_&lt;date&gt;.TXT file before parsing. Returns null on a non-200
        /// status, an empty body or a parse failure.
        /// </summary>
        private IM_Pedido_Retorno JSONGetPedidoId(string orderId) {
            RetornoHTTP.Rootobject oRet;
            IM_Pedido_Retorno oRetorno = null;

            try {
                oRet = new RetornoHTTP.Rootobject();
                bool bError = false;

                oRet = Comunicar(enumiFoodMercado_Funcoes.PedidosId, orderId);
                if(oRet != null) {
                    String sDebugOrder = "N";
                    // When the Debug key in online.ini is "S" and iFoodMercado_getpedidoid.txt
                    // exists, the file content replaces the API response as a 200 reply, while the
                    // request itself is still made.
                    Publicas.objINI.VarInis("Debug", "OBDALIN eCommerce iFoodMercado", ref sDebugOrder, Path.Combine(Environment.CurrentDirectory, @"online.ini"), "R");
                    if(sDebugOrder == "S" && File.Exists("iFoodMercado_getpedidoid.txt")) {
                        oRet.RetornoCodigo = 200;
                        oRet.APIRestResult = File.ReadAllText("iFoodMercado_getpedidoid.txt");
                    }
                    if(oRet.RetornoCodigo == 200) {
                        if(oRet.APIRestResult != string.Empty) {
                            File.AppendAllText("iFoodMercado_PEDIDOID_" + Publicas.objDATA.DToS(DateTime.Now) + ".TXT", oRet.APIRestResult + "\n\n");
                            oRetorno = oJSONAux.GerarJSonToClass<IM_Pedido_Retorno>(oRet.APIRestResult);

                            bError = (oRetorno == null);
                        } else {
                            bError = true;
                        }
                    } else {
                        bError = true;
                    }
                    if(bError) {
                        VerificarRetornoAPI(oRet);
                    }
                }
            } catch(Exception ex) {
                oRetorno = null;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("iFoodMercado\n(JSONGetPedidoId)\n" + ex.Message, true);
                throw new Exception("iFoodMercado\n(JSONGetPedidoId)\n" + ex.Message);
            }

            return oRetorno;
        }

        /// <summary>
        /// Fetches the store's order export events, using the same debug override and daily raw log
        /// as JSONGetPedidoId. Returns null when the call or the parse fails.
        /// </summary>
        private List<IM_Pedidos_Retorno> JSONGetPedidos() {
            RetornoHTTP.Rootobject oRet;
            List<IM_Pedidos_Retorno> oRetorno = null;

            try {
                oRet = new RetornoHTTP.Rootobject();
                bool bError = false;

                // The text becomes the query string of the events path that Comunicar builds with
                // the store id.
                oRet = Comunicar(enumiFoodMercado_Funcoes.PedidosEventos, "eventCategory=Export");
                if(oRet != null) {
                    String sDebugOrder = "N";
                    Publicas.objINI.VarInis("Debug", "OBDALIN eCommerce iFoodMercado", ref sDebugOrder, Path.Combine(Environment.CurrentDirectory, @"online.ini"), "R");
                    if(sDebugOrder == "S" && File.Exists("iFoodMercado_getpedidos.txt")) {
                        oRet.RetornoCodigo = 200;
                        oRet.APIRestResult = File.ReadAllText("iFoodMercado_getpedidos.txt");
                    }
                    if(oRet.RetornoCodigo == 200) {
                        if(oRet.APIRestResult != string.Empty) {
                            File.AppendAllText("iFoodMercado_PEDIDOS_" + Publicas.objDATA.DToS(DateTime.Now) + ".TXT", oRet.APIRestResult + "\n\n");
                            oRetorno = oJSONAux.GerarJSonToClass<List<IM_Pedidos_Retorno>>(oRet.APIRestResult);

                            if(oRetorno == null) {
                                bError = true;
                            }
                        } else {
                            bError = true;
                        }
                    } else {
                        bError = true;
                    }
                    if(bError) {
                        VerificarRetornoAPI(oRet);
                    }
                }
            } catch(Exception ex) {
                oRetorno = null;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("iFoodMercado\n(JSONGetPedidos)\n" + ex.Message, true);
                throw new Exception("iFoodMercado\n(JSONGetPedidos)\n" + ex.Message);
            }

            return oRetorno;
        }
        #endregion

        #region Funções Publicas
        /// <summary>
        /// Reads ("R") or writes ("W") every setting of this marketplace through
        /// ProPublicas.Configuracao, keyed by setting name and store code, then logs the values.
        /// Comunicar calls it with "W" after refreshing the token or the store id.
        /// </summary>
        public static void DadosConfiguracao(IWin32Window wTela, eCommerce.eCommerceAtivos oAtivos, Auxiliar.TipoConexao tpConexao, String sGravarLer) {
            try {
                string sMaroteplace = Publicas.enumeCommerce.iFoodMercado.ToString();
                Publicas.EnumDescription(Publicas.enumeCommerce.iFoodMercado);
                string sResult = "";

                // Each call passes its field by ref, so in read mode the field receives the stored
                // value and in write mode the current value is saved.
                ProPublicas.Configuracao(wTela, sMaroteplace, "URL", ref oAtivos.URL, ProPublicas.ConfiguracaoEnum.CharBox1, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sMaroteplace, "Grant Type", ref oAtivos.LojaNumeroCRF, ProPublicas.ConfiguracaoEnum.CharBox1, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sMaroteplace, "Scope", ref oAtivos.Scope, ProPublicas.ConfiguracaoEnum.CharBox1, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sMaroteplace, "Client id", ref oAtivos.ClientId, ProPublicas.ConfiguracaoEnum.CharBox1, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sMaroteplace, "Client Secret", ref oAtivos.Chave, ProPublicas.ConfiguracaoEnum.CharBox1, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sMaroteplace, "idLoja", ref oAtivos.Usuario, ProPublicas.ConfiguracaoEnum.CharBox1, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sMaroteplace, "TOKEN", ref oAtivos.Token, ProPublicas.ConfiguracaoEnum.CharBox1, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sMaroteplace, "TOKEN VALIDADE", ref oAtivos.TokenValidade, ProPublicas.ConfiguracaoEnum.CharBox1, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sMaroteplace, "Vendedor Padrao", ref oAtivos.VendedorPadrao, ProPublicas.ConfiguracaoEnum.CharBox1, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);

                // Boolean flags are stored as "S" or "N" and read back as true only for "S".
                sResult = oAtivos.Preco ? "S" : "N";
                ProPublicas.Configuracao(wTela, sMaroteplace, "Preco", ref sResult, ProPublicas.ConfiguracaoEnum.CharBox1, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                oAtivos.Preco = sResult == "S";
                sResult = oAtivos.Estoque ? "S" : "N";
                ProPublicas.Configuracao(wTela, sMaroteplace, "Estoque", ref sResult, ProPublicas.ConfiguracaoEnum.CharBox1, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                oAtivos.Estoque = sResult == "S";
                sResult = oAtivos.Venda ? "S" : "N";
                ProPublicas.Configuracao(wTela, sMaroteplace, "Venda", ref sResult, ProPublicas.ConfiguracaoEnum.CharBox1, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                oAtivos.Venda = sResult == "S";

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss"));
                eCommerce._sbLog.AppendLine(" \t\t\tURL           : " + oAtivos.URL);
                eCommerce._sbLog.AppendLine(" \t\t\tGRANT TYPE    : " + oAtivos.LojaNumeroCRF);
                eCommerce._sbLog.AppendLine(" \t\t\tSCOPE         : " + oAtivos.Usuario);
                eCommerce._sbLog.AppendLine(" \t\t\tCLIENT ID     : " + oAtivos.ClientId);
                // Only whether a client secret is set is logged, shown as ***, never the secret
                // itself.
                eCommerce._sbLog.AppendLine(" \t\t\tCLIENT SECRET : " + (String.IsNullOrEmpty(oAtivos.Chave) ? "" : "***"));

                eCommerce._sbLog.AppendLine(" \t\t\tVEN PADRAO    : " + oAtivos.VendedorPadrao);
                eCommerce._sbLog.AppendLine(" \t\t\tPRECO         : " + oAtivos.Preco.ToString());
                eCommerce._sbLog.AppendLine(" \t\t\tESTOQUE       : " + oAtivos.Estoque.ToString());
                eCommerce._sbLog.AppendLine(" \t\t\tVENDA         : " + oAtivos.Venda.ToString());
            } catch(Exception ex) {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsiFoodMercado.DadosConfiguracao");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                throw new Exception("clsiFoodMercado.DadosConfiguracao: " + ex.Message);
            }
        }

        /// <summary>
        /// Fills default settings: the service URL, empty credentials and token, price and stock
        /// sync on, and sales and labels off.
        /// </summary>
        public static void DefaultDadosConfiguracao(eCommerce.eCommerceAtivos oAtivos) {
            oAtivos.URL = "https://service.sitemercado.com.br/";
            oAtivos.LojaNumeroCRF = "";
            oAtivos.Scope = "";
            oAtivos.ClientId = "";
            oAtivos.Chave = "";
            oAtivos.Usuario = "";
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

            // When one of these relative files exists, fixed credential, seller and store id
            // values are filled in.
            if (File.Exists(@"..\..\FormEvteVik.vb") || File.Exists(@"..\..\Form1.cs")) {
                oAtivos.ClientId = "YOUR_CLIENT_ID";
                oAtivos.Chave = "YOUR_CLIENT_SECRET";
                oAtivos.VendedorPadrao = "22";
                oAtivos.Usuario = "YOUR_STORE_ID";                
            }
        }

        /// <summary>
        /// Runs one sync pass: "U" uploads products, order status and tracking; "D" downloads
        /// orders and also needs the cloud connection for customers. Each step runs only when its
        /// flag is on and no stop is requested. Errors are shown and logged, not rethrown.
        /// </summary>
        public void Executar(string psIntegracao) {
            try {
                if (clsPublicas.ConectarBancoDados(oeComm, Auxiliar.TipoConexao.Local)) {
                    if (ProPublicas.sCodLoja == String.Empty) {
                        oeComm.onDisplayMessage("iFoodMercado\n(Executar)\nContrato não Informado !", true);
                    } else {
                        // Products go first, then status updates, then tracking; a stop request
                        // between steps skips the remaining ones.
                        if(psIntegracao == "U") {
                            if(oDadoseCommerce.Cadastrar || oDadoseCommerce.Preco || oDadoseCommerce.Estoque) {
                                if(!eCommerce.bTerminar && !eCommerce.bSuspend) {
                                    Subir_DadosProdutos();
                                }
                            }                            
                            if (oDadoseCommerce.Venda && !eCommerce.bTerminar && !eCommerce.bSuspend) {
                                Subir_VendasStatus();
                            }
                            if (oDadoseCommerce.Correio && !eCommerce.bTerminar && !eCommerce.bSuspend) {
                                Subir_Etiquetas();
                            }
                        } else if(psIntegracao == "D") {
                            // Downloading writes customers to the cloud database, so the pass runs
                            // only if that connection opens.
                            if(clsPublicas.ConectarBancoDados(oeComm, Auxiliar.TipoConexao.Nuvem)) {
                                if (oDadoseCommerce.Venda && !eCommerce.bTerminar && !eCommerce.bSuspend) {
                                    Baixar_Vendas();
                                }
                            }
                        }
                    }
                }
            } catch(Exception ex) {
                _sMensagem = "Executar: \n" + ex.Message;
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsiFoodMercado.Executar");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("iFoodMercado\n" + ex.Message, true);
            }
            finally {
                // Both connections are closed and the request is dropped on every path, even if
                // only the local connection was opened.
                clsPublicas.DesconectarBancoDados(Auxiliar.TipoConexao.Local);
                clsPublicas.DesconectarBancoDados(Auxiliar.TipoConexao.Nuvem);
                ReiniciarWC();
            }
        }        

        /// <summary>
        /// Opens the label-generation form for the administrative action. As an async void method,
        /// its exceptions are handled by the try block here, because callers cannot await it.
        /// </summary>
        public async void FuncaoAdministrativa(enumiFoodMercado_ADM enumFuncao, eCommerce.eCommerceAtivos oAtivo) {
            try {
                if (clsPublicas.ConectarBancoDados(oeComm, oeComm.ConectarEm)) {
                    if (ProPublicas.sCodLoja == String.Empty) {
                        oeComm.onDisplayMessage("iFoodMercado\n(Executar)\nContrato não Informado !", true);
                    }
                    else {
                        switch (enumFuncao) {
                            case enumiFoodMercado_ADM.Correios:
                                // Carrier settings are loaded off the UI thread; the form opens
                                // only when at least one carrier entry exists.
                                List<eCommerce.DadosTransportador> oCorreiosCFG = await PreencheClassConfiguracaoTransportadoras();
                                if (oCorreiosCFG != null && oCorreiosCFG.Count > 0) {
                                    FormGerarEtiquetas oFormEtiqueta = new FormGerarEtiquetas();
                                    oFormEtiqueta._oAtivo = oAtivo;
                                    oFormEtiqueta._oEcommerce = oeComm;
                                    oFormEtiqueta._lsCorreiosCfg = oCorreiosCFG;
                                    oFormEtiqueta.ShowDialog(oeComm.Tela);
                                } else {
                                    MessageBox.Show(oeComm.Tela, "Dados do Correio não Configurados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                                }
                                break;                                
                            default:
                                break;
                        }                        
                    }
                } else {
                    MessageBox.Show(oeComm.Tela, "FuncaoAdministrativa: \nNão foi Possível Conectar a Base de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
            } catch(Exception ex) {
                MessageBox.Show(oeComm.Tela, "FuncaoAdministrativa: \n" + ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error);
            } finally {
                clsPublicas.DesconectarBancoDados(oeComm.ConectarEm);
            }
        }

        /// <summary>
        /// Builds the carrier list from configuration rows, grouping them by the third
        /// underscore-separated part of each key. A progress message stays visible while the data
        /// loads and is released in the finally block.
        /// </summary>
        public async Task<List<eCommerce.DadosTransportador>> PreencheClassConfiguracaoTransportadoras() {
            String sSecao;
            DataTable dtDados = new DataTable();
            List<eCommerce.DadosTransportador> lsResult = null;
            clsMensagem oMSG = null;
            String sChave, sValor;
            try {
                oMSG = new clsMensagem();
                oMSG.Mensagem("Verificando Configuração !", 0);
                sSecao = Publicas.enumeCommerce.iFoodMercado.ToString();
                // The configuration read runs on a worker thread and assigns dtDados from inside
                // the lambda.
                await Task.Run(() => dtDados = clsPublicas.DadosConfiguracaoTransportadoras(sSecao, null, "R", oeComm));

                if (dtDados != null && dtDados.Rows.Count > 0) {
                    long iNroLoja = 0;
                    int iIndex = -1;
                    lsResult = new List<eCommerce.DadosTransportador>();
                    foreach (DataRow oDados in dtDados.Rows) {
                        sChave = oDados["dsc_chave"].ToString();
                        sValor = oDados["dsc_valor"].ToString();
                        // Rows sharing the same third key part update the same carrier entry; the
                        // first row for a new part adds the entry.
                        sChave = Publicas.objSTR.RetString(sChave, "_", 3).Trim();
                        iIndex = lsResult.FindIndex(oItem => oItem.CodigoeCommerce == sChave);
                        if (iIndex < 0) {
                            lsResult.Add(new eCommerce.DadosTransportador());
                            iIndex = lsResult.Count() - 1;
                        }
                        if (iIndex > -1) {
                            lsResult[iIndex].CodigoeCommerce = sChave;
                            if (oDados["dsc_chave"].ToString().IndexOf("CODSERV") > -1) {
                                // A CODSERV value is split on "-" as code, name and numeric id,
                                // e.g. "A-B-7" gives code A, name B and id 7. A non-numeric id
                                // makes TryParse yield 0.
                                long.TryParse(Publicas.objSTR.RetString(sValor, "-", 3).Trim(), out iNroLoja);
                                lsResult[iIndex].CodigoCorreios = Publicas.objSTR.RetString(sValor, "-", 1).Trim();
                                lsResult[iIndex].NomeCorreios = Publicas.objSTR.RetString(sValor, "-", 2).Trim();
                                lsResult[iIndex].idServicoCorreios = iNroLoja;
                            } else if (oDados["dsc_chave"].ToString().IndexOf("IMGSIMBOLO") > -1) {
                                lsResult[iIndex].ImagemCorreios = sValor;
                            }
                        }
                    }
                }
            } catch (Exception ex) {
                lsResult = null;
                throw new Exception("PreencheClassConfiguracaoTransportadoras: \n" + ex.Message);
            } finally {
                // The message window is released and its task awaited whether loading succeeded or
                // threw.
                if (oMSG!=null) {
                    oMSG.ReleaseWindow();
                    await oMSG.oMensagemTask;
                }
            }
            return lsResult;
        }

        /// <summary>
        /// Turns the carrier API reply into transporter objects holding only id and name; returns
        /// null when the call yields no items.
        /// </summary>
        public List<eCommerce.DadosTransportador> GetTransportador() {
            List<eCommerce.DadosTransportador> oCorreio = null;
            clseCommerce.Classes.JSON.Transportadora_Retorno.Rootobject oRetorno = null;

            try {
                oRetorno = JSONGetTransportadoras();
                if(oRetorno != null && oRetorno.items != null && oRetorno.items.Count() > 0) {
                    oCorreio = new List<eCommerce.DadosTransportador>();
                    foreach(var oItem in oRetorno.items) {
                        // Ids and names are trimmed; an item with a null id or name throws, and
                        // the exception is rethrown wrapped.
                        oCorreio.Add(new eCommerce.DadosTransportador("", oItem.id.Trim(), 0, "", "", oItem.name.Trim()));
                    }
                }
            } catch (Exception ex) {
                throw new Exception("clsiFoodMercado.GetTransportador\n" + ex.Message);
            }

            return oCorreio;
        }
        #endregion

    }
}
