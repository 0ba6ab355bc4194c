/*
 * Moves orders and order status between the NAPP hub's JSON API and the store's sales databases.
 * Executar runs one direction per call. With "D" it reads the order event feed, fetches the
 * details of paid orders, writes the client (cloud database first, then local) and the sale, and
 * commits each event it has handled. With "U" it reads paid local sales, posts their invoice data
 * and marks them "Q". Every HTTP call goes through Comunicar, which turns an enumNAPP_Funcoes
 * value into a verb and path. oeComm and oDadoseCommerce must be assigned before any call. The
 * clsPublicas command objects are shared and cleared by each method, so calls cannot overlap.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using System.Data;
using System.IO;
using System.Net;
using System.Windows.Forms;

using Almevik;

using Auxiliares;

using clseCommerce.Classes;
using clseCommerce.Classes.JSON;
using clseCommerce.DTO;

using System.Text;
using System.Net.Http;
using System.Net.Security;
using System.ComponentModel;
using System.Security.Cryptography.X509Certificates;
using System.Net.Http.Headers;
using System.Threading;

namespace clseCommerce.Classes
{
    /// <summary>
    /// Holds no connection of its own between runs. Executar and ExecutarFuncao drop the request
    /// object in their finally blocks, and the database connections are opened and closed around
    /// each run.
    /// </summary>
    class clsNAPP
    {
        /// <summary>
        /// Names the operations that callers pass to Comunicar. Each member name must also exist in
        /// enumNAPP_Metodos, because Comunicar finds the endpoint through the name string and not
        /// through the numeric value. The Description is only a readable label.
        /// </summary>
        public enum enumNAPP_Funcoes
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


            [Description("Pedidos Entregue")]
            PedidosEntrega = 11,


            [Description("Pedido (Detalhe)")]
            PedidosId = 12,


            [Description("Pedido (Finalizado)")]
            PedidosInvoice = 13,


            [Description("Pedido (Pronto para Manuseio)")]
            PedidosProntoParaManuseio = 14,


            [Description("Pedidos Por Status")]
            PedidosStatus = 15,


            [Description("Pedidos Atualizar Número do Correio")]
            PedidosTracking = 16,


            [Description("Preços")]
            Preco = 17,


            [Description("Produtos Listagem")]
            Produto = 18,


            [Description("ProdutosId")]
            ProdutoId = 19,


            [Description("Produtos EAN - Dados")]
            ProdutoRefId = 20,


            [Description("Produtos Dados Variados")]
            ProdutoVariations = 21,


            [Description("Especificação Por Atributo")]
            Specifications = 22,


            [Description("Retorna Transportadoras")]
            Transportadoras = 23
        }


        /// <summary>
        /// Each Description reads "VERB path", split at the first space into the HTTP method and
        /// the path relative to the configured URL. The path must therefore contain no spaces.
        /// Tokens in braces are filled per operation by Comunicar.
        /// </summary>
        public enum enumNAPP_Metodos
        {
            [Description("GET catalog_system/pub/category/tree/")]
            CategoryTree = 0,


            [Description("GET catalog_system/pvt/brand/list")]
            BrandList = 1,


            [Description("PUT offer/ean/")]
            CatalogoAtualizar = 2,


            /// <summary>
            /// Comunicar replaces {reset} with true only when a file named NAPP.reset exists in the
            /// working directory; otherwise it uses false.
            /// </summary>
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


            [Description("PUT orders/feed/commit")]
            PedidosAlterarStatus = 8,


            [Description("GET oms/pvt/orders?f_statusDescription=")]
            PedidosDescricao = 9,


            /// <summary>
            /// JSONGetPedidos fills {qtdpedidos} with "10", so one download pass handles at most
            /// that many events.
            /// </summary>
            [Description("GET orders/feed?limit={qtdpedidos}")]
            PedidosEventos = 10,


            [Description("PUT orders/{orderId}/delivery")]
            PedidosEntrega = 11,


            [Description("GET orders/{id}")]
            PedidosId = 12,


            [Description("PUT orders/{orderId}/invoice")]
            PedidosInvoice = 13,


            [Description("POST api/v1/pedido/eventos/verificado")]
            PedidosProntoParaManuseio = 14,


            [Description("GET oms/pvt/orders?f_status=")]
            PedidosStatus = 15,


            [Description("PUT orders/{orderId}/tracking")]
            PedidosTracking = 16,


            /// <summary>
            /// Unlike the other entries this path is absolute. Comunicar substitutes {nomedaconta}
            /// with the configured Usuario and uses the whole string as the base URL instead of
            /// oDadoseCommerce.URL.
            /// </summary>
            [Description("PUT https://api.NAPP.com/{nomedaconta}/pricing/prices/")]
            Preco = 17,


            [Description("GET offers?offset={offset}&rows={rows}")]
            Produto = 18,


            [Description("GET catalog_system/pvt/products/ProductGet/")]
            ProdutoId = 19,


            [Description("GET offer/ean/")]
            ProdutoRefId = 20,


            /// <summary>
            /// Shares the default branch of Comunicar, so the payload is appended to the path after
            /// the literal {productId} text rather than replacing it.
            /// </summary>
            [Description("GET offer/ean/{productId}")]
            ProdutoVariations = 21,


            [Description("GET catalog_system/pub/specification/field/listByCategoryId/categoryId")]
            Specifications = 22,


            [Description("GET logistics/pvt/shipping-policies")]
            Transportadoras = 23
        }


        /// <summary>
        /// Compared by ToString against the status text of feed events, so the member spelling must
        /// match the API values exactly. Baixar_Vendas acts on PAYMENT_APPROVED, INVOICED and
        /// SHIPMENT only.
        /// </summary>
        public enum enumNAPP_OrderStatus
        {
            CONFIRMED,
            PAYMENT_APPROVED,
            READY_TO_PICKUP,
            DELIVERED,
            CANCELED,
            INVOICED,
            SHIPMENT
        }


        public enum enumNAPP_OrderChange
        {
            order_completed,
            start_handling,
            handling,
            ready_for_handling,
            cancel
        }


        /// <summary>
        /// Selects the administrative screen that FuncaoAdministrativa opens.
        /// </summary>
        public enum enumNAPP_ADM
        {
            [Description("Rastreio/Entrega")]
            RastreioEntrega = 0,
        }


        /// <summary>
        /// Last error text, written by Comunicar, IniciarWC and Executar, for callers that inspect
        /// it after a failed run.
        /// </summary>
        public string _sMensagem = "";


        /// <summary>
        /// Date formatter used by BD_Venda to turn the order date into the text form the SQL tokens
        /// expect.
        /// </summary>
        public Auxiliares.Data _oData = new Auxiliares.Data();

        /// <summary>
        /// Request built anew by every Comunicar call. ReiniciarWC sets it back to null.
        /// </summary>
        private HttpWebRequest _apiNAPP;
        /// <summary>
        /// Serializer used for every request body and every response parse in this class.
        /// </summary>
        private clsXMLJSonClass oJSONAux;


        /// <summary>
        /// Host used for progress and error messages (onDisplayMessage), the parent window (Tela)
        /// and the connection to close in FuncaoAdministrativa. Nearly every method dereferences
        /// it, so it must be set first.
        /// </summary>
        public eCommerce oeComm;


        /// <summary>
        /// Active channel settings: URL, Token, Codigo, Usuario, VendedorPadrao, ContatoPadrao and
        /// the Venda switch. The database methods and Comunicar read it directly.
        /// </summary>
        public eCommerce.eCommerceAtivos oDadoseCommerce;


        /// <summary>
        /// Only the JSON helper is created. oeComm and oDadoseCommerce stay null until the caller
        /// assigns them.
        /// </summary>
        public clsNAPP()
        {
            oJSONAux = new clsXMLJSonClass();
        }


        /// <summary>
        /// Writes a new e-commerce status and receipt onto a local sale through a parameterized
        /// command. Returns what GenericExecSqlNonQuery reports, or false after showing any
        /// exception.
        /// </summary>
        private bool BD_AlteraStatuseCommerce(string sStatus, DataRow drVenda, string sRecibo)
        {
            bool sRetorno = false;

            try
            {
                string sSQL = "";
                sSQL += clsComandos.UpdateStatuseCommerce();

                // The control number prefers the electronic or access key. Without one it falls
                // back to the "N" chain, which ends at nro_orcamento, so a sale with no key still
                // gets a value.
                string sNroControle = GetInvoiceNumberOrKey("K", drVenda);
                if (string.IsNullOrEmpty(sNroControle))
                    sNroControle = GetInvoiceNumberOrKey("N", drVenda);

                // A DBNull in dta_orcamento makes this cast throw, and the catch below turns that
                // into false.
                string sDtaOrcamento = eCommerce._oData.DToST((DateTime)drVenda["dta_orcamento"]);
                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.CommandText = sSQL;
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codloja", ProPublicas.sCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroorcamento", drVenda["nro_orcamento"].ToString());
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@dtaorcamento", sDtaOrcamento);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroecommerce", drVenda["nro_ecommerce"].ToString());
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codecommerce", oDadoseCommerce.Codigo);

                clsPublicas._oComandoLocal.Parameters.AddWithValue("@stsecommerce", sStatus);
                // An empty receipt is sent as the literal text ide_recibo_pedido rather than as an
                // empty string.
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@iderecibopedido", (sRecibo != string.Empty ? sRecibo : "ide_recibo_pedido"));
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nrocontrole", sNroControle);

                sRetorno = clsPublicas._oAdoLocal.GenericExecSqlNonQuery(clsPublicas._oComandoLocal);
            }
            catch (Exception err)
            {
                sRetorno = false;
                oeComm.onDisplayMessage("NAPP\n(BD.BD_AlteraStatuseCommerce)\n" + err.Message, true);
            }

            return sRetorno;
        }


        /// <summary>
        /// Builds a client record from the order's customer and shipping address, then inserts or
        /// looks it up in the cloud database and reads back cod_cliente. When the local database is
        /// separate, it replays the same insert there. Returns the client code, or "ERRO" when the
        /// cloud read fails, finds no row or throws. oENT comes back filled only when the order has
        /// a shipping address.
        /// </summary>
        private string BD_Cliente(NAPP_Pedido_Retorno oPed, ref DTOEntrega oENT)
        {
            DTOCliente oCLI = new DTOCliente();
            DataTable drCliente = new DataTable();
            string sRet;
            Exception exError = null;

            // Baixar_Vendas reuses one oENT variable for all orders. Clearing it here keeps an
            // order without an address from inheriting the previous order's delivery data.
            oENT = null;

            sRet = "ERRO";

            // The order's phone data is not read. Every client and delivery record gets these
            // fixed phone and area-code values.
            const string sDefTel = "8888888888";
            const string sDefDDD = "33";

            string sNroCelular;
            string sNroFoneFixo;
            string sNroDDD;
            string sNroEmail;
            string sNroCPFCNPJ;

            sNroEmail = "";
            oCLI.codloja = ProPublicas.sCodLoja;

            sNroCPFCNPJ = oPed.customer.document ?? "";
            sNroEmail = oPed.customer.email ?? "";
            sNroCelular = sDefTel;
            sNroDDD = sDefDDD;
            sNroFoneFixo = sDefTel;

            oCLI.cnpjcpf = sNroCPFCNPJ;
            oCLI.email = sNroEmail;
            oCLI.nrocelular = sNroCelular;
            oCLI.nroddd = sNroDDD;
            oCLI.nrofone = sNroFoneFixo;
            oCLI.razaosocial = oPed.customer.name;

            if ((oPed.shipping != null) && (oPed.shipping.address != null))
            {
                oCLI.bairro = oPed.shipping.address.neighborhood;
                oCLI.complemento = oPed.shipping.address.complement;
                oCLI.municipio = oPed.shipping.address.city;
                oCLI.nomelogradouro = oPed.shipping.address.street;
                oCLI.nrocep = oPed.shipping.address.zip_code;
                oCLI.nroimovel = oPed.shipping.address.number;
                oCLI.uf = oPed.shipping.address.state;

                oENT = new DTOEntrega();
                oENT.codloja = oCLI.codloja;
                oENT.bairro = oPed.shipping.address.neighborhood;
                oENT.complemento = oPed.shipping.address.complement;
                oENT.municipio = oPed.shipping.address.city;
                oENT.nomelogradouro = oPed.shipping.address.street;
                oENT.nrocelular = sNroCelular;
                oENT.nrocep = oCLI.nrocep;
                oENT.nroddd = sNroDDD;
                oENT.nrofone = sNroFoneFixo;
                oENT.nroimovel = oCLI.nroimovel;
                oENT.uf = oCLI.uf;

                // A receiver name, when present, becomes the delivery reference text, for example
                // "Recebedor(a): " followed by the name.
                oENT.dscreferencia = oPed.shipping.address.receiver_name ?? "";
                if (oENT.dscreferencia != "")
                    oENT.dscreferencia = "Recebedor(a): " + oENT.dscreferencia;
            }


            string sSQL = "";
            sSQL += clsComandos.InsertClienteCPF_Email();

            // This check runs before the try block, so the exception reaches Baixar_Vendas. That
            // method logs and rethrows it, which ends the whole download pass, not just this
            // order.
            if ((oCLI.cnpjcpf == "") && (oCLI.email == ""))
            {
                throw new Exception("Sem Dados do Comprador ! Pedido (" + oPed.code + ")");
            }


            // The client SQL is built as text: the contact name token takes the e-mail, and
            // DTOCliente.ParameterReplace fills the remaining client tokens.
            sSQL = MyExtensions.Parametro(sSQL, "sys_nome_contato", oCLI.email);
            sSQL = MyExtensions.Parametro(sSQL, "sys_cnpj_cpf", oCLI.cnpjcpf);
            sSQL = MyExtensions.Parametro(sSQL, "sys_cod_tipo_contato", oDadoseCommerce.ContatoPadrao, true);
            sSQL = MyExtensions.Parametro(sSQL, "dsccontato", "ECOMMERCE");
            DTOCliente.ParameterReplace(ref sSQL, oCLI);


            clsPublicas._oComandoNuvem.Parameters.Clear();
            clsPublicas._oComandoNuvem.CommandText = sSQL;

            string sLR = "NUVEM";
            string sSQLLocal = "";
            try
            {
                // sRet keeps "ERRO" unless the read succeeds and returns at least one row. An
                // empty cod_cliente yields an empty code, which the caller does not treat as
                // "ERRO".
                if (clsPublicas._oAdoNuvem.GenericReadSql(ref drCliente, clsPublicas._oComandoNuvem, "tb_cod_cliente", ref exError))
                {
                    if (drCliente != null && drCliente.Rows.Count > 0)
                        sRet = drCliente.Rows[0]["cod_cliente"].ToString();
                }


                // sLR is switched before the local statement runs, so the handlers below can
                // report which database failed.
                if (clsPublicas._bMesmoBco == false && sRet != string.Empty && sRet != "ERRO")
                {
                    sLR = "LOCAL";
                    sSQLLocal = "";
                    sSQLLocal += clsComandos.InsertClienteCPF_Email();
                    sSQLLocal = MyExtensions.Parametro(sSQLLocal, "sys_nome_contato", oCLI.email);
                    sSQLLocal = MyExtensions.Parametro(sSQLLocal, "sys_cnpj_cpf", oCLI.cnpjcpf);
                    sSQLLocal = MyExtensions.Parametro(sSQLLocal, "sys_cod_tipo_contato", oDadoseCommerce.ContatoPadrao, true);
                    sSQLLocal = MyExtensions.Parametro(sSQLLocal, "dsccontato", "ECOMMERCE");
                    DTOCliente.ParameterReplace(ref sSQLLocal, oCLI);

                    clsPublicas._oComandoLocal.Parameters.Clear();
                    clsPublicas._oComandoLocal.CommandText = sSQLLocal;
                    // The boolean result of the local insert is not checked. Only an exception
                    // from the local side changes the outcome.
                    clsPublicas._oAdoLocal.GenericExecSqlNonQuery(clsPublicas._oComandoLocal);
                }

            }
            catch (System.Data.SqlClient.SqlException se)
            {


                // SqlException numbers 2627 and 547 raised during the local replay are ignored, so
                // the cloud client code is still returned. The same numbers raised by the cloud
                // read fall through to the error branch.
                if (se.Number == 2627 && sLR == "LOCAL")
                {
                }
                else if (se.Number == 547 && sLR == "LOCAL")
                {
                }
                else
                {
                    sRet = "ERRO";
                    oeComm.onDisplayMessage("NAPP" + "\n(BD.BD_Cliente-" + sLR + ".CLIENTE)\n" + se.Message, true);
                    // Appends the time, stage, message and both SQL texts to ERRO_NAPP.TXT in the
                    // working directory.
                    System.IO.File.AppendAllText("ERRO_NAPP.TXT", DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + sLR + ": " + se.Message + "\nNUVEM: " + sSQL + "\nLOCAL: " + sSQLLocal);
                }


            }
            catch (Exception err)
            {
                sRet = "ERRO";

                oeComm.onDisplayMessage("NAPP" + "\n(BD.BD_Cliente-" + sLR + ".CLIENTE)\n" + err.Message, true);
                System.IO.File.AppendAllText("ERRO_NAPP.TXT", DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + sLR + ": " + err.Message + "\nNUVEM: " + sSQL + "\nLOCAL: " + sSQLLocal);


            }


            return sRet;
        }


        /// <summary>
        /// Builds a single SQL batch and runs it once on the local database. The batch starts with
        /// the sale-number script, then per-item e-commerce rows, then the quote header, the
        /// e-commerce sale header and the accumulated quote items, plus a delivery row when oENT
        /// exists. Store, date and channel tokens are filled last. Returns false on cancellation or
        /// on any exception, which is shown.
        /// </summary>
        private bool BD_Venda(string sOrderId, NAPP_Pedido_Retorno oPed, string sCodCliente, DTOEntrega oENT)
        {
            bool sRet;
            try
            {
                List<eCommerce.DadosProdutos> lProdutoDescontos;
                lProdutoDescontos = null;

                string sSQLNormal;
                string sSQLITNormal;
                string sData;
                string sShippingType;


                Shipping oShip;


                decimal dDescRateadoTot;
                decimal dDescontoGeralIns;
                decimal dDescontoGeralPer;
                decimal dDescontoItin;
                decimal dValorDescontoRateado;
                decimal dValTotalItem;
                decimal dDividir100;
                decimal dFreteTotal;
                decimal dDescontoTotal;
                decimal dAcrescimoTotal;
                decimal dDescontoPedido;
                decimal dQtdPeso;


                sData = _oData.DToST(oPed.date);

                sSQLNormal = "";
                sSQLNormal += clsComandos.GerarNroVenda();
                sSQLITNormal = "";


                dDescontoTotal = 0;
                dDescontoItin = 0;
                dQtdPeso = 0;
                dDividir100 = 0;
                // dDividir100 starts as the order's total discount. The loop below removes the
                // part already given on individual items.
                if (oPed.values_amount.discount.HasValue)
                    dDividir100 = (decimal)oPed.values_amount.discount.Value;


                //Procura por Produtos com Desconto.
                if (dDividir100 > 0)
                {
                    // The remainder is the order-level discount still to be spread. For example,
                    // an order discount of 15 with item discounts of 5 leaves 10 to prorate. Items
                    // this loop skips keep their own discount in the remainder.
                    foreach (Item oItem in oPed.items)
                    {
                        if (eCommerce.bTerminar || eCommerce.bSuspend)
                            break;

                        string sCodigoProduto;
                        sCodigoProduto = "";
                        if (oItem.sku != null)
                        {
                            // The product code is the SKU's EAN, then the SKU code, then
                            // external_ean. All three loops use the same order, so the prorated
                            // entries match the item rows.
                            sCodigoProduto = (oItem.sku.ean ?? "").Trim();
                            if (sCodigoProduto == "")
                                sCodigoProduto = (oItem.sku.sku ?? "").Trim();
                        }

                        if (sCodigoProduto == "")
                            sCodigoProduto = (oItem.external_ean ?? "").Trim();
                        if (sCodigoProduto == "")
                            continue;


                        // Items with no quantity, no amounts, or a non-positive unit or total are
                        // skipped, the same filter the main loop applies.
                        if ((oItem.quantity <= 0) || (oItem.values_amount == null) || (oItem.values_amount.unit <= 0) || (oItem.values_amount.total <= 0))
                            continue;

                        if (oItem.values_amount.discount.HasValue)
                        {
                            if (oItem.values_amount.discount.Value > 0)
                                dDividir100 -= (decimal)oItem.values_amount.discount.Value;
                        }
                    }
                }

                if (dDividir100 > 0)
                {
                    // RatearDesconto spreads the amount over the items. The amount is then turned
                    // into a percentage of the items value: 10 over items worth 200 gives 5. An
                    // items value of zero throws DivideByZeroException here, and the catch returns
                    // false.
                    RatearDesconto(oPed, dDividir100, ref lProdutoDescontos);
                    dDividir100 = (dDividir100 / (decimal)oPed.values_amount.items) * 100;
                }


                oShip = oPed.shipping;


                // Only items that are actually written advance the sequence, so skipped items
                // leave no gap in ideseqfis.
                int iSeqItem;
                iSeqItem = 1;
                string sCodProduto;
                foreach (Item oItem in oPed.items)
                {
                    if (eCommerce.bTerminar || eCommerce.bSuspend)
                        break;

                    sCodProduto = "";
                    if (oItem.sku != null)
                    {
                        sCodProduto = (oItem.sku.ean ?? "").Trim();
                        if (sCodProduto == "")
                            sCodProduto = (oItem.sku.sku ?? "").Trim();
                    }

                    if (sCodProduto == "")
                        sCodProduto = (oItem.external_ean ?? "").Trim();
                    if (sCodProduto == "")
                        continue;


                    oeComm.onDisplayMessage("Produto: " + sCodProduto.ToString(), false);

                    if ((oItem.quantity <= 0) || (oItem.values_amount == null) || (oItem.values_amount.unit <= 0) || (oItem.values_amount.total <= 0))
                        continue;


                    dDescRateadoTot = 0;
                    dDescontoGeralIns = 0;
                    dDescontoGeralPer = 0;
                    dValorDescontoRateado = 0;
                    dValTotalItem = 0;

                    dFreteTotal = 0;
                    dAcrescimoTotal = 0;

                    // Net line value is unit times quantity minus the item discount. That discount
                    // is then restated per unit and as a percentage of the unit price. Example:
                    // unit 20, quantity 3 and discount 6 give a net of 54, 2 per unit and 10
                    // percent.
                    dValTotalItem = (decimal)oItem.values_amount.unit * (decimal)oItem.quantity;
                    if (oItem.values_amount.discount.HasValue)
                    {
                        if (oItem.values_amount.discount.Value > 0)
                        {
                            dDescontoGeralIns = (decimal)oItem.values_amount.discount.Value;
                            dValTotalItem -= dDescontoGeralIns;

                            dDescontoGeralIns = dDescontoGeralIns / (decimal)oItem.quantity;
                            dDescontoGeralPer = (dDescontoGeralIns / (decimal)oItem.values_amount.unit) * 100;
                        }
                    }

                    // The item's shipping and additional amounts are kept apart so they can be
                    // taken out of the item's sale value below.
                    if (oItem.values_amount.shipping.HasValue)
                        dFreteTotal = (decimal)oItem.values_amount.shipping.Value;
                    if (oItem.values_amount.additional.HasValue)
                        dAcrescimoTotal = (decimal)oItem.values_amount.additional.Value;


                    if (lProdutoDescontos != null)
                    {
                        //Consegue Desconto so Produto ?
                        int iIdx;
                        // FindIndex returns the first entry with this code, so two lines with the
                        // same code both take the first line's prorated share.
                        iIdx = lProdutoDescontos.FindIndex(oProd =>
                        {
                            return oProd.sku == sCodProduto;
                        });
                        if (iIdx > -1)
                        {
                            dDescRateadoTot = lProdutoDescontos[iIdx].dPerDescontoRateado;
                            dValorDescontoRateado = lProdutoDescontos[iIdx].dValorDescontoRateado;

                            dValorDescontoRateado = Math.Round(dValorDescontoRateado, 4);
                        }
                    }


                    // Each item's templates are filled before the next iteration appends another
                    // copy. The order-level templates reuse token names such as vlrvenda, vlrfrete
                    // and vlrtaxa, and they are appended only after the loop.
                    sSQLNormal += clsComandos.InserteCommerceVendaItens();


                    dValTotalItem -= dValorDescontoRateado;
                    dDescontoTotal += Almevik.ProPublicas.Arredondar("V", dValTotalItem, 1, "");

                    // The name is padded so that Substring(0, 50) cannot throw on short names.
                    // Quotes are stripped because the value ends up inside SQL text. A null name
                    // throws, and the catch makes the sale fail.
                    string sNome = oItem.name.PadRight(255).Substring(0, 50).Trim().ToUpper();
                    sNome = Auxiliares.Publicas.objAUX.TiraAcento(sNome.Replace("'", ""));

                    if (oShip != null)
                    {
                        // The type becomes "1" (ENTREGA) when the shipping type contains DELIVERY
                        // in any case, otherwise "0" (RETIRADA), including when there is no
                        // shipping data.
                        sShippingType = ((oShip.type ?? "").ToUpper().IndexOf("DELIVERY") > -1 ? "1" : "0");
                    }
                    else
                        sShippingType = "0";

                    string sShippingSim = (sShippingType == "0" ? "RETIRADA" : "ENTREGA");


                    sSQLNormal = MyExtensions.Parametro(sSQLNormal, "codproduto", sCodProduto);
                    sSQLNormal = MyExtensions.Parametro(sSQLNormal, "ideproduto", (oItem.external_sku ?? ""));
                    sSQLNormal = MyExtensions.Parametro(sSQLNormal, "qtdproduto", (decimal)oItem.quantity);
                    sSQLNormal = MyExtensions.Parametro(sSQLNormal, "vlritem", Almevik.ProPublicas.Arredondar("V", (decimal)oItem.values_amount.unit, (decimal)oItem.quantity, ""));
                    sSQLNormal = MyExtensions.Parametro(sSQLNormal, "vlrdesc2", Almevik.ProPublicas.Arredondar("V", dValorDescontoRateado, (decimal)1, ""));
                    sSQLNormal = MyExtensions.Parametro(sSQLNormal, "vlrdesc3", Almevik.ProPublicas.Arredondar("V", dDescontoGeralIns, (decimal)oItem.quantity, ""));
                    // The item sale value is the API line total minus that item's shipping and
                    // additional amounts.
                    sSQLNormal = MyExtensions.Parametro(sSQLNormal, "vlrvenda", Almevik.ProPublicas.Arredondar("V", (decimal)oItem.values_amount.total - dFreteTotal - dAcrescimoTotal, (decimal)1, ""));

                    sSQLNormal = MyExtensions.Parametro(sSQLNormal, "vlrfrete", dFreteTotal);
                    sSQLNormal = MyExtensions.Parametro(sSQLNormal, "vlrtaxa", dAcrescimoTotal);

                    sSQLNormal = MyExtensions.Parametro(sSQLNormal, "qtdpeso", dQtdPeso);
                    sSQLNormal = MyExtensions.Parametro(sSQLNormal, "dsctransportadora", sShippingSim);
                    sSQLNormal = MyExtensions.Parametro(sSQLNormal, "idetransportadora", sShippingType);
                    sSQLNormal = MyExtensions.Parametro(sSQLNormal, "nrotrack", "");
                    sSQLNormal = MyExtensions.Parametro(sSQLNormal, "ststrack", "");
                    sSQLNormal = MyExtensions.Parametro(sSQLNormal, "iderecibotracking", "");

                    sSQLITNormal += clsComandos.InsertOrcamentoItens();
                    sSQLITNormal = MyExtensions.Parametro(sSQLITNormal, "codproduto", sCodProduto);
                    sSQLITNormal = MyExtensions.Parametro(sSQLITNormal, "ideseqfis", iSeqItem.ToString());
                    sSQLITNormal = MyExtensions.Parametro(sSQLITNormal, "dscproduto", sNome);
                    sSQLITNormal = MyExtensions.Parametro(sSQLITNormal, "perdesc1", 0);
                    sSQLITNormal = MyExtensions.Parametro(sSQLITNormal, "perdesc2", Almevik.ProPublicas.Arredondar("V", 1, dDescRateadoTot, ""));
                    sSQLITNormal = MyExtensions.Parametro(sSQLITNormal, "perdesc3", Almevik.ProPublicas.Arredondar("V", 1, dDescontoGeralPer, ""));

                    sSQLITNormal = MyExtensions.Parametro(sSQLITNormal, "vlrdesc1", dDescontoItin);
                    // The quote item stores the prorated discount per unit, rounded to 4 places.
                    // The e-commerce row above stores the whole line amount.
                    sSQLITNormal = MyExtensions.Parametro(sSQLITNormal, "vlrdesc2", Math.Round((dValorDescontoRateado / (decimal)oItem.quantity), 4));
                    sSQLITNormal = MyExtensions.Parametro(sSQLITNormal, "vlrdesc3", dDescontoGeralIns);
                    sSQLITNormal = MyExtensions.Parametro(sSQLITNormal, "vlritem", (decimal)oItem.values_amount.unit);
                    sSQLITNormal = MyExtensions.Parametro(sSQLITNormal, "vlrliquido", Math.Round(dValTotalItem, 2));
                    sSQLITNormal = MyExtensions.Parametro(sSQLITNormal, "qtdatendido", 0);
                    sSQLITNormal = MyExtensions.Parametro(sSQLITNormal, "qtdpedido", (decimal)oItem.quantity);


                    iSeqItem += 1;
                }

                // A stop or suspend request leaves the loop early. Returning here writes nothing,
                // and Baixar_Vendas then does not commit the event.
                if (eCommerce.bTerminar || eCommerce.bSuspend)
                    return false;


                // Order freight adds shipping and additional together. dAcrescimoTotal stays zero,
                // so vlrtaxa is 0. Example: shipping 12, additional 3 and total 115 give vlrfrete
                // 15 and vlrorcamento 100.
                dFreteTotal = 0;
                dAcrescimoTotal = 0;
                dDescontoPedido = 0;
                if (oPed.values_amount.shipping.HasValue)
                    dFreteTotal += (decimal)oPed.values_amount.shipping.Value;
                if (oPed.values_amount.additional.HasValue)
                    dFreteTotal += (decimal)oPed.values_amount.additional.Value;
                if (oPed.values_amount.discount.HasValue)
                    dDescontoPedido = (decimal)oPed.values_amount.discount.Value;


                // The e-commerce item rows come first. The quote header, the sale header and the
                // quote items follow in this order, so the header tokens are replaced only in
                // these later templates.
                sSQLNormal = sSQLNormal + clsComandos.InsertOrcamento() + clsComandos.InserteCommerceVenda() + sSQLITNormal;

                sSQLNormal = MyExtensions.Parametro(sSQLNormal, "codcliente", sCodCliente);
                sSQLNormal = MyExtensions.Parametro(sSQLNormal, "nroecommerce", sOrderId);
                sSQLNormal = MyExtensions.Parametro(sSQLNormal, "stsecommerce", "D");
                sSQLNormal = MyExtensions.Parametro(sSQLNormal, "dtadown", "GETDATE()", true);
                sSQLNormal = MyExtensions.Parametro(sSQLNormal, "vlrvenda", (decimal)oPed.values_amount.total);
                sSQLNormal = MyExtensions.Parametro(sSQLNormal, "vlrtaxa", dAcrescimoTotal);
                sSQLNormal = MyExtensions.Parametro(sSQLNormal, "idepedidoremessa", "");
                sSQLNormal = MyExtensions.Parametro(sSQLNormal, "idepedido", oPed.code);
                sSQLNormal = MyExtensions.Parametro(sSQLNormal, "nrocontrole", "");
                sSQLNormal = MyExtensions.Parametro(sSQLNormal, "codatendente", oDadoseCommerce.VendedorPadrao);


                sSQLNormal = MyExtensions.Parametro(sSQLNormal, "vlritens", (decimal)oPed.values_amount.items);
                sSQLNormal = MyExtensions.Parametro(sSQLNormal, "vlrdescontos", Math.Round(dDescontoPedido, 2));

                sSQLNormal = MyExtensions.Parametro(sSQLNormal, "vlrfrete", (dFreteTotal + dAcrescimoTotal));

                sSQLNormal = MyExtensions.Parametro(sSQLNormal, "vlrorcamento", (decimal)oPed.values_amount.total - dFreteTotal);

                // This is a percentage only when a remainder was prorated. Otherwise it carries
                // the unspread remainder, which is zero or less.
                sSQLNormal = MyExtensions.Parametro(sSQLNormal, "perdesconto", Almevik.ProPublicas.Arredondar("V", 1, dDividir100, ""));


                // The delivery row is added only when BD_Cliente found a shipping address, and its
                // tokens are filled from oENT.
                if (oENT != null)
                {
                    sSQLNormal += clsComandos.InsertEntregas();
                    DTOEntrega.ParameterReplace(ref sSQLNormal, oENT);
                }

                // These tokens appear in every template, so they are replaced last, across the
                // whole batch.
                sSQLNormal = MyExtensions.Parametro(sSQLNormal, "codloja", ProPublicas.sCodLoja);
                sSQLNormal = MyExtensions.Parametro(sSQLNormal, "dtaorcamento", sData);
                sSQLNormal = MyExtensions.Parametro(sSQLNormal, "codecommerce", oDadoseCommerce.Codigo);


                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.CommandText = sSQLNormal;
                sRet = clsPublicas._oAdoLocal.GenericExecSqlNonQuery(clsPublicas._oComandoLocal);
            }
            catch (Exception err)
            {
                sRet = false;
                oeComm.onDisplayMessage("NAPP\n(BD.BD_Venda)\n" + err.Message, true);
            }


            return sRet;
        }


        /// <summary>
        /// Loads the local sales awaiting upload for this store and channel. Returns true whenever
        /// the read succeeds, including when it returns zero rows. drVendas stays null otherwise.
        /// </summary>
        private bool BD_VendasQuitadas(ref DataRowCollection drVendas)
        {
            bool sRet = false;
            drVendas = null;


            try
            {
                DataTable drVenda;
                Exception exError;
                string sSQL;
                sSQL = "";
                exError = null;


                sSQL += clsComandos.SelectVendasQuitadas();
                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.CommandText = sSQL;
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codloja", ProPublicas.sCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codecommerce", oDadoseCommerce.Codigo);

                drVenda = new DataTable();
                if (clsPublicas._oAdoLocal.GenericReadSql(ref drVenda, clsPublicas._oComandoLocal, "TB_VENDAS_ECOMMERCE", ref exError))
                {
                    if (drVenda != null && drVenda.Rows.Count > -1)
                    {
                        drVendas = drVenda.Rows;
                        sRet = true;
                    }
                }
            }
            catch (Exception err)
            {
                sRet = false;
                oeComm.onDisplayMessage("NAPP\n(BD.BD_VendasQuitadas)\n" + err.Message, true);
            }

            return sRet;
        }


        /// <summary>
        /// Sends one request to the NAPP API and returns its status code, status text and body.
        /// Code -1 means nothing was sent. An HTTP error comes back as its real status and body. A
        /// transport failure with no response comes back as 999998. Any other exception is shown
        /// and rethrown as "RA-Comunicar". sDadosEnvio is either the body or a tab- or
        /// semicolon-separated carrier of path values and body, depending on the operation.
        /// </summary>
        public RetornoHTTP.Rootobject Comunicar(enumNAPP_Funcoes enumFuncao, string sDadosEnvio)
        {
            StreamReader sr = null;


            RetornoHTTP.Rootobject BodyRetorno;

            BodyRetorno = new RetornoHTTP.Rootobject();
            BodyRetorno.RetornoCodigo = -1;
            BodyRetorno.RetornoMensagem = "Iniciando Comunicacao com Servidor";
            BodyRetorno.APIRestResult = "";

            try
            {
                // Both settings are process-wide ServicePointManager values, so they also affect
                // other requests made by this process afterwards.
                System.Net.ServicePointManager.Expect100Continue = false;
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;


                string sURL = oDadoseCommerce.URL;
                string sMetodo;
                sMetodo = clsEnum.ToDescriptionFromEnum((Enum)clsEnum.ToEnumFromString<enumNAPP_Metodos>(enumFuncao.ToString()));
                // The first space-separated word becomes the HTTP method and the second becomes
                // the relative path.
                string sMetodoP = Publicas.objSTR.RetString(sMetodo, " ", 1).Trim();
                sMetodo = Publicas.objSTR.RetString(sMetodo, " ", 2).Trim();


                switch (enumFuncao)
                {
                    case enumNAPP_Funcoes.CatalogoAtualizarLote:
                        sMetodo = sMetodo.Replace("{reset}", (File.Exists("NAPP.reset") ? "true" : "false"));
                        break;
                    // The payload is "orderId<TAB>json". The id fills the path and the JSON
                    // becomes the body. PedidosInvoice and PedidosTracking below use the same
                    // layout.
                    case enumNAPP_Funcoes.PedidosEntrega:
                        {
                            string sOrderId = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                            sMetodo = sMetodo.Replace("{orderId}", sOrderId);

                            sDadosEnvio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                            break;
                        }
                    // The payload is only the event count for the query string, so no body is
                    // sent.
                    case enumNAPP_Funcoes.PedidosEventos:
                        sMetodo = sMetodo.Replace("{qtdpedidos}", sDadosEnvio);
                        sDadosEnvio = "";
                        break;
                    case enumNAPP_Funcoes.PedidosId:
                        sMetodo = sMetodo.Replace("{id}", sDadosEnvio);
                        sDadosEnvio = "";
                        break;
                    case enumNAPP_Funcoes.PedidosInvoice:
                        {
                            string sOrderId = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                            sMetodo = sMetodo.Replace("{orderId}", sOrderId);

                            sDadosEnvio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                            break;
                        }
                    // Only the first tab field is kept and sent as the body, on a fixed path.
                    case enumNAPP_Funcoes.PedidosProntoParaManuseio:
                        {
                            sDadosEnvio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                            break;
                        }
                    case enumNAPP_Funcoes.PedidosTracking:
                        {
                            string sOrderId = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                            sMetodo = sMetodo.Replace("{orderId}", sOrderId);

                            sDadosEnvio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                            break;
                        }
                    // The payload is "offset;rows", and both values go into the query string.
                    case enumNAPP_Funcoes.Produto:
                        {
                            string sOffset = Publicas.objSTR.RetString(sDadosEnvio, ";", 1).Trim();
                            sMetodo = sMetodo.Replace("{offset}", sOffset);

                            sOffset = Publicas.objSTR.RetString(sDadosEnvio, ";", 2).Trim();
                            sMetodo = sMetodo.Replace("{rows}", sOffset);

                            sDadosEnvio = "";
                            break;
                        }
                    // The payload is "suffix<TAB>json". The suffix is appended to the absolute
                    // price path, that path becomes the base URL, and the relative part is
                    // emptied.
                    case enumNAPP_Funcoes.Preco:
                        {
                            string sOffset = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                            sMetodo += sOffset;
                            sURL = sMetodo.Replace("{nomedaconta}", oDadoseCommerce.Usuario);
                            sMetodo = "";

                            sDadosEnvio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                            break;

                        }
                    // These operations send the payload unchanged as the body, on their fixed
                    // path.
                    case enumNAPP_Funcoes.CatalogoAtualizar:
                    case enumNAPP_Funcoes.CatalogoReset:
                    case enumNAPP_Funcoes.GetToken:
                    case enumNAPP_Funcoes.PedidosAlterarStatus:
                        break;
                    // All other operations append the payload to the path as an id or query value
                    // and send no body. For example, ProdutoRefId requests offer/ean/ followed by
                    // the EAN.
                    default:
                        sMetodo += sDadosEnvio;
                        sDadosEnvio = "";
                        break;
                }


                // Uri(base, relative) resolves the path against the base. The base must end with
                // "/" (as the default URL does), or its last segment is replaced instead of
                // extended.
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t>> " + new System.Uri(new System.Uri(sURL), sMetodo).ToString());

                _apiNAPP = (HttpWebRequest)System.Net.WebRequest.Create(new System.Uri(new System.Uri(sURL), sMetodo));
                _apiNAPP.Timeout = ((40 * 1000));
                _apiNAPP.CookieContainer = new CookieContainer();
                _apiNAPP.Method = sMetodoP;

                // Every call except GetToken sends JSON headers and the configured
                // integration-token. GetToken sends no token.
                if (enumFuncao != enumNAPP_Funcoes.GetToken)
                {
                    _apiNAPP.Accept = "application/json";
                    var httpContent = new StringContent("{}", Encoding.UTF8, "application/json");
                    _apiNAPP.ContentType = "application/json; charset=utf-8";
                    _apiNAPP.Accept = "application/json";


                    _apiNAPP.Headers.Add("cache-control", "no-cache");
                    _apiNAPP.Headers.Add("integration-token", oDadoseCommerce.Token);
                }
                else
                {
                    _apiNAPP.Accept = "text/plain";
                    _apiNAPP.ContentType = "application/*+json";
                }


                // A body is written only when there is one left after the switch. ContentLength is
                // the UTF-8 byte count, which can exceed the character count for accented text.
                if (string.IsNullOrEmpty(sDadosEnvio) == false)
                {
                    eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t>> " + sDadosEnvio);
                    byte[] requestBytes = Encoding.UTF8.GetBytes(sDadosEnvio);
                    _apiNAPP.ContentLength = (long)requestBytes.Length;
                    using (Stream stRequest = _apiNAPP.GetRequestStream())
                    {
                        stRequest.Write(requestBytes, 0, requestBytes.Length);
                    }
                }


                // GetResponse throws WebException for error status codes, so this block sees only
                // successful responses such as 200 or 204.
                using (HttpWebResponse httpResponse = (HttpWebResponse)_apiNAPP.GetResponse())
                {
                    sr = new StreamReader(httpResponse.GetResponseStream(), Encoding.UTF8);

                    BodyRetorno.RetornoCodigo = (int)httpResponse.StatusCode;
                    BodyRetorno.RetornoMensagem = httpResponse.StatusDescription;
                    BodyRetorno.APIRestResult = sr.ReadToEnd();
                }

                // An empty body or the literal text null becomes "", which the callers test with
                // string.Empty.
                BodyRetorno.APIRestResult = ((BodyRetorno.APIRestResult == null) || (BodyRetorno.APIRestResult == string.Empty) || (BodyRetorno.APIRestResult == "null") ? "" : BodyRetorno.APIRestResult);
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t<< " + BodyRetorno.APIRestResult);
            }
            catch (WebException wex)
            {
                sr = null;
                HttpWebResponse resp = null;

                resp = (HttpWebResponse)wex.Response;

                if (resp != null)
                {
                    BodyRetorno.RetornoCodigo = (int)resp.StatusCode;
                    BodyRetorno.RetornoMensagem = resp.StatusDescription;

                    sr = new StreamReader(resp.GetResponseStream(), Encoding.UTF8);
                }

                if (sr != null)
                {
                    BodyRetorno.APIRestResult = sr.ReadToEnd();
                    // The error body is passed through eCommerce.UnicodeToString. The success path
                    // keeps the body as read.
                    BodyRetorno.APIRestResult = eCommerce.UnicodeToString(BodyRetorno.APIRestResult);
                }
                else
                {
                    BodyRetorno.RetornoCodigo = 999998;
                    BodyRetorno.RetornoMensagem = wex.Message;
                    BodyRetorno.APIRestResult = wex.Message;
                }

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + "NAPP (Comunicar-Web-Ex): " + "<< " + BodyRetorno.APIRestResult);

            }
            catch (Exception err)
            {

                BodyRetorno.RetornoCodigo = 999999;
                BodyRetorno.RetornoMensagem = err.Message;
                _sMensagem = "Comunicar: \n" + BodyRetorno.RetornoMensagem;

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + "clsNAPP.Comunicar");
                eCommerce._sbLog.AppendLine(" \t\t\t" + err.Message);
                oeComm.onDisplayMessage("NAPP (Comunicar-Ex): \n" + BodyRetorno.RetornoMensagem, true);
                throw new Exception("RA-Comunicar - " + "\n" + err.Message);
            }
            finally
            {
                if (sr != null)
                    sr.Close();
            }

            return BodyRetorno;
        }


        /// <summary>
        /// Only sets and returns true. Nothing is connected here.
        /// </summary>
        public bool IniciarWC(IWin32Window wTela, Auxiliar.TipoConexao tpConexao = Auxiliar.TipoConexao.ExGestaoBDLocal)
        {
            bool lRetorno = false;

            try
            {
                lRetorno = true;
            }
            catch (Exception err)
            {
                ReiniciarWC();

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + "clsNAPP.IniciarWC");
                eCommerce._sbLog.AppendLine(" \t\t\t" + err.Message);
                _sMensagem = "IniciarWC: \n" + err.Message;
                oeComm.onDisplayMessage("NAPP\n" + err.Message, true);
                throw new Exception("WC-IniciarWC - " + "\n" + err.Message);
            }

            return lRetorno;
        }


        /// <summary>
        /// Drops the last request so that no request object survives between runs.
        /// </summary>
        public void ReiniciarWC()
        {
            _apiNAPP = null;
        }


        /// <summary>
        /// Accepts a server certificate only when the TLS check reported no policy errors. The
        /// signature matches RemoteCertificateValidationCallback.
        /// </summary>
        public bool ValidateServerCertificate(object sender, X509Certificate certificate, X509Chain chain, SslPolicyErrors sslPolicyErrors)
        {
            return sslPolicyErrors == SslPolicyErrors.None;
        }


        /// <summary>
        /// Download pass. Reads up to ten feed events. A PAYMENT_APPROVED event has its order
        /// detail fetched, client and sale written, and the event committed only after the sale
        /// insert succeeds. INVOICED and SHIPMENT events are committed without any local write.
        /// Events with other statuses, and orders that fail, are left uncommitted. Exceptions are
        /// logged, shown and rethrown to Executar.
        /// </summary>
        private void Baixar_Vendas()
        {
            try
            {
                // Both defaults are compared with string.Empty, so a null value passes this check.
                if (oDadoseCommerce.VendedorPadrao == string.Empty)
                {
                    oeComm.onDisplayMessage("NAPP\n(Baixar_Vendas)\nVendedor Padrao nao Cadastrado", true);
                    return;
                }

                if (oDadoseCommerce.ContatoPadrao == string.Empty)
                {
                    oeComm.onDisplayMessage("NAPP-\n(Baixar_Vendas)\nContato Padrao nao Cadastrado", true);
                    return;
                }

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + "NAPP (Baixar_Vendas): Buscando Pedidos");
                oeComm.onDisplayMessage("NAPP-\nBuscando Pedidos...", false);


                List<NAPP_Pedidos_Retorno> lOrder;
                lOrder = null;
                NAPP_Pedido_Retorno oOrder;


                lOrder = this.JSONGetPedidos();

                if ((lOrder != null) && (lOrder.Count() > 0))
                {


                    DTOEntrega oENT = null;
                    foreach (NAPP_Pedidos_Retorno oItem in lOrder)
                    {
                        if (eCommerce.bTerminar || eCommerce.bSuspend)
                            break;
                        oeComm.onDisplayMessage("Pedido " + oItem.order_id, false);

                        oOrder = null;
                        // The order detail is fetched by order_id, but JSONPostPedidos commits by
                        // the event's id. The two identifiers are not interchangeable.
                        if (oItem.status == enumNAPP_OrderStatus.PAYMENT_APPROVED.ToString())
                        {
                            oOrder = this.JSONGetPedidoId(oItem.order_id.ToString());
                        }
                        else if ((oItem.status == enumNAPP_OrderStatus.INVOICED.ToString()) || (oItem.status == enumNAPP_OrderStatus.SHIPMENT.ToString()))
                        {
                            this.JSONPostPedidos(oItem.id);
                        }


                        // Checked again after the network call, so a stop request made during the
                        // fetch skips the database writes.
                        if (eCommerce.bTerminar || eCommerce.bSuspend)
                            break;

                        if ((oOrder != null) && (oOrder.items != null) && (oOrder.items.Count() > 0))
                        {
                            string sret;
                            sret = "";

                            sret = BD_Cliente(oOrder, ref oENT);


                            if (sret != "ERRO")
                            {
                                if (BD_Venda(oItem.order_id.ToString(), oOrder, sret, oENT))
                                {
                                    this.JSONPostPedidos(oItem.id);
                                }
                            }
                        }
                    }
                }

            }
            catch (Exception err)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + "NAPP (Baixar_Vendas)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + err.Message);
                oeComm.onDisplayMessage("NAPP" + "\n" + "(Baixar_Vendas)" + "\n" + err.Message, true);
                throw new Exception("NAPP" + "\n" + "(Baixar_Vendas)" + "\n" + err.Message);
            }
        }


        /// <summary>
        /// Stamps the current time as the dispatch time, posts the delivery to the API and, on
        /// success, records status "T" on the local tracking data. The receipt id is that time with
        /// its separators removed (yyyyMMddHHmmss). Returns the same object, or null when the post
        /// or the update fails or throws; exceptions are shown in a message box rather than
        /// rethrown.
        /// </summary>
        private eCommerce.DadosPedido Entrega(eCommerce.DadosPedido oDadosPedido)
        {
            bool lRet = false;
            try
            {
                oDadosPedido.DataDespacho = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss");
                bool lIntLocal = this.JSONPostPedidosEntrega(oDadosPedido);
                if (lIntLocal == true)
                {
                    oDadosPedido.StsTrack = "T";
                    clsPublicas._oComandoLocal.Parameters.Clear();
                    clsPublicas._oComandoLocal.CommandText = clsComandos.UpdateDadosRastreioEntrega();
                    clsPublicas._oComandoLocal.Parameters.AddWithValue("@codloja", ProPublicas.sCodLoja);
                    clsPublicas._oComandoLocal.Parameters.AddWithValue("@dtaorcamento", oDadosPedido.DtOrcamento);
                    clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroorcamento", oDadosPedido.NroOrcamento);
                    clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroecommerce", oDadosPedido.nroeCommerce);
                    clsPublicas._oComandoLocal.Parameters.AddWithValue("@idetransportadora", oDadosPedido.ideTransportadora);
                    clsPublicas._oComandoLocal.Parameters.AddWithValue("@codecommerce", oDadosPedido.codecommerce);
                    clsPublicas._oComandoLocal.Parameters.AddWithValue("@dsctransportadora", oDadosPedido.TransportadoraNome);
                    clsPublicas._oComandoLocal.Parameters.AddWithValue("@nrotrack", oDadosPedido.CodigoRastreio);
                    clsPublicas._oComandoLocal.Parameters.AddWithValue("@ststrack", oDadosPedido.StsTrack);
                    clsPublicas._oComandoLocal.Parameters.AddWithValue("@iderecibotracking", oDadosPedido.DataDespacho.Replace(":", "").Replace("-", "").Replace(" ", "").Trim());
                    lRet = clsPublicas.PutSQL(clsPublicas._oComandoLocal);
                }
            }
            catch (Exception err)
            {
                System.Windows.Forms.MessageBox.Show("Entrega: \n" + err.Message);
                oDadosPedido = null;
            }
            finally
            {
                if (lRet == false)
                    oDadosPedido = null;
            }
            return oDadosPedido;
        }


        /// <summary>
        /// Picks an invoice value from a sale row by code. "K": electronic key, then access key,
        /// else null. "N": invoice number, then control number, then coo, then nro_orcamento. "S":
        /// NF-e series, then CF-e series, then terminal code, else "1". Any other code returns
        /// null. A missing column makes the DataRow indexer throw ArgumentException.
        /// </summary>
        private string GetInvoiceNumberOrKey(string sFuncao, DataRow oVenda)
        {
            string sRet = null;


            switch (sFuncao)
            {
                case "K":
                    {
                        if ((oVenda["key_eletronica"] != System.DBNull.Value) && (oVenda["key_eletronica"].ToString().Trim() != string.Empty))
                        {
                            sRet = oVenda["key_eletronica"].ToString().Trim();
                        }
                        else if ((oVenda["key_acesso"] != System.DBNull.Value) && (oVenda["key_acesso"].ToString() != string.Empty))
                        {
                            sRet = oVenda["key_acesso"].ToString().Trim();
                        }
                        else
                        {
                            sRet = null;
                        }
                        break;
                    }
                case "N":
                    {
                        if ((oVenda["nro_nota"] != System.DBNull.Value) && (oVenda["nro_nota"].ToString().Trim() != string.Empty))
                        {
                            sRet = oVenda["nro_nota"].ToString().Trim();
                        }
                        else if ((oVenda["nro_controle"] != System.DBNull.Value) && (oVenda["nro_controle"].ToString() != string.Empty))
                        {
                            sRet = oVenda["nro_controle"].ToString().Trim();
                        }
                        else if ((oVenda["coo"] != System.DBNull.Value) && (oVenda["coo"].ToString() != string.Empty))
                        {
                            sRet = oVenda["coo"].ToString().Trim();
                        }
                        else
                            sRet = oVenda["nro_orcamento"].ToString().Trim();
                        break;
                    }
                case "S":
                    {
                        if ((oVenda["nro_serie_nfe"] != System.DBNull.Value) && (oVenda["nro_serie_nfe"].ToString().Trim() != string.Empty))
                        {
                            sRet = oVenda["nro_serie_nfe"].ToString().Trim();
                        }
                        else if ((oVenda["nro_serie_cfe"] != System.DBNull.Value) && (oVenda["nro_serie_cfe"].ToString() != string.Empty))
                        {
                            sRet = oVenda["nro_serie_cfe"].ToString().Trim();
                        }
                        else if ((oVenda["cod_terminal"] != System.DBNull.Value) && (oVenda["cod_terminal"].ToString() != string.Empty))
                        {
                            sRet = oVenda["cod_terminal"].ToString().Trim();
                        }
                        else
                            sRet = "1";
                        break;
                    }
            }


            return sRet;
        }


        /// <summary>
        /// Opens the tracking form modally with the order data. After OK it posts the tracking data
        /// and, on success, records status "E" on the same local record that Entrega updates.
        /// DataDespacho must be set, because both the post and the receipt id read it. Returns the
        /// object, or null when anything fails or the form is cancelled.
        /// </summary>
        private eCommerce.DadosPedido Rastreio(eCommerce.DadosPedido oDadosPedido)
        {
            bool lRet = false;
            try
            {
                clseCommerce.Forms.FormDadosRastreio frmRastreio = new clseCommerce.Forms.FormDadosRastreio();
                frmRastreio.oDadosPedido = oDadosPedido;

                if (frmRastreio.ShowDialog(this.oeComm.Tela) == System.Windows.Forms.DialogResult.OK)
                {
                    bool lIntLocal = this.JSONPostPedidosTracking(oDadosPedido);
                    if (lIntLocal == true)
                    {
                        oDadosPedido.StsTrack = "E";
                        clsPublicas._oComandoLocal.Parameters.Clear();
                        clsPublicas._oComandoLocal.CommandText = clsComandos.UpdateDadosRastreioEntrega();
                        clsPublicas._oComandoLocal.Parameters.AddWithValue("@codloja", ProPublicas.sCodLoja);
                        clsPublicas._oComandoLocal.Parameters.AddWithValue("@dtaorcamento", oDadosPedido.DtOrcamento);
                        clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroorcamento", oDadosPedido.NroOrcamento);
                        clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroecommerce", oDadosPedido.nroeCommerce);
                        clsPublicas._oComandoLocal.Parameters.AddWithValue("@idetransportadora", oDadosPedido.ideTransportadora);
                        clsPublicas._oComandoLocal.Parameters.AddWithValue("@codecommerce", oDadosPedido.codecommerce);
                        clsPublicas._oComandoLocal.Parameters.AddWithValue("@dsctransportadora", oDadosPedido.TransportadoraNome);
                        clsPublicas._oComandoLocal.Parameters.AddWithValue("@nrotrack", oDadosPedido.CodigoRastreio);
                        clsPublicas._oComandoLocal.Parameters.AddWithValue("@ststrack", oDadosPedido.StsTrack);
                        clsPublicas._oComandoLocal.Parameters.AddWithValue("@iderecibotracking", oDadosPedido.DataDespacho.Replace(":", "").Replace("-", "").Replace(" ", "").Trim());
                        lRet = clsPublicas.PutSQL(clsPublicas._oComandoLocal);
                    }
                }
            }
            catch (Exception err)
            {
                System.Windows.Forms.MessageBox.Show("Rastreio: \n" + err.Message);
                oDadosPedido = null;
            }
            finally
            {
                if (lRet == false)
                    oDadosPedido = null;
            }
            return oDadosPedido;
        }


        /// <summary>
        /// Spreads a discount over the order items in proportion to each item's total. Each share
        /// is the remaining discount times the item total over the remaining base, so rounding
        /// drift moves toward later items. Example: 10 over a base of 200 with items of 50 and 150
        /// gives 2.50, then 7.50 over the remaining 150, which is 7.50. The list is created only
        /// for a positive amount, so callers must pass one. BD_Venda does.
        /// </summary>
        private void RatearDesconto(NAPP_Pedido_Retorno oPed, decimal dDescTotal, ref List<eCommerce.DadosProdutos> oDadosProdutos)
        {
            decimal dDivTotal;
            decimal dTotalRateado;
            decimal dValorRateado;
            decimal dDescontoItem;
            decimal dValorTotalTropa;


            dValorTotalTropa = 0;
            dTotalRateado = 0;
            if (dDescTotal > 0)
                dDescTotal = Math.Round(dDescTotal, 2);


            if (dDescTotal > 0)
            {
                oDadosProdutos = new List<eCommerce.DadosProdutos>();


                // The base is the order's items value from the API, not a sum of the items kept
                // here, so skipped items still count in the denominator.
                dDivTotal = (decimal)oPed.values_amount.items;
                dValorRateado = dDescTotal;
                int iIdx;
                iIdx = -1;
                string sCodProduto;
                foreach (Item oItem in oPed.items)
                {
                    iIdx += 1;

                    if (dValorRateado <= 0 || dDivTotal <= 0 || eCommerce.bTerminar || eCommerce.bSuspend)
                        break;


                    sCodProduto = "";
                    if (oItem.sku != null)
                    {
                        sCodProduto = (oItem.sku.ean ?? "").Trim();
                        if (sCodProduto == "")
                            sCodProduto = (oItem.sku.sku ?? "").Trim();
                    }

                    if (sCodProduto == "")
                        sCodProduto = (oItem.external_ean ?? "").Trim();
                    if (sCodProduto == "")
                        continue;


                    // This filter checks only quantity and amounts, not unit or total, so it is
                    // looser than the one BD_Venda applies to the same items.
                    if ((oItem.quantity <= 0) || (oItem.values_amount == null))
                        continue;

                    dValorTotalTropa = (decimal)oItem.values_amount.total;

                    dDescontoItem = dValorTotalTropa * dValorRateado / dDivTotal;
                    dDescontoItem = Math.Round(dDescontoItem, 2);


                    // A share can never reach the item total. It is capped one cent below, and the
                    // base is then reduced by the capped share rather than by the item total.
                    if (dDescontoItem >= dValorTotalTropa)
                    {
                        dDescontoItem = (dValorTotalTropa - (decimal)0.01);
                        dValorTotalTropa = dDescontoItem;
                    }

                    dValorRateado -= dDescontoItem;
                    dDivTotal -= dValorTotalTropa;
                    dTotalRateado += dDescontoItem;


                    // index records the position in oPed.items, counting skipped items, while
                    // BD_Venda matches entries by sku.
                    oDadosProdutos.Add(new eCommerce.DadosProdutos()
                    {
                        sku = sCodProduto.Trim() ?? "",
                        index = iIdx,
                        vProdTotal = (decimal)oItem.values_amount.total,
                        dPerDescontoRateado = ((dDescontoItem / (decimal)oItem.values_amount.total) * 100),
                        dValorDescontoRateado = dDescontoItem
                    });
                }
            }
            dTotalRateado = Math.Round(dTotalRateado, 2);
            // Any rounding difference between the assigned shares and the target is added whole to
            // the first entry that can absorb it and still stay below its item total.
            if ((dTotalRateado - dDescTotal) != 0)
            {
                dValorRateado = dDescTotal - dTotalRateado;
                for (int ix = 0; ix <= oDadosProdutos.Count() - 1; ix++)
                {
                    if (((oDadosProdutos[ix].vProdTotal - (oDadosProdutos[ix].dValorDescontoRateado + dValorRateado)) > 0))
                    {
                        oDadosProdutos[ix].dValorDescontoRateado += dValorRateado;
                        oDadosProdutos[ix].dPerDescontoRateado = (oDadosProdutos[ix].dValorDescontoRateado / oDadosProdutos[ix].vProdTotal * 100);
                        dTotalRateado += dValorRateado;
                        break;
                    }
                }
            }
        }


        /// <summary>
        /// Returns the last iLen characters, or the whole string when it is shorter. Example:
        /// "abcdef" with 3 gives "def". A null string throws.
        /// </summary>
        private string RightStr(string sStr, int iLen)
        {
            string sChar = sStr;
            if (sStr.Length > iLen)
            {
                sChar = sStr.Substring(sStr.Length - iLen);
            }
            return sChar;
        }


        /// <summary>
        /// Upload pass. For each paid sale it posts the invoice and, only after a 204, stores
        /// status "Q" with a timestamp receipt. A sale whose post fails keeps its previous status.
        /// An exception from any post ends the loop and is rethrown to Executar.
        /// </summary>
        private void Subir_VendasStatus()
        {
            DataRowCollection drVendas = null;

            try
            {
                if (this.BD_VendasQuitadas(ref drVendas))
                {
                    string sReciboEntrega;
                    foreach (DataRow oVenda in drVendas)
                    {
                        if (eCommerce.bTerminar || eCommerce.bSuspend)
                            break;

                        oeComm.onDisplayMessage("NAPP" + "\n" + "Atualizando Pedidos Fechado: " + oVenda["nro_ecommerce"].ToString(), false);


                        sReciboEntrega = "";
                        if (this.JSONPostPedidosInvoice(oVenda))
                        {
                            sReciboEntrega = Auxiliares.Publicas.objDATA.TimeStamp(1);
                            this.BD_AlteraStatuseCommerce("Q", oVenda, sReciboEntrega);
                        }
                    }
                }
            }
            catch (Exception err)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + "NAPP (Subir_VendasStatus)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + err.Message);
                oeComm.onDisplayMessage("NAPP" + "\n" + "(Subir_VendasStatus)" + "\n" + err.Message, true);

                throw new Exception("NAPP" + "\n" + "(Subir_VendasStatus)" + "\n" + err.Message);
            }
        }


        /// <summary>
        /// Strips brackets, dots, dashes, spaces and the +55 prefix, then keeps at most 15
        /// characters. Example: "(12) 3456-7890" becomes "1234567890". Null or empty input is left
        /// unchanged.
        /// </summary>
        private void VerificarCelular(ref string sNroCelular)
        {
            if (string.IsNullOrEmpty(sNroCelular) == false)
            {
                sNroCelular = sNroCelular.Replace(")", "").Replace("(", "").Replace(".", "").Replace("-", "").Replace(" ", "").Trim();
                if (sNroCelular.IndexOf("+55") > -1)
                {
                    sNroCelular = sNroCelular.Replace("+55", "").Trim();
                }
                sNroCelular = sNroCelular.PadRight(20).Substring(0, 15).Trim();
            }
        }


        /// <summary>
        /// After the same cleanup, a number that still contains "+" is only cut to 15 characters.
        /// Otherwise a leading zero is dropped, and numbers of 10 or more digits have their first
        /// two digits moved into sNroDDD. Example: "012 3456-7890" gives DDD "12" and phone
        /// "34567890". Numbers of three characters or fewer clear both values.
        /// </summary>
        private void VerificarFoneFixo(ref string sNroDDD, ref string sNroFone)
        {
            if (string.IsNullOrEmpty(sNroFone) == false)
            {

                sNroFone = sNroFone.Replace(")", "").Replace("(", "").Replace(".", "").Replace("-", "").Replace(" ", "").Trim();
                if (sNroFone.IndexOf("+55") > -1)
                {
                    sNroFone = sNroFone.Replace("+55", "").Trim();
                }
                if (sNroFone.IndexOf("+") > -1)
                {
                    sNroFone = sNroFone.PadRight(20).Substring(0, 15).Trim();
                }
                else
                {
                    if (sNroFone.Length > 3)
                    {
                        if (sNroFone.Substring(0, 1) == "0")
                        {
                            sNroFone = sNroFone.Substring(1);
                        }
                        if (sNroFone.Length >= 10)
                        {
                            sNroDDD = sNroFone.Substring(0, 2); ;
                            sNroFone = sNroFone.Substring(2);
                        }
                        else
                        {
                            sNroDDD = "";
                        }
                        sNroFone = RightStr(sNroFone, 15).Trim();
                    }
                    else
                    {
                        sNroFone = "";
                        sNroDDD = "";
                    }
                }
            }
        }


        /// <summary>
        /// Tries to read an error body as FAPP_Erro_Ex and, when that yields no errors, as
        /// Error_Msg_Retorno. Parse exceptions are logged and shown, not thrown. Empty bodies and
        /// null are skipped.
        /// </summary>
        private void VerificarRetornoAPI(RetornoHTTP.Rootobject oRet)
        {
            if (oRet == null)
                return;

            try
            {
                if ((oRet.APIRestResult != string.Empty))
                {
                    object oRetAux;
                    oRetAux = this.oJSONAux.GerarJSonToClass<clseCommerce.Classes.JSON.FAPP_Erro_Ex>(oRet.APIRestResult);

                    if (oRetAux == null || (oRetAux as clseCommerce.Classes.JSON.FAPP_Erro_Ex).errors == null || (oRetAux as clseCommerce.Classes.JSON.FAPP_Erro_Ex).errors.Count() <= 0)
                        oRetAux = this.oJSONAux.GerarJSonToClass<clseCommerce.Classes.JSON.Error_Msg_Retorno.Rootobject>(oRet.APIRestResult);
                }
            }
            catch (Exception err)
            {
                eCommerce._sbLog.AppendLine(" \t\t\t" + err.Message);
                oeComm.onDisplayMessage("NAPP" + "\n" + "(VerificarRetornoAPI)" + "\n" + err.Message, true);
            }
        }


        /// <summary>
        /// Fetches up to ten feed events and returns them as a list, or null when the status is not
        /// 200, the body is empty or the parse fails. Every non-empty body is appended to a daily
        /// NAPP_PEDIDOS_ file in the working directory. Exceptions are shown and rethrown.
        /// </summary>
        private List<NAPP_Pedidos_Retorno> JSONGetPedidos()
        {
            RetornoHTTP.Rootobject oret;
            List<NAPP_Pedidos_Retorno> oRetAux = null;

            try
            {
                oret = new RetornoHTTP.Rootobject();

                bool lInvalido = false;


                oret = this.Comunicar(clsNAPP.enumNAPP_Funcoes.PedidosEventos, "10");


                if (oret != null)
                {
                    string sDebug;
                    sDebug = "N";
                    // When the Debug value read from online.ini in the current directory is "S"
                    // and NAPP_getpedidos.txt exists, that file's text replaces the API response
                    // and is treated as a 200.
                    Publicas.objINI.VarInis("Debug",
                            "OBDALIN eCommerce NAPP",
                            ref sDebug,
                            System.IO.Path.Combine(Environment.CurrentDirectory, "online.ini"),
                            "R"
                    );
                    if ((sDebug == "S") && (System.IO.File.Exists("NAPP_getpedidos.txt")))
                    {
                        oret.RetornoCodigo = 200;
                        oret.APIRestResult = System.IO.File.ReadAllText("NAPP_getpedidos.txt");
                    }

                    if (oret.RetornoCodigo == 200)
                    {
                        if (oret.APIRestResult != string.Empty)
                        {
                            System.IO.File.AppendAllText("NAPP_PEDIDOS_" + Publicas.objDATA.DToS(DateTime.Now) + ".TXT", oret.APIRestResult + "\n\n");

                            oRetAux = this.oJSONAux.GerarJSonToClass<List<NAPP_Pedidos_Retorno>>(oret.APIRestResult);
                            if (oRetAux == null)
                                lInvalido = true;
                        }
                        else
                        {
                            lInvalido = true;
                        }
                    }
                    else
                    {
                        lInvalido = true;
                    }


                    if (lInvalido == true)
                    {
                        this.VerificarRetornoAPI(oret);
                    }
                }
            }
            catch (Exception err)
            {
                oRetAux = null;
                eCommerce._sbLog.AppendLine(" \t\t\t" + err.Message);
                oeComm.onDisplayMessage("NAPP" + "\n" + "(JSONGetPedidos)" + "\n" + err.Message, true);

                throw new Exception("NAPP" + "\n" + "(JSONGetPedidos)" + "\n" + err.Message);
            }
            return oRetAux;
        }


        /// <summary>
        /// Fetches one order's detail by id, with the same debug substitution (from
        /// NAPP_getpedidoid.txt), the daily NAPP_PEDIDOID_ log and the same null-on-failure and
        /// rethrow rules as JSONGetPedidos.
        /// </summary>
        private NAPP_Pedido_Retorno JSONGetPedidoId(string OrderId)
        {
            RetornoHTTP.Rootobject oret;
            NAPP_Pedido_Retorno oRetAux = null;

            try
            {
                oret = new RetornoHTTP.Rootobject();

                bool lInvalido = false;



                oret = this.Comunicar(clsNAPP.enumNAPP_Funcoes.PedidosId, OrderId);

                if (oret != null)
                {
                    string sDebug;
                    sDebug = "N";
                    Publicas.objINI.VarInis("Debug",
                            "OBDALIN eCommerce NAPP",
                            ref sDebug,
                            System.IO.Path.Combine(Environment.CurrentDirectory, "online.ini"),
                            "R"
                    );
                    if ((sDebug == "S") && (System.IO.File.Exists("NAPP_getpedidoid.txt")))
                    {
                        oret.RetornoCodigo = 200;
                        oret.APIRestResult = System.IO.File.ReadAllText("NAPP_getpedidoid.txt");
                    }

                    if (oret.RetornoCodigo == 200)
                    {
                        if (oret.APIRestResult != string.Empty)
                        {
                            System.IO.File.AppendAllText("NAPP_PEDIDOID_" + Publicas.objDATA.DToS(DateTime.Now) + ".TXT", oret.APIRestResult + "\n\n");

                            oRetAux = this.oJSONAux.GerarJSonToClass<NAPP_Pedido_Retorno>(oret.APIRestResult);
                            lInvalido = (oRetAux == null);


                            if ((lInvalido == false) && (sDebug == "S") && (System.IO.File.Exists("NAPP_getpedidos.txt")))
                            {

                            }
                        }
                        else
                        {
                            lInvalido = true;
                        }
                    }
                    else
                    {
                        lInvalido = true;
                    }


                    if (lInvalido == true)
                    {
                        this.VerificarRetornoAPI(oret);
                    }
                }
            }
            catch (Exception err)
            {
                oRetAux = null;
                eCommerce._sbLog.AppendLine(" \t\t\t" + err.Message);
                oeComm.onDisplayMessage("NAPP" + "\n" + "(JSONGetPedidoId)" + "\n" + err.Message, true);
                throw new Exception("NAPP" + "\n" + "(JSONGetPedidoId)" + "\n" + err.Message);
            }
            return oRetAux;
        }


        /// <summary>
        /// Commits one feed event. The id is sent as a one-element JSON array to
        /// orders/feed/commit. Only a 204 reply counts as success; any other status runs
        /// VerificarRetornoAPI and returns false.
        /// </summary>
        private bool JSONPostPedidos(int iId)
        {


            List<NAPP_Pedido_Commit> Obj;
            RetornoHTTP.Rootobject oret;

            bool sRet = false;

            try
            {
                Obj = new List<NAPP_Pedido_Commit>();

                oret = new RetornoHTTP.Rootobject();

                bool lInvalido = false;
                Obj.Add(new NAPP_Pedido_Commit() { id = iId });
                string sCadastro;
                sCadastro = oJSONAux.GerarClassToJSON(Obj);


                if (string.IsNullOrEmpty(sCadastro) == false)
                {


                    oret = this.Comunicar(clsNAPP.enumNAPP_Funcoes.PedidosAlterarStatus, sCadastro);

                    if (oret != null)
                    {
                        if (oret.RetornoCodigo == 204)
                        {
                            sRet = true;
                        }
                        else
                        {
                            lInvalido = true;
                        }

                        if (lInvalido == true)
                        {
                            this.VerificarRetornoAPI(oret);
                        }
                    }
                }
                else
                {
                    oeComm.onDisplayMessage("NAPP" + "\n" + "(JSONPostPedidos)" + "\n" + "ER-GerarJSON (Pedido-ID: " + iId.ToString() + ")", true);
                }
            }
            catch (Exception err)
            {
                sRet = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + err.Message);
                oeComm.onDisplayMessage("NAPP" + "\n" + "(JSONPostPedidos)" + "\n" + err.Message, true);
                throw new Exception("NAPP" + "\n" + "(JSONPostPedidos)" + "\n" + err.Message);
            }
            return sRet;
        }


        /// <summary>
        /// Posts the delivery date for one order, using the "orderId&lt;TAB&gt;json" payload that
        /// Comunicar expects. Success means a 204. An empty 204 body still calls
        /// VerificarRetornoAPI, which does nothing for an empty body. Exceptions are rethrown, and
        /// Entrega catches them.
        /// </summary>
        private bool JSONPostPedidosEntrega(eCommerce.DadosPedido oDadosPedido)
        {


            NAPP_Entrega Obj;
            RetornoHTTP.Rootobject oret;

            bool sRet = false;

            try
            {
                Obj = new NAPP_Entrega();

                oret = new RetornoHTTP.Rootobject();

                bool lInvalido = false;

                Obj.delivery_date = oDadosPedido.DataDespacho;
                string sCadastro;
                sCadastro = oJSONAux.GerarClassToJSON(Obj);


                if (string.IsNullOrEmpty(sCadastro) == false)
                {
                    oret = this.Comunicar(clsNAPP.enumNAPP_Funcoes.PedidosEntrega, oDadosPedido.nroeCommerce + "\t" + sCadastro);

                    if (oret != null)
                    {
                        if (oret.RetornoCodigo == 204)
                        {
                            sRet = true;

                            if (oret.APIRestResult == string.Empty)
                            {
                                lInvalido = true;
                            }
                        }
                        else
                        {
                            int iRC;
                            iRC = oret.RetornoCodigo;

                            lInvalido = true;
                        }

                        if (lInvalido == true)
                        {
                            this.VerificarRetornoAPI(oret);
                        }
                    }
                }
                else
                {
                    oeComm.onDisplayMessage("NAPP" + "\n" + "(JSONPostPedidosEntrega)" + "\n" + "ER-GerarJSON (Pedido-ID: " + oDadosPedido.nroeCommerce + ")", true);
                }
            }
            catch (Exception err)
            {
                sRet = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + err.Message);
                oeComm.onDisplayMessage("NAPP" + "\n" + "(JSONPostPedidosEntrega)" + "\n" + err.Message, true);
                throw new Exception("NAPP" + "\n" + "(JSONPostPedidosEntrega)" + "\n" + err.Message);
            }
            return sRet;
        }


        /// <summary>
        /// Posts invoice number, key and series for one local sale. pdf and xml are always sent as
        /// null. Success means a 204 from the invoice endpoint.
        /// </summary>
        private bool JSONPostPedidosInvoice(DataRow oVenda)
        {


            NAPP_Fatura Obj;
            RetornoHTTP.Rootobject oret;

            bool sRet = false;

            try
            {
                Obj = new NAPP_Fatura();

                oret = new RetornoHTTP.Rootobject();

                bool lInvalido = false;

                Obj.number = GetInvoiceNumberOrKey("N", oVenda);
                Obj.key = GetInvoiceNumberOrKey("K", oVenda);
                Obj.serie = GetInvoiceNumberOrKey("S", oVenda);
                Obj.pdf = null;
                Obj.xml = null;
                // The series is normalised through Int16, so "001" becomes "1". A non-numeric
                // value or one above 32767 throws, and the rethrow ends the whole upload loop.
                if ((Obj.serie ?? "").Trim() != "")
                {
                    Obj.serie = Convert.ToInt16(Obj.serie).ToString();
                }
                string sCadastro;
                sCadastro = oJSONAux.GerarClassToJSON(Obj);


                if (string.IsNullOrEmpty(sCadastro) == false)
                {
                    oret = this.Comunicar(clsNAPP.enumNAPP_Funcoes.PedidosInvoice, oVenda["nro_ecommerce"].ToString() + "\t" + sCadastro);

                    if (oret != null)
                    {
                        if (oret.RetornoCodigo == 204)
                        {
                            sRet = true;

                            if (oret.APIRestResult == string.Empty)
                            {
                                lInvalido = true;
                            }
                        }
                        else
                        {
                            int iRC;
                            iRC = oret.RetornoCodigo;

                            lInvalido = true;
                        }

                        if (lInvalido == true)
                        {
                            this.VerificarRetornoAPI(oret);
                        }
                    }
                }
                else
                {
                    oeComm.onDisplayMessage("NAPP" + "\n" + "(JSONPostPedidosInvoice)" + "\n" + "ER-GerarJSON (Pedido-ID: " + oVenda["nro_ecommerce"].ToString() + ")", true);
                }
            }
            catch (Exception err)
            {
                sRet = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + err.Message);
                oeComm.onDisplayMessage("NAPP" + "\n" + "(JSONPostPedidosInvoice)" + "\n" + err.Message, true);
                throw new Exception("NAPP" + "\n" + "(JSONPostPedidosInvoice)" + "\n" + err.Message);
            }
            return sRet;
        }


        /// <summary>
        /// Posts carrier, dispatch date, tracking code and tracking URL for one order. DataDespacho
        /// is parsed with SToDT and re-emitted as yyyy-MM-dd HH:mm:ss. Success means a 204.
        /// </summary>
        private bool JSONPostPedidosTracking(eCommerce.DadosPedido oDadosPedido)
        {


            NAPP_Rastreio Obj;
            RetornoHTTP.Rootobject oret;

            bool sRet = false;

            try
            {
                Obj = new NAPP_Rastreio();

                oret = new RetornoHTTP.Rootobject();

                bool lInvalido = false;

                Obj.carrier = oDadosPedido.TransportadoraNome;
                Obj.dispatch_date = Publicas.objDATA.SToDT(oDadosPedido.DataDespacho).ToString("yyyy-MM-dd HH:mm:ss");
                Obj.tracking_code = oDadosPedido.CodigoRastreio;
                Obj.tracking_url = oDadosPedido.TransportadoraURL;

                string sCadastro;
                sCadastro = oJSONAux.GerarClassToJSON(Obj);


                if (string.IsNullOrEmpty(sCadastro) == false)
                {
                    oret = this.Comunicar(clsNAPP.enumNAPP_Funcoes.PedidosTracking, oDadosPedido.nroeCommerce + "\t" + sCadastro);

                    if (oret != null)
                    {
                        if (oret.RetornoCodigo == 204)
                        {
                            sRet = true;

                            if (oret.APIRestResult == string.Empty)
                            {
                                lInvalido = true;
                            }
                        }
                        else
                        {
                            int iRC;
                            iRC = oret.RetornoCodigo;

                            lInvalido = true;
                        }

                        if (lInvalido == true)
                        {
                            this.VerificarRetornoAPI(oret);
                        }
                    }
                }
                else
                {
                    oeComm.onDisplayMessage("NAPP" + "\n" + "(JSONPostPedidosTracking)" + "\n" + "ER-GerarJSON (Pedido-ID: " + oDadosPedido.nroeCommerce + ")", true);
                }
            }
            catch (Exception err)
            {
                sRet = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + err.Message);
                oeComm.onDisplayMessage("NAPP" + "\n" + "(JSONPostPedidosTracking)" + "\n" + err.Message, true);
                throw new Exception("NAPP" + "\n" + "(JSONPostPedidosTracking)" + "\n" + err.Message);
            }
            return sRet;
        }

        /// <summary>
        /// Reads or writes the channel settings for this store through ProPublicas.Configuracao, in
        /// the direction given by sGravarLer. The three switches travel as "S"/"N" and are turned
        /// back into booleans after each call. The token is masked in the log.
        /// </summary>
        public static void DadosConfiguracao(IWin32Window wTela, eCommerce.eCommerceAtivos oAtivos, Auxiliar.TipoConexao tpConexao, string sGravarLer)
        {
            try
            {
                string sInt;
                string sRotulo;
                string sDados;

                sInt = Auxiliares.Publicas.enumeCommerce.NAPP.ToString();
                sRotulo = Auxiliares.Publicas.EnumDescription(Auxiliares.Publicas.enumeCommerce.NAPP);

                sDados = "";

                ProPublicas.Configuracao(wTela, sInt, "URL", ref oAtivos.URL, ProPublicas.ConfiguracaoEnum.Usuario_Local, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sInt, "TOKEN", ref oAtivos.Token, ProPublicas.ConfiguracaoEnum.Usuario_Local, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sInt, "Vendedor Padrao", ref oAtivos.VendedorPadrao, ProPublicas.ConfiguracaoEnum.Usuario_Local, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sInt, "CONTATO PADRAO", ref oAtivos.ContatoPadrao, ProPublicas.ConfiguracaoEnum.Usuario_Local, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);


                sDados = oAtivos.Preco == true ? "S" : "N";
                ProPublicas.Configuracao(wTela, sInt, "Preco", ref sDados, ProPublicas.ConfiguracaoEnum.Usuario_Local, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                oAtivos.Preco = (sDados == "S");

                sDados = oAtivos.Estoque == true ? "S" : "N";
                ProPublicas.Configuracao(wTela, sInt, "Estoque", ref sDados, ProPublicas.ConfiguracaoEnum.Usuario_Local, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                oAtivos.Estoque = (sDados == "S");

                sDados = oAtivos.Venda == true ? "S" : "N";
                ProPublicas.Configuracao(wTela, sInt, "Venda", ref sDados, ProPublicas.ConfiguracaoEnum.Usuario_Local, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                oAtivos.Venda = (sDados == "S");

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss"));
                eCommerce._sbLog.AppendLine(" \t\t\t" + "URL           : " + oAtivos.URL);
                eCommerce._sbLog.AppendLine(" \t\t\t" + "TOKEN         : " + (string.IsNullOrEmpty(oAtivos.Token) ? "" : "********"));
                eCommerce._sbLog.AppendLine(" \t\t\t" + "VEN PADRAO    : " + oAtivos.VendedorPadrao);
                eCommerce._sbLog.AppendLine(" \t\t\t" + "CTO PADRAO    : " + oAtivos.ContatoPadrao);
                eCommerce._sbLog.AppendLine(" \t\t\t" + "PRECO         : " + oAtivos.Preco.ToString());
                eCommerce._sbLog.AppendLine(" \t\t\t" + "ESTOQUE       : " + oAtivos.Estoque.ToString());
                eCommerce._sbLog.AppendLine(" \t\t\t" + "VENDA         : " + oAtivos.Venda.ToString());
            }
            catch (Exception err)
            {

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + "clsNAPP.DadosConfiguracao");
                eCommerce._sbLog.AppendLine(" \t\t\t" + err.Message);
                throw new Exception("clsNAPP.DadosConfiguracao: " + err.Message);
            }
        }

        /// <summary>
        /// Resets all settings to the defaults. Only sale import (Venda) is switched on.
        /// </summary>
        public static void DefaultDadosConfiguracao(eCommerce.eCommerceAtivos oAtivos)
        {
            oAtivos.URL = "https://api-pub-hub.nappsolutions.io/v2/";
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
            oAtivos.ContatoPadrao = "";
            oAtivos.Preco = false;
            oAtivos.Estoque = false;
            oAtivos.Venda = true;
            oAtivos.Correio = false;
            oAtivos.oDadosCorreio = null;


            // When either of two source files exists two directories above the working directory,
            // the URL, token and default seller are replaced with alternate values.
            if (System.IO.File.Exists("..\\..\\FormEvteVik.vb") || System.IO.File.Exists("..\\..\\Form1.cs"))
            {
                oAtivos.URL = "https://stg-api-pub-hub.nappsolutions.io/v2/";
                oAtivos.Token = "<NAPP_STAGING_TOKEN>";
                oAtivos.VendedorPadrao = "22";
            }
        }


        /// <summary>
        /// Runs one pass in the direction given by psIntegracao: "U" uploads sale status and "D"
        /// downloads orders. "D" also needs the cloud connection for client records. Both passes
        /// need a store code and the Venda switch. Errors are shown and not rethrown. Both
        /// connections and the request are released in every case.
        /// </summary>
        public void Executar(string psIntegracao)
        {
            try
            {
                if (clsPublicas.ConectarBancoDados(oeComm, Auxiliar.TipoConexao.ExGestaoBDLocal))
                {
                    if (ProPublicas.sCodLoja == "")
                    {
                        oeComm.onDisplayMessage("NAPP" + "\n" + "(Executar)" + "\n" + "Contrato não Informado !", true);
                        return;
                    }


                    if (psIntegracao == "U")
                    {
                        if (this.oDadoseCommerce.Venda)
                        {
                            if ((!eCommerce.bTerminar) && (!eCommerce.bSuspend))
                                this.Subir_VendasStatus();
                        }
                    }
                    else if (psIntegracao == "D")
                    {
                        if (clsPublicas.ConectarBancoDados(oeComm, Auxiliar.TipoConexao.ExGestaoBDNuvem))
                        {
                            if (this.oDadoseCommerce.Venda)
                            {
                                if ((!eCommerce.bTerminar) && (!eCommerce.bSuspend))
                                    this.Baixar_Vendas();
                            }
                        }
                    }
                }
            }
            catch (Exception err)
            {
                _sMensagem = "Executar: \n" + err.Message;
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + "clsNAPP.Executar");
                eCommerce._sbLog.AppendLine(" \t\t\t" + err.Message);
                oeComm.onDisplayMessage("NAPP" + "\n" + err.Message, true);
            }
            finally
            {
                clsPublicas.DesconectarBancoDados(Auxiliar.TipoConexao.ExGestaoBDLocal);
                clsPublicas.DesconectarBancoDados(Auxiliar.TipoConexao.ExGestaoBDNuvem);
                this.ReiniciarWC();
            }
        }


        /// <summary>
        /// Runs one order action for a form: "0" for tracking, "1" for delivery. oParam must be
        /// exactly eCommerce.DadosPedido, because subclasses fail the GetType test. A null oParam
        /// throws and is rethrown. Returns the updated order, or null.
        /// </summary>
        public object ExecutarFuncao(string psIntegracao, object oParam)
        {
            object oRetorno = null;
            try
            {
                if (psIntegracao == "0")
                {
                    if (oParam.GetType() == typeof(eCommerce.DadosPedido))
                    {
                        oRetorno = this.Rastreio(oParam as eCommerce.DadosPedido);
                    }
                }
                else if (psIntegracao == "1")
                {
                    if (oParam.GetType() == typeof(eCommerce.DadosPedido))
                    {
                        oRetorno = this.Entrega(oParam as eCommerce.DadosPedido);
                    }
                }
            }
            catch (Exception)
            {
                oRetorno = null;

                throw;
            }
            finally
            {
                this.ReiniciarWC();
            }
            return oRetorno;
        }


        /// <summary>
        /// Opens the local database and shows the tracking and delivery form modally. Errors are
        /// shown in a message box. The finally block closes whichever connection oeComm.ConectarEm
        /// names.
        /// </summary>
        public void FuncaoAdministrativa(enumNAPP_ADM enumFuncao, eCommerce.eCommerceAtivos oAtivo)
        {
            try
            {
                if (clsPublicas.ConectarBancoDados(this.oeComm, Auxiliar.TipoConexao.ExGestaoBDLocal))
                {
                    if (ProPublicas.sCodLoja == "")
                    {
                        oeComm.onDisplayMessage("NAPP" + "\n" + "(Executar)" + "\n" + "Contrato não Informado !", true);
                        return;
                    }




                    if (enumFuncao == enumNAPP_ADM.RastreioEntrega)
                    {
                        Forms.FormRastreioEntrega frmRE = new Forms.FormRastreioEntrega();
                        frmRE.oAtivo = oAtivo;
                        frmRE.oeCommerce = this.oeComm;
                        frmRE.ShowDialog(this.oeComm.Tela);
                    }
                }
                else
                {
                    MessageBox.Show(this.oeComm.Tela, "FuncaoAdministrativa: \nNão foi Possível Conectar a Base de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
            }
            catch (Exception err)
            {
                MessageBox.Show(this.oeComm.Tela, "FuncaoAdministrativa: \n" + err.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                clsPublicas.DesconectarBancoDados(this.oeComm.ConectarEm);
            }
        }
    }
}
