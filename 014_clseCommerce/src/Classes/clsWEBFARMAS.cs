/*
 * Talks to the WEBFARMAS REST service for the e-commerce integration and turns product text into
 * keyword and link forms. Executar drives a run: it opens the local database and fetches a token
 * with GetToken. For upload it then builds a pipe-separated product file from the promotion query
 * and posts it with UploadFile; for download it only opens the cloud database. Comunicar sends
 * single requests whose verb and path come from the Description of the enumWEBFARMAS_Metodos
 * member named like the requested function. All calls read URL, credentials, token and flags from
 * oDadoseCommerce, which must be set, and report through the shared eCommerce._sbLog and oeComm.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;

using Auxiliares;
using static Auxiliares.Publicas;

using Almevik;

using clseCommerce.Classes;
using static Auxiliares.clsEnum;

using System.Net.Http;
using System.Net.Http.Headers;

namespace clseCommerce.Classes
{
    /// <summary>
    /// An instance carries one integration's settings in oDadoseCommerce and its last request in
    /// _apiWEBFARMAS. The static DadosConfiguracao and DefaultDadosConfiguracao work on a settings
    /// object passed in instead.
    /// </summary>
    internal class clsWEBFARMAS
    {
        //Variaveis de Classe
        private HttpWebRequest _apiWEBFARMAS = null;
        /// <summary>
        /// JSON helper that turns response bodies into the typed Rootobject classes used by
        /// GetToken, UploadFile and VerificarRetornoAPI.
        /// </summary>
        private clsXMLJSonClass oJSONAux = null;
        public eCommerce oeComm = null;
        /// <summary>
        /// URL is the base of every request, Usuario and Senha feed GetToken, Token goes into the
        /// Authorization header, and Cadastrar, Preco and Estoque decide whether Executar uploads
        /// products.
        /// </summary>
        public eCommerce.eCommerceAtivos oDadoseCommerce = null;
        /// <summary>
        /// Last error text, written by Comunicar, IniciarWC and Executar.
        /// </summary>
        public string _sMensagem = "";
        public Data _oData = new Data();
        //API METHODS

        public enum enumWEBFARMAS_Funcoes
        {
            [Description("Enviar Produtos")]
            EnviarProdutos,
            [Description("Meu Token")]
            GetToken,
        }

        /// <summary>
        /// Pairs with enumWEBFARMAS_Funcoes by member name. Each Description is the HTTP verb, one
        /// space, then the path relative to URL; the placeholders in GetToken's path are filled by
        /// Comunicar.
        /// </summary>
        public enum enumWEBFARMAS_Metodos
        {
            [Description("POST advertiser/syncProducts")]
            EnviarProdutos,
            [Description("GET user/syncToken?email={usuario}&password={senhausuario}")]
            GetToken,
        }

        //Funcoes de Acesso API
        public clsWEBFARMAS()
        {
            oJSONAux = new clsXMLJSonClass();
        }

        /// <summary>
        /// HTTP error statuses come back in the returned object as code, status text and body
        /// rather than as exceptions; only other failures are rethrown.
        /// </summary>
        public JSON.RetornoHTTP.Rootobject Comunicar(enumWEBFARMAS_Funcoes enumFuncao, string sDadosEnvio)
        {
            HttpWebResponse _APIResp;
            StreamReader reader;
            Classes.JSON.RetornoHTTP.Rootobject oRetHttp = new Classes.JSON.RetornoHTTP.Rootobject();

            string sURL;
            string sLink = "";
            string sMetodo = "";
            string sAction = "";

            byte[] data;

            oRetHttp.RetornoCodigo = -1;
            oRetHttp.RetornoMensagem = "Iniciando Comunicacao com Servidor";
            oRetHttp.APIRestResult = "";

            try
            {
                // This is a process-wide setting: requests stop sending an Expect: 100-continue
                // header and do not wait for an interim reply before a body.
                ServicePointManager.Expect100Continue = false;

                sURL = this.oDadoseCommerce.URL;
                // Maps by name, e.g. enumFuncao GetToken picks enumWEBFARMAS_Metodos.GetToken,
                // whose Description becomes sLink.
                sLink = clsEnum.ToDescriptionFromEnum(clsEnum.ToEnumFromString<enumWEBFARMAS_Metodos>(enumFuncao.ToString()));

                // The description is cut at spaces: part 1 is the verb and part 2 the path. For
                // EnviarProdutos this gives "POST" and "advertiser/syncProducts".
                sMetodo = objSTR.RetString(sLink, " ", 1).Trim();
                sAction = objSTR.RetString(sLink, " ", 2).Trim();

                if (enumFuncao == enumWEBFARMAS_Funcoes.GetToken)
                {
                    // Escaping keeps characters such as @ or & in the email or password from
                    // breaking the query string; a null value becomes empty.
                    sAction = sAction.Replace("{usuario}", Uri.EscapeDataString(this.oDadoseCommerce.Usuario ?? ""));
                    sAction = sAction.Replace("{senhausuario}", Uri.EscapeDataString(this.oDadoseCommerce.Senha ?? ""));
                    sDadosEnvio = ""; //Nao passa body
                }
                else
                {
                    // For every other function the caller's text is appended to the path, so it
                    // must be a path or query suffix; nothing is sent as a body.
                    sAction += sDadosEnvio;
                    sDadosEnvio = ""; //La no Action esta o KeyAcess
                }

                // Relative resolution keeps the last segment of URL only when URL ends with a
                // slash; without it, that segment is replaced by sAction.
                _apiWEBFARMAS = (HttpWebRequest)WebRequest.Create(new Uri(new Uri(sURL), sAction));

                // A new container per request, so no cookies carry over between calls.
                _apiWEBFARMAS.CookieContainer = new CookieContainer();
                _apiWEBFARMAS.Method = sMetodo;
                _apiWEBFARMAS.Accept = "application/json";
                _apiWEBFARMAS.ContentType = "application/json";

                if (!(string.IsNullOrEmpty(this.oDadoseCommerce.Token)))
                {
                    // The token is added exactly as stored, with no scheme prefix.
                    _apiWEBFARMAS.Headers.Add(HttpRequestHeader.Authorization, this.oDadoseCommerce.Token);
                }

                // Both functions clear sDadosEnvio above, so a body is written only by a function
                // that leaves it set. ContentLength has to be set before the request stream is
                // opened.
                if (!(string.IsNullOrEmpty(sDadosEnvio)))
                {
                    data = Encoding.UTF8.GetBytes(sDadosEnvio);
                    _apiWEBFARMAS.ContentLength = data.Length;
                    Stream stream = _apiWEBFARMAS.GetRequestStream();
                    stream.Write(data, 0, data.Length);
                    stream.Close();
                }

                // GetResponse throws WebException for 4xx and 5xx statuses, which sends control to
                // the first catch.
                _APIResp = (HttpWebResponse)_apiWEBFARMAS.GetResponse();
                reader = new StreamReader(_APIResp.GetResponseStream());

                oRetHttp.RetornoCodigo = (int)_APIResp.StatusCode;
                oRetHttp.RetornoMensagem = _APIResp.StatusDescription;

                oRetHttp.APIRestResult = reader.ReadToEnd();
                reader.Close();
                _APIResp.Close();
                // A null body, an empty one or the literal text null all become "", so callers
                // test a single empty value.
                oRetHttp.APIRestResult = ((oRetHttp.APIRestResult != null) && (oRetHttp.APIRestResult != string.Empty) && (oRetHttp.APIRestResult != "null")) ? oRetHttp.APIRestResult : "";

                return oRetHttp;
            }
            catch (WebException ex)
            {
                reader = null;
                _APIResp = null;

                // ex.Response is null when no HTTP reply arrived, as on a failed name lookup or a
                // timeout; the method then reports code 204 with "Sem Reposta".
                _APIResp = (HttpWebResponse)ex.Response;

                if (_APIResp != null)
                {
                    oRetHttp.RetornoCodigo = (int)_APIResp.StatusCode;
                    oRetHttp.RetornoMensagem = _APIResp.StatusDescription;

                    reader = new StreamReader(_APIResp.GetResponseStream());
                }

                if (reader != null)
                {
                    oRetHttp.APIRestResult = reader.ReadToEnd();
                    reader.Close();
                    _APIResp.Close();
                }
                else
                {
                    oRetHttp.RetornoCodigo = 204;
                    oRetHttp.RetornoMensagem = "Sem Reposta";
                    oRetHttp.APIRestResult = "";
                }
                
                return oRetHttp;
            }
            catch (Exception ex)
            {
                // Any other exception, such as a malformed URL or a null oDadoseCommerce, is
                // logged and shown, then rethrown with the RA-Comunicar prefix.
                oRetHttp.RetornoCodigo = 999999;
                oRetHttp.RetornoMensagem = ex.Message;

                this._sMensagem = "Comunicar: \n" + oRetHttp.RetornoMensagem;

                eCommerce._sbLog.AppendLine(System.DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsWEBFARMAS.Comunicar");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("WEBFARMAS\n" + oRetHttp.RetornoMensagem, true);


                throw new Exception("RA-Comunicar - \n" + ex.Message);
            }
        }

        /// <summary>
        /// Fetches a session token into oDadoseCommerce.Token and returns true only when a
        /// non-empty token was stored. Any exception is logged, shown and rethrown.
        /// </summary>
        bool GetToken()
        {
            bool bRetorno = false;
            try
            {
                // Clearing first means any failed attempt leaves Token empty, so Comunicar then
                // sends no Authorization header.
                this.oDadoseCommerce.Token = "";

                var oRet = new Classes.JSON.RetornoHTTP.Rootobject();
                var oJson = new Classes.JSON.WEBFARMAS_GetToken_Retorno.Rootobject();

                oRet = this.Comunicar(enumWEBFARMAS_Funcoes.GetToken, "");

                if ((oRet != null) && (oRet.RetornoCodigo == 200))
                {
                    oJson = oJSONAux.GerarJSonToClass<Classes.JSON.WEBFARMAS_GetToken_Retorno.Rootobject>(oRet.APIRestResult);

                    // Both the HTTP status and the code inside the JSON meta block must be 200; a
                    // missing token becomes "".
                    if ((oJson != null) && (oJson.meta.code == 200))
                    {
                        this.oDadoseCommerce.Token = oJson.response.token == null ? "" : oJson.response.token;
                    }

                    bRetorno = (((bRetorno = !string.IsNullOrEmpty(this.oDadoseCommerce.Token)) == true));
                }
            }
            catch (Exception ex)
            {
                bRetorno = false;

                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("WEBFARMAS\n(GetToken)\n" + ex.Message, true);

                throw new Exception("WEBFARMAS\n(GetToken)\n" + ex.Message);
            }

            return bRetorno;
        }

        //Funcoes WebClient
        public bool IniciarWC(IWin32Window wTela, Auxiliar.TipoConexao tpConexao = Auxiliar.TipoConexao.Remota)
        {
            bool bRetorno = false;

            try
            {
                // Only reads the request field and returns true. The catch resets the field, logs,
                // shows and rethrows.
                var x = _apiWEBFARMAS;

                bRetorno = true;
            }
            catch (Exception ex)
            {
                ReiniciarWC();

                eCommerce._sbLog.AppendLine(System.DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsWEBFARMAS.IniciarWC");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);

                this._sMensagem = "IniciarWC: \n" + ex.Message;
                oeComm.onDisplayMessage("WEBFARMAS\n" + ex.Message, true);

                throw new Exception("WC-IniciarWC - \n" + ex.Message);
            }

            return bRetorno;
        }

        public void ReiniciarWC()
        {
            // Drops the last request; Executar calls this in its finally block after every run.
            _apiWEBFARMAS = null;
        }

        public async Task<Classes.JSON.WEBFARMAS_EnviarProdutos_Retorno.Rootobject> UploadFile(string filePath)
        {
            Classes.JSON.WEBFARMAS_EnviarProdutos_Retorno.Rootobject oResult = null;

            string sURL;
            string sLink = "";
            string sMetodo = "";
            string sAction = "";

            try
            {
                await new SynchronizationContextRemover();

                sURL = this.oDadoseCommerce.URL;
                // Only the path part of the EnviarProdutos description is used; the request is
                // always a POST sent by PostAsync.
                sLink = clsEnum.ToDescriptionFromEnum(clsEnum.ToEnumFromString<enumWEBFARMAS_Metodos>(enumWEBFARMAS_Funcoes.EnviarProdutos.ToString()));

                sMetodo = objSTR.RetString(sLink, " ", 1).Trim();
                sAction = objSTR.RetString(sLink, " ", 2).Trim();

                using (var form = new MultipartFormDataContent())
                using (HttpClient client = new HttpClient())
                {
                    // The whole file is read into memory; a missing file throws and ends in the
                    // catch below.
                    var fileContent = new ByteArrayContent(File.ReadAllBytes(filePath));

                    // Here the token is prefixed with Basic, while Comunicar sends it as stored.
                    client.DefaultRequestHeaders.Add("Authorization", string.Format("Basic {0}", this.oDadoseCommerce.Token));

                    fileContent.Headers.ContentType = MediaTypeHeaderValue.Parse("multipart/form-data");
                    // The form part is named file and carries just the file name, e.g.
                    // webfarmas-produtos.txt.
                    form.Add(fileContent, "file", Path.GetFileName(filePath));

                    // URL and path are joined as plain text, so URL needs a trailing slash; no Uri
                    // resolution applies here as it does in Comunicar.
                    using (var response = await client.PostAsync(string.Format("{0}{1}", sURL, sAction), form))
                    {
                        // Throws for any status outside 2xx, so a rejected upload reaches the
                        // catch instead of being parsed.
                        response.EnsureSuccessStatusCode();

                        string strJson = await response.Content.ReadAsStringAsync();

                        oResult = oJSONAux.GerarJSonToClass<Classes.JSON.WEBFARMAS_EnviarProdutos_Retorno.Rootobject>(strJson);
                    }
                }

                return oResult;
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(System.DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsWEBFARMAS.Comunicar");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);

                // HTTP errors, read failures and JSON parse errors all end here and are rethrown
                // with the RA-UploadFile prefix.
                throw new Exception("RA-UploadFile - \n" + ex.Message);
            }
        }

        public bool ValidateServerCertificate(
        object sender,
        System.Security.Cryptography.X509Certificates.X509Certificate certificate,
        System.Security.Cryptography.X509Certificates.X509Chain chain,
        System.Net.Security.SslPolicyErrors sslPolicyErrors)
        {
            // Accepts a server certificate only when the platform reported no policy errors.
            return sslPolicyErrors == System.Net.Security.SslPolicyErrors.None;
        }

        //Funcoes
        public string GerKeyWord(string sLink)
        {
            // Builds a comma-separated keyword list. For example, "Dipirona 500mg, 10 comp." keeps
            // letters, digits and the comma, and turns the dot into a space. Commas are then
            // removed and the text is split at spaces, giving "Dipirona,500mg,comp"; "10" is
            // dropped as too short.
            StringBuilder sbLink = new StringBuilder();
            string s1 = "";
            string[] a;
            string s2;

            sLink = sLink.Trim();

            foreach (char c in sLink)
            {
                // char.IsLetterOrDigit already covers the ASCII tests and also keeps accented
                // letters. Brackets, spaces, commas and percent signs are kept too.
                if ((c >= '0' && c <= '9') || ((c >= 'A' && c <= 'Z') || (c >= 'a' && c <= 'z')) || ((char.IsLetterOrDigit(c) || (new char[] { '(', ')', ' ', ',', '%' }).Contains(c))))
                {
                    sbLink.Append(c);
                }
                else if ((new char[] { '.', '\\', '/', '&', '@', '-' }).Contains(c))
                {
                    sbLink.Append(' ');
                }
            }

            if (sbLink.ToString() != string.Empty)
            {
                s2 = sbLink.ToString();
            }
            else
            {
                // If every character was dropped, the trimmed input is used unchanged.
                s2 = sLink;
            }

            s2 = s2.Replace(",", "");

            a = s2.Split(new char[] { ' ' });
            s2 = "";
            for (int c = 0; c <= a.Count() - 1; c++)
            {
                s1 = a[c].Trim();

                // Empty pieces from repeated spaces and words under three characters never reach
                // the list.
                if (s1 != string.Empty && s1.Length >= 3)
                {
                    s2 += ((s2 != string.Empty) ? "," : "") + s1;
                }
            }

            return s2.Trim();
        }

        public string GerLinkId(string sLink)
        {
            // Builds a hyphenated link id. For example, "Vitamina C-500 (60)" becomes "Vitamina
            // C-500  60 ", then "-" is doubled and spaces become "-", giving
            // "Vitamina-C--500--60-". The final Trim does not remove the trailing hyphen.
            StringBuilder sbLink = new StringBuilder();

            sLink = objSTR.SemAcento(sLink).Trim();

            foreach (char c in sLink)
            {
                // After SemAcento only ASCII letters, digits, space (32) and hyphen (45) are kept;
                // listed punctuation turns into a space, and anything else is dropped.
                if ((c >= '0' && c <= '9') || ((c >= 'A' && c <= 'Z') || (c >= 'a' && c <= 'z')) ||  (c == 32) || (c == 45))
                {
                    sbLink.Append(c);
                }
                else if ((new char[] { '%', ',', '.', '\\', '/', '&', '@', '(', ')', '+' }).Contains(c))
                {
                    sbLink.Append(' ');
                }
            }

            string s2;
            if (sbLink.ToString() != string.Empty)
            {
                s2 = sbLink.ToString();
            }
            else
            {
                s2 = sLink;
            }

            // Doubling existing hyphens first keeps them distinguishable from the single hyphens
            // that replace spaces.
            s2 = s2.Replace("-", "--").Replace(" ", "-");

            return s2.Trim();
        }

        private string GetInvoiceNumberOrKey(string sFuncao, DataRow oVenda)
        {
            // Checks fields in a fixed order: key_eletronica, then key_acesso, then coo, then
            // falls back to nro_orcamento. With sFuncao "N" it returns the key, coo or
            // nro_orcamento found. With any other value it returns nro_nota or nro_controle, or
            // null in the last two cases.
            string sInvoiceNumberOrKey = null;
            
            // Only key_eletronica is trimmed before the emptiness test. A key_acesso holding just
            // spaces counts as present and yields "" or nro_controle.
            if (oVenda["key_eletronica"] != DBNull.Value && oVenda["key_eletronica"].ToString().Trim() != string.Empty)
            {
                if(sFuncao == "N")
                {
                    sInvoiceNumberOrKey = oVenda["key_eletronica"].ToString().Trim();
                }
                else
                {
                    sInvoiceNumberOrKey = oVenda["nro_nota"].ToString().Trim();
                }
            }
            else if (oVenda["key_acesso"] != DBNull.Value && oVenda["key_acesso"].ToString() != string.Empty)
            {
                if (sFuncao == "N")
                {
                    sInvoiceNumberOrKey = oVenda["key_acesso"].ToString().Trim();
                }
                else
                {
                    sInvoiceNumberOrKey = oVenda["nro_controle"].ToString().Trim();
                }
            }
            else if (oVenda["coo"] != DBNull.Value && oVenda["coo"].ToString() != string.Empty)
            {
                if (sFuncao == "N")
                {
                    sInvoiceNumberOrKey = oVenda["coo"].ToString().Trim();
                }
            }
            else
            {
                if (sFuncao == "N")
                {
                    sInvoiceNumberOrKey = oVenda["nro_orcamento"].ToString().Trim();
                }
            }

            return sInvoiceNumberOrKey;
        }

        /// <summary>
        /// This is async void, so Executar does not wait for it: an error is logged and shown, not
        /// thrown, as no caller could catch it, and the finally block in Executar can run while the
        /// upload is still in progress.
        /// </summary>
        private async void Subir_DadosProdutos()
        {
            try
            {

                DataTable dtDados = null;
                Exception sErro = null;

                // Loads the store's products with their promotion data, filtered by the store code
                // and the company's billing date.
                clsPublicas._oComandoLocal.CommandText = ClassComando.SelectProdutosPromocao();
                clsPublicas._oComandoLocal.Parameters.Clear();
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja);
                clsPublicas._oComandoLocal.Parameters.AddWithValue("@DTFATAT", Publicas.drEmpresa["DTA_FATURAMENTO"]);

                eCommerce._sbLog.AppendLine(System.DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tProdutos_x_Promocao");
                eCommerce._sbLog.AppendLine(" \t\t\tLOJA    : " + Almevik.ProPublicas.sCodLoja);
                eCommerce._sbLog.AppendLine(" \t\t\tDT_FATAT: " + Publicas.drEmpresa["DTA_FATURAMENTO"].ToString());

                // A false result from GenericReadSql shows "Nao Localizados" instead of building
                // the file.
                if (clsPublicas._oAdoLocal.GenericReadSql(ref dtDados, clsPublicas._oComandoLocal, "TB_PROMOCAO", ref sErro, true) == true)
                {
                    //Criar arquivo TXT
                    List<string> arqText = new List<string>();
                    decimal rForEstq;

                    for (int c = 0; c <= dtDados.Rows.Count - 1; c++)
                    {
                        // Both flags are checked per row, so a stop or suspend request halts the
                        // loop between products.
                        if (eCommerce.bTerminar || eCommerce.bSuspend) break;

                        oeComm.onDisplayMessage("WEBFARMAS-Produto " + (c + 1).ToString() + " / " + dtDados.Rows.Count.ToString() + "\n" + dtDados.Rows[c]["DSC_PRODUTO"],false);

                        //Para Cadastro e Estoque
                        if (this.oDadoseCommerce.Cadastrar)
                        {
                            // Convert.ToInt32 rounds to the nearest integer, with halves going to
                            // the even number: a stock of 2.5 becomes 2. Zero or negative stock is
                            // written as an empty field.
                            rForEstq = Convert.ToInt32(dtDados.Rows[c]["qta_estoque"]);
                            // Each line is code|description|stock|sale price|promotion price, e.g.
                            // "123|DIPIRONA||12.50|9.90". Any comma in the formatted prices
                            // becomes a dot.
                            arqText.Add(dtDados.Rows[c]["cod_produto"].ToString() + "|" +
                                dtDados.Rows[c]["dsc_produto"].ToString() + "|" +
                                ((rForEstq > 0) ? rForEstq.ToString() : "") + "|" +
                                objAUX.FormatDec(dtDados.Rows[c]["valor_venda"].ToString(), 2, true).Replace(",", ".") + "|" +
                                objAUX.FormatDec(dtDados.Rows[c]["valor_promocao"].ToString(), 2, true).Replace(",", "."));
                        }
                    }

                    // Nothing is written or sent when stopped, when suspended or when no row
                    // produced a line, which happens whenever Cadastrar is false.
                    if (eCommerce.bTerminar || eCommerce.bSuspend || arqText == null || arqText.Count <= 0) return;

                    oeComm.onDisplayMessage("WEBFARMAS-Enviando Produtos", false);

                    //Necessario para display mensagem
                    Thread.Sleep(100);
                    // Pumps pending window messages so the status text is painted before the file
                    // write and upload.
                    Application.DoEvents();

                    //Escreve arquivo real
                    System.IO.File.WriteAllLines("webfarmas-produtos.txt", arqText);
                    //Envia Arquivo Real para API = webfarmas-produtos.txt
                    Classes.JSON.WEBFARMAS_EnviarProdutos_Retorno.Rootobject oPost = await UploadFile("webfarmas-produtos.txt");

                    // The response body's own meta code decides success here; a code other than
                    // 200 ends the method with no further message.
                    if ( (oPost != null) && (oPost.meta.code != 200) ) return;

                }
                else
                {
                    oeComm.onDisplayMessage("WEBFARMAS: Produtos_x_Promocao: Nao Localizados", true);
                    eCommerce._sbLog.AppendLine(System.DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tProdutos_x_Promocao: Nao Localizados");
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(System.DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tWEBFARMAS (Subir_DadosProdutos)");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);

                oeComm.onDisplayMessage("WEBFARMAS\n(Subir_DadosProdutos)\n" + ex.Message, true);
            }
        }

        private void VerificarRetornoAPI(Classes.JSON.RetornoHTTP.Rootobject oRet)
        {
            // Tries the extended error shape first and falls back to the simple one when parsing
            // yields null or no error member. Parse failures are logged and shown, not thrown.
            object oMensagens = null;

            if (oRet == null) return;
            try
            {
                if (oRet.APIRestResult != string.Empty)
                {
                    oMensagens = oJSONAux.GerarJSonToClass<Classes.JSON.Error_Msg_Ex_Retorno.Rootobject>(oRet.APIRestResult);
                    if ((oMensagens == null) || ((oMensagens as Classes.JSON.Error_Msg_Ex_Retorno.Rootobject).error == null))
                    {
                        oMensagens = oJSONAux.GerarJSonToClass<Classes.JSON.Error_Msg_Retorno.Rootobject>(oRet.APIRestResult);
                    }
                }
            }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("WEBFARMAS\n(VerificarRetornoAPI)\n" + ex.Message, true);
            }
        }

       //Configuracoes
       public static void DadosConfiguracao(IWin32Window wTela, eCommerce.eCommerceAtivos oAtivos, Auxiliar.TipoConexao tpConexao, string sGravarLer)
        {
            try
            {
                string sCodigoeCommerce = "";
                string sDescEcommerce = "";

                // The numeric value of the WEBFarmas entry, as text, is the key under which the
                // settings are stored.
                sCodigoeCommerce = ((int)Publicas.enumeCommerce.WEBFarmas).ToString();
                sDescEcommerce = Publicas.EnumDescription(Publicas.enumeCommerce.WEBFarmas);

              // Each value is passed by ref, so the same call reads it into oAtivos or writes it
              // out, depending on sGravarLer; ApiRestWEBFARMAS passes "R".
              ProPublicas.Configuracao(wTela, sCodigoeCommerce, "URL", ref oAtivos.URL, ProPublicas.ConfiguracaoEnum.Senha, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
              ProPublicas.Configuracao(wTela, sCodigoeCommerce, "Usuario", ref oAtivos.Usuario, ProPublicas.ConfiguracaoEnum.Senha, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
              ProPublicas.Configuracao(wTela, sCodigoeCommerce, "Senha", ref oAtivos.Senha, ProPublicas.ConfiguracaoEnum.Senha, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);

              // The flag is stored as "S" or "N" and converted back after the call, so any stored
              // value other than "S" reads as false.
              string sCadastrar = oAtivos.Cadastrar == true ? "S" : "N";
              ProPublicas.Configuracao(wTela, sCodigoeCommerce, "Cadastrar", ref sCadastrar, ProPublicas.ConfiguracaoEnum.Senha, string.Empty, ProPublicas.sCodLoja, tpConexao, sGravarLer);
              oAtivos.Cadastrar = sCadastrar == "S" ? true : false; ;

             eCommerce._sbLog.AppendLine(System.DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss"));
             eCommerce._sbLog.AppendLine(" \t\t\tURL       : " + oAtivos.URL);
             eCommerce._sbLog.AppendLine(" \t\t\tUSUARIO   : " + oAtivos.Usuario);
             // The password is masked in the log, while URL and user are written in full.
             eCommerce._sbLog.AppendLine(" \t\t\tSENHA     : " + (string.IsNullOrEmpty(oAtivos.Senha) ? "" : "********"));
          }
            catch (Exception ex)
            {
                eCommerce._sbLog.AppendLine(System.DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsWEBFARMAS.DadosConfiguracao");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);

                throw new Exception("clsWEBFARMAS.DadosConfiguracao: " + ex.Message);
            }
        }

        public static void DefaultDadosConfiguracao(eCommerce.eCommerceAtivos oAtivos)
        {
            // Defaults turn on only product registration (Cadastrar); price, stock, sales and
            // shipping sync start off.
            oAtivos.URL = "https://backend.webfarmas.com/";
            oAtivos.Usuario = "";
            oAtivos.Senha = "";
            oAtivos.Token = "";
            oAtivos.Cadastrar = true;

            oAtivos.Preco = false;
            oAtivos.Estoque = false;

            oAtivos.Venda = false;
            oAtivos.Correio = false;
            oAtivos.oDadosCorreio = null;

            // When either file exists two directories above the working directory, user and
            // password get fixed values instead of empty ones.
            if ((File.Exists(@"..\..\FormEvteVik.vb")) || (File.Exists(@"..\..\Form1.cs")))
            {
                oAtivos.Usuario = "usuarioteste@demo.example";
                oAtivos.Senha = "SENHA_DEMO";
            }
        }

        //Funcao Executar
        //"A" -> Ambas as integracoes
        //"U" -> Upload de Dados
        //"D" -> Download dos Dados
        public void Executar(string psIntegracao)
        {
            // Steps run in order: connect the local database, require a store code, get a token,
            // then upload and/or download as psIntegracao asks. Any value other than "U", "D" or
            // "A" does nothing after the token.
            try
            {
                if (clsPublicas.ConectarBaseDadosLocal(this.oeComm))
                {
                    // An empty store code ends the run before any network call.
                    if (Almevik.ProPublicas.sCodLoja == string.Empty)
                    {
                        oeComm.onDisplayMessage("WEBFARMAS\n(Executar)\nVendedor Padrao nao Cadastrado", true);
                        return;
                    }

                    //Inicia Comunicacao Web
                    if (GetToken())
                    {
                        //Integrao de Dados para Upload
                        if (psIntegracao == "U" || psIntegracao == "A")
                        {
                            //Verificar Produtos
                            if ((this.oDadoseCommerce.Cadastrar || this.oDadoseCommerce.Preco || this.oDadoseCommerce.Estoque) && (eCommerce.bTerminar == false) && (eCommerce.bSuspend == false))
                            {
                                Subir_DadosProdutos();
                            }
                        }
                        if (psIntegracao == "D" || psIntegracao == "A")
                        {
                            // For download this run only opens the cloud database connection.
                            clsPublicas.ConectarBaseDadosNuvem(oeComm);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                _sMensagem = "Executar: \n" + ex.Message;
                eCommerce._sbLog.AppendLine(System.DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsWEBFARMAS.Executar");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("WEBFARMAS\n" + ex.Message, true);
            }
            finally
            {
                // Runs on success, failure or early return, closing both database connections and
                // clearing the request.
                clsPublicas.DesconectarBaseDadosLocal();
                clsPublicas.DesconectarBaseDadosNuvem();
                ReiniciarWC();
            }
        }
    }
}
