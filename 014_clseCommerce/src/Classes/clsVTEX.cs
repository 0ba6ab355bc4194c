/*
 * Synchronizes a store system with a VTEX account through its REST API and two SQL connections
 * (local and Nuvem). Executar drives each run. In upload mode it pushes changed products (create,
 * stock, price), posts invoices for paid sales and tracking numbers for labelled ones, then
 * updates local status columns. In download mode it pages ready-for-handling orders, writes
 * customer, sale and delivery rows, and moves each saved order to start-handling. Every HTTP call
 * goes through Comunicar, which turns an enumVTEX_Funcoes value plus a tab-separated argument
 * string into verb, URL and body, while static commands, a per-product hash control file and the
 * eCommerce stop flags are shared by all steps.
 */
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
using Auxiliares;
using clseCommerce.Classes;
using clseCommerce.DTO;
using clseCommerce.Forms;
using JSON = clseCommerce.Classes.JSON;

namespace clseCommerce.Classes
{
    /// <summary>
    /// Holds one account's settings in oDadoseCommerce and the host in oeComm. Both must be
    /// assigned before Executar or any public call, since every error path reports through oeComm
    /// and every request reads URL, key and token from oDadoseCommerce.
    /// </summary>
    internal class clsVTEX
    {
        /// <summary>
        /// Request object of the most recent Comunicar call. Each call replaces it, and ReiniciarWC
        /// sets it to null at the end of every Executar.
        /// </summary>
        private HttpWebRequest _apiVTEX;

        /// <summary>
        /// Last error text, written by Comunicar, IniciarWC and Executar; it is overwritten, not
        /// appended.
        /// </summary>
        public string _sMensagem = "";

        /// <summary>
        /// Serializer helper used both for JSON bodies and for the XML control and stock files; it
        /// is created in the constructor.
        /// </summary>
        private Auxiliares.clsXMLJSonClass oJSONAux;

        /// <summary>
        /// Date formatter used by BD_Venda and JSONGetPedidoId; the other methods use the static
        /// eCommerce._oData instead.
        /// </summary>
        public Auxiliares.Data _oData = new Auxiliares.Data();

        /// <summary>
        /// Host object used for every on-screen message, and for the connection choice and owner
        /// window in FuncaoAdministrativa.
        /// </summary>
        public eCommerce oeComm;

        /// <summary>
        /// Settings of the account being served: base and price URLs, key, token, account name,
        /// feature flags, and the Codigo stored with every sale row.
        /// </summary>
        public eCommerce.eCommerceAtivos oDadoseCommerce;

        /// <summary>
        /// Only the serializer is built here; oeComm and oDadoseCommerce stay null until the caller
        /// sets them.
        /// </summary>
        public clsVTEX()
        {
            oJSONAux = new Auxiliares.clsXMLJSonClass();
        }

        /// <summary>
        /// Writes a new e-commerce status and receipt for one local sale row, using SqlParameters
        /// on the shared local command. Subir_VendasStatus calls it with "Q" after an invoice post.
        /// Any exception is shown and turned into false.
        /// </summary>
        private bool BD_AlteraStatuseCommerce(string sStatus, DataRow drVenda, string sRecibo)
        {
            var bRetorno = false;

            try
            {
                var sSQL = "";
                sSQL += clsComandos.UpdateStatuseCommerce();

                //Apurar Nota/Key
                var sNro = GetInvoiceNumberOrKey("K", drVenda);
                // The control number is chosen exactly as JSONPostPedidosInvoice chooses
                // invoiceNumber: "K" first, then "N" when that gives null or empty. This keeps the
                // stored value equal to what was sent.
                if (string.IsNullOrEmpty(sNro)) sNro = GetInvoiceNumberOrKey("N", drVenda);

                // dta_orcamento must hold a DateTime; any other value makes the cast throw, which
                // lands in the catch and returns false.
                var sDta = eCommerce._oData.DToST((DateTime) drVenda["dta_orcamento"]);

                // Parameters are cleared first because this command object is static and shared by
                // every local query in the class.
                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.CommandText = sSQL;
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codloja", Almevik.ProPublicas.sCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroorcamento", drVenda["nro_orcamento"].ToString());
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@dtaorcamento", sDta);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroecommerce", drVenda["nro_ecommerce"].ToString());
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codecommerce", oDadoseCommerce.Codigo);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@stsecommerce", sStatus);
                // An empty receipt is replaced by the literal text ide_recibo_pedido. This happens
                // when Subir_VendasStatus received the receipt-less result that
                // JSONPostPedidosInvoice builds for a 404.
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@iderecibopedido",
                    sRecibo != string.Empty ? sRecibo : "ide_recibo_pedido");
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nrocontrole", sNro);

                bRetorno = clsPublicas._oAdoLocal.GenericExecSqlNonQuery(clsPublicas._oComandoLocal);
            }
            catch (Exception ex)
            {
                bRetorno = false;
                oeComm.onDisplayMessage("VTEX\n(BD.BD_AlteraStatuseCommerce)\n" + ex.Message, true);
            }

            return bRetorno;
        }

        /// <summary>
        /// Records the label state of a sale after Subir_Etiquetas posted its tracking number.
        /// Unlike the status update above, the status and receipt are passed into
        /// UpdateEtiquetaeCommerce to build the SQL text. The store, date, account and nro_track
        /// keys are bound as parameters.
        /// </summary>
        private bool BD_AlteraStatusTrack(string sStatus, string sRecibo, DataRow drVenda)
        {
            var bRetorno = false;

            try
            {
                var sSQL = "";
                sSQL += clsComandos.UpdateEtiquetaeCommerce(sStatus, sRecibo);

                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.CommandText = sSQL;

                var sDta = eCommerce._oData.DToST((DateTime) drVenda["dta_orcamento"]);

                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codloja", Almevik.ProPublicas.sCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroorcamento", drVenda["nro_orcamento"].ToString());
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@dtaorcamento", sDta);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroecommerce", drVenda["nro_ecommerce"].ToString());
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codecommerce", oDadoseCommerce.Codigo);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@stsecommerce", sStatus);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nrotrack", drVenda["nro_track"].ToString());

                bRetorno = clsPublicas._oAdoLocal.GenericExecSqlNonQuery(clsPublicas._oComandoLocal);
            }
            catch (Exception ex)
            {
                bRetorno = false;
                oeComm.onDisplayMessage("VTEX\n(BD.BD_AlteraStatusTrack)\n" + ex.Message, true);
            }

            return bRetorno;
        }

        /// <summary>
        /// Builds a customer (DTOCliente) and a delivery address (DTOEntrega) from an order's
        /// profile and shipping data. It inserts the customer on the Nuvem connection, looks up its
        /// code by the cnpjcpf document and, when the databases differ, inserts it locally too.
        /// Returns the customer code, or "ERRO" on failure. oENT is always replaced, so the caller
        /// gets the address even when the insert fails.
        /// </summary>
        private string BD_Cliente(JSON.Pedidos_Retorno02.Rootobject oPed, ref DTOEntrega oENT)
        {
            var oC = new DTOCliente();
            oENT = new DTOEntrega();

            var sRetorno = "ERRO";

            var sSQL = "";
            string sSQL2;
            var sDDD = "";
            // sFonelocal is not a phone field: it labels the current stage. It holds "NUVEM" until
            // the Nuvem insert and code lookup finish, then "LOCAL". The catch blocks use it to
            // decide whether to fail and to say where the failure happened.
            string sCel = "", sFone = "", sFonelocal = "NUVEM";
            sSQL2 = "";

            string id = "", ie = "";
            {
                sSQL += clsComandos.InsertCliente();

                if (oPed.clientProfileData.phone != null)
                {
                    // Strips brackets, dots, dashes and spaces. For example, "(11) 98765-4321"
                    // becomes "11987654321", 11 digits, which takes the longer-than-10 branch
                    // below and ends up whole in sCel with sDDD empty.
                    sFone = oPed.clientProfileData.phone.Replace(")", "").Replace("(", "").Replace(".", "")
                        .Replace("-", "").Replace(" ", "").Trim();
                    // Once "+55" appears anywhere, the first three characters are dropped. So
                    // "+551133334444" becomes "1133334444", whose 10 digits give sDDD "11" and
                    // sFone "33334444".
                    if (sFone.IndexOf("+55") > -1) sFone = sFone.Substring(3);

                    if (sFone.IndexOf("+") > -1)
                    {
                        // Any other number still holding a "+" is kept as a fixed-line number cut
                        // to at most 15 characters. PadRight(20) keeps Substring(0, 15) from
                        // throwing on short input.
                        sFone = sFone.PadRight(20).Substring(0, 15).Trim();
                    }
                    else if (sFone.Length > 3)
                    {
                        // A single leading zero is dropped before the length checks, so
                        // "011987654321" is handled like "11987654321". After that, 9 digits count
                        // as a mobile number without area code, and 4 to 8 digits stay in sFone
                        // with no DDD. Numbers of 3 or fewer characters skip this block unchanged.
                        if (sFone.Substring(0, 1) == "0") sFone = sFone.Substring(1);

                        if (sFone.Length == 9)
                        {
                            sCel = sFone;
                            sFone = "";
                        }
                        else if (sFone.Length == 10)
                        {
                            sDDD = sFone.Substring(0, 2);
                            sFone = sFone.Substring(2);
                        }
                        else if (sFone.Length > 10)
                        {
                            // Longer numbers keep only their last 11 digits; for example,
                            // "5511987654321" gives "11987654321". The two substrings are joined
                            // back unchanged, so all 11 digits become the mobile number and DDD
                            // and phone are cleared.
                            sFone = RightStr(sFone, 11);

                            sCel = sFone.Substring(0, 2).Trim() + sFone.Substring(2).Trim();
                            sFone = "";
                            sDDD = "";
                        }
                    }
                }

                oC.bairro = oPed.shippingData.address.neighborhood;
                oC.cnpjcpf = oPed.clientProfileData.document;
                // When the personal document is empty, corporateDocument is used; the cast assumes
                // that value is a string.
                if (string.IsNullOrEmpty(oC.cnpjcpf)) oC.cnpjcpf = (string) oPed.clientProfileData.corporateDocument;
                oC.codloja = Almevik.ProPublicas.sCodLoja;
                oC.complemento = (oPed.shippingData.address.complement ?? "").ToString();
                oC.municipio = oPed.shippingData.address.city;
                oC.nomelogradouro = oPed.shippingData.address.street;
                oC.nrocelular = sCel;
                oC.nrocep = oPed.shippingData.address.postalCode;
                oC.nroddd = sDDD;
                oC.nrofone = sFone;
                oC.nroimovel = oPed.shippingData.address.number;
                // First and last names are trimmed separately and joined with a space. If either
                // is missing, the result keeps that separating space at the start or end.
                oC.razaosocial = (oPed.clientProfileData.firstName ?? "").ToString().Trim() + " " +
                                 (oPed.clientProfileData.lastName ?? "").ToString().Trim();
                oC.uf = oPed.shippingData.address.state;


                oENT.bairro = oPed.shippingData.address.neighborhood;
                oENT.codloja = oC.codloja;
                oENT.complemento = (oPed.shippingData.address.complement ?? "").ToString();
                oENT.municipio = oPed.shippingData.address.city;
                oENT.nomelogradouro = oPed.shippingData.address.street;
                oENT.nrocelular = sCel;
                oENT.nrocep = oC.nrocep;
                oENT.nroddd = sDDD;
                oENT.nrofone = sFone;
                oENT.nroimovel = oC.nroimovel;
                oENT.uf = oC.uf;
                // The receiver's name becomes the delivery reference, with the "Recebedor(a): "
                // prefix added only when a name is present.
                oENT.dscreferencia = oPed.shippingData.address.receiverName;
                if (!string.IsNullOrEmpty(oENT.dscreferencia))
                    oENT.dscreferencia = "Recebedor(a): " + oENT.dscreferencia;


                // ParameterReplace writes oC's values into the SQL text itself, so the Nuvem
                // command runs with an empty parameter list.
                DTOCliente.ParameterReplace(ref sSQL, oC);

                clsPublicas._oComandoNuvem.Parameters.Clear();
                clsPublicas._oComandoNuvem.CommandText = sSQL;
                try
                {
                    // Success needs both the insert to report true and the lookup to return a
                    // non-empty id and ie. A failed lookup throws into the general catch, which
                    // returns "ERRO". An insert that returns false throws nothing and leaves
                    // sRetorno at "ERRO".
                    if (clsPublicas._oAdoNuvem.GenericExecSqlNonQuery(clsPublicas._oComandoNuvem))
                        if (clsPublicas.PegaCodigoClienteConsumidorFromCNPJCPF(ref id, ref ie, oC.cnpjcpf) &&
                            id != string.Empty && ie != string.Empty)
                        {
                            sRetorno = id;
                        }
                        else
                        {
                            throw new Exception("PegaCodigoClienteConsumidorFromCNPJCPF: \n" +
                                                "sSQL: " + oC.cnpjcpf + " \\ " + id + "\n" +
                                                "cod_consumidor: " + ie);
                        }

                    sFonelocal = "LOCAL";

                    // The local copy is written only when the two connections are different
                    // databases (_bMesmoBco false) and a real code was found. The code and ie
                    // found on the Nuvem side are passed into the local insert text.
                    if (!clsPublicas._bMesmoBco && sRetorno != string.Empty && sRetorno != "ERRO")
                    {
                        sSQL2 = "";
                        sSQL2 += clsComandos.InsertCliente(sRetorno, ie);

                        DTOCliente.ParameterReplace(ref sSQL2, oC);

                        clsPublicas._oComandoLocal.Parameters.Clear();
                        clsPublicas._oComandoLocal.CommandText = sSQL2;
                        clsPublicas._oAdoLocal.GenericExecSqlNonQuery(clsPublicas._oComandoLocal);
                    }
                }
                catch (SqlException sql_ex)
                {
                    // SqlExceptions with either of these two error numbers are ignored once the
                    // stage is "LOCAL", so the code already found is returned. The same numbers
                    // during the Nuvem stage, or any other number, yield "ERRO", a message, and a
                    // log line holding both SQL texts.
                    if ((sql_ex.Number != 2627 && sql_ex.Number != 547) || sFonelocal != "LOCAL")
                    {
                        sRetorno = "ERRO";
                        oeComm.onDisplayMessage("VTEX\n(BD.BD_Cliente-" + sFonelocal + ".CLIENTE)\n" + sql_ex.Message, true);

                        // The log file path is relative to the current directory, and the file is
                        // only ever appended to.
                        File.AppendAllText("ERRO_VTEX.TXT",
                            DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + sFonelocal + ": " + sql_ex.Message +
                            "\nNUVEM: " + sSQL +
                            "\nLOCAL: " + sSQL2);
                    }
                }
                catch (Exception ex)
                {
                    sRetorno = "ERRO";
                    oeComm.onDisplayMessage("VTEX\n(BD.BD_Cliente-" + sFonelocal + ".CLIENTE)\n" + ex.Message, true);

                    File.AppendAllText("ERRO_VTEX.TXT",
                        DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + sFonelocal + ": " + ex.Message +
                        "\nNUVEM: " + sSQL +
                        "\nLOCAL: " + sSQL2);
                }
            }

            return sRetorno;
        }

        /// <summary>
        /// Loads the local e-commerce sales of the current store and account that
        /// SelectVendasCorreios selects with its two filter fragments, from a 15-day window.
        /// Returns true on any successful read, including zero rows, because the count test accepts
        /// 0. drVendas stays null on failure.
        /// </summary>
        private bool BD_EtiquetasGeradas(ref DataRowCollection drVendas)
        {
            var bRetorno = false;
            drVendas = null;

            try
            {
                DataTable dt;
                Exception ex;

                var sSQL = "";

                ex = null;

                clsPublicas._oComandoLocal.Parameters.Clear();
                sSQL += clsComandos.SelectVendasCorreios("<> ''", "<> 'E'");

                // The cut-off is today's date minus 15 days at 00:00:00, with the date part
                // formatted by DToS.
                var sDtaDown = eCommerce._oData.DToS(DateTime.Now.AddDays(-15)) + " 00:00:00";

                // Values are replaced into the SQL text with Parametro rather than bound, so the
                // cleared parameter list stays empty.
                sSQL = sSQL.Parametro("codloja", Almevik.ProPublicas.sCodLoja);
                sSQL = sSQL.Parametro("dtaorcamento", sDtaDown);
                sSQL = sSQL.Parametro("codecommerce", oDadoseCommerce.Codigo);

                clsPublicas._oComandoLocal.CommandText = sSQL;
                dt = new DataTable();

                if (clsPublicas._oAdoLocal.GenericReadSql(ref dt, clsPublicas._oComandoLocal, "TB_VENDAS_ECOMMERCE_ETIQUETAS_GERADAS", ref ex))
                    if (dt != null && dt.Rows.Count > -1)
                    {
                        drVendas = dt.Rows;
                        bRetorno = true;
                    }
            }
            catch (Exception e)
            {
                bRetorno = false;
                oeComm.onDisplayMessage("VTEX\n(BD.BD_EtiquetasGeradas)\n" + e.Message, true);
            }

            return bRetorno;
        }

        /// <summary>
        /// Builds one SQL batch for a whole order and runs it once on the local connection. The
        /// batch holds a sale-number generator, one e-commerce item block per item, the order
        /// header, the e-commerce sale header, the order item blocks collected in sSQL2, and then
        /// the delivery insert. Order prices arrive in cents and are divided by 100. Any exception
        /// returns false, with a message and an entry in ERRO_VTEX_VENDA.TXT.
        /// </summary>
        private bool BD_Venda(JSON.Pedidos_Retorno02.Rootobject oPed, string sCodCliente, DTOEntrega oENT)
        {
            var bRetorno = false;

            try
            {
                var sSQL = "";
                string sSQL2 = "";

                string sDta;

                // Running totals across items. vlrLI sums unit prices before selling discounts,
                // vlrDescTOT the selling totals passed through Arredondar, and vlrDescv the unit
                // selling discounts. pesotot is reset for each item.
                decimal
                    vlrLI = 0.00M,
                    vlrDescTOT = 0.00M,
                    vlrDescv = 0.00M,
                    pesotot = 0.00M;

                // creationDate is a DateTimeOffset; its DateTime part, without the offset, becomes
                // the dtaorcamento text.
                sDta = _oData.DToST(oPed.creationDate.DateTime);

                sSQL += clsComandos.GerarNroVenda();

                // iConta is 1-based. It numbers ideproduto and ideseqfis, and iConta - 1 is
                // matched against a logistics entry's itemIndex.
                var iConta = 1;
                foreach (var oProd in oPed.items)
                {
                    // A stop flag leaves the item loop, and the check after the loop then returns
                    // false without running any SQL.
                    if (eCommerce.bTerminar || eCommerce.bSuspend) break;

                    oeComm.onDisplayMessage("Produto: " + (oProd.ean ?? oProd.refId).ToString(), false);

                    // Each item's two templates are appended and filled before the header
                    // templates exist in the string. So the item values for vlrvenda, vlrfrete and
                    // vlrtaxa cannot reach the header placeholders of the same names.
                    sSQL += clsComandos.InserteCommerceVendaItens();
                    sSQL2 += clsComandos.InsertOrcamentoItens();

                    JSON.Pedidos_Retorno02.Logisticsinfo oLog = null;
                    // The logistics entry is matched by itemIndex, not by list position. No match
                    // leaves oLog null, which keeps freight at 0 and the courier fields empty.
                    if (oPed.shippingData != null && oPed.shippingData.logisticsInfo != null &&
                        oPed.shippingData.logisticsInfo.Count() > 0)
                        oLog = oPed.shippingData.logisticsInfo.FirstOrDefault(oInfo => oInfo.itemIndex == iConta - 1);
                    else
                        oLog = null;
                    JSON.Pedidos_Retorno02.PriceTags oTag;

                    // Only the first price tag is taken, and it is only tested for presence.
                    if (oProd.priceTags != null && oProd.priceTags.Count() > 0)
                        oTag = oProd.priceTags.FirstOrDefault();
                    else
                        oTag = null;

                    decimal dFretePer = 0.00M;
                    string sDtId = "", sDtNome = "";

                    // sellingPrice is in cents, so 8100 becomes 81.00.
                    var dPrecoUn = oProd.sellingPrice / 100.00M;

                    decimal
                        vlrdesc1 = 0.00M,
                        vlrdesc2 = 0.00M,
                        vlrdesc3 = 0.00M,
                        perdesc1 = 0.00M;

                    // Free item with a price tag. Example: listPrice 5000, price 4000,
                    // sellingPrice 0, quantity 2 gives vlrdesc3 = 40 - 0 + (50 - 40) = 50, then
                    // (50 × 2 - 0.01) / 2 = 49.995. The unit price is forced to 0.01 so the line
                    // is not zero, and perdesc1 is 100.
                    if (oTag != null && dPrecoUn == 0.00M)
                    {
                        vlrdesc2 = 0.00M;
                        vlrdesc3 = (oProd.price) / 100.00M - (oProd.sellingPrice) / 100.00M +
                                   ((oProd.listPrice) / 100.00M - (oProd.price) / 100.00M);
                        vlrdesc3 = (vlrdesc3 * oProd.quantity - 0.01M) / oProd.quantity;
                        dPrecoUn = 0.01M;

                        perdesc1 = 100.0M;
                        dFretePer = 0.00M;
                        vlrLI += oProd.price / 100.00M;
                        vlrDescTOT += Almevik.ProPublicas.Arredondar("V", (oProd.sellingPrice / 100.00M),
                            oProd.quantity, "", 'S');
                        vlrDescv += vlrdesc2;
                    }
                    else
                    {
                        // Normal item. Example: listPrice 10000, price 9000, sellingPrice 8100
                        // gives vlrdesc2 = 90 - 81 = 9 and vlrdesc3 = 100 - 90 = 10, both per
                        // unit. perdesc1 receives 10 / 100 × 100 = 10 through Arredondar. A
                        // listPrice of 0 makes the decimal division throw, which the catch turns
                        // into false.
                        vlrdesc2 = (oProd.price) / 100.00M - (oProd.sellingPrice) / 100.00M;
                        vlrdesc3 = (oProd.listPrice) / 100.00M - (oProd.price) / 100.00M;
                        dPrecoUn = Almevik.ProPublicas.Arredondar("V", dPrecoUn, oProd.quantity, "", 'S');

                        perdesc1 = Almevik.ProPublicas.Arredondar("V", 1.00M,
                            (vlrdesc3 / ((oProd.listPrice) / 100.00M) * 100.00M), "", 'S');

                        dFretePer = 0.00M;
                        vlrLI += oProd.price / 100.00M;
                        vlrDescTOT += Almevik.ProPublicas.Arredondar("V", (oProd.sellingPrice / 100.00M),
                            oProd.quantity, "", 'S');
                        vlrDescv += vlrdesc2;
                    }

                    // PadRight(255) lets Substring(0, 50) run on short names. The result is at
                    // most 50 characters, upper-cased, with apostrophes removed before TiraAcento.
                    var sDscProd = oProd.name.PadRight(255).Substring(0, 50).Trim().ToUpper();
                    sDscProd = Publicas.objAUX.TiraAcento(sDscProd.Replace("'", ""));

                    // The product code is the EAN when present, otherwise refId; the order item
                    // block below uses the same rule.
                    sSQL = sSQL.Parametro("codproduto", oProd.ean ?? oProd.refId);
                    // Appending the 1-based position keeps two lines of the same product distinct,
                    // for example "12_1" and "12_2".
                    sSQL = sSQL.Parametro("ideproduto", oProd.id + "_" + iConta);
                    sSQL = sSQL.Parametro("qtdproduto", oProd.quantity);
                    sSQL = sSQL.Parametro("vlritem",
                        Almevik.ProPublicas.Arredondar("V", (oProd.listPrice) / 100.00M, oProd.quantity, "", 'S'));
                    sSQL = sSQL.Parametro("vlrdesc2", Almevik.ProPublicas.Arredondar("V", vlrdesc2, oProd.quantity, "",
                        'S'));
                    sSQL = sSQL.Parametro("vlrdesc3", Almevik.ProPublicas.Arredondar("V", vlrdesc3, oProd.quantity, "",
                        'S'));
                    sSQL = sSQL.Parametro("vlrvenda",
                        Almevik.ProPublicas.Arredondar("V", oProd.sellingPrice / 100.00M, oProd.quantity, "", 'S'));

                    pesotot = 0.00M;
                    // Weight comes from the item's dimension data when present, otherwise it is 0.
                    if (oProd.additionalInfo != null && oProd.additionalInfo.dimension != null)
                        pesotot = (decimal) oProd.additionalInfo.dimension.weight;

                    // Per-item freight is the matched logistics entry's sellingPrice in cents. The
                    // order-level Shipping total is set separately below.
                    if (oLog != null) dFretePer = (decimal) oLog.sellingPrice / 100.00M;

                    sSQL = sSQL.Parametro("vlrfrete", dFretePer);
                    sSQL = sSQL.Parametro("vlrtaxa", 0);
                    sSQL = sSQL.Parametro("qtdpeso", pesotot);

                    // Only the first delivery id supplies the courier id and name, and nulls
                    // become empty strings.
                    if (oLog != null && oLog.deliveryIds != null && oLog.deliveryIds.Count() > 0)
                    {
                        sDtId = oLog.deliveryIds[0].courierId;
                        sDtNome = oLog.deliveryIds[0].courierName;

                        sDtId = sDtId ?? "";
                        sDtNome = sDtNome ?? "";
                    }

                    sSQL = sSQL.Parametro("dsctransportadora", sDtNome);
                    sSQL = sSQL.Parametro("idetransportadora", sDtId);
                    sSQL = sSQL.Parametro("nrotrack", "");
                    sSQL = sSQL.Parametro("ststrack", "");
                    sSQL = sSQL.Parametro("iderecibotracking", "");


                    sSQL2 = sSQL2.Parametro("codproduto", oProd.ean ?? oProd.refId);
                    sSQL2 = sSQL2.Parametro("ideseqfis", iConta.ToString());
                    sSQL2 = sSQL2.Parametro("dscproduto", sDscProd);
                    // perdesc1 is stored as 0 in the order item, while the list discount
                    // percentage goes to perdesc3. perdesc2 is the selling discount as a
                    // percentage of price: with the example above, 9 / 90 × 100 = 10. A price of 0
                    // makes this division throw.
                    sSQL2 = sSQL2.Parametro("perdesc1", 0);
                    sSQL2 = sSQL2.Parametro("perdesc2", Almevik.ProPublicas.Arredondar("V", 1.00M,
                        vlrdesc2 / ((oProd.price) / 100.00M) * 100.00M, "", 'S'));
                    sSQL2 = sSQL2.Parametro("perdesc3",
                        Almevik.ProPublicas.Arredondar("V", 1.00M, perdesc1, "", 'S'));
                    sSQL2 = sSQL2.Parametro("vlrdesc1", vlrdesc1);
                    sSQL2 = sSQL2.Parametro("vlrdesc2", vlrdesc2);
                    sSQL2 = sSQL2.Parametro("vlrdesc3", vlrdesc3);
                    sSQL2 = sSQL2.Parametro("vlritem", (oProd.listPrice) / 100.00M);
                    sSQL2 = sSQL2.Parametro("vlrliquido", dPrecoUn);
                    sSQL2 = sSQL2.Parametro("qtdatendido", 0);
                    sSQL2 = sSQL2.Parametro("qtdpedido", oProd.quantity);

                    ++iConta;
                }

                // When interrupted, the batch has been built but is never executed, so no partial
                // order is written.
                if (eCommerce.bTerminar || eCommerce.bSuspend) return bRetorno;
                sSQL += clsComandos.InsertOrcamento() + clsComandos.InserteCommerceVenda() + sSQL2;

                sSQL = sSQL.Parametro("codcliente", sCodCliente);
                sSQL = sSQL.Parametro("nroecommerce", oPed.orderId);
                // Sales start with status "D". Subir_VendasStatus later writes "Q" after an
                // invoice post, and Subir_Etiquetas writes "E" after a tracking post.
                sSQL = sSQL.Parametro("stsecommerce", "D");
                // GETDATE() is passed with Parametro's extra true argument instead of a value
                // computed here, so the download date comes from the database's own clock
                // function.
                sSQL = sSQL.Parametro("dtadown", "GETDATE()", true);
                sSQL = sSQL.Parametro("vlrvenda", (oPed.value) / 100.00M);
                sSQL = sSQL.Parametro("vlrtaxa", 0);
                sSQL = sSQL.Parametro("idepedidoremessa", "");
                // idepedido takes the order's sequence, while nroecommerce takes its orderId.
                // Subir_Etiquetas and Subir_VendasStatus display ide_pedido, while the invoice and
                // tracking posts address the order by nro_ecommerce.
                sSQL = sSQL.Parametro("idepedido", oPed.sequence);
                sSQL = sSQL.Parametro("nrocontrole", "");
                sSQL = sSQL.Parametro("codatendente", oDadoseCommerce.VendedorPadrao);

                // Only the Items, Discounts and Shipping totals are used; any other id is ignored.
                // Discounts are stored as an absolute value, so -1500 cents becomes 15.00.
                foreach (var oTot in oPed.totals)
                    switch (oTot.id)
                    {
                        case "Items":
                            sSQL = sSQL.Parametro("vlritens", oTot.value / 100.00M);
                            break;
                        case "Discounts":
                            sSQL = sSQL.Parametro("vlrdescontos", Math.Abs(oTot.value / 100.00M));
                            break;
                        case "Shipping":
                            sSQL = sSQL.Parametro("vlrfrete", oTot.value / 100.00M);
                            break;
                    }

                sSQL = sSQL.Parametro("vlrorcamento", vlrDescTOT);
                // perdesconto is the summed unit selling discounts over the summed unit prices,
                // without weighting by quantity. With the single example item, 9 / 90 × 100 = 10.
                // A zero vlrLI makes the division throw, returning false.
                sSQL = sSQL.Parametro("perdesconto",
                    Almevik.ProPublicas.Arredondar("V", 1.00M, vlrDescv / vlrLI * 100.00M, "", 'S'));

                sSQL += clsComandos.InsertEntregas();

                // Delivery values from BD_Cliente's oENT are written into the text first. The
                // shared store, date and account keys that follow are filled across the whole
                // joined batch.
                DTOEntrega.ParameterReplace(ref sSQL, oENT);

                sSQL = sSQL.Parametro("codloja", Almevik.ProPublicas.sCodLoja);
                sSQL = sSQL.Parametro("dtaorcamento", sDta);
                sSQL = sSQL.Parametro("codecommerce", oDadoseCommerce.Codigo);

                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.CommandText = sSQL;

                // One execution runs the whole batch, and its boolean result is the method's
                // result.
                bRetorno = clsPublicas._oAdoLocal.GenericExecSqlNonQuery(clsPublicas._oComandoLocal);
            }
            catch (Exception ex)
            {
                bRetorno = false;
                oeComm.onDisplayMessage("VTEX\n(BD.BD_Venda)\n" + ex.Message, true);
                File.AppendAllText("ERRO_VTEX_VENDA.TXT",
                    "<< " + DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + ex.ToString() +
                    "\nComando: " + clsPublicas._oComandoLocal.CommandText + "\n");
            }

            return bRetorno;
        }

        /// <summary>
        /// Loads the local sales that SelectVendasQuitadas returns for the current store and
        /// account, binding both as SqlParameters. Like BD_EtiquetasGeradas, it returns true on any
        /// successful read, even of zero rows.
        /// </summary>
        private bool BD_VendasQuitadas(ref DataRowCollection drVendas)
        {
            var bRetorno = false;
            drVendas = null;

            try
            {
                DataTable dt;
                Exception ex;

                var sSQL = "";

                ex = null;
                sSQL += clsComandos.SelectVendasQuitadas();

                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.CommandText = sSQL;
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codloja", Almevik.ProPublicas.sCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codecommerce", oDadoseCommerce.Codigo);
                dt = new DataTable();

                if (clsPublicas._oAdoLocal.GenericReadSql(ref dt, clsPublicas._oComandoLocal, "TB_VENDAS_ECOMMERCE",
                        ref ex))
                    if (dt != null && dt.Rows.Count > -1)
                    {
                        drVendas = dt.Rows;
                        bRetorno = true;
                    }
            }
            catch (Exception e)
            {
                bRetorno = false;
                oeComm.onDisplayMessage("VTEX\n(BD.BD_VendasQuitadas)\n" + e.Message, true);
            }

            return bRetorno;
        }
      
        /// <summary>
        /// Builds and sends one HTTPS request and returns its status code, status text and body.
        /// The path template comes from the enumVTEX_Metodos member with the same name as
        /// enumFuncao, so the two enums must keep matching names. sDadosEnvio carries tab-separated
        /// fields whose meaning depends on the function. HTTP error statuses come back with their
        /// body, and a WebException without a response gives 999998. Any other exception is logged,
        /// shown and rethrown wrapped.
        /// </summary>
        public JSON.RetornoHTTP.Rootobject Comunicar(enumVTEX_Funcoes enumFuncao, string sDadosEnvio)
        {
            JSON.RetornoHTTP.Rootobject oRetorno;
            StreamReader objSr = null;

            string sUrl, sPath;
            byte[] buffer;
            var sTipo = "";

            oRetorno = new JSON.RetornoHTTP.Rootobject();

            oRetorno.RetornoCodigo = -1;
            oRetorno.RetornoMensagem = "Iniciando Comunicacao com Servidor";
            oRetorno.APIRestResult = "";

            try
            {
                // TLS 1.2 and the disabled Expect: 100-continue are set on ServicePointManager,
                // which is process-wide, before every call.
                ServicePointManager.Expect100Continue = false;
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                // The account name from the settings replaces {nomedaconta} in the base URL.
                sUrl = oDadoseCommerce.URL.Replace("{nomedaconta}", oDadoseCommerce.Usuario);
                // Maps enumFuncao to enumVTEX_Metodos by name, then reads that member's
                // Description; for example, PedidosId gives "GET oms/pvt/orders/".
                sPath = clsEnum.ToDescriptionFromEnum(
                    clsEnum.ToEnumFromString<enumVTEX_Metodos>(enumFuncao.ToString()));

                // Field 1 of the description becomes the HTTP verb and field 2 the path template.
                // sTipo must be read first because the next line overwrites sPath.
                sTipo = Publicas.objSTR.RetString(sPath, " ", 1).Trim();
                sPath = Publicas.objSTR.RetString(sPath, " ", 2).Trim();

                switch (enumFuncao)
                {
                    case enumVTEX_Funcoes.Estoque:
                        //PUT\tlogistics/pvt/inventory/skus/{skuId}/warehouses/{warehouseId}\t{"dateUtcOnBalanceSystem": "2018-05-26T17:01:21.1064783Z","quantity": 35,"unlimitedQuantity": false
                        var iSkuId = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        sPath = sPath.Replace("{skuId}", iSkuId);
                        var iLocalId = Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                        sPath = sPath.Replace("{warehouseId}", iLocalId);
                        sDadosEnvio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 3).Trim();
                        break;
                    case enumVTEX_Funcoes.PedidosAlterarStatus:
                        //POST\toms/pvt/orders/{orderId}/changestate/\t{orderId}\tchange-status     
                        var iOrderId = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        sPath = sPath.Replace("{orderId}", iOrderId);
                        sDadosEnvio = "";
                        break;
                    case enumVTEX_Funcoes.PedidosInvoice:
                        //POST\toms/pvt/orders/{orderId}/invoice\t{orderId}\t{postProductoVariations}
                        iOrderId = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        sPath = sPath.Replace("{orderId}", iOrderId);
                        sDadosEnvio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                        break;
                    case enumVTEX_Funcoes.PedidosProntoParaManuseio:
                        //POST\toms/pvt/orders/{orderId}/start-handling\t{orderId}
                        iOrderId = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        // Field 2 is appended to the path. JSONPostPedidosProntoParaManuseio sends
                        // "orderId\t", so nothing is appended and no body is sent.
                        sPath = sPath.Replace("{orderId}", iOrderId) + Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                        sDadosEnvio = "";
                        break;
                    case enumVTEX_Funcoes.PedidosStatus:
                        // Fills the query template; for example, "ready-for-handling\t2" gives
                        // "oms/pvt/orders?f_status=ready-for-handling&page=2".
                        var sOrderStatus = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        sPath = sPath.Replace("{orderstatus}", sOrderStatus);
                        var sPag = Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                        sPath = sPath.Replace("{pagenumber}", sPag);
                        sDadosEnvio = "";
                        break;
                    case enumVTEX_Funcoes.PedidosTracking:
                        //PATCH\toms/pvt/orders/{orderId}/invoice/{invoiceNumber}\t{orderId}\t{invoiceNumber}\t{postPedidosTracking}
                        var sOrderId = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        sPath = sPath.Replace("{orderId}", sOrderId);
                        var sInvoiceNumber = Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                        sPath = sPath.Replace("{invoiceNumber}", sInvoiceNumber);

                        sDadosEnvio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 3).Trim();
                        break;
                    case enumVTEX_Funcoes.Preco:
                        // Preco builds its own absolute address from URLPreco plus the SKU id and
                        // empties sPath. Only the description's verb is used, not its address, and
                        // new Uri(base, "") then resolves to that address itself.
                        var iIdSku = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        sPath = oDadoseCommerce.URLPreco + iIdSku;
                        sUrl = sPath.Replace("{nomedaconta}", oDadoseCommerce.Usuario);
                        sPath = "";
                        sDadosEnvio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                        break;
                    case enumVTEX_Funcoes.Produto:
                        break;
                    default:
                        // The argument is appended to the path and no body is sent. For example,
                        // ProdutoRefId with "ABC1" requests
                        // "catalog_system/pvt/products/productgetbyrefid/ABC1".
                        sPath = sPath + sDadosEnvio;
                        sDadosEnvio = "";
                        break;
                }

                // Relative resolution keeps the base's last segment only when the base ends with
                // "/". A base ending in "api/" plus "oms/pvt/orders/X" gives
                // ".../api/oms/pvt/orders/X".
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t>> " +
                                            new Uri(new Uri(sUrl), sPath));

                _apiVTEX = (HttpWebRequest) WebRequest.Create(new Uri(new Uri(sUrl), sPath));
                // 15000 ms, or 15 seconds. A timeout raises a WebException without a response,
                // which the handler below turns into 999998.
                _apiVTEX.Timeout = 15000;

                _apiVTEX.CookieContainer = new CookieContainer();

                _apiVTEX.Method = sTipo;
                _apiVTEX.Accept = @"application/json";
                _apiVTEX.ContentType = @"application/json";
                // Every request authenticates with the app key and token headers taken from the
                // settings.
                _apiVTEX.Headers.Add("x-vtex-api-appKey", oDadoseCommerce.Chave);
                _apiVTEX.Headers.Add("x-vtex-api-appToken", oDadoseCommerce.Token);

                // A body is written only when one remains after the switch. ContentLength is set
                // from the UTF-8 byte count before the request stream is opened.
                if (!string.IsNullOrEmpty(sDadosEnvio))
                {
                    eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t>> " + sDadosEnvio);
                    buffer = Encoding.UTF8.GetBytes(sDadosEnvio);
                    _apiVTEX.ContentLength = buffer.Length;

                    using (var stream = _apiVTEX.GetRequestStream())
                    {
                        stream.Write(buffer, 0, buffer.Length);
                    }
                }

                // Status codes of 400 and above make GetResponse throw a WebException, which is
                // handled below, so here the code is a success or redirect code.
                using (var resposta = (HttpWebResponse) _apiVTEX.GetResponse())
                {
                    objSr = new StreamReader(resposta.GetResponseStream());
                    oRetorno.RetornoCodigo = (int) resposta.StatusCode;
                    oRetorno.RetornoMensagem = resposta.StatusDescription;
                    oRetorno.APIRestResult = objSr.ReadToEnd();
                }

                // Both an empty body and the literal text null become "", which callers read as
                // "nothing found".
                oRetorno.APIRestResult = oRetorno.APIRestResult != null &&
                                          oRetorno.APIRestResult != string.Empty &&
                                          oRetorno.APIRestResult != "null"
                    ? oRetorno.APIRestResult
                    : "";

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t<< " +
                                            oRetorno.APIRestResult);
            }
            catch (WebException ex)
            {
                objSr = null;
                HttpWebResponse resposta = null;

                // For HTTP error statuses the response travels on the exception, so its code, text
                // and body are returned as an ordinary result instead of being thrown.
                resposta = (HttpWebResponse) ex.Response;
                if (resposta != null)
                {
                    oRetorno.RetornoCodigo = (int) resposta.StatusCode;
                    oRetorno.RetornoMensagem = resposta.StatusDescription;
                    objSr = new StreamReader(resposta.GetResponseStream());
                }

                if (objSr != null)
                {
                    oRetorno.APIRestResult = objSr.ReadToEnd();
                }
                else
                {
                    // With no response at all (name resolution, connection or timeout failure),
                    // the result is 999998, with the exception message as both message and body.
                    oRetorno.RetornoCodigo = 999998;
                    oRetorno.RetornoMensagem = ex.Message;
                    oRetorno.APIRestResult = ex.Message;
                }

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") +
                                            "\tVTEX (Comunicar-Web-Ex): << " + oRetorno.APIRestResult);
            }
            catch (Exception ex)
            {
                // Any other exception is logged and shown, then rethrown, so the 999999 code stays
                // on an object the caller never receives.
                oRetorno.RetornoCodigo = 999999;
                oRetorno.RetornoMensagem = ex.Message;

                _sMensagem = "Comunicar: \n" + oRetorno.RetornoMensagem;
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsVTEX.Comunicar");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("VTEX (Comunicar-Ex): \n" + oRetorno.RetornoMensagem, true);
                throw new Exception("RA-Comunicar - \n" + ex.Message);
            }
            finally
            {
                // The reader is closed in every path, including the WebException path, where it
                // wraps the error response stream.
                if (objSr != null)
                    objSr.Close();
            }

            return oRetorno;
        }
      
        /// <summary>
        /// Reads the current request field and returns true. The catch clears the request, logs,
        /// shows the message and rethrows it wrapped.
        /// </summary>
        public bool IniciarWC(IWin32Window wTela, Auxiliar.TipoConexao tpConexao = Auxiliar.TipoConexao.Local)
        {
            var bRetorno = false;

            try
            {
                var o = _apiVTEX;
                bRetorno = true;
            }
            catch (Exception ex)
            {
                ReiniciarWC();
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsVTEX.IniciarWC");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                _sMensagem = "IniciarWC: \n" + ex.Message;
                oeComm.onDisplayMessage("VTEX\n" + ex.Message, true);
                throw new Exception("WC-IniciarWC - \n" + ex.Message);
            }

            return bRetorno;
        }

        /// <summary>
        /// Drops the last request object; Executar calls this in its finally, so each run starts
        /// without one.
        /// </summary>
        public void ReiniciarWC()
        {
            _apiVTEX = null;
        }

        /// <summary>
        /// Has the shape of a certificate validation callback and accepts a certificate only when
        /// the SSL policy check reported no errors.
        /// </summary>
        public bool ValidateServerCertificate(object sender, X509Certificate certificate, X509Chain chain,
            SslPolicyErrors sslPolicyErrors)
        {
            return sslPolicyErrors == SslPolicyErrors.None;
        }

        /// <summary>
        /// Marks the control entry for the row's product code as "E". PutXMLPromoProdutos drops "E"
        /// entries, so a product whose upload failed has no stored hash next run and is sent again.
        /// With a null list or an unknown code nothing changes and true is returned.
        /// </summary>
        private bool AlterarMD5TXT(ref eCommerce.TXT_PromoProdutos oTXT, DataRow odrProdutos)
        {
            var bRetorno = true;

            try
            {
                var i = -1;
                if (oTXT != null)
                {
                    i = oTXT.oProdutos.FindIndex(oItem => oItem.EAN == odrProdutos["COD_PRODUTO"].ToString());
                    if (i > -1) oTXT.oProdutos[i].Status = "E";
                }
            }
            catch (Exception ex)
            {
                bRetorno = false;
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") +
                                            "\tVTEX (AlterarMD5TXT)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("VTEX\n(AlterarMD5TXT)\n" + ex.Message, true);
                throw new Exception("VTEX\n(AlterarMD5TXT)\n" + ex.Message);
            }

            return bRetorno;
        }

        /// <summary>
        /// Deletes estoque\site\EST_EXTERNO.XML under the current directory, creating the folder
        /// first when it is missing. GetXMLProdutosEstoque reads the same path.
        /// </summary>
        private void ApagarXMLProdutosEstoque()
        {
            var sDirXMLOut = "";
            sDirXMLOut = System.IO.Path.Combine(Environment.CurrentDirectory, "estoque\\site");
            if (!System.IO.Directory.Exists(sDirXMLOut)) System.IO.Directory.CreateDirectory(sDirXMLOut);

            sDirXMLOut = System.IO.Path.Combine(sDirXMLOut, "EST_EXTERNO.XML");
            if (File.Exists(sDirXMLOut)) File.Delete(sDirXMLOut);
        }

        /// <summary>
        /// Pages through ready-for-handling orders and imports each one. A missing default seller
        /// stops the run with a message, since BD_Venda writes it as codatendente. Errors are
        /// logged, shown and rethrown wrapped.
        /// </summary>
        private void Baixar_Vendas()
        {
            try
            {
                if (oDadoseCommerce.VendedorPadrao == string.Empty)
                {
                    oeComm.onDisplayMessage("VTEX\n(Baixar_Vendas)\nVendedor Padrao nao Cadastrado", true);
                    return;
                }

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") +
                                            "\tVTEX (Baixar_Vendas): Buscando Pedidos");

                oeComm.onDisplayMessage("VTEX\nBuscando Pedidos...", false);

                JSON.Pedidos_Retorno.Rootobject oPedidos = null;
                JSON.Pedidos_Retorno02.Rootobject oPed;


                var iPag = 1;
                DTOEntrega oENT;
                string sCodCliente;
                // Paging starts at 1. iPag becomes -1 to end the loop when the list call returns
                // null, reports fewer than one page, or the last page was just read; with pages =
                // 3 the loop reads pages 1, 2 and 3.
                while (iPag != -1)
                {
                    oPedidos = JSONGetPedidos(iPag);
                    if (oPedidos != null)
                        foreach (var oInfo in oPedidos.list)
                        {
                            // A stop flag leaves only this page's order loop; the paging check
                            // below still runs.
                            if (eCommerce.bTerminar || eCommerce.bSuspend) break;

                            oeComm.onDisplayMessage("Pedido " + oInfo.orderId, false);
                            oPed = null;

                            // Details are fetched only for orders whose list status equals
                            // "ready-for-handling", the enum name with underscores turned into
                            // hyphens. Other orders are skipped.
                            if (oInfo.status == enumVTEX_OrderStatus.ready_for_handling.ToString().Replace("_", "-"))
                                oPed = JSONGetPedidoId(oInfo.orderId);

                            if (eCommerce.bTerminar || eCommerce.bSuspend) break;
                            if (oPed != null && oPed.items != null && oPed.items.Count() > 0)
                            {
                                oENT = new DTOEntrega();
                                sCodCliente = "";
                                // The customer is written for every order with items, affiliate
                                // orders included. Only orders with no affiliateId get a sale and
                                // are moved to start-handling, and only when the customer code is
                                // not "ERRO" and BD_Venda succeeds.
                                sCodCliente = BD_Cliente(oPed, ref oENT);
                                if ((oInfo.affiliateId ?? "") == string.Empty)
                                {
                                    if (sCodCliente != "ERRO")
                                        if (BD_Venda(oPed, sCodCliente, oENT))
                                            JSONPostPedidosProntoParaManuseio(oPed.orderId);
                                }
                            }
                        }

                    if (oPedidos == null || oPedidos.paging.pages < 1 || oPedidos.paging.pages == iPag)
                        iPag = -1;
                    else
                        ++iPag;
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tVTEX (Baixar_Vendas)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("VTEX\n(Baixar_Vendas)\n" + ex.Message, true);
                throw new Exception("VTEX\n(Baixar_Vendas)\n" + ex.Message);
            }
        }

        /// <summary>
        /// Turns a product name into comma-separated keywords. Letters and digits (accented ones
        /// included), spaces, brackets, commas and % are kept; . \ / &amp; @ - become spaces; other
        /// characters are dropped. Commas are then removed and words shorter than 3 characters
        /// discarded, so "Camisa Polo-Azul de 100%" gives "Camisa,Polo,Azul,100%". If nothing
        /// survives the filter, the original text is split instead.
        /// </summary>
        public string GerKeyWord(string sLink)
        {
            StringBuilder sb = new StringBuilder();

            sLink = sLink.Trim();

            string[] sSks;
            string sFinal, sArea;

            var Str = sLink;

            for (var i = 0; i < Str.Length; i++)
            {
                var ch = Str[i];

                if ((ch >= '0' && ch <= '9') || (ch >= 'A' && ch <= 'Z') || (ch >= 'a' && ch <= 'z') ||
                    char.IsLetterOrDigit(ch) || new[] {'(', ')', ' ', ',', '%'}.Contains(ch))
                    sb.Append(ch);
                else if (new[] {'.', '\\', '/', '&', '@', '-'}.Contains(ch)) sb.Append(' ');
            }

            if (sb.ToString() != string.Empty)
                sFinal = sb.ToString();
            else
                sFinal = sLink;

            sFinal = sFinal.Replace(",", "");

            sSks = sFinal.Split(' ');
            sFinal = "";
            for (var i = 0; i <= sSks.Count() - 1; ++i)
            {
                sArea = sSks[i].Trim();
                if (sArea != string.Empty)
                    if (sArea.Length >= 3)
                        sFinal += (sFinal != string.Empty ? "," : "") + sArea;
            }

            return sFinal.Trim();
        }

        /// <summary>
        /// Builds a link id. SemAcento removes accents; ASCII letters, digits, spaces and hyphens
        /// are kept, the listed punctuation becomes spaces, and other characters are dropped.
        /// Existing hyphens are doubled before spaces become hyphens, so "Run-X 2.0" gives
        /// "Run--X-2-0". Letter case is kept.
        /// </summary>
        public string GerLinkId(string sLink)
        {
            StringBuilder sb = new StringBuilder();

            sLink = Publicas.objSTR.SemAcento(sLink).Trim();

            var sFinal = "";

            var Str = sLink;

            for (var i = 0; i < Str.Length; i++)
            {
                var ch = Str[i];

                if ((ch >= '0' && ch <= '9') || (ch >= 'A' && ch <= 'Z') || (ch >= 'a' && ch <= 'z') || ch == ' ' ||
                    ch == '-')
                    sb.Append(ch);
                else if (new[] {'%', ',', '.', '\\', '/', '&', '@', '(', ')', '+'}.Contains(ch)) sb.Append(' ');
            }

            if (sb.ToString() != string.Empty)
                sFinal = sb.ToString();
            else
                sFinal = sLink;

            sFinal = sFinal.Replace("-", "--").Replace(" ", "-");

            return sFinal.Trim();
        }

        /// <summary>
        /// Picks a value from the first document present on the sale row: electronic key, then
        /// access key, then coo, then none. With "N" it returns that key itself, or coo, or
        /// nro_orcamento when nothing is present. With any other value, such as "K", it returns
        /// nro_nota or nro_controle, and null for the coo and no-document cases. Callers try "K"
        /// first and fall back to "N".
        /// </summary>
        private string GetInvoiceNumberOrKey(string sFuncao, DataRow oVenda)
        {
            string sRetorno = null;

            // key_eletronica is trimmed before the emptiness check, but key_acesso and coo are
            // not, so a key_acesso made of spaces still selects its branch.
            if (oVenda["key_eletronica"] != DBNull.Value && oVenda["key_eletronica"].ToString().Trim() != string.Empty)
            {
                if (sFuncao == "N")
                    sRetorno = oVenda["key_eletronica"].ToString().Trim();
                else
                    sRetorno = oVenda["nro_nota"].ToString().Trim();
            }
            else if (oVenda["key_acesso"] != DBNull.Value && oVenda["key_acesso"].ToString() != string.Empty)
            {
                if (sFuncao == "N")
                    sRetorno = oVenda["key_acesso"].ToString().Trim();
                else
                    sRetorno = oVenda["nro_controle"].ToString().Trim();
            }
            else if (oVenda["coo"] != DBNull.Value && oVenda["coo"].ToString() != string.Empty)
            {
                if (sFuncao == "N") sRetorno = oVenda["coo"].ToString().Trim();
            }
            else
            {
                if (sFuncao == "N") sRetorno = oVenda["nro_orcamento"].ToString().Trim();
            }

            return sRetorno;
        }

        /// <summary>
        /// Loads the change-control list from TXT\VTEX_PromoProdutos.txt with the XML helper and
        /// marks every entry "E". VerificarMD5WithTXT sets the entries seen this run to "A", so
        /// entries left at "E" are dropped on save. A file the helper cannot read is deleted and
        /// false is returned; a missing file also returns false.
        /// </summary>
        private bool GetXMLControleProdutos(ref eCommerce.TXT_PromoProdutos oTXTPromoProdutos)
        {
            var bRetorno = false;

            string sDirTXT = "";

            try
            {
                sDirTXT = System.IO.Path.Combine(Environment.CurrentDirectory, "TXT");
                if (!System.IO.Directory.Exists(sDirTXT)) System.IO.Directory.CreateDirectory(sDirTXT);
                sDirTXT = System.IO.Path.Combine(sDirTXT, Publicas.enumeCommerce.VTEX + "_PromoProdutos.txt");

                if (System.IO.File.Exists(sDirTXT))
                {
                    var sTXT = System.IO.File.ReadAllText(sDirTXT);
                    oTXTPromoProdutos =
                        oJSONAux.GerarXMLToClass01<eCommerce.TXT_PromoProdutos>(sTXT);
                    if (oTXTPromoProdutos != null)
                        oTXTPromoProdutos.oProdutos.ForEach(delegate(eCommerce.TXT_PromoProdutos.DadosProdutosMD5 oItem)
                        {
                            if (oItem.Status != "E") oItem.Status = "E";
                        });
                    else //Caso o Arquivo Nao Seja Valido, Apaga o Mesmo.
                        System.IO.File.Delete(sDirTXT);

                    bRetorno = oTXTPromoProdutos != null;
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") +
                                            "\tVTEX (GetXMLControleProdutos)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("VTEX\n(GetXMLControleProdutos)\n" + ex.Message, true);
                throw new Exception("VTEX\n(GetXMLControleProdutos)\n" + ex.Message);
            }

            return bRetorno;
        }

        /// <summary>
        /// Reads stock overrides from estoque\site\EST_EXTERNO.XML, a report export, into EAN and
        /// quantity entries. Only text elements whose style contains "campotabela-" count, and they
        /// are consumed in groups of three. The first adds an entry and sets iPos to 99999999, the
        /// second sets the entry's EAN, and the third sets its quantity and resets iPos to -1.
        /// Texts "1", "789100", "5" give EAN "789100" with quantity 5.
        /// </summary>
        private bool GetXMLProdutosEstoque(ref List<eCommerce.TXT_ProdutosEstoque> oTXTProdutosEstoque)
        {
            clseCommerce.Classes.XML.clsA7EstoqueExport.jasperPrint oXML = null;
            var bRetorno = false;
            var sDirXMLIn = "";
            int iPos;

            iPos = -1;
            try
            {
                //Caminho Fixo, nao alterar.
                sDirXMLIn = System.IO.Path.Combine(Environment.CurrentDirectory, "estoque\\site");
                if (!System.IO.Directory.Exists(sDirXMLIn)) System.IO.Directory.CreateDirectory(sDirXMLIn);

                sDirXMLIn = System.IO.Path.Combine(sDirXMLIn, "EST_EXTERNO.XML");
                if (File.Exists(sDirXMLIn))
                {
                    var sreader = File.ReadAllText(sDirXMLIn);
                    oXML = (clseCommerce.Classes.XML.clsA7EstoqueExport.jasperPrint)
                        oJSONAux.GerarXMLToClass01<clseCommerce.Classes.XML.clsA7EstoqueExport.jasperPrint>(sreader);
                }

                if (oXML != null && oXML.page != null && oXML.page.Count() > 0)
                {
                    foreach (var Page in oXML.page)
                        foreach (var Item in Page.Items)
                            if (Item is clseCommerce.Classes.XML.clsA7EstoqueExport.jasperPrintPageText &&
                                (Item as clseCommerce.Classes.XML.clsA7EstoqueExport.jasperPrintPageText)
                                .reportElement.style.ToLower().IndexOf("campotabela-") > -1)
                            {
                                if (iPos > -1)
                                {
                                    if (iPos == 99999999)
                                    {
                                        // The 99999999 sentinel means "the next field is an EAN";
                                        // it is replaced here by the real index of the entry just
                                        // added.
                                        iPos = oTXTProdutosEstoque.Count() - 1;
                                        oTXTProdutosEstoque[iPos].EAN =
                                            (Item as clseCommerce.Classes.XML.clsA7EstoqueExport.jasperPrintPageText)
                                            .textContent
                                            .Value;
                                    }
                                    else
                                    {
                                        oTXTProdutosEstoque[iPos].Quantidade =
                                            Convert.ToDecimal(
                                                (Item as clseCommerce.Classes.XML.clsA7EstoqueExport.jasperPrintPageText)
                                                .textContent.Value);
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

                    bRetorno = oTXTProdutosEstoque != null && oTXTProdutosEstoque.Count > -1;
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") +
                                            "\tVTEX (GetXMLProdutosEstoque)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("VTEX\n(GetXMLProdutosEstoque)\n" + ex.Message, true);
                throw new Exception("VTEX\n(GetXMLProdutosEstoque)\n" + ex.Message);
            }

            return bRetorno;
        }

        /// <summary>
        /// Reads stock overrides from estoque\site\EAN_ESTOQUE.TXT, one "EAN;quantity" line each,
        /// such as "789100;5". Empty lines are skipped, and the list is created on the first entry.
        /// A quantity that decimal.Parse cannot read in the current culture throws, is logged and
        /// is rethrown. Returns false when the file is missing or yields no entries.
        /// </summary>
        private bool GetTXTProdutosEstoque(ref List<eCommerce.TXT_ProdutosEstoque> oTXTProdutosEstoque)
        {
            var bRetorno = false;

            try
            {
                string[] s = null;
                string sDirTxt = "";

                //Caminho Fixo, nao alterar.
                sDirTxt = System.IO.Path.Combine(Environment.CurrentDirectory, "estoque\\site");
                if (!System.IO.Directory.Exists(sDirTxt)) System.IO.Directory.CreateDirectory(sDirTxt);

                sDirTxt = System.IO.Path.Combine(sDirTxt, @"EAN_ESTOQUE.TXT");
                if (File.Exists(sDirTxt))
                    s = File.ReadAllLines(sDirTxt);

                if (s != null && s.Count() > 0)
                {
                    foreach (var sLin in s)
                        if (sLin != string.Empty)
                        {
                            if (oTXTProdutosEstoque == null)
                                oTXTProdutosEstoque = new List<eCommerce.TXT_ProdutosEstoque>();

                            oTXTProdutosEstoque.Add(new eCommerce.TXT_ProdutosEstoque(Publicas.objSTR.RetString(sLin, ";", 1).Trim(),
                                decimal.Parse(Publicas.objSTR.RetString(sLin, ";", 2).Trim())));
                        }

                    bRetorno = oTXTProdutosEstoque != null && oTXTProdutosEstoque.Count > -1;
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") +
                                            "\tVTEX (GetTXTProdutosEstoque)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("VTEX\n(GetTXTProdutosEstoque)\n" + ex.Message, true);
                throw new Exception("VTEX\n(GetTXTProdutosEstoque)\n" + ex.Message);
            }

            return bRetorno;
        }

        /// <summary>
        /// Replaces TXT\VTEX_ProdutosSemSKUEstoque.txt with one "code&lt;TAB&gt;description" line
        /// per product that had no SKU during the upload. With a null or empty list nothing is
        /// written, and any earlier file stays.
        /// </summary>
        private bool GravaProdutosSemSKUEstoque(List<string> lstProdutos)
        {
            var bRetorno = false;

            string sDirTXT = "";

            try
            {
                sDirTXT = System.IO.Path.Combine(Environment.CurrentDirectory, "TXT");
                if (!System.IO.Directory.Exists(sDirTXT)) System.IO.Directory.CreateDirectory(sDirTXT);
                sDirTXT = System.IO.Path.Combine(sDirTXT, Publicas.enumeCommerce.VTEX + "_ProdutosSemSKUEstoque.txt");

                if (lstProdutos != null && lstProdutos.Count > 0)
                {
                    System.IO.File.WriteAllLines(sDirTXT, lstProdutos);
                    bRetorno = true;
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") +
                                            "\tVTEX (GravaProdutosSemSKUEstoque)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("VTEX\n(GravaProdutosSemSKUEstoque)\n" + ex.Message, true);
                throw new Exception("VTEX\n(GravaProdutosSemSKUEstoque)\n" + ex.Message);
            }

            return bRetorno;
        }

        /// <summary>
        /// Saves the control list back to TXT\VTEX_PromoProdutos.txt after removing every "E"
        /// entry, so only "A" and "I" entries keep their hash. The file is written only when
        /// entries remain and serialization gives non-empty text; otherwise the file on disk is
        /// left as it was.
        /// </summary>
        private bool PutXMLPromoProdutos(eCommerce.TXT_PromoProdutos oTXTPromoProdutos)
        {
            var bRetorno = false;

            string sDirTXT = "";

            try
            {
                sDirTXT = System.IO.Path.Combine(Environment.CurrentDirectory, "TXT");
                if (!System.IO.Directory.Exists(sDirTXT)) System.IO.Directory.CreateDirectory(sDirTXT);
                sDirTXT = System.IO.Path.Combine(sDirTXT, Publicas.enumeCommerce.VTEX + "_PromoProdutos.txt");

                if (oTXTPromoProdutos != null)
                    oTXTPromoProdutos.oProdutos.RemoveAll(oItem => oItem.Status == "E");

                if (oTXTPromoProdutos != null && oTXTPromoProdutos.oProdutos != null &&
                    oTXTPromoProdutos.oProdutos.Count > 0)
                {
                    var sTXT = oJSONAux.GerarClassToXML(oTXTPromoProdutos);
                    if (sTXT != string.Empty)
                    {
                        File.WriteAllText(sDirTXT, sTXT);
                        bRetorno = true;
                    }
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") +
                                            "\tVTEX (PutXMLPromoProdutos)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("VTEX\n(PutXMLPromoProdutos)\n" + ex.Message, true);
                throw new Exception("VTEX\n(PutXMLPromoProdutos)\n" + ex.Message);
            }

            return bRetorno;
        }

        /// <summary>
        /// Returns the last iLen characters, or the whole string when it is not longer;
        /// ("5511987654321", 11) gives "11987654321". A null string throws.
        /// </summary>
        private string RightStr(string sStr, int iLen)
        {
            var sRetorno = sStr;

            if (sStr.Length > iLen)
                sRetorno = sStr.Substring(sStr.Length - iLen);

            return sRetorno;
        }

        /// <summary>
        /// Uploads changed products from the promotion query. Rows whose hash matches the control
        /// file are skipped. Otherwise the product is looked up by code, created when allowed, its
        /// SKU found, and stock and price sent as configured. Rows ending with any failure are
        /// marked "E" so they are retried next run, and products without a SKU are listed to a
        /// file. Nothing is saved when a stop flag ends the loop.
        /// </summary>
        private void Subir_DadosProdutos()
        {
            DataTable dt = null;
            Exception ex = null;

            eCommerce.TXT_PromoProdutos oTXTPromoProdutos = null;
            List<eCommerce.TXT_ProdutosEstoque> oTXTPromoProdutosEstoque = null;
            List<string> sbProdutos = null;

            try
            {
                // BrandId is required because JSONIncluirProduto sends it with every new product.
                if (oDadoseCommerce.BrandId_Marca == string.Empty)
                {
                    oeComm.onDisplayMessage("VTEX\n(Subir_DadosProdutos)\nBrandId (Marca), Nao Configurado", true);
                    return;
                }

                bool bFlag;
                bool bAlterar;

                int iProd, iIdSku; //Numero que Recebe o ID do Produto VTEX

                var bCtrl = false;
                clsPublicas._oComandoLocal.CommandText = ClassComando.SelectProdutosPromocao();
                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja);
                // DTFATAT is the company's billing date from drEmpresa, not today's date.
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@DTFATAT",
                    Publicas.drEmpresa["DTA_FATURAMENTO"]);

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tProdutos_x_Promocao");
                eCommerce._sbLog.AppendLine(" \t\t\tLOJA    : " + Almevik.ProPublicas.sCodLoja);
                eCommerce._sbLog.AppendLine(" \t\t\tDT_FATAT: " +
                                            Publicas.drEmpresa["DTA_FATURAMENTO"].ToString());

                oeComm.onDisplayMessage("VTEX-Verificando Produtos para Envio (Controle)", false);
                // Both files are optional. A missing control file leaves oTXTPromoProdutos null,
                // which VerificarMD5WithTXT replaces with an empty list; a missing stock file
                // leaves the overrides null.
                GetXMLControleProdutos(ref oTXTPromoProdutos);

                GetTXTProdutosEstoque(ref oTXTPromoProdutosEstoque);

                oeComm.onDisplayMessage("VTEX-Verificando Tabela eCommerce de Produtos", false);
                if (clsPublicas._oAdoLocal.GenericReadSql(ref dt, clsPublicas._oComandoLocal, "TB_PROMOCAO", ref ex))
                {
                    for (var j = 0; j <= dt.Rows.Count - 1; ++j)
                    {
                        if (eCommerce.bTerminar || eCommerce.bSuspend) break;

                        // The progress text shows "T" when stock overrides were loaded and "K"
                        // otherwise, followed by the row position, such as "3 / 40".
                        oeComm.onDisplayMessage("VTEX-Produto-" + (oTXTPromoProdutosEstoque != null &&
                                                                   oTXTPromoProdutosEstoque.Count > 0
                                                    ? "T"
                                                    : "K") + ": "
                                                + (j + 1) + " / " + dt.Rows.Count + "\n" + dt.Rows[j]["DSC_PRODUTO"],
                            false);
                        bAlterar = false;

                        // True means the stored hash equals the current one. The call also updates
                        // or adds the control entry and may overwrite QTA_ESTOQUE with an
                        // override.
                        if (VerificarMD5WithTXT(ref oTXTPromoProdutos, oTXTPromoProdutosEstoque, dt.Rows[j])) continue;

                        bAlterar = true;
                        bCtrl = true;

                        bFlag = true;
                        // -2 means "not looked up yet". JSONGetProdutoByRefId returns -1 for "not
                        // found" and other negative codes for failures, so only ids of 0 or more
                        // count as found.
                        iProd = -2;
                        iIdSku = -2;

                        iProd = JSONGetProdutoByRefId(dt.Rows[j]["COD_PRODUTO"].ToString());
                        if (eCommerce.bTerminar || eCommerce.bSuspend) break;
                        if (oDadoseCommerce.Cadastrar)
                        {
                            // Creation runs only when the lookup returned -1. Other negative codes
                            // are left alone, and bAlterar becomes false.
                            if (iProd == -1) bFlag = JSONIncluirProduto(dt.Rows[j], ref iProd);
                            if (eCommerce.bTerminar || eCommerce.bSuspend) break;
                            // With Cadastrar off, a product that was not found keeps bAlterar true
                            // unless the stock and price block below clears it.
                            bAlterar = bFlag && iProd >= 0;
                        }

                        if (oDadoseCommerce.Estoque || oDadoseCommerce.Preco)
                        {
                            // A product without an id leaves iIdSku at -2, so it takes the no-SKU
                            // branch and is listed.
                            if (bFlag && iProd >= 0) iIdSku = JSONGetEstoqueByProductId(iProd);
                            if (eCommerce.bTerminar || eCommerce.bSuspend) break;
                            if (bFlag && iIdSku >= 0)
                            {
                                // Each failed update clears bAlterar, but a failed stock update
                                // does not prevent the price update.
                                if (oDadoseCommerce.Estoque && !JSONPutEstoque(iIdSku, dt.Rows[j])) bAlterar = false;
                                if (eCommerce.bTerminar || eCommerce.bSuspend) break;
                                if (oDadoseCommerce.Preco && !JSONPutPreco(iIdSku, dt.Rows[j])) bAlterar = false;
                            }
                            else
                            {
                                bAlterar = false;
                                if (sbProdutos == null) sbProdutos = new List<string>();
                                sbProdutos.Add(dt.Rows[j]["COD_PRODUTO"] + "\t" + dt.Rows[j]["DSC_PRODUTO"]);
                            }
                        }

                        if (!bAlterar) AlterarMD5TXT(ref oTXTPromoProdutos, dt.Rows[j]);
                    }

                    // The control file is saved only when at least one row got past the hash
                    // check, and neither file is written after an interruption.
                    if (!eCommerce.bTerminar && !eCommerce.bSuspend)
                    {
                        if (bCtrl)
                        {
                            oeComm.onDisplayMessage("VTEX-Salvando Produtos Enviados", false);
                            PutXMLPromoProdutos(oTXTPromoProdutos);
                        }

                        if (sbProdutos != null)
                            GravaProdutosSemSKUEstoque(sbProdutos);
                    }
                }
                else
                {
                    oeComm.onDisplayMessage("VTEX: Produtos_x_Promocao: Nao Localizados", true);
                    eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") +
                                                "\tProdutos_x_Promocao: Nao Localizados");
                }
            }
            catch (Exception e)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") +
                                            "\tVTEX (Subir_DadosProdutos)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + e.Message);
                oeComm.onDisplayMessage("VTEX\n(Subir_DadosProdutos)\n" + e.Message, true);
                throw new Exception("VTEX\n(Subir_DadosProdutos)\n" + e.Message);
            }
        }

        /// <summary>
        /// Sends the tracking number of each sale row from BD_EtiquetasGeradas. When VTEX returns a
        /// receipt, it stores status "E" and that receipt locally. A failed post leaves that row's
        /// status unchanged.
        /// </summary>
        private void Subir_Etiquetas()
        {
            DataRowCollection drVendas = null;

            try
            {
                if (BD_EtiquetasGeradas(ref drVendas))
                {
                    string sTracking;
                    foreach (DataRow drRow in drVendas)
                    {
                        if (eCommerce.bTerminar || eCommerce.bSuspend) break;

                        oeComm.onDisplayMessage(
                            "VTEX\nPedido/Rastreio: " + drRow["ide_pedido"] + " / " + drRow["nro_track"],
                            false);

                        sTracking = "";

                        if (JSONPostPedidosTracking(drRow, ref sTracking))
                            BD_AlteraStatusTrack("E", sTracking, drRow);
                    }
                }
            }
            catch (Exception e)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") +
                                            "\tVTEX (Subir_VendasStatus)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + e.Message);
                oeComm.onDisplayMessage("VTEX\n(Subir_Etiquetas)\n" + e.Message, true);
                throw new Exception("VTEX\n(Subir_Etiquetas)\n" + e.Message);
            }
        }

        /// <summary>
        /// Posts an invoice for each paid sale from BD_VendasQuitadas and stores status "Q" with
        /// the receipt whenever a result comes back. A 404 from VTEX also yields a result, one
        /// without a receipt, so that sale is marked "Q" as well.
        /// </summary>
        private void Subir_VendasStatus()
        {
            DataRowCollection drVendas = null;

            try
            {
                if (BD_VendasQuitadas(ref drVendas))
                {
                    string sRecibo;

                    foreach (DataRow drRow in drVendas)
                    {
                        if (eCommerce.bTerminar || eCommerce.bSuspend) break;

                        oeComm.onDisplayMessage("VTEX\nAtualizando Pedidos Fechado: " + drRow["ide_pedido"], false);
                        sRecibo = "";

                        if (JSONPostPedidosInvoice(drRow, ref sRecibo) != null)
                            BD_AlteraStatuseCommerce("Q", drRow, sRecibo);
                    }
                }
            }
            catch (Exception e)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") +
                                            "\tVTEX (Subir_VendasStatus)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + e.Message);
                oeComm.onDisplayMessage("VTEX\n(Subir_VendasStatus)\n" + e.Message, true);
                throw new Exception("VTEX\n(Subir_VendasStatus)\n" + e.Message);
            }
        }

        /// <summary>
        /// Compares the row's hash with the stored one. The hash covers product code, stock, sale
        /// price and promotion price as text, so a change in any of them fails the comparison. A
        /// found entry gets status "A" and the new hash, an unknown product is added with "I", and
        /// a null list is replaced through ref. Returns true only for a found entry whose hash is
        /// equal.
        /// </summary>
        private bool VerificarMD5WithTXT(ref eCommerce.TXT_PromoProdutos oTXT, DataRow odrProdutos)
        {
            var bRetorno = false;

            try
            {
                var i = -1;
                string sMd5;

                sMd5 = clsPublicas.CreateMD5(odrProdutos["COD_PRODUTO"].ToString()
                                             + odrProdutos["QTA_ESTOQUE"].ToString()
                                             + odrProdutos["VALOR_VENDA"].ToString()
                                             + odrProdutos["VALOR_PROMOCAO"].ToString());

                if (oTXT != null)
                {
                    i = oTXT.oProdutos.FindIndex(oItem => oItem.EAN == odrProdutos["COD_PRODUTO"].ToString());
                    if (i > -1)
                    {
                        bRetorno = sMd5 == oTXT.oProdutos[i].MD5;

                        oTXT.oProdutos[i].Status = "A";
                        oTXT.oProdutos[i].MD5 = sMd5;
                    }
                }
                else
                {
                    oTXT = new eCommerce.TXT_PromoProdutos();
                    oTXT.oProdutos = new List<eCommerce.TXT_PromoProdutos.DadosProdutosMD5>();
                }

                if (i < 0)
                    oTXT.oProdutos.Add(new eCommerce.TXT_PromoProdutos.DadosProdutosMD5(
                        odrProdutos["COD_PRODUTO"].ToString(),
                        sMd5, "I"));
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") +
                                            "\tVTEX (VerificarMD5WithTXT)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("VTEX\n(VerificarMD5WithTXT)\n" + ex.Message, true);
                throw new Exception("VTEX\n(VerificarMD5WithTXT)\n" + ex.Message);
            }

            return bRetorno;
        }

        /// <summary>
        /// Works like the overload above, but the stock in the hash comes from the override list
        /// when it holds the product's EAN. That quantity is also written into QTA_ESTOQUE, so
        /// JSONPutEstoque sends it. The quantity is formatted by FormatDec with 3 places before
        /// hashing. QTA_ESTOQUE must hold a decimal, or the cast throws.
        /// </summary>
        private bool VerificarMD5WithTXT(ref eCommerce.TXT_PromoProdutos oTXT,
            List<eCommerce.TXT_ProdutosEstoque> oTXTEst, DataRow odrProdutos)
        {
            var bRetorno = false;

            try
            {
                var i = -1;
                var iEst = -1;
                string sMd5;

                var dQta = (decimal) odrProdutos["QTA_ESTOQUE"];

                if (oTXTEst != null)
                    iEst = oTXTEst.FindIndex(oItem => oItem.EAN == odrProdutos["COD_PRODUTO"].ToString());

                if (iEst > -1)
                {
                    dQta = oTXTEst[iEst].Quantidade;
                    odrProdutos["QTA_ESTOQUE"] = dQta;
                }

                sMd5 = clsPublicas.CreateMD5(odrProdutos["COD_PRODUTO"].ToString()
                                             + Publicas.objAUX.FormatDec(dQta.ToString(), 3, true)
                                             + odrProdutos["VALOR_VENDA"].ToString()
                                             + odrProdutos["VALOR_PROMOCAO"].ToString());

                if (oTXT != null)
                {
                    i = oTXT.oProdutos.FindIndex(oItem => oItem.EAN == odrProdutos["COD_PRODUTO"].ToString());
                    if (i > -1)
                    {
                        bRetorno = sMd5 == oTXT.oProdutos[i].MD5;

                        oTXT.oProdutos[i].Status = "A";
                        oTXT.oProdutos[i].MD5 = sMd5;
                    }
                }
                else
                {
                    oTXT = new eCommerce.TXT_PromoProdutos();
                    oTXT.oProdutos = new List<eCommerce.TXT_PromoProdutos.DadosProdutosMD5>();
                }

                if (i < 0)
                    oTXT.oProdutos.Add(new eCommerce.TXT_PromoProdutos.DadosProdutosMD5(
                        odrProdutos["COD_PRODUTO"].ToString(),
                        sMd5, "I"));
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") +
                                            "\tVTEX (VerificarMD5WithTXT)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("VTEX\n(VerificarMD5WithTXT)\n" + ex.Message, true);
                throw new Exception("VTEX\n(VerificarMD5WithTXT)\n" + ex.Message);
            }

            return bRetorno;
        }

        /// <summary>
        /// Called after failed API calls. It tries to read the body as one error shape and falls
        /// back to a second shape when the first gives null or no error member. Parse failures are
        /// logged and shown but not rethrown, and nothing is returned to the caller.
        /// </summary>
        private void VerificarRetornoAPI(JSON.RetornoHTTP.Rootobject oRet)
        {
            if (oRet == null) return;

            try
            {
                if (oRet.APIRestResult != string.Empty)
                {
                    object oL = null;
                    oL = oJSONAux
                        .GerarJSonToClass<JSON.Error_Msg_Ex_Retorno.Rootobject>(oRet
                            .APIRestResult);
                    if (oL == null || (oL as JSON.Error_Msg_Ex_Retorno.Rootobject).error == null)
                        oL = oJSONAux
                            .GerarJSonToClass<JSON.Error_Msg_Retorno.Rootobject>(oRet.APIRestResult);
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("VTEX\n(VerificarRetornoAPI)\n" + ex.Message, true);
            }
        }

        /// <summary>
        /// Funcao Para Retornar o Codigo da Endidade do Produto de Preco e Estoque.
        /// </summary>
        /// <param name="iProductId">Id do Produto</param>
        /// <returns>[-1=Produto Nao Existe] / [-999999=Execao Aconteceu] / [Codigo SKU]</returns>
        public int JSONGetEstoqueByProductId(int iProductId)
        {
            List<JSON.Estoque_EstoqueListByProductId_Retorno.Rootobject> oEstoque;
            JSON.RetornoHTTP.Rootobject oRetHTTP;

            // The result stays -500010 when the status is not 200 or the body does not parse into
            // at least one SKU; -500005 means Comunicar returned null. Subir_DadosProdutos only
            // tests for 0 or more.
            int iRetorno = -500010;

            try
            {
                var oGet = new JSON.Product_Retorno.Rootobject();
                oRetHTTP = new JSON.RetornoHTTP.Rootobject();
                oEstoque = null;
                var bFlag = false;
                // The product id is appended to the path by Comunicar's default case, for example
                // ".../stockkeepingunitByProductId/123".
                oRetHTTP = Comunicar(enumVTEX_Funcoes.EstoqueListByProductId, iProductId.ToString());
                if (oRetHTTP != null)
                {
                    if (oRetHTTP.RetornoCodigo == (int) HttpStatusCode.OK)
                    {
                        if (oRetHTTP.APIRestResult == string.Empty)
                        {
                            iRetorno = -1;
                        }
                        else
                        {
                            oEstoque =
                                oJSONAux
                                    .GerarJSonToClass<List<JSON.Estoque_EstoqueListByProductId_Retorno.Rootobject>>(
                                        oRetHTTP.APIRestResult);
                            // Only the first SKU in the returned list is used.
                            if (oEstoque != null && oEstoque.Count > 0)
                                iRetorno = oEstoque[0].Id;
                            else
                                bFlag = true;
                        }
                    }
                    else //Error
                    {
                        bFlag = true;
                    }

                    if (bFlag) //Estoque SKU_ID
                        VerificarRetornoAPI(oRetHTTP);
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
                oeComm.onDisplayMessage("VTEX\n(JSONGetEstoqueByProductId)\n" + ex.Message, true);
                throw new Exception("VTEX\n(JSONGetEstoqueByProductId)\n" + ex.Message);
            }


            return iRetorno;
        }

        /// <summary>
        /// Funcao Para Retornar o Codigo da Endidade.
        /// </summary>
        /// <param name="sRefId">Id do Produto</param>
        /// <returns>[-1=Produto Nao Existe] / [-999999=Execao Aconteceu] / [Codigo Do Produto]</returns>
        public int JSONGetProdutoByRefId(string sRefId)
        {
            JSON.Product_Retorno.Rootobject oProduto;
            JSON.RetornoHTTP.Rootobject oRetHTTP;

            // Besides the documented values, -500010 stays for a non-200 status or an unparsed
            // body, and -500005 is returned when Comunicar returns null. Only -1, from an empty
            // body or the literal null, makes Subir_DadosProdutos create the product.
            int iRetorno = -500010;

            try
            {
                oRetHTTP = new JSON.RetornoHTTP.Rootobject();
                oProduto = new JSON.Product_Retorno.Rootobject();
                var bFlag = false;
                oRetHTTP = Comunicar(enumVTEX_Funcoes.ProdutoRefId, sRefId);
                if (oRetHTTP != null)
                {
                    if (oRetHTTP.RetornoCodigo == (int) HttpStatusCode.OK)
                    {
                        if (oRetHTTP.APIRestResult == string.Empty)
                        {
                            iRetorno = -1;
                        }
                        else
                        {
                            oProduto =
                                oJSONAux
                                    .GerarJSonToClass<JSON.Product_Retorno.Rootobject>(oRetHTTP.APIRestResult);
                            if (oProduto != null)
                                iRetorno = oProduto.Id;
                            else
                                bFlag = true;
                        }
                    }
                    else //Error
                    {
                        bFlag = true;
                    }

                    if (bFlag) //Error
                        VerificarRetornoAPI(oRetHTTP);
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
                oeComm.onDisplayMessage("VTEX\n(JSONGetProdutoByRefId)\n" + ex.Message, true);
                throw new Exception("VTEX\n(JSONGetProdutoByRefId)\n" + ex.Message);
            }


            return iRetorno;
        }

        /// <summary>
        /// Funcao que Retorna os Dados das Transportadores.
        /// </summary>
        /// <returns>Null - Para Erro</returns>
        public JSON.Transportadora_Retorno.Rootobject JSONGetTransportadoras()
        {
            JSON.Transportadora_Retorno.Rootobject oTrans = null;

            try
            {
                // On an error status or an empty body, this new empty object, not null, is
                // returned, so callers must check its items. Null comes only from a failed parse
                // or a null result from Comunicar.
                oTrans = new JSON.Transportadora_Retorno.Rootobject();
                var oRetHTTP = new JSON.RetornoHTTP.Rootobject();
                var bFlag = false;
                oRetHTTP = Comunicar(enumVTEX_Funcoes.Transportadoras, "");
                if (oRetHTTP != null)
                {
                    if (oRetHTTP.RetornoCodigo == (int) HttpStatusCode.OK)
                    {
                        if (oRetHTTP.APIRestResult == string.Empty)
                        {
                            bFlag = true;
                        }
                        else
                        {
                            oTrans = oJSONAux
                                .GerarJSonToClass<JSON.Transportadora_Retorno.Rootobject>(oRetHTTP.APIRestResult);
                            if (oTrans == null) bFlag = true;
                        }
                    }
                    else //Error
                    {
                        bFlag = true;
                    }

                    if (bFlag) //Error
                        VerificarRetornoAPI(oRetHTTP);
                }
                else
                {
                    oTrans = null;
                }
            }
            catch (Exception ex)
            {
                oTrans = null;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("VTEX\n(JSONGetTransportadoras)\n" + ex.Message, true);
                throw new Exception("VTEX\n(JSONGetTransportadoras)\n" + ex.Message);
            }

            return oTrans;
        }

        /// <summary>
        /// Creates an inactive product from a local row in department and category 1 and returns
        /// its new id through iId, which is -1 when creation fails. The name is DSC_TECNICO in
        /// proper case and the short description is DSC_PRODUTO in upper case. LinkId and keywords
        /// are derived from the name, with the account name as the first keyword. Returns true only
        /// for a 200 answer whose body parses.
        /// </summary>
        private bool JSONIncluirProduto(DataRow drProd, ref int iId)
        {
            JSON.Product_Insert_Envio.Rootobject JSONEnvio;
            JSON.Product_Retorno.Rootobject oResult;
            JSON.RetornoHTTP.Rootobject oRetHTTP;

            var bRetorno = false;
            iId = -1;

            try
            {
                JSONEnvio = new JSON.Product_Insert_Envio.Rootobject();
                oRetHTTP = new JSON.RetornoHTTP.Rootobject();
                oResult = new JSON.Product_Retorno.Rootobject();

                string Local;
                Local = "";

                JSONEnvio.DepartmentId = 1;
                JSONEnvio.CategoryId = 1;
                JSONEnvio.BrandId = Publicas.objAUX.IXROVELStrToInt(oDadoseCommerce.BrandId_Marca);
                JSONEnvio.RefId = drProd["COD_PRODUTO"].ToString().Trim();
                JSONEnvio.DescriptionShort = drProd["DSC_PRODUTO"].ToString().ToUpper().Trim();
                JSONEnvio.Name = drProd["DSC_TECNICO"].ToString().ToProper().Trim();
                JSONEnvio.LinkId = GerLinkId(JSONEnvio.Name);
                JSONEnvio.KeyWords = oDadoseCommerce.Usuario + "," + GerKeyWord(JSONEnvio.Name);
                // "s" is the sortable ISO 8601 pattern without an offset, here applied to UTC
                // time.
                JSONEnvio.ReleaseDate = DateTime.UtcNow.ToString("s");
                JSONEnvio.IsActive = false;

                Local = oJSONAux
                    .GerarClassToJSON<JSON.Product_Insert_Envio.Rootobject>(JSONEnvio);

                if (!string.IsNullOrEmpty(Local))
                {
                    oRetHTTP = Comunicar(enumVTEX_Funcoes.Produto, Local);
                    if (oRetHTTP.RetornoCodigo == (int) HttpStatusCode.OK)
                    {
                        Local = oRetHTTP.APIRestResult;
                        oResult = oJSONAux
                            .GerarJSonToClass<JSON.Product_Retorno.Rootobject>(Local);
                        if (oResult != null)
                        {
                            iId = oResult.Id;
                            bRetorno = true;
                        }
                    }

                    if (!bRetorno)
                        VerificarRetornoAPI(oRetHTTP);
                }
                else
                {
                    oeComm.onDisplayMessage("VTEX\n(JSONIncluirProduto)\n" + "ER-GerarJSON (Prod: " + JSONEnvio
                        .RefId +
                        ")", true);
                }
            }
            catch (Exception ex)
            {
                bRetorno = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("VTEX\n(JSONIncluirProduto)\n" + ex.Message, true);
                throw new Exception("VTEX\n(JSONIncluirProduto)\n" + ex.Message);
            }

            return bRetorno;
        }

        /// <summary>
        /// Posts a state change for an order, turning the enum name into the API form by replacing
        /// underscores with hyphens, so start_handling becomes "start-handling". It succeeds only
        /// on 200 with the body text "true", ignoring case.
        /// </summary>
        private bool JSONPostPedidos(string sOrderId, enumVTEX_OrderChange enumStatus)
        {
            JSON.RetornoHTTP.Rootobject oRetHTTP;
            var bFlag = false;
            var bRetorno = false;

            try
            {
                oRetHTTP = new JSON.RetornoHTTP.Rootobject();
                bFlag = false;
                oRetHTTP = Comunicar(enumVTEX_Funcoes.PedidosAlterarStatus,
                    sOrderId.ToString() + "\t" + enumStatus.ToString().Replace("_", "-"));
                if (oRetHTTP != null)
                {
                    if (oRetHTTP.RetornoCodigo == (int) HttpStatusCode.OK)
                    {
                        if (oRetHTTP.APIRestResult.ToLower() == "true")
                            bRetorno = true;
                        else
                            bFlag = true;
                    }
                    else //Error
                    {
                        bFlag = true;
                    }

                    if (bFlag) //Error
                        VerificarRetornoAPI(oRetHTTP);
                }
            }
            catch (Exception ex)
            {
                bRetorno = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("VTEX\n(JSONPostPedidos)\n" + ex.Message, true);
                throw new Exception("VTEX\n(JSONPostPedidos)\n" + ex.Message);
            }

            return bRetorno;
        }

        /// <summary>
        /// Posts the invoice number, value and issue date for a sale and returns the parsed result,
        /// passing the receipt through sRecibo. Null means failure. On a 404 a result holding only
        /// the order id is returned instead, which Subir_VendasStatus treats as done.
        /// </summary>
        private JSON.Pedidos_Invoice_Retorno.Rootobject JSONPostPedidosInvoice(DataRow oVenda, ref string sRecibo)
        {
            JSON.Pedidos_Invoice_envio.Rootobject JSONEnvio;
            JSON.RetornoHTTP.Rootobject oRetHTTP;
            JSON.Pedidos_Invoice_Retorno.Rootobject oResult = null;

            sRecibo = "";
            try
            {
                JSONEnvio = new JSON.Pedidos_Invoice_envio.Rootobject();
                oRetHTTP = new JSON.RetornoHTTP.Rootobject();
                var bFlag = false;

                JSONEnvio.invoiceNumber = GetInvoiceNumberOrKey("K", oVenda);
                if (string.IsNullOrEmpty(JSONEnvio.invoiceNumber)) JSONEnvio.invoiceNumber = GetInvoiceNumberOrKey("N", oVenda);
                // The sale value is sent in cents, so 123.45 becomes 12345. Convert.ToInt32 rounds
                // half to even, so 10.005 gives 1000, and values above about 21 million overflow
                // and throw.
                JSONEnvio.invoiceValue = Convert.ToInt32((decimal) oVenda["vlr_venda"] * 100.00M);
                JSONEnvio.issuanceDate = DateTime.UtcNow.ToString("s");

                var Local = oJSONAux
                    .GerarClassToJSON<JSON.Pedidos_Invoice_envio.Rootobject>(
                        JSONEnvio);

                if (!string.IsNullOrEmpty(Local))
                {
                    // The order id and the JSON body are the two tab fields that Comunicar's
                    // PedidosInvoice case reads.
                    oRetHTTP = Comunicar(enumVTEX_Funcoes.PedidosInvoice,
                        oVenda["nro_ecommerce"].ToString() + "\t" + Local);
                    if (oRetHTTP != null)
                    {
                        if (oRetHTTP.RetornoCodigo == (int) HttpStatusCode.OK)
                        {
                            if (oRetHTTP.APIRestResult != string.Empty)
                            {
                                oResult =
                                    oJSONAux
                                        .GerarJSonToClass<JSON.Pedidos_Invoice_Retorno.Rootobject>(
                                            oRetHTTP.APIRestResult);
                                if (oResult != null)
                                    sRecibo = oResult.receipt;
                                bFlag = oResult == null;
                            }
                            else
                            {
                                bFlag = true;
                            }
                        }
                        else //Error
                        {
                            if (oRetHTTP.RetornoCodigo == (int) HttpStatusCode.NotFound)
                            {
                                oResult = new JSON.Pedidos_Invoice_Retorno.Rootobject();
                                oResult.orderId = oVenda["nro_ecommerce"].ToString();
                            }

                            bFlag = true;
                        }

                        if (bFlag) //Error
                            VerificarRetornoAPI(oRetHTTP);
                    }
                }
                else
                {
                    oeComm.onDisplayMessage("VTEX\n(JSONPostPedidosInvoice)\n" + "ER-GerarJSON (Pedido-ID: " +
                                            oVenda["nro_ecommerce"].ToString() +
                                            ")", true);
                }
            }
            catch (Exception ex)
            {
                oResult = null;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("VTEX\n(JSONPostPedidosInvoice)\n" + ex.Message, true);
                throw new Exception("VTEX\n(JSONPostPedidosInvoice)\n" + ex.Message);
            }

            return oResult;
        }

        /// <summary>
        /// Sends start-handling for an order BD_Venda has just stored. The trailing tab leaves
        /// Comunicar's second field empty, so nothing is appended to the path. It succeeds only on
        /// 200 with the body "true", ignoring case.
        /// </summary>
        private bool JSONPostPedidosProntoParaManuseio(string sOrderId)
        {
            JSON.RetornoHTTP.Rootobject oRetHTTP;
            var bFlag = false;
            var bRetorno = false;

            try
            {
                oRetHTTP = new JSON.RetornoHTTP.Rootobject();
                bFlag = false;
                oRetHTTP = Comunicar(enumVTEX_Funcoes.PedidosProntoParaManuseio, sOrderId.ToString() + "\t");
                if (oRetHTTP != null)
                {
                    if (oRetHTTP.RetornoCodigo == (int) HttpStatusCode.OK)
                    {
                        if (oRetHTTP.APIRestResult.ToLower() == "true")
                            bRetorno = true;
                        else
                            bFlag = true;
                    }
                    else //Error
                    {
                        bFlag = true;
                    }

                    if (bFlag) //Error
                        VerificarRetornoAPI(oRetHTTP);
                }
            }
            catch (Exception ex)
            {
                bRetorno = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("VTEX\n(JSONPostPedidosProntoParaManuseio)\n" + ex.Message, true);
                throw new Exception("VTEX\n(JSONPostPedidosProntoParaManuseio)\n" + ex.Message);
            }

            return bRetorno;
        }

        /// <summary>
        /// Patches an order's invoice with its tracking number and a tracking URL built from a
        /// fixed tracking site plus that number. The invoice number in the path is chosen the same
        /// way JSONPostPedidosInvoice chose the one it sent. Returns true with sRecibo set only
        /// when the response body parses.
        /// </summary>
        private bool JSONPostPedidosTracking(DataRow drVenda, ref string sRecibo)
        {
            JSON.Pedidos_Tracking_Envio.Rootobject JSONEnvio;
            JSON.Pedidos_Invoice_Retorno.Rootobject oResult = null;
            JSON.RetornoHTTP.Rootobject oRetHTTP;
            var bFlag = false;
            var bRetorno = false;

            try
            {
                JSONEnvio = new JSON.Pedidos_Tracking_Envio.Rootobject();
                oRetHTTP = new JSON.RetornoHTTP.Rootobject();
                bFlag = false;

                string sChaveOrigem;

                var sChave = GetInvoiceNumberOrKey("K", drVenda);
                if (string.IsNullOrEmpty(sChave)) sChave = GetInvoiceNumberOrKey("N", drVenda);
                sChaveOrigem = drVenda["nro_ecommerce"].ToString();

                JSONEnvio.trackingNumber = drVenda["nro_track"].ToString();
                JSONEnvio.trackingUrl = "https://www.linkcorreios.com.br/?id=" + JSONEnvio.trackingNumber;

                var Local = oJSONAux
                    .GerarClassToJSON<JSON.Pedidos_Tracking_Envio.Rootobject>(
                        JSONEnvio);

                if (!string.IsNullOrEmpty(Local))
                {
                    // The field order must match Comunicar's PedidosTracking case: order id,
                    // invoice number, then body.
                    oRetHTTP = Comunicar(enumVTEX_Funcoes.PedidosTracking,
                        sChaveOrigem.ToString() + "\t" + sChave.ToString() + "\t" + Local);
                    if (oRetHTTP != null)
                    {
                        if (oRetHTTP.RetornoCodigo == (int) HttpStatusCode.OK)
                        {
                            if (oRetHTTP.APIRestResult != string.Empty)
                            {
                                oResult =
                                    oJSONAux
                                        .GerarJSonToClass<JSON.Pedidos_Invoice_Retorno.Rootobject>(
                                            oRetHTTP.APIRestResult);
                                if (oResult != null)
                                {
                                    sRecibo = oResult.receipt;
                                    bRetorno = true;
                                }

                                bFlag = oResult == null;
                            }
                            else
                            {
                                bFlag = true;
                            }
                        }
                        else //Error
                        {
                            bFlag = true;
                        }

                        if (bFlag) //Error
                            VerificarRetornoAPI(oRetHTTP);
                    }
                }
                else
                {
                    oeComm.onDisplayMessage("VTEX\n(JSONPostPedidos)\n" + "ER-GerarJSON (Pedido-ID: " +
                                            sChaveOrigem + ")", true);
                }
            }
            catch (Exception ex)
            {
                bRetorno = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("VTEX\n(JSONPostPedidosTracking)\n" + ex.Message, true);
                throw new Exception("VTEX\n(JSONPostPedidosTracking)\n" + ex.Message);
            }

            return bRetorno;
        }

        /// <summary>
        /// Sets the SKU's quantity in warehouse "1" from QTA_ESTOQUE, truncated toward zero (12.9
        /// becomes 12), with unlimitedQuantity always false. It succeeds only on 200 with the body
        /// "true", ignoring case.
        /// </summary>
        private bool JSONPutEstoque(int iSkuId, DataRow drProd)
        {
            JSON.Estoque_Envio.Rootobject JSONEnvio;
            JSON.RetornoHTTP.Rootobject oRetHTTP;
            var bFlag = false;
            var bRetorno = false;

            try
            {
                JSONEnvio = new JSON.Estoque_Envio.Rootobject();
                oRetHTTP = new JSON.RetornoHTTP.Rootobject();
                bFlag = false;

                JSONEnvio.dateUtcOnBalanceSystem = DateTime.UtcNow.ToString("s");
                JSONEnvio.quantity = (int) (decimal) drProd["QTA_ESTOQUE"];
                JSONEnvio.unlimitedQuantity = false;

                var Local = oJSONAux
                    .GerarClassToJSON<JSON.Estoque_Envio.Rootobject>(JSONEnvio);

                if (!string.IsNullOrEmpty(Local))
                {
                    oRetHTTP = Comunicar(enumVTEX_Funcoes.Estoque, iSkuId.ToString() + "\t1\t" + Local);
                    if (oRetHTTP != null)
                    {
                        if (oRetHTTP.RetornoCodigo == (int) HttpStatusCode.OK)
                        {
                            if (oRetHTTP.APIRestResult.ToLower() == "true")
                                bRetorno = true;
                            else
                                bFlag = true;
                        }
                        else //Error
                        {
                            bFlag = true;
                        }

                        if (bFlag) //Error
                            VerificarRetornoAPI(oRetHTTP);
                    }
                }
                else
                {
                    oeComm.onDisplayMessage("VTEX\n(JSONPutEstoque)\n" + "ER-GerarJSON (Prod: " + drProd["COD_PRODUTO"] +
                                            ")", true);
                }
            }
            catch (Exception ex)
            {
                bRetorno = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("VTEX\n(JSONPutEstoque)\n" + ex.Message, true);
                throw new Exception("VTEX\n(JSONPutEstoque)\n" + ex.Message);
            }

            return bRetorno;
        }

        /// <summary>
        /// Sends VALOR_VENDA as listPrice and VALOR_PROMOCAO as costPrice, each passed through
        /// Trunca with 2 places and converted to float, with markup 0. Success here is a 200 with
        /// an empty body.
        /// </summary>
        private bool JSONPutPreco(int iSkuId, DataRow drProd)
        {
            JSON.Preco_envio.Rootobject JSONEnvio;
            JSON.RetornoHTTP.Rootobject oRetHTTP;
            var bFlag = false;
            var bRetorno = false;

            try
            {
                JSONEnvio = new JSON.Preco_envio.Rootobject();
                oRetHTTP = new JSON.RetornoHTTP.Rootobject();
                bFlag = false;

                decimal dVendaN = (decimal) drProd["VALOR_VENDA"];
                decimal dPromoN = (decimal) drProd["VALOR_PROMOCAO"];

                dVendaN = Publicas.objAUX.Trunca(dVendaN, 2);
                dPromoN = Publicas.objAUX.Trunca(dPromoN, 2);

                // cFrete is the promotion's percentage below the sale price: 100.00 and 80.00 give
                // 20.00. A zero sale price gives 0 instead of dividing by zero.
                var cFrete = dVendaN != 0.00M ? ((100 - (dPromoN / dVendaN) * 100)) : 0.00M;
                cFrete = Publicas.objAUX.Trunca(cFrete, 2);

                JSONEnvio.markup = 0.0f;
                JSONEnvio.listPrice = (float) dVendaN;
                JSONEnvio.costPrice = (float) dPromoN;


                var Local = oJSONAux
                    .GerarClassToJSON<JSON.Preco_envio.Rootobject>(JSONEnvio);

                if (!string.IsNullOrEmpty(Local))
                {
                    oRetHTTP = Comunicar(enumVTEX_Funcoes.Preco, iSkuId.ToString() + "\t" + Local);
                    if (oRetHTTP != null)
                    {
                        if (oRetHTTP.RetornoCodigo == (int) HttpStatusCode.OK)
                        {
                            if (oRetHTTP.APIRestResult.ToLower() == string.Empty)
                                bRetorno = true;
                            else
                                bFlag = true;
                        }
                        else //Error
                        {
                            bFlag = true;
                        }

                        if (bFlag) //Error
                            VerificarRetornoAPI(oRetHTTP);
                    }
                }
                else
                {
                    oeComm.onDisplayMessage("VTEX\n(JSONPutPreco)\n" + "ER-GerarJSON (Prod: " + drProd["COD_PRODUTO"] +
                                            ")", true);
                }
            }
            catch (Exception ex)
            {
                bRetorno = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("VTEX\n(JSONPutPreco)\n" + ex.Message, true);
                throw new Exception("VTEX\n(JSONPutPreco)\n" + ex.Message);
            }

            return bRetorno;
        }

        /// <summary>
        /// Fetches one order's full details by id and appends the raw JSON to a daily
        /// VTEX_PEDIDOID_&lt;date&gt;.TXT in the current directory. Returns null when the status is
        /// not 200, the body is empty or it does not parse.
        /// </summary>
        private JSON.Pedidos_Retorno02.Rootobject JSONGetPedidoId(string orderId)
        {
            JSON.RetornoHTTP.Rootobject oRetHTTP;
            JSON.Pedidos_Retorno02.Rootobject oPedidos = null;
            var bFlag = false;

            try
            {
                oRetHTTP = new JSON.RetornoHTTP.Rootobject();
                bFlag = false;

                oRetHTTP = Comunicar(enumVTEX_Funcoes.PedidosId, orderId);
                if (oRetHTTP != null)
                {
                    // A Debug switch read from online.ini, after the real request has been sent,
                    // can replace the response with the contents of vtex_getpedidoid.txt and code
                    // 200.
                    var sTemp = "N";
                    Publicas.objINI.VarInis("Debug", "OBDALIN eCommerce VTEX", ref sTemp,
                        System.IO.Path.Combine(Environment.CurrentDirectory, "online.ini"), "R");
                    if (sTemp == "S")
                        if (File.Exists("vtex_getpedidoid.txt"))
                        {
                            oRetHTTP.RetornoCodigo = 200;
                            oRetHTTP.APIRestResult = File.ReadAllText("vtex_getpedidoid.txt");
                        }

                    if (oRetHTTP.RetornoCodigo == (int) HttpStatusCode.OK)
                    {
                        if (oRetHTTP.APIRestResult != string.Empty)
                        {
                            System.IO.File.AppendAllText("VTEX_PEDIDOID_" + Publicas.objDATA.DToS(DateTime.Now) + ".TXT",
                                oRetHTTP.APIRestResult + "\n\n");

                            oPedidos = oJSONAux
                                .GerarJSonToClass<JSON.Pedidos_Retorno02.Rootobject>(oRetHTTP.APIRestResult);
                            bFlag = oPedidos == null;

                            // In debug mode, when vtex_getpedidos.txt also exists, the order moves
                            // to today while keeping its time of day. Its sequence gets a "4"
                            // prefix and its orderId a "4-" prefix, so the stored ids differ from
                            // those in the file.
                            if (!bFlag && sTemp == "S")
                                if (File.Exists("vtex_getpedidos.txt"))
                                {
                                    var sDta = _oData.DToST(oPedidos.creationDate.DateTime);
                                    sDta = _oData.DToS(DateTime.Now) + " " + Publicas.objSTR.RetString(sDta, " ", 2);

                                    oPedidos.creationDate =
                                        (DateTimeOffset) Publicas.objDATA
                                            .SToDT(sDta);
                                    oPedidos.sequence = "4" + oPedidos.sequence;
                                    oPedidos.orderId = "4-" + oPedidos.orderId;
                                }
                        }
                        else
                        {
                            bFlag = true;
                        }
                    }
                    else //Error
                    {
                        bFlag = true;
                    }

                    if (bFlag) //Error
                        VerificarRetornoAPI(oRetHTTP);
                }
            }
            catch (Exception ex)
            {
                oPedidos = null;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("VTEX\n(JSONGetPedidoId)\n" + ex.Message, true);
                throw new Exception("VTEX\n(JSONGetPedidoId)\n" + ex.Message);
            }


            return oPedidos;
        }


        /// <summary>
        /// Fetches one page of ready-for-handling orders and appends the raw JSON to a daily
        /// VTEX_PEDIDOS_&lt;date&gt;.TXT. Null means an error status, an empty body or a failed
        /// parse, and Baixar_Vendas then stops paging. The same Debug switch can replace the
        /// response with vtex_getpedidos.txt.
        /// </summary>
        private JSON.Pedidos_Retorno.Rootobject JSONGetPedidos(int iPage)
        {
            JSON.RetornoHTTP.Rootobject oRetHTTP;
            JSON.Pedidos_Retorno.Rootobject oPedidos = null;
            var bFlag = false;

            try
            {
                oRetHTTP = new JSON.RetornoHTTP.Rootobject();
                bFlag = false;


                oRetHTTP = Comunicar(enumVTEX_Funcoes.PedidosStatus,
                    enumVTEX_OrderStatus.ready_for_handling.ToString().Replace("_", "-") + "\t" + iPage);
                if (oRetHTTP != null)
                {
                    string sTemp = "N";
                    Publicas.objINI.VarInis("Debug", "OBDALIN eCommerce VTEX", ref sTemp,
                        System.IO.Path.Combine(Environment.CurrentDirectory, "online.ini"), "R");
                    if (sTemp == "S")
                        if (File.Exists("vtex_getpedidos.txt"))
                        {
                            oRetHTTP.RetornoCodigo = 200;
                            oRetHTTP.APIRestResult = File.ReadAllText("vtex_getpedidos.txt");
                        }

                    if (oRetHTTP.RetornoCodigo == (int) HttpStatusCode.OK)
                    {
                        if (oRetHTTP.APIRestResult != string.Empty)
                        {
                            System.IO.File.AppendAllText("VTEX_PEDIDOS_" + Publicas.objDATA.DToS(DateTime.Now) + ".TXT",
                                oRetHTTP.APIRestResult + "\n\n");

                            oPedidos = oJSONAux
                                .GerarJSonToClass<JSON.Pedidos_Retorno.Rootobject>(oRetHTTP.APIRestResult);

                            if (oPedidos == null)
                                bFlag = true;
                        }
                        else
                        {
                            bFlag = true;
                        }
                    }
                    else //Error
                    {
                        bFlag = true;
                    }

                    if (bFlag) //Error
                        VerificarRetornoAPI(oRetHTTP);
                }
            }
            catch (Exception ex)
            {
                oPedidos = null;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("VTEX\n(JSONGetPedidos)\n" + ex.Message, true);
                throw new Exception("VTEX\n(JSONGetPedidos)\n" + ex.Message);
            }


            return oPedidos;
        }
       

        /// <summary>
        /// Reads or writes, according to sGravarLer, every VTEX setting under the "VTEX" section
        /// for the current store, one key at a time through Configuracao, and then logs the values.
        /// Booleans pass through "S"/"N" text: the current flag becomes text, goes by ref, and is
        /// read back. The Correios object is created first when null because its fields are passed
        /// by ref. The token is logged only as asterisks.
        /// </summary>
        public static void DadosConfiguracao(IWin32Window wTela, eCommerce.eCommerceAtivos oAtivos, Auxiliar.TipoConexao tpConexao, string sGravarLer)
        {
            try
            {
                var sSecaoeCommerce = Publicas.enumeCommerce.VTEX.ToString();
                var vxx = Publicas.EnumDescription(Publicas.enumeCommerce.VTEX);
                var sTemp = "";
                //URL
                Almevik.ProPublicas.Configuracao(wTela, sSecaoeCommerce, "URL", ref oAtivos.URL, eTipoIni: Almevik.ProPublicas.ConfiguracaoEnum.Configurar, sCodLoja: Almevik.ProPublicas.sCodLoja, tpConexao: tpConexao, sTipo: sGravarLer);
                Almevik.ProPublicas.Configuracao(wTela, sSecaoeCommerce, "URL Preco", ref oAtivos.URLPreco, eTipoIni: Almevik.ProPublicas.ConfiguracaoEnum.Configurar, sCodLoja: Almevik.ProPublicas.sCodLoja, tpConexao: tpConexao, sTipo: sGravarLer);
                //Chave
                Almevik.ProPublicas.Configuracao(wTela, sSecaoeCommerce, "Chave", ref oAtivos.Chave, eTipoIni: Almevik.ProPublicas.ConfiguracaoEnum.Configurar, sCodLoja: Almevik.ProPublicas.sCodLoja, tpConexao: tpConexao, sTipo: sGravarLer);
                //Token
                Almevik.ProPublicas.Configuracao(wTela, sSecaoeCommerce, "TOKEN", ref oAtivos.Token, eTipoIni: Almevik.ProPublicas.ConfiguracaoEnum.Configurar, sCodLoja: Almevik.ProPublicas.sCodLoja, tpConexao: tpConexao, sTipo: sGravarLer);
                //Usuario
                Almevik.ProPublicas.Configuracao(wTela, sSecaoeCommerce, "AccountName", ref oAtivos.Usuario, eTipoIni: Almevik.ProPublicas.ConfiguracaoEnum.Configurar, sCodLoja: Almevik.ProPublicas.sCodLoja, tpConexao: tpConexao, sTipo: sGravarLer);
                //Vendedor Padrao
                Almevik.ProPublicas.Configuracao(wTela, sSecaoeCommerce, "Vendedor Padrao", ref oAtivos.VendedorPadrao, eTipoIni: Almevik.ProPublicas.ConfiguracaoEnum.Configurar, sCodLoja: Almevik.ProPublicas.sCodLoja, tpConexao: tpConexao, sTipo: sGravarLer);
                //BrandId (Marca)
                Almevik.ProPublicas.Configuracao(wTela, sSecaoeCommerce, "BrandId Marca", ref oAtivos.BrandId_Marca, eTipoIni: Almevik.ProPublicas.ConfiguracaoEnum.Configurar, sCodLoja: Almevik.ProPublicas.sCodLoja, tpConexao: tpConexao, sTipo: sGravarLer);

                //Cadastrar
                sTemp = !oAtivos.Cadastrar ? "N" : "S";
                Almevik.ProPublicas.Configuracao(wTela, sSecaoeCommerce, "Cadastrar", ref sTemp, eTipoIni: Almevik.ProPublicas.ConfiguracaoEnum.Configurar, sCodLoja: Almevik.ProPublicas.sCodLoja, tpConexao: tpConexao, sTipo: sGravarLer);
                oAtivos.Cadastrar = sTemp == "S";

                //Preco
                sTemp = !oAtivos.Preco ? "N" : "S";
                Almevik.ProPublicas.Configuracao(wTela, sSecaoeCommerce, "Preco", ref sTemp, eTipoIni: Almevik.ProPublicas.ConfiguracaoEnum.Configurar, sCodLoja: Almevik.ProPublicas.sCodLoja, tpConexao: tpConexao, sTipo: sGravarLer);
                oAtivos.Preco = sTemp == "S";

                //Estoque
                sTemp = !oAtivos.Estoque ? "N" : "S";
                Almevik.ProPublicas.Configuracao(wTela, sSecaoeCommerce, "Estoque", ref sTemp, eTipoIni: Almevik.ProPublicas.ConfiguracaoEnum.Configurar, sCodLoja: Almevik.ProPublicas.sCodLoja, tpConexao: tpConexao, sTipo: sGravarLer);
                oAtivos.Estoque = sTemp == "S";

                //Venda
                sTemp = !oAtivos.Venda ? "N" : "S";
                Almevik.ProPublicas.Configuracao(wTela, sSecaoeCommerce, "Venda", ref sTemp, eTipoIni: Almevik.ProPublicas.ConfiguracaoEnum.Configurar, sCodLoja: Almevik.ProPublicas.sCodLoja, tpConexao: tpConexao, sTipo: sGravarLer);
                oAtivos.Venda = sTemp == "S";


                //Correio
                sTemp = !oAtivos.Correio ? "N" : "S";
                Almevik.ProPublicas.Configuracao(wTela, sSecaoeCommerce, "Correio", ref sTemp, eTipoIni: Almevik.ProPublicas.ConfiguracaoEnum.Configurar, sCodLoja: Almevik.ProPublicas.sCodLoja, tpConexao: tpConexao, sTipo: sGravarLer);
                oAtivos.Correio = sTemp == "S";

                if (oAtivos.oDadosCorreio == null)
                    oAtivos.oDadosCorreio = new eCommerce.eCommerceAtivos.Correios();

                Almevik.ProPublicas.Configuracao(wTela, sSecaoeCommerce, "Correios_URL", ref oAtivos.oDadosCorreio.URL, eTipoIni: Almevik.ProPublicas.ConfiguracaoEnum.Configurar, sCodLoja: Almevik.ProPublicas.sCodLoja, tpConexao: tpConexao, sTipo: sGravarLer);
                Almevik.ProPublicas.Configuracao(wTela, sSecaoeCommerce, "Correios_CartaoPostagem", ref oAtivos.oDadosCorreio.CartaoPostagem, eTipoIni: Almevik.ProPublicas.ConfiguracaoEnum.Configurar, sCodLoja: Almevik.ProPublicas.sCodLoja, tpConexao: tpConexao, sTipo: sGravarLer);
                Almevik.ProPublicas.Configuracao(wTela, sSecaoeCommerce, "Correios_CodigoAdministrativo", ref oAtivos.oDadosCorreio.CodigoAdministrativo, eTipoIni: Almevik.ProPublicas.ConfiguracaoEnum.Configurar, sCodLoja: Almevik.ProPublicas.sCodLoja, tpConexao: tpConexao, sTipo: sGravarLer);
                Almevik.ProPublicas.Configuracao(wTela, sSecaoeCommerce, "Correios_IdContrato", ref oAtivos.oDadosCorreio.IdContrato, eTipoIni: Almevik.ProPublicas.ConfiguracaoEnum.Configurar, sCodLoja: Almevik.ProPublicas.sCodLoja, tpConexao: tpConexao, sTipo: sGravarLer);
                Almevik.ProPublicas.Configuracao(wTela, sSecaoeCommerce, "Correios_Usuario", ref oAtivos.oDadosCorreio.Usuario, eTipoIni: Almevik.ProPublicas.ConfiguracaoEnum.Configurar, sCodLoja: Almevik.ProPublicas.sCodLoja, tpConexao: tpConexao, sTipo: sGravarLer);
                Almevik.ProPublicas.Configuracao(wTela, sSecaoeCommerce, "Correios_Senha", ref oAtivos.oDadosCorreio.Senha, eTipoIni: Almevik.ProPublicas.ConfiguracaoEnum.Configurar, sCodLoja: Almevik.ProPublicas.sCodLoja, tpConexao: tpConexao, sTipo: sGravarLer);
                Almevik.ProPublicas.Configuracao(wTela, sSecaoeCommerce, "Correios_NumeroDiretoria", ref oAtivos.oDadosCorreio.NumeroDiretoria, eTipoIni: Almevik.ProPublicas.ConfiguracaoEnum.Configurar, sCodLoja: Almevik.ProPublicas.sCodLoja, tpConexao: tpConexao, sTipo: sGravarLer);
                Almevik.ProPublicas.Configuracao(wTela, sSecaoeCommerce, "Correios_DimensoesEmbalagem", ref oAtivos.oDadosCorreio.DimensoesEmbalagem, eTipoIni: Almevik.ProPublicas.ConfiguracaoEnum.Configurar, sCodLoja: Almevik.ProPublicas.sCodLoja, tpConexao: tpConexao, sTipo: sGravarLer);

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss"));
                eCommerce._sbLog.AppendLine(" \t\t\tURL       : " + oAtivos.URL);
                eCommerce._sbLog.AppendLine(" \t\t\tUSUARIO   : " + oAtivos.Usuario);
                eCommerce._sbLog.AppendLine(" \t\t\tCHAVE     : " + oAtivos.Chave);
                eCommerce._sbLog.AppendLine(" \t\t\tTOKEN     : " + (string.IsNullOrEmpty(oAtivos.Token) ? "" : "********"));
                eCommerce._sbLog.AppendLine(" \t\t\tBRANDID   : " + oAtivos.BrandId_Marca);
                eCommerce._sbLog.AppendLine(" \t\t\tVEN PADRAO: " + oAtivos.VendedorPadrao);
                eCommerce._sbLog.AppendLine(" \t\t\tCADASTRAR : " + oAtivos.Cadastrar);
                eCommerce._sbLog.AppendLine(" \t\t\tPRECO     : " + oAtivos.Preco);
                eCommerce._sbLog.AppendLine(" \t\t\tESTOQUE   : " + oAtivos.Estoque);
                eCommerce._sbLog.AppendLine(" \t\t\tVENDA     : " + oAtivos.Venda);
                eCommerce._sbLog.AppendLine(" \t\t\tCORREIO   : " + oAtivos.Correio);
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsVTEX.DadosConfiguracao");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                throw new Exception("clsVTEX.DadosConfiguracao: " + ex.Message);
            }
        }

        /// <summary>
        /// Sets defaults: a base URL holding the {nomedaconta} placeholder that Comunicar fills
        /// with Usuario, brand 1, every feature on except Correios, and no Correios data. When
        /// either of two source files exists two folders above the working directory, fixed sample
        /// account, key, token, brand, seller and Correios values replace them.
        /// </summary>
        public static void DefaultDadosConfiguracao(eCommerce.eCommerceAtivos oAtivos)
        {
            oAtivos.URL = "https://{nomedaconta}.vtexcommercestable.com.br/api/";
            oAtivos.Usuario = "";
            oAtivos.Chave = "";
            oAtivos.Token = "";
            oAtivos.BrandId_Marca = "1";
            oAtivos.VendedorPadrao = "";
            oAtivos.Cadastrar = true;
            oAtivos.Preco = true;
            oAtivos.Estoque = true;
            oAtivos.Venda = true;
            oAtivos.Correio = false;
            oAtivos.oDadosCorreio = null;

            if (File.Exists(@"..\..\FormEvteVik.vb") ||
                File.Exists(@"..\..\Form1.cs"))
            {
                oAtivos.Usuario = "contaexemplo";
                oAtivos.Chave = "<VTEX_APP_KEY>";
                oAtivos.Token = "<VTEX_APP_TOKEN>";
                oAtivos.BrandId_Marca = "2000001";
                oAtivos.VendedorPadrao = "22";
                oAtivos.Cadastrar = true;
                oAtivos.Preco = true;
                oAtivos.Estoque = true;
                oAtivos.Venda = true;
                oAtivos.Correio = true;
                oAtivos.oDadosCorreio = new eCommerce.eCommerceAtivos.Correios("<CORREIOS_ID_1>", "<CORREIOS_ID_2>", "10x11x16", "<CORREIOS_ID_3>", 0L,
                    "", "<CORREIOS_SENHA>", "https://apphom.correios.com.br/SigepMasterJPA/AtendeClienteService/AtendeCliente?wsdl", "sigep");
            }
        }

        /// <summary>
        /// Runs one pass. "U" uploads products, sale status and tracking in that order, each only
        /// when enabled and no stop flag is set. "D" also requires the Remoto connection and, with
        /// sales enabled, downloads orders. An empty store code stops before any work. Exceptions
        /// are logged, shown and kept in _sMensagem, not rethrown, and the finally closes both
        /// connections and clears the request.
        /// </summary>
        public void Executar(string psIntegracao)
        {
            try
            {
                if (clsPublicas.ConectarBancoDados(oeComm))
                {
                    if (Almevik.ProPublicas.sCodLoja == string.Empty)
                    {
                        oeComm.onDisplayMessage("VTEX\n(Executar)\nContrato não Informado !", true);
                        return;
                    }

                    if (psIntegracao == "U")
                    {
                        if (oDadoseCommerce.Cadastrar || oDadoseCommerce.Preco || oDadoseCommerce.Estoque)
                            if (!eCommerce.bTerminar && !eCommerce.bSuspend)
                                Subir_DadosProdutos();

                        if (oDadoseCommerce.Venda)
                            if (!eCommerce.bTerminar && !eCommerce.bSuspend)
                                Subir_VendasStatus();
                        if (oDadoseCommerce.Correio)
                            if (!eCommerce.bTerminar && !eCommerce.bSuspend)
                                Subir_Etiquetas();
                    }
                    else if (psIntegracao == "D" && clsPublicas.ConectarBancoDados(oeComm, Auxiliar.TipoConexao.Remoto))
                    {
                        if (oDadoseCommerce.Venda)
                            if (!eCommerce.bTerminar && !eCommerce.bSuspend)
                                Baixar_Vendas();
                    }
                }
            }
            catch (Exception ex)
            {
                _sMensagem = "Executar: \n" + ex.Message;
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsVTEX.Executar");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("VTEX\n" + ex.Message, true);
            }
            finally
            {
                clsPublicas.DesconectarBancoDados();
                clsPublicas.DesconectarBancoDados(Auxiliar.TipoConexao.Remoto);
                ReiniciarWC();
            }
        }

        /// <summary>
        /// Funcoes Especiais
        /// </summary>
        /// <param name="enumFuncao">Tipo da Funcao</param>
        public async void FuncaoAdministrativa(enumVTEX_ADM enumFuncao, eCommerce.eCommerceAtivos oAtivo)
        {
            try
            {
                // As an async void method, it returns to its caller at the first await. Exceptions
                // raised after that point are caught here and shown in message boxes, and the
                // finally closes the ConectarEm connection even after the early return.
                if (clsPublicas.ConectarBancoDados(oeComm, oeComm.ConectarEm))
                {
                    if (Almevik.ProPublicas.sCodLoja == string.Empty)
                    {
                        oeComm.onDisplayMessage("VTEX\n(Executar)\nContrato não Informado !", true);
                        return;
                    }

                    switch (enumFuncao)
                    {
                        case enumVTEX_ADM.Correios:
                            // The per-service Correios settings are loaded first, and the label
                            // form opens modally only when at least one exists.
                            var lsLista = await PreencheClassConfiguracaoTransportadoras();

                            if (lsLista != null && lsLista.Count > 0)
                            {
                                FormGerarEtiquetas oForm = new FormGerarEtiquetas();
                                oForm._oAtivo = oAtivo;
                                oForm._lsCorreiosCfg = lsLista;
                                oForm._oEcommerce = oeComm;
                                oForm.ShowDialog(oeComm.Tela);
                            }
                            else
                            {
                                MessageBox.Show(oeComm.Tela, "Dados do Correio não Configurados !", "Atenção",
                                    MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                            }
                            break;
                    }
                }
                else
                {
                    MessageBox.Show(oeComm.Tela,
                        "FuncaoAdministrativa: \n" +
                        "Não foi Possível Conectar a Base de Dados !", "Atenção",
                        MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(oeComm.Tela, "FuncaoAdministrativa: \n" + ex.Message, "Atenção", MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
            }
            finally
            {
                clsPublicas.DesconectarBancoDados(oeComm.ConectarEm);
            }
        }

        /// <summary>
        /// Loads the stored carrier settings on a worker thread while a wait message is shown. It
        /// groups rows into one DadosTransportador per carrier code, the third "_"-separated field
        /// of dsc_chave. A CODSERV key carries "code - name - id": "A1 - Nome - 42" gives code
        /// "A1", name "Nome" and service id 42, or 0 if the id does not parse. An IMGSIMBOLO key
        /// carries the image. Returns null when there are no rows.
        /// </summary>
        public async Task<List<eCommerce.DadosTransportador>> PreencheClassConfiguracaoTransportadoras()
        {
            DataTable dtDados = new DataTable();
            clsMensagem oMSG = null;
            List<eCommerce.DadosTransportador> lsResult = null;
            string sSecao;

            try
            {
                oMSG = new clsMensagem();
                oMSG.Mensagem("Verificando Configuração !");

                sSecao = Publicas.enumeCommerce.VTEX.ToString();
                await Task.Run(() => dtDados =
                    clsPublicas.DadosConfiguracaoTransportadoras(sSecao, null, "R", this.oeComm));


                if (dtDados != null && dtDados.Rows.Count > 0)
                {
                    string sChave;
                    long lpId = 0;
                    int iPos = -1;
                    lsResult = new List<eCommerce.DadosTransportador>();
                    string sValor;

                    foreach (DataRow dRow in dtDados.Rows)
                    {
                        sChave = dRow["dsc_chave"].ToString();
                        sValor = dRow["dsc_valor"].ToString();

                        sChave = Publicas.objSTR.RetString(sChave, "_", 3).Trim();
                        iPos = lsResult.FindIndex(oItem => oItem.CodigoeCommerce == sChave);
                        if (iPos < 0)
                        {
                            lsResult.Add(new eCommerce.DadosTransportador());
                            iPos = lsResult.Count() - 1;
                        }

                        if (iPos > -1)
                        {
                            lsResult[iPos].CodigoeCommerce = sChave;
                            if (dRow["dsc_chave"].ToString().IndexOf("CODSERV") > -1)
                            {
                                long.TryParse(Publicas.objSTR.RetString(sValor, "-", 3).Trim(), out lpId);
                                lsResult[iPos].CodigoCorreios = Publicas.objSTR.RetString(sValor, "-", 1).Trim();
                                lsResult[iPos].NomeCorreios = Publicas.objSTR.RetString(sValor, "-", 2).Trim();
                                lsResult[iPos].idServicoCorreios = lpId;
                            }
                            else if (dRow["dsc_chave"].ToString().IndexOf("IMGSIMBOLO") > -1)
                            {
                                lsResult[iPos].ImagemCorreios = sValor;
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
                    // The message window is released and its task awaited in every path, error
                    // paths included.
                    oMSG.ReleaseWindow();
                    await oMSG.oMensagemTask;
                }
            }

            return lsResult;
        }

        /// <summary>
        /// Turns VTEX shipping policies into DadosTransportador entries holding only the trimmed
        /// policy id and name. It returns null when there are none or the call failed, and rethrows
        /// errors wrapped.
        /// </summary>
        public List<eCommerce.DadosTransportador> GetTransportador()
        {
            List<eCommerce.DadosTransportador> lsRetorno = null;
            JSON.Transportadora_Retorno.Rootobject oTrans = null;

            try
            {
                oTrans = JSONGetTransportadoras();
                if (oTrans != null && oTrans.items != null && oTrans.items.Count() > 0)
                {
                    lsRetorno = new List<eCommerce.DadosTransportador>();
                    foreach (var oItem in oTrans.items)
                        lsRetorno.Add(new eCommerce.DadosTransportador("", oItem.id.Trim(), 0L, "", "", oItem.name.Trim()));
                }
            }
            catch (Exception ex)
            {
                throw new Exception("clsVTEX.GetTransportador\n" + ex.Message);
            }

            return lsRetorno;
        }


        /// <summary>
        /// Administrative actions for FuncaoAdministrativa; Correios opens the label and tracking
        /// form.
        /// </summary>
        public enum enumVTEX_ADM
        {
            [Description("Correios - Etiqueta/Rastreio")]
            Correios
        }


        /// <summary>
        /// Nomes Correspondentes a Funcoes de Metodos e Links. 
        /// </summary>
        public enum enumVTEX_Funcoes
        {
            /// <summary>
            /// Each member name must also exist in enumVTEX_Metodos, because Comunicar maps between
            /// the two by name. Comunicar does not read these descriptions.
            /// </summary>
            [Description("Dados das Categorias")] CategoryTree,
            [Description("Dados das Marcas")] BrandList,
            [Description("Estoque")] Estoque,
            [Description("Estoque Pelo Id do Produto")] EstoqueListByProductId,
            [Description("Pedidos Alterar Status")] PedidosAlterarStatus,
            [Description("Pedidos Por Descrição")] PedidosDescricao,
            [Description("Pedido (Detalhe)")] PedidosId,
            [Description("Pedido (Finalizado)")] PedidosInvoice,
            [Description("Pedido (Pronto para Manuseio)")] PedidosProntoParaManuseio,
            [Description("Pedidos Por Status")] PedidosStatus,
            [Description("Pedidos Atualizar Número do Correio")] PedidosTracking,
            [Description("Preços")] Preco,
            [Description("Produtos")] Produto,
            [Description("ProdutosId")] ProdutoId,
            [Description("Produtos RefId")] ProdutoRefId,
            [Description("Produtos Dados Variados")] ProdutoVariations,
            [Description("Especificação Por Atributo")] Specifications,
            [Description("Retorna Transportadoras")] Transportadoras
        }


        /// <summary>
        /// Each description is a verb and a path separated by a space. Comunicar splits them and
        /// fills the {…} placeholders from its argument fields. Paths are relative to the
        /// configured base URL, except Preco, whose address comes from URLPreco.
        /// </summary>
        public enum enumVTEX_Metodos
        {
            [Description("GET catalog_system/pub/category/tree/")] CategoryTree,
            [Description("GET catalog_system/pvt/brand/list")] BrandList,
            [Description("PUT logistics/pvt/inventory/skus/{skuId}/warehouses/{warehouseId}")] Estoque,
            [Description("GET catalog_system/pvt/sku/stockkeepingunitByProductId/")] EstoqueListByProductId,
            [Description("POST oms/pvt/orders/{orderId}/changestate/")] PedidosAlterarStatus,
            [Description("GET oms/pvt/orders?f_statusDescription=")] PedidosDescricao,
            [Description("GET oms/pvt/orders/")] PedidosId,
            [Description("POST oms/pvt/orders/{orderId}/invoice")] PedidosInvoice,
            [Description("POST oms/pvt/orders/{orderId}/start-handling")] PedidosProntoParaManuseio,
            [Description("GET oms/pvt/orders?f_status={orderstatus}&page={pagenumber}")] PedidosStatus,
            [Description("PATCH oms/pvt/orders/{orderId}/invoice/{invoiceNumber}")] PedidosTracking,
            [Description("PUT https://api.vtex.com/{nomedaconta}/pricing/prices/")] Preco,
            [Description("POST catalog/pvt/product")] Produto,
            [Description("GET catalog_system/pvt/products/ProductGet/")] ProdutoId,
            [Description("GET catalog_system/pvt/products/productgetbyrefid/")] ProdutoRefId,
            [Description("GET catalog_system/pub/products/variations/{productId}")] ProdutoVariations,
            [Description("GET catalog_system/pub/specification/field/listByCategoryId/categoryId")] Specifications,
            [Description("GET logistics/pvt/shipping-policies")] Transportadoras
        }


        /// <summary>
        /// State names for JSONPostPedidos; underscores are replaced by hyphens before sending.
        /// </summary>
        public enum enumVTEX_OrderChange
        {
            order_completed,
            start_handling,
            handling,
            ready_for_handling,
            cancel
        }

        /// <summary>
        /// Order states. Only ready_for_handling is used here, as "ready-for-handling", both in the
        /// list query and when checking each listed order's status.
        /// </summary>
        public enum enumVTEX_OrderStatus
        {
            waiting_for_sellers_confirmation,
            payment_pending,
            payment_approved,
            ready_for_handling,
            handling,
            invoiced,
            canceled
        }
    }
}
