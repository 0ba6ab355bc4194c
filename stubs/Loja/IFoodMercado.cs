// The iFood Mercado routes of the shop stand-in (see Program.cs): the token, the store's order events
// and an order's detail, the stores the client acts for, and the product batch.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.Json.Nodes;

namespace LojaStandIn
{
    static class IFoodMercado
    {
        static readonly HashSet<string> Tokens = new HashSet<string>();

        internal static int Atender(Pedido req, string sPasta, string sToken, out string resposta)
        {
            string sDados = Path.Combine(sPasta, "ifood");
            string sRota = req.Url.AbsolutePath.Substring("/ifood/".Length);
            if (req.HttpMethod == "POST" && sRota == "api/v1/oauth/token")
            {
                // Only client_secret is compared and client_id is never read, whereas an OAuth2
                // server authenticates the client by the pair of the two.
                if ((string)JsonNode.Parse(req.Corpo)["client_secret"] != sToken)
                {
                    resposta = Program.Mensagem("invalid client");
                    return 401;
                }
                string sNovo = Guid.NewGuid().ToString("N");
                // The token stays valid as long as the process runs, unlike an OAuth2 access
                // token, which lapses after expires_in seconds.
                Tokens.Add(sNovo);
                resposta = new JsonObject { ["access_token"] = sNovo, ["token_type"] = "Bearer", ["expires_in"] = 3600 }.ToJsonString();
                return 200;
            }
            if (!Tokens.Contains((req["Authorization"] ?? "").Replace("Bearer ", "")))
            {
                resposta = Program.Mensagem("not authorized");
                return 401;
            }
            string[] p = sRota.Split('/');
            if (req.HttpMethod == "GET" && sRota.TrimEnd('/') == "api/v1/loja")
            {
                resposta = File.Exists(Path.Combine(sDados, "lojas.json")) ? File.ReadAllText(Path.Combine(sDados, "lojas.json")) : "[]";
                return 200;
            }
            var aPedidos = Directory.Exists(sDados)
                ? Directory.GetFiles(sDados, "*.json").Where(a => !new[] { "lojas.json", "produtos.json" }.Contains(Path.GetFileName(a))).OrderBy(a => a, StringComparer.Ordinal)
                    .Select(a => JsonNode.Parse(File.ReadAllText(a)).AsObject()).ToList()
                : new List<JsonObject>();
            if (req.HttpMethod == "GET" && p.Length == 5 && sRota.StartsWith("api/v1/pedido/eventos/"))
            {
                resposta = new JsonArray(aPedidos.Where(o => ((int)o["idLoja"]).ToString() == p[4])
                    .Select(o => (JsonNode)new JsonObject { ["id"] = (int)o["id"], ["codigoPedido"] = (string)o["codigo"], ["status"] = (string)o["status"], ["idLoja"] = (int)o["idLoja"] }).ToArray()).ToJsonString();
                return 200;
            }
            if (req.HttpMethod == "GET" && p.Length == 4 && sRota.StartsWith("api/v1/pedido/"))
            {
                JsonObject oPedido = aPedidos.FirstOrDefault(o => (string)o["codigo"] == p[3]);
                resposta = oPedido == null ? Program.Mensagem("order not found") : oPedido.ToJsonString();
                return oPedido == null ? 404 : 200;
            }
            if (req.HttpMethod == "POST" && sRota == "api/v1/produtointegracao")
            {
                JsonArray aProdutos = JsonNode.Parse(req.Corpo).AsArray();
                JsonNode oErrado = aProdutos.FirstOrDefault(o => string.IsNullOrEmpty((string)o["codigoBarra"]) || (int)o["idLoja"] <= 0);
                if (oErrado != null)
                {
                    resposta = new JsonArray(new JsonObject { ["success"] = false, ["message"] = "codigoBarra and idLoja are required" }).ToJsonString();
                    return 200;
                }
                Directory.CreateDirectory(sDados);
                File.WriteAllText(Path.Combine(sDados, "produtos.json"), req.Corpo);
                resposta = new JsonArray(new JsonObject { ["success"] = true, ["message"] = aProdutos.Count + " products" }).ToJsonString();
                return 200;
            }
            resposta = Program.Mensagem("no such resource: " + req.HttpMethod + " " + req.Url.AbsolutePath);
            return 404;
        }
    }
}
