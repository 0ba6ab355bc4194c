/*
 * Sends one JSON request to a REST service and returns its status code, status text and body in a
 * RetornoHTTP.Rootobject. Comunicar takes the enumFuncoes member's name, gets the same-named
 * enumMetodos member, and reads its Description, which holds the HTTP verb and a relative path.
 * That path is resolved against oCFG.URL, and the request is logged before sending and after
 * returning. GetHASH builds an uppercase hex HMAC-SHA256 of a UUID and a digits-only CNPJ.
 */
using Auxiliares;
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;

namespace clsTEF.Class
{
    public class clsComunicarMatera
    {
        private static HttpWebRequest _API;

        /// <summary>
        /// Never throws for request failures; every outcome ends as a code, message and body in the
        /// returned object, logged in finally.
        /// </summary>
        public static RetornoHTTP.Rootobject Comunicar(enumFuncoes enumFuncao, clsTransacao oCFG, string sHASH, string sDadosEnvio)
        {
            RetornoHTTP.Rootobject _retorno;
            Dictionary<string, string> _Headers = null;
            StreamReader _Reader = null;
            HttpWebRequest _API = null;

            _retorno = new RetornoHTTP.Rootobject();
            // -1 marks a result that never reached a response; later steps overwrite it.
            _retorno.RetornoCodigo = -1;
            _retorno.RetornoMensagem = "Iniciando Comunicacao com Servidor";
            _retorno.APIRestResult = "";

            string _URL = "";
            string _METHOD = "";

            try
            {
                // ServicePointManager settings are process-wide, so forcing TLS 1.2 here also
                // affects any other request made in the process.
                ServicePointManager.Expect100Continue = false;
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                // The enumFuncoes name must also exist in enumMetodos, and that member's
                // description must read "VERB path", e.g. "POST v1/accounts".
                _URL = clsEnum.ToDescriptionFromEnum(clsEnum.ToEnumFromString<enumMetodos>(enumFuncao.ToString()));
                _METHOD = Publicas.objSTR.RetString(_URL, " ", 1).Trim();
                _URL = Publicas.objSTR.RetString(_URL, " ", 2).Trim();

                _Headers = new Dictionary<string, string>
                {
                    { "Api-Access-Key", oCFG.ApiAccessKey }
                };

                _Headers.Add("Transaction-Hash", sHASH);

                _API = (HttpWebRequest)WebRequest.Create(new Uri(new Uri(oCFG.URL), _URL));
                // Timeout is in milliseconds, so 15 seconds.
                _API.Timeout = 15000;
                _API.CookieContainer = new CookieContainer();

                _API.Method = _METHOD;
                _API.ContentType = "application/json";
                _API.Accept = _API.ContentType;
                if (_Headers != null && _Headers.Count > 0)
                {
                    foreach (var _Header in _Headers)
                    {
                        _API.Headers.Add(_Header.Key, _Header.Value);
                    }
                }

                _API.UseDefaultCredentials = true;
                _API.ServicePoint.Expect100Continue = false;


                clsPublicas.CriaLog(clsPublicas._CdTef, clsPublicas._Terminal, ">> AC  " + DateTime.Now.ToString("HH:mm:ss") + ": " + oCFG.URL + " " + _METHOD + " " + _URL
                     + Environment.NewLine + "\t"
                     + (sDadosEnvio == null || sDadosEnvio.ToString() == "" ? "" : sDadosEnvio)
                     + "\n");

                // A body is written only when there is data; otherwise no request stream is
                // opened.
                if (!string.IsNullOrEmpty(sDadosEnvio))
                {
                    // ContentLength must be the UTF-8 byte count, not the character count; "ç" is
                    // one character but two bytes.
                    var _ByteData = System.Text.Encoding.UTF8.GetBytes(sDadosEnvio);
                    //POST the data.
                    _API.ContentLength = _ByteData.Length;

                    using (var _STRM = _API.GetRequestStream())
                    {
                        _STRM.Write(_ByteData, 0, _ByteData.Length);
                    }
                }

                // GetResponse throws WebException for error statuses such as 400 or 500, so those
                // are handled in the catch below, not here.
                using (var _RESPONSE = (HttpWebResponse)_API.GetResponse())
                {
                    _Reader = new StreamReader(_RESPONSE.GetResponseStream());

                    _retorno.RetornoCodigo = (int)_RESPONSE.StatusCode;
                    _retorno.RetornoMensagem = _RESPONSE.StatusDescription;
                    _retorno.APIRestResult = _Reader.ReadToEnd();
                 }

                 // A literal "null" body from the service becomes an empty string, as does an
                 // empty one.
                 _retorno.APIRestResult = _retorno.APIRestResult != null && _retorno.APIRestResult != string.Empty && _retorno.APIRestResult != "null" ? _retorno.APIRestResult : "";


            }
            catch (WebException ex)
            {
                _Reader = null;

                HttpWebResponse _RESPONSE = null;
                _RESPONSE = (HttpWebResponse)ex.Response;

                // An HTTP error response still carries its status and body, which are returned so
                // the caller can read the service's error.
                if (_RESPONSE != null)
                {
                    _retorno.RetornoCodigo = (int)_RESPONSE.StatusCode;
                    _retorno.RetornoMensagem = _RESPONSE.StatusDescription;
                    _Reader = new StreamReader(_RESPONSE.GetResponseStream());
                }
                if (_Reader != null)
                {
                    _retorno.APIRestResult = _Reader.ReadToEnd();
                }
                else
                {
                    // 999998 means no HTTP response at all, such as a timeout or a name lookup
                    // failure.
                    _retorno.RetornoCodigo = 999998;
                    _retorno.RetornoMensagem = ex.Message;
                    _retorno.APIRestResult = ex.Message;
                }

            }
            catch (Exception ex)
            {
                // 999999 covers any other failure, such as an unknown enum name or a bad URL;
                // APIRestResult keeps its empty start value.
                _retorno.RetornoCodigo = 999999;
                _retorno.RetornoMensagem = ex.Message;
            }
            finally
            {
                if (_Reader != null)
                    _Reader.Close();

                // The request is local to this call; clearing it here ends this call's use of it.
                _API = null;

                // Line breaks in the message and body are replaced so each result stays on one log
                // entry.
                clsPublicas.CriaLog(clsPublicas._CdTef, clsPublicas._Terminal, "<< API " + DateTime.Now.ToString("HH:mm:ss") + ": " + oCFG.URL + " " + _METHOD + " " + _URL
                        + Environment.NewLine + "\t"
                        + _retorno.RetornoCodigo.ToString() + " / " + (_retorno.RetornoMensagem == null ? "" : _retorno.RetornoMensagem.ToString().Replace('\n', ' ').Trim().Replace('\r', ' ').Trim()) + "\n\t"
                        + (_retorno.APIRestResult == null ? "" : _retorno.APIRestResult.ToString().Replace('\n', ' ').Trim().Replace('\r', ' ').Trim()) + "\n");
            }

            return _retorno;
        }

        public static string GetHASH(string sCNPJ, string sUUID, string sSecretKey)
        {
            var _Sb = new System.Text.StringBuilder();

            try
            {
                // A CNPJ such as "12.345.678/0001-90" becomes "12345678000190", appended after the
                // UUID.
                var _ToHash = sUUID + sCNPJ.Replace(".", "").Replace("/", "").Replace("-", "");

                using (var _HMAC = new System.Security.Cryptography.HMACSHA256(System.Text.Encoding.UTF8.GetBytes(sSecretKey)))
                {
                    var _Hash = _HMAC.ComputeHash(System.Text.Encoding.UTF8.GetBytes(_ToHash));

                    for (var i = 0; i < _Hash.Length; i++)
                    {
                        // Each byte gives two uppercase hex digits, so the 32-byte HMAC yields 64
                        // characters.
                        _Sb.Append(_Hash[i].ToString("X2"));
                    }
                }
            }
            catch (Exception)
            {

            }

            // Any exception, e.g. a null CNPJ or key, is swallowed and leaves an empty string.
            return _Sb.ToString();
        }

        public enum enumFuncoes
        {
            [System.ComponentModel.Description("Cadastrar Bancos")]
            BancosCadastrar,
        }

        /// <summary>
        /// Member names must match enumFuncoes; descriptions hold "VERB path".
        /// </summary>
        public enum enumMetodos
        {
            [System.ComponentModel.Description("POST v1/accounts")]
            BancosCadastrar,
        }
    }
}
