// The Magento routes of the shop stand-in (see Program.cs): over REST the admin token, the catalog's
// products by SKU, changed and read, and the orders of the data folder's magento/ (searched by status,
// read by id); over SOAP the session and the same catalog's products, created and updated.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.Json.Nodes;
using System.Xml.Linq;

namespace LojaStandIn
{
    static class Magento
    {
        static readonly HashSet<string> Tokens = new HashSet<string>();
        static readonly Dictionary<string, JsonObject> Produtos = new Dictionary<string, JsonObject>();
        static readonly HashSet<string> Sessoes = new HashSet<string>();
        static int iProdutos;

        internal static int Atender(Pedido req, string sPasta, string sToken, out string resposta)
        {
            string sRota = req.Url.AbsolutePath.StartsWith("/magento/") ? req.Url.AbsolutePath.Substring("/magento/".Length).TrimStart('/') : req.Url.AbsolutePath.TrimStart('/');
            if (req.HttpMethod == "POST" && sRota.TrimEnd('/') == "api/v2_soap")
                return Soap(XDocument.Parse(req.Corpo).Root.Elements().First(e => e.Name.LocalName == "Body").Elements().First(), sToken, out resposta);
            if (req.HttpMethod == "POST" && sRota == "rest/V1/integration/admin/token")
            {
                JsonNode oLogin = JsonNode.Parse(req.Corpo);
                if ((string)oLogin["password"] != sToken || string.IsNullOrEmpty((string)oLogin["username"]))
                {
                    resposta = Program.Mensagem("The account sign-in was incorrect or your account is disabled temporarily. Please wait and try again later.");
                    return 401;
                }
                string sNovo = Guid.NewGuid().ToString("N");
                // The admin token never lapses here, whereas Magento refuses an admin token once
                // the token lifetime set in its configuration has passed.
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
                // Only this first filter is read, and always as equality: its conditionType, any
                // other filter or filter group, pageSize, currentPage and sortOrders are ignored,
                // whereas Magento applies them all.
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

        /// <summary>
        /// A SOAP call: login (username, apiKey: the token) gives a session; endSession, catalogProductCreate
        /// (type, set, sku, productData; a SKU already held is refused) and catalogProductUpdate (product, by SKU or,
        /// for another identifierType, by id; productData's fields replace the product's) need one. A refusal is a fault.
        /// </summary>
        static int Soap(XElement oChamada, string sToken, out string resposta)
        {
            string Campo(string sNome) => (string)oChamada.Elements().FirstOrDefault(e => e.Name.LocalName == sNome);
            JsonObject Dados() => (JsonObject)Json(oChamada.Elements().FirstOrDefault(e => e.Name.LocalName == "productData") ?? new XElement("productData", new XElement("name")));
            string sOperacao = oChamada.Name.LocalName;
            object oRetorno;
            if (sOperacao == "login")
            {
                if (string.IsNullOrEmpty(Campo("username")) || Campo("apiKey") != sToken)
                    return Falha("2", "Access denied.", out resposta);
                // A session stays valid until endSession and never times out, whereas Magento ends
                // an idle API session and then answers fault 5.
                Sessoes.Add((string)(oRetorno = Guid.NewGuid().ToString("N")));
            }
            else if (!Sessoes.Contains(Campo("sessionId") ?? ""))
                return Falha("5", "Session expired. Try to relogin.", out resposta);
            else if (sOperacao == "endSession")
                oRetorno = Sessoes.Remove(Campo("sessionId"));
            else if (sOperacao == "catalogProductCreate")
            {
                string sSku = Campo("sku");
                if (string.IsNullOrEmpty(sSku) || Produtos.ContainsKey(sSku))
                    return Falha("1", "The value of attribute \"SKU\" must be unique", out resposta);
                JsonObject oProduto = Dados();
                oProduto["sku"] = sSku;
                oProduto["id"] = ++iProdutos;
                oRetorno = iProdutos;
                oProduto["type_id"] = Campo("type");
                oProduto["attribute_set_id"] = Campo("set");
                Produtos[sSku] = oProduto;
            }
            else if (sOperacao == "catalogProductUpdate")
            {
                string sProduto = Campo("product");
                JsonObject oAtual = Campo("identifierType") == "sku" ? (Produtos.TryGetValue(sProduto ?? "", out JsonObject o) ? o : null)
                    : Produtos.Values.FirstOrDefault(p => p["id"]?.ToString() == sProduto);
                if (oAtual == null)
                    return Falha("101", "Product not exists.", out resposta);
                foreach (var oCampo in Dados().ToList())
                    oAtual[oCampo.Key] = oCampo.Value?.DeepClone();
                oRetorno = true;
            }
            else
                return Falha("3", "Invalid api path.", out resposta);
            XNamespace m = "urn:Magento";
            resposta = Envelope(new XElement(m + (sOperacao + "Response"), new XElement(m + (sOperacao + "Result"), oRetorno is bool b ? (b ? "true" : "false") : oRetorno)));
            return 200;
        }

        /// <summary>An element as JSON: its text when it has no children, else an object of its children, those of one name more than once an array.</summary>
        static JsonNode Json(XElement e) => !e.HasElements ? JsonValue.Create(e.Value)
            : new JsonObject(e.Elements().GroupBy(c => c.Name.LocalName).Select(g => KeyValuePair.Create(g.Key, g.Count() > 1 ? new JsonArray(g.Select(Json).ToArray()) : Json(g.First()))));

        static int Falha(string sCodigo, string sTexto, out string resposta)
        {
            resposta = Envelope(new XElement(Soap11 + "Fault", new XElement("faultcode", sCodigo), new XElement("faultstring", sTexto)));
            return 500;
        }

        static readonly XNamespace Soap11 = "http://schemas.xmlsoap.org/soap/envelope/";

        static string Envelope(XElement oConteudo) =>
            new XElement(Soap11 + "Envelope", new XAttribute(XNamespace.Xmlns + "SOAP-ENV", Soap11), new XElement(Soap11 + "Body", oConteudo)).ToString(SaveOptions.DisableFormatting);
    }
}
