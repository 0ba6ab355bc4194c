// The ePadoca routes of the shop stand-in (see Program.cs): the token, the bakeries the access gives,
// and the open orders of a bakery, counted and in full.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.Json.Nodes;

namespace LojaStandIn
{
    static class EPadoca
    {
        /// <summary>
        /// The bakery list is fixed at this one bakery, always online, whatever user asked for the
        /// token.
        /// </summary>
        const string Padaria = "padaria-0001";
        static readonly HashSet<string> Tokens = new HashSet<string>();

        internal static int Atender(Pedido req, string sPasta, string sToken, out string resposta)
        {
            string sDados = Path.Combine(sPasta, "epadoca");
            string sRota = req.Url.AbsolutePath.Substring("/epadoca/".Length);
            if (req.HttpMethod == "POST" && sRota == "token")
            {
                var oForm = System.Web.HttpUtility.ParseQueryString(req.Corpo);
                if (oForm["password"] != sToken || oForm["grant_type"] != "password" || string.IsNullOrEmpty(oForm["username"]))
                {
                    resposta = new JsonObject { ["error"] = "invalid_grant" }.ToJsonString();
                    return 400;
                }
                string sNovo = Guid.NewGuid().ToString("N");
                // The token is kept as long as the process runs and never lapses, unlike an OAuth2
                // access token, which is refused once expires_in seconds have passed.
                Tokens.Add(sNovo);
                resposta = new JsonObject { ["access_token"] = sNovo, ["token_type"] = "bearer", ["expires_in"] = 43199 }.ToJsonString();
                return 200;
            }
            if (!Tokens.Contains((req["Authorization"] ?? "").Replace("Bearer ", "")))
            {
                resposta = Program.Mensagem("Authorization has been denied for this request.");
                return 401;
            }
            if (req.HttpMethod == "GET" && sRota == "manager/padaria/Get")
            {
                resposta = new JsonArray(new JsonObject { ["guid"] = Padaria, ["isOnline"] = true }).ToJsonString();
                return 200;
            }
            string[] p = sRota.Split('/');
            if (req.HttpMethod == "GET" && p.Length == 5 && p[0] == "manager" && p[1] == "pedido" && p[3] == "aberto" && p[4] == Padaria)
            {
                string[] aTipos = (req.QueryString["tipo"] ?? "").Split(',');
                var lista = Directory.Exists(sDados)
                    ? Directory.GetFiles(sDados, "*.json").OrderBy(a => a, StringComparer.Ordinal).Select(a => JsonNode.Parse(File.ReadAllText(a)))
                        .Where(o => aTipos.Contains((string)o["tipoPedido"])).ToList()
                    : new List<JsonNode>();
                if (p[2] == "total")
                {
                    resposta = lista.Count.ToString();
                    return 200;
                }
                if (p[2] == "completo")
                {
                    resposta = new JsonArray(lista.ToArray()).ToJsonString();
                    return 200;
                }
            }
            resposta = Program.Mensagem("no such resource: " + req.HttpMethod + " " + req.Url.AbsolutePath);
            return 404;
        }
    }
}
