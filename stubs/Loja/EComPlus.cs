// The E-Com Plus routes of the shop stand-in (see Program.cs): the authentication that gives an access
// token, the paid orders not yet marked by the program, an order's detail, the mark (hidden
// metafield) the program leaves on a downloaded order, and the catalog's products by id and by SKU,
// created and changed.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.Json.Nodes;

namespace LojaStandIn
{
    static class EComPlus
    {
        static readonly HashSet<string> Tokens = new HashSet<string>();
        /// <summary>The marks the program left on each order.</summary>
        static readonly Dictionary<string, List<string>> Marcas = new Dictionary<string, List<string>>();
        /// <summary>The catalog: the data folder's ecomplus/produtos.json, then what the program created or changed.</summary>
        static JsonArray Produtos;

        internal static int Atender(Pedido req, string sPasta, string sToken, out string resposta)
        {
            string sDados = Path.Combine(sPasta, "ecomplus");
            string sRota = req.Url.AbsolutePath.Substring("/ecomplus/".Length);
            if (string.IsNullOrEmpty(req["X-Store-ID"]))
            {
                resposta = Erro(403, "X-Store-ID is required");
                return 403;
            }
            if (req.HttpMethod == "POST" && sRota == "_authenticate.json")
            {
                JsonNode oLogin = JsonNode.Parse(req.Corpo);
                if ((string)oLogin["api_key"] != sToken || string.IsNullOrEmpty((string)oLogin["_id"]))
                {
                    resposta = Erro(401, "invalid api_key");
                    return 401;
                }
                string sNovo = Guid.NewGuid().ToString("N");
                Tokens.Add(sNovo);
                resposta = new JsonObject { ["my_id"] = (string)oLogin["_id"], ["access_token"] = sNovo, ["expires"] = DateTime.Now.AddDays(1).ToString("s") }.ToJsonString();
                return 200;
            }
            if (Produtos == null)
                Produtos = File.Exists(Path.Combine(sDados, "produtos.json")) ? JsonNode.Parse(File.ReadAllText(Path.Combine(sDados, "produtos.json"))).AsArray() : new JsonArray();
            string[] p = sRota.Split('/');
            if (req.HttpMethod == "GET" && sRota == "products.json")
            {
                resposta = new JsonObject { ["result"] = new JsonArray(Produtos.Select(o => (JsonNode)new JsonObject { ["_id"] = (string)o["_id"], ["sku"] = (string)o["sku"] }).ToArray()) }.ToJsonString();
                return 200;
            }
            if (req.HttpMethod == "GET" && p.Length == 2 && p[0] == "products")
            {
                JsonNode oProduto = Produtos.FirstOrDefault(o => (string)o["_id"] + ".json" == p[1]);
                resposta = oProduto == null ? Erro(404, "product not found") : oProduto.ToJsonString();
                return oProduto == null ? 404 : 200;
            }
            if (!Tokens.Contains(req["X-Access-Token"] ?? ""))
            {
                resposta = Erro(401, "invalid access token");
                return 401;
            }
            if (req.HttpMethod == "POST" && sRota == "products.json")
            {
                JsonObject oNovo = JsonNode.Parse(req.Corpo).AsObject();
                if (string.IsNullOrEmpty((string)oNovo["sku"]) || Produtos.Any(o => (string)o["sku"] == (string)oNovo["sku"]))
                {
                    resposta = Erro(409, "sku missing or already in the catalog");
                    return 409;
                }
                oNovo["_id"] = Guid.NewGuid().ToString("N").Substring(0, 24);
                Produtos.Add(oNovo);
                resposta = new JsonObject { ["_id"] = (string)oNovo["_id"] }.ToJsonString();
                return 201;
            }
            if (req.HttpMethod == "PATCH" && p.Length == 2 && p[0] == "products")
            {
                JsonObject oProduto = Produtos.FirstOrDefault(o => (string)o["_id"] + ".json" == p[1])?.AsObject();
                if (oProduto == null)
                {
                    resposta = Erro(404, "product not found");
                    return 404;
                }
                foreach (var oCampo in JsonNode.Parse(req.Corpo).AsObject())
                    oProduto[oCampo.Key] = oCampo.Value?.DeepClone();
                resposta = "";
                return 204;
            }
            var aPedidos = Directory.Exists(sDados)
                ? Directory.GetFiles(sDados, "*.json").Where(a => Path.GetFileName(a) != "produtos.json").OrderBy(a => a, StringComparer.Ordinal)
                    .Select(a => JsonNode.Parse(File.ReadAllText(a)).AsObject()).ToList()
                : new List<JsonObject>();
            if (req.HttpMethod == "GET" && sRota == "orders.json")
            {
                // Only these two query parameters filter the list here; any others sent, such as
                // limit, offset, sort or fields, are ignored in this stub, while the real E-Com
                // Plus Store API applies them when listing orders.
                string sStatus = req.QueryString["financial_status.current"];
                string sSemMarca = req.QueryString["hidden_metafields.value!"];
                var lista = aPedidos.Where(o => (string)o["financial_status"]?["current"] == sStatus &&
                    (sSemMarca == null || !Marcas.TryGetValue((string)o["_id"], out var m) || !m.Contains(sSemMarca))).ToList();
                resposta = new JsonObject
                {
                    ["meta"] = new JsonObject { ["count"] = lista.Count },
                    ["result"] = new JsonArray(lista.Select(o => (JsonNode)new JsonObject { ["_id"] = (string)o["_id"], ["number"] = (int)o["number"], ["financial_status"] = o["financial_status"].DeepClone() }).ToArray())
                }.ToJsonString();
                return 200;
            }
            JsonObject oPedido = p.Length >= 2 && p[0] == "orders" ? aPedidos.FirstOrDefault(o => (string)o["_id"] == p[1].Replace(".json", "")) : null;
            if (oPedido != null && req.HttpMethod == "GET" && p.Length == 2)
            {
                if (Marcas.TryGetValue((string)oPedido["_id"], out var lMarcas))
                    oPedido["hidden_metafields"] = new JsonArray(lMarcas.Select(v => (JsonNode)new JsonObject { ["value"] = v }).ToArray());
                resposta = oPedido.ToJsonString();
                return 200;
            }
            if (oPedido != null && req.HttpMethod == "POST" && p.Length == 3 && p[2] == "hidden_metafields.json")
            {
                string sValor = (string)JsonNode.Parse(req.Corpo)["value"];
                if (!Marcas.TryGetValue((string)oPedido["_id"], out var lMarcas))
                    Marcas[(string)oPedido["_id"]] = lMarcas = new List<string>();
                lMarcas.Add(sValor);
                resposta = "";
                return 201;
            }
            resposta = Erro(404, "no such resource: " + req.HttpMethod + " " + req.Url.AbsolutePath);
            return 404;
        }

        static string Erro(int iStatus, string sTexto)
        {
            return new JsonObject { ["status"] = iStatus, ["error_code"] = iStatus * 100, ["message"] = sTexto }.ToJsonString();
        }
    }
}
