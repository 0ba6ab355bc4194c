// Stand-in for the NAPP marketplace API whose orders 014 (clsNAPP, through the eCommerce facade)
// downloads, for this project's tests and runs. It is no marketplace: it takes no payment and
// holds only the orders put in its data folder. It listens on 127.0.0.1 (port from the command
// line, default 8790); the store's NAPP/URL setting points the program at http://127.0.0.1:<port>/v2/.
//   dotnet Loja.dll [port] [data folder] [token]
// Each <order id>.json in the data folder is an order as the order detail gives it (code, date,
// status, values_amount, shipping, customer, items, ...). Every request must carry the header
// integration-token with the token (default "token"), else it answers 401.
// - GET  .../orders/feed?limit=N : the first N orders whose event was not committed, each as
//   {id, order_id, date, status}; an order's event id is given when it is first listed.
// - GET  .../orders/<order id>   : the order file (404 when there is none).
// - PUT  .../orders/feed/commit  : body [{"id": event}, ...]; those events leave the feed (204);
//   an unknown event answers 400 and commits nothing.
// Anything else answers 404.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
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

        static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 8790;
            Pasta = args.Length > 1 ? args[1] : Path.Combine(AppContext.BaseDirectory, "data");
            Token = args.Length > 2 ? args[2] : "token";
            Directory.CreateDirectory(Pasta);
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            Console.WriteLine("NAPP stand-in listening on 127.0.0.1:" + port);
            while (true)
            {
                var ctx = listener.GetContext();
                int status;
                string resposta;
                try { status = Atender(ctx.Request, out resposta); }
                catch (Exception ex) { status = 500; resposta = Mensagem(ex.Message); }
                byte[] corpo = Encoding.UTF8.GetBytes(resposta ?? "");
                ctx.Response.StatusCode = status;
                ctx.Response.ContentType = "application/json; charset=utf-8";
                if (status != 204)
                {
                    ctx.Response.ContentLength64 = corpo.Length;
                    ctx.Response.OutputStream.Write(corpo, 0, corpo.Length);
                }
                ctx.Response.Close();
            }
        }

        static int Atender(HttpListenerRequest req, out string resposta)
        {
            resposta = null;
            if (req.Headers["integration-token"] != Token)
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
                    string corpo = new StreamReader(req.InputStream, Encoding.UTF8).ReadToEnd();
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

        static string Mensagem(string texto)
        {
            return new JsonObject { ["message"] = texto }.ToJsonString();
        }
    }
}
