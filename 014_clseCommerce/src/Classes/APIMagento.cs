/*
 * Calls the shop's REST API over HttpWebRequest and hands back a HttpWebResposta for each call.
 * Each public method reads the Description of an enumAPIMagento_Metodos value and uses its first
 * part as the HTTP method and its second as the path. CreateRequest then builds a request into the
 * shared apiMagento field, and an Execute overload sends it, so those two must run in that order
 * on the same instance. Execute records HTTP and transport failures in ContentError instead of
 * throwing, and the public methods rethrow any non-blank ContentError as an Exception. GetToken
 * has to succeed first, because the other calls send its stored token as a bearer header.
 */
using System;
using Auxiliares;
using System.Net;
using static clseCommerce.eCommerce;
using System.ComponentModel;
using clseCommerce.Classes.JSON.Magento;
using System.IO;

namespace clseCommerce.Classes
{
    class APIMagento
    {

        /// <summary>
        /// Holds the request built by the latest CreateRequest; both Execute overloads read it, and
        /// every public call replaces it.
        /// </summary>
        HttpWebRequest apiMagento;
        /// <summary>
        /// Supplies the base URL for every request and the user and password that GetToken posts.
        /// </summary>
        eCommerceAtivos oDadoseCommerce;
        clsXMLJSonClass oJSON;

        /// <summary>
        /// Starts empty and is cleared at the start of GetToken, so a failed GetToken leaves calls
        /// sending "Bearer " with no token.
        /// </summary>
        public string token { get; private set; }

        public APIMagento(eCommerceAtivos poDadoseCommerce)
        {
            oJSON = new clsXMLJSonClass();
            apiMagento = null;
            oDadoseCommerce = poDadoseCommerce;
            token = "";
        }

        /// <summary>
        /// Generic call for any enum entry. For example, GetPedidos with parameters "5" gives
        /// method GET and endpoint "rest/V1/orders/5"; null parameters give "rest/V1/orders/". A
        /// non-empty body is written as the request content, while an empty or null body sends
        /// none. Any response without ContentError is returned whatever its status; an error
        /// response becomes an exception.
        /// </summary>
        public HttpWebResposta ExecutarMetodo(enumAPIMagento_Metodos emetodo, string parameters, string body)
        {
            HttpWebResposta oRetorno = null;

            try
            {
                parameters = (parameters ?? "");
                body = (body ?? "");

                string Metodo = Auxiliares.clsEnum.ToDescriptionFromEnum(emetodo);

                string HttpMethod = Publicas.objSTR.RetString(Metodo, " ", 1).Trim();
                // The path is resolved against the shop URL with Uri(Uri, string). A relative path
                // replaces the last segment of the base unless the base ends in "/".
                string Endpoint = Publicas.objSTR.RetString(Metodo, " ", 2).Trim() + "/" + parameters;

                apiMagento = CreateRequest(oDadoseCommerce.URL, Endpoint, HttpMethod, token);

                if (apiMagento != null)
                {
                    // An empty body picks the overload that never opens the request stream, which
                    // a GET needs.
                    HttpWebResposta oHttpWebResposta = (body != "") ? Execute(body) : Execute();

                    if (oHttpWebResposta != null)
                    {
                        oRetorno = oHttpWebResposta;

                        if (oHttpWebResposta.StatusCode == HttpStatusCode.OK)
                            oRetorno = oHttpWebResposta;

                        // ContentError is filled only on failure paths, so this turns a failed
                        // call into an exception carrying the server's message, its raw body or
                        // the transport error text.
                        if ((oHttpWebResposta.ContentError ?? "").Trim() != "")
                            throw new Exception(oHttpWebResposta.ContentError);
                    }
                }
            }
            catch (System.Exception)
            {
                oRetorno = null;
                throw;
            }

            return oRetorno;
        }

        /// <summary>
        /// Same flow as ExecutarMetodo for GetProduto with no body. The SKU goes into the path
        /// unescaped: "ABC" gives "rest/V1/products/ABC", and a null SKU gives "rest/V1/products/".
        /// </summary>
        public HttpWebResposta GetProdcutBySku(string parameters)
        {
            HttpWebResposta oRetorno = null;

            try
            {
                string Metodo = Auxiliares.clsEnum.ToDescriptionFromEnum(enumAPIMagento_Metodos.GetProduto);

                string HttpMethod = Publicas.objSTR.RetString(Metodo, " ", 1).Trim();
                string Endpoint = Publicas.objSTR.RetString(Metodo, " ", 2).Trim() + "/" + parameters;

                apiMagento = CreateRequest(oDadoseCommerce.URL, Endpoint, HttpMethod, token);

                if (apiMagento != null)
                {
                    HttpWebResposta oHttpWebResposta = Execute();

                    if (oHttpWebResposta != null)
                    {
                        oRetorno = oHttpWebResposta;

                        if (oHttpWebResposta.StatusCode == HttpStatusCode.OK)
                            oRetorno = oHttpWebResposta;

                        if ((oHttpWebResposta.ContentError ?? "").Trim() != "")
                            throw new Exception(oHttpWebResposta.ContentError);
                    }
                }
            }
            catch (System.Exception)
            {
                oRetorno = null;
                throw;
            }

            return oRetorno;
        }

        /// <summary>
        /// Posts the configured user and password as JSON to the token endpoint without an
        /// Authorization header, using the three-argument CreateRequest. On status 200 the body
        /// becomes the token used by the other calls.
        /// </summary>
        public HttpWebResposta GetToken()
        {
            HttpWebResposta oRetorno = null;
            token = "";
            try
            {
                CredentialsToken oCredenTokn = new CredentialsToken();

                oCredenTokn.username = oDadoseCommerce.Usuario;
                oCredenTokn.password = oDadoseCommerce.Senha;

                string body = oJSON.GerarClassToJSON<CredentialsToken>(oCredenTokn);
                string Metodo = Auxiliares.clsEnum.ToDescriptionFromEnum(enumAPIMagento_Metodos.GetToken);
                string HttpMethod = Publicas.objSTR.RetString(Metodo, " ", 1).Trim();
                string Endpoint = Publicas.objSTR.RetString(Metodo, " ", 2).Trim();

                apiMagento = CreateRequest(oDadoseCommerce.URL, Endpoint, HttpMethod);

                if (apiMagento != null)
                {
                    HttpWebResposta oHttpWebResposta = Execute(body);

                    if (oHttpWebResposta != null)
                    {
                        oRetorno = oHttpWebResposta;

                        if (oHttpWebResposta.StatusCode == HttpStatusCode.OK)
                        {
                            oRetorno = oHttpWebResposta;
                            // The body is a JSON string literal, so stripping the quotes leaves
                            // the raw token: "\"abc123\"" becomes abc123.
                            token = oHttpWebResposta.Content.Replace("\"","");
                        }

                        if ((oHttpWebResposta.ContentError ?? "").Trim() != "")
                            throw new Exception(oHttpWebResposta.ContentError);
                    }
                }
            }
            catch (System.Exception)
            {
                oRetorno = null;
                throw;
            }

            return oRetorno;
        }

        /// <summary>
        /// Sends a PUT to "rest/V1/products/{sku}" with the product as body. A null product or a
        /// blank SKU throws before any request is built.
        /// </summary>
        public HttpWebResposta UpdateProdcutBySku(MagentoProdutos oMagentoProdutos)
        {
            HttpWebResposta oRetorno = null;

            try
            {
                if (oMagentoProdutos == null || (oMagentoProdutos.sku ?? "").Trim() == "")
                    throw new Exception("Produto ou EAN não informado !");

                string Metodo = Auxiliares.clsEnum.ToDescriptionFromEnum(enumAPIMagento_Metodos.UpdateProduto);

                string HttpMethod = Publicas.objSTR.RetString(Metodo, " ", 1).Trim();
                string Endpoint = Publicas.objSTR.RetString(Metodo, " ", 2).Trim() + "/" + oMagentoProdutos.sku;
                
                apiMagento = CreateRequest(oDadoseCommerce.URL, Endpoint, HttpMethod, token);

                if (apiMagento != null)
                {
                    // The product is sent as the JSON body of the PUT, under "product" as the update
                    // call takes it.
                    string body = oJSON.GerarClassToJSON(new { product = oMagentoProdutos });
                    HttpWebResposta oHttpWebResposta = Execute(body);

                    oRetorno = oHttpWebResposta;

                    if (oHttpWebResposta != null)
                    {
                        if (oHttpWebResposta.StatusCode == HttpStatusCode.OK)
                            oRetorno = oHttpWebResposta;

                        if ((oHttpWebResposta.ContentError ?? "").Trim() != "")
                            throw new Exception(oHttpWebResposta.ContentError);
                    }
                }
            }
            catch (System.Exception)
            {
                oRetorno = null;
                throw;
            }

            return oRetorno;
        }

        /// <summary>
        /// Used only by GetToken, which has no token to send yet.
        /// </summary>
        private HttpWebRequest CreateRequest(string url, string endpoint, string method)
        {
            // SecurityProtocol is process-wide, so each call sets TLS 1.2 for every later
            // connection in the application, not just this request.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            // new Uri(url) throws when the shop URL is not absolute; the public methods pass that
            // exception on to their caller.
            HttpWebRequest Api = (HttpWebRequest)WebRequest.Create(new Uri(new Uri(url), endpoint));
            
            // A fresh CookieContainer per request means no cookies carry over from one call to the
            // next.
            Api.CookieContainer = new CookieContainer();
            Api.Method = method;
            Api.ContentType = "application/json";
            
            return Api;
        }

        private HttpWebRequest CreateRequest(string url, string endpoint, string method, string token)
        {
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            HttpWebRequest Api = (HttpWebRequest)WebRequest.Create(new Uri(new Uri(url), endpoint));

            Api.CookieContainer = new CookieContainer();
            Api.Method = method;
            Api.ContentType = "application/json";
            // With an empty token the header is "Bearer " with nothing after it, and the server
            // answers with an error that surfaces as ContentError.
            Api.Headers.Add("Authorization", "Bearer " + token);

            return Api;
        }

        /// <summary>
        /// Sends the body and reads the response into a HttpWebResposta, turning failures into one
        /// as well.
        /// </summary>
        private HttpWebResposta Execute(string body)
        {
            HttpWebResposta oRetorno = null;
            
            try
            {
                // ContentLength must be the UTF-8 byte count, not the string length: {"a":"é"} is
                // 9 characters but 10 bytes. It has to be set before GetRequestStream is called.
                byte[] byteData =System.Text.Encoding.UTF8.GetBytes(body);
                apiMagento.ContentLength = byteData.Length;

                using (var postStream = apiMagento.GetRequestStream())
                {
                    postStream.Write(byteData, 0, byteData.Length);
                }

                // GetResponse throws WebException for error statuses such as 404 or 500, so those
                // are handled in the catch below rather than here.
                using (HttpWebResponse Api = (HttpWebResponse)apiMagento.GetResponse())
                {                    
                    oRetorno = new HttpWebResposta();
                    oRetorno.StatusCode = Api.StatusCode;
                    oRetorno.StatusDescription = Api.StatusDescription;

                    using (var streamReader = new StreamReader(Api.GetResponseStream()))
                    {
                        oRetorno.Content = streamReader.ReadToEnd();                        
                    }
                }
            }
            catch (WebException WbExc)
	        {
                HttpWebResponse oHttpWExc = null;
                oRetorno = new HttpWebResposta();

                RetornoErro oRetErro;
                StreamReader oStreamErro = null;

                // Response is set when the server answered with an error status and is null for
                // failures with no answer, such as a timeout or a refused connection.
                oHttpWExc = (HttpWebResponse)WbExc.Response;

                if (oHttpWExc != null)
                {
                    oRetorno.StatusCode = oHttpWExc.StatusCode;
                    oRetorno.StatusDescription = oHttpWExc.StatusDescription;

                    oStreamErro = new StreamReader(oHttpWExc.GetResponseStream());
                }

                if (oStreamErro != null)
                {
                    string sConteudoErro = oStreamErro.ReadToEnd();

                    oRetErro = new RetornoErro();
                    // Prefers the "message" field of a JSON error body and otherwise keeps the raw
                    // body, also when the body is not valid JSON.
                    try
                    {
                        oRetErro = oJSON.GerarJSonToClass<RetornoErro>(sConteudoErro);
                    }
                    catch (System.Exception)
                    {
                        oRetErro = null;
                    }

                    if (oRetErro != null && (oRetErro.message ?? "").Trim() != "")
                        oRetorno.ContentError = oRetErro.message;
                    else
                        oRetorno.ContentError = sConteudoErro;

                    oStreamErro.Close();
                    oStreamErro.Dispose();
                }
                else
                {
                    // NoContent marks a failure that got no server response; it is not a status
                    // the server sent, and ContentError carries the WebException text.
                    oRetorno.StatusCode = HttpStatusCode.NoContent;
                    oRetorno.ContentError = WbExc.Message;
                }
	        }
            catch (System.Exception Exp)
            {
                // Any other failure, such as writing the body, is reported the same way, with
                // NoContent and the exception message.
                oRetorno = new HttpWebResposta();
                oRetorno.StatusCode = HttpStatusCode.NoContent;
                oRetorno.ContentError = Exp.Message;
            }

            return oRetorno;
        }

        /// <summary>
        /// Same as the body overload except that nothing is written and ContentLength is left
        /// unset; it is used for calls with an empty body.
        /// </summary>
        private HttpWebResposta Execute()
        {
            HttpWebResposta oRetorno = null;

            try
            {
                using (HttpWebResponse Api = (HttpWebResponse)apiMagento.GetResponse())
                {
                    oRetorno = new HttpWebResposta();
                    oRetorno.StatusCode = Api.StatusCode;
                    oRetorno.StatusDescription = Api.StatusDescription;

                    using (var streamReader = new StreamReader(Api.GetResponseStream()))
                    {
                        oRetorno.Content = streamReader.ReadToEnd();
                    }
                }
            }
            catch (WebException WbExc)
            {
                HttpWebResponse oHttpWExc = null;
                oRetorno = new HttpWebResposta();

                RetornoErro oRetErro;
                StreamReader oStreamErro = null;

                oHttpWExc = (HttpWebResponse)WbExc.Response;

                if (oHttpWExc != null)
                {                    
                    oRetorno.StatusCode = oHttpWExc.StatusCode;
                    oRetorno.StatusDescription = oHttpWExc.StatusDescription;

                    oStreamErro = new StreamReader(oHttpWExc.GetResponseStream());
                }

                if (oStreamErro != null)
                {
                    string sConteudoErro = oStreamErro.ReadToEnd();

                    oRetErro = new RetornoErro();
                    try
                    {
                        oRetErro = oJSON.GerarJSonToClass<RetornoErro>(sConteudoErro);
                    }
                    catch (System.Exception)
                    {
                        oRetErro = null;
                    }

                    if (oRetErro != null && (oRetErro.message ?? "").Trim() != "")
                        oRetorno.ContentError = oRetErro.message;
                    else
                        oRetorno.ContentError = sConteudoErro;

                    oStreamErro.Close();
                    oStreamErro.Dispose();
                }
                else
                {
                    oRetorno.StatusCode = HttpStatusCode.NoContent;
                    oRetorno.ContentError = WbExc.Message;
                }
            }
            catch (System.Exception Exp)
            {
                oRetorno = new HttpWebResposta();
                oRetorno.StatusCode = HttpStatusCode.NoContent;
                oRetorno.ContentError = Exp.Message;
            }

            return oRetorno;
        }

        /// <summary>
        /// Execute sets Content only on success and ContentError only on failure, so a non-blank
        /// ContentError is what the public methods treat as an error.
        /// </summary>
        public class HttpWebResposta
        {
            /// <summary>
            /// HTTP-Error-Code (common)
            /// </summary>
            public HttpStatusCode StatusCode { get; set; }

            /// <summary>
            /// HTTP-Error message (optional, readable)
            /// </summary>
            public string StatusDescription { get; set; }

            /// <summary>
            /// Content-Body in JSON-Format
            /// </summary>
            public string Content { get; set; }

            /// <summary>
            /// Error message.
            /// </summary>
            public string ContentError { get; set; }
        }
     
        /// <summary>
        /// Serialized by GetToken as the JSON body of the token request.
        /// </summary>
        internal class CredentialsToken
        {
            public string username { get; set; }
            public string password { get; set; }
        }

        /// <summary>
        /// Each Description must stay in the form "&lt;method&gt; &lt;path&gt;" with one space,
        /// because the public methods split it there. Paths have no leading slash, so they resolve
        /// relative to the shop URL.
        /// </summary>
        public enum enumAPIMagento_Metodos
        {
            [Description("POST rest/V1/integration/admin/token")]
            GetToken = 0,
            [Description("GET rest/V1/orders")]
            GetPedidos = 1,
            [Description("GET rest/V1/products")]
            GetProduto = 2,
            [Description("PUT rest/V1/products")]
            UpdateProduto = 3
        }
    }
}
