/*
 * Synchronizes a store's local databases with the e-commerce REST API in both directions. Executar
 * is the entry point: "U" pushes changed product price, stock and catalog data, invoice numbers of
 * paid sales and tracking codes, while "D" pulls paid orders, writes customer, sale and delivery
 * rows, then tags each order so the next order query skips it. Every HTTP exchange goes through
 * Comunicar, which renews and stores the access token, turns an operation enum into verb and path,
 * and returns HTTP errors as data. State is shared through the static clsPublicas commands and
 * connections, oDadoseCommerce and the eCommerce._sbLog text log.
 */
namespace clseCommerce.Classes
{
    using Auxiliares;
    using Conexao;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Data;
    using System.Data.SqlClient;
    using System.IO;
    using System.Linq;
    using System.Net;
    using System.Net.Security;
    using System.Security.Cryptography.X509Certificates;
    using System.Text;
    using System.Threading.Tasks;
    using System.Windows.Forms;
    using Almevik;
    using clsBarrasQrCode;
    using clseCommerce;
    using static clseCommerce.Classes.XML.clsA7EstoqueExport;
    using clseCommerce.DTO;
    using clseCommerce.Forms;
    using AllProductssKu = clseCommerce.Classes.JSON.ECOMPLUS_AllProductssKu.AllProductssKu;
    using AllProductssKuResult = clseCommerce.Classes.JSON.ECOMPLUS_AllProductssKu.Result;
    using Autenticacao_Envio = clseCommerce.Classes.JSON.ECOMPLUS_Autenticacao_Envio.Autenticacao_Envio;
    using Autenticacao_Retorno = clseCommerce.Classes.JSON.ECOMPLUS_Autenticacao_Retorno.Autenticacao_Retorno;
    using Buyer = clseCommerce.Classes.JSON.ECOMPLUS_Pedido_Retorno.Buyer;
    using Erro = clseCommerce.Classes.JSON.ECOMPLUS_Erro.Erro;
    using EstoqueRootobject = clseCommerce.Classes.JSON.Estoque_EstoqueListByProductId_Retorno.Rootobject;
    using Id_Retorno = clseCommerce.Classes.JSON.ECOMPLUS_Id_Retorno.Id_Retorno;
    using Invoice = clseCommerce.Classes.JSON.ECOMPLUS_Pedido_Remessa_Envio.Invoice;
    using Item = clseCommerce.Classes.JSON.ECOMPLUS_Pedido_Retorno.Item;
    using Payments_History = clseCommerce.Classes.JSON.ECOMPLUS_Pedido_Retorno.Payments_History;
    using Pedido_Baixado_Envio = clseCommerce.Classes.JSON.ECOMPLUS_Pedido_Baixado_Envio.Pedido_Baixado_Envio;
    using Pedido_Invoice_Envio = clseCommerce.Classes.JSON.ECOMPLUS_Pedido_Invoice_Envio.Pedido_Invoice_Envio;
    using Pedido_Remessa_Envio = clseCommerce.Classes.JSON.ECOMPLUS_Pedido_Remessa_Envio.Pedido_Remessa_Envio;
    using Pedido_Remessa_Tracking_Envio = clseCommerce.Classes.JSON.ECOMPLUS_Pedido_Remessa_Envio.Pedido_Remessa_Tracking_Envio;
    using Pedido_Retorno = clseCommerce.Classes.JSON.ECOMPLUS_Pedido_Retorno.Pedido_Retorno;
    using Pedidos_Retorno = clseCommerce.Classes.JSON.ECOMPLUS_Pedidos_Retorno.Pedidos_Retorno;
    using PedidosResult = clseCommerce.Classes.JSON.ECOMPLUS_Pedidos_Retorno.Result;
    using Phone = clseCommerce.Classes.JSON.ECOMPLUS_Pedido_Retorno.Phone;
    using PrecoRootobject = clseCommerce.Classes.JSON.Preco_envio.Rootobject;
    using ProductRootobject = clseCommerce.Classes.JSON.Product_Retorno.Rootobject;
    using Produto_envio = clseCommerce.Classes.JSON.ECOMPLUS_Produto_Envio.Produto_envio;
    using ProdutoId_Retorno = clseCommerce.Classes.JSON.ECOMPLUS_ProdutoId_Retorno.ProdutoId_Retorno;
    using ProdutoSku_Retorno = clseCommerce.Classes.JSON.ECOMPLUS_ProdutoSku_Retorno.ProdutoSku_Retorno;
    using ProdutoSkuResult = clseCommerce.Classes.JSON.ECOMPLUS_ProdutoSku_Retorno.Result;
    using Rootobject = clseCommerce.Classes.JSON.RetornoHTTP.Rootobject;
    using Shipping_Lines = clseCommerce.Classes.JSON.ECOMPLUS_Pedido_Retorno.Shipping_Lines;
    using Tracking_Codes = clseCommerce.Classes.JSON.ECOMPLUS_Pedido_Remessa_Envio.Tracking_Codes;

    /// <summary>
    /// Holds no state beyond the fields at the bottom. The caller must assign oeComm and
    /// oDadoseCommerce before Executar or Comunicar, because both are dereferenced without null
    /// checks and Comunicar rewrites oDadoseCommerce.Token and TokenValidade as it renews access.
    /// All database work goes through the static command objects of clsPublicas, so two instances
    /// running at once would overwrite each other's CommandText and parameters.
    /// </summary>
    internal class clsEComPlus
    {
        /// <summary>
        /// Only the JSON/XML helper is created here; everything else arrives through the public
        /// fields.
        /// </summary>
        public clsEComPlus()
        {
            this.oJSONAux = new clsXMLJSonClass();
        }

        /// <summary>
        /// Marks the hash-store entry whose EAN equals the row's COD_PRODUTO with status "E", which
        /// PutXMLPromoProdutos deletes before saving; the product then has no stored hash on the
        /// next run and is sent again. A null store or an unknown code changes nothing and still
        /// returns true. Any exception is logged, shown and rethrown, so callers only ever see true
        /// or an exception.
        /// </summary>
        private bool AlterarMD5TXT(ref eCommerce.TXT_PromoProdutos oTXT, DataRow odrProdutos)
        {
            bool flag = true;
            try
            {
                int num = -1;
                if (oTXT != null)
                {
                    num = oTXT.oProdutos.FindIndex(oItem => oItem.EAN == odrProdutos["COD_PRODUTO"].ToString());
                    if (num > -1)
                    {
                        oTXT.oProdutos[num].Status = "E";
                    }
                }
            }
            catch (Exception exception)
            {
                flag = false;
                eCommerce._sbLog.AppendLine($"{DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss")}\tEComPlus (AlterarMD5TXT)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                this.oeComm.onDisplayMessage("EComPlus\n(AlterarMD5TXT)\n" + exception.Message, true);
                throw new Exception("EComPlus\n(AlterarMD5TXT)\n" + exception.Message);
            }
            return flag;
        }

        /// <summary>
        /// Deletes the external stock export EST_EXTERNO.XML under estoque\site of the working
        /// directory, creating the folder first so the combined path always exists; a file that is
        /// not there is not an error.
        /// </summary>
        private void ApagarXMLProdutosEstoque()
        {
            string str = "";
            str = Path.Combine(Environment.CurrentDirectory, "estoque\\site");
            if (!Directory.Exists(str))
            {
                Directory.CreateDirectory(str);
            }
            str = Path.Combine(str, "EST_EXTERNO.XML");
            if (File.Exists(str))
            {
                File.Delete(str);
            }
        }

        /// <summary>
        /// Updates the local e-commerce sale row identified by store, quote number, quote date,
        /// e-commerce number and integration code with the new status and receipt, plus the control
        /// number chosen by GetInvoiceNumberOrKey("N"). Uses real SqlParameters on the shared local
        /// command, so Parameters.Clear must run before they are added. Exceptions are shown and
        /// turned into false; nothing is rethrown.
        /// </summary>
        private bool BD_AlteraStatuseCommerce(string sStatus, DataRow drVenda, string sRecibo)
        {
            bool flag = false;
            try
            {
                string sSQL = "";
                sSQL = sSQL + clsComandos.UpdateStatuseCommerce();
                string invoiceNumberOrKey = this.GetInvoiceNumberOrKey("N", drVenda);
                // dta_orcamento must hold a DateTime; a DBNull in the row fails the cast, and the
                // method shows the error and returns false.
                string str2 = eCommerce._oData.DToST((DateTime)drVenda["dta_orcamento"], false);
                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.CommandText = sSQL;
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codloja", ProPublicas.sCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroorcamento", drVenda["nro_orcamento"].ToString());
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@dtaorcamento", str2);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroecommerce", drVenda["nro_ecommerce"].ToString());
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codecommerce", this.oDadoseCommerce.Codigo);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@stsecommerce", sStatus);
                // With an empty sRecibo the parameter carries the literal text ide_recibo_pedido
                // instead of an empty string; Subir_VendasStatus passes whatever
                // JSONPostPedidosInvoice produced, which is empty when the answer had no _id.
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@iderecibopedido", (sRecibo != string.Empty) ? sRecibo : "ide_recibo_pedido");
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nrocontrole", invoiceNumberOrKey);
                flag = clsPublicas._oAdoLocal.GenericExecSqlNonQuery(clsPublicas._oComandoLocal, false, false, true, true);
            }
            catch (Exception exception)
            {
                flag = false;
                this.oeComm.onDisplayMessage("EComPlus\n(BD.BD_AlteraStatuseCommerce)\n" + exception.Message, true);
            }
            return flag;
        }

        /// <summary>
        /// Marks a label row after its tracking code was accepted. Status and receipt are built
        /// into the SQL text by UpdateEtiquetaeCommerce, while the row key and nro_track travel as
        /// parameters on the shared local command. Returns the execute result, or false after
        /// showing any exception.
        /// </summary>
        private bool BD_AlteraStatusTrack(string sStatus, string sRecibo, DataRow drVenda)
        {
            bool flag = false;
            try
            {
                string sSQL = "";
                sSQL = sSQL + clsComandos.UpdateEtiquetaeCommerce(sStatus, sRecibo);
                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.CommandText = sSQL;
                string str2 = eCommerce._oData.DToST((DateTime)drVenda["dta_orcamento"], false);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codloja", ProPublicas.sCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroorcamento", drVenda["nro_orcamento"].ToString());
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@dtaorcamento", str2);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroecommerce", drVenda["nro_ecommerce"].ToString());
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codecommerce", this.oDadoseCommerce.Codigo);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nrotrack", drVenda["nro_track"].ToString());
                flag = clsPublicas._oAdoLocal.GenericExecSqlNonQuery(clsPublicas._oComandoLocal, false, false, true, true);
            }
            catch (Exception exception)
            {
                flag = false;
                this.oeComm.onDisplayMessage("EComPlus\n(BD.BD_AlteraStatusTrack)\n" + exception.Message, true);
            }
            return flag;
        }

        /// <summary>
        /// Builds one customer from the first buyer and first shipping line of the order, inserts
        /// it in the cloud database, looks up the generated customer and consumer codes by CPF/CNPJ
        /// and, when local and cloud are separate databases, copies the customer locally with those
        /// codes. Fills oENT with the delivery address for BD_Venda. Returns the customer code or
        /// "ERRO"; an empty buyers or shipping_lines list throws before the try block and ends
        /// Baixar_Vendas through its catch.
        /// </summary>
        private string BD_Cliente(Pedido_Retorno oPed, ref DTOEntrega oENT)
        {
            DTOCliente oCLI = new DTOCliente();
            oENT = new DTOEntrega();
            string str = "ERRO";
            string nroBase = "";
            nroBase = nroBase + clsComandos.InsertCliente();
            Buyer buyer = oPed.buyers[0];
            Shipping_Lines lines = oPed.shipping_lines[0];
            string str3 = "";
            string nroddd = "";
            string nrocelular = "";
            string nrofone = "";
            if (buyer.phones != null)
            {
                // Every non-empty phone is normalized; later phones overwrite earlier results of
                // the same kind, so with several numbers the last one of each kind wins and a cell
                // number and a landline can both be kept.
                foreach (Phone phone in buyer.phones)
                {
                    str3 = (phone.number ?? "").ToString().Trim();
                    if (str3 != string.Empty)
                    {
                        // Strips brackets, dots, hyphens, spaces and the +55 country prefix. A
                        // number that still contains a plus sign is treated as foreign and kept
                        // whole, cut to 15 characters, as the cell number.
                        str3 = str3.Replace(")", "").Replace("(", "").Replace(".", "").Replace("-", "").Replace(" ", "").Replace("+55", "").Trim();
                        if (str3.IndexOf("+") > -1)
                        {
                            nrocelular = str3.PadRight(20).Substring(0, 15).Trim();
                        }
                        else if (str3.Length > 3)
                        {
                            if (str3.Substring(0, 1) == "0")
                            {
                                str3 = str3.Substring(1);
                            }
                            if (str3.Length == 9)
                            {
                                nrocelular = str3;
                            }
                            else if (str3.Length == 10)
                            {
                                nroddd = str3.Substring(0, 2);
                                nrofone = str3.Substring(2);
                            }
                            else if (str3.Length > 10)
                            {
                                str3 = this.RightStr(str3, 11);
                                // Splitting at two characters and joining again leaves the 11
                                // digits unchanged, so area code and number end up together in
                                // nrocelular; this branch does not set nroddd.
                                nrocelular = str3.Substring(0, 2).Trim() + str3.Substring(2).Trim();
                            }
                            else
                            {
                                nrocelular = str3;
                            }
                        }
                    }
                }
            }
            // Joins given, middle and family names with single spaces; a null middle name leaves
            // two spaces between the others, as in "Ana  Silva".
            oCLI.razaosocial = (((buyer.name.given_name ?? "").ToString().Trim() + " ") + (buyer.name.middle_name ?? "").ToString().Trim() + " ") + (buyer.name.family_name ?? "").ToString().Trim();
            oCLI.cnpjcpf = buyer.doc_number;
            oCLI.bairro = lines.to.borough;
            oCLI.codloja = ProPublicas.sCodLoja;
            oCLI.complemento = lines.to.complement;
            oCLI.municipio = lines.to.city;
            oCLI.nomelogradouro = lines.to.street;
            oCLI.nrocelular = nrocelular;
            oCLI.nrocep = lines.to.zip;
            oCLI.nroddd = nroddd;
            oCLI.nrofone = nrofone;
            oCLI.nroimovel = lines.to.number.ToString();
            oCLI.uf = lines.to.province_code;
            // The delivery DTO copies the customer's address and the same normalized phones, so
            // BD_Venda writes a delivery row matching the registered customer; the recipient name
            // from the shipping line goes to dscreferencia with the "Recebedor(a): " prefix only
            // when it is present.
            oENT.bairro = oCLI.bairro;
            oENT.codloja = oCLI.codloja;
            oENT.complemento = oCLI.complemento;
            oENT.municipio = oCLI.municipio;
            oENT.nomelogradouro = oCLI.nomelogradouro;
            oENT.nrocelular = nrocelular;
            oENT.nrocep = oCLI.nrocep;
            oENT.nroddd = nroddd;
            oENT.nrofone = nrofone;
            oENT.nroimovel = oCLI.nroimovel;
            oENT.uf = oCLI.uf;
            oENT.dscreferencia = lines.to.name;
            if (!string.IsNullOrEmpty(oENT.dscreferencia))
            {
                oENT.dscreferencia = "Recebedor(a): " + oENT.dscreferencia;
            }
            // ParameterReplace writes the oCLI values into the InsertCliente text itself, which is
            // why the command's parameter list is cleared and left empty.
            DTOCliente.ParameterReplace(ref nroBase, oCLI);
            clsPublicas._oComandoNuvem.Parameters.Clear();
            clsPublicas._oComandoNuvem.CommandText = nroBase;
            string sCODCLIENTE = "";
            string cod_consumidor = "";
            // sLocal names the stage reached, for the error texts and the SqlException filter
            // below; it changes from NUVEM to LOCAL only after the cloud insert and the code
            // lookup have finished.
            string sLocal = "NUVEM";
            string str7 = "";
            try
            {
                // A false result from the cloud insert leaves str at "ERRO"; the local copy is
                // then skipped and "ERRO" is returned without any message from this method.
                if (clsPublicas._oAdoNuvem.GenericExecSqlNonQuery(clsPublicas._oComandoNuvem, false, false, true, true))
                {
                    // Both codes must come back non-empty; otherwise the exception thrown here is
                    // caught below, "ERRO" is returned and Baixar_Vendas skips the order.
                    if (clsPublicas.PegaCodigoClienteConsumidorFromCNPJCPF(ref sCODCLIENTE, ref cod_consumidor, oCLI.cnpjcpf) && ((sCODCLIENTE != string.Empty) && (cod_consumidor != string.Empty)))
                    {
                        str = sCODCLIENTE;
                    }
                    else
                    {
                        throw new Exception("PegaCodigoClienteConsumidorFromCNPJCPF: \nsSQL: " + oCLI.cnpjcpf + " \\ " + sCODCLIENTE + "\ncod_consumidor: " + cod_consumidor);
                    }
                }
                sLocal = "LOCAL";
                // _bMesmoBco true means local and cloud are one database, so the row already
                // inserted is not copied again. The local insert reuses the customer and consumer
                // codes fetched from the cloud, so both databases carry the same keys.
                if (!clsPublicas._bMesmoBco && ((str != string.Empty) && (str != "ERRO")))
                {
                    str7 = "";
                    str7 = str7 + clsComandos.InsertCliente(str, cod_consumidor);
                    DTOCliente.ParameterReplace(ref str7, oCLI);
                    clsPublicas._oComandoLocal.Parameters.Clear();
                    clsPublicas._oComandoLocal.CommandText = str7;
                    clsPublicas._oAdoLocal.GenericExecSqlNonQuery(clsPublicas._oComandoLocal, false, false, true, true);
                }
            }
            catch (SqlException exception)
            {
                // On the LOCAL stage, SqlException numbers 0xa43 and 0x223 are ignored and the
                // customer code found in the cloud is still returned. Any other SqlException, and
                // every SqlException of the cloud stage, returns "ERRO", shows a message and
                // appends both SQL texts to ERRO_ECOMPLUS.TXT in the working directory.
                if ((exception.Number != 0xa43) || (sLocal != "LOCAL"))
                {
                    if ((exception.Number != 0x223) || (sLocal != "LOCAL"))
                    {
                        str = "ERRO";
                        this.oeComm.onDisplayMessage("ECOMPLUS\n(BD.BD_Cliente-" + sLocal + ".CLIENTE)\n" + exception.Message, true);
                        File.AppendAllText("ERRO_ECOMPLUS.TXT", DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + sLocal + ": " + exception.Message + "\nNUVEM: " + nroBase + "\nLOCAL: " + str7);
                    }
                }
            }
            catch (Exception exception2)
            {
                str = "ERRO";
                this.oeComm.onDisplayMessage("ECOMPLUS\n(BD.BD_Cliente-" + sLocal + ".CLIENTE)\n" + exception2.Message, true);
                File.AppendAllText("ERRO_ECOMPLUS.TXT", DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + sLocal + ": " + exception2.Message + "\nNUVEM: " + nroBase + "\nLOCAL: " + str7);
            }
            return str;
        }

        /// <summary>
        /// Reads the local sales of this store and integration from the last 15 days that match the
        /// two filters passed to SelectVendasCorreios ("&lt;&gt; ''" and "&lt;&gt; 'E'"). The
        /// values are written into the SQL text by MyExtensions.Parametro rather than sent as
        /// SqlParameters. Returns true with drVendas set even when nothing matches, since
        /// Rows.Count is never below zero; false when the read fails or throws.
        /// </summary>
        private bool BD_EtiquetasGeradas(ref DataRowCollection drVendas)
        {
            bool flag = false;
            drVendas = null;
            try
            {
                DataTable dataTable;
                Exception ex;
                string nroBase = "";
                ex = null;
                clsPublicas._oComandoLocal.Parameters.Clear();
                nroBase = nroBase + clsComandos.SelectVendasCorreios("<> ''", "<> 'E'", "");
                // The cut-off is today minus 15 days at 00:00:00, so a run on the 20th of a month
                // includes sales from the 5th onward.
                string str2 = eCommerce._oData.DToS(DateTime.Now.AddDays(-15.0)) + " 00:00:00";
                nroBase = MyExtensions.Parametro(nroBase, "codloja", ProPublicas.sCodLoja, false);
                nroBase = MyExtensions.Parametro(nroBase, "dtaorcamento", str2, false);
                nroBase = MyExtensions.Parametro(nroBase, "codecommerce", this.oDadoseCommerce.Codigo, false);
                clsPublicas._oComandoLocal.CommandText = nroBase;
                dataTable = new DataTable();
                if (clsPublicas._oAdoLocal.GenericReadSql(ref dataTable, clsPublicas._oComandoLocal, "TB_VENDAS_ECOMMERCE_ETIQUETAS_GERADAS", ref ex, true) && ((dataTable != null) && (dataTable.Rows.Count > -1)))
                {
                    drVendas = dataTable.Rows;
                    flag = true;
                }
            }
            catch (Exception exception)
            {
                flag = false;
                this.oeComm.onDisplayMessage("EComPlus\n(BD.BD_EtiquetasGeradas)\n" + exception.Message, true);
            }
            return flag;
        }

        /// <summary>
        /// Writes one downloaded order as a single SQL batch on the local database: a sale number
        /// generator, one e-commerce item statement per item, the quote header, the e-commerce sale
        /// header, the quote item statements and the delivery row, run by one
        /// GenericExecSqlNonQuery call. Each item costs one product request for its base price.
        /// Returns true only when the batch ran; a stop request, an unreadable product or any
        /// exception returns false with nothing written.
        /// </summary>
        private bool BD_Venda(Pedido_Retorno oPedNew, string sCodCliente, DTOEntrega oENT)
        {
            bool flag;
            Shipping_Lines lines = null;
            flag = false;
            try
            {
                ProdutoId_Retorno produtoId_Retorno;
                string nroBase = "";
                string str2 = "";
                string service_code;
                string service_name;
                decimal vlrItem;
                decimal vlrTroco;
                decimal num4 = 0M;
                decimal num5 = 0M;
                decimal num6 = 0M;
                decimal num7 = 0M;
                decimal num9 = 0M;
                decimal num10 = 0M;
                decimal num11 = 0M;
                decimal num12 = 0M;
                decimal num13 = 0M;
                decimal peso = 0M;
                // dscProduto holds the checkout date text from payments_history and is later
                // written as dtaorcamento into every statement of the batch; no checkout entry
                // gives an empty text, and a null payments_history throws, so the order is
                // reported as failed.
                string dscProduto = GetDataFromPedido(oPedNew, false);
                lines = oPedNew.shipping_lines[0];
                // Freight plus tax is spread over the items: each gets the truncated share and the
                // first also gets the remainder. With 10.00 over 3 items the share is 3.33 and the
                // remainder 0.01, so the first item carries 3.34 and the others 3.33, adding back
                // to 10.00.
                num9 = (decimal)(oPedNew.amount.freight + oPedNew.amount.tax);
                num11 = num9 / ((decimal)oPedNew.items.Count<Item>());
                num11 = Auxiliares.Publicas.objAUX.Trunca(num11, 2);
                num12 = num9 - (num11 * oPedNew.items.Count<Item>());
                // GerarNroVenda opens the batch. E-commerce item statements are appended to
                // nroBase inside the loop, quote item statements collect in str2, and str2 is
                // added only after the two header statements, so quote items run after the quote
                // header while e-commerce item rows run before it.
                nroBase = nroBase + clsComandos.GerarNroVenda();
                int num17 = 1;
                foreach (Item item in oPedNew.items)
                {
                    // A stop request mid-order leaves the loop, and the check after it returns
                    // false, so a partly built batch is never executed.
                    if (eCommerce.bTerminar || eCommerce.bSuspend)
                    {
                        break;
                    }
                    this.oeComm.onDisplayMessage("Produto: " + item.sku, false);
                    nroBase = nroBase + clsComandos.InserteCommerceVendaItens();
                    str2 = str2 + clsComandos.InsertOrcamentoItens();
                    produtoId_Retorno = null;
                    // The catalog base price of each item is fetched by product_id; when it cannot
                    // be read the whole order is abandoned and stays unmarked in the store, so the
                    // next download tries it again.
                    produtoId_Retorno = this.JSONGetProdutoById(item.product_id);
                    if (produtoId_Retorno == null)
                    {
                        return false;
                    }
                    service_code = "";
                    service_name = "";
                    // The clamp keeps the first item's freight from dropping below the plain
                    // share.
                    if (num12 < decimal.Zero)
                    {
                        num12 = 0M;
                    }
                    // num10 here, and num7 and num6 below, stay zero, so the second-level
                    // discounts and the header perdesconto come out as zero; if every item price
                    // is zero, num4 is zero and that division throws, failing the order.
                    num10 = 0M;
                    // vlrItem is the per-unit gap between the catalog base price and the price
                    // charged on the order; for base 50.00 and price 45.00 the difference is 5.00,
                    // written as vlrdesc3 in both item tables and used for perdesc3, computed from
                    // 5.00 / 50.00 × 100 = 10.
                    vlrItem = ProPublicas.Arredondar("V", 1M, (decimal)(produtoId_Retorno.base_price - item.price), "", 'S');
                    // A non-zero final_price wins over price; num4 sums these unit values and num5
                    // sums their Arredondar results with the quantity, which becomes vlrorcamento.
                    num13 = ((float)item.final_price) == 0f ? ((decimal)item.price) : ((decimal)item.final_price);
                    num4 += num13;
                    num5 += ProPublicas.Arredondar("V", num13, (decimal)item.quantity, "", 'S');
                    num6 += num10;
                    // Padding to 255 keeps Substring(0, 50) from failing on short names; the text
                    // is then trimmed, upper-cased, stripped of quotes and accents, so a
                    // 70-character name keeps only its first 50.
                    string str5 = item.name.PadRight(0xff).Substring(0, 50).Trim().ToUpper();
                    str5 = Auxiliares.Publicas.objAUX.TiraAcento(str5.Replace("'", ""));
                    nroBase = MyExtensions.Parametro(nroBase, "codproduto", item.sku, false);
                    // ideproduto joins product_id with the 1-based item position, such as "abc_2"
                    // for the second item, so the same product listed twice gets distinct ids.
                    nroBase = MyExtensions.Parametro(nroBase, "ideproduto", item.product_id + "_" + num17.ToString(), false);
                    nroBase = MyExtensions.Parametro(nroBase, "qtdproduto", item.quantity, false);
                    nroBase = MyExtensions.Parametro(nroBase, "vlritem", ProPublicas.Arredondar("V", (decimal)produtoId_Retorno.base_price, (decimal)item.quantity, "", 'S'), false);
                    nroBase = MyExtensions.Parametro(nroBase, "vlrdesc2", ProPublicas.Arredondar("V", num10, (decimal)item.quantity, "", 'S'), false);
                    nroBase = MyExtensions.Parametro(nroBase, "vlrdesc3", vlrItem, false);
                    nroBase = MyExtensions.Parametro(nroBase, "vlrvenda", ProPublicas.Arredondar("V", num13, (decimal)item.quantity, "", 'S'), false);
                    // Weight and carrier come from the first shipping line and are repeated on
                    // every item row. A weight in kg is converted to grams, so 0.5 kg becomes 500;
                    // any other unit is copied as is. Without package or app the weight stays 0
                    // and the carrier fields empty.
                    if (lines != null)
                    {
                        if (lines.package != null)
                        {
                            peso = (decimal)lines.package.weight.value;
                            if (lines.package.weight.unit.ToLower() == "kg")
                            {
                                peso *= 1000M;
                            }
                        }
                        if (lines.app != null)
                        {
                            service_code = lines.app.service_code;
                            service_name = lines.app.service_name;
                            service_code = service_code ?? "";
                            service_name = service_name ?? "";
                        }
                    }
                    // Only the first item gets the remainder, because num12 is zeroed at the end
                    // of each pass.
                    vlrTroco = num11 + num12;
                    nroBase = MyExtensions.Parametro(nroBase, "vlrfrete", vlrTroco, false);
                    nroBase = MyExtensions.Parametro(nroBase, "vlrtaxa", (decimal)0, false);
                    nroBase = MyExtensions.Parametro(nroBase, "qtdpeso", peso, false);
                    nroBase = MyExtensions.Parametro(nroBase, "dsctransportadora", service_name, false);
                    nroBase = MyExtensions.Parametro(nroBase, "idetransportadora", service_code, false);
                    nroBase = MyExtensions.Parametro(nroBase, "nrotrack", "", false);
                    nroBase = MyExtensions.Parametro(nroBase, "ststrack", "", false);
                    nroBase = MyExtensions.Parametro(nroBase, "iderecibotracking", "", false);
                    str2 = MyExtensions.Parametro(str2, "codproduto", item.sku, false);
                    str2 = MyExtensions.Parametro(str2, "ideseqfis", num17.ToString(), false);
                    str2 = MyExtensions.Parametro(str2, "dscproduto", str5, false);
                    str2 = MyExtensions.Parametro(str2, "perdesc1", (decimal)0, false);
                    str2 = MyExtensions.Parametro(str2, "perdesc2", (decimal)0, false);
                    str2 = MyExtensions.Parametro(str2, "perdesc3", ProPublicas.Arredondar("V", 1M, ((vlrItem / ((decimal)produtoId_Retorno.base_price)) * 100M), "", 'S'), false);
                    str2 = MyExtensions.Parametro(str2, "vlrdesc1", num7, false);
                    str2 = MyExtensions.Parametro(str2, "vlrdesc2", num10, false);
                    str2 = MyExtensions.Parametro(str2, "vlrdesc3", vlrItem, false);
                    str2 = MyExtensions.Parametro(str2, "vlritem", (decimal)produtoId_Retorno.base_price, false);
                    str2 = MyExtensions.Parametro(str2, "vlrliquido", ProPublicas.Arredondar("V", num13, (decimal)item.quantity, "", 'S'), false);
                    str2 = MyExtensions.Parametro(str2, "qtdatendido", 0, false);
                    str2 = MyExtensions.Parametro(str2, "qtdpedido", item.quantity, false);
                    num12 = 0M;
                    num17++;
                }
                if ((eCommerce.bTerminar || eCommerce.bSuspend))
                {
                    return flag;
                }
                // Header statements go in after all items, then their placeholders are filled;
                // codloja, dtaorcamento and codecommerce are filled last, when the header, item
                // and delivery statements are all in the text.
                nroBase = (nroBase + clsComandos.InsertOrcamento()) + clsComandos.InserteCommerceVenda() + str2;
                nroBase = MyExtensions.Parametro(nroBase, "codcliente", sCodCliente, false);
                nroBase = MyExtensions.Parametro(nroBase, "nroecommerce", oPedNew._id, false);
                // Status "D" is written for every downloaded sale; dtadown gets GETDATE() with the
                // final flag set to true, unlike every other value in the batch.
                nroBase = MyExtensions.Parametro(nroBase, "stsecommerce", "D", false);
                nroBase = MyExtensions.Parametro(nroBase, "dtadown", "GETDATE()", true);
                nroBase = MyExtensions.Parametro(nroBase, "vlrvenda", (decimal)oPedNew.amount.total, false);
                nroBase = MyExtensions.Parametro(nroBase, "vlrtaxa", (decimal)0, false);
                nroBase = MyExtensions.Parametro(nroBase, "idepedidoremessa", lines._id, false);
                nroBase = MyExtensions.Parametro(nroBase, "idepedido", oPedNew.number, false);
                nroBase = MyExtensions.Parametro(nroBase, "nrocontrole", "", false);
                nroBase = MyExtensions.Parametro(nroBase, "codatendente", this.oDadoseCommerce.VendedorPadrao, false);
                // The header freight is the full freight plus tax, while the item rows carry the
                // split shares; vlrorcamento is the sum of item line values and can differ from
                // amount.total.
                nroBase = MyExtensions.Parametro(nroBase, "vlrfrete", num9, false);
                nroBase = MyExtensions.Parametro(nroBase, "vlritens", (decimal)oPedNew.amount.subtotal, false);
                nroBase = MyExtensions.Parametro(nroBase, "vlrdescontos", (decimal)oPedNew.amount.discount, false);
                nroBase = MyExtensions.Parametro(nroBase, "vlrorcamento", num5, false);
                nroBase = MyExtensions.Parametro(nroBase, "perdesconto", ProPublicas.Arredondar("V", 1M, ((num6 / num4) * 100M), "", 'S'), false);
                nroBase = nroBase + clsComandos.InsertEntregas();
                // The delivery address that BD_Cliente put in oENT fills the InsertEntregas
                // placeholders before the shared store, date and integration values.
                DTOEntrega.ParameterReplace(ref nroBase, oENT);
                nroBase = MyExtensions.Parametro(nroBase, "codloja", ProPublicas.sCodLoja, false);
                nroBase = MyExtensions.Parametro(nroBase, "dtaorcamento", dscProduto, false);
                nroBase = MyExtensions.Parametro(nroBase, "codecommerce", this.oDadoseCommerce.Codigo, false);
                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.CommandText = nroBase;
                flag = clsPublicas._oAdoLocal.GenericExecSqlNonQuery(clsPublicas._oComandoLocal, false, false, true, true);
            }
            catch (Exception exception)
            {
                flag = false;
                this.oeComm.onDisplayMessage("EComPlus\n(BD.BD_Venda)\n" + exception.Message, true);
            }
            return flag;
        }

        /// <summary>
        /// Reads the local sales returned by SelectVendasQuitadas for this store and integration,
        /// using SqlParameters. Like BD_EtiquetasGeradas it returns true with an empty collection
        /// when nothing matches and false when the read fails or throws; Subir_VendasStatus loops
        /// over the rows.
        /// </summary>
        private bool BD_VendasQuitadas(ref DataRowCollection drVendas)
        {
            bool flag = false;
            drVendas = null;
            try
            {
                DataTable dataTable;
                Exception ex;
                string nroBase = "";
                ex = null;
                nroBase = nroBase + clsComandos.SelectVendasQuitadas();
                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.CommandText = nroBase;
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codloja", ProPublicas.sCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codecommerce", this.oDadoseCommerce.Codigo);
                dataTable = new DataTable();
                if (clsPublicas._oAdoLocal.GenericReadSql(ref dataTable, clsPublicas._oComandoLocal, "TB_VENDAS_ECOMMERCE", ref ex, true) && ((dataTable != null) && (dataTable.Rows.Count > -1)))
                {
                    drVendas = dataTable.Rows;
                    flag = true;
                }
            }
            catch (Exception exception)
            {
                flag = false;
                this.oeComm.onDisplayMessage("EComPlus\n(BD.BD_VendasQuitadas)\n" + exception.Message, true);
            }
            return flag;
        }

        /// <summary>
        /// Sends one request to the store API and returns the HTTP status, status text and body in
        /// a Rootobject. HTTP errors that carry a response come back as ordinary results with their
        /// code and error body, so callers must test RetornoCodigo; a WebException without a
        /// response yields 999998 (0xf423e) and its message; any other exception is shown, logged
        /// and rethrown. sDadosEnvio carries tab-separated fields whose meaning depends on
        /// enumFuncao: ids for the path first, the JSON body last.
        /// </summary>
        public Rootobject Comunicar(enumEComPlus_Funcoes enumFuncao, string sDadosEnvio)
        {
            Rootobject rootobject;
            Dictionary<string, string> headers = null;
            StreamReader reader = null;
            rootobject = new Rootobject();
            rootobject.RetornoCodigo = -1;
            rootobject.RetornoMensagem = "Iniciando Comunicacao com Servidor";
            rootobject.APIRestResult = "";
            try
            {
                string str2;
                string url;
                string str6;
                byte[] bytes;
                string method = "";
                string str4 = "";
                // TLS 1.2 and the disabled 100-continue handshake are set on ServicePointManager,
                // so they apply to every later request of the process, not just this one.
                ServicePointManager.Expect100Continue = false;
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                url = this.oDadoseCommerce.URL;
                // Every call except the token request first makes sure a valid token exists. A
                // token counts as expired once the current time is past TokenValidade; an empty
                // token or empty validity also forces a new one.
                if (enumFuncao != enumEComPlus_Funcoes.GetToken)
                {
                    DateTime dateTime;
                    if (!string.IsNullOrEmpty(this.oDadoseCommerce.Token) && !string.IsNullOrEmpty(this.oDadoseCommerce.TokenValidade))
                    {
                        dateTime = Auxiliares.Publicas.objDATA.SToDT(this.oDadoseCommerce.TokenValidade);
                        if ((DateTime.Now - dateTime).TotalHours > 0.0)
                        {
                            this.oDadoseCommerce.Token = "";
                        }
                    }
                    else
                    {
                        this.oDadoseCommerce.Token = "";
                    }
                    if (string.IsNullOrEmpty(this.oDadoseCommerce.Token))
                    {
                        Autenticacao_Envio autenticacao_Envio = new Autenticacao_Envio();
                        Autenticacao_Retorno autenticacao_Retorno = new Autenticacao_Retorno();
                        autenticacao_Envio.api_key = this.oDadoseCommerce.Chave;
                        autenticacao_Envio._id = this.oDadoseCommerce.Usuario;
                        str4 = this.oJSONAux.GerarClassToJSON<Autenticacao_Envio>(autenticacao_Envio);
                        // The token is fetched by calling Comunicar recursively with GetToken,
                        // which skips this block, so the recursion is one level deep. Its result
                        // replaces rootobject, whose fields the real request below overwrites
                        // again.
                        rootobject = this.Comunicar(enumEComPlus_Funcoes.GetToken, str4);
                        if ((rootobject != null) && !string.IsNullOrEmpty(rootobject.APIRestResult))
                        {
                            autenticacao_Retorno = this.oJSONAux.GerarJSonToClass<Autenticacao_Retorno>(rootobject.APIRestResult);
                            if ((autenticacao_Retorno != null) && !string.IsNullOrEmpty(autenticacao_Retorno.access_token))
                            {
                                this.oDadoseCommerce.Token = autenticacao_Retorno.access_token;
                                // The new token is given a validity of 12 hours from now and saved
                                // with DadosConfiguracao in write mode, so later runs reuse it
                                // instead of authenticating again.
                                this.oDadoseCommerce.TokenValidade = Auxiliares.Publicas.objDATA.DToST(DateTime.Now.AddHours(12.0), false);
                                DadosConfiguracao(this.oeComm.Tela, this.oDadoseCommerce, Auxiliares.Auxiliar.TipoConexao.BancoLocal, "W");
                            }
                        }
                    }
                    // Without a token the request is not attempted; this exception reaches the
                    // general catch, which shows it and rethrows it wrapped as RA-Comunicar.
                    if (string.IsNullOrEmpty(this.oDadoseCommerce.Token))
                    {
                        throw new Exception("Erro ao Buscar o TOKEN");
                    }
                }
                // The enum member's name is looked up in enumEComPlus_Metodos, whose Description
                // holds "VERB path"; the first space-separated field becomes the HTTP method and
                // the second the relative path, such as PATCH and products/{_id}.json. Every
                // enumEComPlus_Funcoes member therefore needs a same-named member there with a
                // description in that form.
                str2 = clsEnum.ToDescriptionFromEnum(clsEnum.ToEnumFromString<enumEComPlus_Metodos>(enumFuncao.ToString()));
                method = Auxiliares.Publicas.objSTR.RetString(str2, " ", 1).Trim();
                str2 = Auxiliares.Publicas.objSTR.RetString(str2, " ", 2).Trim();
                // Each case chooses the headers, fills the braced placeholders of the path from
                // the leading tab fields and leaves in sDadosEnvio only what is to be sent as
                // body; cases that clear it send no body.
                switch (enumFuncao)
                {
                    // Catalog reads and the token request send only the store id header.
                    case enumEComPlus_Funcoes.CategoryTree:
                    case enumEComPlus_Funcoes.BrandList:
                    case enumEComPlus_Funcoes.GetToken:
                        headers = new Dictionary<string, string>
                        {
                            {
                                "X-Store-ID",
                                this.oDadoseCommerce.LojaNumeroCRF
                            }
                        };
                        break;

                    // Three fields: sku id, warehouse id and body; this case adds no headers.
                    case enumEComPlus_Funcoes.Estoque:
                    {
                        str6 = Auxiliares.Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        str2 = str2.Replace("{skuId}", str6);
                        str6 = Auxiliares.Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                        str2 = str2.Replace("{warehouseId}", str6);
                        sDadosEnvio = Auxiliares.Publicas.objSTR.RetString(sDadosEnvio, "\t", 3).Trim();
                        break;
                    }
                    // Only the first field, the order id, is used and no headers are added; the
                    // rest of sDadosEnvio is dropped, so no body is sent.
                    case enumEComPlus_Funcoes.PedidosAlterarStatus:
                        str6 = Auxiliares.Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        str2 = str2.Replace("{orderId}", str6);
                        sDadosEnvio = "";
                        break;

                    // Order writes send store id, access token and user id; the first field is the
                    // order _id and the second the JSON body, as in "<order _id>\t{...}" built by
                    // JSONPostPedidosInvoice.
                    case enumEComPlus_Funcoes.PedidosId:
                    case enumEComPlus_Funcoes.PedidosInvoice:
                    case enumEComPlus_Funcoes.PedidosProntoParaManuseio:
                        headers = new Dictionary<string, string>
                        {
                            {
                                "X-Store-ID",
                                this.oDadoseCommerce.LojaNumeroCRF
                            },
                            {
                                "X-Access-Token",
                                this.oDadoseCommerce.Token
                            },
                            {
                                "X-My-ID",
                                this.oDadoseCommerce.Usuario
                            }
                        };
                        str6 = Auxiliares.Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        str2 = str2.Replace("{_id}", str6);
                        sDadosEnvio = Auxiliares.Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                        break;

                    // Shipping-line patches take three fields: order _id, shipping line id and
                    // body, as JSONPostPedidosInvoiceNumero and JSONPostPedidosTracking build them
                    // from nro_ecommerce and ide_pedido_remessa.
                    case enumEComPlus_Funcoes.PedidosInvoiceNumero:
                    case enumEComPlus_Funcoes.PedidosTracking:
                        headers = new Dictionary<string, string>
                        {
                            {
                                "X-Store-ID",
                                this.oDadoseCommerce.LojaNumeroCRF
                            },
                            {
                                "X-Access-Token",
                                this.oDadoseCommerce.Token
                            },
                            {
                                "X-My-ID",
                                this.oDadoseCommerce.Usuario
                            }
                        };
                        str6 = Auxiliares.Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        str2 = str2.Replace("{_id}", str6);
                        str6 = Auxiliares.Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                        str2 = str2.Replace("{shipping_line_id}", str6);
                        sDadosEnvio = Auxiliares.Publicas.objSTR.RetString(sDadosEnvio, "\t", 3).Trim();
                        break;

                    // The whole of sDadosEnvio is a query string appended to the path
                    // "orders.json?", giving orders.json?financial_status.current=paid&..., and
                    // the request has no body.
                    case enumEComPlus_Funcoes.PedidosStatus:
                        headers = new Dictionary<string, string>
                        {
                            {
                                "X-Store-ID",
                                this.oDadoseCommerce.LojaNumeroCRF
                            },
                            {
                                "X-Access-Token",
                                this.oDadoseCommerce.Token
                            },
                            {
                                "X-My-ID",
                                this.oDadoseCommerce.Usuario
                            }
                        };
                        str2 = str2 + sDadosEnvio;
                        sDadosEnvio = "";
                        break;

                    // Product creation sends sDadosEnvio unchanged as the body, with the
                    // authenticated headers.
                    case enumEComPlus_Funcoes.Produto:
                        headers = new Dictionary<string, string>
                        {
                            {
                                "X-Store-ID",
                                this.oDadoseCommerce.LojaNumeroCRF
                            },
                            {
                                "X-Access-Token",
                                this.oDadoseCommerce.Token
                            },
                            {
                                "X-My-ID",
                                this.oDadoseCommerce.Usuario
                            }
                        };
                        break;

                    // The first field is the store's product _id, the second the JSON patch.
                    case enumEComPlus_Funcoes.ProdutoAlterar:
                        headers = new Dictionary<string, string>
                        {
                            {
                                "X-Store-ID",
                                this.oDadoseCommerce.LojaNumeroCRF
                            },
                            {
                                "X-Access-Token",
                                this.oDadoseCommerce.Token
                            },
                            {
                                "X-My-ID",
                                this.oDadoseCommerce.Usuario
                            }
                        };
                        str6 = Auxiliares.Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        str2 = str2.Replace("{_id}", str6);
                        sDadosEnvio = Auxiliares.Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                        break;

                    // Reads by product id and by sku need only the store id header and send no
                    // body.
                    case enumEComPlus_Funcoes.ProdutoId:
                        headers = new Dictionary<string, string>
                        {
                            {
                                "X-Store-ID",
                                this.oDadoseCommerce.LojaNumeroCRF
                            }
                        };
                        str6 = Auxiliares.Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        str2 = str2.Replace("{product_id}", str6);
                        sDadosEnvio = "";
                        break;

                    case enumEComPlus_Funcoes.ProdutoSku:
                        headers = new Dictionary<string, string>
                        {
                            {
                                "X-Store-ID",
                                this.oDadoseCommerce.LojaNumeroCRF
                            }
                        };
                        str6 = Auxiliares.Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        str2 = str2.Replace("{codean}", str6);
                        sDadosEnvio = "";
                        break;

                    // This description holds an absolute address: the first field is appended to
                    // it, {nomedaconta} becomes Usuario, the result replaces the base url and the
                    // relative path is emptied, so the combined Uri is that address itself. No
                    // headers are added.
                    case enumEComPlus_Funcoes.Preco:
                        str6 = Auxiliares.Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        str2 = str2 + str6;
                        url = str2.Replace("{nomedaconta}", this.oDadoseCommerce.Usuario);
                        str2 = "";
                        sDadosEnvio = Auxiliares.Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                        break;

                    // The remaining operations, such as ProdutoTodosSku and
                    // EstoqueListByProductId, append sDadosEnvio to the path as is (empty for the
                    // full product list, the numeric id for the stock read) and send no body.
                    default:
                        headers = new Dictionary<string, string>
                        {
                            {
                                "X-Store-ID",
                                this.oDadoseCommerce.LojaNumeroCRF
                            }
                        };
                        str2 = str2 + sDadosEnvio;
                        sDadosEnvio = "";
                        break;
                }
                // The relative path is resolved against URL by Uri rules, so the configured base
                // must end with a slash; with ".../v1" instead of ".../v1/" the last segment would
                // be replaced rather than extended.
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t>> " + new Uri(new Uri(url), str2));
                this._apiEComPlus = WebRequest.Create(new Uri(new Uri(url), str2)) as HttpWebRequest;
                // The timeout is 15000 ms; a new CookieContainer for each request keeps no cookies
                // between calls.
                this._apiEComPlus.Timeout = 0x3a98;
                this._apiEComPlus.CookieContainer = new CookieContainer();
                this._apiEComPlus.Method = method;
                this._apiEComPlus.ContentType = "application/json";
                this._apiEComPlus.Accept = this._apiEComPlus.ContentType;
                if ((headers != null) && (headers.Count > 0))
                {
                    foreach (KeyValuePair<string, string> pair in headers)
                    {
                        this._apiEComPlus.Headers.Add(pair.Key, pair.Value);
                    }
                }
                this._apiEComPlus.UseDefaultCredentials = true;
                this._apiEComPlus.ServicePoint.Expect100Continue = false;
                // A body is written only when something is left in sDadosEnvio after the switch.
                // ContentLength is the UTF-8 byte count, not the character count, so "ação" counts
                // 6 bytes. The token request body is masked in the log.
                if (!string.IsNullOrEmpty(sDadosEnvio))
                {
                    eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t>> " + ((enumFuncao == enumEComPlus_Funcoes.GetToken) ? "********" : sDadosEnvio));
                    bytes = Encoding.UTF8.GetBytes(sDadosEnvio);
                    this._apiEComPlus.ContentLength = bytes.Length;
                    using (Stream stream = this._apiEComPlus.GetRequestStream())
                    {
                        eCommerce._sbLog.AppendLine("\thttpPostStream/GetRequestStream (2)...");
                        stream.Write(bytes, 0, bytes.Length);
                    }
                }
                using (HttpWebResponse response = (HttpWebResponse)this._apiEComPlus.GetResponse())
                {
                    reader = new StreamReader(response.GetResponseStream());
                    rootobject.RetornoCodigo = (int)response.StatusCode;
                    rootobject.RetornoMensagem = response.StatusDescription;
                    rootobject.APIRestResult = reader.ReadToEnd();
                }
                // An empty body or the literal text "null" becomes "", so callers test only for
                // the empty string.
                rootobject.APIRestResult = ((rootobject.APIRestResult != null) && ((rootobject.APIRestResult != string.Empty) && (rootobject.APIRestResult != "null"))) ? rootobject.APIRestResult : "";
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t<< " + ((enumFuncao == enumEComPlus_Funcoes.GetToken) ? "********" : rootobject.APIRestResult));
            }
            catch (WebException exception)
            {
                // Non-success statuses raise a WebException; when it carries a response, status,
                // text and error body are returned like a normal answer so the JSON methods can
                // log them through VerificarRetornoAPI.
                reader = null;
                HttpWebResponse httpWebResponse = null;
                httpWebResponse = (HttpWebResponse)exception.Response;
                if (httpWebResponse != null)
                {
                    rootobject.RetornoCodigo = (int)httpWebResponse.StatusCode;
                    rootobject.RetornoMensagem = httpWebResponse.StatusDescription;
                    reader = new StreamReader(httpWebResponse.GetResponseStream());
                }
                if (reader != null)
                {
                    rootobject.APIRestResult = reader.ReadToEnd();
                }
                else
                {
                    rootobject.RetornoCodigo = 0xf423e;
                    rootobject.RetornoMensagem = exception.Message;
                    rootobject.APIRestResult = exception.Message;
                }
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tEComPlus (Comunicar-Web-Ex): << " + rootobject.APIRestResult);
            }
            catch (Exception exception2)
            {
                // Any other failure, including the token failure above, sets 999999 and propagates
                // as a new exception after being shown and logged.
                rootobject.RetornoCodigo = 0xf423f;
                rootobject.RetornoMensagem = exception2.Message;
                this._sMensagem = "Comunicar: \n" + rootobject.RetornoMensagem;
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsEComPlus.Comunicar");
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception2.Message);
                this.oeComm.onDisplayMessage("EComPlus (Comunicar-Ex): \n" + rootobject.RetornoMensagem, true);
                throw new Exception("RA-Comunicar - \n" + exception2.Message);
            }
            finally
            {
                // Releases whichever reader was opened, on the success path or the error path.
                if (reader != null)
                {
                    reader.Close();
                }
            }
            return rootobject;
        }

        /// <summary>
        /// Reads or writes, according to sGravarLer, every EComPlus setting of the current store
        /// through ProPublicas.Configuracao, under the section named after the EComPlus enum
        /// member; Comunicar calls it with "W" to store a renewed token. Values go by ref, so a
        /// read fills oAtivos directly. Afterwards the values are logged with key and token masked;
        /// any failure is logged and rethrown.
        /// </summary>
        public static void DadosConfiguracao(IWin32Window wTela, eCommerce.eCommerceAtivos oAtivos, Auxiliares.Auxiliar.TipoConexao tpConexao, string sGravarLer)
        {
            try
            {
                string sSecao = Auxiliares.Publicas.enumeCommerce.EComPlus.ToString();
                Auxiliares.Publicas.EnumDescription(Auxiliares.Publicas.enumeCommerce.EComPlus);
                string sDado = "";

                // URL
                ProPublicas.Configuracao(wTela, sSecao, "URL", ref oAtivos.URL, ProPublicas.ConfiguracaoEnum.String, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);

                // USUARIO
                ProPublicas.Configuracao(wTela, sSecao, "My ID", ref oAtivos.Usuario, ProPublicas.ConfiguracaoEnum.String, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);

                // STORE ID
                ProPublicas.Configuracao(wTela, sSecao, "Store ID", ref oAtivos.LojaNumeroCRF, ProPublicas.ConfiguracaoEnum.String, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);

                // CHAVE
                ProPublicas.Configuracao(wTela, sSecao, "API Key", ref oAtivos.Chave, ProPublicas.ConfiguracaoEnum.String, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);

                // TOKEN
                ProPublicas.Configuracao(wTela, sSecao, "TOKEN", ref oAtivos.Token, ProPublicas.ConfiguracaoEnum.String, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);

                // TOKEN VALIDADE
                ProPublicas.Configuracao(wTela, sSecao, "TOKEN VALIDADE", ref oAtivos.TokenValidade, ProPublicas.ConfiguracaoEnum.String, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);

                // VENDEDOR PADRAO
                ProPublicas.Configuracao(wTela, sSecao, "Vendedor Padrao", ref oAtivos.VendedorPadrao, ProPublicas.ConfiguracaoEnum.String, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);

                // CADASTRAR NOVOS
                sDado = (oAtivos.Cadastrar ? "S" : "N");
                // Booleans travel as "S"/"N": the current flag becomes text, passes through the
                // same call and is read back as true only for exactly "S", so any other stored
                // text turns the option off.
                ProPublicas.Configuracao(wTela, sSecao, "Cadastrar", ref sDado, ProPublicas.ConfiguracaoEnum.String, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                oAtivos.Cadastrar = (sDado == "S");

                // PRECO
                sDado = (oAtivos.Preco ? "S" : "N");
                ProPublicas.Configuracao(wTela, sSecao, "Preco", ref sDado, ProPublicas.ConfiguracaoEnum.String, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                oAtivos.Preco = (sDado == "S");

                // ESTOQUE
                sDado = (oAtivos.Estoque ? "S" : "N");
                ProPublicas.Configuracao(wTela, sSecao, "Estoque", ref sDado, ProPublicas.ConfiguracaoEnum.String, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                oAtivos.Estoque = (sDado == "S");

                // VENDA
                sDado = (oAtivos.Venda ? "S" : "N");
                ProPublicas.Configuracao(wTela, sSecao, "Venda", ref sDado, ProPublicas.ConfiguracaoEnum.String, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                oAtivos.Venda = (sDado == "S");

                // Correio
                sDado = (oAtivos.Correio ? "S" : "N");
                ProPublicas.Configuracao(wTela, sSecao, "Correio", ref sDado, ProPublicas.ConfiguracaoEnum.String, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                oAtivos.Correio = (sDado == "S");

                // Dados do Correio
                if (oAtivos.oDadosCorreio == null)
                {
                    // The Correios settings object is created when absent so that its fields can
                    // be passed by ref below.
                    oAtivos.oDadosCorreio = new eCommerce.eCommerceAtivos.Correios();
                }
                // - URL
                ProPublicas.Configuracao(wTela, sSecao, "Correios_URL", ref oAtivos.oDadosCorreio.URL, ProPublicas.ConfiguracaoEnum.String, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);

                // - CARTAO POSTAGEM
                ProPublicas.Configuracao(wTela, sSecao, "Correios_CartaoPostagem", ref oAtivos.oDadosCorreio.CartaoPostagem, ProPublicas.ConfiguracaoEnum.String, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);

                // - CODIGO ADMINISTRATIVO
                ProPublicas.Configuracao(wTela, sSecao, "Correios_CodigoAdministrativo", ref oAtivos.oDadosCorreio.CodigoAdministrativo, ProPublicas.ConfiguracaoEnum.String, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);

                // - IDCONTRATO
                ProPublicas.Configuracao(wTela, sSecao, "Correios_IdContrato", ref oAtivos.oDadosCorreio.IdContrato, ProPublicas.ConfiguracaoEnum.String, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);

                // - USUARIO
                ProPublicas.Configuracao(wTela, sSecao, "Correios_Usuario", ref oAtivos.oDadosCorreio.Usuario, ProPublicas.ConfiguracaoEnum.String, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);

                // - SENHA
                ProPublicas.Configuracao(wTela, sSecao, "Correios_Senha", ref oAtivos.oDadosCorreio.Senha, ProPublicas.ConfiguracaoEnum.String, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);

                // - NUMERO DA DIRETORIA
                ProPublicas.Configuracao(wTela, sSecao, "Correios_NumeroDiretoria", ref oAtivos.oDadosCorreio.NumeroDiretoria, ProPublicas.ConfiguracaoEnum.String, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);

                // - DIMENSOES DA EMBALAGEM
                ProPublicas.Configuracao(wTela, sSecao, "Correios_DimensoesEmbalagem", ref oAtivos.oDadosCorreio.DimensoesEmbalagem, ProPublicas.ConfiguracaoEnum.String, String.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);

                // LOG DE ECOMMERCE
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss"));
                // The API key and token are logged as asterisks whenever set; BrandId_Marca is
                // logged here although this method neither loads nor saves it.
                eCommerce._sbLog.AppendLine(" \t\t\tURL       : " + oAtivos.URL);
                eCommerce._sbLog.AppendLine(" \t\t\tUSUARIO   : " + oAtivos.Usuario);
                eCommerce._sbLog.AppendLine(" \t\t\tCHAVE     : " + (string.IsNullOrEmpty(oAtivos.Chave) ? "" : "********"));
                eCommerce._sbLog.AppendLine(" \t\t\tTOKEN     : " + (string.IsNullOrEmpty(oAtivos.Token) ? "" : "********"));
                eCommerce._sbLog.AppendLine(" \t\t\tBRANDID   : " + oAtivos.BrandId_Marca);
                eCommerce._sbLog.AppendLine(" \t\t\tVEN PADRAO: " + oAtivos.VendedorPadrao);
                eCommerce._sbLog.AppendLine(" \t\t\tCADASTRAR : " + oAtivos.Cadastrar.ToString());
                eCommerce._sbLog.AppendLine(" \t\t\tPRECO     : " + oAtivos.Preco.ToString());
                eCommerce._sbLog.AppendLine(" \t\t\tESTOQUE   : " + oAtivos.Estoque.ToString());
                eCommerce._sbLog.AppendLine(" \t\t\tVENDA     : " + oAtivos.Venda.ToString());
                eCommerce._sbLog.AppendLine(" \t\t\tCORREIO   : " + oAtivos.Correio.ToString());
            }
            catch (Exception exception)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsEComPlus.DadosConfiguracao");
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                throw new Exception("clsEComPlus.DadosConfiguracao: " + exception.Message);
            }
        }

        /// <summary>
        /// Resets oAtivos to defaults: the public API base url, empty credentials and token, every
        /// sync direction on except Correios, and no Correios data. TokenValidade is not touched;
        /// Comunicar treats the emptied token as expired whatever the stored validity says.
        /// </summary>
        public static void DefaultDadosConfiguracao(eCommerce.eCommerceAtivos oAtivos)
        {
            // DADOS PADRAO ECOMMERCE
            oAtivos.URL = "https://api.e-com.plus/v1/";
            oAtivos.Usuario = "";
            oAtivos.LojaNumeroCRF = "";
            oAtivos.Chave = "";
            oAtivos.Token = "";
            oAtivos.VendedorPadrao = "";
            oAtivos.Cadastrar = true;
            oAtivos.Preco = true;
            oAtivos.Estoque = true;
            oAtivos.Venda = true;
            oAtivos.Correio = false;
            oAtivos.oDadosCorreio = null;

            // Debug
            if (File.Exists(@"..\..\FormEvteVik.vb") || File.Exists(@"..\..\Form1.cs"))
            {
                // Runs only when one of the two files exists two folders above the working
                // directory; the block then sets fixed credentials, default seller 22, every
                // direction including Correios, and a filled Correios settings object.
                oAtivos.Usuario = "YOUR_MY_ID";
                oAtivos.LojaNumeroCRF = "YOUR_STORE_ID";
                oAtivos.Chave = "YOUR_API_KEY";

                oAtivos.Usuario = "YOUR_MY_ID";
                oAtivos.LojaNumeroCRF = "YOUR_STORE_ID";
                oAtivos.Chave = "YOUR_API_KEY";

                oAtivos.Usuario = "YOUR_MY_ID";
                oAtivos.LojaNumeroCRF = "YOUR_STORE_ID";
                oAtivos.Chave = "YOUR_API_KEY";

                // DADOS PERSONALIZADOS
                oAtivos.VendedorPadrao = "22";
                oAtivos.Cadastrar = true;
                oAtivos.Preco = true;
                oAtivos.Estoque = true;
                oAtivos.Venda = true;
                oAtivos.Correio = true;
                oAtivos.oDadosCorreio = new eCommerce.eCommerceAtivos.Correios("CORREIOS_CODE_1", "CORREIOS_CODE_2", "10x11x16", "CORREIOS_CODE_3", 0, "", "CORREIOS_PASSWORD", "https://apphom.correios.com.br/SigepMasterJPA/AtendeClienteService/AtendeCliente?wsdl", "CORREIOS_USER");
            }
        }

        /// <summary>
        /// Runs one synchronization pass after connecting to the local database. "U" uploads
        /// products when Cadastrar, Preco or Estoque is on, then invoices of paid sales when Venda
        /// is on, then tracking codes when Correio is on; "D" also connects to the cloud database
        /// and downloads orders when Venda is on. Any other value does nothing. The stop flags are
        /// checked before each step, exceptions end the pass with a message, and both connections
        /// are closed and the request dropped in every case.
        /// </summary>
        public void Executar(string psIntegracao)
        {
            try
            {
                if (clsPublicas.ConectarBancoDados(this.oeComm, Auxiliares.Auxiliar.TipoConexao.BancoLocal))
                {
                    if (ProPublicas.sCodLoja == string.Empty)
                    {
                        this.oeComm.onDisplayMessage("EComPlus\n(Executar)\nContrato não Informado !", true);
                    }
                    else if (psIntegracao == "U")
                    {
                        if (this.oDadoseCommerce.Cadastrar || this.oDadoseCommerce.Preco || this.oDadoseCommerce.Estoque)
                        {
                            if (!eCommerce.bTerminar && !eCommerce.bSuspend)
                            {
                                this.Subir_DadosProdutos();
                            }
                        }
                        if (this.oDadoseCommerce.Venda && !eCommerce.bTerminar && !eCommerce.bSuspend)
                        {
                            this.Subir_VendasStatus();
                        }
                        if (this.oDadoseCommerce.Correio && !eCommerce.bTerminar && !eCommerce.bSuspend)
                        {
                            this.Subir_Etiquetas();
                        }
                    }
                    else if ((psIntegracao == "D") && clsPublicas.ConectarBancoDados(this.oeComm, Auxiliares.Auxiliar.TipoConexao.BancoNuvem) && this.oDadoseCommerce.Venda && !eCommerce.bTerminar && !eCommerce.bSuspend)
                    {
                        this.Baixar_Vendas();
                    }
                }
            }
            catch (Exception exception)
            {
                this._sMensagem = "Executar: \n" + exception.Message;
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsEComPlus.Executar");
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                this.oeComm.onDisplayMessage("EComPlus\n" + exception.Message, true);
            }
            finally
            {
                clsPublicas.DesconectarBancoDados(Auxiliares.Auxiliar.TipoConexao.BancoLocal);
                clsPublicas.DesconectarBancoDados(Auxiliares.Auxiliar.TipoConexao.BancoNuvem);
                this.ReiniciarWC();
            }
        }

        /// <summary>
        /// Opens administrative screens; only Correios exists. It connects with oeComm.ConectarEm,
        /// loads the carrier settings and shows the label form modally when at least one carrier is
        /// configured, otherwise a warning. Being async void, it usually returns to its caller at
        /// the first await, and later exceptions are only shown in a message box, never passed
        /// back. The connection is closed in finally, after the form has closed.
        /// </summary>
        public async void FuncaoAdministrativa(enumEComPlus_ADM enumFuncao, eCommerce.eCommerceAtivos oAtivo)
        {
            try
            {
                if (clsPublicas.ConectarBancoDados(this.oeComm, this.oeComm.ConectarEm))
                {
                    if (ProPublicas.sCodLoja == string.Empty)
                    {
                        this.oeComm.onDisplayMessage("EComPlus\n(Executar)\nContrato não Informado !", true);
                        return;
                    }
                    switch (enumFuncao)
                    {
                        case enumEComPlus_ADM.Correios:
                            List<eCommerce.DadosTransportador> lsCorreiosCfg = await this.PreencheClassConfiguracaoTransportadoras();
                            if ((lsCorreiosCfg != null) && (lsCorreiosCfg.Count > 0))
                            {
                                using (FormGerarEtiquetas oForm = new FormGerarEtiquetas { _oAtivo = oAtivo, _oEcommerce = this.oeComm, _lsCorreiosCfg = lsCorreiosCfg })
                                {
                                    oForm.ShowDialog(this.oeComm.Tela);
                                }
                                return;
                            }
                            MessageBox.Show(this.oeComm.Tela, "Dados do Correio não Configurados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                            return;
                    }
                }
                else
                {
                    MessageBox.Show(this.oeComm.Tela, "FuncaoAdministrativa: \nNão foi Possível Conectar a Base de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
            }
            catch (Exception exception)
            {
                MessageBox.Show(this.oeComm.Tela, "FuncaoAdministrativa: \n" + exception.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
            finally
            {
                clsPublicas.DesconectarBancoDados(this.oeComm.ConectarEm);
            }
        }

        /// <summary>
        /// Loads the carrier settings of the EComPlus section on a worker thread while a message
        /// window is shown, and groups them into one DadosTransportador per carrier code, the third
        /// "_"-separated field of dsc_chave. A key containing CODSERV supplies Correios code, name
        /// and service id from the "-"-separated fields of dsc_valor; a key containing IMGSIMBOLO
        /// supplies the image. Returns null when no rows exist; errors are rethrown after the
        /// window is released.
        /// </summary>
        public async Task<List<eCommerce.DadosTransportador>> PreencheClassConfiguracaoTransportadoras()
        {
            List<eCommerce.DadosTransportador> lsResult = null;
            DataTable dtDados = new DataTable();
            clsMensagem oMSG = null;
            try
            {
                try
                {
                    oMSG = new clsMensagem();
                    oMSG.Mensagem("Verificando Configuração !", 0, (Form)null);
                    string sSecao = Auxiliares.Publicas.enumeCommerce.EComPlus.ToString();
                    // Task.Run moves the database read to a thread-pool thread while the calling
                    // thread awaits it.
                    await Task.Run(() => dtDados = clsPublicas.DadosConfiguracaoTransportadoras(sSecao, null, "R", this.oeComm));
                    if ((dtDados != null) && (dtDados.Rows.Count > 0))
                    {
                        long idServico = 0L;
                        int index = -1;
                        lsResult = new List<eCommerce.DadosTransportador>();
                        foreach (DataRow row in dtDados.Rows)
                        {
                            string sChave = row["dsc_chave"].ToString();
                            string sValor = row["dsc_valor"].ToString();
                            sChave = Auxiliares.Publicas.objSTR.RetString(sChave, "_", 3).Trim();
                            // Rows are matched to existing entries by carrier code, so the CODSERV
                            // and IMGSIMBOLO rows of one carrier fill the same object in any
                            // order.
                            index = lsResult.FindIndex(oItem => oItem.CodigoeCommerce == sChave);
                            if (index < 0)
                            {
                                lsResult.Add(new eCommerce.DadosTransportador());
                                index = lsResult.Count<eCommerce.DadosTransportador>() - 1;
                            }
                            if (index > -1)
                            {
                                lsResult[index].CodigoeCommerce = sChave;
                                if (row["dsc_chave"].ToString().IndexOf("CODSERV") > -1)
                                {
                                    // For a value "A - B - 7" the service id is 7, the code A and
                                    // the name B; a third field that is not a number leaves the id
                                    // at 0, since TryParse writes 0 on failure.
                                    long.TryParse(Auxiliares.Publicas.objSTR.RetString(sValor, "-", 3).Trim(), out idServico);
                                    lsResult[index].CodigoCorreios = Auxiliares.Publicas.objSTR.RetString(sValor, "-", 1).Trim();
                                    lsResult[index].NomeCorreios = Auxiliares.Publicas.objSTR.RetString(sValor, "-", 2).Trim();
                                    lsResult[index].idServicoCorreios = idServico;
                                }
                                else if (row["dsc_chave"].ToString().IndexOf("IMGSIMBOLO") > -1)
                                {
                                    lsResult[index].ImagemCorreios = sValor;
                                }
                            }
                        }
                    }
                }
                catch (Exception exception)
                {
                    lsResult = null;
                    throw new Exception("PreencheClassConfiguracaoTransportadoras: \n" + exception.Message);
                }
            }
            finally
            {
                // The message window is released and its task awaited even on failure, so no
                // window outlives the call.
                if (oMSG != null)
                {
                    oMSG.ReleaseWindow();
                    await oMSG.oMensagemTask;
                }
            }
            return lsResult;
        }

        /// <summary>
        /// Downloads paid orders and records them locally. The order list already excludes orders
        /// carrying the completion metafield; each order still marked paid is read in full, its
        /// customer inserted and its sale written, and only then is the metafield posted, so an
        /// order that failed at any step is fetched again on the next run. An empty default seller
        /// stops before any request, since BD_Venda stores it as the attendant. Exceptions are
        /// shown and rethrown, ending the loop.
        /// </summary>
        private void Baixar_Vendas()
        {
            try
            {
                if (this.oDadoseCommerce.VendedorPadrao == string.Empty)
                {
                    this.oeComm.onDisplayMessage("EComPlus\n(Baixar_Vendas)\nVendedor Padrao nao Cadastrado", true);
                    return;
                }
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tEComPlus (Baixar_Vendas): Buscando Pedidos");
                this.oeComm.onDisplayMessage("EComPlus\nBuscando Pedidos...", false);
                Pedidos_Retorno pedidos = this.JSONGetPedidos();
                if ((pedidos != null) && ((pedidos.result != null) && (pedidos.result.Count<PedidosResult>() > 0)))
                {
                    foreach (PedidosResult result in pedidos.result)
                    {
                        Pedido_Retorno retorno2;
                        DTOEntrega dTOEntrega;
                        string codCliente;
                        if ((eCommerce.bTerminar || eCommerce.bSuspend))
                        {
                            break;
                        }
                        this.oeComm.onDisplayMessage("Pedido " + result.number.ToString(), false);
                        retorno2 = null;
                        // Orders whose current financial status is not "paid" keep retorno2 null
                        // and are skipped.
                        if (result.financial_status.current == enumEComPlus_OrderStatus.paid.ToString().Replace("_", "-"))
                        {
                            retorno2 = this.JSONGetPedidoId(result._id);
                        }
                        // The stop flags are checked again after the detail request, so a stop
                        // during it prevents the database writes.
                        if ((eCommerce.bTerminar || eCommerce.bSuspend))
                        {
                            break;
                        }
                        if ((retorno2 != null) && ((retorno2.items != null) && (retorno2.items.Count<Item>() > 0)))
                        {
                            dTOEntrega = new DTOEntrega();
                            codCliente = "";
                            this.oeComm.onDisplayMessage("Pedido " + result.number.ToString() + " (CLIENTE)", false);
                            codCliente = this.BD_Cliente(retorno2, ref dTOEntrega);
                            if (codCliente != "ERRO")
                            {
                                this.oeComm.onDisplayMessage("Pedido " + result.number.ToString() + " (VENDA)", false);
                                if (this.BD_Venda(retorno2, codCliente, dTOEntrega))
                                {
                                    this.oeComm.onDisplayMessage("Pedido " + result.number.ToString() + " (STATUS)", false);
                                    // Posts the same metafield value that JSONGetPedidos excludes,
                                    // which keeps this order out of later downloads.
                                    this.JSONPostPedidosProntoParaManuseio(retorno2._id);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tEComPlus (Baixar_Vendas)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                this.oeComm.onDisplayMessage("EComPlus\n(Baixar_Vendas)\n" + exception.Message, true);
                throw new Exception("EComPlus\n(Baixar_Vendas)\n" + exception.Message);
            }
        }

        /// <summary>
        /// Returns the date-time text of the payments_history entry flagged "checkout", formatted
        /// by DToST; when several match the last wins, and with none the result is empty. With
        /// bAlterarData the date part becomes today's while the time part, the second
        /// space-separated field, is kept, and the entry's date_time is updated to match, so a
        /// checkout at 14:30 yesterday becomes today at 14:30.
        /// </summary>
        private string GetDataFromPedido(Pedido_Retorno oPed, bool bAlterarData)
        {
            string str = "";
            foreach (Payments_History history in oPed.payments_history)
            {
                if ((history.flags != null) && ((history.flags.Count<string>() > 0) && history.flags.Contains<string>("checkout")))
                {
                    str = _oData.DToST(history.date_time, false);
                    if (bAlterarData)
                    {
                        str = _oData.DToS(DateTime.Now) + " " + Auxiliares.Publicas.objSTR.RetString(str, " ", 2);
                        history.date_time = Auxiliares.Publicas.objDATA.SToDT(str);
                    }
                }
            }
            return str;
        }

        /// <summary>
        /// Splits a product name into keywords of at least three characters. Letters and digits of
        /// any alphabet are kept, . \ / &amp; @ - become spaces, % ( ) space and comma are kept and
        /// everything else is dropped; commas are then removed and the text split on spaces.
        /// "Caneta Azul 0.7mm" gives Caneta, Azul and 7mm, since "0" is too short. When no word
        /// qualifies the result is a single empty string, because splitting "" yields one element.
        /// </summary>
        public string[] GerKeyWord(string sLink)
        {
            StringBuilder builder = new StringBuilder();
            sLink = sLink.Trim();
            foreach (char ch in sLink)
            {
                if ((((ch >= '0') && (ch <= '9')) || ((ch >= 'A') && (ch <= 'Z'))) || (((ch >= 'a') && (ch <= 'z')) || char.IsLetterOrDigit(ch)))
                {
                    builder.Append(ch);
                }
                else if ((ch == '.') || (ch == '\\'))
                {
                    builder.Append(' ');
                }
                else if ((ch == '/') || ((ch == '&') || ((ch == '@') || (ch == '-'))))
                {
                    builder.Append(' ');
                }
                else if ((ch == '%') || ((ch == '(') || ((ch == ')') || ((ch == ' ') || (ch == ',')))))
                {
                    builder.Append(ch);
                }
            }
            // If every character was dropped, the trimmed input is used as it was.
            string str = (builder.ToString() != string.Empty) ? builder.ToString() : sLink;
            str = str.Replace(",", "");
            string[] strArray = str.Split(new char[] { ' ' });
            str = "";
            int num2 = 0;
            while (num2 <= (strArray.Count<string>() - 1))
            {
                string str2 = strArray[num2].Trim();
                if ((str2 != string.Empty) && (str2.Length >= 3))
                {
                    str = str + ((str != string.Empty) ? "," : "") + str2;
                }
                num2++;
            }
            return str.Split(new char[] { ',' });
        }

        /// <summary>
        /// Builds the slug from a product name: accents are removed, ASCII letters, digits, spaces
        /// and hyphens kept, % , . \ / &amp; @ ( ) + turned into spaces and anything else dropped.
        /// Original hyphens are doubled before spaces become hyphens, so "Kit A-B" gives "Kit-A--B"
        /// and "Caneta (Azul)" gives "Caneta--Azul-". The final Trim removes only whitespace, so
        /// hyphens from trailing symbols stay; JSONIncluirAlterarProduto lower-cases the result.
        /// </summary>
        public string GerLinkId(string sLink)
        {
            StringBuilder builder = new StringBuilder();
            sLink = Auxiliares.Publicas.objSTR.SemAcento(sLink).Trim();
            foreach (char ch in sLink)
            {
                if ((((ch >= '0') && (ch <= '9')) || ((ch >= 'A') && (ch <= 'Z'))) || ((ch >= 'a') && (ch <= 'z')))
                {
                    builder.Append(ch);
                }
                else if ((ch == ' ') || (ch == '-'))
                {
                    builder.Append(ch);
                }
                else if ((ch == '%') || ((ch == ',') || ((ch == '.') || (ch == '\\'))))
                {
                    builder.Append(' ');
                }
                else if ((ch == '/') || ((ch == '&') || ((ch == '@') || (ch == '('))))
                {
                    builder.Append(' ');
                }
                else if (ch == ')')
                {
                    builder.Append(' ');
                }
                else if (ch == '+')
                {
                    builder.Append(' ');
                }
            }
            string str = (builder.ToString() != string.Empty) ? builder.ToString() : sLink;
            str = str.Replace("-", "--").Replace(" ", "-");
            return str.Trim();
        }

        /// <summary>
        /// Picks the fiscal document of a sale in priority order: key_eletronica, then key_acesso,
        /// then coo, then the quote number. "K" returns the key and any other sFuncao the matching
        /// number, nro_nota for key_eletronica and nro_controle for key_acesso. Without either key,
        /// coo or the quote number is returned only for "N"; every other sFuncao then gets null.
        /// </summary>
        private string GetInvoiceNumberOrKey(string sFuncao, DataRow oVenda)
        {
            string key;
            key = null;
            if ((oVenda["key_eletronica"] != DBNull.Value) && (oVenda["key_eletronica"].ToString().Trim() != string.Empty))
            {
                if (sFuncao == "K")
                {
                    return oVenda["key_eletronica"].ToString().Trim();
                }
                return oVenda["nro_nota"].ToString().Trim();
            }
            if ((oVenda["key_acesso"] != DBNull.Value) && (oVenda["key_acesso"].ToString() != string.Empty))
            {
                if (sFuncao == "K")
                {
                    return oVenda["key_acesso"].ToString().Trim();
                }
                return oVenda["nro_controle"].ToString().Trim();
            }
            if ((oVenda["coo"] != DBNull.Value) && (oVenda["coo"].ToString() != string.Empty))
            {
                if (sFuncao == "N")
                {
                    key = oVenda["coo"].ToString().Trim();
                }
            }
            else if (sFuncao == "N")
            {
                key = oVenda["nro_orcamento"].ToString().Trim();
            }
            return key;
        }

        /// <summary>
        /// Loads the product hash store, an XML document kept in TXT\EComPlus_PromoProdutos.txt,
        /// and marks every entry "E". During the run VerificarMD5WithTXT switches entries it meets
        /// to "A" or adds new ones as "I", AlterarMD5TXT sets failed ones back to "E", and
        /// PutXMLPromoProdutos drops all "E" entries before saving, so products absent from this
        /// run's query leave the store. Without the file it returns false and leaves
        /// oTXTPromoProdutos null.
        /// </summary>
        private bool GetXMLControleProdutos(ref eCommerce.TXT_PromoProdutos oTXTPromoProdutos)
        {
            bool flag;
            string str2 = "";
            flag = false;
            try
            {
                str2 = Path.Combine(Environment.CurrentDirectory, "TXT");
                if (!Directory.Exists(str2))
                {
                    Directory.CreateDirectory(str2);
                }
                str2 = Path.Combine(str2, Auxiliares.Publicas.enumeCommerce.EComPlus.ToString() + "_PromoProdutos.txt");
                if (File.Exists(str2))
                {
                    string xml = File.ReadAllText(str2);
                    oTXTPromoProdutos = this.oJSONAux.GerarXMLToClass01<eCommerce.TXT_PromoProdutos>(xml);
                    oTXTPromoProdutos.oProdutos.ForEach(delegate (eCommerce.TXT_PromoProdutos.DadosProdutosMD5 oItem)
                    {
                        if (oItem.Status != "E")
                        {
                            oItem.Status = "E";
                        }
                    });
                    flag = oTXTPromoProdutos != null;
                }
            }
            catch (Exception exception)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tEComPlus (GetXMLControleProdutos)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                this.oeComm.onDisplayMessage("EComPlus\n(GetXMLControleProdutos)\n" + exception.Message, true);
                throw new Exception("EComPlus\n(GetXMLControleProdutos)\n" + exception.Message);
            }
            return flag;
        }

        /// <summary>
        /// Reads stock pairs from the report export estoque\site\EST_EXTERNO.XML. Text elements
        /// whose style contains "campotabela-" are consumed in threes: the first only opens a new
        /// record and its text is not read, the second is the EAN, the third the quantity, parsed
        /// by Convert.ToDecimal under the current culture. num holds the position: -1 waits for a
        /// new record, 0x5f5e0ff (99999999) waits for the EAN, any other value is the index
        /// awaiting its quantity.
        /// </summary>
        private bool GetXMLProdutosEstoque(ref List<eCommerce.TXT_ProdutosEstoque> oTXTProdutosEstoque)
        {
            jasperPrint oJasperPrint = null;
            bool flag;
            string str2 = "";
            int num = -1;
            flag = false;
            try
            {
                str2 = Path.Combine(Environment.CurrentDirectory, "estoque\\site");
                if (!Directory.Exists(str2))
                {
                    Directory.CreateDirectory(str2);
                }
                str2 = Path.Combine(str2, "EST_EXTERNO.XML");
                if (File.Exists(str2))
                {
                    string xml = File.ReadAllText(str2);
                    oJasperPrint = this.oJSONAux.GerarXMLToClass01<jasperPrint>(xml);
                }
                if (((oJasperPrint != null) && (oJasperPrint.page != null)) && (oJasperPrint.page.Count<jasperPrintPage>() > 0))
                {
                    foreach (jasperPrintPage page in oJasperPrint.page)
                    {
                        foreach (object obj2 in page.Items)
                        {
                            if ((obj2 is jasperPrintPageText) && ((obj2 as jasperPrintPageText).reportElement.style.ToLower().IndexOf("campotabela-") > -1))
                            {
                                if (num > -1)
                                {
                                    if (num == 0x5f5e0ff)
                                    {
                                        num = oTXTProdutosEstoque.Count<eCommerce.TXT_ProdutosEstoque>() - 1;
                                        oTXTProdutosEstoque[num].EAN = (obj2 as jasperPrintPageText).textContent.Value;
                                    }
                                    else
                                    {
                                        oTXTProdutosEstoque[num].Quantidade = Convert.ToDecimal((obj2 as jasperPrintPageText).textContent.Value);
                                        num = -1;
                                    }
                                }
                                else
                                {
                                    if (oTXTProdutosEstoque == null)
                                    {
                                        oTXTProdutosEstoque = new List<eCommerce.TXT_ProdutosEstoque>();
                                    }
                                    oTXTProdutosEstoque.Add(new eCommerce.TXT_ProdutosEstoque());
                                    num = 0x5f5e0ff;
                                }
                            }
                        }
                    }
                    flag = (oTXTProdutosEstoque != null) && (oTXTProdutosEstoque.Count > -1);
                }
            }
            catch (Exception exception)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tEComPlus (GetXMLProdutosEstoque)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                this.oeComm.onDisplayMessage("EComPlus\n(GetXMLProdutosEstoque)\n" + exception.Message, true);
                throw new Exception("EComPlus\n(GetXMLProdutosEstoque)\n" + exception.Message);
            }
            return flag;
        }

        /// <summary>
        /// Reads stock overrides from estoque\site\EAN_ESTOQUE.TXT, one "EAN;quantity" per line, so
        /// "7890001;12" gives EAN 7890001 and quantity 12. Blank lines are skipped and entries are
        /// appended to any existing list. decimal.Parse uses the current culture, so a malformed
        /// line throws and the product upload stops. Without the file or lines the list stays null
        /// and false is returned.
        /// </summary>
        private bool GetTXTProdutosEstoque(ref List<eCommerce.TXT_ProdutosEstoque> oTXTProdutosEstoque)
        {
            bool flag = false;
            try
            {
                string[] sTXT;
                string str = "";
                sTXT = null;
                str = Path.Combine(Environment.CurrentDirectory, "estoque\\site");
                if (!Directory.Exists(str))
                {
                    Directory.CreateDirectory(str);
                }
                str = Path.Combine(str, "EAN_ESTOQUE.TXT");
                if (File.Exists(str))
                {
                    sTXT = File.ReadAllLines(str);
                }
                if ((sTXT != null) && (sTXT.Count<string>() > 0))
                {
                    foreach (string str2 in sTXT)
                    {
                        if (str2 != string.Empty)
                        {
                            if (oTXTProdutosEstoque == null)
                            {
                                oTXTProdutosEstoque = new List<eCommerce.TXT_ProdutosEstoque>();
                            }
                            oTXTProdutosEstoque.Add(new eCommerce.TXT_ProdutosEstoque(Auxiliares.Publicas.objSTR.RetString(str2, ";", 1).Trim(), decimal.Parse(Auxiliares.Publicas.objSTR.RetString(str2, ";", 2).Trim())));
                        }
                    }
                    flag = (oTXTProdutosEstoque != null) && (oTXTProdutosEstoque.Count > -1);
                }
            }
            catch (Exception exception)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tVTEX (GetTXTProdutosEstoque)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                this.oeComm.onDisplayMessage("VTEX\n(GetTXTProdutosEstoque)\n" + exception.Message, true);
                throw new Exception("VTEX\n(GetTXTProdutosEstoque)\n" + exception.Message);
            }
            return flag;
        }

        /// <summary>
        /// Saves the hash store after removing every "E" entry. The file is written only when at
        /// least one entry remains; otherwise nothing is written and a file from an earlier run
        /// stays as it was. Returns true only after writing.
        /// </summary>
        private bool PutXMLPromoProdutos(eCommerce.TXT_PromoProdutos oTXTPromoProdutos)
        {
            bool flag;
            string str2 = "";
            flag = false;
            try
            {
                str2 = Path.Combine(Environment.CurrentDirectory, "TXT");
                if (!Directory.Exists(str2))
                {
                    Directory.CreateDirectory(str2);
                }
                str2 = Path.Combine(str2, Auxiliares.Publicas.enumeCommerce.EComPlus.ToString() + "_PromoProdutos.txt");
                if (oTXTPromoProdutos != null)
                {
                    // Entries still marked "E" were either not met in this run or failed to send.
                    oTXTPromoProdutos.oProdutos.RemoveAll(oItem => oItem.Status == "E");
                }
                if (((oTXTPromoProdutos != null) && (oTXTPromoProdutos.oProdutos != null)) && (oTXTPromoProdutos.oProdutos.Count > 0))
                {
                    string xml = this.oJSONAux.GerarClassToXML<eCommerce.TXT_PromoProdutos>(oTXTPromoProdutos);
                    if (xml != string.Empty)
                    {
                        File.WriteAllText(str2, xml);
                        flag = true;
                    }
                }
            }
            catch (Exception exception)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tEComPlus (PutXMLPromoProdutos)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                this.oeComm.onDisplayMessage("EComPlus\n(PutXMLPromoProdutos)\n" + exception.Message, true);
                throw new Exception("EComPlus\n(PutXMLPromoProdutos)\n" + exception.Message);
            }
            return flag;
        }

        /// <summary>
        /// Last iLen characters, or the whole string when it is not longer:
        /// RightStr("011987654321", 11) gives "11987654321".
        /// </summary>
        private string RightStr(string sStr, int iLen)
        {
            string str;
            str = sStr;
            if (sStr.Length > iLen)
            {
                str = sStr.Substring(sStr.Length - iLen);
            }
            return str;
        }

        /// <summary>
        /// Sends changed products. It reads the product/promotion rows of the store for the billing
        /// date, the hash store and the optional stock override file, then fetches the list of all
        /// store products once. For each row whose hash differs from the stored one, the store _id
        /// is looked up by sku ("-1" when not found), and JSONIncluirAlterarProduto creates or
        /// patches the product; failures are marked so the product is retried next run. The hash
        /// store is saved only when some row was processed and no stop was requested.
        /// </summary>
        private void Subir_DadosProdutos()
        {
            AllProductssKu allProductssKu = null;
            AllProductssKuResult result = null;
            DataTable dtProdutos = null;
            Exception exceptionSQL = null;
            eCommerce.TXT_PromoProdutos oTXTPromoProdutos = null;
            List<eCommerce.TXT_ProdutosEstoque> oTXTProdutosEstoque = null;
            try
            {
                string str;
                bool flag;
                bool flag2 = false;
                clsPublicas._oComandoLocal.CommandText = ClassComando.SelectProdutosPromocaoPorCodigoECommerce();
                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@CODLOJA", ProPublicas.sCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@DTFATAT", Auxiliares.Publicas.drEmpresa["DTA_FATURAMENTO"]);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@CODECOMMERCE", this.oDadoseCommerce.Codigo);
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tProdutos_x_Promocao");
                eCommerce._sbLog.AppendLine(" \t\t\tLOJA    : " + ProPublicas.sCodLoja);
                eCommerce._sbLog.AppendLine(" \t\t\tDT_FATAT: " + Auxiliares.Publicas.drEmpresa["DTA_FATURAMENTO"].ToString());
                this.oeComm.onDisplayMessage("EComPlus-Verificando Produtos para Envio (Controle)", false);
                this.GetXMLControleProdutos(ref oTXTPromoProdutos);
                // Override quantities from EAN_ESTOQUE.TXT replace QTA_ESTOQUE in each row during
                // the hash check, so both the hash and the stock sent follow the file when it
                // exists.
                this.GetTXTProdutosEstoque(ref oTXTProdutosEstoque);
                this.oeComm.onDisplayMessage("EComPlus-Verificando Tabela eCommerce de Produtos", false);
                if (clsPublicas._oAdoLocal.GenericReadSql(ref dtProdutos, clsPublicas._oComandoLocal, "TB_PROMOCAO", ref exceptionSQL, true))
                {
                    this.oeComm.onDisplayMessage("EComPlus-Verificando Skus dos Produtos eCommerce", false);
                    // One request lists every product; a non-200 answer still yields an empty
                    // object without a result list, so every row then counts as a new product.
                    allProductssKu = this.JSONGetProdutoAllSku();
                    if (allProductssKu == null)
                    {
                        throw new Exception("Problemas ao Buscar Skus dos Produtos");
                    }

                    for (int iCount = 0; iCount <= (dtProdutos.Rows.Count - 1); iCount++)
                    {
                        if (eCommerce.bTerminar || eCommerce.bSuspend)
                        {
                            break;
                        }
                        // The progress text shows T when stock overrides are loaded and K
                        // otherwise, followed by the 1-based row position and the row total.
                        this.oeComm.onDisplayMessage($"EComPlus-Produto-{((oTXTProdutosEstoque != null) && (oTXTProdutosEstoque.Count > 0) ? "T" : "K")}: {iCount + 1} / {dtProdutos.Rows.Count}\n{dtProdutos.Rows[iCount]["DSC_PRODUTO"]}", false);
                        if (!this.VerificarMD5WithTXT(ref oTXTPromoProdutos, oTXTProdutosEstoque, dtProdutos.Rows[iCount]))
                        {
                            flag2 = true;
                            flag = true;
                            str = "-1";
                            if ((allProductssKu.result != null) && (allProductssKu.result.Count<AllProductssKuResult>() > 0))
                            {
                                // The row's COD_PRODUTO is compared with each listed sku; a match
                                // with an empty _id is treated as not found.
                                result = allProductssKu.result.FirstOrDefault(oItem => oItem.sku == dtProdutos.Rows[iCount]["COD_PRODUTO"].ToString());
                                if (result != null)
                                {
                                    if ((result._id ?? "") != string.Empty)
                                    {
                                        str = result._id;
                                    }
                                }
                            }
                            if (eCommerce.bTerminar || eCommerce.bSuspend)
                            {
                                break;
                            }
                            if (!string.IsNullOrEmpty(str))
                            {
                                // Both "-1" and a store _id reach JSONIncluirAlterarProduto, which
                                // may replace str with the created _id or, when no field is to be
                                // sent, with COD_PRODUTO.
                                if ((str == "-1") || (str.Substring(0, 1) != "-"))
                                {
                                    flag = this.JSONIncluirAlterarProduto(dtProdutos.Rows[iCount], ref str);
                                }
                            }
                            if (eCommerce.bTerminar || eCommerce.bSuspend)
                            {
                                break;
                            }
                            // Success means a true result and a non-empty id not starting with
                            // "-"; anything else marks the hash entry "E", so it is dropped on
                            // save and the product is sent again next run.
                            if (!(flag && (str != string.Empty) && (str.Substring(0, 1) != "-")))
                            {
                                this.AlterarMD5TXT(ref oTXTPromoProdutos, dtProdutos.Rows[iCount]);
                            }
                        }
                    }
                    // A stop request skips the save, so hashes updated in memory for products
                    // already sent are not stored and those products go out again next run.
                    if (!eCommerce.bTerminar && !eCommerce.bSuspend)
                    {
                        if (flag2)
                        {
                            this.oeComm.onDisplayMessage("EComPlus-Salvando Produtos Enviados", false);
                            this.PutXMLPromoProdutos(oTXTPromoProdutos);
                        }
                    }
                }
                else
                {
                    this.oeComm.onDisplayMessage("EComPlus: Produtos_x_Promocao: Nao Localizados", true);
                    eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tProdutos_x_Promocao: Nao Localizados");
                }
            }
            catch (Exception exception)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tEComPlus (Subir_DadosProdutos)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                this.oeComm.onDisplayMessage("EComPlus\n(Subir_DadosProdutos)\n" + exception.Message, true);
                throw new Exception("EComPlus\n(Subir_DadosProdutos)\n" + exception.Message);
            }
        }

        /// <summary>
        /// Sends the tracking code of each recent labeled sale to its order's shipping line and,
        /// when JSONPostPedidosTracking returns true, marks the row "E" through
        /// BD_AlteraStatusTrack, the same letter BD_EtiquetasGeradas filters with "&lt;&gt; 'E'".
        /// JSONPostPedidosTracking does not write sRecibo, so the empty string set here is what
        /// gets stored. Exceptions are logged and rethrown to Executar.
        /// </summary>
        private void Subir_Etiquetas()
        {
            DataRowCollection rowsVendas = null;
            try
            {
                if (this.BD_EtiquetasGeradas(ref rowsVendas))
                {
                    string sRecibo;
                    foreach (DataRow row in rowsVendas)
                    {
                        if (eCommerce.bTerminar || eCommerce.bSuspend)
                        {
                            break;
                        }
                        this.oeComm.onDisplayMessage("EComPlus\nPedido/Rastreio: " + row["ide_pedido"].ToString() + " / " + row["nro_track"].ToString(), false);
                        sRecibo = "";
                        if (this.JSONPostPedidosTracking(row, ref sRecibo))
                        {
                            this.BD_AlteraStatusTrack("E", sRecibo, row);
                        }
                    }
                }
                return;
            }
            catch (Exception exception)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tEComPlus (Subir_VendasStatus)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                this.oeComm.onDisplayMessage("EComPlus\n(Subir_Etiquetas)\n" + exception.Message, true);
                throw new Exception("EComPlus\n(Subir_Etiquetas)\n" + exception.Message);
            }
        }

        /// <summary>
        /// For each sale from BD_VendasQuitadas, posts a fulfillment with status invoice_issued,
        /// then patches the shipping line with the invoice number; only when both succeed is the
        /// local row set to "Q" with the fulfillment _id as receipt. A sale where either step fails
        /// keeps its previous status. Exceptions are logged and rethrown to Executar.
        /// </summary>
        private void Subir_VendasStatus()
        {
            DataRowCollection drVendas = null;
            try
            {
                if (this.BD_VendasQuitadas(ref drVendas))
                {
                    string sRecibo;
                    foreach (DataRow row in drVendas)
                    {
                        if (eCommerce.bTerminar || eCommerce.bSuspend)
                        {
                            break;
                        }
                        this.oeComm.onDisplayMessage("EComPlus\nAtualizando Pedidos Fechado: " + row["ide_pedido"].ToString(), false);
                        sRecibo = "";
                        if ((this.JSONPostPedidosInvoice(row, ref sRecibo) != null) && this.JSONPostPedidosInvoiceNumero(row))
                        {
                            this.BD_AlteraStatuseCommerce("Q", row, sRecibo);
                        }
                    }
                }
                return;
            }
            catch (Exception exception)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tEComPlus (Subir_VendasStatus)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                this.oeComm.onDisplayMessage("EComPlus\n(Subir_VendasStatus)\n" + exception.Message, true);
                throw new Exception("EComPlus\n(Subir_VendasStatus)\n" + exception.Message);
            }
        }

        /// <summary>
        /// Returns true when the row is unchanged since the last stored hash. The hash covers
        /// COD_PRODUTO, QTA_ESTOQUE, VALOR_VENDA and VALOR_PROMOCAO as text; a known product has
        /// its entry set to "A" with the new hash, an unknown one is added as "I", and a null store
        /// is created first. This overload hashes the database stock as it is.
        /// </summary>
        private bool VerificarMD5WithTXT(ref eCommerce.TXT_PromoProdutos oTXT, DataRow odrProdutos)
        {
            bool flag = false;
            try
            {
                string md5 = clsPublicas.CreateMD5(odrProdutos["COD_PRODUTO"].ToString() + odrProdutos["QTA_ESTOQUE"].ToString() + odrProdutos["VALOR_VENDA"].ToString() + odrProdutos["VALOR_PROMOCAO"].ToString());
                int index = -1;
                if (oTXT != null)
                {
                    index = oTXT.oProdutos.FindIndex(oItem => oItem.EAN == odrProdutos["COD_PRODUTO"].ToString());
                    if (index > -1)
                    {
                        flag = md5 == oTXT.oProdutos[index].MD5;
                        oTXT.oProdutos[index].Status = "A";
                        oTXT.oProdutos[index].MD5 = md5;
                    }
                }
                else
                {
                    oTXT = new eCommerce.TXT_PromoProdutos();
                    oTXT.oProdutos = new List<eCommerce.TXT_PromoProdutos.DadosProdutosMD5>();
                }
                if (index < 0)
                {
                    oTXT.oProdutos.Add(new eCommerce.TXT_PromoProdutos.DadosProdutosMD5(odrProdutos["COD_PRODUTO"].ToString(), md5, "I"));
                }
            }
            catch (Exception exception)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tEComPlus (VerificarMD5WithTXT)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                this.oeComm.onDisplayMessage("EComPlus\n(VerificarMD5WithTXT)\n" + exception.Message, true);
                throw new Exception("EComPlus\n(VerificarMD5WithTXT)\n" + exception.Message);
            }
            return flag;
        }

        /// <summary>
        /// Same check as the two-argument overload, except that a quantity found for the product in
        /// oTXTEst replaces QTA_ESTOQUE both in the hash and in the DataRow itself, which is what
        /// JSONIncluirAlterarProduto then sends; the quantity is hashed after FormatDec with
        /// argument 3. QTA_ESTOQUE must be a decimal column, or the cast throws and the upload
        /// stops.
        /// </summary>
        private bool VerificarMD5WithTXT(ref eCommerce.TXT_PromoProdutos oTXT, List<eCommerce.TXT_ProdutosEstoque> oTXTEst, DataRow odrProdutos)
        {
            bool flag = false;
            try
            {
                int index = -1;
                int num2 = -1;
                decimal num3 = (decimal)odrProdutos["QTA_ESTOQUE"];
                if (oTXTEst != null)
                {
                    num2 = oTXTEst.FindIndex(oItem => oItem.EAN == odrProdutos["COD_PRODUTO"].ToString());
                }
                if (num2 > -1)
                {
                    num3 = oTXTEst[num2].Quantidade;
                    odrProdutos["QTA_ESTOQUE"] = num3;
                }
                string md5 = clsPublicas.CreateMD5(odrProdutos["COD_PRODUTO"].ToString() + Auxiliares.Publicas.objAUX.FormatDec(num3.ToString(), 3, true) + odrProdutos["VALOR_VENDA"].ToString() + odrProdutos["VALOR_PROMOCAO"].ToString());
                if (oTXT != null)
                {
                    index = oTXT.oProdutos.FindIndex(oItem => oItem.EAN == odrProdutos["COD_PRODUTO"].ToString());
                    if (index > -1)
                    {
                        // The comparison runs before the overwrite: the entry always ends up with
                        // the current hash, and the returned flag tells whether it matched.
                        flag = md5 == oTXT.oProdutos[index].MD5;
                        oTXT.oProdutos[index].Status = "A";
                        oTXT.oProdutos[index].MD5 = md5;
                    }
                }
                else
                {
                    oTXT = new eCommerce.TXT_PromoProdutos();
                    oTXT.oProdutos = new List<eCommerce.TXT_PromoProdutos.DadosProdutosMD5>();
                }
                if (index < 0)
                {
                    oTXT.oProdutos.Add(new eCommerce.TXT_PromoProdutos.DadosProdutosMD5(odrProdutos["COD_PRODUTO"].ToString(), md5, "I"));
                }
            }
            catch (Exception exception)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tEComPlus (VerificarMD5WithTXT)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                this.oeComm.onDisplayMessage("EComPlus\n(VerificarMD5WithTXT)\n" + exception.Message, true);
                throw new Exception("EComPlus\n(VerificarMD5WithTXT)\n" + exception.Message);
            }
            return flag;
        }

        /// <summary>
        /// Logs the body of a failed API answer. A body that parses to an error object with
        /// user_message is logged as is, any other body with an "Erro:" prefix. A null oRet or
        /// empty body logs nothing, and a parse exception is shown but not rethrown, so callers
        /// continue.
        /// </summary>
        private void VerificarRetornoAPI(Rootobject oRet)
        {
            if (oRet != null)
            {
                try
                {
                    object json;
                    if (oRet.APIRestResult != string.Empty)
                    {
                        json = this.oJSONAux.GerarJSonToClass<Erro>(oRet.APIRestResult);
                        if ((json != null) && ((json as Erro).user_message != null))
                        {
                            eCommerce._sbLog.AppendLine(" \t" + oRet.APIRestResult);
                        }
                        else
                        {
                            eCommerce._sbLog.AppendLine(" \tErro: " + oRet.APIRestResult);
                        }
                    }
                }
                catch (Exception exception)
                {
                    eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                    this.oeComm.onDisplayMessage("EComPlus\n(VerificarRetornoAPI)\n" + exception.Message, true);
                }
            }
        }

        /// <summary>
        /// Returns the first stock entry's Id for a numeric product id, or a negative code: -1 for
        /// a 200 with an empty body, -500010 for any other status or an empty or unreadable list.
        /// Exceptions are rethrown after -999999 is set, so that value never reaches a caller.
        /// </summary>
        public int JSONGetEstoqueByProductId(int iProductId)
        {
            List<EstoqueRootobject> list;
            int num = -500010;
            try
            {
                ProductRootobject rootobject = new ProductRootobject();
                Rootobject rootobject2 = new Rootobject();
                list = null;
                bool erro = false;
                rootobject2 = this.Comunicar(enumEComPlus_Funcoes.EstoqueListByProductId, iProductId.ToString());
                if (rootobject2 != null)
                {
                    if (rootobject2.RetornoCodigo == 200)
                    {
                        if (rootobject2.APIRestResult == string.Empty)
                        {
                            num = -1;
                        }
                        else
                        {
                            list = this.oJSONAux.GerarJSonToClass<List<EstoqueRootobject>>(rootobject2.APIRestResult);
                            if ((list != null) && (list.Count > 0))
                            {
                                num = list[0].Id;
                            }
                            else
                            {
                                erro = true;
                            }
                        }
                    }
                    else
                    {
                        erro = true;
                    }
                    if (erro)
                    {
                        VerificarRetornoAPI(rootobject2);
                    }
                }
                else
                {
                    num = -500005;
                }
            }
            catch (Exception exception)
            {
                num = -999999;
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                this.oeComm.onDisplayMessage("EComPlus\n(JSONGetEstoqueByProductId)\n" + exception.Message, true);
                throw new Exception("EComPlus\n(JSONGetEstoqueByProductId)\n" + exception.Message);
            }
            return num;
        }

        /// <summary>
        /// Fetches one product by _id; BD_Venda uses its base_price. Returns null for a non-200
        /// answer or an unreadable body, logging it; a 200 with an empty body also returns null,
        /// without logging. Exceptions are rethrown.
        /// </summary>
        public ProdutoId_Retorno JSONGetProdutoById(string sId)
        {
            ProdutoId_Retorno retorno = null;
            try
            {
                Rootobject rootobject = new Rootobject();
                bool erro = false;
                rootobject = this.Comunicar(enumEComPlus_Funcoes.ProdutoId, sId);
                if (rootobject != null)
                {
                    if (rootobject.RetornoCodigo == 200)
                    {
                        if (rootobject.APIRestResult != string.Empty)
                        {
                            retorno = this.oJSONAux.GerarJSonToClass<ProdutoId_Retorno>(rootobject.APIRestResult);
                            if (retorno == null)
                            {
                                erro = true;
                            }
                        }
                    }
                    else
                    {
                        erro = true;
                    }
                    if (erro)
                    {
                        VerificarRetornoAPI(rootobject);
                    }
                }
            }
            catch (Exception exception)
            {
                retorno = null;
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                this.oeComm.onDisplayMessage("EComPlus\n(JSONGetProdutoById)\n" + exception.Message, true);
                throw new Exception("EComPlus\n(JSONGetProdutoById)\n" + exception.Message);
            }
            return retorno;
        }

        /// <summary>
        /// Lists products with one GET products.json. It starts from an empty AllProductssKu, so a
        /// non-200 answer or an empty body returns that empty object with result unset rather than
        /// null.
        /// </summary>
        public AllProductssKu JSONGetProdutoAllSku()
        {
            AllProductssKu retorno = null;
            try
            {
                Rootobject rootobject = new Rootobject();
                retorno = new AllProductssKu();
                bool erro = false;
                rootobject = this.Comunicar(enumEComPlus_Funcoes.ProdutoTodosSku, "");
                if (rootobject != null)
                {
                    if (rootobject.RetornoCodigo == 200)
                    {
                        if (rootobject.APIRestResult != string.Empty)
                        {
                            retorno = this.oJSONAux.GerarJSonToClass<AllProductssKu>(rootobject.APIRestResult);
                        }
                    }
                    else
                    {
                        erro = true;
                    }
                    if (erro)
                    {
                        VerificarRetornoAPI(rootobject);
                    }
                }
                else
                {
                    retorno = null;
                }
            }
            catch (Exception exception)
            {
                retorno = null;
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                this.oeComm.onDisplayMessage("EComPlus\n(JSONGetProdutoAllSku)\n" + exception.Message, true);
                throw new Exception("EComPlus\n(JSONGetProdutoAllSku)\n" + exception.Message);
            }
            return retorno;
        }

        /// <summary>
        /// Looks up a product _id by sku through the {codean} placeholder. Returns the first
        /// match's _id, "-1" for an empty result list, "-500015" for an empty body, "-500020" for
        /// an unreadable body and "-500010" for a non-200 status; exceptions are rethrown. Every
        /// code starts with "-", matching the Substring(0, 1) test in Subir_DadosProdutos.
        /// </summary>
        public string JSONGetProdutoBySku(string sSku)
        {
            ProdutoSku_Retorno retorno;
            Rootobject rootobject;
            string str = "-500010";
            try
            {
                rootobject = new Rootobject();
                retorno = new ProdutoSku_Retorno();
                bool erro = false;
                rootobject = this.Comunicar(enumEComPlus_Funcoes.ProdutoSku, sSku);
                if (rootobject != null)
                {
                    if (rootobject.RetornoCodigo == 200)
                    {
                        if (rootobject.APIRestResult == string.Empty)
                        {
                            str = "-500015";
                        }
                        else
                        {
                            retorno = this.oJSONAux.GerarJSonToClass<ProdutoSku_Retorno>(rootobject.APIRestResult);
                            if (retorno != null)
                            {
                                if ((retorno.result != null) && (retorno.result.Count<ProdutoSkuResult>() > 0))
                                {
                                    str = retorno.result[0]._id;
                                }
                                else
                                {
                                    str = "-1";
                                }
                            }
                            else
                            {
                                str = "-500020";
                                erro = true;
                            }
                        }
                    }
                    else
                    {
                        erro = true;
                    }
                    if (erro)
                    {
                        VerificarRetornoAPI(rootobject);
                    }
                }
                else
                {
                    str = "-500005";
                }
            }
            catch (Exception exception)
            {
                str = "-999999";
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                this.oeComm.onDisplayMessage("EComPlus\n(JSONGetProdutoBySku)\n" + exception.Message, true);
                throw new Exception("EComPlus\n(JSONGetProdutoBySku)\n" + exception.Message);
            }
            return str;
        }

        /// <summary>
        /// Creates or updates one store product from a local row, sending only the groups enabled
        /// in the settings. json first serves as a marker, "OK" once any group filled a field, then
        /// holds the serialized body. With nothing to send, the product code is returned as id with
        /// true and no request. sIdProduct "-1" creates the product, only with Cadastrar, and
        /// receives the new _id; any other id is patched. Failures are logged through
        /// VerificarRetornoAPI.
        /// </summary>
        private bool JSONIncluirAlterarProduto(DataRow drProd, ref string sIdProduct)
        {
            Produto_envio produto_envio;
            Id_Retorno retorno;
            Rootobject rootobject;
            bool flag = false;
            try
            {
                produto_envio = new Produto_envio();
                rootobject = new Rootobject();
                retorno = new Id_Retorno();
                string json = "";
                // base_price is VALOR_VENDA, price is VALOR_PROMOCAO when above zero and
                // VALOR_VENDA otherwise, cost_price is VALOR_PMU_UNIT, each passed through Trunca
                // with 2; 20.00 with promotion 15.90 sends base 20.00 and price 15.90.
                if (this.oDadoseCommerce.Preco)
                {
                    decimal d = (decimal)drProd["VALOR_VENDA"];
                    decimal num2 = (decimal)drProd["VALOR_PROMOCAO"];
                    decimal num3 = (decimal)drProd["VALOR_PMU_UNIT"];
                    d = Auxiliares.Publicas.objAUX.Trunca(d, 2);
                    num2 = Auxiliares.Publicas.objAUX.Trunca(num2, 2);
                    num3 = Auxiliares.Publicas.objAUX.Trunca(num3, 2);
                    produto_envio.base_price = (float)d;
                    produto_envio.price = (float)((num2 > 0M) ? num2 : d);
                    produto_envio.cost_price = (float)num3;
                    json = "OK";
                }
                if (this.oDadoseCommerce.Estoque)
                {
                    // The cast to int drops fractions, so 12.7 is sent as 12, and negative stock
                    // is sent as 0.
                    produto_envio.quantity = (int)((decimal)drProd["QTA_ESTOQUE"]);
                    if (produto_envio.quantity < 0)
                    {
                        produto_envio.quantity = 0;
                    }
                    json = "OK";
                }
                // Catalog fields go only to new products: name from DSC_TECNICO, short description
                // from DSC_PRODUTO, slug and keywords derived from the name, and available set to
                // false.
                if ((sIdProduct == "-1") && this.oDadoseCommerce.Cadastrar)
                {
                    produto_envio.sku = drProd["COD_PRODUTO"].ToString().Trim();
                    produto_envio.name = drProd["DSC_TECNICO"].ToString().ToProper().Trim();
                    produto_envio.short_description = drProd["DSC_PRODUTO"].ToString().ToProper().Trim();
                    produto_envio.slug = (this.GerLinkId(produto_envio.name) ?? "").ToLower();
                    produto_envio.keywords = this.GerKeyWord(produto_envio.name);
                    produto_envio.available = false;
                    json = "OK";
                }
                if (json == "OK")
                {
                    json = "";
                    // GerarClassToJSON gets true as its second argument here, unlike the other
                    // calls in this class; an empty result is reported and no request is made.
                    json = this.oJSONAux.GerarClassToJSON<Produto_envio>(produto_envio, true);
                    if (string.IsNullOrEmpty(json))
                    {
                        this.oeComm.onDisplayMessage("EComPlus\n(JSONIncluirAlterarProduto)\nER-GerarJSON (Prod: " + produto_envio.sku + ")", true);
                    }
                }
                else
                {
                    sIdProduct = drProd["COD_PRODUTO"].ToString().Trim();
                    flag = true;
                }
                // A product not yet in the store is not created while Cadastrar is off, even if
                // price or stock changed; flag stays false and the caller marks its hash entry for
                // another attempt.
                if (!string.IsNullOrEmpty(json) && ((sIdProduct != "-1") || this.oDadoseCommerce.Cadastrar))
                {
                    if (sIdProduct == "-1")
                    {
                        rootobject = this.Comunicar(enumEComPlus_Funcoes.Produto, json);
                        // Creation accepts 200 or 201 (0xc9) and needs an _id in the body; the
                        // patch below counts only 204 (0xcc) as success.
                        if ((rootobject.RetornoCodigo == 200) || (rootobject.RetornoCodigo == 0xc9))
                        {
                            json = rootobject.APIRestResult;
                            retorno = this.oJSONAux.GerarJSonToClass<Id_Retorno>(json);
                            if ((retorno != null) && !string.IsNullOrEmpty(retorno._id))
                            {
                                sIdProduct = retorno._id;
                                flag = true;
                            }
                        }
                    }
                    else
                    {
                        rootobject = this.Comunicar(enumEComPlus_Funcoes.ProdutoAlterar, sIdProduct + "\t" + json);
                        if (rootobject.RetornoCodigo == 0xcc)
                        {
                            flag = true;
                        }
                    }
                    if (!flag)
                    {
                        VerificarRetornoAPI(rootobject);
                    }
                }
            }
            catch (Exception exception)
            {
                flag = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                this.oeComm.onDisplayMessage("EComPlus\n(JSONIncluirAlterarProduto)\n" + exception.Message, true);
                throw new Exception("EComPlus\n(JSONIncluirAlterarProduto)\n" + exception.Message);
            }
            return flag;
        }

        /// <summary>
        /// Sends an order state change, with underscores of the enum name turned into hyphens, so
        /// ready_for_handling becomes ready-for-handling. Success needs status 200 and the body
        /// "true"; other answers are logged and return false. Exceptions are rethrown.
        /// </summary>
        private bool JSONPostPedidos(string sOrderId, enumEComPlus_OrderChange enumStatus)
        {
            Rootobject rootobject;
            bool flag;
            bool erro = false;
            flag = false;
            try
            {
                rootobject = new Rootobject();
                erro = false;
                rootobject = this.Comunicar(enumEComPlus_Funcoes.PedidosAlterarStatus, sOrderId + "\t" + enumStatus.ToString().Replace("_", "-"));
                if (rootobject != null)
                {
                    if (rootobject.RetornoCodigo == 200)
                    {
                        if (rootobject.APIRestResult.ToLower() == "true")
                        {
                            flag = true;
                        }
                        else
                        {
                            erro = true;
                        }
                    }
                    else
                    {
                        erro = true;
                    }
                    if (erro)
                    {
                        VerificarRetornoAPI(rootobject);
                    }
                }
            }
            catch (Exception exception)
            {
                flag = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                this.oeComm.onDisplayMessage("EComPlus\n(JSONPostPedidos)\n" + exception.Message, true);
                throw new Exception("EComPlus\n(JSONPostPedidos)\n" + exception.Message);
            }
            return flag;
        }

        /// <summary>
        /// Posts a fulfillment record with status invoice_issued, the enum name unchanged, and one
        /// flag, to the order whose _id is nro_ecommerce. Accepts 200 or 201 with a body that
        /// parses to an Id_Retorno, returning it with its _id copied to sRecibo; otherwise logs the
        /// answer and returns null. An answer without _id leaves sRecibo empty while the result is
        /// still non-null.
        /// </summary>
        private Id_Retorno JSONPostPedidosInvoice(DataRow oVenda, ref string sRecibo)
        {
            Pedido_Invoice_Envio pedido_Invoice_Envio;
            Rootobject rootobject;
            Id_Retorno retorno = null;
            sRecibo = "";
            try
            {
                pedido_Invoice_Envio = new Pedido_Invoice_Envio();
                rootobject = new Rootobject();
                bool erro = false;
                pedido_Invoice_Envio.status = enumEComPlus_OrderChange.invoice_issued.ToString();
                pedido_Invoice_Envio.flags = new[] { "welsarel-erp" };
                string json = this.oJSONAux.GerarClassToJSON<Pedido_Invoice_Envio>(pedido_Invoice_Envio);
                if (!string.IsNullOrEmpty(json))
                {
                    rootobject = this.Comunicar(enumEComPlus_Funcoes.PedidosInvoice, oVenda["nro_ecommerce"].ToString() + "\t" + json);
                    if (rootobject != null)
                    {
                        if ((rootobject.RetornoCodigo == 200) || (rootobject.RetornoCodigo == 0xc9))
                        {
                            if (rootobject.APIRestResult != string.Empty)
                            {
                                retorno = this.oJSONAux.GerarJSonToClass<Id_Retorno>(rootobject.APIRestResult);
                                if (retorno != null)
                                {
                                    sRecibo = retorno._id ?? "";
                                }

                                erro = retorno == null;
                            }
                            else
                            {
                                erro = true;
                            }
                        }
                        else
                        {
                            erro = true;
                        }
                        if (erro)
                        {
                            VerificarRetornoAPI(rootobject);
                        }
                    }
                }
                else
                {
                    this.oeComm.onDisplayMessage("EComPlus\n(JSONPostPedidosInvoice)\nER-GerarJSON (Pedido-ID: " + oVenda["nro_ecommerce"].ToString() + ")", true);
                }
            }
            catch (Exception exception)
            {
                retorno = null;
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                this.oeComm.onDisplayMessage("EComPlus\n(JSONPostPedidosInvoice)\n" + exception.Message, true);
                throw new Exception("EComPlus\n(JSONPostPedidosInvoice)\n" + exception.Message);
            }
            return retorno;
        }

        /// <summary>
        /// Patches the order's shipping line, whose id BD_Venda stored as idepedidoremessa from
        /// shipping_lines[0]._id, with one invoice numbered by GetInvoiceNumberOrKey("N"). The
        /// value returned is erro: true for a 200 or 204 answer with an empty body, which
        /// Subir_VendasStatus takes as success. A non-empty body or any other status is logged and
        /// returns false.
        /// </summary>
        private bool JSONPostPedidosInvoiceNumero(DataRow oVenda)
        {
            Pedido_Remessa_Envio pedido_Remessa_Envio;
            Rootobject rootobject;
            bool flag;
            bool erro = false;
            try
            {
                pedido_Remessa_Envio = new Pedido_Remessa_Envio();
                rootobject = new Rootobject();
                flag = false;
                string invoiceNumberOrKey = this.GetInvoiceNumberOrKey("N", oVenda);
                this.GetInvoiceNumberOrKey("K", oVenda);
                pedido_Remessa_Envio.invoices = new Invoice[] { new Invoice { number = invoiceNumberOrKey } };
                string json = this.oJSONAux.GerarClassToJSON<Pedido_Remessa_Envio>(pedido_Remessa_Envio);
                if (!string.IsNullOrEmpty(json))
                {
                    rootobject = this.Comunicar(enumEComPlus_Funcoes.PedidosInvoiceNumero, oVenda["nro_ecommerce"].ToString() + "\t" + oVenda["ide_pedido_remessa"].ToString() + "\t" + json);
                    if (rootobject != null)
                    {
                        if ((rootobject.RetornoCodigo == 200) || (rootobject.RetornoCodigo == 0xcc))
                        {
                            erro = rootobject.APIRestResult == string.Empty;
                            flag = !erro;
                        }
                        else
                        {
                            flag = true;
                        }
                        if (flag)
                        {
                            VerificarRetornoAPI(rootobject);
                        }
                    }
                }
                else
                {
                    this.oeComm.onDisplayMessage("EComPlus\n(JSONPostPedidosInvoiceNumero)\nER-GerarJSON (Pedido-ID: " + oVenda["nro_ecommerce"].ToString() + ")", true);
                }
            }
            catch (Exception exception)
            {
                erro = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                this.oeComm.onDisplayMessage("EComPlus\n(JSONPostPedidosInvoiceNumero)\n" + exception.Message, true);
                throw new Exception("EComPlus\n(JSONPostPedidosInvoiceNumero)\n" + exception.Message);
            }
            return erro;
        }

        /// <summary>
        /// Posts the hidden metafield value that JSONGetPedidos excludes, which takes the order out
        /// of future downloads. The value returned is true for a 200 or 201 answer with a non-empty
        /// body; an empty body on those statuses, and any other status, are logged through
        /// VerificarRetornoAPI and return false. Baixar_Vendas does not use the result.
        /// </summary>
        private bool JSONPostPedidosProntoParaManuseio(string sOrderId)
        {
            Rootobject rootobject;
            Pedido_Baixado_Envio pedido_Baixado_Envio;
            bool flag;
            bool erro = false;
            try
            {
                rootobject = new Rootobject();
                pedido_Baixado_Envio = new Pedido_Baixado_Envio();
                flag = false;
                pedido_Baixado_Envio.value = "welsarel:complete";
                string json = this.oJSONAux.GerarClassToJSON<Pedido_Baixado_Envio>(pedido_Baixado_Envio);
                if (!string.IsNullOrEmpty(json))
                {
                    rootobject = this.Comunicar(enumEComPlus_Funcoes.PedidosProntoParaManuseio, sOrderId + "\t" + json);
                    if (rootobject != null)
                    {
                        if ((rootobject.RetornoCodigo == 200) || (rootobject.RetornoCodigo == 0xc9))
                        {
                            if (!string.IsNullOrEmpty(rootobject.APIRestResult))
                            {
                                erro = true;
                            }
                            else
                            {
                                flag = true;
                            }
                        }
                        else
                        {
                            flag = true;
                        }
                        if (flag)
                        {
                            VerificarRetornoAPI(rootobject);
                        }
                    }
                }
                else
                {
                    this.oeComm.onDisplayMessage("EComPlus\n(JSONPostPedidosProntoParaManuseio)\nER-GerarJSON (Pedido-ID: " + sOrderId + ")", true);
                }
            }
            catch (Exception exception)
            {
                erro = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                this.oeComm.onDisplayMessage("EComPlus\n(JSONPostPedidosProntoParaManuseio)\n" + exception.Message, true);
                throw new Exception("EComPlus\n(JSONPostPedidosProntoParaManuseio)\n" + exception.Message);
            }
            return erro;
        }

        /// <summary>
        /// Patches the order's shipping line with the label's tracking code and a tracking link
        /// built from the same code. Returns true only for a 200 or 204 answer with an empty body;
        /// anything else is logged and returns false. sRecibo is not written.
        /// </summary>
        private bool JSONPostPedidosTracking(DataRow drVenda, ref string sRecibo)
        {
            Pedido_Remessa_Tracking_Envio pedido_Remessa_Tracking_Envio;
            Rootobject rootobject;
            bool flag;
            bool erro = false;
            try
            {
                pedido_Remessa_Tracking_Envio = new Pedido_Remessa_Tracking_Envio();
                rootobject = new Rootobject();
                flag = false;
                pedido_Remessa_Tracking_Envio.tracking_codes = new[] { new Tracking_Codes { 
                    code = drVenda["nro_track"].ToString(), link = "https://www.linkcorreios.com.br/?id=" + drVenda["nro_track"].ToString()
                } };
                string json = this.oJSONAux.GerarClassToJSON<Pedido_Remessa_Tracking_Envio>(pedido_Remessa_Tracking_Envio);
                if (!string.IsNullOrEmpty(json))
                {
                    rootobject = this.Comunicar(enumEComPlus_Funcoes.PedidosTracking, drVenda["nro_ecommerce"].ToString() + "\t" + drVenda["ide_pedido_remessa"].ToString() + "\t" + json);
                    if (rootobject != null)
                    {
                        if ((rootobject.RetornoCodigo == 200) || (rootobject.RetornoCodigo == 0xcc))
                        {
                            erro = rootobject.APIRestResult == string.Empty;
                            flag = !erro;
                        }
                        else
                        {
                            flag = true;
                        }
                        if (flag)
                        {
                            VerificarRetornoAPI(rootobject);
                        }
                    }
                }
                else
                {
                    this.oeComm.onDisplayMessage("EComPlus\n(JSONPostPedidos)\nER-GerarJSON (Pedido-ID: " + drVenda["nro_ecommerce"].ToString() + ")", true);
                }
            }
            catch (Exception exception)
            {
                erro = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                this.oeComm.onDisplayMessage("EComPlus\n(JSONPostPedidosTracking)\n" + exception.Message, true);
                throw new Exception("EComPlus\n(JSONPostPedidosTracking)\n" + exception.Message);
            }
            return erro;
        }

        /// <summary>
        /// Sends VALOR_VENDA as list price and VALOR_PROMOCAO as costPrice, both passed through
        /// Trunca with 2, with markup 0, to the Preco address with the product id appended. Returns
        /// true only for a 200 answer with an empty body; other answers are logged and return
        /// false. Exceptions are rethrown.
        /// </summary>
        private bool JSONPutPreco(string sIdProduct, DataRow drProd)
        {
            Rootobject rootobject;
            bool flag;
            bool erro = false;
            try
            {
                PrecoRootobject rootobject2 = new PrecoRootobject();
                rootobject = new Rootobject();
                flag = false;
                decimal d = (decimal)drProd["VALOR_VENDA"];
                decimal num2 = (decimal)drProd["VALOR_PROMOCAO"];
                d = Auxiliares.Publicas.objAUX.Trunca(d, 2);
                num2 = Auxiliares.Publicas.objAUX.Trunca(num2, 2);
                decimal num3 = 100M - ((num2 / d) * 100M);
                num3 = Auxiliares.Publicas.objAUX.Trunca(num3, 2);
                rootobject2.markup = 0f;
                rootobject2.listPrice = (float)d;
                rootobject2.costPrice = (float)num2;
                string json = this.oJSONAux.GerarClassToJSON<PrecoRootobject>(rootobject2);
                if (!string.IsNullOrEmpty(json))
                {
                    rootobject = this.Comunicar(enumEComPlus_Funcoes.Preco, sIdProduct + "\t" + json);
                    if (rootobject != null)
                    {
                        if (rootobject.RetornoCodigo == 200)
                        {
                            if (rootobject.APIRestResult.ToLower() == string.Empty)
                            {
                                erro = true;
                            }
                            else
                            {
                                flag = true;
                            }
                        }
                        else
                        {
                            flag = true;
                        }
                        if (flag)
                        {
                            VerificarRetornoAPI(rootobject);
                        }
                    }
                }
                else
                {
                    this.oeComm.onDisplayMessage("EComPlus\n(JSONPutPreco)\nER-GerarJSON (Prod: " + drProd["COD_PRODUTO"] + ")", true);
                }
            }
            catch (Exception exception)
            {
                erro = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                this.oeComm.onDisplayMessage("EComPlus\n(JSONPutPreco)\n" + exception.Message, true);
                throw new Exception("EComPlus\n(JSONPutPreco)\n" + exception.Message);
            }
            return erro;
        }

        /// <summary>
        /// Fetches one order in full by _id. Every non-empty body is appended to a daily file
        /// EComPlus_PEDIDOID_&lt;date&gt;.TXT in the working directory before parsing. Returns null
        /// for a non-200 answer, an empty body or an unreadable body, after logging it; exceptions
        /// are rethrown.
        /// </summary>
        private Pedido_Retorno JSONGetPedidoId(string orderId)
        {
            Rootobject rootobject;
            Pedido_Retorno pedido_Retorno = null;
            try
            {
                rootobject = new Rootobject();
                bool erro = false;
                rootobject = this.Comunicar(enumEComPlus_Funcoes.PedidosId, orderId);
                if (rootobject != null)
                {
                    // With the Debug flag in online.ini set to S and EComPlus_getpedidoid.txt
                    // present, the real answer is replaced by that file's content with status 200;
                    // the request itself is still sent.
                    string sDado = "N";
                    // Debug
                    Auxiliares.Publicas.objINI.VarInis("Debug", "OBDALIN eCommerce EComPlus", ref sDado, Path.Combine(Environment.CurrentDirectory, "online.ini"), "R");
                    if ((sDado == "S") && File.Exists("EComPlus_getpedidoid.txt"))
                    {
                        rootobject.RetornoCodigo = 200;
                        rootobject.APIRestResult = File.ReadAllText("EComPlus_getpedidoid.txt");
                    }

                    if (rootobject.RetornoCodigo == 200)
                    {
                        if (rootobject.APIRestResult != string.Empty)
                        {
                            File.AppendAllText("EComPlus_PEDIDOID_" + Auxiliares.Publicas.objDATA.DToS(DateTime.Now) + ".TXT", rootobject.APIRestResult + "\n\n");
                            pedido_Retorno = this.oJSONAux.GerarJSonToClass<Pedido_Retorno>(rootobject.APIRestResult);
                            erro = pedido_Retorno == null;
                            // In that debug mode, when EComPlus_getpedidos.txt also exists, the
                            // checkout date is moved to today keeping its time, and the first
                            // buyer's _id gets a "4-" prefix.
                            if (!erro && (sDado == "S") && File.Exists("EComPlus_getpedidos.txt"))
                            {
                                string var_date_time = "";
                                if (pedido_Retorno.payments_history != null)
                                {
                                    // Ajusta Data
                                    var_date_time = GetDataFromPedido(pedido_Retorno, true);
                                }
                                if (var_date_time == string.Empty)
                                {
                                    var_date_time = _oData.DToST(DateTime.Now, false);
                                }
                                pedido_Retorno.buyers[0]._id = "4-" + pedido_Retorno.buyers[0]._id;
                            }
                        }
                        else
                        {
                            erro = true;
                        }
                    }
                    else
                    {
                        erro = true;
                    }
                    if (erro)
                    {
                        VerificarRetornoAPI(rootobject);
                    }
                }
            }
            catch (Exception exception)
            {
                pedido_Retorno = null;
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                this.oeComm.onDisplayMessage("EComPlus\n(JSONGetPedidoId)\n" + exception.Message, true);
                throw new Exception("EComPlus\n(JSONGetPedidoId)\n" + exception.Message);
            }
            return pedido_Retorno;
        }

        /// <summary>
        /// Asks for orders whose current financial status is paid and whose hidden metafield
        /// differs from the value JSONPostPedidosProntoParaManuseio posts, so orders already
        /// downloaded are skipped. Bodies are appended to a daily
        /// EComPlus_PEDIDOS_&lt;date&gt;.TXT, the same debug override applies with
        /// EComPlus_getpedidos.txt, and null is returned after logging for a non-200, empty or
        /// unreadable answer.
        /// </summary>
        private Pedidos_Retorno JSONGetPedidos()
        {
            Rootobject rootobject;
            Pedidos_Retorno pedidos_Retorno = null;
            try
            {
                rootobject = new Rootobject();
                bool erro = false;
                rootobject = this.Comunicar(enumEComPlus_Funcoes.PedidosStatus, $"financial_status.current={enumEComPlus_OrderStatus.paid.ToString().Replace("_", "-")}&hidden_metafields.value!=welsarel:complete");
                if (rootobject != null)
                {
                    string sDado = "N";
                    // Debug
                    Auxiliares.Publicas.objINI.VarInis("Debug", "OBDALIN eCommerce EComPlus", ref sDado, Path.Combine(Environment.CurrentDirectory, "online.ini"), "R");
                    if ((sDado == "S") && File.Exists("EComPlus_getpedidos.txt"))
                    {
                        rootobject.RetornoCodigo = 200;
                        rootobject.APIRestResult = File.ReadAllText("EComPlus_getpedidos.txt");
                    }

                    if (rootobject.RetornoCodigo == 200)
                    {
                        if (rootobject.APIRestResult != string.Empty)
                        {
                            File.AppendAllText("EComPlus_PEDIDOS_" + Auxiliares.Publicas.objDATA.DToS(DateTime.Now) + ".TXT", rootobject.APIRestResult + "\n\n");
                            pedidos_Retorno = this.oJSONAux.GerarJSonToClass<Pedidos_Retorno>(rootobject.APIRestResult);
                            if (pedidos_Retorno == null)
                            {
                                erro = true;
                            }
                        }
                        else
                        {
                            erro = true;
                        }
                    }
                    else
                    {
                        erro = true;
                    }
                    if (erro)
                    {
                        VerificarRetornoAPI(rootobject);
                    }
                }
            }
            catch (Exception exception)
            {
                pedidos_Retorno = null;
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                this.oeComm.onDisplayMessage("EComPlus\n(JSONGetPedidos)\n" + exception.Message, true);
                throw new Exception("EComPlus\n(JSONGetPedidos)\n" + exception.Message);
            }
            return pedidos_Retorno;
        }

        /// <summary>
        /// Returns true without preparing anything; Comunicar creates its request on every call.
        /// </summary>
        public bool IniciarWC(IWin32Window wTela, Auxiliares.Auxiliar.TipoConexao tpConexao = Auxiliares.Auxiliar.TipoConexao.BancoLocal)
        {
            bool flag = false;
            try
            {
                flag = true;
            }
            catch (Exception exception)
            {
                this.ReiniciarWC();
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsEComPlus.IniciarWC");
                eCommerce._sbLog.AppendLine(" \t\t\t" + exception.Message);
                this._sMensagem = "IniciarWC: \n" + exception.Message;
                this.oeComm.onDisplayMessage("EComPlus\n" + exception.Message, true);
                throw new Exception("WC-IniciarWC - \n" + exception.Message);
            }
            return flag;
        }

        /// <summary>
        /// Drops the last request object; Executar calls it at the end of every pass.
        /// </summary>
        public void ReiniciarWC()
        {
            this._apiEComPlus = null;
        }

        /// <summary>
        /// Has the RemoteCertificateValidationCallback signature and accepts a server certificate
        /// only when the TLS handshake reported no policy errors.
        /// </summary>
        public bool ValidateServerCertificate(object sender, X509Certificate certificate, X509Chain chain, SslPolicyErrors sslPolicyErrors)
        {
            return sslPolicyErrors == SslPolicyErrors.None;
        }

        /// <summary>
        /// Request of the most recent Comunicar call, replaced on each call, so one instance runs
        /// one request at a time.
        /// </summary>
        private HttpWebRequest _apiEComPlus;
        /// <summary>
        /// Serializer for every JSON body and for the XML hash store and stock export.
        /// </summary>
        private clsXMLJSonClass oJSONAux;
        /// <summary>
        /// Host object supplying message display, the parent window and the connection choice; it
        /// must be assigned before use.
        /// </summary>
        public eCommerce oeComm;
        /// <summary>
        /// Settings of this integration; Comunicar writes Token and TokenValidade into it.
        /// </summary>
        public eCommerce.eCommerceAtivos oDadoseCommerce;
        /// <summary>
        /// Last error text set by Comunicar, Executar or IniciarWC.
        /// </summary>
        public string _sMensagem = "";
        /// <summary>
        /// Date formatting helper for the checkout date text in GetDataFromPedido and
        /// JSONGetPedidoId.
        /// </summary>
        public Data _oData = new Data();

        /// <summary>
        /// Administrative actions dispatched by FuncaoAdministrativa.
        /// </summary>
        public enum enumEComPlus_ADM
        {
            [Description("Correios - Etiqueta/Rastreio")]
            Correios
        }

        /// <summary>
        /// Operations Comunicar can perform. Each name must match a member of enumEComPlus_Metodos,
        /// where verb and path live; the descriptions here are readable labels.
        /// </summary>
        public enum enumEComPlus_Funcoes
        {
            [Description("Dados das Categorias")]
            CategoryTree,
            [Description("Dados das Marcas")]
            BrandList,
            [Description("Estoque")]
            Estoque,
            [Description("Estoque Pelo Id do Produto")]
            EstoqueListByProductId,
            [Description("Busca o Token para as Transações")]
            GetToken,
            [Description("Pedidos Alterar Status")]
            PedidosAlterarStatus,
            [Description("Pedidos Por Descrição")]
            PedidosDescricao,
            [Description("Pedido (Detalhe)")]
            PedidosId,
            [Description("Pedido (Finalizado)")]
            PedidosInvoice,
            [Description("Pedido (COO, CCFE e Nr Nota)")]
            PedidosInvoiceNumero,
            [Description("Pedido (Pronto para Manuseio)")]
            PedidosProntoParaManuseio,
            [Description("Pedidos Por Status")]
            PedidosStatus,
            [Description("Pedidos Atualizar Número do Correio")]
            PedidosTracking,
            [Description("Preços")]
            Preco,
            [Description("Incluir Produtos")]
            Produto,
            [Description("Alterar Dados do Produto")]
            ProdutoAlterar,
            [Description("Produtos Id")]
            ProdutoId,
            [Description("Produtos Sku")]
            ProdutoSku,
            [Description("Produtos Todos Sku")]
            ProdutoTodosSku,
            [Description("Especificação Por Atributo")]
            Specifications
        }

        /// <summary>
        /// Verb and path of each operation, read by Comunicar from the Description as "VERB path".
        /// Braced names are placeholders filled from the tab fields of sDadosEnvio, and paths are
        /// relative to the configured URL except Preco, which holds a full address.
        /// </summary>
        public enum enumEComPlus_Metodos
        {
            [Description("GET categories.json")]
            CategoryTree,
            [Description("GET brands.json")]
            BrandList,
            [Description("PUT logistics/pvt/inventory/skus/{skuId}/warehouses/{warehouseId}")]
            Estoque,
            [Description("GET catalog_system/pvt/sku/stockkeepingunitByProductId/")]
            EstoqueListByProductId,
            [Description("POST _authenticate.json")]
            GetToken,
            [Description("POST oms/pvt/orders/{orderId}/changestate/")]
            PedidosAlterarStatus,
            [Description("GET oms/pvt/orders?f_statusDescription=")]
            PedidosDescricao,
            [Description("GET orders/{_id}.json")]
            PedidosId,
            [Description("POST orders/{_id}/fulfillments.json")]
            PedidosInvoice,
            [Description("PATCH orders/{_id}/shipping_lines/{shipping_line_id}.json")]
            PedidosInvoiceNumero,
            [Description("POST orders/{_id}/hidden_metafields.json")]
            PedidosProntoParaManuseio,
            [Description("GET orders.json?")]
            PedidosStatus,
            [Description("PATCH orders/{_id}/shipping_lines/{shipping_line_id}.json")]
            PedidosTracking,
            [Description("PUT https://api.vtex.com/{nomedaconta}/pricing/prices/")]
            Preco,
            [Description("POST products.json")]
            Produto,
            [Description("PATCH products/{_id}.json")]
            ProdutoAlterar,
            [Description("GET products/{product_id}.json")]
            ProdutoId,
            [Description("GET products.json?sku={codean}")]
            ProdutoSku,
            [Description("GET products.json")]
            ProdutoTodosSku,
            [Description("GET catalog_system/pub/specification/field/listByCategoryId/categoryId")]
            Specifications
        }

        /// <summary>
        /// State names used by JSONPostPedidos, which replaces underscores with hyphens, and by
        /// JSONPostPedidosInvoice, which sends invoice_issued as written.
        /// </summary>
        public enum enumEComPlus_OrderChange
        {
            invoice_issued,
            order_completed,
            start_handling,
            handling,
            ready_for_handling,
            cancel
        }

        /// <summary>
        /// Financial status used to filter orders, compared and sent as "paid".
        /// </summary>
        public enum enumEComPlus_OrderStatus
        {
            paid
        }
    }
}
