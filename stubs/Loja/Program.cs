// Stand-in for the shop platforms' APIs whose orders 014 (clsNAPP, clsVTEX, ... through the eCommerce
// facade) downloads and to which it sends stock, for this project's tests and runs. It is no
// marketplace: it takes no payment and holds only the orders and products put in its data folder. It listens on 127.0.0.1 (port from the command
// line, default 8790); the store's NAPP/URL setting points the program at http://127.0.0.1:<port>/v2/.
// A client whose first byte opens a TLS handshake is answered over HTTPS on the same port, with a
// self-signed certificate for 127.0.0.1 made then, its public part written to <data folder>/loja.pem.
//   dotnet Loja.dll [port] [data folder] [token]
// Each <order id>.json in the data folder is an order as the order detail gives it (code, date,
// status, values_amount, shipping, customer, items, ...). Every request must carry the header
// integration-token with the token (default "token"), else it answers 401.
// - GET  .../orders/feed?limit=N : the first N orders whose event was not committed, each as
//   {id, order_id, date, status}; an order's event id is given when it is first listed.
// - GET  .../orders/<order id>   : the order file (404 when there is none).
// - PUT  .../orders/feed/commit  : body [{"id": event}, ...]; those events leave the feed (204);
//   an unknown event answers 400 and commits nothing.
// VTEX, under /vtex/ (the store's VTEX/URL setting is http://127.0.0.1:<port>/vtex/api/): the data
// folder's vtex/<orderId>.json files are orders as the order detail gives them (orderId, sequence,
// status, creationDate, value, totals, items, clientProfileData, shippingData), and vtex/catalogo.json
// is the catalog, [{"RefId": code, "Id": product id, "SkuId": sku id}, ...]. Every request must carry
// the header x-vtex-api-appToken with the token, else it answers 401.
// - GET  .../oms/pvt/orders?f_status=S&page=P : the orders whose status is S, 15 a page, as
//   {list: [{orderId, status, affiliateId}], paging: {total, pages, currentPage}}.
// - GET  .../oms/pvt/orders/<orderId>          : the order, with its current status (404 when none).
// - POST .../oms/pvt/orders/<orderId>/start-handling : a ready-for-handling order becomes
//   handling ("true"); any other status answers 409.
// - GET  .../catalog_system/pvt/products/productgetbyrefid/<code> : {Id, RefId}; "null" when none.
// - GET  .../catalog_system/pvt/sku/stockkeepingunitByProductId/<id> : [{Id, ProductId}].
// - PUT  .../logistics/pvt/inventory/skus/<sku>/warehouses/<warehouse> : body {quantity, ...};
//   the SKU's stock in that warehouse ("true"); an unknown SKU answers 404.
// - GET  .../logistics/pvt/inventory/skus/<sku> : {skuId, balance: [{warehouseId, totalQuantity}]}.
// - PUT  /vtex/<account>/pricing/prices/<sku> : body {markup, listPrice, costPrice} (the VTEX/URL Preco
//   setting is http://127.0.0.1:<port>/vtex/{nomedaconta}/pricing/prices/); the SKU's price, an empty
//   200; an unknown SKU answers 404, no listPrice 400. GET of the same route: the price as last sent.
// FarmaciaAPP, under /fapp/ (URL setting http://127.0.0.1:<port>/fapp/partner/v1/, URL Token
// http://127.0.0.1:<port>/fapp/oauth2/token): the orders are the data folder's fapp/<orderId>.json, with
// VTEX's order routes under .../partner/v1/. Every other request must carry "Authorization: Bearer"
// with a token the token route gave.
// - POST /fapp/oauth2/token : form body grant_type=client_credentials&...&client_secret=<token>;
//   {access_token, token_type, expires_in}; another secret answers 401.
// - GET  .../settings/reset-offers : the offers are emptied.
// - PUT  .../offer/ean : body [{ean, sku, available, price, price_original}, ...]; {updated: n}.
// - GET  .../offer/ean/<ean> : the offer as last sent (404 when none).
// E-Com Plus, under /ecomplus/ (URL setting http://127.0.0.1:<port>/ecomplus/): every request carries
// X-Store-ID; the data folder's ecomplus/<_id>.json files are orders as the order detail gives them
// (_id, number, financial_status.current, amount, buyers, items, shipping_lines, payments_history) and
// ecomplus/produtos.json the catalog ([{_id, sku, name, base_price, price, quantity}]).
// - POST .../_authenticate.json : body {_id, api_key}; the key must be the token (else 401);
//   {my_id, access_token, expires}. Writes and the order routes need X-Access-Token with that token.
// - GET  .../orders.json?financial_status.current=S&hidden_metafields.value!=V : the orders of that
//   financial status that don't bear the mark V, as {result: [{_id, number, financial_status}]}.
// - GET  .../orders/<_id>.json : the order, with the marks left on it as hidden_metafields.
// - POST .../orders/<_id>/hidden_metafields.json : body {value}; the order bears the mark (201).
// - GET  .../products.json : {result: [{_id, sku}]};  GET .../products/<_id>.json : the product.
// - POST .../products.json : a new product ({_id}, 201; a SKU already there, 409);
//   PATCH .../products/<_id>.json : the fields sent replace the product's (204).
// iFood Mercado, under /ifood/ (URL setting http://127.0.0.1:<port>/ifood/): the data folder's
// ifood/<codigo>.json files are orders as the order detail gives them, with the event's id, status
// and idLoja beside; ifood/lojas.json, when there, the stores ([{id, cnpj}]).
// - POST .../api/v1/oauth/token : body {client_id, client_secret}; the secret must be the token (else
//   401); {access_token, token_type, expires_in}. The other routes need "Authorization: Bearer".
// - GET  .../api/v1/loja/ : the stores.  GET .../api/v1/pedido/eventos/<idLoja> : that store's orders
//   as [{id, codigoPedido, status, idLoja}].  GET .../api/v1/pedido/<codigo> : the order.
// - POST .../api/v1/produtointegracao?reset=R : body [{idLoja, codigoBarra, nome, valor,
//   valorPromocao, quantidadeEstoqueAtual, ativo, ...}]; kept as ifood/produtos.json in the data
//   folder, [{success: true}]; a product without codigoBarra or idLoja, [{success: false}].
// ePadoca, under /epadoca/ (URL setting http://127.0.0.1:<port>/epadoca/): the data folder's
// epadoca/<guid>.json files are the open orders as the service gives them (guid, numero, tipoPedido,
// tipoEntrega, dataCadastro, customer and address fields, values as text, produtoL).
// - POST .../token : form body username=U&password=P&grant_type=password; P must be the token, else
//   400; {access_token, token_type, expires_in}. The other routes need "Authorization: Bearer".
// - GET  .../manager/padaria/Get : the one bakery, [{guid: "padaria-0001", isOnline: true}].
// - GET  .../manager/pedido/total/aberto/<guid>?tipo=T1,T2 : how many open orders are of those kinds;
//   .../manager/pedido/completo/aberto/<guid>?tipo=T1,T2 : those orders.
// Magento REST, under /magento/ (URL setting http://127.0.0.1:<port>/magento/):
// - POST .../rest/V1/integration/admin/token : body {username, password}; the password must be the
//   token (else 401 {message}); the admin token as a JSON string. The other routes need "Bearer".
// - PUT  .../rest/V1/products/<sku> : body {product: {price, extension_attributes: {stock_item:
//   {qty}}}}; the fields replace the product's, which is answered.  GET .../rest/V1/products/<sku> :
//   the product as last sent (404 when none). Any other route answers 404 {message}.
// - GET  /rest/V1/orders/?searchCriteria[filterGroups][0][filters][0][field]=F&...[value]=V : the
//   data folder's magento/<entity_id>.json orders (increment_id, status, created_at, totals,
//   customer, billing_address, items, extension_attributes) whose F is V, as {items, total_count};
//   from the host's root, where the program's order path leads.  GET .../rest/V1/orders/<entity_id> : the order.
// Magento SOAP (URL setting https://127.0.0.1:<port>/magento/api/v2_soap/): POST a SOAP 1.1 envelope.
// login(username, apiKey: the token) gives a session (else fault 2); endSession, catalogProductCreate
// (a SKU already held: fault 1, "... must be unique") and catalogProductUpdate (by SKU or id; unknown:
// fault 101) need one (else fault 5). The products are the REST routes' catalog, productData's fields
// kept as JSON (repeated elements as arrays).
// RAPPI (URL setting http://127.0.0.1:<port>/rappi/datasets):
// - POST /rappi/datasets : header api_key with the token (else 401), body {type, records: [{store_id,
//   id, ean, name, price, discount_price, stock, ...}]}; the batch is kept as rappi/dataset.json in
//   the data folder and answered {job_id, status} (201); a record without id, store_id or price, 400.
// WEBFARMAS, under /webfarmas/ (URL setting http://127.0.0.1:<port>/webfarmas/):
// - GET  .../user/syncToken?email=E&password=P : {meta: {code}, response: {token}}; P must be the token,
//   else 401 with meta.code 401.
// - POST .../advertiser/syncProducts : "Authorization: Basic <token>", a multipart body whose file
//   holds code|name|stock|price|promotion price lines; the file is kept as webfarmas/produtos.txt in
//   the data folder ({meta: {code: 200}, response: {url, mime}}); a line of another shape answers 400.
// Anything else answers 404.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Security;
using System.Net.Sockets;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Threading;
using System.Text;
using System.Text.Json;
using System.Text.Json.Nodes;

namespace LojaStandIn
{
    static class Program
    {
        static readonly Dictionary<string, int> Eventos = new Dictionary<string, int>();
        static readonly HashSet<int> Confirmados = new HashSet<int>();
        static string Pasta;
        static string Token;
        static string TokenWebFarmas;

        static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 8790;
            Pasta = args.Length > 1 ? args[1] : Path.Combine(AppContext.BaseDirectory, "data");
            Token = args.Length > 2 ? args[2] : "token";
            Directory.CreateDirectory(Pasta);
            // A plain HTTP/1.1 server: the program's POSTs without a body carry no Content-Length.
            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Console.WriteLine("Shop stand-in listening on 127.0.0.1:" + port);
            while (true)
            {
                TcpClient cliente = listener.AcceptTcpClient();
                new Thread(() => Conversar(cliente)) { IsBackground = true }.Start();
            }
        }

        /// <summary>Answers the connection's requests, one after the other, until the client closes it.</summary>
        static void Conversar(TcpClient cliente)
        {
            using (cliente)
                try
                {
                    using Stream s = Aberta(cliente);
                    Pedido req;
                    while ((req = Pedido.Ler(s)) != null)
                    {
                        int status;
                        string resposta;
                        try { status = Atender(req, out resposta); }
                        catch (Exception ex) { status = 500; resposta = Mensagem(ex.Message); }
                        byte[] corpo = Encoding.UTF8.GetBytes(status == 204 ? "" : resposta ?? "");
                        byte[] cab = Encoding.ASCII.GetBytes("HTTP/1.1 " + status + " " + ((HttpStatusCode)status) + "\r\nContent-Type: " +
                            (resposta != null && resposta.StartsWith("<") ? "text/xml" : "application/json") + "; charset=utf-8\r\nContent-Length: " + corpo.Length + "\r\n\r\n");
                        s.Write(cab, 0, cab.Length);
                        s.Write(corpo, 0, corpo.Length);
                        s.Flush();
                    }
                }
                catch (Exception ex) when (ex is IOException || ex is System.Security.Authentication.AuthenticationException || ex is SocketException)
                {
                }
        }

        /// <summary>The connection's stream: over TLS, with the certificate of loja.pem, when the client's first byte opens a handshake.</summary>
        static Stream Aberta(TcpClient cliente)
        {
            byte[] b = new byte[1];
            if (cliente.Client.Receive(b, SocketFlags.Peek) == 0 || b[0] != 0x16)
                return cliente.GetStream();
            var ssl = new SslStream(cliente.GetStream());
            ssl.AuthenticateAsServer(Certificado.Value);
            return ssl;
        }

        // A key and self-signed certificate for 127.0.0.1 made at the first TLS connection; its public part in PEM
        // is the data folder's loja.pem. Its subject is its own, as Mono's user store files a root under its subject's hash.
        static readonly Lazy<X509Certificate2> Certificado = new Lazy<X509Certificate2>(() =>
        {
            using (RSA rsa = RSA.Create(2048))
            {
                var req = new CertificateRequest("CN=127.0.0.1, OU=" + Guid.NewGuid().ToString("N"), rsa, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1);
                var nomes = new SubjectAlternativeNameBuilder();
                nomes.AddIpAddress(IPAddress.Loopback);
                nomes.AddDnsName("127.0.0.1");
                req.CertificateExtensions.Add(nomes.Build());
                req.CertificateExtensions.Add(new X509BasicConstraintsExtension(true, false, 0, true));
                using (X509Certificate2 c = req.CreateSelfSigned(DateTimeOffset.Now.AddDays(-1), DateTimeOffset.Now.AddYears(1)))
                {
                    File.WriteAllText(Path.Combine(Pasta, "loja.pem"), c.ExportCertificatePem() + "\n");
                    return X509CertificateLoader.LoadPkcs12(c.Export(X509ContentType.Pfx), null);
                }
            }
        });

        static int Atender(Pedido req, out string resposta)
        {
            resposta = null;
            if (req.Url.AbsolutePath.StartsWith("/magento/") || req.Url.AbsolutePath.StartsWith("/rest/V1/orders"))
                lock (Eventos)
                    return Magento.Atender(req, Pasta, Token, out resposta);
            if (req.Url.AbsolutePath.StartsWith("/epadoca/"))
                lock (Eventos)
                    return EPadoca.Atender(req, Pasta, Token, out resposta);
            if (req.Url.AbsolutePath.StartsWith("/ifood/"))
                lock (Eventos)
                    return IFoodMercado.Atender(req, Pasta, Token, out resposta);
            if (req.Url.AbsolutePath.StartsWith("/ecomplus/"))
                lock (Eventos)
                    return EComPlus.Atender(req, Pasta, Token, out resposta);
            if (req.Url.AbsolutePath == "/rappi/datasets")
                return Rappi(req, out resposta);
            if (req.Url.AbsolutePath.StartsWith("/webfarmas/"))
                return WebFarmas(req, out resposta);
            if (req.Url.AbsolutePath.StartsWith("/vtex/") || req.Url.AbsolutePath.StartsWith("/fapp/"))
                lock (Eventos)
                    return Vtex.Atender(req, Pasta, Token, out resposta);
            if (req["integration-token"] != Token)
            {
                resposta = Mensagem("invalid integration-token");
                return 401;
            }
            string[] partes = req.Url.AbsolutePath.Trim('/').Split('/');
            int i = Array.LastIndexOf(partes, "orders");
            string[] resto = i < 0 ? new string[0] : partes.Skip(i + 1).ToArray();
            lock (Eventos)
            {
                if (req.HttpMethod == "GET" && resto.Length == 1 && resto[0] == "feed")
                {
                    int limite = int.TryParse(req.QueryString["limit"], out int l) ? l : 10;
                    var feed = new JsonArray();
                    foreach (string arquivo in Directory.GetFiles(Pasta, "*.json").OrderBy(a => a, StringComparer.Ordinal))
                    {
                        string pedido = Path.GetFileNameWithoutExtension(arquivo);
                        if (!Eventos.TryGetValue(pedido, out int evento))
                            Eventos[pedido] = evento = Eventos.Count + 1;
                        if (Confirmados.Contains(evento) || feed.Count >= limite)
                            continue;
                        JsonNode ordem = JsonNode.Parse(File.ReadAllText(arquivo));
                        feed.Add(new JsonObject
                        {
                            ["id"] = evento,
                            ["order_id"] = int.Parse(pedido),
                            ["date"] = ordem["date"]?.DeepClone(),
                            ["status"] = ordem["status"]?.DeepClone()
                        });
                    }
                    resposta = feed.ToJsonString();
                    return 200;
                }
                if (req.HttpMethod == "PUT" && resto.Length == 2 && resto[0] == "feed" && resto[1] == "commit")
                {
                    string corpo = req.Corpo;
                    var ids = JsonNode.Parse(corpo).AsArray().Select(n => (int)n["id"]).ToList();
                    int desconhecido = ids.FirstOrDefault(id => !Eventos.ContainsValue(id));
                    if (ids.Count == 0 || desconhecido != 0)
                    {
                        resposta = Mensagem("unknown event " + desconhecido);
                        return 400;
                    }
                    Confirmados.UnionWith(ids);
                    return 204;
                }
                if (req.HttpMethod == "GET" && resto.Length == 1)
                {
                    string arquivo = Path.Combine(Pasta, Path.GetFileName(resto[0]) + ".json");
                    if (File.Exists(arquivo))
                    {
                        resposta = File.ReadAllText(arquivo);
                        return 200;
                    }
                    resposta = Mensagem("order " + resto[0] + " not found");
                    return 404;
                }
            }
            resposta = Mensagem("no such resource: " + req.HttpMethod + " " + req.Url.AbsolutePath);
            return 404;
        }

        /// <summary>WEBFARMAS: the login that gives a token, and the product file the token sends.</summary>
        static int WebFarmas(Pedido req, out string resposta)
        {
            string sRota = req.Url.AbsolutePath.Substring("/webfarmas/".Length);
            if (req.HttpMethod == "GET" && sRota == "user/syncToken")
            {
                bool bAceito = req.QueryString["password"] == Token;
                if (bAceito)
                    lock (Eventos)
                        TokenWebFarmas = Guid.NewGuid().ToString("N");
                resposta = new JsonObject
                {
                    ["meta"] = new JsonObject { ["code"] = bAceito ? 200 : 401, ["description"] = bAceito ? "OK" : "invalid email or password" },
                    ["response"] = new JsonObject { ["token"] = bAceito ? TokenWebFarmas : null }
                }.ToJsonString();
                return bAceito ? 200 : 401;
            }
            if (req.HttpMethod == "POST" && sRota == "advertiser/syncProducts")
            {
                if (TokenWebFarmas == null || req["Authorization"] != "Basic " + TokenWebFarmas)
                {
                    resposta = Mensagem("not authorized");
                    return 401;
                }
                // The multipart body's first part is the file: code|name|stock|price|promotion price a line.
                string sLimite = "--" + req["Content-Type"].Split("boundary=")[1].Trim('"');
                string sParte = req.Corpo.Split(sLimite)[1];
                string sArquivo = sParte.Substring(sParte.IndexOf("\r\n\r\n") + 4).TrimEnd('\r', '\n');
                if (sArquivo.Split('\n').Any(l => l.Trim().Split('|').Length != 5))
                {
                    resposta = new JsonObject { ["meta"] = new JsonObject { ["code"] = 400, ["description"] = "each line must be code|name|stock|price|promotion" } }.ToJsonString();
                    return 400;
                }
                Directory.CreateDirectory(Path.Combine(Pasta, "webfarmas"));
                File.WriteAllText(Path.Combine(Pasta, "webfarmas", "produtos.txt"), sArquivo);
                resposta = new JsonObject
                {
                    ["meta"] = new JsonObject { ["code"] = 200, ["description"] = "OK" },
                    ["response"] = new JsonObject { ["url"] = "/webfarmas/produtos.txt", ["mime"] = "text/plain" }
                }.ToJsonString();
                return 200;
            }
            resposta = Mensagem("no such resource: " + req.HttpMethod + " " + req.Url.AbsolutePath);
            return 404;
        }

        /// <summary>RAPPI: a batch of the store's products, kept as rappi/dataset.json in the data folder.</summary>
        static int Rappi(Pedido req, out string resposta)
        {
            if (req.HttpMethod != "POST")
            {
                resposta = Mensagem("no such resource: " + req.HttpMethod + " " + req.Url.AbsolutePath);
                return 404;
            }
            if (req["api_key"] != Token)
            {
                resposta = Mensagem("invalid api_key");
                return 401;
            }
            JsonNode oLote = JsonNode.Parse(req.Corpo);
            JsonNode oErrado = oLote["records"]?.AsArray().FirstOrDefault(r => string.IsNullOrEmpty((string)r["id"]) || string.IsNullOrEmpty((string)r["store_id"]) || (double)r["price"] <= 0);
            if (oLote["records"] == null || oErrado != null)
            {
                resposta = new JsonObject { ["status"] = "rejected", ["field"] = "records", ["row_id"] = (string)oErrado?["id"], ["message"] = "each record needs id, store_id and a price" }.ToJsonString();
                return 400;
            }
            Directory.CreateDirectory(Path.Combine(Pasta, "rappi"));
            File.WriteAllText(Path.Combine(Pasta, "rappi", "dataset.json"), req.Corpo);
            resposta = new JsonObject { ["job_id"] = Guid.NewGuid().ToString("N"), ["status"] = "accepted", ["created_at"] = DateTime.UtcNow.ToString("s") }.ToJsonString();
            return 201;
        }

        internal static string Mensagem(string texto)
        {
            return new JsonObject { ["message"] = texto }.ToJsonString();
        }
    }

    /// <summary>A request as the handlers read it: method, URL, headers and body.</summary>
    class Pedido
    {
        public string HttpMethod;
        public Uri Url;
        public System.Collections.Specialized.NameValueCollection QueryString;
        public readonly Dictionary<string, string> Headers = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        public string Corpo = "";

        /// <summary>The next request on the connection; null when the client closed it.</summary>
        public static Pedido Ler(Stream s)
        {
            string linha = Linha(s);
            if (string.IsNullOrEmpty(linha))
                return null;
            string[] partes = linha.Split(' ');
            var req = new Pedido { HttpMethod = partes[0], Url = new Uri("http://127.0.0.1" + partes[1]) };
            req.QueryString = System.Web.HttpUtility.ParseQueryString(req.Url.Query);
            while (!string.IsNullOrEmpty(linha = Linha(s)))
            {
                int i = linha.IndexOf(':');
                if (i > 0)
                    req.Headers[linha.Substring(0, i).Trim()] = linha.Substring(i + 1).Trim();
            }
            if (req["Expect"] == "100-continue")
                s.Write(Encoding.ASCII.GetBytes("HTTP/1.1 100 Continue\r\n\r\n"));
            int tamanho = req.Headers.TryGetValue("Content-Length", out string t) ? int.Parse(t) : 0;
            byte[] dados = new byte[tamanho];
            for (int lidos = 0, n; lidos < tamanho && (n = s.Read(dados, lidos, tamanho - lidos)) > 0; lidos += n) { }
            req.Corpo = Encoding.UTF8.GetString(dados);
            return req;
        }

        static string Linha(Stream s)
        {
            var sb = new StringBuilder();
            int b;
            while ((b = s.ReadByte()) >= 0 && b != '\n')
                if (b != '\r')
                    sb.Append((char)b);
            return b < 0 && sb.Length == 0 ? null : sb.ToString();
        }

        public string this[string nome] => Headers.TryGetValue(nome, out string v) ? v : null;
    }
}
