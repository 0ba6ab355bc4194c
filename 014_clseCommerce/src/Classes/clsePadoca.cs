/*
 * Imports open orders from an online ordering service into the store database and marks settled
 * local sales. Comunicar is the one HTTP gateway: it renews an expiring bearer token, fetches the
 * store key when it is missing, takes method and path from the enumePadoca_Metodos member named
 * like the requested function, and returns status and raw body. Baixar_Vendas runs the download
 * through JSONGetPedidosQuantidadeAbertos, JSONGetPedidos, JaBaixouPedido, BD_Cliente and
 * BD_Venda, and Executar chooses upload or download and closes the connections afterwards. All
 * database helpers share the static clsPublicas commands, and every method needs oeComm and
 * oDadoseCommerce set beforehand.
 */
using Almevik;
using Auxiliares;
using static clseCommerce.Classes.JSON.ePadoca_Erro;
using clseCommerce.Classes.JSON.ePadoca_LojasAcesso_Retorno;
using clseCommerce.Classes.JSON.ePadoca_Pedidos_Retorno;
using static clseCommerce.Classes.JSON.ePadoca_Token_Retorno;
using static clseCommerce.Classes.JSON.RetornoHTTP;
using clseCommerce.Classes.XML;
using static clseCommerce.Classes.XML.clsA7EstoqueExport;
using clseCommerce.DTO;
using clseCommerce.Forms;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Threading.Tasks;
using System.Windows.Forms;
using static Auxiliares.clsEnum;
using static Auxiliares.Publicas;
using static clseCommerce.eCommerce;

namespace clseCommerce.Classes
{
    /// <summary>
    /// Every database helper clears and refills the shared clsPublicas command objects, and
    /// Comunicar keeps its request in an instance field, so calls on one instance must not overlap.
    /// </summary>
    class clsePadoca
    {
        #region DECLARACAO DE VARIAVEIS
        /// <summary>
        /// The request most recently built by Comunicar; each call replaces it and ReiniciarWC
        /// drops it, so it carries no state from one call to the next.
        /// </summary>
        private HttpWebRequest _apiePadoca;

        /// <summary>
        /// Serializer helper used for every JSON parse of service replies and for the XML read and
        /// write of the product hash file and of the stock report.
        /// </summary>
        private clsXMLJSonClass oJSONAux;
        /// <summary>
        /// Host object that supplies onDisplayMessage, the owner window Tela and ConectarEm; nearly
        /// every method reports through it, so it must be assigned before any call.
        /// </summary>
        public eCommerce oeComm;
        /// <summary>
        /// Settings for this integration: base URL, credentials, token and its expiry, store key,
        /// default seller and contact, and feature flags. Comunicar rewrites Token, TokenValidade
        /// and Chave and persists them through DadosConfiguracao.
        /// </summary>
        public eCommerceAtivos oDadoseCommerce;

        /// <summary>
        /// Last error text set by Comunicar, IniciarWC or Executar for the caller to read; each new
        /// error overwrites it.
        /// </summary>
        public string _sMensagem = string.Empty;
        public Data _oData = new Data();
        #endregion

        /// <summary>
        /// Only the serializer helper is created here; oeComm and oDadoseCommerce stay null until
        /// the caller fills them.
        /// </summary>
        public clsePadoca()
        {
            oJSONAux = new clsXMLJSonClass();
        }

        #region BANCO DE DADOS
        /// <summary>
        /// Updates the e-commerce status of one local sale row to sStatus. The row must carry
        /// dta_orcamento as a DateTime plus nro_orcamento, nro_ecommerce and the invoice columns
        /// read by GetInvoiceNumberOrKey. Returns the result of the non-query; an exception is
        /// shown and turned into false rather than rethrown.
        /// </summary>
        bool BD_AlteraStatuseCommerce(string sStatus, DataRow drVenda, string sRecibo)
        {
            bool bRetorno = false;
            try
            {
                string sSQL;

                sSQL = "";
                sSQL += clsComandos.UpdateStatuseCommerce();

                // Control number chosen by priority: electronic invoice number, then the
                // access-key control number, then the coupon number, then the quote number, as
                // GetInvoiceNumberOrKey resolves it for "N".
                string sNroControle = GetInvoiceNumberOrKey("N", drVenda);
                string sDtaOrcamento = eCommerce._oData.DToST((DateTime)drVenda["dta_orcamento"]);

                // The shared local command is reused by every helper, so parameters left by the
                // previous statement are cleared before this one is bound.
                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.CommandText = sSQL;
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codloja", ProPublicas.sCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroorcamento", drVenda["nro_orcamento"].ToString());
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@dtaorcamento", sDtaOrcamento);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroecommerce", drVenda["nro_ecommerce"].ToString());
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codecommerce", oDadoseCommerce.Codigo);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@stsecommerce", sStatus);
                // An empty sRecibo falls back to the control number; Subir_VendasStatus passes an
                // empty receipt, so in that path both columns receive the same value.
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@iderecibopedido", (sRecibo != string.Empty ? sRecibo : sNroControle));
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nrocontrole", sNroControle);

                bRetorno = clsPublicas._oAdoLocal.GenericExecSqlNonQuery(clsPublicas._oComandoLocal, false, false, true);
            }
            catch (Exception ex)
            {
                bRetorno = false;
                this.oeComm.onDisplayMessage("ePadoca\n(BD.BD_AlteraStatuseCommerce)\n" + ex.Message, true);
            }
            return bRetorno;
        }

        /// <summary>
        /// Same pattern as BD_AlteraStatuseCommerce for tracking data: status and receipt are built
        /// into the SQL text by UpdateEtiquetaeCommerce, while store, quote, order, integration
        /// code and the row's nro_track go in as parameters. An exception is shown and returns
        /// false.
        /// </summary>
        bool BD_AlteraStatusTrack(string sStatus, string sRecibo, DataRow drVenda)
        {
            bool bRetorno = false;
            try
            {
                string sSQL;

                sSQL = "";
                sSQL += clsComandos.UpdateEtiquetaeCommerce(sStatus, sRecibo);

                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.CommandText = sSQL;

                string sDtaOrcamento = eCommerce._oData.DToST((DateTime)drVenda["dta_orcamento"]);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codloja", ProPublicas.sCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroorcamento", drVenda["nro_orcamento"].ToString());
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@dtaorcamento", sDtaOrcamento);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroecommerce", drVenda["nro_ecommerce"].ToString());
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codecommerce", oDadoseCommerce.Codigo);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nrotrack", drVenda["nro_track"].ToString());

                bRetorno = clsPublicas._oAdoLocal.GenericExecSqlNonQuery(clsPublicas._oComandoLocal, false, false, true);
            }
            catch (Exception ex)
            {
                bRetorno = false;
                this.oeComm.onDisplayMessage("ePadoca\n(BD.BD_AlteraStatusTrack)\n" + ex.Message, true);
            }
            return bRetorno;
        }

        /// <summary>
        /// Registers the buyer of one order by e-mail, first in the cloud database and then, when
        /// the two databases differ, in the local one. It also fills oENT with the delivery address
        /// and phones from the same data, replacing whatever object the caller passed. Returns the
        /// first value read back by PegaCodigoClienteFromEmail, which Baixar_Vendas uses as the
        /// customer code, or "ERRO" when the cloud insert fails or a non-ignored error occurs.
        /// </summary>
        private string BD_Cliente(Classes.JSON.ePadoca_Pedidos_Retorno.Pedidos_Retorno oPedido, ref DTOEntrega oENT)
        {
            DTOCliente oRegCli = new DTOCliente();
            oENT = new DTOEntrega();

            string
                sRetorno = "ERRO",
                sSQL = "",
                sSQLLocal = "";

            string
                sNroColuna = "",
                sDdd1,
                sFone,
                sCelular,
                sDtaCad;

            sDdd1 = "";
            sCelular = "";
            sFone = "";
            // sDtaCad marks the stage reached, NUVEM or LOCAL; it is written into the error
            // messages and the error file so a failure shows which database it came from, and it
            // decides which SQL errors are ignored.
            sDtaCad = "NUVEM";
            sNroColuna = "";
            string sCodCliNuvem = "";
            string sSitCliNuvem = "";

            // Delivery types above Encomenda (2), that is 3 and 4, are store pickups: for them the
            // address fields are blanked and the state falls back to the store's own UF, for both
            // the customer and the delivery record.
            bool bIsRetira = oPedido.tipoEntrega > (int)enumePadoca_OrderStatus.Encomenda;

            sSQL += clsComandos.InsertClienteByEmail(bIsRetira);

            // TRATAMENTO INICIAL DO CELULAR
            sNroColuna = (oPedido.telefone ?? "").ToString().Trim();
            // Phone normalisation: brackets, dots, dashes, spaces and "+55" are removed, then the
            // digit count decides the fields. "(011) 98765-4321" becomes "011987654321", loses its
            // leading zero to "11987654321" (11 digits) and goes whole to sCelular; "1133334444"
            // (10 digits) splits into DDD "11" and phone "33334444"; 9 digits go to sCelular; 4 to
            // 8 digits go to sCelular unchanged; 3 or fewer set no phone at all.
            if (sNroColuna != string.Empty)
            {
                sNroColuna = sNroColuna.Replace(")", "").Replace("(", "").Replace(".", "").Replace("-", "").Replace(" ", "").Replace("+55", "").Trim();
                // A plus sign that survives the cleanup marks a foreign number; it is kept as
                // written, cut to its first 15 characters.
                if (sNroColuna.IndexOf("+") > -1)
                {   // TELEFONE DE OUTRO PAIS 
                    sCelular = sNroColuna.PadRight(20).Substring(0, 15).Trim();
                }
                else if (sNroColuna.Length > 3)
                {
                    if (sNroColuna.Substring(0, 1) == "0")
                    {
                        sNroColuna = sNroColuna.Substring(1);
                    }
                    if (sNroColuna.Length == 9)
                    {
                        sCelular = sNroColuna;
                    }
                    else
                    {
                        if (sNroColuna.Length == 10)
                        {
                            sDdd1 = sNroColuna.Substring(0, 2);
                            sFone = sNroColuna.Substring(2);
                        }
                        // AAABCCCCCCCC
                        else if (sNroColuna.Length > 10)
                        {
                            // Longer numbers keep only their last 11 digits, so anything in front
                            // is discarded and the area code stays joined to the number:
                            // "1511987654321" becomes "11987654321".
                            sNroColuna = RightStr(sNroColuna, 11);
                            sCelular = sNroColuna.Substring(0, 2).Trim() + sNroColuna.Substring(2).Trim();
                        }
                        else
                        {
                            sCelular = sNroColuna;
                        }
                    }
                }
            }

            // INICIO NOVO REGISTRO TELEFONE
            oRegCli.codloja = clsPublicas._MyCodLoja;
            // The same values feed both the customer record and the delivery record, so pickup
            // orders also get an empty delivery address carrying the store UF.
            oRegCli.razaosocial = oPedido.usuarioConsumidorNome;
            oRegCli.cnpjcpf = oPedido.cpf;
            oRegCli.nomelogradouro = bIsRetira ? "" : oPedido.enderecoLogradouro;
            oRegCli.nroimovel = bIsRetira ? "" : oPedido.enderecoNumero;
            oRegCli.complemento = bIsRetira ? "" : oPedido.enderecoComplemento;
            oRegCli.bairro = bIsRetira ? "" : oPedido.enderecoBairro;
            oRegCli.municipio = bIsRetira ? "" : oPedido.enderecoCidade;
            oRegCli.uf = bIsRetira ? clsPublicas._MyUF : oPedido.enderecoSiglaEstado;
            oRegCli.nrocep = bIsRetira ? "" : oPedido.enderecoCep;
            oRegCli.nroddd = sDdd1;
            oRegCli.nrofone = sFone;
            oRegCli.nrocelular = sCelular;
            oRegCli.email = oPedido.email;

            oENT.codloja = oRegCli.codloja;
            oENT.nomelogradouro = oRegCli.nomelogradouro;
            oENT.nroimovel = oRegCli.nroimovel;
            oENT.complemento = oRegCli.complemento;
            oENT.bairro = oRegCli.bairro;
            oENT.municipio = oRegCli.municipio;
            oENT.uf = oRegCli.uf;
            oENT.nrocep = oRegCli.nrocep;
            oENT.nroddd = sDdd1;
            oENT.nrofone = sFone;
            oENT.nrocelular = sCelular;
            // The buyer's name becomes the delivery reference, prefixed with "Recebedor(a): " only
            // when a name is present.
            oENT.dscreferencia = oRegCli.razaosocial;
            if (!string.IsNullOrEmpty(oENT.dscreferencia))
                oENT.dscreferencia = "Recebedor(a): " + oENT.dscreferencia;

            // Values are substituted into the SQL text rather than bound as parameters:
            // nomecontato, dsccontato and codtipocontato first, then ParameterReplace fills the
            // remaining placeholders from oRegCli. The local statement below repeats the same
            // sequence.
            sSQL = MyExtensions.Parametro(sSQL, "nomecontato", oRegCli.email, true);
            sSQL = MyExtensions.Parametro(sSQL, "dsccontato", "ECOMMERCE");
            sSQL = MyExtensions.Parametro(sSQL, "codtipocontato", oDadoseCommerce.ContatoPadrao);
            DTOCliente.ParameterReplace(ref sSQL, oRegCli);

            // The cloud command's parameter collection is cleared because every value is already
            // in the text.
            clsPublicas._oComandoNuvem.Parameters.Clear();
            clsPublicas._oComandoNuvem.CommandText = sSQL;

            try
            {
                // A false result from the cloud insert, without an exception, leaves sRetorno as
                // "ERRO", which also skips the local insert below.
                if (clsPublicas._oAdoNuvem.GenericExecSqlNonQuery(clsPublicas._oComandoNuvem, false, false, true))
                {
                    // The customer is read back by e-mail; both returned values must be non-empty,
                    // otherwise the exception raised here skips the local copy and the general
                    // catch returns "ERRO".
                    if (clsPublicas.PegaCodigoClienteFromEmail(ref sSitCliNuvem, ref sCodCliNuvem, oRegCli.email) &&
                        sCodCliNuvem != string.Empty &&
                        sSitCliNuvem != string.Empty)
                    {
                        sRetorno = sSitCliNuvem;
                    }
                    else
                    {
                        throw new Exception("PegaCodigoClienteFromEmail: \nsSQL: " + oRegCli.razaosocial + " \\ " + sSitCliNuvem + "\nns_contato: " + sCodCliNuvem);
                    }
                }

                sDtaCad = "LOCAL";

                // When cloud and local share one database the first insert already covers both, so
                // the local insert runs only for separate databases and only after a valid cloud
                // result.
                if (!clsPublicas._bMesmoBco)
                {
                    if (sRetorno != string.Empty && sRetorno != "ERRO")
                    {
                        sSQLLocal = "";
                        // The local statement variant also receives the two values read back from
                        // the cloud, sRetorno and sCodCliNuvem.
                        sSQLLocal += clsComandos.InsertClienteByEmail(bIsRetira, sRetorno, sCodCliNuvem);

                        sSQLLocal = MyExtensions.Parametro(sSQLLocal, "nomecontato", oRegCli.email, true);
                        sSQLLocal = MyExtensions.Parametro(sSQLLocal, "dsccontato", "ECOMMERCE");
                        sSQLLocal = MyExtensions.Parametro(sSQLLocal, "codtipocontato", oDadoseCommerce.ContatoPadrao);
                        DTOCliente.ParameterReplace(ref sSQLLocal, oRegCli);


                        clsPublicas._oComandoLocal.Parameters.Clear();
                        clsPublicas._oComandoLocal.CommandText = sSQLLocal;
                        clsPublicas._oAdoLocal.GenericExecSqlNonQuery(clsPublicas._oComandoLocal, false, false, true);
                    }
                }
            }
            catch (SqlException bsqle)
            {
                // SQL Server error 2627 (duplicate key) and 547 (constraint conflict) are ignored
                // only at the local stage, keeping the cloud result, so a customer already present
                // locally does not fail the order. The same errors at the cloud stage, and every
                // other error, return "ERRO".
                if (bsqle.Number == 2627 && sDtaCad == "LOCAL")
                {

                }
                else if (bsqle.Number == 547 && sDtaCad == "LOCAL")
                {

                }
                else
                {
                    sRetorno = "ERRO";
                    this.oeComm.onDisplayMessage("ePadoca\n(BD.BD_Cliente-" + sDtaCad + ".CLIENTE)\n" + bsqle.Message, true);
                    // Failures are shown and also appended to ERRO_ePadoca.TXT in the working
                    // directory with both SQL texts, so the exact statements can be inspected
                    // afterwards.
                    File.AppendAllText("ERRO_ePadoca.TXT", DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + sDtaCad + ": " + bsqle.Message + "\nNUVEM: " + sSQL + "\nLOCAL: " + sSQLLocal);
                }
            }
            catch (Exception ex)
            {
                sRetorno = "ERRO";
                this.oeComm.onDisplayMessage("ePadoca\n(BD.BD_Cliente-" + sDtaCad + ".CLIENTE)\n" + ex.Message, true);
                File.AppendAllText("ERRO_ePadoca.TXT", DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + sDtaCad + ": " + ex.Message + "\nNUVEM: " + sSQL + "\nLOCAL: " + sSQLLocal);
            }

            return sRetorno;
        }

        /// <summary>
        /// Writes one downloaded order into the local database as a single batch: per-item
        /// e-commerce rows, quote header, e-commerce sale header, quote item rows and the delivery
        /// row, executed together. Requires a non-empty product list, which Baixar_Vendas checks,
        /// and sCodCliente from BD_Cliente. Returns false on failure, on exception, or when a stop
        /// or suspend flag is raised during the item loop, in which case nothing is executed.
        /// </summary>
        bool BD_Venda(Classes.JSON.ePadoca_Pedidos_Retorno.Pedidos_Retorno oPedNew, string sCodCliente, DTOEntrega oENT)
        {
            bool bRetorno = false;

            try
            {
                string
                    sDtaOrc,
                    sSQL;
                decimal
                    dDesconto1 = 0,
                    dDesconto2,
                    dDesconto3,
                    dVlrVenda = 0,
                    dVlrDescontos = 0,
                    dVlrSubTotal = 0,
                    dVlrOrcamento = 0,
                    dVlrFrete = 0,
                    dVlrFreteItem,
                    dVlrFreteTotal,
                    dVlrPesoTotal = 0;

                // Order timestamp in the local format; the store's billing date
                // clsPublicas._MyDtFatat is the reference GetData uses to decide the year.
                sDtaOrc = GetData(oPedNew.dataCadastro, clsPublicas._MyDtFatat);

                // Money strings from the service get '.' turned into ',' before Convert.ToDecimal,
                // which parses with the current culture; a missing freight becomes "0,00".
                dVlrFrete = Convert.ToDecimal((oPedNew.valorFrete ?? "0,00").Replace(".", ","));
                // Freight is spread over the items as a per-item share cut to two decimals plus a
                // remainder that only the first item carries. With freight 10,00 and 3 items: 10/3
                // = 3,3333, cut to 3,33; remainder 10 - 3 x 3,33 = 0,01; item 1 gets 3,34, items 2
                // and 3 get 3,33, totalling 10,00.
                dVlrFreteItem = dVlrFrete / oPedNew.produtoL.Count();
                dVlrFreteItem = Publicas.objAUX.Trunca(dVlrFreteItem, 2);
                dVlrFreteTotal = dVlrFrete - (dVlrFreteItem * oPedNew.produtoL.Count());

                sSQL = "";
                // GerarNroVenda opens the batch; every other statement of this order is appended
                // after it.
                sSQL += clsComandos.GerarNroVenda();    // GERA NRO VENDA

                string sSeqFis = "";
                int iIdeSeqFis = 1;

                // Each pass appends one e-commerce item template to sSQL and one quote item
                // template to sSeqFis and fills their placeholders at once, so each block is
                // complete before the next template arrives. Placeholders shared by all blocks,
                // such as codloja, are left for the final pass after the loop.
                foreach (Produtol oProdVenda in oPedNew.produtoL)
                {
                    // A stop or suspend request leaves the loop; the check after the loop then
                    // returns without executing the partial batch.
                    if (eCommerce.bTerminar || eCommerce.bSuspend)
                    {
                        break;
                    }

                    // Zerar Descontos para passar a Zeros
                    dDesconto2 = 0;
                    dDesconto3 = 0;

                    this.oeComm.onDisplayMessage("Produto: " + oProdVenda.sku, false);


                    sSQL += clsComandos.InserteCommerceVendaItens();
                    sSeqFis += clsComandos.InsertOrcamentoItens();

                    // The freight remainder cannot go below zero, which would happen if the
                    // truncated share times the item count exceeded the freight.
                    if (dVlrFreteTotal < 0)
                    {
                        dVlrFreteTotal = 0;
                    }

                    // valor is passed with the quantity to ProPublicas.Arredondar to get the line
                    // value that vlritem, vlrvenda and vlrliquido receive and dVlrOrcamento sums;
                    // dVlrSubTotal sums the raw valor.
                    dVlrVenda = (decimal)oProdVenda.valor;

                    dVlrSubTotal += dVlrVenda;
                    dVlrOrcamento += ProPublicas.Arredondar("V", dVlrVenda, (decimal)oProdVenda.quantidade, "", 'S');
                    // dVlrDescontos only ever adds the zeroed dDesconto2, so the header discount
                    // it feeds stays zero.
                    dVlrDescontos += dDesconto2;


                    // Description for the quote item: first 50 characters, upper-case, apostrophes
                    // removed so the inlined SQL literal stays intact, accents stripped.
                    // PadRight(500) keeps Substring(0, 50) from running past a short name.
                    string sXNome = oProdVenda.nome.PadRight(500).Substring(0, 50).Trim().ToUpper();
                    sXNome = Publicas.objAUX.TiraAcento(sXNome.Replace("'", ""));



                    string sCodET = "";

                    // Delivery type to label: 1 and 2 are delivery now or scheduled, 3 and 4 are
                    // pickup, matching the > Encomenda test in BD_Cliente; any other value becomes
                    // "Entrega-<n>". The same number, as text, is stored as the carrier id.
                    switch (oPedNew.tipoEntrega)
                    {
                        case 1:
                            sCodET = "Delivery-Imediatamente";
                            break;
                        case 2:
                            sCodET = "Delivery-Agendado";
                            break;
                        case 3:
                            sCodET = "Retirada";
                            break;
                        case 4:
                            sCodET = "Retirada-Imediatamente";
                            break;
                        default:
                            sCodET = "Entrega-" + oPedNew.tipoEntrega.ToString();
                            break;
                    }

                    sSQL = MyExtensions.Parametro(sSQL, "codproduto", oProdVenda.sku);
                    // Item key is the product guid plus the running sequence, so guid "abc" on the
                    // second item gives "abc_2" and a repeated SKU in one order still gets
                    // distinct keys.
                    sSQL = MyExtensions.Parametro(sSQL, "ideproduto", oProdVenda.guid + "_" + iIdeSeqFis.ToString());
                    sSQL = MyExtensions.Parametro(sSQL, "qtdproduto", oProdVenda.quantidade);
                    sSQL = MyExtensions.Parametro(sSQL, "vlritem", ProPublicas.Arredondar("V", dVlrVenda, (decimal)oProdVenda.quantidade, "", 'S'));
                    sSQL = MyExtensions.Parametro(sSQL, "vlrdesc2", ProPublicas.Arredondar("V", dDesconto2, (decimal)oProdVenda.quantidade, "", 'S'));
                    sSQL = MyExtensions.Parametro(sSQL, "vlrdesc3", dDesconto3);
                    sSQL = MyExtensions.Parametro(sSQL, "vlrvenda", ProPublicas.Arredondar("V", dVlrVenda, (decimal)oProdVenda.quantidade, "", 'S'));
                    // Only the first item carries the freight remainder, because dVlrFreteTotal is
                    // reset to zero at the end of each pass.
                    sSQL = MyExtensions.Parametro(sSQL, "vlrfrete", dVlrFreteItem + dVlrFreteTotal);
                    sSQL = MyExtensions.Parametro(sSQL, "vlrtaxa", 0);
                    sSQL = MyExtensions.Parametro(sSQL, "qtdpeso", dVlrPesoTotal);
                    sSQL = MyExtensions.Parametro(sSQL, "dsctransportadora", sCodET);
                    sSQL = MyExtensions.Parametro(sSQL, "idetransportadora", oPedNew.tipoEntrega.ToString());
                    sSQL = MyExtensions.Parametro(sSQL, "nrotrack", "");
                    sSQL = MyExtensions.Parametro(sSQL, "ststrack", "");
                    sSQL = MyExtensions.Parametro(sSQL, "iderecibotracking", "");

                    // ideseqfis uses the same counter as the e-commerce item key, which ties the
                    // two rows written for each product together.
                    sSeqFis = MyExtensions.Parametro(sSeqFis, "codproduto", oProdVenda.sku);
                    sSeqFis = MyExtensions.Parametro(sSeqFis, "ideseqfis", iIdeSeqFis.ToString());
                    sSeqFis = MyExtensions.Parametro(sSeqFis, "dscproduto", sXNome);
                    sSeqFis = MyExtensions.Parametro(sSeqFis, "perdesc1", 0);
                    sSeqFis = MyExtensions.Parametro(sSeqFis, "perdesc2", 0);
                    // Discount percentage 3 is discount over price times 100, guarded for a zero
                    // price; with dDesconto3 forced to zero it is always 0.
                    sSeqFis = MyExtensions.Parametro(sSeqFis, "perdesc3", ProPublicas.Arredondar("V", 1, (dVlrVenda != 0 ? ((dDesconto3 / dVlrVenda) * 100) : 0), "", 'S'));
                    sSeqFis = MyExtensions.Parametro(sSeqFis, "vlrdesc1", dDesconto1);
                    sSeqFis = MyExtensions.Parametro(sSeqFis, "vlrdesc2", dDesconto2);
                    sSeqFis = MyExtensions.Parametro(sSeqFis, "vlrdesc3", dDesconto3);
                    sSeqFis = MyExtensions.Parametro(sSeqFis, "vlritem", dVlrVenda);
                    sSeqFis = MyExtensions.Parametro(sSeqFis, "vlrliquido", ProPublicas.Arredondar("V", dVlrVenda, (decimal)oProdVenda.quantidade, "", 'S'));
                    sSeqFis = MyExtensions.Parametro(sSeqFis, "qtdatendido", 0);
                    sSeqFis = MyExtensions.Parametro(sSeqFis, "qtdpedido", oProdVenda.quantidade);

                    dVlrFreteTotal = 0;  // NAO SOMAR O FRETE POR ITEM
                    iIdeSeqFis++;    // UTILIZADO NA CHAVE ORÇAMENTO_ITENS E VENDAS_ECOMMERCE_ITENS
                }
                // Returning here with bRetorno still false discards the partial batch, so a
                // half-read order is never written.
                if (eCommerce.bTerminar || eCommerce.bSuspend)
                {
                    return bRetorno;
                }

                // Headers and quote item rows are appended only now, after all item placeholders
                // are consumed, so names reused by the header such as vlrvenda, vlrtaxa and
                // vlrfrete only hit the header templates.
                sSQL += clsComandos.InsertOrcamento();
                sSQL += clsComandos.InserteCommerceVenda();
                sSQL += sSeqFis;

                // Header values: the order guid as the e-commerce number, status "D", the download
                // time passed as the SQL text GETDATE(), and totals taken from the order itself
                // rather than from the item sums.
                sSQL = MyExtensions.Parametro(sSQL, "codcliente", sCodCliente);
                sSQL = MyExtensions.Parametro(sSQL, "nroecommerce", oPedNew.guid);
                sSQL = MyExtensions.Parametro(sSQL, "stsecommerce", "D");
                sSQL = MyExtensions.Parametro(sSQL, "dtadown", "GETDATE()", true);
                // The sale value comes from the order's valorTotal string, converted the same way
                // as the freight; subtotal and discount below follow the same rule.
                sSQL = MyExtensions.Parametro(sSQL, "vlrvenda", Convert.ToDecimal(oPedNew.valorTotal.Replace(".", ",")));
                sSQL = MyExtensions.Parametro(sSQL, "vlrtaxa", 0);
                sSQL = MyExtensions.Parametro(sSQL, "idepedidoremessa", "");
                sSQL = MyExtensions.Parametro(sSQL, "idepedido", oPedNew.numero);
                sSQL = MyExtensions.Parametro(sSQL, "nrocontrole", "");
                sSQL = MyExtensions.Parametro(sSQL, "codatendente", oDadoseCommerce.VendedorPadrao);

                sSQL = MyExtensions.Parametro(sSQL, "vlrfrete", dVlrFrete);

                sSQL = MyExtensions.Parametro(sSQL, "vlritens", Convert.ToDecimal(oPedNew.valorSubTotal.Replace(".", ",")));
                sSQL = MyExtensions.Parametro(sSQL, "vlrdescontos", Convert.ToDecimal(oPedNew.valorDesconto.Replace(".", ",")));
                sSQL = MyExtensions.Parametro(sSQL, "vlrorcamento", dVlrOrcamento);
                sSQL = MyExtensions.Parametro(sSQL, "perdesconto", ProPublicas.Arredondar("V", 1, ((dVlrDescontos / dVlrSubTotal) * 100), "", 'S'));

                // The delivery row is appended and filled from oENT, which BD_Cliente built from
                // the same order.
                sSQL += clsComandos.InsertEntregas();
                DTOEntrega.ParameterReplace(ref sSQL, oENT);

                // Store code, order date and integration code are substituted last, across the
                // whole batch, so every item, header and delivery block receives the same values.
                sSQL = MyExtensions.Parametro(sSQL, "codloja", clsPublicas._MyCodLoja);
                sSQL = MyExtensions.Parametro(sSQL, "dtaorcamento", sDtaOrc);
                sSQL = MyExtensions.Parametro(sSQL, "codecommerce", oDadoseCommerce.Codigo);

                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.CommandText = sSQL;
                // The whole order runs as one statement text; the return value of
                // GenericExecSqlNonQuery becomes the method's result.
                bRetorno = clsPublicas._oAdoLocal.GenericExecSqlNonQuery(clsPublicas._oComandoLocal, false, false, true);
            }
            catch (Exception ex)
            {
                bRetorno = false;
                this.oeComm.onDisplayMessage("ePadoca\n(BD.BD_Venda)\n" + ex.Message, true);
            }
            return bRetorno;
        }

        /// <summary>
        /// Loads the local sales of this store and integration returned by SelectVendasQuitadas and
        /// hands their rows back through drVendas, which is set to null first. A failed read
        /// returns false; an exception is shown and also returns false.
        /// </summary>
        bool BD_VendasQuitadas(ref DataRowCollection drVendas)
        {
            bool bRetorno = false;
            drVendas = null;
            try
            {
                DataTable dtConsulta;

                string sSQL = "";

                Exception exExcept = null;

                sSQL += clsComandos.SelectVendasQuitadas();
                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.CommandText = sSQL;
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codloja", clsPublicas._MyCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codecommerce", oDadoseCommerce.Codigo);

                dtConsulta = new DataTable();
                // The row-count test accepts zero rows, so any successful read returns true,
                // possibly with an empty collection.
                if (clsPublicas._oAdoLocal.GenericReadSql(ref dtConsulta, clsPublicas._oComandoLocal, "TB_VENDAS_ECOMMERCE", ref exExcept) && dtConsulta != null && dtConsulta.Rows.Count > -1)
                {
                    drVendas = dtConsulta.Rows;
                    bRetorno = true;
                }
            }
            catch (Exception ex)
            {
                bRetorno = false;

                this.oeComm.onDisplayMessage("ePadoca\n(BD.BD_VendasQuitadas)\n" + ex.Message, true);
            }
            return bRetorno;
        }
        #endregion
        #region COMUNICAO
        /// <summary>
        /// Single HTTP gateway to the service. Before any call other than GetToken it ensures a
        /// valid token and, for calls other than GetLojasAcesso, a store key; then it resolves
        /// method and path from enumePadoca_Metodos, fills path placeholders from tab-separated
        /// fields of sDadosEnvio, sends the rest as body and returns status, description and raw
        /// body. HTTP errors with a response come back as their status and body; other failures are
        /// shown and rethrown.
        /// </summary>
        public Classes.JSON.RetornoHTTP.Rootobject Comunicar(enumePadoca_Funcoes enumFuncao, string sDadosEnvio)
        {
            Classes.JSON.RetornoHTTP.Rootobject oRetorno;

            // INSTACIANDO A CLASSE DE RETORNO DO HTTP
            oRetorno = new Classes.JSON.RetornoHTTP.Rootobject();
            // Code -1 with a starting message marks a result that was created but not yet filled
            // by a reply.
            oRetorno.RetornoCodigo = -1;
            oRetorno.RetornoMensagem = "Iniciando Comunicacao com Servidor";
            oRetorno.APIRestResult = "";

            StreamReader httpStreamReader = null;
            try
            {

                // VARIAVEIS 
                string sUrl, sMetodo;

                // SETAR CONFIGURAÇÕES MANUALMENTE
                ServicePointManager.Expect100Continue = false;
                // Both ServicePointManager settings are process-wide, so they also apply to every
                // other HTTP call the program makes afterwards.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                sMetodo = "";
                // Base address; the path from the method description is resolved against it with
                // new Uri(base, relative) below.
                sUrl = oDadoseCommerce.URL;

                // VERIFICAR SE É O COMANDO DO TOKEN
                if (enumFuncao != enumePadoca_Funcoes.GetToken)
                {
                    // B U S C A N D O   O   T O K E N
                    if (!string.IsNullOrEmpty(oDadoseCommerce.Token) && !string.IsNullOrEmpty(oDadoseCommerce.TokenValidade))
                    {
                        // EXPIRA EM 12 HORAS
                        DateTime dtValidade = Publicas.objDATA.SToDT(oDadoseCommerce.TokenValidade);

                        // TokenValidade holds the expiry moment, stored as issue time plus 12
                        // hours; once the current time passes it the token is cleared and renewed
                        // below. A token whose value or expiry is missing is cleared too.
                        if ((DateTime.Now - dtValidade).TotalHours > 0)
                            oDadoseCommerce.Token = "";
                    }
                    else
                        oDadoseCommerce.Token = "";

                    if (string.IsNullOrEmpty(oDadoseCommerce.Token))
                    {
                        // Renewing the token also clears the store key, which forces the
                        // GetLojasAcesso step below to run again with the new token.
                        Classes.JSON.ePadoca_Token_Retorno.Token_Retorno oeToken;
                        oeToken = new Classes.JSON.ePadoca_Token_Retorno.Token_Retorno();

                        // PAGADA A CHAVE
                        oDadoseCommerce.Chave = "";

                        // The token request is a recursive Comunicar call with a form body of user
                        // name, password and grant type, each URL-encoded; being GetToken itself,
                        // it skips this whole block.
                        oRetorno = Comunicar(enumePadoca_Funcoes.GetToken, "username=" + WebUtility.UrlEncode(oDadoseCommerce.Usuario) + "&password=" + WebUtility.UrlEncode(oDadoseCommerce.Senha) + "&grant_type=" + WebUtility.UrlEncode(oDadoseCommerce.LojaNumeroCRF));

                        if (oRetorno != null && !string.IsNullOrEmpty(oRetorno.APIRestResult))
                        {
                            oeToken = oJSONAux.GerarJSonToClass<Classes.JSON.ePadoca_Token_Retorno.Token_Retorno>(oRetorno.APIRestResult);
                            if (oeToken != null && !string.IsNullOrEmpty(oeToken.access_token))
                            {
                                // Both values are written back through DadosConfiguracao in write
                                // mode, so later runs reuse the token until it expires.
                                oDadoseCommerce.Token = oeToken.access_token;
                                oDadoseCommerce.TokenValidade = Publicas.objDATA.DToST(DateTime.Now.AddHours(12));

                                DadosConfiguracao(this.oeComm.Tela, oDadoseCommerce, Auxiliar.TipoConexao.BDExclusivo, "W");
                            }
                        }
                    }

                    // Reaching this point without a token, whether the request failed or returned
                    // no access_token, aborts the call through the general catch.
                    if (string.IsNullOrEmpty(oDadoseCommerce.Token))
                    {
                        throw new Exception("Erro ao Buscar o TOKEN");
                    }
                }

                // The store key is fetched when empty, but never for GetToken or GetLojasAcesso;
                // excluding GetLojasAcesso keeps JSONGetLojasAcesso, which calls back into
                // Comunicar, from recursing without end.
                if (string.IsNullOrEmpty(oDadoseCommerce.Chave) &&
                    enumFuncao != enumePadoca_Funcoes.GetToken &&
                    enumFuncao != enumePadoca_Funcoes.GetLojasAcesso)
                {
                    // JSONGetLojasAcesso stores the first store's guid in Chave; on success the
                    // settings are written so the key survives restarts.
                    if (!JSONGetLojasAcesso())
                    {
                        throw new Exception("Erro ao Buscar Lojas com Acesso");
                    }
                    else
                    {
                        DadosConfiguracao(this.oeComm.Tela, oDadoseCommerce, Auxiliar.TipoConexao.BDExclusivo, "W");
                    }
                }

                // A R R U M A N D O   A   U R L
                string sTipo = clsEnum.ToDescriptionFromEnum(clsEnum.ToEnumFromString<enumePadoca_Metodos>(enumFuncao.ToString())),
                    sTemp;

                // The description has the form "VERB path": the first space-separated token
                // becomes the HTTP method and the second the path template. The lookup converts
                // the function to the enumePadoca_Metodos member with the same name, so both enums
                // must keep identical member names.
                sMetodo = Publicas.objSTR.RetString(sTipo, " ", 1).Trim();
                sTipo = Publicas.objSTR.RetString(sTipo, " ", 2).Trim();

                // A R R U M A N D O   O   T I P O   D E   A C E S S O   R E S T
                switch (enumFuncao)
                {
                    // - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
                    // ENVIO DE ESTOQUE PARA O SITE
                    case enumePadoca_Funcoes.Estoque:
                        // Stock: sDadosEnvio is "sku<TAB>warehouse<TAB>body"; the first two fields
                        // fill {skuId} and {warehouseId} and the third is sent as the request
                        // body.
                        sTemp = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();     // sID
                        sTipo = sTipo.Replace("{skuId}", sTemp);

                        sTemp = Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();     // iWarehouseId
                        sTipo = sTipo.Replace("{warehouseId}", sTemp);


                        sDadosEnvio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 3).Trim();
                        break;
                    // - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
                    // Dados das Categorias
                    case enumePadoca_Funcoes.CategoryTree:

                    // Dados das Marcas
                    case enumePadoca_Funcoes.BrandList:
                        break;
                    // - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
                    // Alterar o Status do Pedido
                    case enumePadoca_Funcoes.PedidosAlterarStatus:
                        // Status change: only field 1 is used, for {orderId}, and the body is
                        // emptied.
                        sTemp = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        sTipo = sTipo.Replace("{orderId}", sTemp);

                        sDadosEnvio = "";
                        break;
                    // - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
                    // Quantidade em Aberto
                    case enumePadoca_Funcoes.PedidosQuantidadeAbertos:

                    // Pedidos Por Status
                    case enumePadoca_Funcoes.PedidosStatus:
                        // Open orders and open count: {GUID} takes the store key and
                        // {ordersstatus} the whole comma-separated type list passed in, so
                        // "CardapioLoja,Ecommerce" ends the path with
                        // ?tipo=CardapioLoja,Ecommerce; no body is sent.
                        sTipo = sTipo.Replace("{GUID}", oDadoseCommerce.Chave);
                        sTipo = sTipo.Replace("{ordersstatus}", sDadosEnvio);

                        sDadosEnvio = "";
                        break;
                    // - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
                    // Pedidos BUSCA POR NUMERO
                    case enumePadoca_Funcoes.PedidosId:

                    // Pedidos Finalizada - Alterar status para faturar e enviar os dados
                    case enumePadoca_Funcoes.PedidosInvoice:

                    // Pronto para Manuseio
                    case enumePadoca_Funcoes.PedidosProntoParaManuseio:
                        // Detail, finalise and handling calls: field 1 fills {_id} and field 2 is
                        // sent as the body.
                        sTemp = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();       // ID DO PEDIDO (_ID)
                        sTipo = sTipo.Replace("{_id}", sTemp);

                        sDadosEnvio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                        break;
                    // - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
                    // Pedidos Alterar o Numero da Nota / COO e Nro Nota

                    // Alterar Número de COO e CCF
                    case enumePadoca_Funcoes.PedidosInvoiceNumero:

                    // Pedidos Atualizar no Número do Correio
                    case enumePadoca_Funcoes.PedidosTracking:
                        // Invoice number and tracking updates take three fields: order id for
                        // {_id}, shipping line id for {shipping_line_id}, and the body.
                        sTemp = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();       // ID DO PEDIDO (_ID)
                        sTipo = sTipo.Replace("{_id}", sTemp);


                        sTemp = Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                        sTipo = sTipo.Replace("{shipping_line_id}", sTemp);


                        sDadosEnvio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 3).Trim();
                        break;
                    // - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
                    // Produto - ADD
                    case enumePadoca_Funcoes.Produto:
                        break;
                    // - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
                    // Produto - ALTERAÇÃO
                    case enumePadoca_Funcoes.ProdutoAlterar:
                        // Product update: field 1 fills {_id} and field 2 is the body. Product by
                        // id and by SKU below use only field 1 and send no body.
                        sTemp = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();     // _id
                        sTipo = sTipo.Replace("{_id}", sTemp);

                        sDadosEnvio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                        break;
                    // - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
                    // Produto por ID                    
                    case enumePadoca_Funcoes.ProdutoId:
                        sTemp = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        sTipo = sTipo.Replace("{product_id}", sTemp);

                        sDadosEnvio = "";
                        break;
                    // - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
                    // Produto por SKU                    
                    case enumePadoca_Funcoes.ProdutoSku:
                        sTemp = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        sTipo = sTipo.Replace("{codean}", sTemp);

                        sDadosEnvio = "";
                        break;
                    // - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
                    // Atualizar os Preços do Produto - VTEX
                    case enumePadoca_Funcoes.Preco:
                        // Price: the template is an absolute address; field 1 is appended,
                        // {nomedaconta} is filled with the configured user, and the result
                        // replaces sUrl while sTipo is emptied, so the Uri built below is that
                        // address alone. Field 2 is the body.
                        sTemp = Publicas.objSTR.RetString(sDadosEnvio, "\t", 1).Trim();
                        sTipo += sTemp;
                        sUrl = sTipo.Replace("{nomedaconta}", oDadoseCommerce.Usuario);
                        sTipo = "";
                        sDadosEnvio = Publicas.objSTR.RetString(sDadosEnvio, "\t", 2).Trim();
                        break;

                    // - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
                    // Estoque Pelo Id do Produto
                    case enumePadoca_Funcoes.EstoqueListByProductId:
                        // Stock by product id: the id is appended to the path, which ends with
                        // '/', and no body is sent; JSONGetEstoqueByProductId passes the number as
                        // text.
                        sTipo += sDadosEnvio.Trim();
                        sDadosEnvio = "";
                        break;

                    default:
                        break;
                }

                // Every request address is logged; bodies are logged below too, except that the
                // token call's credentials and token appear only as bracketed placeholders.
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t>> " + new Uri(new Uri(sUrl), sTipo));

                // INICIAR O WEBCLIENT
                _apiePadoca = (System.Net.HttpWebRequest)System.Net.WebRequest.Create(new Uri(new Uri(sUrl), sTipo));
                // 15000 ms gives the request 15 seconds; a timeout raises a WebException without a
                // response, which comes back as code 999998.
                _apiePadoca.Timeout = 15000;
                _apiePadoca.CookieContainer = new CookieContainer();
                _apiePadoca.Method = sMetodo;
                _apiePadoca.UseDefaultCredentials = true;
                _apiePadoca.ServicePoint.Expect100Continue = false;

                // The token call uses form encoding and accepts compressed replies; every other
                // call sends and accepts JSON with the bearer token in the Authorization header.
                if (enumFuncao == enumePadoca_Funcoes.GetToken)
                {
                    // HEADER PARA BUSCA DE TOKENS
                    _apiePadoca.ContentType = "application/x-www-form-urlencoded";
                    _apiePadoca.Accept = "*/*";
                    _apiePadoca.AutomaticDecompression = DecompressionMethods.GZip | DecompressionMethods.Deflate;
                }
                else
                {
                    // HEADER PARA DEMAIS BUSCAS
                    _apiePadoca.ContentType = "application/json";
                    _apiePadoca.Accept = _apiePadoca.ContentType;
                    _apiePadoca.Headers.Add(HttpRequestHeader.Authorization, "Bearer " + oDadoseCommerce.Token);
                }

                // A body is written only when sDadosEnvio still has content after the placeholder
                // step, as UTF-8 with ContentLength set to its byte count, so calls that emptied
                // it send none.
                if (!string.IsNullOrEmpty(sDadosEnvio))
                {
                    eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t>> " + (enumFuncao != enumePadoca_Funcoes.GetToken ? sDadosEnvio : "[credenciais]"));

                    var bArrBytes = UTF8Encoding.UTF8.GetBytes(sDadosEnvio);
                    _apiePadoca.ContentLength = bArrBytes.Length;

                    using (var oStreamGettingData = _apiePadoca.GetRequestStream())
                    {
                        eCommerce._sbLog.AppendLine("\thttpPostStream/GetRequestStream (2)...");
                        oStreamGettingData.Write(bArrBytes, 0, bArrBytes.Length);
                    }
                }

                // ...e lendo
                using (System.Net.HttpWebResponse response = (System.Net.HttpWebResponse)_apiePadoca.GetResponse())
                {
                    // On success the status code, description and body are copied; the reader is
                    // closed in finally.
                    httpStreamReader = new StreamReader(response.GetResponseStream());

                    oRetorno.RetornoCodigo = (int)response.StatusCode;
                    oRetorno.RetornoMensagem = response.StatusDescription;
                    oRetorno.APIRestResult = httpStreamReader.ReadToEnd();
                }

                // An empty body or the literal text "null" is normalised to "", which callers test
                // as no data, for example JSONGetEstoqueByProductId returning -1.
                oRetorno.APIRestResult = (oRetorno.APIRestResult != null && oRetorno.APIRestResult != string.Empty && oRetorno.APIRestResult != "null" ? oRetorno.APIRestResult : "");
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t<< " + (enumFuncao != enumePadoca_Funcoes.GetToken ? oRetorno.APIRestResult : "[token]"));



            }
            catch (WebException webex)
            {
                // A WebException with a response (4xx or 5xx) keeps that status and body, so
                // callers can log the service's error text through VerificarRetornoAPI; without a
                // response (timeout, name or connection failure) the code becomes 999998 and the
                // exception text fills message and body. Nothing is rethrown on this path.
                httpStreamReader = null;

                HttpWebResponse objHttpResponse = null;
                objHttpResponse = (HttpWebResponse)webex.Response;
                if (objHttpResponse != null)
                {
                    oRetorno.RetornoCodigo = (int)objHttpResponse.StatusCode;
                    oRetorno.RetornoMensagem = objHttpResponse.StatusDescription;

                    httpStreamReader = new StreamReader(objHttpResponse.GetResponseStream());
                }

                if (httpStreamReader != null)
                {
                    oRetorno.APIRestResult = httpStreamReader.ReadToEnd();
                }
                else
                {
                    oRetorno.RetornoCodigo = 999998;
                    oRetorno.RetornoMensagem = webex.Message;
                    oRetorno.APIRestResult = webex.Message;
                }

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tePadoca (Comunicar-Web-Ex): << " + oRetorno.APIRestResult);

            }
            catch (Exception ex)
            {

                // Any other failure, including a missing token or store key, sets code 999999,
                // records _sMensagem, shows the message and rethrows, so callers deal with it in
                // their own catch blocks rather than through a return value.
                oRetorno.RetornoCodigo = 999999;
                oRetorno.RetornoMensagem = ex.Message;
                _sMensagem = "Comunicar: \n" + oRetorno.RetornoMensagem;

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsePadoca.Comunicar");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);

                this.oeComm.onDisplayMessage("ePadoca (Comunicar-Ex): \n" + oRetorno.RetornoMensagem, true);

                throw new Exception("RA-Comunicar - \n" + ex.Message);

            }
            finally
            {
                // Closes the reader opened on either the success path or the WebException path.
                if (httpStreamReader != null)
                {
                    httpStreamReader.Close();
                }
            }
            return oRetorno;
        }

        /// <summary>
        /// Only sets the result to true; Comunicar creates a new request on every call.
        /// </summary>
        public bool IniciarWC(IWin32Window wTela, Auxiliar.TipoConexao tpConexao = Auxiliar.TipoConexao.BDExclusivo)
        {
            bool bRetorno = false;
            try
            {
                bRetorno = true;
            }
            catch (Exception ex)
            {
                ReiniciarWC();

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsePadoca.IniciarWC");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);

                _sMensagem = "IniciarWC: \n" + ex.Message;
                this.oeComm.onDisplayMessage("ePadoca\n" + ex.Message, true);

                throw new Exception("WC-IniciarWC - \n" + ex.Message);
            }
            return bRetorno;
        }

        /// <summary>
        /// Drops the reference to the last request; Executar calls it in its finally block.
        /// </summary>
        public void ReiniciarWC()
        {
            _apiePadoca = null;
        }

        /// <summary>
        /// Has the shape of a RemoteCertificateValidationCallback and accepts a certificate only
        /// when the TLS layer reported no policy errors.
        /// </summary>
        public bool ValidateServerCertificate(Object sender, X509Certificate certificate, System.Security.Cryptography.X509Certificates.X509Chain chain, System.Net.Security.SslPolicyErrors sslPolicyErrors)
        {
            return sslPolicyErrors == System.Net.Security.SslPolicyErrors.None;
        }
        #endregion METODOS
        #region FUNCOES PARA CONTROLE DE TXT

        /// <summary>
        /// Marks the entry whose EAN equals the row's COD_PRODUTO as "E" in the hash list, so
        /// PutXMLPromoProdutos drops it and the next comparison treats the product as new. A null
        /// list or an unknown code changes nothing and still returns true; exceptions are shown and
        /// rethrown.
        /// </summary>
        bool AlterarMD5TXT(ref eCommerce.TXT_PromoProdutos oTXT, DataRow odrProdutos)
        {
            bool bRetorno = true;
            try
            {
                int iIdeXml = -1;

                if (oTXT != null)
                {
                    iIdeXml = oTXT.oProdutos.FindIndex(oItem => oItem.EAN == odrProdutos["COD_PRODUTO"].ToString());
                    if (iIdeXml > -1)
                    {
                        oTXT.oProdutos[iIdeXml].Status = "E";
                    }
                }
            }
            catch (Exception ex)
            {
                bRetorno = false;

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tePadoca (AlterarMD5TXT)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);

                this.oeComm.onDisplayMessage("ePadoca\n(AlterarMD5TXT)\n" + ex.Message, true);
                throw new Exception("ePadoca\n(AlterarMD5TXT)\n" + ex.Message);
            }
            return bRetorno;
        }

        /// <summary>
        /// Deletes estoque\site\EST_EXTERNO.XML under the working directory, creating the folder
        /// when missing; GetXMLProdutosEstoque reads the same path.
        /// </summary>
        void ApagarXMLProdutosEstoque()
        {
            string sTemp = "";
            sTemp = System.IO.Path.Combine(Environment.CurrentDirectory, @"estoque\site");
            if (!Directory.Exists(sTemp))
                Directory.CreateDirectory(sTemp);

            sTemp = System.IO.Path.Combine(sTemp, "EST_EXTERNO.XML");
            if (System.IO.File.Exists(sTemp))
                File.Delete(sTemp);
        }

        /// <summary>
        /// Download path: asks for the count of open orders and fetches them only when it is
        /// positive, then for each pending e-commerce order with products registers the customer
        /// and writes the sale. A failed customer skips only that order's sale, while an exception
        /// aborts the whole run and is rethrown.
        /// </summary>
        private void Baixar_Vendas()
        {
            List<Classes.JSON.ePadoca_Pedidos_Retorno.Pedidos_Retorno> eCanPedido = null;

            try
            {


                // Both defaults go into every sale and customer contact, so the download stops
                // before any request when either is missing.
                if (oDadoseCommerce.VendedorPadrao == string.Empty)
                {
                    this.oeComm.onDisplayMessage("ePadoca\n(Baixar_Vendas)\nVendedor Padrao nao Cadastrado", true);
                    return;
                }

                if (oDadoseCommerce.ContatoPadrao == string.Empty)
                {
                    this.oeComm.onDisplayMessage("ePadoca\n(Baixar_Vendas)\nContato Padrao nao Cadastrado", true);
                    return;
                }


                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tePadoca (Baixar_Vendas): Buscando Pedidos");

                oeComm.onDisplayMessage("ePadoca\nBuscando Pedidos...");

                // The count call returns -1 for a bad reply and 0 for a non-numeric body, so in
                // both cases no order list is fetched.
                if (JSONGetPedidosQuantidadeAbertos() > 0)
                {
                    eCanPedido = JSONGetPedidos();
                }

                if (eCanPedido != null && eCanPedido.Count() > 0)
                {
                    DTOEntrega oENT;
                    string sCodCliente;

                    // Orders are imported only when tipoPedido names the Ecommerce type, even
                    // though four types are fetched; the product list must be non-empty, since
                    // BD_Venda divides the freight by its count, and JaBaixouPedido must not find
                    // the guid already imported. The loop stops at the first stop or suspend
                    // request.
                    foreach (Classes.JSON.ePadoca_Pedidos_Retorno.Pedidos_Retorno oPed in eCanPedido)
                    {
                        if (eCommerce.bTerminar || eCommerce.bSuspend)
                        {
                            break;
                        }

                        // PARCELADO - FECHADO            
                        if (clsEnum.ToEnumFromString<enumePadoca_OrderStatus>(oPed.tipoPedido) == enumePadoca_OrderStatus.Ecommerce &&
                            oPed.produtoL != null && oPed.produtoL.Count() > 0 &&
                            !JaBaixouPedido(oPed.guid))
                        {
                            this.oeComm.onDisplayMessage("Pedido " + oPed.numero + " (CLIENTE)");
                            oENT = new DTOEntrega();
                            sCodCliente = "";
                            // BD_Cliente returns "ERRO" on failure; otherwise its value is the
                            // customer code passed to BD_Venda together with the delivery record
                            // it filled.
                            sCodCliente = BD_Cliente(oPed, ref oENT);
                            if (sCodCliente != "ERRO")
                            {
                                this.oeComm.onDisplayMessage("Pedido " + oPed.numero + " (VENDA)");
                                // A successful sale only triggers a progress message; no status is
                                // sent back to the service here.
                                if (BD_Venda(oPed, sCodCliente, oENT))
                                {
                                    this.oeComm.onDisplayMessage("Pedido " + oPed.numero + " (STATUS)");
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tePadoca (Baixar_Vendas)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);

                this.oeComm.onDisplayMessage("ePadoca\n(Baixar_Vendas)\n" + ex.Message, true);
                throw new Exception("ePadoca\n(Baixar_Vendas)\n" + ex.Message);
            }
        }

        /// <summary>
        /// Builds the order timestamp from the service's date text. The first space-separated token
        /// is a day/month to which the current year is appended, and the third token plus ":00" is
        /// the time. If that date lands more than sNumeroDias (90) days after the reference date,
        /// last year is used: an order from late December read with an early-January reference
        /// first gets the new year, is about 350 days ahead, and is moved back one year.
        /// </summary>
        string GetData(string sDataCompra, string sDtAtual, int sNumeroDias = 90)
        {
            DateTime dtRetorno, dtAno;
            string sHora = "";
            // An empty reference date falls back to today, and only its part before the first
            // space is kept.
            sDtAtual = (sDtAtual ?? "").Trim();
            if (sDtAtual == string.Empty)
                sDtAtual = Publicas.objDATA.DToS(DateTime.Now);

            sDtAtual = (Publicas.objSTR.RetString(sDtAtual, " ", 1)).Trim();

            sHora = Publicas.objSTR.RetString(sDataCompra, " ", 3) + ":00";
            sDataCompra = (Publicas.objSTR.RetString(sDataCompra, " ", 1) + "/" + DateTime.Now.Year.ToString());
            dtRetorno = Publicas.objDATA.CToD(sDataCompra);
            dtAno = Publicas.objDATA.SToD(sDtAtual);
            // Dates in the past, or up to 90 days ahead, keep the current year.
            if (dtRetorno > dtAno)
            {
                if (dtRetorno.Subtract(dtAno).Days > sNumeroDias)
                    dtRetorno = dtRetorno.AddYears(-1);
            }
            return Publicas.objDATA.DToS(dtRetorno) + " " + sHora;
        }

        /// <summary>
        /// Splits a product text into search words. Letters, digits, brackets, spaces, commas and
        /// '%' are kept; '.', '\', '/', '&amp;', '@' and '-' become spaces; anything else is
        /// dropped. Commas are then removed and words shorter than 3 characters discarded, so
        /// "Pão-de-Queijo 1kg" becomes "Pão de Queijo 1kg" and yields ["Pão", "Queijo", "1kg"]. If
        /// no word survives, the result is an array holding one empty string.
        /// </summary>
        public string[] GerKeyWord(string sLink)
        {
            StringBuilder sbTemp = new StringBuilder();
            sLink = sLink.Trim();
            foreach (char c1 in sLink)
            {
                if (((c1 >= '0') && (c1 <= '9')) || ((c1 >= 'A') && (c1 <= 'Z')) || ((c1 >= 'a') && (c1 <= 'z')) || (Char.IsLetterOrDigit(c1) || new char[] { '(', ')', ' ', ',', '%' }.Contains(c1)))
                {
                    sbTemp.Append(c1);
                }
                else if (new char[] { '.', '\\', '/', '&', '@', '-' }.Contains(c1))
                {
                    sbTemp.Append(' ');
                }
            }

            string sStr;
            // When every character was dropped by the filter, the original text is used
            // unfiltered.
            if (sbTemp.ToString() != string.Empty)
                sStr = sbTemp.ToString();
            else
                sStr = sLink;

            // Commas are removed before splitting, so they never separate words; the join below
            // uses commas only to build the result array.
            sStr = sStr.Replace(",", "");

            string[] oArrPalavra = sStr.Split(' ');
            sStr = "";
            string sTemp;
            for (int i = 0; i <= oArrPalavra.Count() - 1; ++i)
            {
                sTemp = oArrPalavra[i].Trim();
                // Words need at least three characters, so "de" or "1" are dropped.
                if (sTemp != string.Empty && sTemp.Length >= 3)
                {
                    sStr += (sStr != string.Empty ? "," : "") + sTemp;
                }
            }

            return sStr.Split(',');
        }

        /// <summary>
        /// Func para formatar o string para url
        /// </summary>
        /// <param name="sLink"></param>
        /// <returns></returns>
        public string GerLinkId(string sLink)
        {
            StringBuilder sbTemp = new StringBuilder();
            // SemAcento runs before the ASCII-only filter below, so only characters it turns into
            // A-Z, a-z or 0-9 survive; spaces and hyphens are kept, the listed punctuation becomes
            // a space and anything else is dropped.
            sLink = Publicas.objSTR.SemAcento(sLink).Trim();

            string sRetorno;
            foreach (char c1 in sLink)
            {
                if (((c1 >= '0') && (c1 <= '9')) || ((c1 >= 'A') && (c1 <= 'Z')) || ((c1 >= 'a') && (c1 <= 'z')) || c1 == ' ' || c1 == '-')
                {
                    sbTemp.Append(c1);
                }
                else if (new char[] { '%', ',', '.', '\\', '/', '&', '@', '(', ')', '+' }.Contains(c1))
                {
                    sbTemp.Append(' ');
                }
            }

            if (sbTemp.ToString() != string.Empty)
                sRetorno = sbTemp.ToString();
            else
                sRetorno = sLink;

            // Existing hyphens are doubled before spaces become hyphens, so the two stay
            // distinguishable: "Pao-Doce 1kg" becomes "Pao--Doce-1kg".
            sRetorno = sRetorno.Replace("-", "--").Replace(" ", "-");
            return sRetorno.Trim();
        }

        /// <summary>
        /// Picks an identifier for a sale row: "K" asks for an access key, "N" for a number.
        /// Priority is key_eletronica with nro_nota, then key_acesso with nro_controle, then coo,
        /// then nro_orcamento. Any value other than "K" gets the number in the first two cases, but
        /// the coo and nro_orcamento cases answer only "N"; every unmatched case returns null.
        /// </summary>
        private string GetInvoiceNumberOrKey(string sFuncao, DataRow oVenda)
        {
            string sRetorno = null;
            if (oVenda["key_eletronica"] != DBNull.Value && oVenda["key_eletronica"].ToString().Trim() != string.Empty)
            {
                if (sFuncao == "K")     // key_eletronica
                    sRetorno = oVenda["key_eletronica"].ToString().Trim();
                else
                    sRetorno = oVenda["nro_nota"].ToString().Trim();
            }
            else if (oVenda["key_acesso"] != DBNull.Value && oVenda["key_acesso"].ToString() != string.Empty)
            {
                if (sFuncao == "K")     // key_acesso
                    sRetorno = oVenda["key_acesso"].ToString().Trim();
                else
                    sRetorno = oVenda["nro_controle"].ToString().Trim();
            }
            else if (oVenda["coo"] != DBNull.Value && oVenda["coo"].ToString() != string.Empty)
            {
                if (sFuncao == "N")     // coo
                {
                    sRetorno = oVenda["coo"].ToString().Trim();
                }
            }
            else
            {
                if (sFuncao == "N")     // nro_oramento
                    sRetorno = oVenda["nro_orcamento"].ToString().Trim();
            }
            return sRetorno;
        }

        /// <summary>
        /// Loads the product hash list from TXT\ePadoca_PromoProdutos.txt as XML and marks every
        /// entry "E". VerificarMD5WithTXT then re-marks products still present as "A" or adds new
        /// ones as "I", and PutXMLPromoProdutos removes whatever is still "E", so products that
        /// vanished drop out of the file. A missing file returns false and leaves oTXTPromoProdutos
        /// untouched; errors are shown and rethrown.
        /// </summary>
        bool GetXMLControleProdutos(ref eCommerce.TXT_PromoProdutos oTXTPromoProdutos)
        {
            bool bRetorno;
            string sPathFileName = "";
            bRetorno = false;

            try
            {
                sPathFileName = System.IO.Path.Combine(Environment.CurrentDirectory, "TXT");
                if (!Directory.Exists(sPathFileName))
                    Directory.CreateDirectory(sPathFileName);

                sPathFileName = System.IO.Path.Combine(sPathFileName, Publicas.enumeCommerce.ePadoca.ToString() + "_PromoProdutos.txt");

                if (System.IO.File.Exists(sPathFileName))
                {
                    // LENDO O XML
                    string sFileContent = System.IO.File.ReadAllText(sPathFileName);
                    oTXTPromoProdutos = oJSONAux.GerarXMLToClass01<eCommerce.TXT_PromoProdutos>(sFileContent);
                    oTXTPromoProdutos.oProdutos.ForEach(oItem =>
                    {
                        if (oItem.Status != "E")
                        {
                            oItem.Status = "E";
                        }
                    });

                    bRetorno = oTXTPromoProdutos != null;
                }
            }
            catch (Exception ex)
            {

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tePadoca (GetXMLControleProdutos)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);

                this.oeComm.onDisplayMessage("ePadoca\n(GetXMLControleProdutos)\n" + ex.Message, true);
                throw new Exception("ePadoca\n(GetXMLControleProdutos)\n" + ex.Message);
            }
            return bRetorno;
        }

        /// <summary>
        /// Reads the stock report estoque\site\EST_EXTERNO.XML and appends one EAN and quantity per
        /// product to oTXTProdutosEstoque, creating the list when null. Returns true when the
        /// report has pages; errors are shown and rethrown.
        /// </summary>
        bool GetXMLProdutosEstoque(ref List<eCommerce.TXT_ProdutosEstoque> oTXTProdutosEstoque)
        {
            // PADRÃO JASPERREPORTS
            clsA7EstoqueExport.jasperPrint oXMLProdutosEstoque = null;
            bool bRetorno;
            string sPathFileName = "";
            int iIdeXML = -1;

            bRetorno = false;

            try
            {
                sPathFileName = System.IO.Path.Combine(Environment.CurrentDirectory, @"estoque\site");
                if (!Directory.Exists(sPathFileName))
                    Directory.CreateDirectory(sPathFileName);


                sPathFileName = System.IO.Path.Combine(sPathFileName, "EST_EXTERNO.XML");

                if (System.IO.File.Exists(sPathFileName))
                {
                    // LENDO O XML
                    string sFileContent = System.IO.File.ReadAllText(sPathFileName);
                    oXMLProdutosEstoque = oJSONAux.GerarXMLToClass01<clsA7EstoqueExport.jasperPrint>(sFileContent);
                }

                // Without a readable report that has pages, the method returns false and the list
                // is left as it was.
                if (oXMLProdutosEstoque != null && oXMLProdutosEstoque.page != null && oXMLProdutosEstoque.page.Count() > 0)
                {
                    string sCol;
                    foreach (jasperPrintPage oPage in oXMLProdutosEstoque.page)
                    {
                        foreach (var oTag in oPage.Items)
                        {
                            if (oTag is jasperPrintPageText)
                            {
                                sCol = (oTag as clsA7EstoqueExport.jasperPrintPageText).reportElement.style;
                                // Only text cells whose style contains "campotabela-" (any case)
                                // count, and each product spans three such cells in a row. iIdeXML
                                // is a small state machine: -1 means the next cell starts a
                                // product, 99999999 means the next cell holds the EAN, any other
                                // value is the index whose quantity comes next.
                                if (sCol.ToLower().IndexOf("campotabela-") > -1)
                                {
                                    if (iIdeXML > -1)
                                    {
                                        // Second cell: the entry just added (the last index)
                                        // receives the EAN and iIdeXML switches to that index.
                                        if (iIdeXML == 99999999)
                                        {
                                            iIdeXML = oTXTProdutosEstoque.Count() - 1;
                                            oTXTProdutosEstoque[iIdeXML].EAN = ((oTag as clsA7EstoqueExport.jasperPrintPageText).textContent.Value);
                                        }
                                        else
                                        {
                                            // Third cell: the quantity, parsed with
                                            // Convert.ToDecimal in the current culture; the
                                            // machine then returns to -1. Cells "A", "123", "5"
                                            // give one entry with EAN "123" and quantity 5.
                                            oTXTProdutosEstoque[iIdeXML].Quantidade = Convert.ToDecimal((oTag as clsA7EstoqueExport.jasperPrintPageText).textContent.Value);
                                            iIdeXML = -1;
                                        }
                                    }
                                    else
                                    {
                                        if (oTXTProdutosEstoque == null)
                                            oTXTProdutosEstoque = new List<eCommerce.TXT_ProdutosEstoque>();

                                        // The first cell of a group only creates the entry; its
                                        // own text is not stored.
                                        oTXTProdutosEstoque.Add(new eCommerce.TXT_ProdutosEstoque());
                                        iIdeXML = 99999999;
                                    }
                                }
                            }
                        }
                    }

                    bRetorno = (oTXTProdutosEstoque != null) && (oTXTProdutosEstoque.Count > -1);
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tePadoca (GetXMLProdutosEstoque)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);

                this.oeComm.onDisplayMessage("ePadoca\n(GetXMLProdutosEstoque)\n" + ex.Message, true);
                throw new Exception("ePadoca\n(GetXMLProdutosEstoque)\n" + ex.Message);
            }
            return bRetorno;
        }

        /// <summary>
        /// Reads estoque\site\EAN_ESTOQUE.TXT, one "EAN;quantity" pair per line, skipping empty
        /// lines, and appends each pair to the list, creating it when null. Quantities go through
        /// decimal.Parse in the current culture, so a single malformed line throws and the whole
        /// read is reported and rethrown. A missing or empty file returns false.
        /// </summary>
        bool GetTXTProdutosEstoque(ref List<eCommerce.TXT_ProdutosEstoque> oTXTProdutosEstoque)
        {
            bool bRetorno = false;

            try
            {

                string[] aArr;
                string sTemp = "";

                aArr = null;
                sTemp = System.IO.Path.Combine(Environment.CurrentDirectory, @"estoque\site");
                if (!Directory.Exists(sTemp))
                    Directory.CreateDirectory(sTemp);

                sTemp = System.IO.Path.Combine(sTemp, "EAN_ESTOQUE.TXT");
                if (System.IO.File.Exists(sTemp))
                {
                    aArr = System.IO.File.ReadAllLines(sTemp);
                }

                if (aArr != null && aArr.Count() > 0)
                {
                    // EAN;QTD
                    foreach (string sLinha in aArr)
                    {
                        if (sLinha != string.Empty)
                        {
                            if (oTXTProdutosEstoque == null)
                                oTXTProdutosEstoque = new List<eCommerce.TXT_ProdutosEstoque>();

                            oTXTProdutosEstoque.Add(new eCommerce.TXT_ProdutosEstoque(
                                Publicas.objSTR.RetString(sLinha, ";", 1).Trim(),
                                decimal.Parse(Publicas.objSTR.RetString(sLinha, ";", 2).Trim()))
                            );
                        }
                    }

                    bRetorno = (oTXTProdutosEstoque != null) && (oTXTProdutosEstoque.Count > -1);
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tVTEX (GetTXTProdutosEstoque)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);

                this.oeComm.onDisplayMessage("VTEX\n(GetTXTProdutosEstoque)\n" + ex.Message, true);
                throw new Exception("VTEX\n(GetTXTProdutosEstoque)\n" + ex.Message);
            }
            return bRetorno;
        }

        /// <summary>
        /// Decides whether an order guid is already in the local database. No row means not
        /// imported (false); a row whose sts_orc is "Q", "U" or "C" counts as imported; any other
        /// sts_orc counts only when sts_ecomc and sts_ecomd are both "D". A failed read returns
        /// false, treating the order as new; an exception is rethrown and aborts Baixar_Vendas.
        /// </summary>
        bool JaBaixouPedido(string sNroEcommerce)
        {
            bool bRetorno = false;

            DataTable dtConsulta = null;

            Exception exExcept = null;
            bRetorno = true;
            try
            {
                dtConsulta = null;

                clsPublicas._oComandoLocal.CommandText = clsComandos.SelectVendasJaBaixadas();
                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@codloja", ProPublicas.sCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@nroecommerce", sNroEcommerce);

                if (clsPublicas._oAdoLocal.GenericReadSql(ref dtConsulta, clsPublicas._oComandoLocal, "TB_STATUS_ECOMMERCE", ref exExcept))
                {
                    bRetorno = dtConsulta != null && dtConsulta.Rows.Count > 0;
                    if (bRetorno)
                    {
                        if (dtConsulta.Rows[0]["sts_orc"].ToString() != "Q" &&
                            dtConsulta.Rows[0]["sts_orc"].ToString() != "U" &&
                            dtConsulta.Rows[0]["sts_orc"].ToString() != "C")
                        {
                            bRetorno = (dtConsulta.Rows[0]["sts_ecomc"].ToString() == "D" && dtConsulta.Rows[0]["sts_ecomd"].ToString() == "D");
                        }
                    }
                }
                else
                {
                    bRetorno = false;
                }
            }
            catch (Exception ex)
            {
                bRetorno = true;

                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);

                this.oeComm.onDisplayMessage("ePadoca\n(JaBaixouPedido)\n" + ex.Message, true);
                throw new Exception("ePadoca\n(JaBaixouPedido)\n" + ex.Message);
            }
            return bRetorno;
        }

        /// <summary>
        /// Writes the hash list back to the same file after removing entries still marked "E". The
        /// file is rewritten only when at least one entry remains and serialisation produced text;
        /// otherwise the previous file is left as it was and false is returned.
        /// </summary>
        bool PutXMLPromoProdutos(eCommerce.TXT_PromoProdutos oTXTPromoProdutos)
        {
            string sTemp;
            bool bRetorno;
            string sPathFileName = "";
            bRetorno = false;

            try
            {
                sPathFileName = System.IO.Path.Combine(Environment.CurrentDirectory, "TXT");
                if (!Directory.Exists(sPathFileName))
                    Directory.CreateDirectory(sPathFileName);

                sPathFileName = System.IO.Path.Combine(sPathFileName, Publicas.enumeCommerce.ePadoca.ToString() + "_PromoProdutos.txt");

                if (oTXTPromoProdutos != null)
                {
                    // Entries still "E" are those not confirmed by VerificarMD5WithTXT in this
                    // run, or marked for resend by AlterarMD5TXT.
                    oTXTPromoProdutos.oProdutos.RemoveAll(oItem => oItem.Status == "E");
                }

                if (oTXTPromoProdutos != null && oTXTPromoProdutos.oProdutos != null && oTXTPromoProdutos.oProdutos.Count > 0)
                {
                    sTemp = oJSONAux.GerarClassToXML<eCommerce.TXT_PromoProdutos>(oTXTPromoProdutos);
                    if (sTemp != string.Empty)
                    {
                        System.IO.File.WriteAllText(sPathFileName, sTemp);
                        bRetorno = true;
                    }
                }
            }
            catch (Exception ex)
            {

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tePadoca (PutXMLPromoProdutos)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);

                this.oeComm.onDisplayMessage("ePadoca\n(PutXMLPromoProdutos)\n" + ex.Message, true);
                throw new Exception("ePadoca\n(PutXMLPromoProdutos)\n" + ex.Message);
            }
            return bRetorno;
        }

        /// <summary>
        /// Returns the last iLen characters, or the whole string when it is not longer:
        /// RightStr("1511987654321", 11) gives "11987654321".
        /// </summary>
        string RightStr(string sStr, int iLen)
        {
            string sRetorno = sStr;
            if (sStr.Length > iLen)
            {
                sRetorno = sStr.Substring(sStr.Length - iLen);
            }
            return sRetorno;
        }


        private void Subir_DadosProdutos()
        {
            throw new Exception("Funcao nao Implementada !");
        }

        /// <summary>
        /// Upload of sale status: for each row from BD_VendasQuitadas it sets the local e-commerce
        /// status to "Q" with an empty receipt, stopping at a stop or suspend request. The result
        /// of each update is not checked, so one failed row does not stop the rest; nothing is sent
        /// to the service here.
        /// </summary>
        private void Subir_VendasStatus()
        {
            DataRowCollection oDrQuitados = null;
            try
            {
                if (BD_VendasQuitadas(ref oDrQuitados))
                {
                    string sNroGuid;
                    foreach (DataRow drQuitado in oDrQuitados)
                    {
                        if (eCommerce.bTerminar || eCommerce.bSuspend)
                        {
                            break;
                        }

                        oeComm.onDisplayMessage("ePadoca\nAtualizando Pedidos Fechado: " + drQuitado["ide_pedido"].ToString(), false);

                        sNroGuid = "";
                        BD_AlteraStatuseCommerce("Q", drQuitado, sNroGuid);
                    }
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tePadoca (Subir_VendasStatus)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);

                this.oeComm.onDisplayMessage("ePadoca\n(Subir_VendasStatus)\n" + ex.Message, true);
                throw new Exception("ePadoca\n(Subir_VendasStatus)\n" + ex.Message);
            }
        }

        /// <summary>
        /// Change detector for one product row: an MD5 of COD_PRODUTO, QTA_ESTOQUE, VALOR_VENDA and
        /// VALOR_PROMOCAO is compared with the hash stored for that EAN. Returns true only when the
        /// product is known and its hash is unchanged. An unknown product, or a null list which is
        /// created here, gets a new "I" entry and returns false; errors are shown and rethrown.
        /// </summary>
        bool VerificarMD5WithTXT(ref eCommerce.TXT_PromoProdutos oTXT, DataRow odrProdutos)
        {
            bool bRetorno = false;
            try
            {
                string sMD5;
                int iIdeXml = -1;

                // The hash input is the four values concatenated without separators, so it depends
                // on how each column formats as text.
                sMD5 = clsPublicas.CreateMD5(odrProdutos["COD_PRODUTO"].ToString() + odrProdutos["QTA_ESTOQUE"].ToString() + odrProdutos["VALOR_VENDA"].ToString() + odrProdutos["VALOR_PROMOCAO"].ToString());
                if (oTXT != null)
                {
                    iIdeXml = oTXT.oProdutos.FindIndex(oItem => oItem.EAN == odrProdutos["COD_PRODUTO"].ToString());
                    if (iIdeXml > -1)
                    {
                        bRetorno = sMD5 == oTXT.oProdutos[iIdeXml].MD5;

                        // Marking "A" keeps the entry from removal in PutXMLPromoProdutos, and
                        // storing the new hash makes the next run compare against current values.
                        oTXT.oProdutos[iIdeXml].Status = "A";
                        oTXT.oProdutos[iIdeXml].MD5 = sMD5;
                    }
                }
                else
                {
                    // A missing list is created here and returned through ref, so the caller can
                    // save it with PutXMLPromoProdutos.
                    oTXT = new eCommerce.TXT_PromoProdutos();
                    oTXT.oProdutos = new List<eCommerce.TXT_PromoProdutos.DadosProdutosMD5>();
                }

                if (iIdeXml < 0)
                {
                    oTXT.oProdutos.Add(new eCommerce.TXT_PromoProdutos.DadosProdutosMD5(odrProdutos["COD_PRODUTO"].ToString(), sMD5, "I"));
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tePadoca (VerificarMD5WithTXT)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);

                this.oeComm.onDisplayMessage("ePadoca\n(VerificarMD5WithTXT)\n" + ex.Message, true);
                throw new Exception("ePadoca\n(VerificarMD5WithTXT)\n" + ex.Message);
            }
            return bRetorno;
        }

        /// <summary>
        /// Same as the other overload, except that the stock comes from the external list when it
        /// has the EAN, and the quantity enters the hash through Publicas.objAUX.FormatDec with 3
        /// places instead of its raw text.
        /// </summary>
        bool VerificarMD5WithTXT(ref eCommerce.TXT_PromoProdutos oTXT, List<eCommerce.TXT_ProdutosEstoque> oTXTEst, DataRow odrProdutos)
        {
            bool bRetorno = false;
            try
            {
                string sMD5;
                int
                    iIdeXml = -1,
                    iIdeEst = -1;

                // QTA_ESTOQUE must hold a decimal; the unboxing cast throws on DBNull or another
                // numeric type, and the exception is shown and rethrown.
                decimal dQtaEstoque = (decimal)odrProdutos["QTA_ESTOQUE"];

                if (oTXTEst != null)
                {
                    iIdeEst = oTXTEst.FindIndex(oItem => oItem.EAN == odrProdutos["COD_PRODUTO"].ToString());
                }

                // The external quantity is also written into the DataRow, so later readers of
                // QTA_ESTOQUE in that row see the external figure.
                if (iIdeEst > -1)
                {
                    dQtaEstoque = oTXTEst[iIdeEst].Quantidade;
                    odrProdutos["QTA_ESTOQUE"] = dQtaEstoque;
                }

                sMD5 = clsPublicas.CreateMD5(odrProdutos["COD_PRODUTO"].ToString() + Publicas.objAUX.FormatDec(dQtaEstoque.ToString(), 3) + odrProdutos["VALOR_VENDA"].ToString() + odrProdutos["VALOR_PROMOCAO"].ToString());
                if (oTXT != null)
                {
                    iIdeXml = oTXT.oProdutos.FindIndex(oItem => oItem.EAN == odrProdutos["COD_PRODUTO"].ToString());
                    if (iIdeXml > -1)
                    {
                        bRetorno = sMD5 == oTXT.oProdutos[iIdeXml].MD5;

                        oTXT.oProdutos[iIdeXml].Status = "A";
                        oTXT.oProdutos[iIdeXml].MD5 = sMD5;
                    }
                }
                else
                {
                    oTXT = new eCommerce.TXT_PromoProdutos();
                    oTXT.oProdutos = new List<eCommerce.TXT_PromoProdutos.DadosProdutosMD5>();
                }

                if (iIdeXml < 0)
                {
                    oTXT.oProdutos.Add(new eCommerce.TXT_PromoProdutos.DadosProdutosMD5(odrProdutos["COD_PRODUTO"].ToString(), sMD5, "I"));
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tePadoca (VerificarMD5WithTXT)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);

                this.oeComm.onDisplayMessage("ePadoca\n(VerificarMD5WithTXT)\n" + ex.Message, true);
                throw new Exception("ePadoca\n(VerificarMD5WithTXT)\n" + ex.Message);
            }
            return bRetorno;
        }


        /// <summary>
        /// Logs the body of a failed reply. It tries to read it as the service's error object: with
        /// user_message present the raw body is logged as is, otherwise with an "Erro:" prefix.
        /// Null replies and empty bodies log nothing, and parse exceptions are shown but not
        /// rethrown.
        /// </summary>
        private void VerificarRetornoAPI(Classes.JSON.RetornoHTTP.Rootobject oRet)
        {
            if (oRet == null)
                return;

            try
            {
                if (oRet.APIRestResult != string.Empty)
                {
                    object oResult = (Classes.JSON.ePadoca_Erro.Erro)oJSONAux.GerarJSonToClass<Classes.JSON.ePadoca_Erro.Erro>(oRet.APIRestResult);
                    if (oResult != null && ((Classes.JSON.ePadoca_Erro.Erro)oResult).user_message != null)
                    {
                        eCommerce._sbLog.AppendLine(" \t" + oRet.APIRestResult);
                    }
                    else
                    {
                        eCommerce._sbLog.AppendLine(" \tErro: " + oRet.APIRestResult);
                    }
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);

                this.oeComm.onDisplayMessage("ePadoca\n(VerificarRetornoAPI)\n" + ex.Message, true);
            }
        }
        #endregion METODOS PARA CONTROLE DE TXT
        #region FUNCOES DE API REST

        /// <summary>
        /// Returns the Id of the first stock entry for a product id. Codes: -1 for status 200 with
        /// an empty body, -500010 for a non-200 status or an empty or unreadable list (both also
        /// log the reply), -500005 for a null reply; exceptions are shown and rethrown.
        /// </summary>
        public int JSONGetEstoqueByProductId(int iProductId)
        {
            List<Classes.JSON.Estoque_EstoqueListByProductId_Retorno.Rootobject> oRootEstoque;
            Classes.JSON.RetornoHTTP.Rootobject oRetPorJson;

            int iRetorno = -500010;

            try
            {
                oRetPorJson = new Classes.JSON.RetornoHTTP.Rootobject();
                oRootEstoque = null;

                bool bErro;

                bErro = false;
                oRetPorJson = Comunicar(enumePadoca_Funcoes.EstoqueListByProductId, iProductId.ToString());
                if (oRetPorJson != null)
                {
                    if (oRetPorJson.RetornoCodigo == 200)
                    {
                        if (oRetPorJson.APIRestResult != string.Empty)
                        {
                            oRootEstoque = oJSONAux.GerarJSonToClass<List<Classes.JSON.Estoque_EstoqueListByProductId_Retorno.Rootobject>>(oRetPorJson.APIRestResult);
                            if (oRootEstoque != null && oRootEstoque.Count > 0)
                            {
                                // Only the first entry's Id is used, even when the product has
                                // several.
                                iRetorno = oRootEstoque[0].Id;
                            }
                            else
                            {
                                bErro = true;
                            }
                        }
                        else
                        {
                            iRetorno = -1;
                        }
                    }
                    else
                    {
                        bErro = true;
                    }

                    if (bErro)
                    {
                        VerificarRetornoAPI(oRetPorJson);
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
                oeComm.onDisplayMessage("ePadoca\n(JSONGetEstoqueByProductId)\n" + ex.Message, true);
                throw new Exception("ePadoca\n(JSONGetEstoqueByProductId)\n" + ex.Message);
            }

            return iRetorno;
        }

        /// <summary>
        /// Fetches the stores this login can reach and keeps the guid of the first one as
        /// oDadoseCommerce.Chave, which Comunicar needs for the order paths. Returns true only when
        /// that first store is online; an empty list or a non-200 reply logs the reply and returns
        /// false. Exceptions are shown and rethrown.
        /// </summary>
        public bool JSONGetLojasAcesso()
        {
            Classes.JSON.RetornoHTTP.Rootobject oRetPorJson;
            List<Classes.JSON.ePadoca_LojasAcesso_Retorno.LojasAcesso_Retorno> oTokenRespLocal;
            bool bRetorno = false;
            bRetorno = false;
            try
            {
                // CONTRUTORES DAS CLASSES
                oRetPorJson = new Classes.JSON.RetornoHTTP.Rootobject();

                bool bErro = false;

                oRetPorJson = Comunicar(enumePadoca_Funcoes.GetLojasAcesso, "");
                if (oRetPorJson != null)
                {
                    if (oRetPorJson.RetornoCodigo == 200)
                    {
                        if (oRetPorJson.APIRestResult == string.Empty)
                        {
                            bRetorno = false;
                        }
                        else
                        {
                            oTokenRespLocal = oJSONAux.GerarJSonToClass<List<Classes.JSON.ePadoca_LojasAcesso_Retorno.LojasAcesso_Retorno>>(oRetPorJson.APIRestResult);
                            if (oTokenRespLocal != null && oTokenRespLocal.Count > 0)
                            {
                                // An offline first store leaves Chave unchanged and returns false
                                // without logging, which makes Comunicar raise "Erro ao Buscar
                                // Lojas com Acesso".
                                if (oTokenRespLocal[0].isOnline)
                                {
                                    // A null guid is stored as an empty string, so Comunicar will
                                    // try to fetch the key again on its next call.
                                    oDadoseCommerce.Chave = oTokenRespLocal[0].guid ?? "";
                                    bRetorno = true;
                                }
                            }
                            else
                            {
                                bRetorno = false;
                                bErro = true;
                            }
                        }
                    }
                    else
                    {
                        bErro = true;
                    }

                    if (bErro)
                    {
                        VerificarRetornoAPI(oRetPorJson);
                    }
                }
                else
                {
                    bRetorno = false;
                }
            }
            catch (Exception ex)
            {
                bRetorno = false;

                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);

                this.oeComm.onDisplayMessage("ePadoca\n(JSONGetLojasAcesso)\n" + ex.Message, true);
                throw new Exception("ePadoca\n(JSONGetLojasAcesso)\n" + ex.Message);
            }

            return bRetorno;
        }
        #endregion FUNCOES DE API REST
        #region FUNCOES JSON
        /// <summary>
        /// Fetches the full open orders of the types CardapioLoja, Ecommerce, EcommerceAgendado and
        /// Encomenda. None of these names contains an underscore, so Replace leaves them unchanged
        /// and the list sent is "CardapioLoja,Ecommerce,EcommerceAgendado,Encomenda". Returns null
        /// on a failed, empty or unreadable reply, which Baixar_Vendas treats as no orders.
        /// </summary>
        private List<Classes.JSON.ePadoca_Pedidos_Retorno.Pedidos_Retorno> JSONGetPedidos()
        {
            Classes.JSON.RetornoHTTP.Rootobject oRetPorJson;
            List<Classes.JSON.ePadoca_Pedidos_Retorno.Pedidos_Retorno> oCanPedido = null;

            try
            {
                oRetPorJson = new Classes.JSON.RetornoHTTP.Rootobject();

                bool bErro = false;

                oRetPorJson = Comunicar(enumePadoca_Funcoes.PedidosStatus,
                                        enumePadoca_OrderStatus.CardapioLoja.ToString().Replace("_", "-") + "," +
                                        enumePadoca_OrderStatus.Ecommerce.ToString().Replace("_", "-") + "," +
                                        enumePadoca_OrderStatus.EcommerceAgendado.ToString().Replace("_", "-") + "," +
                                        enumePadoca_OrderStatus.Encomenda.ToString().Replace("_", "-"));
                if (oRetPorJson != null)
                {
                    string sRet = "N";
                    // Debug switch: when online.ini holds "S" for this key in section Debug and
                    // ePadoca_getpedidos.txt exists, that file's content replaces the reply with
                    // status 200, so saved orders can be replayed without the service.
                    Publicas.objINI.VarInis("Debug", "OBDALIN eCommerce ePadoca", ref sRet, System.IO.Path.Combine(Environment.CurrentDirectory, "online.ini"), "R");

                    if (sRet == "S" && File.Exists("ePadoca_getpedidos.txt"))
                    {
                        oRetPorJson.RetornoCodigo = 200;
                        oRetPorJson.APIRestResult = File.ReadAllText("ePadoca_getpedidos.txt");
                    }

                    if (oRetPorJson.RetornoCodigo == 200)
                    {
                        if (oRetPorJson.APIRestResult != string.Empty)
                        {
                            // Every non-empty reply is appended to a per-day file
                            // ePadoca_PEDIDOS_<date>.TXT in the working directory, keeping a
                            // record of what was received.
                            File.AppendAllText("ePadoca_PEDIDOS_" + Publicas.objDATA.DToS(DateTime.Now) + ".TXT", oRetPorJson.APIRestResult + "\n\n");
                            oCanPedido = oJSONAux.GerarJSonToClass<List<Classes.JSON.ePadoca_Pedidos_Retorno.Pedidos_Retorno>>(oRetPorJson.APIRestResult);
                            if (oCanPedido == null)
                            {
                                bErro = true;
                            }
                        }
                        else
                        {
                            bErro = true;
                        }
                    }
                    else
                    {
                        bErro = true;
                    }

                    if (bErro)
                    {
                        VerificarRetornoAPI(oRetPorJson);
                    }
                }
            }
            catch (Exception ex)
            {
                oCanPedido = null;

                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);

                this.oeComm.onDisplayMessage("ePadoca\n(JSONGetPedidos)\n" + ex.Message, true);
                throw new Exception("ePadoca\n(JSONGetPedidos)\n" + ex.Message);
            }

            return oCanPedido;
        }

        /// <summary>
        /// Asks for the number of open orders of the same four types. Returns the parsed number; -1
        /// when the reply is not 200 or is empty; 0 when the body is not an integer, because
        /// int.TryParse sets its out value to 0 on failure. The same debug file as JSONGetPedidos
        /// can replace the reply, and replies go to the same daily file.
        /// </summary>
        private int JSONGetPedidosQuantidadeAbertos()
        {
            Classes.JSON.RetornoHTTP.Rootobject oRetPorJson;
            int iRetorno = -1;

            try
            {
                oRetPorJson = new Classes.JSON.RetornoHTTP.Rootobject();

                bool bErro = false;

                oRetPorJson = Comunicar(enumePadoca_Funcoes.PedidosQuantidadeAbertos,
                                        enumePadoca_OrderStatus.CardapioLoja.ToString().Replace("_", "-") + "," +
                                        enumePadoca_OrderStatus.Ecommerce.ToString().Replace("_", "-") + "," +
                                        enumePadoca_OrderStatus.EcommerceAgendado.ToString().Replace("_", "-") + "," +
                                        enumePadoca_OrderStatus.Encomenda.ToString().Replace("_", "-"));
                if (oRetPorJson != null)
                {
                    string sRet = "N";
                    Publicas.objINI.VarInis("Debug", "OBDALIN eCommerce ePadoca", ref sRet, System.IO.Path.Combine(Environment.CurrentDirectory, "online.ini"), "R");

                    if (sRet == "S" && File.Exists("ePadoca_getpedidos.txt"))
                    {
                        oRetPorJson.RetornoCodigo = 200;
                        oRetPorJson.APIRestResult = File.ReadAllText("ePadoca_getpedidos.txt");
                    }

                    if (oRetPorJson.RetornoCodigo == 200)
                    {
                        if (oRetPorJson.APIRestResult != string.Empty)
                        {
                            File.AppendAllText("ePadoca_PEDIDOS_" + Publicas.objDATA.DToS(DateTime.Now) + ".TXT", oRetPorJson.APIRestResult + "\n\n");
                            if (!int.TryParse(oRetPorJson.APIRestResult, out iRetorno))
                            {
                                bErro = true;
                            }
                        }
                        else
                        {
                            bErro = true;
                        }
                    }
                    else
                    {
                        bErro = true;
                    }

                    if (bErro)
                    {
                        VerificarRetornoAPI(oRetPorJson);
                    }
                }
            }
            catch (Exception ex)
            {
                iRetorno = -999999;

                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);

                this.oeComm.onDisplayMessage("ePadoca\n(JSONGetPedidosQuantidadeAbertos)\n" + ex.Message, true);
                throw new Exception("ePadoca\n(JSONGetPedidosQuantidadeAbertos)\n" + ex.Message);
            }

            return iRetorno;
        }
        #endregion FUNCOES JSON
        #region CONFIG
        /// <summary>
        /// Reads or writes every setting of this integration for the current store, depending on
        /// sGravarLer; Comunicar passes "W" to save token and key. Each value goes through
        /// ProPublicas.Configuracao by reference, so in read mode the fields of oAtivos are
        /// replaced. The shipping settings object is created when null before its fields are bound.
        /// Finishes by logging the main values; exceptions are logged and rethrown.
        /// </summary>
        public static void DadosConfiguracao(IWin32Window wTela, eCommerceAtivos oAtivos, Auxiliar.TipoConexao tpConexao, string sGravarLer)
        {
            try
            {
                string sSecao = Publicas.enumeCommerce.ePadoca.ToString();

                string sSimNao = "";

                ProPublicas.Configuracao(wTela, sSecao, "URL", ref oAtivos.URL, ProPublicas.ConfiguracaoEnum.Ambos, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sSecao, "Usuario", ref oAtivos.Usuario, ProPublicas.ConfiguracaoEnum.Ambos, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sSecao, "Senha", ref oAtivos.Senha, ProPublicas.ConfiguracaoEnum.Ambos, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sSecao, "Grant Type", ref oAtivos.LojaNumeroCRF, ProPublicas.ConfiguracaoEnum.Ambos, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sSecao, "GUID Loja", ref oAtivos.Chave, ProPublicas.ConfiguracaoEnum.Ambos, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sSecao, "TOKEN", ref oAtivos.Token, ProPublicas.ConfiguracaoEnum.Ambos, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sSecao, "TOKEN VALIDADE", ref oAtivos.TokenValidade, ProPublicas.ConfiguracaoEnum.Ambos, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sSecao, "Vendedor Padrao", ref oAtivos.VendedorPadrao, ProPublicas.ConfiguracaoEnum.Ambos, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sSecao, "Contato Padrao", ref oAtivos.ContatoPadrao, ProPublicas.ConfiguracaoEnum.Ambos, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);

                // COMMERCE
                sSimNao = (oAtivos.Venda ? "S" : "N");
                // Venda travels through a text copy as "S" or "N" and is converted back, so in
                // write mode the current flag is saved and in read mode the stored text decides
                // it.
                ProPublicas.Configuracao(wTela, sSecao, "Venda", ref sSimNao, ProPublicas.ConfiguracaoEnum.Ambos, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                oAtivos.Venda = (sSimNao == "S");


                // CORREIOS
                if (oAtivos.oDadosCorreio == null)
                    oAtivos.oDadosCorreio = new eCommerceAtivos.Correios();

                ProPublicas.Configuracao(wTela, sSecao, "Correios_URL", ref oAtivos.oDadosCorreio.URL, ProPublicas.ConfiguracaoEnum.Ambos, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sSecao, "Correios_CartaoPostagem", ref oAtivos.oDadosCorreio.CartaoPostagem, ProPublicas.ConfiguracaoEnum.Ambos, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sSecao, "Correios_CodigoAdministrativo", ref oAtivos.oDadosCorreio.CodigoAdministrativo, ProPublicas.ConfiguracaoEnum.Ambos, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sSecao, "Correios_IdContrato", ref oAtivos.oDadosCorreio.IdContrato, ProPublicas.ConfiguracaoEnum.Ambos, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sSecao, "Correios_Usuario", ref oAtivos.oDadosCorreio.Usuario, ProPublicas.ConfiguracaoEnum.Ambos, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sSecao, "Correios_Senha", ref oAtivos.oDadosCorreio.Senha, ProPublicas.ConfiguracaoEnum.Ambos, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sSecao, "Correios_NumeroDiretoria", ref oAtivos.oDadosCorreio.NumeroDiretoria, ProPublicas.ConfiguracaoEnum.Ambos, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sSecao, "Correios_DimensoesEmbalagem", ref oAtivos.oDadosCorreio.DimensoesEmbalagem, ProPublicas.ConfiguracaoEnum.Ambos, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss"));
                eCommerce._sbLog.AppendLine(" \t\t\tURL       : " + oAtivos.URL);
                eCommerce._sbLog.AppendLine(" \t\t\tUSUARIO   : " + oAtivos.Usuario);
                eCommerce._sbLog.AppendLine(" \t\t\tCHAVE     : " + oAtivos.Chave);
                // The token is logged only as asterisks, and only when present; the password is
                // not logged.
                eCommerce._sbLog.AppendLine(" \t\t\tTOKEN     : " + (string.IsNullOrEmpty(oAtivos.Token) ? "" : "********"));
                eCommerce._sbLog.AppendLine(" \t\t\tBRANDID   : " + oAtivos.BrandId_Marca);
                eCommerce._sbLog.AppendLine(" \t\t\tVEN PADRAO: " + oAtivos.VendedorPadrao);
                eCommerce._sbLog.AppendLine(" \t\t\tCTO PADRAO: " + oAtivos.ContatoPadrao);
                eCommerce._sbLog.AppendLine(" \t\t\tVENDA     : " + oAtivos.Venda.ToString());
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsePadoca.DadosConfiguracao");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);

                throw new Exception("clsePadoca.DadosConfiguracao: " + ex.Message);
            }
        }

        public static void DefaultDadosConfiguracao(eCommerceAtivos oAtivos)
        {
            // Resets the settings to defaults: empty credentials, key and token, only sales
            // enabled, no shipping settings. When the working directory sits two levels below a
            // folder holding one of the project's form source files, a fixed test profile with
            // credentials, default seller and contact and shipping settings is filled instead.
            oAtivos.URL = "http://dev.api.epadoca.com/";
            oAtivos.Usuario = "";
            oAtivos.Senha = "";
            oAtivos.LojaNumeroCRF = "";
            oAtivos.Chave = "";
            oAtivos.Token = "";
            oAtivos.VendedorPadrao = "";
            oAtivos.ContatoPadrao = "";

            oAtivos.Cadastrar = false;
            oAtivos.Preco = false;
            oAtivos.Estoque = false;
            oAtivos.Venda = true;
            oAtivos.Correio = false;
            oAtivos.oDadosCorreio = null;


            // SE ESTIVER TESTANDO O FUNCIONAMENTO DO SISTEMA
            if (File.Exists(@"..\..\FormEvteVik.vb") || File.Exists(@"..\..\Form1.cs"))
            {
                // TESTE DE SISTEMA
                oAtivos.Usuario = "teste-integracao";
                oAtivos.Senha = "<SENHA_TESTE>";
                oAtivos.LojaNumeroCRF = "password";
                oAtivos.VendedorPadrao = "22";
                oAtivos.ContatoPadrao = "1";

                oAtivos.Cadastrar = false;
                oAtivos.Preco = false;
                oAtivos.Estoque = false;
                oAtivos.Venda = true;
                oAtivos.Correio = false;
                oAtivos.oDadosCorreio = new eCommerceAtivos.Correios("<CARTAO_POSTAGEM>", "<CODIGO_ADMINISTRATIVO>", "10x11x16", "<ID_CONTRATO>", 0, "", "<SENHA_CORREIOS>", "https://apphom.correios.com.br/SigepMasterJPA/AtendeClienteService/AtendeCliente?wsdl", "sigep");
            }
        }
        #endregion CONFIG
        #region METODOS

        /// <summary>
        /// Entry point for one run. "U" uploads product data when Cadastrar, Preco or Estoque is
        /// on, then sale status when Venda is on; "D" downloads orders. Store code, UF and billing
        /// date must be set or the run stops with a message. Exceptions are shown and logged rather
        /// than rethrown, and both connections are closed and the request reset in every case.
        /// </summary>
        public void Executar(string psIntegracao)
        {
            try
            {
                if (clsPublicas.ConectarBancoDados(oeComm, Auxiliar.TipoConexao.BDExclusivo))
                {
                    if (clsPublicas._MyCodLoja == string.Empty)
                    {
                        oeComm.onDisplayMessage("ePadoca\n(Executar)\nContrato nao Informado !", true);
                        return;
                    }

                    if (clsPublicas._MyUF == string.Empty)
                    {
                        oeComm.onDisplayMessage("ePadoca\n(Executar)\nUF nao Informada !", true);
                        return;
                    }

                    if (clsPublicas._MyDtFatat == string.Empty)
                    {
                        oeComm.onDisplayMessage("ePadoca\n(Executar)\nData do Faturamento Invalida !", true);
                        return;
                    }

                    switch (psIntegracao)
                    {
                        case "U":
                            if ((oDadoseCommerce.Cadastrar || oDadoseCommerce.Preco || oDadoseCommerce.Estoque) && !eCommerce.bTerminar && !eCommerce.bSuspend)
                            {
                                Subir_DadosProdutos();
                            }

                            if (oDadoseCommerce.Venda && !eCommerce.bTerminar && !eCommerce.bSuspend)
                            {
                                Subir_VendasStatus();
                            }

                            break;

                        case "D":
                            // The cloud database is opened only for downloads, where BD_Cliente
                            // writes customers to it.
                            if (clsPublicas.ConectarBancoDados(oeComm, Auxiliar.TipoConexao.BDNuvem))
                            {
                                if (oDadoseCommerce.Venda && !eCommerce.bTerminar && !eCommerce.bSuspend)
                                {
                                    Baixar_Vendas();
                                }
                            }
                            break;

                        default:
                            break;
                    }
                }
            }
            catch (Exception ex)
            {
                _sMensagem = "Executar: \n" + ex.Message;

                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsePadoca.Executar");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);

                this.oeComm.onDisplayMessage("ePadoca\n" + ex.Message, true);
            }
            finally
            {
                clsPublicas.DesconectarBancoDados(Auxiliar.TipoConexao.BDExclusivo);
                clsPublicas.DesconectarBancoDados(Auxiliar.TipoConexao.BDNuvem);
                ReiniciarWC();
            }
        }

        /// <summary>
        /// Runs an administrative function on the connection chosen by oeComm.ConectarEm. For
        /// enumePadoca_ADM.Correios it loads the carrier settings and opens the label form with
        /// them, or tells the user they are missing. Being async void, it returns to its caller at
        /// the first await; errors are shown in message boxes instead of being thrown.
        /// </summary>
        public async void FuncaoAdministrativa(clsePadoca.enumePadoca_ADM enumFuncao, eCommerceAtivos oAtivo)
        {
            try
            {
                // CONECTAR A BASE DE DADOS ATIVO
                if (clsPublicas.ConectarBancoDados(oeComm, oeComm.ConectarEm))
                {
                    // Without a store code the function stops after the message, and finally still
                    // closes the connection.
                    if (ProPublicas.sCodLoja == string.Empty)
                    {
                        this.oeComm.onDisplayMessage("ePadoca\n(Executar)\nContrato não Informado !", true);
                        return;
                    }

                    switch (enumFuncao)
                    {
                        case enumePadoca_ADM.Correios:
                            // The await hands control back to the caller here; the rest of the
                            // method resumes once the settings are loaded.
                            List<DadosTransportador> lsCorreiosCfg = await PreencheClassConfiguracaoTransportadoras();

                            if (lsCorreiosCfg != null && lsCorreiosCfg.Count > 0)
                            {
                                FormGerarEtiquetas oTela = new FormGerarEtiquetas();
                                {
                                    oTela._oAtivo = oAtivo;
                                    oTela._oEcommerce = oeComm;
                                    oTela._lsCorreiosCfg = lsCorreiosCfg;
                                }
                                // ShowDialog blocks until the form closes, so the finally below
                                // releases the connection only after the user is done.
                                oTela.ShowDialog(this.oeComm.Tela);
                            }
                            else
                            {
                                MessageBox.Show(this.oeComm.Tela, "Dados do Correio não Configurados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                            break;
                        default:
                            break;
                    }
                }
                else
                {
                    MessageBox.Show(this.oeComm.Tela, "FuncaoAdministrativa: \nNão foi Possível Conectar a Base de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this.oeComm.Tela, "FuncaoAdministrativa: \n" + ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                clsPublicas.DesconectarBancoDados(oeComm.ConectarEm);
            }
        }

        /// <summary>
        /// Builds one DadosTransportador per carrier key from this integration's configuration
        /// rows. The third "_"-separated token of dsc_chave groups the rows; a key containing
        /// CODSERV carries a "code - name - id" value, one containing IMGSIMBOLO carries the image.
        /// Rows "A_B_X_CODSERV" = "111 - Nome - 222" and "A_B_X_IMGSIMBOLO" = "img" give one entry
        /// X with code "111", name "Nome", service id 222 and image "img". Returns null when there
        /// are no rows.
        /// </summary>
        public async Task<List<DadosTransportador>> PreencheClassConfiguracaoTransportadoras()
        {
            // CONFIGURACOES DO ECOMMERCE
            List<DadosTransportador> lsResult = null;
            DataTable dtDados = new DataTable();

            clsMensagem oMSG = null;
            try
            {
                oMSG = new clsMensagem();
                oMSG.Mensagem("Verificando Configuração !");
                string sSecao = Publicas.enumeCommerce.ePadoca.ToString();

                // The database read runs on a worker thread so the progress window shown by
                // clsMensagem stays responsive.
                await Task.Run(() =>
                {
                    dtDados = clsPublicas.DadosConfiguracaoTransportadoras(sSecao, null, "R", oeComm);
                });

                if (dtDados != null && dtDados.Rows.Count > 0)
                {
                    string sChave;
                    long iTemp = 0;
                    int iIde = -1;

                    lsResult = new List<DadosTransportador>();

                    string sValor;
                    foreach (DataRow oDr in dtDados.Rows)
                    {
                        sChave = oDr["dsc_chave"].ToString();
                        sValor = oDr["dsc_valor"].ToString();

                        // OBTENDO A CHAVE
                        sChave = Publicas.objSTR.RetString(sChave, "_", 3).Trim();

                        // BUSCANDO A MANTEM DA TRANSPORTADORA
                        iIde = lsResult.FindIndex(oItem => oItem.CodigoeCommerce == sChave);
                        // Rows with the same carrier key update one entry, so CODSERV and
                        // IMGSIMBOLO rows can arrive in any order.
                        if (iIde < 0)
                        {
                            lsResult.Add(new DadosTransportador());
                            iIde = lsResult.Count() - 1;
                        }

                        // NAO TRATA ITEMS INVALIDOS
                        if (iIde > -1)
                        {
                            lsResult[iIde].CodigoeCommerce = sChave;

                            // RECONHECENDO OS VALORES (FORMAT-TIPO)
                            if (oDr["dsc_chave"].ToString().IndexOf("CODSERV") > -1)
                            {
                                // A non-numeric id leaves iTemp at 0, since long.TryParse sets its
                                // out value to 0 on failure.
                                long.TryParse(Publicas.objSTR.RetString(sValor, "-", 3).Trim(), out iTemp);

                                lsResult[iIde].CodigoCorreios = Publicas.objSTR.RetString(sValor, "-", 1).Trim();
                                lsResult[iIde].NomeCorreios = Publicas.objSTR.RetString(sValor, "-", 2).Trim();
                                lsResult[iIde].idServicoCorreios = iTemp;
                            }
                            else if (oDr["dsc_chave"].ToString().IndexOf("IMGSIMBOLO") > -1)
                            {
                                lsResult[iIde].ImagemCorreios = sValor;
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
                // The progress window is released and its task awaited on success and on failure
                // alike.
                if (oMSG != null)
                {
                    oMSG.ReleaseWindow();
                    await oMSG.oMensagemTask;
                }
            }
            return lsResult;
        }
        #endregion METODOS
        #region ENUMS
        /// <summary>
        /// Functions offered by FuncaoAdministrativa.
        /// </summary>
        public enum enumePadoca_ADM : int
        {
            [Description("Correios - Etiqueta/Rastreio")]
            Correios = 0,
        }

        /// <summary>
        /// Logical calls for Comunicar. Every member needs a namesake in enumePadoca_Metodos,
        /// because Comunicar finds the HTTP method and path by member name.
        /// </summary>
        public enum enumePadoca_Funcoes : int
        {
            [Description("Dados das Categorias")]
            CategoryTree = 0,
            [Description("Dados das Marcas")]
            BrandList = 1,
            [Description("Estoque")]
            Estoque = 2,
            [Description("Estoque Pelo Id do Produto")]
            EstoqueListByProductId = 3,
            [Description("Busca o Token para as Transações")]
            GetToken = 4,
            [Description("Lojas que a Loja tem Acesso")]
            GetLojasAcesso = 5,
            [Description("Pedidos Alterar Status")]
            PedidosAlterarStatus = 6,
            [Description("Pedidos Por Descrição")]
            PedidosDescricao = 7,
            [Description("Pedido (Detalhe)")]
            PedidosId = 8,
            [Description("Pedido (Finalizado)")]
            PedidosInvoice = 9,
            [Description("Pedido (COO, CCFE e Nr Nota)")]
            PedidosInvoiceNumero = 10,
            [Description("Pedido (Pronto para Manuseio)")]
            PedidosProntoParaManuseio = 11,
            [Description("Pedidos Quantidade em Aberto")]
            PedidosQuantidadeAbertos = 12,
            [Description("Pedidos Por Status")]
            PedidosStatus = 13,
            [Description("Pedidos Atualizar Número do Correio")]
            PedidosTracking = 14,
            [Description("Preços")]
            Preco = 15,
            [Description("Incluir Produtos")]
            Produto = 16,
            [Description("Alterar Dados do Produto")]
            ProdutoAlterar = 17,
            [Description("Produtos Id")]
            ProdutoId = 18,
            [Description("Produtos Sku")]
            ProdutoSku = 19,
            [Description("Produtos Todos Sku")]
            ProdutoTodosSku = 20,
            [Description("Especificação Por Atributo")]
            Specifications = 21,
        }

        /// <summary>
        /// Per function, the HTTP verb and path template as "VERB path", split at the first space
        /// by Comunicar. Placeholders in braces are filled from sDadosEnvio fields or from the
        /// settings; paths are relative to the configured URL, except Preco, whose template is a
        /// full address.
        /// </summary>
        public enum enumePadoca_Metodos : int
        {
            [Description("GET categories.json")]
            CategoryTree = 0,
            [Description("GET brands.json")]
            BrandList = 1,
            [Description("PUT logistics/pvt/inventory/skus/{skuId}/warehouses/{warehouseId}")]
            Estoque = 2,
            [Description("GET catalog_system/pvt/sku/stockkeepingunitByProductId/")]
            EstoqueListByProductId = 3,
            [Description("POST token")]
            GetToken = 4,
            [Description("GET manager/padaria/Get")]
            GetLojasAcesso = 5,
            [Description("POST oms/pvt/orders/{orderId}/changestate/")]
            PedidosAlterarStatus = 6,
            [Description("GET oms/pvt/orders?f_statusDescription=")]
            PedidosDescricao = 7,
            [Description("GET orders/{_id}.json")]
            PedidosId = 8,
            [Description("POST orders/{_id}/fulfillments.json")]
            PedidosInvoice = 9,
            [Description("PATCH orders/{_id}/shipping_lines/{shipping_line_id}.json")]
            PedidosInvoiceNumero = 10,
            [Description("POST orders/{_id}/hidden_metafields.json")]
            PedidosProntoParaManuseio = 11,
            [Description("GET manager/pedido/total/aberto/{GUID}?tipo={ordersstatus}")]
            PedidosQuantidadeAbertos = 12,
            [Description("GET manager/pedido/completo/aberto/{GUID}?tipo={ordersstatus}")]
            PedidosStatus = 13,
            [Description("PATCH orders/{_id}/shipping_lines/{shipping_line_id}.json")]
            PedidosTracking = 14,
            [Description("PUT https://api.vtex.com/{nomedaconta}/pricing/prices/")]
            Preco = 15,
            [Description("POST products.json")]
            Produto = 16,
            [Description("PATCH products/{_id}.json")]
            ProdutoAlterar = 17,
            [Description("GET products/{product_id}.json")]
            ProdutoId = 18,
            [Description("GET products.json?sku={codean}")]
            ProdutoSku = 19,
            [Description("GET products.json")]
            ProdutoTodosSku = 20,
            [Description("GET catalog_system/pub/specification/field/listByCategoryId/categoryId")]
            Specifications = 21,
        }

        public enum enumePadoca_OrderChange : int
        {
            invoice_issued = 0,
            order_completed = 1,
            start_handling = 2,
            handling = 3,
            ready_for_handling = 4,
            cancel = 5,
        }

        /// <summary>
        /// Order types. The names are sent in the tipo query list, and the numbers matter:
        /// BD_Cliente treats delivery types above Encomenda (2) as pickup, and Baixar_Vendas
        /// imports only orders whose tipoPedido names Ecommerce.
        /// </summary>
        public enum enumePadoca_OrderStatus : int
        {
            Ecommerce = 0,
            EcommerceAgendado = 1,
            Encomenda = 2,
            CardapioLoja = 3,
        }
        #endregion ENUMS
    }
}
