/*
 * Sends a store's promotional products to a RAPPI dataset endpoint, and sends a product again only
 * when its code, stock or prices have changed since the last successful send. Executar opens the
 * local database and calls Subir_DadosProdutos. That method reads promotion rows, fingerprints
 * each one with an MD5 and compares it against a control file, then posts the changed rows in one
 * JSON request through Comunicar. Its finally block always writes the control file back, keeping
 * only the entries confirmed in this run. A daily token-validity check deletes the control file,
 * which makes the next send cover every product and drops the "delta" flag.
 */
using Auxiliares;
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Windows.Forms;
using System.IO.Compression;
using System.Security.Cryptography.X509Certificates;
using System.Net.NetworkInformation;
using Almevik;
using Conexao;
using static clseCommerce.Classes.JSON.RAPPI_Retorno;
using static clseCommerce.Classes.JSON.RAPPI_Product_Envio;
using System.Linq;
using System.Net;

namespace clseCommerce.Classes
{
    /// <summary>
    /// Holds the connection settings and callbacks for one run. oeComm and oDadoseCommerce must be
    /// assigned before any method here is called, because logging, messages and the URL/token all
    /// come from them.
    /// </summary>
    internal class clsRAPPI
    {
        #region Declaracao_variaveis
        /// <summary>
        /// The request built by the most recent Comunicar call. ReiniciarWC clears it at the end of
        /// Executar.
        /// </summary>
        private System.Net.HttpWebRequest _apiRAPPI;
        /// <summary>
        /// Converts between objects and text. It parses the API's JSON reply and reads and writes
        /// the product control file.
        /// </summary>
        private Auxiliares.clsXMLJSonClass        oJSONAux = null;
        //
        public  eCommerce                         oeComm;
        /// <summary>
        /// Supplies URL, Token and TokenValidade. VerificarValidadeToken writes TokenValidade back
        /// here and then persists it.
        /// </summary>
        public  eCommerce.eCommerceAtivos         oDadoseCommerce;
        /// <summary>
        /// Holds the last error text set by Comunicar, IniciarWC or Executar.
        /// </summary>
        public  string                            _sMensagem    = "";
        public Auxiliares.Data _oData = new Auxiliares.Data();
        /// <summary>
        /// Each operation the class can call. Comunicar looks up the member with the same name in
        /// enumRAPPI_Metodos to pick the HTTP verb.
        /// </summary>
        public enum enumRAPPI_Funcoes
        {
            /// <summary>
            /// The description is only a label. The verb comes from enumRAPPI_Metodos.
            /// </summary>
            [System.ComponentModel.Description("Incluir Produtos")]
            Produto = 0,
        }

        /// <summary>
        /// Maps operations to HTTP verbs by member name. A new enumRAPPI_Funcoes member needs a
        /// member of the same name here, or the lookup in Comunicar fails.
        /// </summary>
        public enum  enumRAPPI_Metodos
        {
            /// <summary>
            /// Comunicar reads this description text as the request method.
            /// </summary>
            [System.ComponentModel.Description("POST")]
            Produto = 0,
        }

        #endregion
        #region Instanciando_Classes
        /// <summary>
        /// Creates only the JSON/XML helper. oeComm and oDadoseCommerce are left for the caller to
        /// set.
        /// </summary>
        public clsRAPPI()
        {
            this.oJSONAux                        = new Auxiliares.clsXMLJSonClass();
        }
        #endregion
        #region Manipula_API_RAPPI
        /// <summary>
        /// Sends sDadosEnvio to oDadoseCommerce.URL and returns the HTTP status code, status text
        /// and body in one object instead of throwing for HTTP errors. Codes 999998 (network
        /// failure with no response) and 999999 (any other exception, which is also rethrown) mark
        /// failures that have no HTTP status. Every request and reply is appended to
        /// eCommerce._sbLog.
        /// </summary>
        public clseCommerce.Classes.JSON.RetornoHTTP.Rootobject Comunicar(clsRAPPI.enumRAPPI_Funcoes enumFuncao, string sDadosEnvio)
        {
            System.IO.StreamReader              objReader = null;
            Dictionary<string, string>          dBody = null;
            // Starts at -1 so a caller can tell that no response was ever recorded.
            clseCommerce.Classes.JSON.RetornoHTTP.Rootobject oRetEnvio = new clseCommerce.Classes.JSON.RetornoHTTP.Rootobject();
            oRetEnvio.RetornoCodigo    = -1;
            oRetEnvio.RetornoMensagem  = "Iniciando Comunicacao com Servidor";
            oRetEnvio.APIRestResult    = "";
            //
            try
            {
                string                              sMethod = "";
                string                              sLink = "";
                // These ServicePointManager settings are process-wide. They turn off the
                // 100-continue handshake and force TLS 1.2 for every later request in the
                // application, not only this one.
                System.Net.ServicePointManager.Expect100Continue = false;
                System.Net.ServicePointManager.SecurityProtocol  = System.Net.SecurityProtocolType.Tls12;
                //
                sLink                      = oDadoseCommerce.URL;
                // Resolves the verb by name. Produto in enumRAPPI_Funcoes becomes Produto in
                // enumRAPPI_Metodos, whose description gives "POST".
                sMethod                    = Auxiliares.clsEnum.ToDescriptionFromEnum(Auxiliares.clsEnum.ToEnumFromString<enumRAPPI_Metodos>(enumFuncao.ToString()));
                dBody    = new Dictionary<string, string>();
                // The API key travels as a request header named api_key, added in the loop below,
                // not in the body.
                dBody.Add("api_key", oDadoseCommerce.Token);
                //
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t>> " + new Uri(sLink));
                //------------------------------------------------------
                this._apiRAPPI = (System.Net.HttpWebRequest)System.Net.WebRequest.Create(new Uri(sLink));
                // The timeout is in milliseconds, so 90000 allows 90 seconds for the response.
                this._apiRAPPI.Timeout = 90000;
                this._apiRAPPI.CookieContainer = new CookieContainer();
                this._apiRAPPI.Method = sMethod;
                this._apiRAPPI.ContentType = "application/json";
                this._apiRAPPI.Accept = _apiRAPPI.ContentType;
                //
                byte[]                              bPostData;
                //
                if (dBody != null)
                {
                    if (dBody.Count > 0)
                    {
                        foreach (KeyValuePair<string, string> item in dBody)
                        {   _apiRAPPI.Headers.Add(item.Key, item.Value);   }
                    }
                }
                //
                this._apiRAPPI.UseDefaultCredentials = true;
                //
                this._apiRAPPI.ServicePoint.Expect100Continue = false;
                // The body is written only when there is text to send. An empty sDadosEnvio sends
                // a request with no content.
                if (!string.IsNullOrEmpty(sDadosEnvio))
                {
                    eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t>> " + sDadosEnvio);
                    bPostData = System.Text.Encoding.UTF8.GetBytes(sDadosEnvio);
                    // ContentLength is the UTF-8 byte count, not the character count. It must be
                    // set before GetRequestStream opens the body stream.
                    this._apiRAPPI.ContentLength = bPostData.Length;
                    using (System.IO.Stream stream = _apiRAPPI.GetRequestStream())
                    {
                        eCommerce._sbLog.AppendLine("\thttpPostStream/GetRequestStream (2)...");
                        stream.Write(bPostData, 0, bPostData.Length);
                    }
                }
                //
                using (System.Net.HttpWebResponse response = (System.Net.HttpWebResponse)this._apiRAPPI.GetResponse())
                {
                    // The reader is kept outside the using block so the finally clause can close
                    // it on both the success and the error path.
                    objReader                          = new System.IO.StreamReader(response.GetResponseStream());
                    oRetEnvio.RetornoCodigo            = (int)response.StatusCode;
                    oRetEnvio.RetornoMensagem          = response.StatusDescription;
                    oRetEnvio.APIRestResult            = objReader.ReadToEnd();
                }
                //
                oRetEnvio.APIRestResult = (oRetEnvio.APIRestResult != null) && (oRetEnvio.APIRestResult != string.Empty) && (oRetEnvio.APIRestResult != "null") ? oRetEnvio.APIRestResult : "";
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t<< " + oRetEnvio.APIRestResult);
            }
            catch (System.Net.WebException ex)
            {
                // Non-success HTTP statuses such as 400 or 500 arrive here as WebException. When
                // the server answered, its status and error body are returned just like a success,
                // and the caller decides from RetornoCodigo.
                objReader                           = null;
                HttpWebResponse errorResponse = null;
                errorResponse = (HttpWebResponse)ex.Response;
                if (errorResponse != null)
                {
                    oRetEnvio.RetornoCodigo = (int)errorResponse.StatusCode;
                    oRetEnvio.RetornoMensagem = errorResponse.StatusDescription;
                    objReader = new System.IO.StreamReader(errorResponse.GetResponseStream());
                }
                //
                if (objReader != null)
                {
                    oRetEnvio.APIRestResult = objReader.ReadToEnd();
                }
                else
                {
                    // Without a response object (timeout, DNS or connection failure), 999998
                    // separates transport failures from real HTTP codes, and the exception text
                    // stands in as the body.
                    oRetEnvio.RetornoCodigo = 999998;
                    oRetEnvio.RetornoMensagem = ex.Message;
                    oRetEnvio.APIRestResult = ex.Message;
                }
                //
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tRAPPI (Comunicar-Web-Ex): << " + oRetEnvio.APIRestResult);
            }
            catch (System.Exception ex)
            {
                oRetEnvio.RetornoCodigo            = 999999;
                oRetEnvio.RetornoMensagem          = ex.Message;
                _sMensagem                         = "Comunicar: \n" + oRetEnvio.RetornoMensagem;
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsRAPPI.Comunicar");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("RAPPI (Comunicar-Ex): \n" + oRetEnvio.RetornoMensagem, true);
                // Unlike the WebException path, this one rethrows. Callers therefore see HTTP
                // errors as return codes and other failures as exceptions.
                throw new Exception("RA-Comunicar - \n" + ex.Message);
            }
            finally
            {
                if (objReader != null)
                {
                    objReader.Close();
                }
            }
            return (oRetEnvio);
        }
        #endregion
        #region Internas
        public  bool IniciarWC(System.Windows.Forms.IWin32Window wTela, Auxiliares.Auxiliar.TipoConexao tpConexao = Auxiliares.Auxiliar.TipoConexao.Local)
        {
            bool                                    fRetorno = false;
            //
            try
            {
                fRetorno = true;
            }
            catch (Exception ex)
            {
                this.ReiniciarWC();
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsRAPPI.IniciarWC");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                _sMensagem = "IniciarWC: \n" + ex.Message;
                oeComm.onDisplayMessage("RAPPI\n" + ex.Message, true);
                throw new Exception("WC-IniciarWC - \n" + ex.Message);
            }
            return (fRetorno);
        }

        public void ReiniciarWC()
        {
            this._apiRAPPI = null;
        }

        public bool ValidateServerCertificate(
            object sender,
            X509Certificate certificate,
            System.Security.Cryptography.X509Certificates.X509Chain chain,
            System.Net.Security.SslPolicyErrors sslPolicyErrors)
        {
            // Accepts a server certificate only when the SSL policy check reports no errors. The
            // signature matches the RemoteCertificateValidationCallback delegate.
            return (sslPolicyErrors == System.Net.Security.SslPolicyErrors.None);
        }

        /// <summary>
        /// Called once the post has been attempted. For each record that was in the request it
        /// finds the control entry whose EAN equals the record id and marks it "A" when the send
        /// succeeded or "E" when it failed. PutXMLPromoProdutos then drops the "E" entries, so
        /// failed products have no entry next run and are sent again.
        /// </summary>
        private bool AlterarMD5TXT(ref eCommerce.TXT_PromoProdutos oTXT, Rootobject oProdutos, bool bOk)
        {
            bool                                    fRetorno = true;
            try
            {
                int iIndex = -1;
                // A null request (nothing changed) or a missing control list leaves every entry as
                // VerificarMD5WithTXT set it.
                if ((oTXT != null) && (oProdutos != null) && (oProdutos.records != null))
                {
                    foreach (clseCommerce.Classes.JSON.RAPPI_Product_Envio.Record oProd in oProdutos.records)
                    {
                        iIndex = oTXT.oProdutos.FindIndex(
                            delegate(eCommerce.TXT_PromoProdutos.DadosProdutosMD5 oItem)
                            {
                                return (oItem.EAN == oProd.id);
                            }
                        );
                        if (iIndex > -1)
                        {
                            oTXT.oProdutos[iIndex].Status = (bOk ? "A" : "E");
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                fRetorno = false;
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tRAPPI (AlterarMD5TXT)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("RAPPI\n(AlterarMD5TXT)\n" + ex.Message, true);
                throw new Exception("RAPPI\n(AlterarMD5TXT)\n" + ex.Message);
            }
            return (fRetorno);
        }

        /// <summary>
        /// Deletes the control file. The next run then treats every product as new, and
        /// JSONIncluirAlterarProduto omits the "delta" type. Returns true when the file is gone
        /// afterwards, including when it never existed.
        /// </summary>
        private bool ApagarTXTControleProdutos()
        {
            bool                                    fRetorno = false;
            string                                  sTxtPromoProdutos = "";
            //
            try
            {
                sTxtPromoProdutos                  = this.PathTXTControleProdutos();
                //
                if (File.Exists(sTxtPromoProdutos))
                {
                    File.Delete(sTxtPromoProdutos);
                }
                fRetorno                           = !File.Exists(sTxtPromoProdutos);
            }
            catch (System.Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tRAPPI (ApagarTXTControleProdutos)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("RAPPI\n(ApagarTXTControleProdutos)\n" + ex.Message, true);
                throw new Exception("RAPPI\n(ApagarTXTControleProdutos)\n" + ex.Message);
            }
            return (fRetorno);
        }

        private void ApagarTXTProdutosEstoque()
        {
            string                                  sTxtProdutosEstoque = "";
            //
            sTxtProdutosEstoque                = this.PathTXTProdutosEstoque();
            //
            if (File.Exists(sTxtProdutosEstoque))
            {
                File.Delete(sTxtProdutosEstoque);
            }
        }
        
        /// <summary>
        /// Turns free text into keywords. Letters, digits, parentheses, spaces, commas and '%' are
        /// kept; '.', '\', '/', '&amp;', '@' and '-' become spaces; other characters are dropped.
        /// Commas are then removed and only words of three or more characters are returned.
        /// Example: "Shampoo-Anti.Caspa 200ml" gives Shampoo, Anti, Caspa and 200ml.
        /// </summary>
        public string[] GerKeyWord(string sLink)
        {
            StringBuilder                           objSB = new StringBuilder();
            //
            sLink                              = sLink.Trim();
            string[]                                aPalavraChave;
            string                                  sRetorno;
            //
            foreach (char sChar in sLink)
            {
                if ((char.IsLetterOrDigit(sChar)) || (new[] { '(', ')', ' ', ',', '%' }.Contains(sChar)))
                {
                    objSB.Append(sChar);
                }
                else
                {
                    if (new[] { '.', '\\', '/', '&', '@', '-' }.Contains(sChar))
                        objSB.Append(' ');
                }
            }
            // If filtering removed every character, the trimmed input is used unchanged.
            if (objSB.ToString() != String.Empty)
            {
                sRetorno = objSB.ToString();
            }
            else
            {
                sRetorno = sLink;
            }
            sRetorno                           = sRetorno.Replace(",", "");
            aPalavraChave                      = sRetorno.Split(' ');
            sRetorno                           = "";
            string                                  sPalavra;
            for (int iEnum = 0; iEnum <= (aPalavraChave.Count() - 1); iEnum++)
            {
                sPalavra                       = aPalavraChave[iEnum].Trim();
                if ((sPalavra != String.Empty) && (sPalavra.Length >= 3))
                {
                    sRetorno += (sRetorno != String.Empty ? "," : "") + sPalavra;
                }
            }
            // When no word reaches three characters, sRetorno is "" and the returned array holds
            // one empty string, not zero elements.
            return (sRetorno.Split(','));
        }

        /// <summary>
        /// Builds a dash-separated identifier. After SemAcento, only ASCII letters, digits, spaces
        /// and '-' are kept, listed punctuation becomes a space, and anything else is dropped.
        /// Existing dashes are doubled before spaces become dashes, so an original '-' stays
        /// distinguishable. Example: "Leite-Integral 1,5L" gives "Leite--Integral-1-5L".
        /// </summary>
        public string GerLinkId(string sLink)
        {
            StringBuilder                           objSB = new StringBuilder();
            //
            sLink                              = Auxiliares.Publicas.objSTR.SemAcento(sLink).Trim();
            string                                  sRetorno;
            //
            foreach (char sChar in sLink)
            {
                if ((sChar >= '0' && sChar <= '9') || (sChar >= 'A' && sChar <= 'Z') || (sChar >= 'a' && sChar <= 'z') || (sChar == ' ') || (sChar == '-'))
                {
                    objSB.Append(sChar);
                }
                else
                {
                    if (new[] { '%', ',', '.', '\\', '/', '&', '@', '(', ')', '+' }.Contains(sChar))
                        objSB.Append(' ');
                }
            }
            if (objSB.ToString() != String.Empty)
            {
                sRetorno = objSB.ToString();
            }
            else
            {
                sRetorno = sLink;
            }
            //
            sRetorno                           = sRetorno.Replace("-", "--");
            sRetorno                           = sRetorno.Replace(" ", "-");
            //
            return (sRetorno.Trim());
        }

        /// <summary>
        /// Loads the control entries saved by the last run into oTXTPromoProdutos and returns true
        /// when the file existed and parsed. If the file is missing, the reference is left as
        /// passed (null in Subir_DadosProdutos).
        /// </summary>
        private bool GetTXTControleProdutos(ref eCommerce.TXT_PromoProdutos oTXTPromoProdutos)
        {
            bool                                    fRetorno = false;
            string                                  sTxtPromoProdutos = "";
            //
            try
            {
                sTxtPromoProdutos                  = this.PathTXTControleProdutos();
                //
                if (File.Exists(sTxtPromoProdutos))
                {
                    string                          sTemp;
                    sTemp                          = File.ReadAllText(sTxtPromoProdutos);
                    oTXTPromoProdutos              = oJSONAux.GerarXMLToClass01<eCommerce.TXT_PromoProdutos>(sTemp);
                    oTXTPromoProdutos.oProdutos.ForEach(delegate(eCommerce.TXT_PromoProdutos.DadosProdutosMD5 oItem)
                    {
                        // Every loaded entry starts as "E". Only entries that this run confirms
                        // unchanged or sends successfully are switched to "A", so products no
                        // longer returned by the query are dropped when the file is saved.
                        if (oItem.Status != "E") { oItem.Status = "E"; }
                        return;
                    });
                    fRetorno                       = (oTXTPromoProdutos != null);
                }
            }
            catch (System.Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tRAPPI (GetTXTControleProdutos)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("RAPPI\n(GetTXTControleProdutos)\n" + ex.Message, true);
                throw new Exception("RAPPI\n(GetTXTControleProdutos)\n" + ex.Message);
            }
            return (fRetorno);
        }

        /// <summary>
        /// Reads the stock override file line by line as "code;quantity" and appends one entry per
        /// non-empty line. The list is created only when the first such line is found, so a missing
        /// or blank file leaves it null. A quantity that Decimal.Parse rejects (current culture)
        /// throws, and the error is rethrown.
        /// </summary>
        private bool GetTXTProdutosEstoque(ref List<eCommerce.TXT_ProdutosEstoque> oTXTProdutosEstoque)
        {
            bool fRetorno = false;
            //
            try
            {
                string[]                            aTxtProdutosEstoque;
                string                              sTxtProdutosEstoque = "";
                aTxtProdutosEstoque                = null;
                //
                sTxtProdutosEstoque                = this.PathTXTProdutosEstoque();
                if (File.Exists(sTxtProdutosEstoque))
                {
                    aTxtProdutosEstoque         = File.ReadAllLines(sTxtProdutosEstoque);
                }
                // Carregando Produtos de Estoque
                if ((aTxtProdutosEstoque != null) && ((aTxtProdutosEstoque.Count())) > 0)
                {
                    foreach (string sEnum in aTxtProdutosEstoque)
                    {
                        if (sEnum != string.Empty)
                        {
                            if (oTXTProdutosEstoque == null)
                            {
                                oTXTProdutosEstoque = new List<eCommerce.TXT_ProdutosEstoque>();
                            }
                            oTXTProdutosEstoque.Add(new eCommerce.TXT_ProdutosEstoque(
                                Auxiliares.Publicas.objSTR.RetString(sEnum, ";", 1).Trim(),
                                Decimal.Parse(Auxiliares.Publicas.objSTR.RetString(sEnum, ";", 2).Trim())
                            ));
                        }
                    }
                    fRetorno                       = (oTXTProdutosEstoque != null) && (oTXTProdutosEstoque.Count > -1);
                }
            }
            catch (System.Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tVTEX (GetTXTProdutosEstoque)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("VTEX\n(GetTXTProdutosEstoque)\n" + ex.Message, true);
                throw new Exception("VTEX\n(GetTXTProdutosEstoque)\n" + ex.Message);
            }
            return (fRetorno);
        }
        
        /// <summary>
        /// Both path helpers create their folder under the current working directory when it is
        /// missing. The result therefore depends on the process's working directory, not on the
        /// executable's location.
        /// </summary>
        private string PathTXTControleProdutos()
        {
            string sTxtPromoProdutos = "";
            // TXT
            sTxtPromoProdutos                     = System.IO.Path.Combine(Environment.CurrentDirectory, "TXT");
            if (!System.IO.Directory.Exists(sTxtPromoProdutos))
            {
                System.IO.Directory.CreateDirectory(sTxtPromoProdutos);
            }
            // The file name starts with the RAPPI enum member's name, keeping this integration's
            // control file apart from others in the same TXT folder.
            sTxtPromoProdutos                     = System.IO.Path.Combine(sTxtPromoProdutos, Publicas.enumeCommerce.RAPPI.ToString() + "_PromoProdutos.txt");
            return (sTxtPromoProdutos);
        }

        private string PathTXTProdutosEstoque()
        {
            string sTxtProdutosEstoque = "";
            // Produtos de Estoque
            sTxtProdutosEstoque                = System.IO.Path.Combine(Environment.CurrentDirectory, "estoque\\site");
            if (!System.IO.Directory.Exists(sTxtProdutosEstoque))
            {
                System.IO.Directory.CreateDirectory(sTxtProdutosEstoque);
            }
            // The stock override file sits in the fixed subfolder estoque\site under the working
            // directory.
            sTxtProdutosEstoque                = System.IO.Path.Combine(sTxtProdutosEstoque, "EAN_ESTOQUE.TXT");
            return (sTxtProdutosEstoque);
        }

        /// <summary>
        /// Saves the control entries that are still "A" after removing every "E" entry. Returns
        /// true only when something was written. If no entry remains, nothing is written and any
        /// existing file keeps its previous content.
        /// </summary>
        private bool PutXMLPromoProdutos(eCommerce.TXT_PromoProdutos oTXTPromoProdutos)
        {
            bool fRetorno = false;
            string sTxtPromoProdutos = "";
            //
            try
            {
                sTxtPromoProdutos                  = this.PathTXTControleProdutos();
                //
                if (oTXTPromoProdutos != null)
                {
                    // Removing "E" entries makes unsent, failed or vanished products absent next
                    // run, so they count as changed and are posted again.
                    oTXTPromoProdutos.oProdutos.RemoveAll(delegate(eCommerce.TXT_PromoProdutos.DadosProdutosMD5 oItem) { return (oItem.Status == "E"); });
                }
                if ((oTXTPromoProdutos != null) && (oTXTPromoProdutos.oProdutos != null) && (oTXTPromoProdutos.oProdutos.Count > 0))
                {
                    string sTemp = oJSONAux.GerarClassToXML<eCommerce.TXT_PromoProdutos>(oTXTPromoProdutos);
                    if (sTemp != string.Empty)
                    {
                        File.WriteAllText(sTxtPromoProdutos, sTemp);
                        fRetorno                   = true;
                    }
                }
            }
            catch (System.Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tRAPPI (PutXMLPromoProdutos)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("RAPPI\n(PutXMLPromoProdutos)\n" + ex.Message, true);
                throw new Exception("RAPPI\n(PutXMLPromoProdutos)\n" + ex.Message);
            }
            return (fRetorno);
        }

        private string RightStr(string sStr, int iLen)
        {
            string                                  sRetorno = sStr;
            if (sStr.Length > iLen)
            {
                sRetorno                           = sStr.Substring(sStr.Length - iLen);
            }
            return sRetorno;
        }

        /// <summary>
        /// Runs one upload pass. It executes the promotion query for the current store and billing
        /// date, refreshes the daily token window, and loads the control and stock files. It then
        /// collects every row whose fingerprint changed into a single Rootobject and posts it once
        /// at the end. Stopping early through bTerminar or bSuspend skips the post, but the finally
        /// block still records the outcome. As a result, collected products are marked "E" and are
        /// retried next run.
        /// </summary>
        private void Subir_DadosProdutos()
        {
            Rootobject                              oEnvProduto = null;
            System.Data.DataTable                   dtProdutos = null;
            System.Exception                        exAux = null;
            //
            eCommerce.TXT_PromoProdutos             oTXTPromoProdutos = null;
            List<eCommerce.TXT_ProdutosEstoque>     oTXTProdutosEstoque = null;
            //
            decimal                                 decPrecoNormal, decPrecoPromocao, decPMU;
            string                                  sStartAt = "", sEndAt = "";
            int                                     iEstoque = 0;
            //
            bool                                    fEnvioOk = false;
            //
            try
            {
                //
                clsPublicas._oComandoLocal.CommandText = ClassComando.SelectProdutosPromocao();
                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@DTFATAT", Auxiliares.Publicas.drEmpresa["DTA_FATURAMENTO"]);
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tProdutos_x_Promocao");
                eCommerce._sbLog.AppendLine(" \t\t\tLOJA    : " + Almevik.ProPublicas.sCodLoja);
                eCommerce._sbLog.AppendLine(" \t\t\tDT_FATAT: " + Auxiliares.Publicas.drEmpresa["DTA_FATURAMENTO"].ToString());
                //
                this.oeComm.onDisplayMessage("RAPPI-Verificando Produtos para Envio (Controle)", false);
                // This must run before GetTXTControleProdutos. When the validity window has passed
                // it deletes the control file, so the load that follows finds nothing and every
                // product is sent.
                VerificarValidadeToken();
                //
                GetTXTControleProdutos(ref oTXTPromoProdutos);
                GetTXTProdutosEstoque(ref oTXTProdutosEstoque);
                //
                this.oeComm.onDisplayMessage("RAPPI-Verificando Tabela eCommerce de Produtos", false);
                if (clsPublicas._oAdoLocal.GenericReadSql(ref dtProdutos, clsPublicas._oComandoLocal, "TB_PROMOCAO", ref exAux, true))
                {
                    string sCodProdutoAux = "";
                    for (int iEnumProduto = 0; iEnumProduto <= (dtProdutos.Rows.Count - 1); iEnumProduto++)
                    {
                        if (eCommerce.bTerminar || eCommerce.bSuspend)  { break; }
                        // The "T" or "K" tag shows whether stock overrides from EAN_ESTOQUE.TXT
                        // are in use for this pass.
                        this.oeComm.onDisplayMessage("RAPPI-Produto-" + (oTXTProdutosEstoque != null && oTXTProdutosEstoque.Count > 0 ? "T" : "K") + ": " + (iEnumProduto + 1).ToString() + " / " + dtProdutos.Rows.Count.ToString() + "\n" + dtProdutos.Rows[iEnumProduto]["DSC_PRODUTO"], false);
                        // VerificarMD5WithTXT may overwrite this row's QTA_ESTOQUE with the
                        // quantity from the stock file. It has to run before QTA_ESTOQUE is read
                        // below so the override is what gets sent.
                        if (!VerificarMD5WithTXT(ref oTXTPromoProdutos, oTXTProdutosEstoque, dtProdutos.Rows[iEnumProduto]))
                        {
                            if (oEnvProduto == null)
                            {
                                oEnvProduto = new Rootobject();
                                oEnvProduto.records = new List<Record>();
                            }
                            // Enviando Produtos para Endepoint                                
                            sCodProdutoAux = dtProdutos.Rows[iEnumProduto]["COD_PRODUTO"].ToString().Trim();
                            sStartAt = Auxiliares.Publicas.objDATA.DToS((DateTime)dtProdutos.Rows[iEnumProduto]["DTA_INIVAL"]);
                            // DToS output is sliced as 4, 2 and 2 characters and joined with
                            // dashes, turning the year-month-day digits into a dashed
                            // year-month-day string for the discount window.
                            sStartAt = sStartAt.Substring(0, 4) + "-" + sStartAt.Substring(4, 2) + "-" + sStartAt.Substring(6, 2);
                            sEndAt = Auxiliares.Publicas.objDATA.DToS((DateTime)dtProdutos.Rows[iEnumProduto]["DTA_FIMVAL"]);
                            sEndAt = sEndAt.Substring(0, 4) + "-" + sEndAt.Substring(4, 2) + "-" + sEndAt.Substring(6, 2);
                            decPrecoNormal = (decimal)dtProdutos.Rows[iEnumProduto]["VALOR_VENDA"];
                            decPrecoPromocao = (decimal)dtProdutos.Rows[iEnumProduto]["VALOR_PROMOCAO"];
                            decPMU = (decimal)dtProdutos.Rows[iEnumProduto]["VALOR_PMU_UNIT"];
                            // The double cast drops any fractional stock. For example, 2.75 units
                            // becomes a stock of 2.
                            iEstoque = (int)(decimal)dtProdutos.Rows[iEnumProduto]["QTA_ESTOQUE"];
                            //
                            decPrecoNormal = Auxiliares.Publicas.objAUX.Trunca(decPrecoNormal);
                            decPrecoPromocao = Auxiliares.Publicas.objAUX.Trunca(decPrecoPromocao);
                            // ean is set only when the product code passes ValidaEAN; otherwise it
                            // stays null. is_available follows stock, so zero or negative stock is
                            // sent as unavailable.
                            oEnvProduto.records.Add(new Record()
                            {
                                store_id = Auxiliares.Publicas.drEmpresa["COD_LOJA"].ToString(),
                                id = sCodProdutoAux,
                                ean = (Auxiliar.ValidaEAN(sCodProdutoAux) ? sCodProdutoAux : null),
                                name = (dtProdutos.Rows[iEnumProduto]["DSC_PRODUTO"].ToString().Trim()).ToProper(),
                                description = (dtProdutos.Rows[iEnumProduto]["DSC_TECNICO"].ToString()).ToProper().Trim(),
                                trademark = "",
                                price = (float)decPrecoNormal,
                                discount_price = (float)decPrecoPromocao,
                                discount_start_at =  sStartAt,
                                discount_end_at = sEndAt,
                                stock = iEstoque,
                                is_available = (iEstoque > 0),
                                sale_type = "U",
                                unit_type = (string)Publicas.objAUX.GetValueDBNull(dtProdutos.Rows[iEnumProduto]["COD_UNIDADE"], "UN")
                            });
                        }
                    }
                    // The post is skipped if the user stopped or suspended the run during the
                    // loop, even when records were collected.
                    if (!eCommerce.bTerminar && !eCommerce.bSuspend)
                    {
                        // Enviar Json/POST para Endpoint
                        if (oEnvProduto != null)
                        {
                            fEnvioOk = JSONIncluirAlterarProduto(oEnvProduto);
                        }
                    }
                }
                else
                {
                    oeComm.onDisplayMessage("RAPPI: Produtos_x_Promocao: Nao Localizados", true);
                    eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tProdutos_x_Promocao: Nao Localizados");
                }
            }
            catch (System.Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tRAPPI (Subir_DadosProdutos)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("RAPPI\n(Subir_DadosProdutos)\n" + ex.Message, true);
                throw new Exception("RAPPI\n(Subir_DadosProdutos)\n" + ex.Message);
            }
            finally
            {
                //Salvar Arquivos TXT
                this.oeComm.onDisplayMessage("RAPPI-Salvando Produtos Enviados", false);
                // This runs on success, failure and early stop alike. fEnvioOk is false unless the
                // post returned a job_id, so unconfirmed records are marked "E" and dropped before
                // saving.
                this.AlterarMD5TXT(ref oTXTPromoProdutos, oEnvProduto, fEnvioOk);
                this.PutXMLPromoProdutos(oTXTPromoProdutos);
            }
        }

        private bool VerificarMD5WithTXT(ref eCommerce.TXT_PromoProdutos oTXT, System.Data.DataRow odrProdutos)
        {
            bool                                    fRetorno = false;
            try
            {
                string                              sMD5;
                int                                 iIndex = -1;
                //
                sMD5 = clsPublicas.CreateMD5(odrProdutos["COD_PRODUTO"].ToString() + odrProdutos["QTA_ESTOQUE"].ToString() + odrProdutos["VALOR_VENDA"].ToString() + odrProdutos["VALOR_PROMOCAO"].ToString());
                //
                if (oTXT != null)
                {
                    iIndex = oTXT.oProdutos.FindIndex(
                        delegate(eCommerce.TXT_PromoProdutos.DadosProdutosMD5 oItem)
                        {
                            return (oItem.EAN == odrProdutos["COD_PRODUTO"].ToString());
                        }
                    );
                    if (iIndex > -1)
                    {
                        fRetorno = (sMD5 == oTXT.oProdutos[iIndex].MD5);
                        oTXT.oProdutos[iIndex].Status = "A";
                        oTXT.oProdutos[iIndex].MD5 = sMD5;
                    }
                }
                else
                {
                    oTXT = new eCommerce.TXT_PromoProdutos();
                    oTXT.oProdutos = new List<eCommerce.TXT_PromoProdutos.DadosProdutosMD5>();
                }
                if (iIndex < 0)
                {
                    oTXT.oProdutos.Add(new eCommerce.TXT_PromoProdutos.DadosProdutosMD5(odrProdutos["COD_PRODUTO"].ToString(), sMD5, "I"));
                }
            }
            catch (System.Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tRAPPI (VerificarMD5WithTXT)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("RAPPI\n(VerificarMD5WithTXT)\n" + ex.Message, true);
                throw new Exception("RAPPI\n(VerificarMD5WithTXT)\n" + ex.Message);
            }
            return (fRetorno);
        }

        /// <summary>
        /// Decides whether a row is unchanged since the last confirmed send and returns true to
        /// skip it. The fingerprint is an MD5 of code, quantity (through FormatDec with 3), sale
        /// price and promotion price, with the quantity taken from the stock file when that file
        /// lists the product code. A matching entry becomes "A"; a changed or new one is stored as
        /// "E" with the new MD5. A failed send therefore leaves it "E", and it is removed and
        /// retried.
        /// </summary>
        private bool VerificarMD5WithTXT(ref eCommerce.TXT_PromoProdutos oTXT, List<eCommerce.TXT_ProdutosEstoque> oTXTEst, System.Data.DataRow odrProdutos)
        {
            bool fRetorno = false;
            try
            {
                string                              sMD5;
                int                                 iIndex = -1;
                int                                 iIndexEst = -1;
                decimal                             decQtde = (decimal)odrProdutos["QTA_ESTOQUE"];
                //
                if (oTXTEst != null)
                {
                    iIndexEst = oTXTEst.FindIndex(
                        delegate(eCommerce.TXT_ProdutosEstoque oItem)
                        {
                            return (oItem.EAN == odrProdutos["COD_PRODUTO"].ToString());
                        }
                    );
                }
                //
                if (iIndexEst > -1)
                {
                    decQtde = oTXTEst[iIndexEst].Quantidade;
                    // The row itself is changed, so the caller later reads the file quantity
                    // instead of the database quantity.
                    odrProdutos["QTA_ESTOQUE"] = decQtde;
                }
                //
                sMD5 = clsPublicas.CreateMD5(odrProdutos["COD_PRODUTO"].ToString() + Auxiliares.Publicas.objAUX.FormatDec(decQtde.ToString(), 3, true) + odrProdutos["VALOR_VENDA"].ToString() + odrProdutos["VALOR_PROMOCAO"].ToString());
                //
                if (oTXT != null)
                {
                    iIndex = oTXT.oProdutos.FindIndex(
                        delegate (eCommerce.TXT_PromoProdutos.DadosProdutosMD5 oItem)
                        {
                            return (oItem.EAN == odrProdutos["COD_PRODUTO"].ToString());
                        }
                    );
                    if (iIndex > -1)
                    {
                        fRetorno = (sMD5 == oTXT.oProdutos[iIndex].MD5);
                        oTXT.oProdutos[iIndex].Status = (fRetorno ? "A" : "E");
                        // The new MD5 is stored even when it differs. If the send succeeds and
                        // AlterarMD5TXT sets "A", the next run compares against the value that was
                        // actually sent.
                        oTXT.oProdutos[iIndex].MD5 = sMD5;
                    }
                }
                else
                {
                    // The control object is created here when no file was loaded. The ref
                    // parameter hands it back to the caller, so later rows reuse it.
                    oTXT = new eCommerce.TXT_PromoProdutos();
                    oTXT.oProdutos = new List<eCommerce.TXT_PromoProdutos.DadosProdutosMD5>();
                }
                if (iIndex < 0)
                {
                    oTXT.oProdutos.Add(new eCommerce.TXT_PromoProdutos.DadosProdutosMD5(odrProdutos["COD_PRODUTO"].ToString(), sMD5, "E"));
                }
            }
            catch (System.Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tRAPPI (VerificarMD5WithTXT)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("RAPPI\n(VerificarMD5WithTXT)\n" + ex.Message, true);
                throw new Exception("RAPPI\n(VerificarMD5WithTXT)\n" + ex.Message);
            }
            return (fRetorno);
        }

        /// <summary>
        /// Keeps a daily window in TokenValidade. When more than 24 hours have passed since the
        /// stored moment (or none is stored), it deletes the control file and stores 07:00 of the
        /// current day. For example, a run at 14:00 stores 07:00 that day, so the next reset
        /// happens on the first run after 07:00 the following day. DadosConfiguracao is called with
        /// "W" to persist the new value.
        /// </summary>
        private void VerificarValidadeToken()
        {
            DateTime                                dtTokenValidade;
            if (!String.IsNullOrEmpty(this.oDadoseCommerce.TokenValidade))
            {
                dtTokenValidade = Auxiliares.Publicas.objDATA.SToDT(this.oDadoseCommerce.TokenValidade);
            }
            else
            {
                // An empty setting is treated as two days old, which always triggers the reset on
                // first use.
                dtTokenValidade = DateTime.Now.AddDays(-2);
            }
            DateTime                                dtDataHoraAgora = DateTime.Now;
            TimeSpan                                tsSpan = dtDataHoraAgora.Subtract(dtTokenValidade);
            //
            if (tsSpan.TotalHours > 24.00)
            {
                this.ApagarTXTControleProdutos();
                dtTokenValidade = Auxiliares.Publicas.objDATA.SToDT(Auxiliares.Publicas.objDATA.DToS(dtDataHoraAgora) + " 07:00:00");
                this.oDadoseCommerce.TokenValidade = Auxiliares.Publicas.objDATA.DToST(dtTokenValidade,false);
                DadosConfiguracao(this.oeComm.Tela, this.oDadoseCommerce, Auxiliares.Auxiliar.TipoConexao.Local, "W");
            }
        }
        #region API-RAPPI

        /// <summary>
        /// Serialises the collected records and posts them. Returns true only when the server
        /// answers 200 or 201 and the parsed reply carries a non-empty job_id. Any other status or
        /// a reply without job_id returns false, which makes the sent products retried next run.
        /// </summary>
        private bool JSONIncluirAlterarProduto(Rootobject oEnvio)
        {
            clseCommerce.Classes.JSON.RAPPI_Retorno.Retorno oRetJsonInclAlt;
            clseCommerce.Classes.JSON.RetornoHTTP.Rootobject oRetorno;
            bool                                    bRetorno = false;
            //
            try
            {
                //
                oRetorno                           = new clseCommerce.Classes.JSON.RetornoHTTP.Rootobject();
                oRetJsonInclAlt                    = new clseCommerce.Classes.JSON.RAPPI_Retorno.Retorno();
                //
                string                              sJsonSend = "";
                // The "delta" type is set only while a control file exists. After the daily reset
                // deleted it, the post goes without it and contains every product.
                if (File.Exists(this.PathTXTControleProdutos()))
                {
                    oEnvio.type = "delta";
                }
                sJsonSend                          = clsJSON.ClassToJSONIgnoreNull<Rootobject>(oEnvio);
                if (String.IsNullOrEmpty(sJsonSend))
                {
                    oeComm.onDisplayMessage("RAPPI\n(JSONIncluirAlterarProduto)", true);
                }
                else
                {
                    oRetorno                       = this.Comunicar(enumRAPPI_Funcoes.Produto, sJsonSend);
                    if ((oRetorno.RetornoCodigo == 200) || (oRetorno.RetornoCodigo == 201))
                    {
                        sJsonSend                  = oRetorno.APIRestResult;
                        oRetJsonInclAlt            = oJSONAux.GerarJSonToClass<clseCommerce.Classes.JSON.RAPPI_Retorno.Retorno>(sJsonSend);
                        if ((oRetJsonInclAlt != null) && (!string.IsNullOrEmpty(oRetJsonInclAlt.job_id)))
                        {
                            bRetorno = true;
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                bRetorno = false;
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("RAPPI\n(JSONIncluirAlterarProduto)\n" + ex.Message, true);
                throw new Exception("RAPPI\n(JSONIncluirAlterarProduto)\n" + ex.Message);
            }
            return (bRetorno);
        }
        #endregion
        #endregion
        #region Publicas
        /// <summary>
        /// Reads or writes the URL, API key and token-validity settings for the current store,
        /// depending on sGravarLer. VerificarValidadeToken passes "W" to store the new validity.
        /// Only whether a token exists is logged, never its value.
        /// </summary>
        public static void DadosConfiguracao(System.Windows.Forms.IWin32Window wTela, eCommerce.eCommerceAtivos oAtivos, Auxiliares.Auxiliar.TipoConexao tpConexao, string sGravarLer)
        {
            try
            {
                string sNomeCommerce = Publicas.enumeCommerce.RAPPI.ToString();
                string sNomeEmpresa = Publicas.EnumDescription(Publicas.enumeCommerce.RAPPI);
                //
                Almevik.ProPublicas.Configuracao(wTela, sNomeCommerce, "URL", ref oAtivos.URL, ProPublicas.ConfiguracaoEnum.String, "", Almevik.ProPublicas.sCodLoja, tpConexao, sGravarLer);
                Almevik.ProPublicas.Configuracao(wTela, sNomeCommerce, "API Key-Token", ref oAtivos.Token, ProPublicas.ConfiguracaoEnum.String, "", Almevik.ProPublicas.sCodLoja, tpConexao, sGravarLer);
                Almevik.ProPublicas.Configuracao(wTela, sNomeCommerce, "TOKEN VALIDADE", ref oAtivos.TokenValidade, ProPublicas.ConfiguracaoEnum.String, "", Almevik.ProPublicas.sCodLoja, tpConexao, sGravarLer);
                //
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss"));
                eCommerce._sbLog.AppendLine(" \t\t\tURL       : " + oAtivos.URL);
                eCommerce._sbLog.AppendLine(" \t\t\tAPI-KEY-T : " + (string.IsNullOrEmpty(oAtivos.Token) ? "" : "****"));
            }
            catch (System.Exception ex)
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsRAPPI.DadosConfiguracao");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                throw new Exception("clsRAPPI.DadosConfiguracao: " + ex.Message);
            }
        }

        /// <summary>
        /// Fills the default endpoint and blank credentials. When either of the two files checked
        /// two folders above the working directory exists, a preset token value is used instead.
        /// </summary>
        public static void DefaultDadosConfiguracao(eCommerce.eCommerceAtivos oAtivos)
        {
            oAtivos.URL                        = "https://services.grability.rappi.com/api/cpgs-integration/datasets";
            oAtivos.Token                      = "";
            oAtivos.TokenValidade              = "";

            if ((File.Exists("..\\..\\FormEvteVik.vb")) || (File.Exists("..\\..\\Form1.cs")))
            {
                oAtivos.Token                  = "<API_KEY>";
                oAtivos.TokenValidade          = "";
            }

        }
        #endregion  
        #region Executar_Tarefa
        /// <summary>
        /// Entry point for a scheduled task. "U" runs the product upload, but only after the local
        /// database connects and a store code is set. Errors are shown and logged here and not
        /// rethrown. The finally block always disconnects both the local and the Insumo connections
        /// and clears the last request.
        /// </summary>
        public void Executar(string psIntegracao)
        {
            try
            {
                if (clsPublicas.ConectarBancoDados(this.oeComm, Auxiliares.Auxiliar.TipoConexao.Local))
                {
                    if (ProPublicas.sCodLoja == string.Empty)
                    {
                        this.oeComm.onDisplayMessage("RAPPI\n(Executar)\nContrato não Informado !", true);
                    }
                    else
                    {
                        // A stop or suspend request that is already pending skips the upload
                        // entirely.
                        if (psIntegracao == "U")
                        {
                            if (!eCommerce.bTerminar && !eCommerce.bSuspend)
                            {
                                Subir_DadosProdutos();
                            }
                        }
                        else
                        {
                            if (psIntegracao == "D")
                            {
                                clsPublicas.ConectarBancoDados(this.oeComm, Auxiliares.Auxiliar.TipoConexao.Insumo);
                            }
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                this._sMensagem = "Executar: \n" + ex.Message;
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsRAPPI.Executar");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("RAPPI\n" + ex.Message, true);
            }
            finally
            {
                clsPublicas.DesconectarBancoDados(Auxiliares.Auxiliar.TipoConexao.Local);
                clsPublicas.DesconectarBancoDados(Auxiliares.Auxiliar.TipoConexao.Insumo);
                this.ReiniciarWC();
            }
        }
        #endregion
    }
}
