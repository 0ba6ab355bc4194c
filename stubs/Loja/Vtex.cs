// The VTEX and FarmaciaAPP routes of the shop stand-in (see Program.cs): orders by status and their
// detail and the start of an order's handling (the same for both), VTEX's catalog product and SKU by
// code, the SKUs' stock and prices, FarmaciaAPP's token, offers by EAN and their reset.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.Json.Nodes;

namespace LojaStandIn
{
    static class Vtex
    {
        const int PorPagina = 15;
        /// <summary>Each order's status once the program changed it.</summary>
        static readonly Dictionary<string, string> Status = new Dictionary<string, string>();
        /// <summary>Each SKU's stock by warehouse, as the program sent it.</summary>
        static readonly Dictionary<string, JsonObject> Estoques = new Dictionary<string, JsonObject>();
        /// <summary>Each SKU's price as the program sent it.</summary>
        static readonly Dictionary<string, JsonNode> Precos = new Dictionary<string, JsonNode>();
        /// <summary>FarmaciaAPP's tokens given out, and its offers by EAN as the program sent them.</summary>
        static readonly HashSet<string> Tokens = new HashSet<string>();
        static readonly Dictionary<string, JsonNode> Ofertas = new Dictionary<string, JsonNode>();

        internal static int Atender(Pedido req, string sPasta, string sToken, out string resposta)
        {
            resposta = null;
            string[] p = req.Url.AbsolutePath.Trim('/').Split('/');
            string sCanal = p[0];
            if (sCanal == "fapp" && req.HttpMethod == "POST" && string.Join("/", p.Skip(1)) == "oauth2/token")
            {
                var oForm = System.Web.HttpUtility.ParseQueryString(req.Corpo);
                if (oForm["client_secret"] != sToken || oForm["grant_type"] != "client_credentials")
                {
                    resposta = new JsonObject { ["error"] = "invalid_client" }.ToJsonString();
                    return 401;
                }
                string sNovo = Guid.NewGuid().ToString("N");
                Tokens.Add(sNovo);
                resposta = new JsonObject { ["access_token"] = sNovo, ["token_type"] = "Bearer", ["expires_in"] = 3600 }.ToJsonString();
                return 200;
            }
            // Only the app token is checked here, and the x-vtex-api-appKey header is ignored,
            // unlike VTEX, which requires the key and token pair together.
            if (sCanal == "vtex" ? req["x-vtex-api-appToken"] != sToken : !Tokens.Contains((req["Authorization"] ?? "").Replace("Bearer ", "")))
            {
                resposta = Program.Mensagem("not authorized");
                return 401;
            }
            string sDados = Path.Combine(sPasta, sCanal);
            p = p.Skip(sCanal == "vtex" ? 2 : 3).ToArray();
            string sRota = string.Join("/", p.Take(3));
            if (sRota == "oms/pvt/orders")
            {
                if (req.HttpMethod == "GET" && p.Length == 3)
                {
                    // The page size is fixed at 15, and per_page and every filter but f_status are
                    // ignored, unlike VTEX, whose order list takes per_page (15 by default) and
                    // filters such as creation date.
                    int iPagina = int.TryParse(req.QueryString["page"], out int n) && n > 0 ? n : 1;
                    var lista = Pedidos(sCanal, sDados).Where(o => (string)o["status"] == req.QueryString["f_status"]).ToList();
                    resposta = new JsonObject
                    {
                        ["list"] = new JsonArray(lista.Skip((iPagina - 1) * PorPagina).Take(PorPagina)
                            .Select(o => (JsonNode)new JsonObject { ["orderId"] = (string)o["orderId"], ["status"] = (string)o["status"], ["affiliateId"] = o["affiliateId"]?.DeepClone() ?? "" }).ToArray()),
                        ["paging"] = new JsonObject { ["total"] = lista.Count, ["pages"] = (lista.Count + PorPagina - 1) / PorPagina, ["currentPage"] = iPagina }
                    }.ToJsonString();
                    return 200;
                }
                JsonObject oPedido = p.Length > 3 ? Pedidos(sCanal, sDados).FirstOrDefault(o => (string)o["orderId"] == p[3]) : null;
                if (oPedido == null)
                {
                    resposta = Program.Mensagem("order not found");
                    return 404;
                }
                if (req.HttpMethod == "GET" && p.Length == 4)
                {
                    resposta = oPedido.ToJsonString();
                    return 200;
                }
                if (req.HttpMethod == "POST" && p.Length == 5 && p[4] == "start-handling")
                {
                    if ((string)oPedido["status"] != "ready-for-handling")
                    {
                        resposta = Program.Mensagem("order " + p[3] + " is " + oPedido["status"]);
                        return 409;
                    }
                    Status[sCanal + p[3]] = "handling";
                    resposta = "true";
                    return 200;
                }
            }
            if (sCanal == "fapp")
                return Oferta(req, p, out resposta);
            JsonArray aCatalogo = File.Exists(Path.Combine(sDados, "catalogo.json")) ? JsonNode.Parse(File.ReadAllText(Path.Combine(sDados, "catalogo.json"))).AsArray() : new JsonArray();
            if (req.HttpMethod == "GET" && p.Length == 5 && sRota == "catalog_system/pvt/products" && p[3].ToLower() == "productgetbyrefid")
            {
                JsonNode oProduto = aCatalogo.FirstOrDefault(o => (string)o["RefId"] == p[4]);
                // Only Id and RefId come back here, where VTEX's product-by-RefId call returns the
                // whole product record.
                resposta = oProduto == null ? "null" : new JsonObject { ["Id"] = (int)oProduto["Id"], ["RefId"] = p[4] }.ToJsonString();
                return 200;
            }
            if (req.HttpMethod == "GET" && p.Length == 5 && sRota == "catalog_system/pvt/sku" && p[3].ToLower() == "stockkeepingunitbyproductid")
            {
                // Each SKU is given only as Id and ProductId, where VTEX returns the full SKU
                // records of the product.
                resposta = new JsonArray(aCatalogo.Where(o => ((int)o["Id"]).ToString() == p[4])
                    .Select(o => (JsonNode)new JsonObject { ["Id"] = (int)o["SkuId"], ["ProductId"] = (int)o["Id"] }).ToArray()).ToJsonString();
                return 200;
            }
            if (sRota == "logistics/pvt/inventory" && p.Length >= 5 && p[3] == "skus")
            {
                if (!aCatalogo.Any(o => ((int)o["SkuId"]).ToString() == p[4]))
                {
                    resposta = Program.Mensagem("sku " + p[4] + " not found");
                    return 404;
                }
                if (!Estoques.TryGetValue(p[4], out JsonObject oEstoque))
                    Estoques[p[4]] = oEstoque = new JsonObject();
                if (req.HttpMethod == "PUT" && p.Length == 7 && p[5] == "warehouses")
                {
                    JsonNode oCorpo = JsonNode.Parse(req.Corpo);
                    oEstoque[p[6]] = (int)oCorpo["quantity"];
                    resposta = "true";
                    return 200;
                }
                if (req.HttpMethod == "GET" && p.Length == 5)
                {
                    resposta = new JsonObject
                    {
                        ["skuId"] = p[4],
                        ["balance"] = new JsonArray(oEstoque.Select(e => (JsonNode)new JsonObject { ["warehouseId"] = e.Key, ["totalQuantity"] = (int)e.Value }).ToArray())
                    }.ToJsonString();
                    return 200;
                }
            }
            if (sRota.StartsWith("pricing/prices/") && p.Length == 3)
            {
                if (!aCatalogo.Any(o => ((int)o["SkuId"]).ToString() == p[2]))
                {
                    resposta = Program.Mensagem("sku " + p[2] + " not found");
                    return 404;
                }
                if (req.HttpMethod == "PUT")
                {
                    JsonNode oCorpo = JsonNode.Parse(req.Corpo);
                    if (oCorpo["listPrice"] == null || (double)oCorpo["listPrice"] <= 0)
                    {
                        resposta = Program.Mensagem("listPrice is required");
                        return 400;
                    }
                    Precos[p[2]] = oCorpo;
                    resposta = "";
                    return 200;
                }
                if (req.HttpMethod == "GET" && Precos.TryGetValue(p[2], out JsonNode oPreco))
                {
                    resposta = oPreco.ToJsonString();
                    return 200;
                }
            }
            resposta = Program.Mensagem("no such resource: " + req.HttpMethod + " " + req.Url.AbsolutePath);
            return 404;
        }

        /// <summary>The orders of the data folder, each with its current status.</summary>
        /// <summary>FarmaciaAPP's offers: the batch by EAN, one offer, and the reset that empties them.</summary>
        static int Oferta(Pedido req, string[] p, out string resposta)
        {
            string sRota = string.Join("/", p);
            if (req.HttpMethod == "GET" && sRota == "settings/reset-offers")
            {
                Ofertas.Clear();
                resposta = "{}";
                return 200;
            }
            if (req.HttpMethod == "PUT" && sRota == "offer/ean")
            {
                JsonArray aOfertas = JsonNode.Parse(req.Corpo).AsArray();
                foreach (JsonNode o in aOfertas)
                    Ofertas[(string)o["ean"]] = o.DeepClone();
                resposta = new JsonObject { ["updated"] = aOfertas.Count }.ToJsonString();
                return 200;
            }
            if (req.HttpMethod == "GET" && p.Length == 3 && sRota.StartsWith("offer/ean/") && Ofertas.TryGetValue(p[2], out JsonNode oOferta))
            {
                resposta = oOferta.ToJsonString();
                return 200;
            }
            resposta = Program.Mensagem("no such resource: " + req.HttpMethod + " " + req.Url.AbsolutePath);
            return 404;
        }

        static List<JsonObject> Pedidos(string sCanal, string sDados)
        {
            var lista = new List<JsonObject>();
            if (Directory.Exists(sDados))
                foreach (string arquivo in Directory.GetFiles(sDados, "*.json").Where(a => Path.GetFileName(a) != "catalogo.json").OrderBy(a => a, StringComparer.Ordinal))
                {
                    JsonObject o = JsonNode.Parse(File.ReadAllText(arquivo)).AsObject();
                    if (Status.TryGetValue(sCanal + (string)o["orderId"], out string s))
                        o["status"] = s;
                    lista.Add(o);
                }
            return lista;
        }
    }
}
