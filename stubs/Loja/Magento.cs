// The Magento REST routes of the shop stand-in (see Program.cs): the admin token, the catalog's
// products by SKU, changed and read, and the orders of the data folder's magento/ (searched by status, read by id).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.Json.Nodes;

namespace LojaStandIn
{
    static class Magento
    {
        static readonly HashSet<string> Tokens = new HashSet<string>();
        static readonly Dictionary<string, JsonObject> Produtos = new Dictionary<string, JsonObject>();

        internal static int Atender(Pedido req, string sPasta, string sToken, out string resposta)
        {
            string sRota = req.Url.AbsolutePath.StartsWith("/magento/") ? req.Url.AbsolutePath.Substring("/magento/".Length).TrimStart('/') : req.Url.AbsolutePath.TrimStart('/');
            if (req.HttpMethod == "POST" && sRota == "rest/V1/integration/admin/token")
            {
                JsonNode oLogin = JsonNode.Parse(req.Corpo);
                if ((string)oLogin["password"] != sToken || string.IsNullOrEmpty((string)oLogin["username"]))
                {
                    resposta = Program.Mensagem("The account sign-in was incorrect or your account is disabled temporarily. Please wait and try again later.");
                    return 401;
                }
                string sNovo = Guid.NewGuid().ToString("N");
                Tokens.Add(sNovo);
                resposta = JsonValue.Create(sNovo).ToJsonString();
                return 200;
            }
            if (!Tokens.Contains((req["Authorization"] ?? "").Replace("Bearer ", "")))
            {
                resposta = Program.Mensagem("The consumer isn't authorized to access %resources.");
                return 401;
            }
            string[] p = sRota.Split('/');
            if (p.Length == 4 && p[2] == "products" && req.HttpMethod == "PUT")
            {
                JsonObject oProduto = JsonNode.Parse(req.Corpo)["product"]?.AsObject();
                if (oProduto == null)
                {
                    resposta = Program.Mensagem("\"product\" is required. Enter and try again.");
                    return 400;
                }
                if (!Produtos.TryGetValue(p[3], out JsonObject oAtual))
                    Produtos[p[3]] = oAtual = new JsonObject { ["sku"] = p[3] };
                foreach (var oCampo in oProduto)
                    oAtual[oCampo.Key] = oCampo.Value?.DeepClone();
                resposta = oAtual.ToJsonString();
                return 200;
            }
            if (p.Length == 4 && p[2] == "products" && req.HttpMethod == "GET")
            {
                bool bExiste = Produtos.TryGetValue(p[3], out JsonObject oProduto);
                resposta = bExiste ? oProduto.ToJsonString() : Program.Mensagem("The product that was requested doesn't exist. Verify the product and try again.");
                return bExiste ? 200 : 404;
            }
            if (req.HttpMethod == "GET" && sRota.TrimEnd('/') == "rest/V1/orders")
            {
                // One filter, field = value (conditionType eq), as searchCriteria[filterGroups][0][filters][0] gives it.
                string sFiltro = "searchCriteria[filterGroups][0][filters][0]";
                string sCampo = req.QueryString[sFiltro + "[field]"], sValor = req.QueryString[sFiltro + "[value]"];
                var aPedidos = new JsonArray();
                string sDir = Path.Combine(sPasta, "magento");
                if (Directory.Exists(sDir))
                    foreach (string sArquivo in Directory.GetFiles(sDir, "*.json").OrderBy(a => a, StringComparer.Ordinal))
                    {
                        JsonNode oPedido = JsonNode.Parse(File.ReadAllText(sArquivo));
                        if (sCampo == null || (string)oPedido[sCampo] == sValor)
                            aPedidos.Add(oPedido);
                    }
                resposta = new JsonObject { ["items"] = aPedidos, ["total_count"] = aPedidos.Count }.ToJsonString();
                return 200;
            }
            if (req.HttpMethod == "GET" && p.Length == 4 && p[2] == "orders")
            {
                string sArquivo = Path.Combine(sPasta, "magento", Path.GetFileName(p[3]) + ".json");
                bool bExiste = File.Exists(sArquivo);
                resposta = bExiste ? File.ReadAllText(sArquivo) : Program.Mensagem("The entity that was requested doesn't exist. Verify the entity and try again.");
                return bExiste ? 200 : 404;
            }
            resposta = Program.Mensagem("Request does not match any route.");
            return 404;
        }
    }
}
